' Posts a request object to a remote API as a URL-encoded form and returns the raw reply.
' PostRequest writes the configured username and an MD5 hex hash of the password, then each
' readable public property of the request object gathered by GetProperties, all through PostData,
' before reading the response. The request stream has to be closed before GetResponse is called,
' since the body is complete only then. ReportProperties repeats the property dump found in
' ObjectDebug.
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports System.Reflection

Namespace WHMCS
Public Class API

#Region "Settings Classes"
    Public Class Settings
        Public Url As String = ""
        Public Username As String = ""
        Public Password As String = ""
    End Class

#End Region

#Region "Enumerations"

    Public Enum ResponseTypes
        XML = 0
        NVP = 1
        JSON = 2
    End Enum

    Public Enum StatusTypes
        Active = 0
        Inactive = 1
        Closed = 2
    End Enum
#End Region

#Region "Public Methods"

    Public Shared Function PostRequest(WHMCSObject As Object, ByRef Settings As Settings, Optional HttpUsername As String = "", Optional HttpPassword As String = "") As Response
        Dim APIURL As String = Settings.Url.Trim()

        ' Create a request using a URL that can receive a post.   
        Dim request As WebRequest = WebRequest.Create(APIURL)
        ' HTTP Basic credentials are attached only when either optional argument is non-empty;
        ' they are separate from the API username and password posted in the body.
        If HttpUsername <> "" Or HttpPassword <> "" Then
            Dim AuthCache As New CredentialCache
            ' Set the credentials which are to be associated with this Uri.
            AuthCache.Add(New Uri(APIURL), "Basic", New System.Net.NetworkCredential(HttpUsername, HttpPassword))
            request.Credentials = AuthCache
        End If

        ' Set the Method property of the request to POST.   
        request.Method = "Post"
        request.ContentType = "application/x-www-form-urlencoded"
        ' Get the request stream.   
        Dim dataStream As Stream = request.GetRequestStream()
        ' Create POST data and convert it to a byte array.   


        PostData(dataStream, "Username", Settings.Username.Trim())
        ' The password is sent as the lowercase hex MD5 of its trimmed text, never in plain form.
        PostData(dataStream, "Password", MD5(Settings.Password.Trim()))
        ' Hashtable order is not defined, so the order of these fields in the body can vary;
        ' GetProperties drops properties whose value is Nothing or whose getter throws.
        Dim WHMCSObjectProperties As Hashtable = GetProperties(WHMCSObject)
        For Each MyDictionaryEntry As DictionaryEntry In WHMCSObjectProperties
            If MyDictionaryEntry.Key.ToString().ToLower() = "responsetype" Then
                ' An enum value such as ResponseTypes.JSON arrives as "JSON" from ToString and is
                ' sent as "json"; this changes only the local copy of the entry used on the next
                ' line.
                MyDictionaryEntry.Value = MyDictionaryEntry.Value.ToString.ToLower
            End If
            PostData(dataStream, MyDictionaryEntry.Key.ToString(), MyDictionaryEntry.Value.ToString())
        Next

        ' Close the Stream object.
        dataStream.Close()
        ' Get the response.   
        Dim reader As New StreamReader(request.GetResponse().GetResponseStream())
        ' Read the content.
        Dim responseFromServer As String = reader.ReadToEnd()
        ' Closing the reader closes the response stream and frees the connection.
        reader.Close()
        Dim FinalResponse As New Response

        ' The body is stored unparsed in Xml, whatever ResponseType was asked for.
        FinalResponse.Xml = responseFromServer

        Return FinalResponse
    End Function

    Private Shared Sub PostData(ByRef RequestStream As Stream, Name As String, Value As String)
        Dim encoding As New System.Text.ASCIIEncoding()
        ' Each field is prefixed with "&", so the body starts "&username=..."; names are
        ' lowercased, so a property Action is sent as action.
        Dim byteArray As Byte() = encoding.GetBytes("&" & WebUtility.UrlEncode(Name.ToLower()) & "=" & WebUtility.UrlEncode(Value))
        RequestStream.Write(byteArray, 0, byteArray.Length)
    End Sub

    Public Shared Function MD5(input As String) As String
        Dim md5Obj As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim bytesToHash As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
        bytesToHash = md5Obj.ComputeHash(bytesToHash)
        Dim b As Byte

        Dim sb As New System.Text.StringBuilder()


        For Each b In bytesToHash
            sb.Append(b.ToString("x2"))
        Next

        ' Each hash byte becomes two lowercase hex digits, giving 32 characters for the 16-byte
        ' hash.
        MD5 = sb.ToString()
    End Function

    Public Shared Function GetProperties(pObject As [Object]) As Hashtable
        Dim MyHashTable As New Hashtable
        Dim pro As PropertyInfo

        For Each pro In pObject.[GetType]().GetProperties()
            Try
                ' ToString on a Nothing value throws, as does Add on a duplicate name, so both
                ' cases are skipped silently by the empty Catch.
                MyHashTable.Add(pro.Name, pro.GetValue(pObject, Nothing).ToString())
            Catch e As Exception
            End Try
        Next
        GetProperties = MyHashTable
    End Function

    Public Shared Function ReportProperties(pObject As [Object]) As [String]
        Dim pro As PropertyInfo
        Dim ReportText As String = ""
        Dim maxlen As Integer
        Dim padding As Integer

        ReportText = ReportText & "--- Property Report for " & pObject.[GetType]().ToString() & " ---<br/>" & vbNewLine

        For Each pro In pObject.[GetType]().GetProperties()
            If pro.Name.Length > maxlen Then
                maxlen = pro.Name.Length
            End If
        Next

        For Each pro In pObject.[GetType]().GetProperties()
            Try
                padding = maxlen - pro.Name.Length + 1
                ReportText = ReportText & "Property " & pro.Name & Space(padding) & " Value: " & pro.GetValue(pObject, Nothing).ToString() & "<br/>" & vbNewLine
            Catch e As Exception
                ReportText = ReportText & "Property " & pro.Name & Space(padding) & " Value: Unknown<br/>" & vbNewLine
            End Try
        Next

        ReportText = ReportText & "--- End of Property Report for " & pObject.[GetType]().ToString() & " ---<br/>" & vbNewLine

        Return ReportText
    End Function

#End Region

End Class
End Namespace
