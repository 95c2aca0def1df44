' Keeps ValidateLogin objects in a typed list that can sort itself by a public property given by
' name. ValidateLoginCollection inherits the SortableCollectionBase from the ValidateLoginBase
' namespace, selected by the Imports line. Its constructor records ValidateLogin as the element
' type, so before calling Sort a caller sets only SortByName, plus SortDirection if descending
' order is wanted. Sort creates a GenericComparer from the three settings and sorts the inner
' ArrayList with it. Compare then reads the property from each pair by reflection. Same-named
' helpers in the other collection files are distinct types in their own namespaces.
Imports Norvelin.WHMCS.CollectionHelpers.ValidateLoginBase

Namespace WHMCS
Public Class ValidateLoginCollection
    Inherits SortableCollectionBase

    Public Sub New()
        ' Supplying the type here satisfies Sort's second check, so only SortByName remains for
        ' the caller.
        SortObjectType = GetType(ValidateLogin)
    End Sub

    ''' <summary>
    ''' Uses CollectionBase's List, so an index outside 0 to Count-1 raises
    ''' ArgumentOutOfRangeException, and setting Nothing raises ArgumentNullException.
    ''' </summary>
    Public Default Property Item(ByVal Index As Integer) As ValidateLogin
        Get
            Return CType(List(Index), ValidateLogin)
        End Get
        Set(ByVal value As ValidateLogin)
            List(Index) = value
        End Set
    End Property

    Public Function Add(ByVal Item As ValidateLogin) As Integer
        ' The returned index is the Count before the add. For example, the fifth item added
        ' returns 4. CollectionBase rejects Nothing with ArgumentNullException.
        Return List.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As ValidateLogin) As Integer
        ' Returns the first index whose element Equals the argument, or -1 when there is none.
        Return List.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As ValidateLogin)
        ' Index may be anywhere from 0 to Count. Count appends, and a lower value shifts that
        ' element and those after it up one slot.
        List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As ValidateLogin)
        ' Only the first equal element is removed. If none exists, CollectionBase throws
        ' ArgumentException.
        List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As ValidateLogin) As Boolean
        ' Lookups are not validated, so Nothing returns False instead of throwing.
        Return List.Contains(Item)
    End Function

End Class
End Namespace

Namespace WHMCS.CollectionHelpers.ValidateLoginBase
''' <summary>
''' Orders items by one public property of SortObjectType through reflection. All three properties
''' must be set first, as SortableCollectionBase.Sort does.
''' </summary>
Public NotInheritable Class GenericComparer
    Implements IGenericComparer

    Private m_SortObjectType As System.Type
    Private m_SortByName As String = ""
    ''' <summary>
    ''' Held as an Integer and not as the enum, so the collection's value arrives through CInt.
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

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim val1, val2 As IComparable
        Dim objPropertyInfo As System.Reflection.PropertyInfo = SortObjectType.GetProperty(m_SortByName)
        val1 = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
        val2 = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)
        ' Direction 0 keeps the comparison as it is; any other value swaps the operands. Comparing
        ' Email "a" against "b" gives a negative result when ascending and a positive one when
        ' descending.
        If SortDirection = SorterDirection.Ascending Then
            ' Comparer.Default compares strings such as Email under the current thread's culture,
            ' so the order can depend on culture settings.
            Return Comparer.Default.Compare(val1, val2)
        Else
            Return Comparer.Default.Compare(val2, val1)
        End If
    End Function

    ''' <summary>
    ''' Sort passes CInt of this enum, so a collection sends 0 or 1.
    ''' </summary>
    Public Enum SorterDirection As Integer
        Ascending = 0
        Descending = 1
    End Enum

End Class

''' <summary>
''' Holds a derived collection's sort settings and reorders its items in place.
''' </summary>
Public MustInherit Class SortableCollectionBase
    Inherits System.Collections.CollectionBase
    Implements ISortable

    Private m_SortByName As String = ""
    ''' <summary>
    ''' Without an assignment this is Ascending, the enum's zero value.
    ''' </summary>
    Private m_SortDirection As GenericComparer.SorterDirection
    Private m_SortObjectType As System.Type

    ''' <summary>
    ''' Protected, so an instance exists only through a derived collection.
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
    ''' Settings are read at call time, so changing them does nothing to the order until the next
    ''' Sort.
    ''' </summary>
    Public Overridable Sub Sort() Implements ISortable.Sort
        ' Under VB string comparison, Nothing equals "", so a Nothing name throws here too. Both
        ' checks raise a plain System.Exception.
        If m_SortByName = "" Then
            Throw New Exception("First Set SortByName")
        End If
        If m_SortObjectType Is Nothing Then
            Throw New Exception("First Set theSortObjectType")
        End If
        ' A new comparer for each call keeps sorts independent of one another.
        Dim cmpr As IGenericComparer = New GenericComparer()
        cmpr.SortObjectType = m_SortObjectType
        cmpr.SortByName = m_SortByName
        cmpr.SortDirection = CInt(m_SortDirection)
        ' InnerList is sorted directly, bypassing CollectionBase's hooks. The sort is not stable,
        ' so items with the same Email may end up in either order.
        InnerList.Sort(cmpr)
    End Sub

End Class

''' <summary>
''' Tied to the enum of this namespace's GenericComparer, so it fits only this file's base class.
''' </summary>
Public Interface ISortable
    Property SortByName() As String
    Property SortDirection() As GenericComparer.SorterDirection
    Property SortObjectType() As System.Type
    Sub Sort()
End Interface
End Namespace
