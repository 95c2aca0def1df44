Namespace WHMCS.CollectionHelpers.GetInvoiceBase
    Public Interface ISortable
        Property SortByName() As String
        ''' <summary>
        ''' Same members as the other ISortable interfaces; GenericComparer resolves from this
        ''' namespace's scope.
        ''' </summary>
        Property SortDirection() As GenericComparer.SorterDirection
        Property SortObjectType() As System.Type
        Sub Sort()
    End Interface
End Namespace
