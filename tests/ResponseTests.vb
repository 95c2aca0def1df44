Imports System.Collections.Generic
Imports Norvelin.WHMCS
Imports Xunit

Public Class ResponseTests

    ''' <summary>
    ''' Head opens the whmcsapi root with the version the server also reports, and Parse adds the
    ''' closing tag, so each test passes only the inner elements.
    ''' </summary>
    Private Const Head As String = "<?xml version=""1.0"" encoding=""utf-8""?><whmcsapi version=""5.0.3"">"

    ''' <summary>
    ''' Assigning Xml is what parses the reply; the tests read Action, Success and the typed lists
    ''' straight after the assignment, with no separate parse call.
    ''' </summary>
    Private Shared Function Parse(body As String) As Response
        Dim r As New Response
        r.Xml = Head & body & "</whmcsapi>"
        Return r
    End Function

    <Fact>
    Public Sub ReadsGetClientsReply()
        Dim r = Parse("<action>getclients</action><result>success</result><totalresults>7</totalresults>" &
            "<startnumber>5</startnumber><numreturned>2</numreturned><clients>" &
            "<client><id>3</id><firstname>Ann</firstname><lastname>Adams</lastname><companyname>A Ltd</companyname>" &
            "<email>ann@a.test</email><datecreated>2024-01-15</datecreated><groupid>1</groupid><status>active</status></client>" &
            "<client><id>4</id><firstname>Bob</firstname><lastname>Brown</lastname><companyname></companyname>" &
            "<email>bob@b.test</email><datecreated>2024-02-20</datecreated><groupid>2</groupid><status>Inactive</status></client>" &
            "</clients>")

        Assert.Equal("getclients", r.Action)
        Assert.True(r.Success)
        Assert.Equal(7, r.TotalResults)
        Assert.Equal(5, r.StartNumber)
        Assert.Equal(2, r.NumberReturned)
        Assert.Equal(2, r.Clients.Count)
        Dim ann = r.Clients(0)
        Assert.Equal({"3", "Ann", "Adams", "A Ltd", "ann@a.test", "2024-01-15", "1"},
                     {ann.Id.ToString, ann.Firstname, ann.Lastname, ann.CompanyName, ann.EMail, ann.DateCreated.ToString("yyyy-MM-dd"), ann.GroupID.ToString})
        ' Status text is matched to StatusTypes without regard to case, since the lower-case
        ' "active" still gives Active.
        Assert.Equal(API.StatusTypes.Active, ann.Status)
        Assert.Equal("Bob", r.Clients(1).Firstname)
        Assert.Equal(API.StatusTypes.Inactive, r.Clients(1).Status)

        ' The raw reply stays available beside the typed list: the two client elements inside
        ' clients come back as a List(Of Hashtable) under the client key.
        Dim rows = DirectCast(DirectCast(r.ReturnedVariables("clients"), Hashtable)("client"), List(Of Hashtable))
        Assert.Equal(New Object() {"ann@a.test", "bob@b.test"}, {rows(0)("email"), rows(1)("email")})

        ' SortDirection takes the ClientBase enum, and Descending by Lastname puts Brown ahead of
        ' Adams, reversing the reply's order.
        r.Clients.SortByName = "Lastname"
        r.Clients.SortDirection = Norvelin.WHMCS.Data.CollectionHelpers.ClientBase.GenericComparer.SorterDirection.Descending
        r.Clients.Sort()
        Assert.Equal({"Brown", "Adams"}, {r.Clients(0).Lastname, r.Clients(1).Lastname})
    End Sub

    <Fact>
    Public Sub ReadsGetClientsDetailsReply()
        Dim fields = "<id>9</id><userid>9</userid><firstname>Cy</firstname><lastname>Cole</lastname><companyname>C Co</companyname>" &
            "<email>cy@c.test</email><address1>1 Road</address1><address2></address2><city>Town</city><state>ST</state>" &
            "<postcode>01234</postcode><country>NL</country><countryname>Netherlands</countryname><phonenumber>555</phonenumber>" &
            "<notes>n</notes><password>secret</password><currency>1</currency><securityqid>0</securityqid><securityqans></securityqans>" &
            "<groupid>2</groupid><status>Closed</status><credit>12.50</credit><taxexempt></taxexempt><latefeeoveride></latefeeoveride>" &
            "<overideduenotices></overideduenotices><language></language><lastlogin>No Login</lastlogin><billingcid>0</billingcid>" &
            "<currency_code>EUR</currency_code><cctype></cctype><cclastfour>0042</cclastfour><separateinvoices></separateinvoices>" &
            "<disableautocc></disableautocc>"
        ' The parse runs under nl-NL, where the comma is the decimal separator, so credit 12.50
        ' only reads as 12.5 if parsing ignores the current culture; Finally restores the caller's
        ' culture even if parsing throws.
        Dim culture = Globalization.CultureInfo.CurrentCulture
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("nl-NL")
        Dim r As Response
        Try
            r = Parse("<action>getclientsdetails</action><result>success</result><client>" & fields & "</client>")
        Finally
            Globalization.CultureInfo.CurrentCulture = culture
        End Try

        Dim d = r.ClientDetails
        Assert.Equal(9, d.Id)
        ' Postcode "01234" and CCLastFour "0042" are expected back with their leading zeros, as
        ' strings.
        Assert.Equal({"Cy", "cy@c.test", "01234", "Netherlands", "secret", "EUR", "0042"},
                     {d.FirstName, d.Email, d.Postcode, d.CountryName, d.Password, d.Currency_Code, d.CCLastFour})
        Assert.Equal(API.StatusTypes.Closed, d.Status)
        Assert.Equal(12.5D, d.Credit)
    End Sub

    <Fact>
    Public Sub BlankMalformedAndErrorReplies()
        Dim blank As New Response
        ' Whitespace-only XML counts as empty: Success is false and Errors names the problem, and
        ' no exception escapes the assignment.
        blank.Xml = "  "
        Assert.False(blank.Success)
        Assert.Contains("Xml Is Empty", blank.Errors)

        ' Truncated XML is expected to be caught, with the XmlException type name appearing in
        ' Errors.
        blank.Xml = "<whmcsapi><result>"
        Assert.Contains("XmlException", blank.Errors)

        ' A result of error gives Success false, while the server's message stays readable from
        ' ReturnedVariables.
        Dim failed = Parse("<action>getclients</action><result>error</result><message>Authentication Failed</message>")
        Assert.False(failed.Success)
        Assert.Equal("Authentication Failed", CStr(failed.ReturnedVariables("message")))
    End Sub

End Class
