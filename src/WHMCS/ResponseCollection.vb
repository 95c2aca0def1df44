' Typed list of Response objects over the ResponseBase sortable collection. The constructor fixes
' the sort type, so a caller only sets SortByName (and optionally SortDirection) before calling
' Sort.
Namespace WHMCS
Public Class ResponseCollection
    Inherits Norvelin.WHMCS.CollectionHelpers.ResponseBase.SortableCollectionBase
    ''' <summary>
    ''' Bestuurder
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Without this, Sort throws "First Set theSortObjectType".
        MyBase.SortObjectType = GetType(Response)
    End Sub
    'Gaat over inhoud van de collectie
    Default Public Property Item(ByVal Index As Integer) As Response
        Get
            Return CType(MyBase.List(Index), Response)
        End Get
        Set(ByVal value As Response)
            MyBase.List(Index) = value
        End Set
    End Property
    'Members

    Public Function Add(ByVal Item As Response) As Integer
        ' Returns the index the item was stored at, which Item and Insert accept.
        Return MyBase.List.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As Response) As Integer
        Return MyBase.List.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As Response)
        MyBase.List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As Response)
        MyBase.List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As Response) As Boolean
        Return MyBase.List.Contains(Item)
    End Function
End Class
End Namespace
