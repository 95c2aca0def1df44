Imports Norvelin.WHMCS.CollectionHelpers.GetInvoiceBase
Namespace WHMCS
''' <summary>
''' This inherits from Norvelin.GetInvoicesBase, not from the imported
''' CollectionHelpers.GetInvoiceBase, so sorting uses the comparer in that namespace.
''' </summary>
Public Class GetInvoicesCollection
    Inherits Norvelin.GetInvoicesBase.SortableCollectionBase
    ''' <summary>
    ''' Bestuurder
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Any public property of GetInvoices, such as UserID or LimitNum, can then be used as
        ' SortByName.
        MyBase.SortObjectType = GetType(GetInvoices)
    End Sub
    'Gaat over inhoud van de collectie
    Default Public Property Item(ByVal Index As Integer) As GetInvoices
        Get
            Return CType(MyBase.List(Index), GetInvoices)
        End Get
        Set(ByVal value As GetInvoices)
            MyBase.List(Index) = value
        End Set
    End Property
    'Members

    Public Function Add(ByVal Item As GetInvoices) As Integer
        Return MyBase.List.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As GetInvoices) As Integer
        Return MyBase.List.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As GetInvoices)
        MyBase.List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As GetInvoices)
        MyBase.List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As GetInvoices) As Boolean
        Return MyBase.List.Contains(Item)
    End Function
End Class
End Namespace
