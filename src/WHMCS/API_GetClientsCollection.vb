' Gives GetClients objects a typed list that can reorder itself by a property chosen by name.
' GetClientsCollection derives from the SortableCollectionBase in the GetClientsBase helper
' namespace, which the Imports line brings in, and its constructor already supplies the element
' type. A caller sets SortByName, and optionally SortDirection, then calls Sort. Sort validates
' the settings, copies them into a new GenericComparer, and sorts the inner ArrayList with it.
' Compare then reads the chosen property from each pair of items by reflection. The same-named
' helper types in the other collection files live in other namespaces and are not shared with this
' one.
Imports Norvelin.WHMCS.CollectionHelpers.GetClientsBase

Namespace WHMCS
Public Class GetClientsCollection
    Inherits SortableCollectionBase

    Public Sub New()
        ' With the element type fixed here, the only setting Sort still needs from a caller is
        ' SortByName.
        SortObjectType = GetType(GetClients)
    End Sub

    ''' <summary>
    ''' Indexes through CollectionBase's List, which raises ArgumentOutOfRangeException outside 0 to
    ''' Count-1. The setter also raises ArgumentNullException for Nothing.
    ''' </summary>
    Public Default Property Item(ByVal Index As Integer) As GetClients
        Get
            Return CType(List(Index), GetClients)
        End Get
        Set(ByVal value As GetClients)
            List(Index) = value
        End Set
    End Property

    Public Function Add(ByVal Item As GetClients) As Integer
        ' Returns the new item's index, equal to the Count before adding. For example, the first
        ' Add returns 0. Nothing is refused with ArgumentNullException by CollectionBase's
        ' validation.
        Return List.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As GetClients) As Integer
        ' Matches with Equals and returns the first match, or -1 when no element is equal.
        Return List.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As GetClients)
        ' Accepts 0 through Count. Inserting at Count appends, and lower indexes push later items
        ' one place up.
        List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As GetClients)
        ' CollectionBase throws ArgumentException if the item is not found. Otherwise it takes out
        ' the first equal element only.
        List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As GetClients) As Boolean
        ' Unlike Add, the lookup does no validation, so passing Nothing returns False instead of
        ' throwing.
        Return List.Contains(Item)
    End Function

End Class
End Namespace

Namespace WHMCS.CollectionHelpers.GetClientsBase
''' <summary>
''' Compares two list items by one public property of SortObjectType. The three properties must all
''' be assigned before Compare runs, as SortableCollectionBase.Sort does.
''' </summary>
Public NotInheritable Class GenericComparer
    Implements IGenericComparer

    Private m_SortObjectType As System.Type
    Private m_SortByName As String = ""
    ''' <summary>
    ''' An Integer rather than the enum, so any value besides 0 counts as descending in Compare.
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
    ''' The property is found by reflection each time, so SortByName must match a public property
    ''' exactly, e.g. "LimitNum". Nothing compares below any value. A missing property or a type
    ''' without IComparable surfaces from ArrayList.Sort as InvalidOperationException.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim val1, val2 As IComparable
        Dim objPropertyInfo As System.Reflection.PropertyInfo = SortObjectType.GetProperty(m_SortByName)
        val1 = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
        val2 = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)
        If SortDirection = SorterDirection.Ascending Then
            ' Strings are compared by Comparer.Default under the current culture. Integers such as
            ' LimitNum compare numerically, so 2 sorts before 10.
            Return Comparer.Default.Compare(val1, val2)
        Else
            ' The reversed argument order inverts the ordering. For LimitNum values 2 and 10, this
            ' returns a positive number, placing 10 first.
            Return Comparer.Default.Compare(val2, val1)
        End If
    End Function

    ''' <summary>
    ''' Sort sends CInt of its enum, so the comparer receives 0 or 1 from the collection.
    ''' </summary>
    Public Enum SorterDirection As Integer
        Ascending = 0
        Descending = 1
    End Enum

End Class

''' <summary>
''' Stores the property name, direction and element type for a derived typed collection, and sorts
''' that collection's items in place.
''' </summary>
Public MustInherit Class SortableCollectionBase
    Inherits System.Collections.CollectionBase
    Implements ISortable

    Private m_SortByName As String = ""
    ''' <summary>
    ''' Defaults to Ascending, the zero member of the enum.
    ''' </summary>
    Private m_SortDirection As GenericComparer.SorterDirection
    Private m_SortObjectType As System.Type

    ''' <summary>
    ''' Protected, so the base cannot be created on its own.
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
    ''' Each call reads the current settings, so a later change to SortByName only takes effect on
    ''' the next Sort.
    ''' </summary>
    Public Overridable Sub Sort() Implements ISortable.Sort
        ' Nothing also fails this test, since VB treats Nothing as equal to "". Both failures
        ' throw a plain System.Exception.
        If m_SortByName = "" Then
            Throw New Exception("First Set SortByName")
        End If
        If m_SortObjectType Is Nothing Then
            Throw New Exception("First Set theSortObjectType")
        End If
        ' A fresh comparer per call keeps one sort's settings from leaking into another.
        Dim cmpr As IGenericComparer = New GenericComparer()
        cmpr.SortObjectType = m_SortObjectType
        cmpr.SortByName = m_SortByName
        cmpr.SortDirection = CInt(m_SortDirection)
        ' Works on InnerList, so CollectionBase's change hooks do not run. The underlying sort is
        ' not stable, so items with equal keys may change order.
        InnerList.Sort(cmpr)
    End Sub

End Class

''' <summary>
''' Typed with the enum of this namespace's GenericComparer, so it matches only this file's base
''' class.
''' </summary>
Public Interface ISortable
    Property SortByName() As String
    Property SortDirection() As GenericComparer.SorterDirection
    Property SortObjectType() As System.Type
    Sub Sort()
End Interface
End Namespace
