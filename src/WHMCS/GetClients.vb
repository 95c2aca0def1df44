' Carries three values on an APIBaseType-derived object: two Integers, LimitStart and LimitNum,
' and a Search string, defaulting to 0, 0 and "". GetClientsCollection holds these objects and can
' sort them by any of the three, named in a string. Nested Utilities and Debug classes repeat the
' DBNull conversions and Trace logging of the other request types, with this class's own log
' category.
Namespace WHMCS
Public Class GetClients
    Inherits APIBaseType

    ' Module name for logging purpose
    Private Const MODULE_NAME As String = "Norvelin.WHMCS.GetClients"

    ''' <summary>
    ''' Both limits default to 0 and accept any Integer, including negatives, since the setters
    ''' store values without checking them.
    ''' </summary>
    Private _LimitStart As Integer = 0
    Public Property LimitStart() As Integer
        Get
            Return _LimitStart
        End Get
        Set(ByVal value As Integer)
            _LimitStart = value
        End Set
    End Property

    Private _LimitNum As Integer = 0
    Public Property LimitNum() As Integer
        Get
            Return _LimitNum
        End Get
        Set(ByVal value As Integer)
            _LimitNum = value
        End Set
    End Property

    Private _Search As String = ""
    Public Property Search() As String
        Get
            Return _Search
        End Get
        Set(ByVal value As String)
            _Search = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Arguments run LimitStart, LimitNum, Search. The first two are both Integer, so passing them
    ''' in swapped order compiles and is stored swapped.
    ''' </summary>
    Public Sub New(ByVal LimitStart As Integer, ByVal LimitNum As Integer, ByVal Search As String)

        _LimitStart = LimitStart
        _LimitNum = LimitNum
        _Search = Search

    End Sub

    Public Class Utilities

        ''' <summary>
        ''' Returns Nothing for DBNull.Value and passes every other value through unchanged.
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

        ''' <summary>
        ''' Other input goes to CBool, which treats nonzero numbers as True and throws
        ''' InvalidCastException on text other than "True" or "False".
        ''' </summary>
        Public Shared Function CBoolEx(ByVal test As Object) As Boolean
            If IsDBNull(test) Then
                Return False
            Else
                Return CBool(test)
            End If
        End Function

        ''' <summary>
        ''' CInt rounds halves to even, so 0.5 gives 0 and 1.5 gives 2. Out-of-range values throw
        ''' OverflowException.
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
        ''' The default Logtype is Information. An EventLogEntryType number outside the enum prints
        ''' as the number itself, e.g. 3 gives "3: text".
        ''' </summary>
        Public Shared Sub Log(ByVal Text As String, Optional ByVal Logtype As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information, _
                Optional ByVal Level As LogLevel = LogLevel.Normal, Optional ByVal Success As Boolean = True, _
                Optional ByVal WriteToEventLog As Boolean = True, Optional ByVal Filename As String = "", _
                Optional ByVal WriteToConsole As Boolean = False, Optional ByVal IncludePrefix As Boolean = True, Optional ByVal IncludeTime As Boolean = True)

            ' Only Logtype and Text reach the output, written to Trace under the category
            ' Norvelin.WHMCS.GetClients. The other parameters have no effect here.
            System.Diagnostics.Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)

        End Sub

    End Class


End Class
End Namespace
