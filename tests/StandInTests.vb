Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Norvelin.WHMCS
Imports WhmcsStandIn
Imports Xunit

''' <summary>Posts every request class through API.PostRequest to the WHMCS stand-in, started afresh for each test.</summary>
Public Class StandInTests
    Implements IDisposable

    ''' <summary>
    ''' Holds every server started in a test, including the guarded one, so that Dispose can close
    ''' them all.
    ''' </summary>
    Private ReadOnly _servers As New List(Of StandInServer)
    Private ReadOnly _settings As API.Settings

    ''' <summary>
    ''' xUnit creates a new instance of this class for each test, so each test gets its own server
    ''' with no clients and ids starting at 1.
    ''' </summary>
    Public Sub New()
        _settings = StartServer("", "")
    End Sub

    Private Function StartServer(httpUsername As String, httpPassword As String) As API.Settings
        ' Binding to port 0 lets the OS choose a free port, which is read back and released for
        ' the server to take.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' data.xml beside the test binaries supplies the products, invoices and accounts the later
        ' tests expect, such as invoice 1003 and account 501.
        Dim server As New StandInServer(port, "admin", "secret", Path.Combine(AppContext.BaseDirectory, "data.xml"), httpUsername, httpPassword)
        server.Start()
        _servers.Add(server)
        ' The password is given in plain text, but the server accepts only the MD5 hex of
        ' "secret", so these tests succeed only if PostRequest sends the hash.
        Return New API.Settings With {.Url = "http://127.0.0.1:" & port & "/", .Username = "admin", .Password = "secret"}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _servers.ForEach(Sub(s) s.Stop())
    End Sub

    Private Function Post(request As Object) As Response
        Return API.PostRequest(request, _settings)
    End Function

    Private Shared Function Value(r As Response, name As String) As String
        Return CStr(r.ReturnedVariables(name))
    End Function

    Private Sub AddTwoClients()
        ' Client ids follow the count of clients, so on a fresh server Ann gets 1 and Bob gets 2;
        ' later tests rely on these ids.
        Assert.Equal("1", Value(Post(New AddClient With {.FirstName = "Ann", .LastName = "Adams", .CompanyName = "Adams Ltd", .Email = "ann@adams.test", .Password2 = "annpw"}), "clientid"))
        Assert.Equal("2", Value(Post(New AddClient With {.FirstName = "Bob", .LastName = "Brown", .Email = "bob@brown.test", .Password2 = "bobpw"}), "clientid"))
    End Sub

    <Fact>
    Public Sub AddsClientsAndListsThemWithSearchAndLimit()
        AddTwoClients()
        ' Search ignores case, so ADAMS matches Ann's last name, company and email, and she is
        ' still counted once.
        Dim searched = Post(New GetClients With {.Search = "ADAMS"})
        Assert.Equal("getclients", searched.Action)
        Assert.True(searched.Success)
        Assert.Equal(1, searched.TotalResults)
        Assert.Equal("ann@adams.test", searched.Clients(0).EMail)
        Assert.Equal(API.StatusTypes.Active, searched.Clients(0).Status)

        ' With two clients, limitstart 1 and limitnum 1 skip Ann and return Bob alone, giving
        ' totalresults 2, startnumber 1 and numreturned 1.
        Dim limited = Post(New GetClients With {.LimitNum = 1, .LimitStart = 1})
        Assert.Equal({2, 1, 1}, {limited.TotalResults, limited.StartNumber, limited.NumberReturned})
        Assert.Equal("Brown", limited.Clients(0).Lastname)
    End Sub

    <Fact>
    Public Sub GetsClientDetails()
        AddTwoClients()
        Dim details = Post(New GetClientsDetails With {.ClientId = 2}).ClientDetails
        Assert.Equal({"Bob", "Brown", "bob@brown.test"}, {details.FirstName, details.LastName, details.Email})
        Assert.Equal(2, details.Id)
    End Sub

    <Fact>
    Public Sub ValidatesLoginAndDecryptsPassword()
        AddTwoClients()
        Dim login = Post(New ValidateLogin("ann@adams.test", "annpw"))
        Assert.True(login.Success)
        Assert.Equal("1", Value(login, "userid"))
        Assert.False(Post(New ValidateLogin("ann@adams.test", "wrong")).Success)

        ' An id of 0 makes the lookup fall back to the email, and the stored password it returns
        ' should decrypt back to the original text.
        Dim stored = Post(New GetClientsDetails(0, "bob@brown.test")).ClientDetails.Password
        Assert.Equal("bobpw", Value(Post(New DecryptPassword(stored)), "password"))
    End Sub

    <Fact>
    Public Sub LooksUpDomains()
        AddTwoClients()
        ' The server marks a domain as taken when a client's email uses it, so adams.test is
        ' unavailable once Ann is added.
        Assert.Equal("unavailable", Value(Post(New DomainWHOIS("adams.test")), "status"))
        Assert.Equal("available", Value(Post(New DomainWHOIS("free.test")), "status"))
    End Sub

    <Fact>
    Public Sub ListsProductsOfOneGroup()
        ' Only one product in data.xml has group 2, and the product names are checked in Test.
        Dim products = Post(New GetProducts With {.GID = 2})
        Assert.Equal(1, products.TotalResults)
        Assert.Contains("Virtual Server", products.Test)
        Assert.DoesNotContain("Starter Hosting", products.Test)
    End Sub

    <Fact>
    Public Sub GetsInvoices()
        Dim invoice = Post(New GetInvoice(1003))
        Assert.Equal({"2", "Paid", "25.50"}, {Value(invoice, "userid"), Value(invoice, "status"), Value(invoice, "total")})
        ' Invoice 9 is not in the data, so the server's "Invoice ID Not Found" error gives Success
        ' false.
        Assert.False(Post(New GetInvoice(9)).Success)

        Dim ofClient = Post(New GetInvoices With {.UserID = 1})
        Assert.Equal(2, ofClient.TotalResults)
        Dim rows = DirectCast(DirectCast(ofClient.ReturnedVariables("invoices"), Hashtable)("invoice"), List(Of Hashtable))
        Assert.Equal({"1001", "1002"}, rows.Select(Function(r) CStr(r("invoiceid"))).ToArray())
    End Sub

    <Fact>
    Public Sub ComputesStats()
        AddTwoClients()
        Dim stats = Post(New GetStats)
        ' The paid total of 35.50 includes the 25.50 of invoice 1003, and the unpaid count comes
        ' from data.xml; the client count is the two clients just added.
        Assert.Equal({"2", "35.50", "1"}, {Value(stats, "clientcount"), Value(stats, "paidtotal"), Value(stats, "unpaidinvoices")})
    End Sub

    <Fact>
    Public Sub CreatesModulesAndLogsChanges()
        AddTwoClients()
        Assert.True(Post(New ModuleCreate(501)).Success)
        Assert.False(Post(New ModuleCreate(999)).Success)

        ' The two addclient entries plus the successful create give three log entries, because the
        ' failed create logs nothing; that puts the create at index 2.
        Dim log = Post(New GetActivityLog)
        Assert.Equal(3, log.TotalResults)
        Dim entries = DirectCast(DirectCast(log.ReturnedVariables("activity"), Hashtable)("entry"), List(Of Hashtable))
        Assert.Contains("501", CStr(entries(2)("description")))
    End Sub

    <Fact>
    Public Sub WrongApiPasswordFails()
        ' _settings is ReadOnly only as a reference, so its Password can change; the failed check
        ' comes back as an error reply carrying the message, not as an exception.
        _settings.Password = "nope"
        Dim r = Post(New GetStats)
        Assert.False(r.Success)
        Assert.Equal("Authentication Failed", Value(r, "message"))
    End Sub

    <Fact>
    Public Sub HttpBasicCredentialsAreSent()
        Dim guarded = StartServer("web", "webpw")
        ' This overload supplies HTTP Basic credentials; without them the guarded server answers
        ' 401, which is expected to surface as a WebException.
        Assert.True(API.PostRequest(New GetStats, guarded, "web", "webpw").Success)
        Assert.Throws(Of WebException)(Function() API.PostRequest(New GetStats, guarded))
    End Sub

End Class
