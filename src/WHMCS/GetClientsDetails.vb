' Carries an Integer ClientId and an Email string on an APIBaseType-derived object, defaulting to
' 0 and "". They are set through the properties or the two-argument constructor.
' GetClientsDetailsCollection stores these objects and sorts them by either property, chosen by
' name. The nested Utilities and Debug classes repeat the DBNull conversions and Trace logging
' found on the other request types, using this class's own category.
Namespace WHMCS
Public Class GetClientsDetails
    Inherits APIBaseType

    ' Module name for logging purpose
    Private Const MODULE_NAME As String = "Norvelin.WHMCS.GetClientsDetails"

    ''' <summary>
    ''' 0 is the default. Because the type is Integer, sorting by ClientId is numeric, placing 9
    ''' before 12.
    ''' </summary>
    Private _ClientId As Integer = 0
    Public Property ClientId() As Integer
        Get
            Return _ClientId
        End Get
        Set(ByVal value As Integer)
            _ClientId = value
        End Set
    End Property

    Private _Email As String = ""
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Takes ClientId first and Email second. Either field may also be left at its default by using
    ''' the empty constructor and setting only one property.
    ''' </summary>
    Public Sub New(ByVal ClientId As Integer, ByVal Email As String)

        _ClientId = ClientId
        _Email = Email

    End Sub

    Public Class Utilities

        ''' <summary>
        ''' Only DBNull.Value is turned into Nothing; anything else, including Nothing, is returned
        ''' as is.
        ''' </summary>
        Public Shared Function CheckNull(ByVal Item As Object) As Object

            If Item Is DBNull.Value Then
                Return Nothing
            Else
                Return Item
            End If

        End Function
        Public Shared Function CStrEx(ByVal test As Object) As String
            If IsDBNull(test) Then
                Return ""
            Else
                Return CStr(test)
            End If
        End Function

        Public Shared Function CBoolEx(ByVal test As Object) As Boolean
            If IsDBNull(test) Then
                Return False
            Else
                Return CBool(test)
            End If
        End Function

        ''' <summary>
        ''' Applies CInt to non-DBNull input, which rounds halves to even (2.5 gives 2) and throws
        ''' OverflowException outside the Integer range.
        ''' </summary>
        Public Shared Function CIntEx(ByVal test As Object) As Integer
            If IsDBNull(test) Then
                Return 0
            Else
                Return CInt(test)
            End If
        End Function


    End Class

    Public Class Debug

        Public Enum LogLevel As Integer
            NoLogging = 0
            Normal = 1
            Verbose = 2
            Debug = 3
        End Enum


        ''' <summary>
        ''' With the default Logtype, Log("ok") writes "Information: ok". Nothing is emitted unless
        ''' the build defines the TRACE constant.
        ''' </summary>
        Public Shared Sub Log(ByVal Text As String, Optional ByVal Logtype As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information, _
                Optional ByVal Level As LogLevel = LogLevel.Normal, Optional ByVal Success As Boolean = True, _
                Optional ByVal WriteToEventLog As Boolean = True, Optional ByVal Filename As String = "", _
                Optional ByVal WriteToConsole As Boolean = False, Optional ByVal IncludePrefix As Boolean = True, Optional ByVal IncludeTime As Boolean = True)

            ' Writes "Logtype: Text" to Trace under Norvelin.WHMCS.GetClientsDetails. The level,
            ' file, console and event log options are not applied.
            System.Diagnostics.Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)

        End Sub

    End Class


End Class
End Namespace
