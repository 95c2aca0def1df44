' A typed list of ClientDetails objects built on the sortable base class, which sorts them by a
' named property through reflection. Every typed member delegates to the base class's List.
Namespace WHMCS.Data
    Public Class ClientDetailsCollection
        Inherits CollectionHelpers.ClientDetailsBase.SortableCollectionBase

        Public Sub New()
            ' The base class's Sort throws unless this type is set, and it uses the type to find
            ' the property named in SortByName.
            MyBase.SortObjectType = GetType(ClientDetails)
        End Sub

        Default Public Property Item(ByVal Index As Integer) As ClientDetails
            Get
                Return CType(MyBase.List(Index), ClientDetails)
            End Get
            Set(ByVal Value As ClientDetails)
                MyBase.List(Index) = Value
            End Set
        End Property

        Public Function Add(ByVal Item As ClientDetails) As Integer
            Return MyBase.List.Add(Item)
        End Function

        Public Function IndexOf(ByVal Item As ClientDetails) As Integer
            Return MyBase.List.IndexOf(Item)
        End Function

        Public Sub Insert(ByVal Index As Integer, ByVal Item As ClientDetails)
            MyBase.List.Insert(Index, Item)
        End Sub

        Public Sub Remove(ByVal Item As ClientDetails)
            MyBase.List.Remove(Item)
        End Sub

        Public Function Contains(ByVal Item As ClientDetails) As Boolean
            Return MyBase.List.Contains(Item)
        End Function
    End Class
End Namespace
