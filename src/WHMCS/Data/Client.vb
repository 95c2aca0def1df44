Imports System.Diagnostics
Namespace WHMCS.Data
''' <summary>
''' Summary record for one client, holding the fields that Clients reads from each clients element.
''' </summary>
Public Class Client

#Region "Declarations"

    ''' <summary>
    ''' Passed to Trace.Write as the category by Debug.Log.
    ''' </summary>
    Private Const MODULE_NAME As String = "Norvelin.WHMCS.Data.Client"

#End Region

#Region "Properties"

    '## BasicClientInfo subset
    Private _Id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property
    Private _Firstname As String = ""
    Public Property Firstname() As String
        Get
            Return _Firstname
        End Get
        Set(ByVal value As String)
            _Firstname = value
        End Set
    End Property
    Private _Lastname As String = ""
    Public Property Lastname() As String
        Get
            Return _Lastname
        End Get
        Set(ByVal value As String)
            _Lastname = value
        End Set
    End Property
    Private _CompanyName As String = ""
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property
    Private _EMail As String = ""
    Public Property EMail() As String
        Get
            Return _EMail
        End Get
        Set(ByVal value As String)
            _EMail = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the local time at which the object is created, not Date.MinValue. Clients
    ''' overwrites it with the parsed value.
    ''' </summary>
    Private _DateCreated As Date = Date.Now
    Public Property DateCreated() As Date
        Get
            Return _DateCreated
        End Get
        Set(ByVal value As Date)
            _DateCreated = value
        End Set
    End Property
    Private _GroupID As Integer = 0
    Public Property GroupID() As Integer
        Get
            Return _GroupID
        End Get
        Set(ByVal value As Integer)
            _GroupID = value
        End Set
    End Property
    ''' <summary>
    ''' Has no initializer, so it starts as the enum value 0.
    ''' </summary>
    Private _Status As API.StatusTypes
    Public Property Status() As API.StatusTypes
        Get
            Return _Status
        End Get
        Set(ByVal value As API.StatusTypes)
            _Status = value
        End Set
    End Property

#End Region

    Public Function Save() As Boolean

    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Values go through the property setters, so any logic later added to a setter also runs here.
    ''' </summary>
    Public Sub New(ByVal Id As Integer, ByVal Firstname As String, ByVal Lastname As String, ByVal CompanyName As String,
                   ByVal EMail As String, ByVal DateCreated As Date, ByVal GroupID As Integer, ByVal Status As API.StatusTypes)
        Me.Id = Id
        Me.Firstname = Firstname
        Me.Lastname = Lastname
        Me.CompanyName = CompanyName
        Me.EMail = EMail
        Me.DateCreated = DateCreated
        Me.GroupID = GroupID
        Me.Status = Status

    End Sub

#Region "Utilities"

    ''' <summary>
    ''' Helpers that map DBNull to a default before converting. Clients does not call them.
    ''' </summary>
    Public Class Utilities
        ''' <summary>
        ''' No return type is declared, so the result is Object. DBNull becomes Nothing, and every
        ''' other value is returned unchanged.
        ''' </summary>
        Public Shared Function CheckNull(ByVal Item As Object)
            If Item Is DBNull.Value Then
                Return Nothing
            Else
                Return Item
            End If
        End Function
        ''' <summary>
        '''  CStrEx handles the case where the source record field is NULL and  Cstr fails!
        ''' </summary>
        ''' <param name="test"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CStrEx(ByVal test) As String
            ' Only DBNull is caught here. Any other value goes through CStr and keeps its errors.
            If IsDBNull(test) Then
                Return ""
            Else
                Return CStr(test)
            End If


        End Function

        ''' <summary>
        '''  CBoolEx  handles the case where the source record field is NULL and  CBool fails!
        ''' </summary>
        ''' <param name="test"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CBoolEx(ByVal test) As Boolean
            ' CBool accepts "True" and "False" in any case and numeric values, where nonzero means
            ' True. Other text throws InvalidCastException.
            If IsDBNull(test) Then
                Return False
            Else
                Return CBool(test)
            End If
        End Function
        ''' <summary>
        '''  CIntEx  handles the case where the source record field is NULL and  CInt fails!
        ''' </summary>
        ''' <param name="test"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CIntEx(ByVal test) As Integer
            If IsDBNull(test) Then
                Return 0
            Else
                ' CInt rounds halves to even: 2.5 gives 2 and 3.5 gives 4. Values outside the
                ' Integer range throw OverflowException.
                Return CInt(test)
            End If
        End Function

    End Class

#End Region
#Region "Classes"

    ''' <summary>
    ''' Inside Client, the name Debug refers to this nested class, not System.Diagnostics.Debug.
    ''' </summary>
    Public Class Debug
        Public Enum LogLevel As Integer
            ''' <summary>
            ''' Use if you want error messages posted but nothing else.
            ''' </summary>
            ''' <remarks>Only "LogType.Error" messages posted- no matter the value of the LogType parameter.</remarks>
            NoLogging = 0
            ''' <summary>
            ''' Use if you want error messages and general information posted.
            ''' </summary>
            ''' <remarks>
            ''' Posts <paramref name="Normal"/> messages and any higher specificity messages that use the "LogType.Information" value.
            ''' </remarks>
            Normal = 1
            ''' <summary>
            ''' Use if you want lots of information about the method actions. 
            ''' </summary>
            ''' <remarks>Posts <paramref name="Normal"/> and <paramref name="Verbose"/> messages with "LogType.Information" specificity.</remarks>
            Verbose = 2
            ''' <summary>
            ''' Use if you want extremely detailed information.
            ''' </summary>
            ''' <remarks>Posts everything!</remarks>
            Debug = 3
        End Enum
        Public Shared Sub Log(ByVal Text As String, Optional ByVal Logtype As EventLogEntryType = EventLogEntryType.Information, Optional ByVal Level As LogLevel = LogLevel.Normal, Optional ByVal Success As Boolean = True, Optional ByVal WriteToEventLog As Boolean = True, _
                      Optional ByVal Filename As String = "", Optional ByVal WriteToConsole As Boolean = False, Optional ByVal IncludePrefix As Boolean = True, Optional ByVal IncludeTime As Boolean = True)

            ' Only Text and Logtype reach the output. The level and the flags for event log, file
            ' and console have no effect.
            System.Diagnostics.Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)

        End Sub
    End Class

#End Region

End Class
End Namespace
