' Keeps AddClient objects in a typed list that can sort itself by any public property named at run
' time. AddClientCollection inherits the SortableCollectionBase declared further down in its own
' helper namespace, and the Imports line selects that namespace. Its constructor fixes
' SortObjectType to AddClient, so callers only set SortByName, and optionally SortDirection,
' before calling Sort. Sort copies those three settings into a fresh GenericComparer and hands it
' to the inner ArrayList, which calls Compare on pairs of items. The other collection files
' declare helpers with the same names in separate namespaces, so each collection binds only to its
' own copy.
Imports Norvelin.WHMCS.CollectionHelpers.AddClientBase

Namespace WHMCS
Public Class AddClientCollection
    Inherits SortableCollectionBase

    Public Sub New()
        ' Setting the type here lets Sort's second check pass for every new collection, so
        ' SortByName is the only setting still required before sorting.
        SortObjectType = GetType(AddClient)
    End Sub

    ''' <summary>
    ''' Goes through the List view of CollectionBase, so an index outside 0 to Count-1 raises
    ''' ArgumentOutOfRangeException. The setter's default validation rejects Nothing with
    ''' ArgumentNullException.
    ''' </summary>
    Public Default Property Item(ByVal Index As Integer) As AddClient
        Get
            Return CType(List(Index), AddClient)
        End Get
        Set(ByVal value As AddClient)
            List(Index) = value
        End Set
    End Property

    Public Function Add(ByVal Item As AddClient) As Integer
        ' Returns the slot the item landed in, which is the Count before the call. For example, it
        ' returns 3 when the collection held three items. CollectionBase rejects Nothing here with
        ' ArgumentNullException, so the list never holds Nothing entries.
        Return List.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As AddClient) As Integer
        Return List.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As AddClient)
        ' Index may run from 0 to Count. Count appends at the end; any other index shifts that
        ' item and the ones after it up by one.
        List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As AddClient)
        ' Removes the first element that Equals the argument. CollectionBase raises
        ' ArgumentException when no element matches.
        List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As AddClient) As Boolean
        Return List.Contains(Item)
    End Function

End Class
End Namespace

Namespace WHMCS.CollectionHelpers.AddClientBase
''' <summary>
''' Orders two items by the value of one public property. Its three settings are plain fields and
''' must be filled in before the first Compare, which SortableCollectionBase.Sort does.
''' </summary>
Public NotInheritable Class GenericComparer
    Implements IGenericComparer

    Private m_SortObjectType As System.Type
    Private m_SortByName As String = ""
    ''' <summary>
    ''' Kept as an Integer rather than the enum. 0 sorts ascending and Compare treats any other
    ''' number as descending, so 1 and 7 behave alike.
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
    ''' Looks the property up by name on every call. The name is case-sensitive and must be a public
    ''' property; Nothing compares below any value. An unknown name or a value that is not
    ''' IComparable makes ArrayList.Sort throw InvalidOperationException.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim val1, val2 As IComparable
        Dim objPropertyInfo As System.Reflection.PropertyInfo = SortObjectType.GetProperty(m_SortByName)
        val1 = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
        val2 = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)
        If SortDirection = SorterDirection.Ascending Then
            ' Comparer.Default compares strings using the current thread's culture, so text values
            ' may order differently under other culture settings.
            Return Comparer.Default.Compare(val1, val2)
        Else
            ' The operands are swapped rather than the result negated. With values 2 and 5,
            ' ascending gives a negative result and descending a positive one.
            Return Comparer.Default.Compare(val2, val1)
        End If
    End Function

    ''' <summary>
    ''' These numbers match the Integer held by the comparer, because Sort passes CInt of the
    ''' collection's enum, which is 0 or 1.
    ''' </summary>
    Public Enum SorterDirection As Integer
        Ascending = 0
        Descending = 1
    End Enum

End Class

''' <summary>
''' Holds the sort settings for a typed collection and reorders its items in place. Derived
''' collections such as AddClientCollection set SortObjectType in their constructor.
''' </summary>
Public MustInherit Class SortableCollectionBase
    Inherits System.Collections.CollectionBase
    Implements ISortable

    Private m_SortByName As String = ""
    ''' <summary>
    ''' Starts as Ascending, the enum's zero value, until a direction is assigned.
    ''' </summary>
    Private m_SortDirection As GenericComparer.SorterDirection
    Private m_SortObjectType As System.Type

    ''' <summary>
    ''' Protected, so only derived collections can create an instance.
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
    ''' The settings are read at call time, so changing SortByName later has no effect on the order
    ''' until Sort runs again.
    ''' </summary>
    Public Overridable Sub Sort() Implements ISortable.Sort
        ' In VB, Nothing = "" is True, so a SortByName set to Nothing also fails this check. Both
        ' checks throw a plain System.Exception.
        If m_SortByName = "" Then
            Throw New Exception("First Set SortByName")
        End If
        If m_SortObjectType Is Nothing Then
            Throw New Exception("First Set theSortObjectType")
        End If
        ' A new comparer on each call means no sort state is shared between calls or between
        ' collections.
        Dim cmpr As IGenericComparer = New GenericComparer()
        cmpr.SortObjectType = m_SortObjectType
        cmpr.SortByName = m_SortByName
        cmpr.SortDirection = CInt(m_SortDirection)
        ' Sorts the ArrayList directly, skipping CollectionBase's On* hooks. The sort is not
        ' stable, so items with equal property values may change places.
        InnerList.Sort(cmpr)
    End Sub

End Class

''' <summary>
''' Its SortDirection uses the enum from this namespace's GenericComparer, so the interface fits
''' only the sortable base in this file.
''' </summary>
Public Interface ISortable
    Property SortByName() As String
    Property SortDirection() As GenericComparer.SorterDirection
    Property SortObjectType() As System.Type
    Sub Sort()
End Interface
End Namespace
