' Builds one client's full record and keeps it in plain read-write properties, either from values
' passed in or by parsing an API reply whose root element is whmcsapi. The XDocument constructor
' walks the root's client elements and reads each field from the first descendant with the
' matching lowercase name. The status goes through Enum.Parse and the credit through the invariant
' culture; other numeric fields go through CInt, and everything else stays as the reply's text.
' The nested Utilities class offers conversions that turn DBNull into empty defaults. The nested
' Debug class writes messages to System.Diagnostics.Trace under this class's module name.
Imports System.Diagnostics
Imports System.Xml.Linq

Namespace WHMCS.Data
    ''' <summary>
    ''' Properties store whatever value they are given, with no range or format checks, and nothing
    ''' ties one field to another.
    ''' </summary>
    Public Class ClientDetails

#Region "Declarations "
        ''' <summary>
        ''' Debug.Log passes this as the Trace category, so every message it writes carries this
        ''' name as its label.
        ''' </summary>
        Private Const MODULE_NAME As String = "Norvelin.WHMCS.Data.ClientDetails"
        ''' <summary>
        ''' Holds the reply given to the XDocument constructor; it stays Nothing for objects built
        ''' by the other two constructors.
        ''' </summary>
        Private _xDoc As XDocument
#End Region

#Region "Properties"

        ''' <summary>
        ''' Read from the id element with CInt, so the text "42" becomes 42. It remains 0 on objects
        ''' from the parameterless constructor, or when the parser returns early.
        ''' </summary>
        Private _Id As Integer = 0
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        ''' <summary>
        ''' UserId comes from its own userid element, separate from Id, and is converted the same
        ''' way.
        ''' </summary>
        Private _UserId As Integer = 0
        Public Property UserId() As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal value As Integer)
                _UserId = value
            End Set
        End Property

        Private _FirstName As String = ""
        Public Property FirstName() As String
            Get
                Return _FirstName
            End Get
            Set(ByVal value As String)
                _FirstName = value
            End Set
        End Property

        Private _LastName As String = ""
        Public Property LastName() As String
            Get
                Return _LastName
            End Get
            Set(ByVal value As String)
                _LastName = value
            End Set
        End Property

        Private _CompanyName As String = ""
        Public Property CompanyName() As String
            Get
                Return _CompanyName
            End Get
            Set(ByVal value As String)
                _CompanyName = value
            End Set
        End Property

        Private _Email As String = ""
        Public Property Email() As String
            Get
                Return _Email
            End Get
            Set(ByVal value As String)
                _Email = value
            End Set
        End Property

        Private _Address1 As String = ""
        Public Property Address1() As String
            Get
                Return _Address1
            End Get
            Set(ByVal value As String)
                _Address1 = value
            End Set
        End Property

        Private _Address2 As String = ""
        Public Property Address2() As String
            Get
                Return _Address2
            End Get
            Set(ByVal value As String)
                _Address2 = value
            End Set
        End Property

        Private _City As String = ""
        Public Property City() As String
            Get
                Return _City
            End Get
            Set(ByVal value As String)
                _City = value
            End Set
        End Property

        Private _State As String = ""
        Public Property State() As String
            Get
                Return _State
            End Get
            Set(ByVal value As String)
                _State = value
            End Set
        End Property

        Private _Postcode As String = ""
        Public Property Postcode() As String
            Get
                Return _Postcode
            End Get
            Set(ByVal value As String)
                _Postcode = value
            End Set
        End Property

        Private _Country As String = ""
        Public Property Country() As String
            Get
                Return _Country
            End Get
            Set(ByVal value As String)
                _Country = value
            End Set
        End Property

        Private _CountryName As String = ""
        Public Property CountryName() As String
            Get
                Return _CountryName
            End Get
            Set(ByVal value As String)
                _CountryName = value
            End Set
        End Property

        Private _PhoneNumber As String = ""
        Public Property PhoneNumber() As String
            Get
                Return _PhoneNumber
            End Get
            Set(ByVal value As String)
                _PhoneNumber = value
            End Set
        End Property

        Private _Notes As String = ""
        Public Property Notes() As String
            Get
                Return _Notes
            End Get
            Set(ByVal value As String)
                _Notes = value
            End Set
        End Property

        ''' <summary>
        ''' Copied unchanged from the password element, like every other text field; no member of
        ''' this class alters it after assignment.
        ''' </summary>
        Private _Password As String = ""
        Public Property Password() As String
            Get
                Return _Password
            End Get
            Set(ByVal value As String)
                _Password = value
            End Set
        End Property

        ''' <summary>
        ''' Currency is converted with CInt and must hold integer text. Currency_Code, near the end
        ''' of the class, comes from a separate element and keeps its text unchanged.
        ''' </summary>
        Private _Currency As Integer = 0
        Public Property Currency() As Integer
            Get
                Return _Currency
            End Get
            Set(ByVal value As Integer)
                _Currency = value
            End Set
        End Property

        Private _SecurityQID As Integer = 0
        Public Property SecurityQID() As Integer
            Get
                Return _SecurityQID
            End Get
            Set(ByVal value As Integer)
                _SecurityQID = value
            End Set
        End Property

        Private _SecurityQans As String = ""
        Public Property SecurityQans() As String
            Get
                Return _SecurityQans
            End Get
            Set(ByVal value As String)
                _SecurityQans = value
            End Set
        End Property

        Private _GroupId As Integer = 0
        Public Property GroupId() As Integer
            Get
                Return _GroupId
            End Get
            Set(ByVal value As Integer)
                _GroupId = value
            End Set
        End Property

        ''' <summary>
        ''' With no initializer, this holds StatusTypes' zero value until something assigns a
        ''' status.
        ''' </summary>
        Private _Status As API.StatusTypes
        Public Property Status() As API.StatusTypes
            Get
                Return _Status
            End Get
            Set(ByVal value As API.StatusTypes)
                _Status = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing to a Decimal gives 0D, so Credit starts at zero rather than being
        ''' empty.
        ''' </summary>
        Private _Credit As Decimal = Nothing
        Public Property Credit() As Decimal
            Get
                Return _Credit
            End Get
            Set(ByVal value As Decimal)
                _Credit = value
            End Set
        End Property

        ''' <summary>
        ''' TaxExempt and the flag-like fields after it stay as the reply's raw text with no Boolean
        ''' conversion, so callers have to compare strings to read them.
        ''' </summary>
        Private _TaxExempt As String = ""
        Public Property TaxExempt() As String
            Get
                Return _TaxExempt
            End Get
            Set(ByVal value As String)
                _TaxExempt = value
            End Set
        End Property

        Private _LateFeeOveride As String = ""
        Public Property LateFeeOveride() As String
            Get
                Return _LateFeeOveride
            End Get
            Set(ByVal value As String)
                _LateFeeOveride = value
            End Set
        End Property

        Private _OverideDueNotices As String = ""
        Public Property OverideDueNotices() As String
            Get
                Return _OverideDueNotices
            End Get
            Set(ByVal value As String)
                _OverideDueNotices = value
            End Set
        End Property

        Private _Language As String = ""
        Public Property Language() As String
            Get
                Return _Language
            End Get
            Set(ByVal value As String)
                _Language = value
            End Set
        End Property

        ''' <summary>
        ''' LastLogin is kept as text. Client.DateCreated, by contrast, is converted with CDate by
        ''' the Clients parser.
        ''' </summary>
        Private _LastLogin As String = ""
        Public Property LastLogin() As String
            Get
                Return _LastLogin
            End Get
            Set(ByVal value As String)
                _LastLogin = value
            End Set
        End Property


        Private _BillingCid As Integer = 0
        Public Property BillingCid() As Integer
            Get
                Return _BillingCid
            End Get
            Set(ByVal value As Integer)
                _BillingCid = value
            End Set
        End Property

        Private _Currency_Code As String = ""
        Public Property Currency_Code() As String
            Get
                Return _Currency_Code
            End Get
            Set(ByVal value As String)
                _Currency_Code = value
            End Set
        End Property

        Private _CCType As String = ""
        Public Property CCType() As String
            Get
                Return _CCType
            End Get
            Set(ByVal value As String)
                _CCType = value
            End Set
        End Property

        Private _CCLastFour As String = ""
        Public Property CCLastFour() As String
            Get
                Return _CCLastFour
            End Get
            Set(ByVal value As String)
                _CCLastFour = value
            End Set
        End Property

        Private _SeparateInvoices As String = ""
        Public Property SeparateInvoices() As String
            Get
                Return _SeparateInvoices
            End Get
            Set(ByVal value As String)
                _SeparateInvoices = value
            End Set
        End Property

        Private _DisableAutoCC As String = ""
        Public Property DisableAutoCC() As String
            Get
                Return _DisableAutoCC
            End Get
            Set(ByVal value As String)
                _DisableAutoCC = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Leaves every property at its initializer: empty strings, zero integers, zero credit, the
        ''' zero Status and a Nothing _xDoc.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies each argument into the property of the same name, in declaration order, with no
        ''' conversion or validation. Many adjacent parameters are Strings, so passing two of them
        ''' in swapped positions still compiles and silently stores them in the wrong fields.
        ''' </summary>
        Public Sub New(ByVal Id As Integer, ByVal UserId As Integer, ByVal FirstName As String, ByVal LastName As String, ByVal CompanyName As String, ByVal Email As String, ByVal Address1 As String, ByVal Address2 As String, ByVal City As String, ByVal State As String, ByVal Postcode As String, ByVal Country As String, ByVal CountryName As String, ByVal PhoneNumber As String, ByVal Notes As String, ByVal Password As String, ByVal Currency As Integer, ByVal SecurityQID As Integer, ByVal SecurityQans As String, ByVal GroupId As Integer, ByVal Status As API.StatusTypes, ByVal Credit As Decimal, ByVal TaxExempt As String, ByVal LateFeeOveride As String, ByVal OverideDueNotices As String, ByVal Language As String, ByVal LastLogin As String, ByVal BillingCid As Integer, ByVal Currency_Code As String, ByVal CCType As String, ByVal CCLastFour As String, ByVal SeparateInvoices As String, ByVal DisableAutoCC As String)
            Me.Id = Id
            Me.UserId = UserId
            Me.FirstName = FirstName
            Me.LastName = LastName
            Me.CompanyName = CompanyName
            Me.Email = Email
            Me.Address1 = Address1
            Me.Address2 = Address2
            Me.City = City
            Me.State = State
            Me.Postcode = Postcode
            Me.Country = Country
            Me.CountryName = CountryName
            Me.PhoneNumber = PhoneNumber
            Me.Notes = Notes
            Me.Password = Password
            Me.Currency = Currency
            Me.SecurityQID = SecurityQID
            Me.SecurityQans = SecurityQans
            Me.GroupId = GroupId
            Me.Status = Status
            Me.Credit = Credit
            Me.TaxExempt = TaxExempt
            Me.LateFeeOveride = LateFeeOveride
            Me.OverideDueNotices = OverideDueNotices
            Me.Language = Language
            Me.LastLogin = LastLogin
            Me.BillingCid = BillingCid
            Me.Currency_Code = Currency_Code
            Me.CCType = CCType
            Me.CCLastFour = CCLastFour
            Me.SeparateInvoices = SeparateInvoices
            Me.DisableAutoCC = DisableAutoCC
        End Sub

        ''' <summary>
        ''' Parses a reply shaped as whmcsapi, then client, then one element per field. Every field
        ''' element must exist: a missing one leaves the axis Value as Nothing, and the ToString
        ''' call on it throws. Numeric fields must also hold text that CInt accepts.
        ''' </summary>
        Public Sub New(ByVal XDoc As XDocument)
            ' XNamespace.Get("") is the empty namespace, so these names match only unqualified
            ' elements. A reply that declares a default namespace matches none of them and takes
            ' the early return below.
            Dim ns As XNamespace = XNamespace.Get("")
            Dim name As XName = ns.GetName("whmcsapi")
            Dim name_Client As XName = ns.GetName("client")
            Dim name_Id As XName = ns.GetName("id")
            Dim name_UserId As XName = ns.GetName("userid")
            Dim name_FirstName As XName = ns.GetName("firstname")
            Dim name_LastName As XName = ns.GetName("lastname")
            Dim name_CompanyName As XName = ns.GetName("companyname")
            Dim name_Email As XName = ns.GetName("email")
            Dim name_Address1 As XName = ns.GetName("address1")
            Dim name_Address2 As XName = ns.GetName("address2")
            Dim name_City As XName = ns.GetName("city")
            Dim name_State As XName = ns.GetName("state")
            Dim name_Postcode As XName = ns.GetName("postcode")
            Dim name_Country As XName = ns.GetName("country")
            Dim name_CountryName As XName = ns.GetName("countryname")
            Dim name_PhoneNumber As XName = ns.GetName("phonenumber")
            Dim name_Notes As XName = ns.GetName("notes")
            Dim name_Password As XName = ns.GetName("password")
            Dim name_Currency As XName = ns.GetName("currency")
            Dim name_SecurityQID As XName = ns.GetName("securityqid")
            Dim name_SecurityQans As XName = ns.GetName("securityqans")
            Dim name_GroupId As XName = ns.GetName("groupid")
            Dim name_Status As XName = ns.GetName("status")
            Dim name_Credit As XName = ns.GetName("credit")
            Dim name_TaxExempt As XName = ns.GetName("taxexempt")
            Dim name_LateFeeOveride As XName = ns.GetName("latefeeoveride")
            Dim name_OverideDueNotices As XName = ns.GetName("overideduenotices")
            Dim name_Language As XName = ns.GetName("language")
            Dim name_LastLogin As XName = ns.GetName("lastlogin")
            Dim name_BillingCid As XName = ns.GetName("billingcid")
            Dim name_Currency_Code As XName = ns.GetName("currency_code")
            Dim name_CCType As XName = ns.GetName("cctype")
            Dim name_CCLastFour As XName = ns.GetName("cclastfour")
            Dim name_SeparateInvoices As XName = ns.GetName("separateinvoices")
            Dim name_DisableAutoCC As XName = ns.GetName("disableautocc")

            ' The reply is stored before any check, so _xDoc is set even when the early return
            ' fires.
            Me._xDoc = XDoc
            ' Returns early, keeping the field initializers, in three cases: the root is not
            ' whmcsapi, there is no client element, or the first client element has no children.
            ' Only the first client element is inspected here.
            If Me._xDoc.Elements(name).Elements(name_Client)(0) Is Nothing OrElse Me._xDoc.Elements(name).Elements(name_Client)(0).Elements.Count < 1 Then
                Return
            End If
            ' Each pass overwrites every field, so when the reply holds several client elements,
            ' the object ends up with the last one's values.
            For Each Item As XElement In Me._xDoc.Elements(name).Elements(name_Client)
                ' Descendants searches at any depth below the client element, and Value takes the
                ' first match in document order. CInt reads the text with the current culture, so
                ' "12" gives 12 and empty text throws InvalidCastException.
                Me.Id = CInt(Item.Descendants(name_Id).Value.ToString)
                Me.UserId = CInt(Item.Descendants(name_UserId).Value.ToString)
                ' Text fields take the element's text content, so an empty element gives "" rather
                ' than Nothing.
                Me.FirstName = Item.Descendants(name_FirstName).Value.ToString
                Me.LastName = Item.Descendants(name_LastName).Value.ToString
                Me.CompanyName = Item.Descendants(name_CompanyName).Value.ToString
                Me.Email = Item.Descendants(name_Email).Value.ToString
                Me.Address1 = Item.Descendants(name_Address1).Value.ToString
                Me.Address2 = Item.Descendants(name_Address2).Value.ToString
                Me.City = Item.Descendants(name_City).Value.ToString
                Me.State = Item.Descendants(name_State).Value.ToString
                Me.Postcode = Item.Descendants(name_Postcode).Value.ToString
                Me.Country = Item.Descendants(name_Country).Value.ToString
                Me.CountryName = Item.Descendants(name_CountryName).Value.ToString
                Me.PhoneNumber = Item.Descendants(name_PhoneNumber).Value.ToString
                Me.Notes = Item.Descendants(name_Notes).Value.ToString
                Me.Password = Item.Descendants(name_Password).Value.ToString
                ' Currency, SecurityQID, GroupId and BillingCid follow the same CInt rule as Id,
                ' so each of their elements must hold integer text.
                Me.Currency = CInt(Item.Descendants(name_Currency).Value.ToString)
                Me.SecurityQID = CInt(Item.Descendants(name_SecurityQID).Value.ToString)
                Me.SecurityQans = Item.Descendants(name_SecurityQans).Value.ToString
                Me.GroupId = CInt(Item.Descendants(name_GroupId).Value.ToString)
                ' Enum.Parse matches member names case-sensitively and also accepts numeric text:
                ' "Active" gives StatusTypes.Active, but "active" throws ArgumentException.
                ' Clients.GetStatus lowercases the text and maps unknown values to Closed, so the
                ' same reply text can behave differently in the two parsers.
                Me.Status = CType([Enum].Parse(GetType(API.StatusTypes), Item.Descendants(name_Status).Value.ToString), API.StatusTypes)
                ' The reply writes the credit with "." as the decimal separator, whatever the
                ' machine's culture. Empty text throws FormatException.
                Me.Credit = Convert.ToDecimal(Item.Descendants(name_Credit).Value.ToString, Globalization.CultureInfo.InvariantCulture)
                Me.TaxExempt = Item.Descendants(name_TaxExempt).Value.ToString
                Me.LateFeeOveride = Item.Descendants(name_LateFeeOveride).Value.ToString
                Me.OverideDueNotices = Item.Descendants(name_OverideDueNotices).Value.ToString
                Me.Language = Item.Descendants(name_Language).Value.ToString
                Me.LastLogin = Item.Descendants(name_LastLogin).Value.ToString
                ' As with the other CInt fields, an empty billingcid element throws here and
                ' aborts construction, even though the earlier fields were already read.
                Me.BillingCid = CInt(Item.Descendants(name_BillingCid).Value.ToString)
                Me.Currency_Code = Item.Descendants(name_Currency_Code).Value.ToString
                Me.CCType = Item.Descendants(name_CCType).Value.ToString
                Me.CCLastFour = Item.Descendants(name_CCLastFour).Value.ToString
                Me.SeparateInvoices = Item.Descendants(name_SeparateInvoices).Value.ToString
                Me.DisableAutoCC = Item.Descendants(name_DisableAutoCC).Value.ToString

            Next

        End Sub

#Region "Utilities"

        Public Class Utilities
            ''' <summary>
            ''' Returns Nothing when given DBNull.Value and hands any other argument back unchanged;
            ''' with no declared return type, the result is typed Object.
            ''' </summary>
            Public Shared Function CheckNull(ByVal Item As Object)
                If Item Is DBNull.Value Then
                    Return Nothing
                Else
                    Return Item
                End If
            End Function
            ''' <summary>
            '''  CStrEx handles the case where the source record field is NULL and  Cstr fails!
            ''' </summary>
            ''' <param name="test"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function CStrEx(ByVal test) As String
                ' Only DBNull maps to ""; any other value goes through CStr, so the integer 5
                ' gives "5".
                If IsDBNull(test) Then
                    Return ""
                Else
                    Return CStr(test)
                End If


            End Function

            ''' <summary>
            '''  CBoolEx  handles the case where the source record field is NULL and  CBool fails!
            ''' </summary>
            ''' <param name="test"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function CBoolEx(ByVal test) As Boolean
                ' DBNull maps to False; other values go through CBool, which treats a non-zero
                ' number as True, so 0 gives False and 3 gives True.
                If IsDBNull(test) Then
                    Return False
                Else
                    Return CBool(test)
                End If
            End Function
            ''' <summary>
            '''  CIntEx  handles the case where the source record field is NULL and  CInt fails!
            ''' </summary>
            ''' <param name="test"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Shared Function CIntEx(ByVal test) As Integer
                ' DBNull maps to 0; other values go through CInt, which rounds halves to the even
                ' integer, so 2.5 gives 2 and 3.5 gives 4.
                If IsDBNull(test) Then
                    Return 0
                Else
                    Return CInt(test)
                End If
            End Function
        End Class

#End Region

#Region "Classes"

        ''' <summary>
        ''' Nested inside ClientDetails, so Log can use the outer class's private MODULE_NAME as its
        ''' category.
        ''' </summary>
        Public Class Debug
            ''' <summary>
            ''' Values rise from 0 to 3 with the amount of detail each member describes.
            ''' </summary>
            Public Enum LogLevel As Integer
                ''' <summary>
                ''' Use if you want error messages posted but nothing else.
                ''' </summary>
                ''' <remarks>Only "LogType.Error" messages posted- no matter the value of the LogType parameter.</remarks>
                NoLogging = 0
                ''' <summary>
                ''' Use if you want error messages and general information posted.
                ''' </summary>
                ''' <remarks>
                ''' Posts <paramref name="Normal"/> messages and any higher specificity messages that use the "LogType.Information" value.
                ''' </remarks>
                Normal = 1
                ''' <summary>
                ''' Use if you want lots of information about the method actions. 
                ''' </summary>
                ''' <remarks>Posts <paramref name="Normal"/> and <paramref name="Verbose"/> messages with "LogType.Information" specificity.</remarks>
                Verbose = 2
                ''' <summary>
                ''' Use if you want extremely detailed information.
                ''' </summary>
                ''' <remarks>Posts everything!</remarks>
                Debug = 3
            End Enum


            ''' <summary>
            ''' Writes one Trace entry whose message is the Logtype name, a colon and Text, under
            ''' category MODULE_NAME. For example, Log("saved", EventLogEntryType.Warning) gives the
            ''' message "Warning: saved", which the default listener prefixes with
            ''' "Norvelin.WHMCS.Data.ClientDetails: ".
            ''' </summary>
            Public Shared Sub Log(ByVal Text As String, Optional ByVal Logtype As EventLogEntryType = EventLogEntryType.Information, Optional ByVal Level As LogLevel = LogLevel.Normal, Optional ByVal Success As Boolean = True, Optional ByVal WriteToEventLog As Boolean = True, Optional ByVal Filename As String = "", Optional ByVal WriteToConsole As Boolean = False, Optional ByVal IncludePrefix As Boolean = True, Optional ByVal IncludeTime As Boolean = True)
                System.Diagnostics.Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)
            End Sub
        End Class

#End Region

    End Class

End Namespace
