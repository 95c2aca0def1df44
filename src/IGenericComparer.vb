''' <summary>
''' The comparer that every SortableCollectionBase hands to ArrayList.Sort: it compares two items
''' by the public property SortByName of SortObjectType, ascending when SortDirection is 0.
''' </summary>
Public Interface IGenericComparer
    Inherits System.Collections.IComparer

    Property SortObjectType() As System.Type
    Property SortByName() As String
    Property SortDirection() As Integer
End Interface
