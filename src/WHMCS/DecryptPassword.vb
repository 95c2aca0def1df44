' Carries a single string value, Password2, on an APIBaseType-derived object. The value is set
' through its property or the one-argument constructor. It bundles the same DBNull conversion
' helpers and Trace logger as the other request types, under its own logging category.
Namespace WHMCS
Public Class DecryptPassword
    Inherits APIBaseType

    ' Module name for logging purpose
    Private Const MODULE_NAME As String = "Norvelin.WHMCS.DecryptPassword"

    ''' <summary>
    ''' Starts as "", so an instance made with the empty constructor reads back "" until it is
    ''' assigned. Assigning Nothing stores Nothing.
    ''' </summary>
    Private _Password2 As String = ""
    Public Property Password2() As String
        Get
            Return _Password2
        End Get
        Set(ByVal value As String)
            _Password2 = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal Password2 As String)

        _Password2 = Password2

    End Sub

    Public Class Utilities

        ''' <summary>
        ''' Swaps DBNull.Value for Nothing and returns any other value, including Nothing,
        ''' unchanged.
        ''' </summary>
        Public Shared Function CheckNull(ByVal Item As Object) As Object

            If Item Is DBNull.Value Then
                Return Nothing
            Else
                Return Item
            End If

        End Function
        ''' <summary>
        ''' Nothing is not DBNull, so it goes straight to CStr. Only DBNull becomes "".
        ''' </summary>
        Public Shared Function CStrEx(ByVal test As Object) As String
            If IsDBNull(test) Then
                Return ""
            Else
                Return CStr(test)
            End If
        End Function

        ''' <summary>
        ''' Non-DBNull input follows CBool: nonzero numbers are True, and text other than "True" or
        ''' "False" throws InvalidCastException.
        ''' </summary>
        Public Shared Function CBoolEx(ByVal test As Object) As Boolean
            If IsDBNull(test) Then
                Return False
            Else
                Return CBool(test)
            End If
        End Function

        ''' <summary>
        ''' CInt rounds halves to even, e.g. 4.5 gives 4, and throws OverflowException for values
        ''' beyond the Integer range.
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
        ''' Logtype defaults to Information, so Log("done") writes "Information: done". The call is
        ''' compiled only when the TRACE constant is defined.
        ''' </summary>
        Public Shared Sub Log(ByVal Text As String, Optional ByVal Logtype As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information, _
                Optional ByVal Level As LogLevel = LogLevel.Normal, Optional ByVal Success As Boolean = True, _
                Optional ByVal WriteToEventLog As Boolean = True, Optional ByVal Filename As String = "", _
                Optional ByVal WriteToConsole As Boolean = False, Optional ByVal IncludePrefix As Boolean = True, Optional ByVal IncludeTime As Boolean = True)

            ' Writes "Logtype: Text" to Trace under Norvelin.WHMCS.DecryptPassword. The other
            ' parameters are ignored.
            System.Diagnostics.Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)

        End Sub

    End Class


End Class
End Namespace
