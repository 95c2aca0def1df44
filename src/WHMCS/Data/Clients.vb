' Holds a sortable list of Client summaries, either added one by one or parsed from a reply whose
' whmcsapi root has a clients element with one child per client. Parsing converts id and groupid
' with CInt, datecreated with CDate, and status through GetStatus. Each new Client is stored
' through the base list.
Imports System.Collections.Generic
Imports System.Xml.Linq

Namespace WHMCS.Data
Public Class Clients
    Inherits CollectionHelpers.ClientBase.SortableCollectionBase

#Region "Constructor/Destructor"

    Private _xDoc As XDocument

    Public Sub New()
        MyBase.SortObjectType = GetType(Client)
    End Sub

    ''' <summary>
    ''' Reads one Client from each child of the reply's clients element.
    ''' </summary>
    Public Sub New(ByVal XDoc As XDocument)
        ' Set before parsing, so a list built from a reply can be sorted straight away by any
        ' Client property name.
        MyBase.SortObjectType = GetType(Client)
        Dim ns As XNamespace = XNamespace.Get("")
        Dim name As XName = ns.GetName("whmcsapi")
        Dim name_Clients As XName = ns.GetName("clients")
        Dim name_Id As XName = ns.GetName("id")
        Dim name_Firstname As XName = ns.GetName("firstname")
        Dim name_Lastname As XName = ns.GetName("lastname")
        Dim name_EMail As XName = ns.GetName("email")
        Dim name_CompanyName As XName = ns.GetName("companyname")
        Dim name_DateCreated As XName = ns.GetName("datecreated")
        Dim name_GroupID As XName = ns.GetName("groupid")
        Dim name_Status As XName = ns.GetName("status")
        Me._xDoc = XDoc
        ' A reply without a whmcsapi root, without a clients element, or whose first clients
        ' element is empty leaves the list with zero items instead of throwing.
        If Me._xDoc.Elements(name).Elements(name_Clients)(0) Is Nothing OrElse Me._xDoc.Elements(name).Elements(name_Clients)(0).Elements.Count < 1 Then

            'return empty collection here   
            Return

        End If
        ' Each child of the first clients element yields one Client. Within it, each field
        ' takes the first matching descendant.
        For Each Item As XElement In Me._xDoc.Elements(name).Elements(name_Clients)(0).Elements

            Dim Client As New Client
            With Client
                .Id = CInt(Item.Descendants(name_Id).Value.ToString)
                .Firstname = Item.Descendants(name_Firstname).Value.ToString
                .Lastname = Item.Descendants(name_Lastname).Value.ToString
                .EMail = Item.Descendants(name_EMail).Value.ToString
                .CompanyName = Item.Descendants(name_CompanyName).Value.ToString
                ' CDate reads the date text with the current culture, so the same reply text can
                ' give different dates under different regional settings. Unparsable text throws
                ' InvalidCastException.
                .DateCreated = CDate(Item.Descendants(name_DateCreated).Value.ToString)
                .GroupID = CInt(Item.Descendants(name_GroupID).Value.ToString)
                .Status = GetStatus(Item.Descendants(name_Status).Value.ToString)

            End With
            ' Added through the base List, so the final order follows the order of the elements in
            ' the reply.
            Me.List.Add(Client)
        Next

    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Compares the lowercased text, so "ACTIVE" and "Active" both give Active. Any other value,
    ''' including an empty string, gives Closed, the same result as "closed".
    ''' </summary>
    Private Function GetStatus(ByVal Status As String) As API.StatusTypes
        Select Case Status.ToLower
            Case "active"
                Return API.StatusTypes.Active
            Case "inactive"
                Return API.StatusTypes.Inactive
            Case "closed"
                Return API.StatusTypes.Closed
            Case Else
                Return API.StatusTypes.Closed
        End Select
    End Function

#End Region

#Region "Properties"
    Default Public Property Item(ByVal Index As Integer) As Client
        Get
            Return CType(MyBase.List(Index), Client)
        End Get
        Set(ByVal Value As Client)
            MyBase.List(Index) = Value
        End Set
    End Property
    Public Function Add(ByVal Item As Client) As Integer
        Return MyBase.List.Add(Item)
    End Function
    Public Function IndexOf(ByVal Item As Client) As Integer
        Return MyBase.List.IndexOf(Item)
    End Function
    Public Sub Insert(ByVal Index As Integer, ByVal Item As Client)
        MyBase.List.Insert(Index, Item)
    End Sub
    Public Sub Remove(ByVal Item As Client)
        MyBase.List.Remove(Item)
    End Sub
    Public Function Contains(ByVal Item As Client) As Boolean
        Return MyBase.List.Contains(Item)
    End Function

#End Region

End Class
End Namespace
