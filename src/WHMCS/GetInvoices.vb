' Holds the parameters of one invoice request: user id, status filter, paging start and size, and
' the action name. The parameterless constructor keeps the defaults (start 0, 25 rows, action
' "getinvoices"). The full constructor overwrites all five fields. GetInvoicesCollection sorts
' these objects by looking up a public property by name through reflection, so sortable values
' must stay public properties whose types implement IComparable.
Namespace WHMCS
Public Class GetInvoices
    Private _UserID As Integer = 0
    Public Property UserID() As Integer
        Get
            Return _UserID
        End Get
        Set(ByVal value As Integer)
            _UserID = value
        End Set
    End Property
    Private _Status As String = ""
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
    Private _LimitStart As Integer = 0
    Public Property LimitStart() As Integer
        Get
            Return _LimitStart
        End Get
        Set(ByVal value As Integer)
            _LimitStart = value
        End Set
    End Property
    ''' <summary>
    ''' Page size defaults to 25 rows; LimitStart gives the offset of the first row.
    ''' </summary>
    Private _LimitNum As Integer = 25
    Public Property LimitNum() As Integer
        Get
            Return _LimitNum
        End Get
        Set(ByVal value As Integer)
            _LimitNum = value
        End Set
    End Property
    Private _Action As String = "getinvoices"
    Public Property Action() As String
        Get
            Return _Action
        End Get
        Set(ByVal value As String)
            _Action = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Each argument replaces its default, so passing an empty Action drops "getinvoices".
    ''' </summary>
    Public Sub New(ByVal UserID As Integer, ByVal Status As String, ByVal LimitStart As Integer, ByVal LimitNum As Integer, ByVal Action As String)
        _UserID = UserID
        _Status = Status
        _LimitStart = LimitStart
        _LimitNum = LimitNum
        _Action = Action
    End Sub


End Class
End Namespace
