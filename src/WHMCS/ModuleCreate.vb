' Represents a module-create request keyed by accountid. Utilities converts DBNull values to
' Nothing, an empty string, False or 0. Debug writes to Trace with MODULE_NAME as the category.
Namespace WHMCS
    Public Class ModuleCreate : Inherits APIBaseType

        ''' <summary>
        ''' Read only by Debug.Log, as the Trace category.
        ''' </summary>
        Private Const MODULE_NAME As String = "Norvelin.WHMCS.ModuleCreate"


#Region " PROPERTIES "

        ''' <summary>
        ''' Defaults to 0. The property name is lower case, and reflection-based sorting by name
        ''' must use "accountid" exactly.
        ''' </summary>
        Private _accountid As Integer = 0
        Public Property accountid() As Integer
            Get
                Return _accountid
            End Get
            Set(ByVal value As Integer)
                _accountid = value
            End Set
        End Property


#End Region

#Region " METHODS "

        Public Sub New()
            'do nothing
        End Sub

        Public Sub New( _
                ByVal accountid As Integer)

            ' Sets the account value, and everything inherited keeps its defaults.
            _accountid = accountid

        End Sub


#End Region

        Public Class Utilities

            Public Shared Function CheckNull(ByVal Item As Object) As Object
                ' Only the DBNull singleton is replaced. Nothing and other values are returned as
                ' they are.
                If Item Is DBNull.Value Then
                    Return Nothing
                End If
                Return Item
            End Function

            Public Shared Function CStrEx(ByVal test As Object) As String
                ' Nothing is not DBNull, so it falls through to CStr.
                If IsDBNull(test) Then
                    Return ""
                End If
                Return CStr(test)
            End Function

            Public Shared Function CBoolEx(ByVal test As Object) As Boolean
                If IsDBNull(test) Then
                    Return False
                End If
                ' Nonzero numbers become True, and "True" or "False" text converts. Other strings
                ' throw InvalidCastException.
                Return CBool(test)
            End Function

            Public Shared Function CIntEx(ByVal test As Object) As Integer
                If IsDBNull(test) Then
                    Return 0
                End If
                ' CInt uses round-half-to-even, so 6.5 gives 6 and 7.5 gives 8. Out-of-range
                ' values throw OverflowException.
                Return CInt(test)
            End Function

        End Class

        Public Class Debug

            ''' <summary>
            ''' Explicit values 0 to 3 make each name's Integer fixed.
            ''' </summary>
            Public Enum LogLevel
                NoLogging = 0
                Normal = 1
                Verbose = 2
                Debug = 3
            End Enum

            ''' <summary>
            ''' The EventLogEntryType member name, such as "Error", starts the text passed to Trace.
            ''' </summary>
            Public Shared Sub Log(ByVal Text As String, _
                    Optional ByVal Logtype As EventLogEntryType = EventLogEntryType.Information, _
                    Optional ByVal Level As LogLevel = LogLevel.Normal, _
                    Optional ByVal Success As Boolean = True, _
                    Optional ByVal WriteToEventLog As Boolean = True, _
                    Optional ByVal Filename As String = "", _
                    Optional ByVal WriteToConsole As Boolean = False, _
                    Optional ByVal IncludePrefix As Boolean = True, _
                    Optional ByVal IncludeTime As Boolean = True)
                ' Writes only through Trace with MODULE_NAME as the category, for example
                ' "Norvelin.WHMCS.ModuleCreate: Information: text". The call is removed when TRACE
                ' is not defined.
                Trace.Write(Logtype.ToString() & ": " & Text, MODULE_NAME)
            End Sub

        End Class

    End Class
End Namespace
