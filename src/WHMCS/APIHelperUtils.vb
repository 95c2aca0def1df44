' Static helpers for reading files, Base64 conversion and building a PHP serialized array from a
' NameValueCollection; GetBase64SerializedArray chains BuildPhpArray into EncodeTo64.
' ConvertCountryToTwoLetterName is the only instance method.
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Collections.Specialized
Imports System.Math
Imports System.IO

Namespace WHMCS
Public Class APIHelperUtils
    Public Shared Function GetFileContents(FullPath As String, Optional ByRef ErrInfo As String = "") As String
        Dim strContents As String = ""
        Dim objReader As StreamReader
        Try
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ' Failure is reported through ErrInfo with an empty result, so callers cannot tell an
            ' empty file from a failed read without checking ErrInfo.
            ErrInfo = Ex.Message
            Return ""
        End Try
    End Function

    Public Shared Function Base64Encode(TextArray As String) As String
        Dim BinF As New BinaryFormatter
        Dim s As New MemoryStream()
        ' Unlike EncodeTo64, this encodes the BinaryFormatter serialization of the string object,
        ' not its characters alone.
        BinF.Serialize(s, TextArray)
        Dim arrayBytes() As Byte = s.ToArray()
        Dim dataToStore As String = Convert.ToBase64String(arrayBytes)
        Return dataToStore
    End Function

    Public Shared Function EncodeTo64(TextToEncode As String) As String
        Dim toEncodeAsBytes As Byte()
        Dim returnValue As [String]

        ' ASCII encoding turns any character above 127 into "?" before encoding.
        toEncodeAsBytes = System.Text.Encoding.ASCII.GetBytes(TextToEncode)
        returnValue = System.Convert.ToBase64String(toEncodeAsBytes)
        EncodeTo64 = returnValue
    End Function

    Public Shared Function DecodeFrom64(EncodedData As String) As String
        Dim encodedDataAsBytes As Byte()
        Dim returnValue As [String]

        encodedDataAsBytes = System.Convert.FromBase64String(EncodedData)
        ' Decoded bytes above 127 also come back as "?".
        returnValue = System.Text.Encoding.ASCII.GetString(encodedDataAsBytes)
        DecodeFrom64 = returnValue
    End Function

    Public Shared Function BuildPhpArray(nvCol As Specialized.NameValueCollection) As String
        Dim intLength As Integer = nvCol.Count

        If intLength < 0 Then Return "NO DATA"

        Dim ArrayData As String = ""
        ' Output follows PHP serialize format; for keys "1" and "name" with values "ab" and "x" it
        ' gives a:2:{i:1;s:2:"ab";s:4:"name";s:1:"x";}.
        ArrayData = ArrayData & "a:" & intLength & ":{"

        For intCount As Integer = 0 To nvCol.Count - 1
            ' Whole-number keys are written as integer keys, without a length.
            If Long.TryParse(nvCol.Keys.Item(intCount).ToString(), Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, Nothing) Then
                ArrayData = ArrayData & "i:" & nvCol.Keys.Item(intCount).ToString() & ";"
            Else
                ArrayData = ArrayData & "s:" & nvCol.Keys.Item(intCount).Length.ToString() & ":""" & nvCol.Keys.Item(intCount).ToString() & """;"
            End If
            ' Item by index returns a key's values joined by commas when it has more than one.
            ArrayData = ArrayData & "s:" & nvCol.Item(intCount).Length.ToString() & ":""" & nvCol.Item(intCount).ToString() & """;"
        Next

        ArrayData = ArrayData & "}"

        Return ArrayData
    End Function
    Public Shared Function GetBase64SerializedArray(nvCol As Specialized.NameValueCollection) As String
        Return EncodeTo64(BuildPhpArray(nvCol))
    End Function

    Public Function ConvertCountryToTwoLetterName(ByVal name As String) As String

        If name.Length = 0 Then
            Throw New ArgumentException("country name missing")
        End If
        ' Matching is case-insensitive by uppercasing both sides, so "germany" matches the English
        ' name Germany and returns "DE"; the first culture whose region matches wins, and an
        ' unmatched name returns an empty string.
        name = name.ToUpper()

        Dim ciCollection As System.Globalization.CultureInfo() = _
                System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.SpecificCultures)

        For Each ci As System.Globalization.CultureInfo In ciCollection

            Dim ri As System.Globalization.RegionInfo = New System.Globalization.RegionInfo(ci.Name)
            If (ri.EnglishName.ToUpper() = name) Then
                Return ri.TwoLetterISORegionName
            End If
        Next
        Return ""
    End Function
End Class
End Namespace
