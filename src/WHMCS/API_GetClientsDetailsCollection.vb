' Gives GetClientsDetails objects a strongly typed list whose order can be rearranged by a
' property named in a string. GetClientsDetailsCollection inherits the SortableCollectionBase
' declared below in the GetClientsDetailsBase namespace, which the Imports line makes visible. Its
' constructor sets the element type, leaving SortByName, and optionally SortDirection, for the
' caller to set before Sort. Sort validates those settings, builds a GenericComparer with them,
' and sorts the inner ArrayList. Compare uses reflection to fetch the named property from both
' items. Helper types with these names in the other collection files are separate types in
' separate namespaces.
Imports Norvelin.WHMCS.CollectionHelpers.GetClientsDetailsBase

Namespace WHMCS
Public Class GetClientsDetailsCollection
    Inherits SortableCollectionBase

    Public Sub New()
        ' Because of this assignment, a new collection passes Sort's type check, and only
        ' SortByName must be set before sorting.
        SortObjectType = GetType(GetClientsDetails)
    End Sub

    ''' <summary>
    ''' Access goes through CollectionBase's List, so indexes outside 0 to Count-1 raise
    ''' ArgumentOutOfRangeException. Assigning Nothing raises ArgumentNullException.
    ''' </summary>
    Public Default Property Item(ByVal Index As Integer) As GetClientsDetails
        Get
            Return CType(List(Index), GetClientsDetails)
        End Get
        Set(ByVal value As GetClientsDetails)
            List(Index) = value
        End Set
    End Property

    Public Function Add(ByVal Item As GetClientsDetails) As Integer
        ' Returns the index of the new entry, which is the previous Count. For example, it returns
        ' 2 when two items were already present. Nothing is rejected with ArgumentNullException.
        Return List.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As GetClientsDetails) As Integer
        ' Searches with Equals and gives the first matching index, or -1 if nothing matches.
        Return List.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As GetClientsDetails)
        ' Valid indexes are 0 to Count. Count adds at the end, and a smaller index moves the
        ' existing item there, and those after it, one place up.
        List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As GetClientsDetails)
        ' CollectionBase raises ArgumentException when no element matches. Otherwise only the
        ' first equal element is removed.
        List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As GetClientsDetails) As Boolean
        ' No validation runs on lookups, so Nothing yields False instead of an exception.
        Return List.Contains(Item)
    End Function

End Class
End Namespace

Namespace WHMCS.CollectionHelpers.GetClientsDetailsBase
''' <summary>
''' Compares two items on one public property of SortObjectType, read by reflection. Sort fills in
''' all three properties before the list calls Compare.
''' </summary>
Public NotInheritable Class GenericComparer
    Implements IGenericComparer

    Private m_SortObjectType As System.Type
    Private m_SortByName As String = ""
    ''' <summary>
    ''' Integer rather than the enum. Compare treats 0 as ascending and any other value as
    ''' descending.
    ''' </summary>
    Private m_SortDirection As Integer = 0

    Public Property SortObjectType() As System.Type Implements IGenericComparer.SortObjectType
        Get
            Return m_SortObjectType
        End Get
        Set(ByVal value As System.Type)
            m_SortObjectType = value
        End Set
    End Property

    Public Property SortByName() As String Implements IGenericComparer.SortByName
        Get
            Return m_SortByName
        End Get
        Set(ByVal value As String)
            m_SortByName = value
        End Set
    End Property

    Public Property SortDirection() As Integer Implements IGenericComparer.SortDirection
        Get
            Return m_SortDirection
        End Get
        Set(ByVal value As Integer)
            m_SortDirection = value
        End Set
    End Property

    ''' <summary>
    ''' SortByName must name a public property exactly, e.g. "ClientId". Nothing compares below
    ''' any value. A wrong name or a value that is not IComparable comes back from ArrayList.Sort
    ''' as InvalidOperationException.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim val1, val2 As IComparable
        Dim objPropertyInfo As System.Reflection.PropertyInfo = SortObjectType.GetProperty(m_SortByName)
        val1 = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
        val2 = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)
        If SortDirection = SorterDirection.Ascending Then
            ' Email strings compare under the current culture through Comparer.Default. ClientId
            ' values compare as numbers, so 9 comes before 12.
            Return Comparer.Default.Compare(val1, val2)
        Else
            ' Passing the values in reverse order inverts the sign. With ClientId 9 and 12, the
            ' result is positive, so 12 sorts first.
            Return Comparer.Default.Compare(val2, val1)
        End If
    End Function

    ''' <summary>
    ''' Sort supplies CInt of this enum, so the comparer only ever sees 0 or 1 from a collection.
    ''' </summary>
    Public Enum SorterDirection As Integer
        Ascending = 0
        Descending = 1
    End Enum

End Class

''' <summary>
''' Holds the sorting settings of a derived typed collection and sorts its items in place on
''' request.
''' </summary>
Public MustInherit Class SortableCollectionBase
    Inherits System.Collections.CollectionBase
    Implements ISortable

    Private m_SortByName As String = ""
    ''' <summary>
    ''' The zero member, Ascending, applies until a direction is set.
    ''' </summary>
    Private m_SortDirection As GenericComparer.SorterDirection
    Private m_SortObjectType As System.Type

    ''' <summary>
    ''' Protected, so only derived collections can call it.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Property SortByName() As String Implements ISortable.SortByName
        Get
            Return m_SortByName
        End Get
        Set(ByVal value As String)
            m_SortByName = value
        End Set
    End Property

    Public Property SortDirection() As GenericComparer.SorterDirection Implements ISortable.SortDirection
        Get
            Return m_SortDirection
        End Get
        Set(ByVal value As GenericComparer.SorterDirection)
            m_SortDirection = value
        End Set
    End Property

    Public Property SortObjectType() As System.Type Implements ISortable.SortObjectType
        Get
            Return m_SortObjectType
        End Get
        Set(ByVal value As System.Type)
            m_SortObjectType = value
        End Set
    End Property

    ''' <summary>
    ''' The settings are read on each call, so a collection is not reordered when SortByName or
    ''' SortDirection changes, only when Sort runs.
    ''' </summary>
    Public Overridable Sub Sort() Implements ISortable.Sort
        ' VB's string equality treats Nothing as "", so an unset or Nothing name both trigger this
        ' plain System.Exception.
        If m_SortByName = "" Then
            Throw New Exception("First Set SortByName")
        End If
        If m_SortObjectType Is Nothing Then
            Throw New Exception("First Set theSortObjectType")
        End If
        ' A new comparer is built every time, so no comparer state carries over between sorts.
        Dim cmpr As IGenericComparer = New GenericComparer()
        cmpr.SortObjectType = m_SortObjectType
        cmpr.SortByName = m_SortByName
        cmpr.SortDirection = CInt(m_SortDirection)
        ' Sorting InnerList skips CollectionBase's On* hooks. The sort is not stable, so two items
        ' with the same key may swap places.
        InnerList.Sort(cmpr)
    End Sub

End Class

''' <summary>
''' Its SortDirection type comes from this namespace's GenericComparer, so the interface lines up
''' only with this file's base.
''' </summary>
Public Interface ISortable
    Property SortByName() As String
    Property SortDirection() As GenericComparer.SorterDirection
    Property SortObjectType() As System.Type
    Sub Sort()
End Interface
End Namespace
