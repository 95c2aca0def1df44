Imports System
Imports System.Security.Cryptography

Namespace WHMCS
''' <summary>
''' Lijst met hulp routines
''' </summary>
''' <remarks></remarks>
Partial Public Class Helpers

    ''' <summary>
    ''' Only DBNull is mapped to Nothing; every other value, Nothing included, is returned
    ''' unchanged.
    ''' </summary>
    Public Shared Function CheckNull(ByVal Item As Object) As Object
        If Item Is DBNull.Value Then Return Nothing Else Return Item
    End Function
#Region " ROUTINES CSTREX, CBOOLEX, CINTEX "
    ''' <summary>
    ''' Convert ExpressionValue to String
    ''' </summary>
    ''' <param name="test">The expression to be converted to a nullable data type.</param>
    ''' <returns>Return a String. If the ExpressionValue contains DBNull, then CStrEx return String.Empty,otherwise the return value of CStr() is returned. .</returns>
    ''' <remarks></remarks>
    Public Shared Function CStrEx(ByVal test As Object) As String
        ' DBNull gives an empty string instead of going through CStr.
        If IsDBNull(test) Then
            Return String.Empty
        End If
        Return CStr(test)
    End Function
    ''' <summary>
    ''' Convert ExpressionValue to Boolean
    ''' </summary>
    ''' <param name="test">The expression to be converted to a nullable data type.</param>
    ''' <returns>Return Boolean, If ExpressionValue contains DBNull, then CBoolEx return False, otherwise the return value of CBool() is returned.</returns>
    ''' <remarks></remarks>
    Public Shared Function CBoolEx(ByVal test As Object) As Boolean
        If IsDBNull(test) Then
            Return False
        End If
        ' Numeric input goes through CInt first, so any non-zero number is True and zero is False;
        ' for example "2" gives True and "0" gives False.
        If test IsNot DBNull.Value AndAlso IsNumeric(test) Then
            Return CType(CInt(test), Boolean)
        End If
        Return CBool(test)
    End Function
    ''' <summary>
    ''' Convert ExpressionValue to integer
    ''' </summary>
    ''' <param name="test">The expression to be converted to a nullable data type.</param>
    ''' <returns>Return an integer. If ExpressionValue contains DBNull, then CIntEx return 0 otherwise the return value of CInt() is returned</returns>
    ''' <remarks></remarks>
    Public Shared Function CIntEx(ByVal test As Object) As Integer
        ' DBNull gives 0; anything else goes through CInt, which rounds fractions and throws on
        ' non-numeric text.
        If IsDBNull(test) Then
            Return 0
        End If
        Return CInt(test)
    End Function
#End Region

End Class
End Namespace
