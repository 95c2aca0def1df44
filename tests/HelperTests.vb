Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Norvelin.WHMCS
Imports Xunit

Public Class HelperTests

    <Fact>
    Public Sub ParseXmlNestsAndListsRepeatedElements()
        ' Nested elements become a Hashtable and repeated ones a List(Of Hashtable); an item
        ' holding only text is wrapped as a Hashtable keyed "#text", which is how the third item
        ' is read.
        Dim h = Norvelin.Xml.Helpers.ParseXml("<r><a>1</a><b><c>x</c></b><item><id>1</id></item><item><id>2</id></item><item>3</item></r>")
        Assert.Equal("1", CStr(h("a")))
        Assert.Equal("x", CStr(DirectCast(h("b"), Hashtable)("c")))
        Dim items = DirectCast(h("item"), List(Of Hashtable))
        Assert.Equal(New Object() {"1", "2", "3"}, {items(0)("id"), items(1)("id"), items(2)("#text")})
    End Sub

    <Fact>
    Public Sub WrapperOutputParsesBack()
        ' The notes value holds braces, an ampersand and a tag, and the round trip expects this
        ' text back unchanged.
        Dim inner As New Hashtable From {{"id", "4"}, {"email", "d@d.test"}, {"notes", "{0} & <b>"}}
        Dim items As New List(Of Hashtable) From {New Hashtable From {{"id", "5"}}, New Hashtable From {{"id", "6"}}}
        Dim source As New Hashtable From {{"action", "getclients"}, {"result", "success"}, {"client", inner}, {"item", items}}
        Dim back = Norvelin.Xml.Helpers.ParseXml(Norvelin.Xml.Helpers.HashtableToXmlandWrapper(source))
        Assert.Equal("getclients", CStr(back("action")))
        Assert.Equal("success", CStr(back("result")))
        Dim client = DirectCast(back("client"), Hashtable)
        Assert.Equal(New Object() {"4", "d@d.test", "{0} & <b>"}, {client("id"), client("email"), client("notes")})
        Dim repeated = DirectCast(back("item"), List(Of Hashtable))
        Assert.Equal(New Object() {"5", "6"}, {repeated(0)("id"), repeated(1)("id")})
    End Sub

    <Fact>
    Public Sub BuildsPhpArraysAndBase64()
        Dim nv As New NameValueCollection From {{"name", "bob"}, {"5", "x"}}
        Dim php = APIHelperUtils.BuildPhpArray(nv)
        ' In PHP serialize form, a:2 is the entry count, s:4:"name" is a 4-character string key,
        ' and the key "5" is written as the integer key i:5 because it is numeric.
        Assert.Equal("a:2:{s:4:""name"";s:3:""bob"";i:5;s:1:""x"";}", php)
        Assert.Equal("a:0:{}", APIHelperUtils.BuildPhpArray(New NameValueCollection))
        ' GetBase64SerializedArray is expected to be Base64 of exactly the BuildPhpArray text,
        ' since decoding it gives php back.
        Assert.Equal(php, APIHelperUtils.DecodeFrom64(APIHelperUtils.GetBase64SerializedArray(nv)))

        Dim bytes = Convert.FromBase64String(APIHelperUtils.Base64Encode("hello"))
#Disable Warning SYSLIB0011
        Assert.Equal("hello", CStr(New BinaryFormatter().Deserialize(New MemoryStream(bytes))))
#Enable Warning SYSLIB0011
    End Sub

    <Fact>
    Public Sub GetFileContentsReadsOrReportsError()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "line one")
        Assert.Equal("line one", APIHelperUtils.GetFileContents(path))
        File.Delete(path)
        Dim info As String = ""
        ' With the file deleted the read fails, so the return is empty and info, passed by
        ' reference, is expected to receive a non-empty message.
        Assert.Equal("", APIHelperUtils.GetFileContents(path, info))
        Assert.NotEqual("", info)
    End Sub

    <Fact>
    Public Sub ConvertsCountryNames()
        Dim utils As New APIHelperUtils
        Assert.Equal("DE", utils.ConvertCountryToTwoLetterName("germany"))
        Assert.Equal("", utils.ConvertCountryToTwoLetterName("Nowhereland"))
        Assert.Throws(Of ArgumentException)(Function() utils.ConvertCountryToTwoLetterName(""))
    End Sub

    ''' <summary>
    ''' The three properties cover a set value, a Nothing value and a getter that throws; the last
    ''' two are both expected to print as Unknown.
    ''' </summary>
    Private Class Sample
        Public Property Url As String = "http://x"
        Public Property LongName As String = Nothing
        Public ReadOnly Property Broken As String
            Get
                Throw New InvalidOperationException()
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ReportsPropertiesAlignedWithUnknowns()
        ' Five non-empty lines are expected, with the properties at indexes 1 to 3; each name is
        ' padded to 10 characters, the length of LongName plus two, so Url gets 7 spaces and
        ' Broken 4.
        Dim lines = Norvelin.Reflection.ObjectDebug.ReportProperties(New Sample).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(5, lines.Length)
        Assert.Equal("Property Url       Value: http://x<br/>", lines(1))
        Assert.Equal("Property LongName  Value: Unknown<br/>", lines(2))
        Assert.Equal("Property Broken    Value: Unknown<br/>", lines(3))
        ' The expected value is the well-known MD5 of "abc" in lowercase hex, the same form the
        ' server compares against in Md5Hex.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", API.MD5("abc"))
    End Sub

    <Fact>
    Public Sub ConversionHelpersMapDbNull()
        ' "2" counts as true, so a nonzero value other than 1 still gives True, while DBNull maps
        ' to False, 0 and an empty string.
        Assert.True(Helpers.CBoolEx("2"))
        Assert.False(Helpers.CBoolEx("0"))
        Assert.False(Helpers.CBoolEx(DBNull.Value))
        Assert.Equal(0, Helpers.CIntEx(DBNull.Value))
        Assert.Equal("", Helpers.CStrEx(DBNull.Value))
    End Sub

End Class
