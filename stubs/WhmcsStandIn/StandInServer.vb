' A stand-in for the WHMCS billing server, which can't be had here: a small HTTP server on
' 127.0.0.1 that answers the XML API actions the Norvelin library posts, from data held in memory
' for the life of the process (clients added through it; products, invoices and hosting accounts
' read from a data file at start).
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Public Class StandInServer

    Private ReadOnly _listener As New HttpListener
    Private ReadOnly _username As String
    Private ReadOnly _password As String
    Private ReadOnly _httpUsername As String
    Private ReadOnly _httpPassword As String
    Private ReadOnly _clients As New List(Of Dictionary(Of String, String))
    Private ReadOnly _products As New List(Of XElement)
    Private ReadOnly _invoices As New List(Of XElement)
    Private ReadOnly _accounts As New List(Of XElement)
    Private ReadOnly _activity As New List(Of XElement)

    Private Shared ReadOnly DetailNames As String() = {"id", "userid", "firstname", "lastname", "companyname", "email",
        "address1", "address2", "city", "state", "postcode", "country", "countryname", "phonenumber", "notes", "password",
        "currency", "securityqid", "securityqans", "groupid", "status", "credit", "taxexempt", "latefeeoveride",
        "overideduenotices", "language", "lastlogin", "billingcid", "currency_code", "cctype", "cclastfour",
        "separateinvoices", "disableautocc"}

    Public Sub New(port As Integer, username As String, password As String, Optional dataFile As String = "",
                   Optional httpUsername As String = "", Optional httpPassword As String = "")
        _listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        _username = username
        _password = password
        _httpUsername = httpUsername
        _httpPassword = httpPassword
        If dataFile <> "" Then
            Dim data = XDocument.Load(dataFile).Root
            _products.AddRange(data.Elements("product"))
            _invoices.AddRange(data.Elements("invoice"))
            _accounts.AddRange(data.Elements("account"))
        End If
    End Sub

    Public Sub Start()
        _listener.Start()
        Dim loopThread As New Thread(AddressOf Serve) With {.IsBackground = True}
        loopThread.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Sub Serve()
        Do
            Dim context As HttpListenerContext
            Try
                context = _listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Handle(context)
        Loop
    End Sub

    Private Sub Handle(context As HttpListenerContext)
        Dim fields As New Dictionary(Of String, String)
        Using reader As New StreamReader(context.Request.InputStream)
            For Each pair In reader.ReadToEnd().Split("&"c, StringSplitOptions.RemoveEmptyEntries)
                Dim parts = pair.Split("="c, 2)
                fields(WebUtility.UrlDecode(parts(0))) = If(parts.Length > 1, WebUtility.UrlDecode(parts(1)), "")
            Next
        End Using
        If _httpUsername <> "" AndAlso context.Request.Headers("Authorization") <>
                "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(_httpUsername & ":" & _httpPassword)) Then
            context.Response.StatusCode = 401
            context.Response.AddHeader("WWW-Authenticate", "Basic realm=""WHMCS stand-in""")
            context.Response.Close()
            Return
        End If
        Dim body = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & Answer(fields).ToString(SaveOptions.DisableFormatting))
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

    Private Function Answer(f As Dictionary(Of String, String)) As XElement
        Dim action = Field(f, "action")
        Dim reply As New XElement("whmcsapi", New XAttribute("version", "5.0.3"), New XElement("action", action), New XElement("result", "success"))
        Try
            If Field(f, "username") <> _username OrElse Field(f, "password") <> Md5Hex(_password) Then Throw New InvalidOperationException("Authentication Failed")
            Select Case action
                Case "addclient" : AddClient(f, reply)
                Case "getclients" : GetClients(f, reply)
                Case "getclientsdetails" : GetClientsDetails(f, reply)
                Case "validatelogin" : ValidateLogin(f, reply)
                ' Here decryptpassword only Base64-decodes password2, which undoes the encoding in
                ' DetailValue; WHMCS instead decrypts with its installation's own encryption key.
                Case "decryptpassword" : reply.Add(New XElement("password", Encoding.UTF8.GetString(Convert.FromBase64String(Field(f, "password2")))))
                Case "domainwhois" : DomainWhois(f, reply)
                Case "getproducts" : GetProducts(f, reply)
                Case "getinvoice" : reply.Add(FindInvoice(Num(f, "invoiceid")).Elements())
                Case "getinvoices" : GetInvoices(f, reply)
                ' getstats returns only three figures computed from memory, whereas the GetStats
                ' reply of WHMCS carries many more totals.
                Case "getstats" : GetStats(reply)
                Case "modulecreate" : ModuleCreate(f)
                Case "getactivitylog" : reply.Add(New XElement("activity", Paged(_activity, f, reply, False)))
                Case Else : Throw New InvalidOperationException("Command Not Found")
            End Select
        Catch ex As Exception
            Return New XElement("whmcsapi", New XAttribute("version", "5.0.3"), New XElement("action", action),
                                New XElement("result", "error"), New XElement("message", ex.Message))
        End Try
        Return reply
    End Function

    Private Sub AddClient(f As Dictionary(Of String, String), reply As XElement)
        If Field(f, "firstname") = "" OrElse Field(f, "lastname") = "" OrElse Field(f, "email") = "" Then
            Throw New InvalidOperationException("You did not enter a first name, last name and email address")
        End If
        If FindClient(0, Field(f, "email")) IsNot Nothing Then Throw New InvalidOperationException("A client already exists with that email address")
        Dim client As New Dictionary(Of String, String)(f)
        client.Remove("username")
        client.Remove("password")
        client("id") = (_clients.Count + 1).ToString()
        client("datecreated") = Date.Today.ToString("yyyy-MM-dd")
        client("status") = "Active"
        _clients.Add(client)
        Record("Client Added - User ID: " & client("id"))
        reply.Add(New XElement("clientid", client("id")))
    End Sub

    Private Sub GetClients(f As Dictionary(Of String, String), reply As XElement)
        Dim search = Field(f, "search")
        Dim found = _clients.Where(Function(c) {"firstname", "lastname", "companyname", "email"}.Any(
            Function(k) Field(c, k).Contains(search, StringComparison.OrdinalIgnoreCase))).ToList()
        reply.Add(New XElement("clients", Paged(found, f, reply, True).Select(Function(c) New XElement("client",
            {"id", "firstname", "lastname", "companyname", "email", "datecreated", "groupid", "status"}.Select(
                Function(k) New XElement(k, Field(c, k, If(k = "groupid", "0", ""))))))))
    End Sub

    Private Sub GetClientsDetails(f As Dictionary(Of String, String), reply As XElement)
        Dim client = FindClient(Num(f, "clientid"), Field(f, "email"))
        If client Is Nothing Then Throw New InvalidOperationException("Client Not Found")
        reply.Add(New XElement("client", DetailNames.Select(Function(k) New XElement(k, DetailValue(client, k)))))
    End Sub

    Private Shared Function DetailValue(client As Dictionary(Of String, String), name As String) As String
        Select Case name
            Case "userid" : Return client("id")
            Case "password" : Return Convert.ToBase64String(Encoding.UTF8.GetBytes(Field(client, "password2")))
            Case "currency", "securityqid", "groupid", "billingcid", "credit" : Return Field(client, name, "0")
            Case Else : Return Field(client, name)
        End Select
    End Function

    Private Sub ValidateLogin(f As Dictionary(Of String, String), reply As XElement)
        Dim client = FindClient(0, Field(f, "email"))
        If client Is Nothing OrElse Field(client, "password2") <> Field(f, "password2") Then
            Throw New InvalidOperationException("Email or Password Invalid")
        End If
        reply.Add(New XElement("userid", client("id")))
    End Sub

    ''' <summary>
    ''' Availability is judged only by whether an added client's email is at the domain, whereas
    ''' WHMCS looks the domain up through WHOIS servers.
    ''' </summary>
    Private Sub DomainWhois(f As Dictionary(Of String, String), reply As XElement)
        Dim domain = Field(f, "domain")
        If Not domain.Contains("."c) Then Throw New InvalidOperationException("Domain not valid")
        Dim taken = _clients.Any(Function(c) Field(c, "email").EndsWith("@" & domain, StringComparison.OrdinalIgnoreCase))
        reply.Add(New XElement("status", If(taken, "unavailable", "available")))
    End Sub

    Private Sub GetProducts(f As Dictionary(Of String, String), reply As XElement)
        Dim pid = Num(f, "pid"), gid = Num(f, "gid"), moduleName = Field(f, "module")
        Dim found = _products.Where(Function(p) (pid = 0 OrElse CInt(p.Element("pid")) = pid) AndAlso
            (gid = 0 OrElse CInt(p.Element("gid")) = gid) AndAlso (moduleName = "" OrElse p.Element("module").Value = moduleName)).ToList()
        reply.Add(New XElement("totalresults", found.Count), New XElement("products", found))
    End Sub

    Private Function FindInvoice(id As Integer) As XElement
        Dim invoice = _invoices.FirstOrDefault(Function(i) CInt(i.Element("invoiceid")) = id)
        If invoice Is Nothing Then Throw New InvalidOperationException("Invoice ID Not Found")
        Return invoice
    End Function

    Private Sub GetInvoices(f As Dictionary(Of String, String), reply As XElement)
        Dim userId = Num(f, "userid"), status = Field(f, "status")
        Dim found = _invoices.Where(Function(i) (userId = 0 OrElse CInt(i.Element("userid")) = userId) AndAlso
            (status = "" OrElse String.Equals(i.Element("status").Value, status, StringComparison.OrdinalIgnoreCase))).ToList()
        reply.Add(New XElement("invoices", Paged(found, f, reply, True)))
    End Sub

    Private Sub GetStats(reply As XElement)
        Dim paid = _invoices.Where(Function(i) i.Element("status").Value = "Paid").Sum(Function(i) Decimal.Parse(i.Element("total").Value, CultureInfo.InvariantCulture))
        reply.Add(New XElement("clientcount", _clients.Count),
                  New XElement("paidtotal", paid.ToString("0.00", CultureInfo.InvariantCulture)),
                  New XElement("unpaidinvoices", _invoices.Where(Function(i) i.Element("status").Value = "Unpaid").Count()))
    End Sub

    ''' <summary>
    ''' Only marks the account Active and logs it, whereas WHMCS runs the product's provisioning
    ''' module, which can itself fail.
    ''' </summary>
    Private Sub ModuleCreate(f As Dictionary(Of String, String))
        Dim account = _accounts.FirstOrDefault(Function(a) CInt(a.Element("id")) = Num(f, "accountid"))
        If account Is Nothing Then Throw New InvalidOperationException("Service ID not found")
        account.Element("status").Value = "Active"
        Record("Module Create Successful - Service ID: " & account.Element("id").Value)
    End Sub

    ''' <summary>Adds totalresults (and, for a listing, startnumber and numreturned) and returns the page that limitstart and limitnum ask for; limitnum 0 means 25.</summary>
    Private Shared Function Paged(Of T)(items As List(Of T), f As Dictionary(Of String, String), reply As XElement, listing As Boolean) As List(Of T)
        Dim count = Num(f, "limitnum")
        Dim page = items.Skip(Num(f, "limitstart")).Take(If(count > 0, count, 25)).ToList()
        reply.Add(New XElement("totalresults", items.Count))
        If listing Then reply.Add(New XElement("startnumber", Num(f, "limitstart")), New XElement("numreturned", page.Count))
        Return page
    End Function

    ''' <summary>
    ''' Only addclient and modulecreate record entries here, while WHMCS writes many more kinds of
    ''' event to its activity log.
    ''' </summary>
    Private Sub Record(description As String)
        _activity.Add(New XElement("entry", New XElement("id", _activity.Count + 1),
            New XElement("date", Date.Now.ToString("yyyy-MM-dd HH:mm:ss")), New XElement("description", description)))
    End Sub

    Private Function FindClient(id As Integer, email As String) As Dictionary(Of String, String)
        If id > 0 Then Return _clients.FirstOrDefault(Function(c) c("id") = id.ToString())
        If email = "" Then Return Nothing
        Return _clients.FirstOrDefault(Function(c) String.Equals(Field(c, "email"), email, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function Field(f As Dictionary(Of String, String), name As String, Optional fallback As String = "") As String
        Dim value As String = Nothing
        Return If(f.TryGetValue(name, value) AndAlso value <> "", value, fallback)
    End Function

    Private Shared Function Num(f As Dictionary(Of String, String), name As String) As Integer
        Dim value As Integer
        Integer.TryParse(Field(f, name), value)
        Return value
    End Function

    Private Shared Function Md5Hex(text As String) As String
        Return Convert.ToHexString(MD5.HashData(Encoding.UTF8.GetBytes(text))).ToLowerInvariant()
    End Function

End Class
