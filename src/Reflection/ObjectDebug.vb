' Builds an HTML-friendly text dump of an object's public properties, framed by header and footer
' lines naming its runtime type; a first pass finds the longest name so the second pass can pad
' every name to one width.
Imports System.Reflection

Namespace Reflection
Public Class ObjectDebug

    Public Shared Function ReportProperties(pObject As [Object]) As [String]
        Dim maxlen As Integer
        Dim ReportText As String = ""

        ReportText = ReportText & "--- Property Report for " & pObject.[GetType]().ToString() & " ---<br/>" & vbNewLine

        Dim pro As PropertyInfo
        Dim padding As Integer

        For Each pro In pObject.[GetType]().GetProperties()
            If pro.Name.Length > maxlen Then
                maxlen = pro.Name.Length
            End If
        Next

        For Each pro In pObject.[GetType]().GetProperties()
            Try
                ' With names Url and Password, maxlen is 8, so Url gets 6 spaces and Password gets
                ' 1.
                padding = maxlen - pro.Name.Length + 1
                ReportText = ReportText & "Property " & pro.Name & Space(padding) & " Value: " & pro.GetValue(pObject, Nothing).ToString() & "<br/>" & vbNewLine
            Catch e As Exception
                ReportText = ReportText & "Property " & pro.Name & Space(padding) & " Value: Unknown<br/>" & vbNewLine
            End Try
        Next

        ReportText = ReportText & "--- End of Property Report for " & pObject.[GetType]().ToString() & " ---<br/>" & vbNewLine

        Return ReportText
    End Function

End Class
End Namespace
