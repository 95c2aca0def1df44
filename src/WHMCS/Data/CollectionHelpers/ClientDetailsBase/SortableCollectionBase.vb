' Gives CollectionBase-derived lists such as ClientDetailsCollection an in-place Sort driven by
' three settings: the element type, the property name and the direction.
Imports System.Collections


Namespace WHMCS.Data.CollectionHelpers.ClientDetailsBase
Public MustInherit Class SortableCollectionBase
    Inherits CollectionBase
    Implements ISortable

    Private m_SortByName As String = ""
    Private m_SortDirection As GenericComparer.SorterDirection
    Private m_SortObjectType As System.Type

    Public Property SortByName() As String Implements ISortable.SortByName
        Get
            Return m_SortByName
        End Get
        Set(ByVal Value As String)
            m_SortByName = Value
        End Set
    End Property

    Public Property SortDirection() As GenericComparer.SorterDirection Implements ISortable.SortDirection
        Get
            Return m_SortDirection
        End Get
        Set(ByVal Value As GenericComparer.SorterDirection)
            m_SortDirection = Value
        End Set
    End Property


    Public Overridable Sub Sort() Implements ISortable.Sort
        ' SortByName defaults to "" and SortObjectType to Nothing, so Sort throws until both are
        ' set; ClientDetailsCollection's constructor sets only the type.
        If m_SortByName = "" Then
            Throw New System.Exception("First Set SortByName")
        End If
        If m_SortObjectType Is Nothing Then
            Throw New System.Exception("First Set theSortObjectType")
        End If

        Dim myComparer As IGenericComparer = New GenericComparer

        myComparer.SortObjectType = m_SortObjectType
        myComparer.SortByName = m_SortByName
        ' The enum is passed as its Integer value, 0 for Ascending and 1 for Descending, which
        ' matches the comparer's test.
        myComparer.SortDirection = CInt(m_SortDirection)

        ' Sorts the ArrayList behind the collection without raising CollectionBase's change hooks.
        Me.InnerList.Sort(myComparer)
    End Sub

    Public Property SortObjectType() As System.Type Implements ISortable.SortObjectType
        Get
            Return m_SortObjectType
        End Get
        Set(ByVal value As System.Type)
            m_SortObjectType = value
        End Set
    End Property
End Class
End Namespace
