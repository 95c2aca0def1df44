' Carries 23 settable values on an APIBaseType-derived object, each backed by a field whose
' default is "", 0 or False. The values are filled either one at a time through the properties or
' all at once through the positional constructor. AddClientCollection stores these objects and can
' sort them by any of the properties, found by name through reflection. Two nested helpers travel
' with the class: Utilities turns DBNull into ordinary VB defaults, and Debug writes type-tagged
' lines to Trace under this class's category.
Namespace WHMCS
Public Class AddClient
    Inherits APIBaseType

    ' Module name for logging purpose
    Private Const MODULE_NAME As String = "Norvelin.WHMCS.AddClient"

    ''' <summary>
    ''' Every string property starts as "", so an untouched instance never reads back Nothing. A
    ''' setter does store Nothing if it is given Nothing.
    ''' </summary>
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

    Private _PhoneNumber As String = ""
    Public Property PhoneNumber() As String
        Get
            Return _PhoneNumber
        End Get
        Set(ByVal value As String)
            _PhoneNumber = value
        End Set
    End Property

    Private _Password2 As String = ""
    Public Property Password2() As String
        Get
            Return _Password2
        End Get
        Set(ByVal value As String)
            _Password2 = value
        End Set
    End Property

    ''' <summary>
    ''' Currency and GroupId are Integers, so sorting by them is numeric, e.g. 2 before 10. Sorting
    ''' the string properties would put "10" before "2".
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

    Private _GroupId As Integer = 0
    Public Property GroupId() As Integer
        Get
            Return _GroupId
        End Get
        Set(ByVal value As Integer)
            _GroupId = value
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

    Private _CCType As String = ""
    Public Property CCType() As String
        Get
            Return _CCType
        End Get
        Set(ByVal value As String)
            _CCType = value
        End Set
    End Property

    Private _CardNum As String = ""
    Public Property CardNum() As String
        Get
            Return _CardNum
        End Get
        Set(ByVal value As String)
            _CardNum = value
        End Set
    End Property

    Private _ExpDate As String = ""
    Public Property ExpDate() As String
        Get
            Return _ExpDate
        End Get
        Set(ByVal value As String)
            _ExpDate = value
        End Set
    End Property

    Private _StartDate As String = ""
    Public Property StartDate() As String
        Get
            Return _StartDate
        End Get
        Set(ByVal value As String)
            _StartDate = value
        End Set
    End Property

    Private _IssueNumber As String = ""
    Public Property IssueNumber() As String
        Get
            Return _IssueNumber
        End Get
        Set(ByVal value As String)
            _IssueNumber = value
        End Set
    End Property

    Private _CustomFields As String = ""
    Public Property CustomFields() As String
        Get
            Return _CustomFields
        End Get
        Set(ByVal value As String)
            _CustomFields = value
        End Set
    End Property

    ''' <summary>
    ''' Both flags default to False. When sorting by one of them, False orders before True.
    ''' </summary>
    Private _NoEmail As Boolean = False
    Public Property NoEmail() As Boolean
        Get
            Return _NoEmail
        End Get
        Set(ByVal value As Boolean)
            _NoEmail = value
        End Set
    End Property

    Private _SkipValidation As Boolean = False
    Public Property SkipValidation() As Boolean
        Get
            Return _SkipValidation
        End Get
        Set(ByVal value As Boolean)
            _SkipValidation = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its declared default.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' All 23 arguments are required and matched by position. Two adjacent strings passed in the
    ''' wrong order still compile and are stored swapped.
    ''' </summary>
    Public Sub New(ByVal FirstName As String, ByVal LastName As String, ByVal CompanyName As String, ByVal Email As String, ByVal Address1 As String, ByVal Address2 As String, ByVal City As String, ByVal State As String, ByVal Postcode As String, ByVal Country As String, ByVal PhoneNumber As String, ByVal Password2 As String, ByVal Currency As Integer, ByVal GroupId As Integer, ByVal Notes As String, ByVal CCType As String, ByVal CardNum As String, ByVal ExpDate As String, ByVal StartDate As String, ByVal IssueNumber As String, ByVal CustomFields As String, ByVal NoEmail As Boolean, ByVal SkipValidation As Boolean)

        _FirstName = FirstName
        _LastName = LastName
        _CompanyName = CompanyName
        _Email = Email
        _Address1 = Address1
        _Address2 = Address2
        _City = City
        _State = State
        _Postcode = Postcode
        _Country = Country
        _PhoneNumber = PhoneNumber
        _Password2 = Password2
        _Currency = Currency
        _GroupId = GroupId
        _Notes = Notes
        _CCType = CCType
        _CardNum = CardNum
        _ExpDate = ExpDate
        _StartDate = StartDate
        _IssueNumber = IssueNumber
        _CustomFields = CustomFields
        _NoEmail = NoEmail
        _SkipValidation = SkipValidation

    End Sub

    ''' <summary>
    ''' Shared conversions for values that may arrive as DBNull. Each maps DBNull to a VB default
    ''' and otherwise uses the ordinary conversion.
    ''' </summary>
    Public Class Utilities

        ''' <summary>
        ''' Only DBNull.Value is replaced; Nothing and any other value are returned exactly as
        ''' passed.
        ''' </summary>
        Public Shared Function CheckNull(ByVal Item As Object) As Object

            If Item Is DBNull.Value Then
                Return Nothing
            Else
                Return Item
            End If

        End Function
        ''' <summary>
        ''' IsDBNull is False for Nothing, so Nothing is not caught here and is passed on to CStr.
        ''' </summary>
        Public Shared Function CStrEx(ByVal test As Object) As String
            If IsDBNull(test) Then
                Return ""
            Else
                Return CStr(test)
            End If
        End Function

        ''' <summary>
        ''' Values other than DBNull follow CBool's rules: nonzero numbers are True, the text "True"
        ''' or "False" parses, and other text throws InvalidCastException.
        ''' </summary>
        Public Shared Function CBoolEx(ByVal test As Object) As Boolean
            If IsDBNull(test) Then
                Return False
            Else
                Return CBool(test)
            End If
        End Function

        ''' <summary>
        ''' CInt rounds halves to the nearest even number, so 2.5 gives 2 and 3.5 gives 4. Values
        ''' outside the Integer range throw OverflowException.
        ''' </summary>
        Public Shared Function CIntEx(ByVal test As Object) As Integer
            If IsDBNull(test) Then
                Return 0
            Else
                Return CInt(test)
            End If
        End Function


    End Class

    ''' <summary>
    ''' Inside AddClient, the plain name Debug refers to this nested class rather than
    ''' System.Diagnostics.Debug.
    ''' </summary>
    Public Class Debug

        ''' <summary>
        ''' Numbered 0 to 3, from no logging up to the most detailed level.
        ''' </summary>
        Public Enum LogLevel As Integer
            NoLogging = 0
            Normal = 1
            Verbose = 2
            Debug = 3
        End Enum


        ''' <summary>
        ''' Only Text and Logtype affect the output; the other parameters do not change what is
        ''' written. The entry goes to Trace listeners with this class's module name as the
        ''' category. For example, Warning with "x" gives "Warning: x" under
        ''' Norvelin.WHMCS.AddClient. Trace.Write adds no line break, so consecutive entries run
        ''' together in a text listener.
        ''' </summary>
        Public Shared Sub Log(ByVal Text As String, Optional ByVal Logtype As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information, _
                Optional ByVal Level As LogLevel = LogLevel.Normal, Optional ByVal Success As Boolean = True, _
                Optional ByVal WriteToEventLog As Boolean = True, Optional ByVal Filename As String = "", _
                Optional ByVal WriteToConsole As Boolean = False, Optional ByVal IncludePrefix As Boolean = True, Optional ByVal IncludeTime As Boolean = True)

            ' Trace.Write is compiled only when the TRACE constant is defined. MODULE_NAME is
            ' private to AddClient, and this nested class can still read it because nested types
            ' see their container's private members.
            System.Diagnostics.Trace.Write(Logtype.ToString & ": " & Text, MODULE_NAME)

        End Sub

    End Class


End Class
End Namespace
