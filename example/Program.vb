' Adds a client through the library, lists clients, gets the client's details and validates its login.
'   Example API_URL USERNAME PASSWORD
Imports Norvelin.WHMCS

Module Program

    Sub Main(args As String())
        ' Exits with code 2 before any request unless the URL, user name and password are all
        ' given; any extra arguments are ignored.
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: Example API_URL USERNAME PASSWORD")
            Environment.Exit(2)
        End If
        Dim settings As New API.Settings With {.Url = args(0), .Username = args(1), .Password = args(2)}
        ' The timestamp, down to the second, gives each run its own address, because clients are
        ' matched by email and StandInServer refuses an address that already exists.
        Dim email = "ada." & Date.Now.ToString("yyyyMMddHHmmss") & "@example.test"

        Dim added = API.PostRequest(New AddClient With {.FirstName = "Ada", .LastName = "Lovelace", .Email = email, .City = "London", .Password2 = "engine"}, settings)
        Show(added)

        Dim listed = API.PostRequest(New GetClients With {.Search = "Lovelace"}, settings)
        Show(listed)
        If listed.Clients IsNot Nothing Then
            For Each client As Data.Client In listed.Clients
                Console.WriteLine("  Client " & client.Id & ": " & client.Firstname & " " & client.Lastname & " <" & client.EMail & ">, " & client.Status.ToString() & ", created " & client.DateCreated.ToString("yyyy-MM-dd"))
            Next
        End If

        ' The id comes from the clientid value of the addclient reply, so this lookup depends on
        ' that add having succeeded.
        Dim details = API.PostRequest(New GetClientsDetails(CInt(added.ReturnedVariables("clientid")), ""), settings)
        Show(details)
        If details.ClientDetails IsNot Nothing Then
            With details.ClientDetails
                Console.WriteLine("  Details " & .Id & ": " & .FirstName & " " & .LastName & " <" & .Email & ">, " & .City & ", " & .Status.ToString())
            End With
        End If

        ' Logs in with the same email and Password2 given when the client was added, so a success
        ' shows the stored password was kept.
        Show(API.PostRequest(New ValidateLogin(email, "engine"), settings))
    End Sub

    Private Sub Show(r As Response)
        Console.WriteLine(r.Action & ": Success=" & r.Success & ", Message=" & r.Message)
        Console.WriteLine("  Errors: " & r.Errors)
    End Sub

End Module
