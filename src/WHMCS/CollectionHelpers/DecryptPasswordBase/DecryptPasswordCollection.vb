' Provides a reflection-based comparer and an abstract collection base that sorts its elements by
' a property named at run time. A class inheriting SortableCollectionBase sets SortObjectType to
' its element type. Callers then set SortByName and SortDirection and call Sort. Sort rejects a
' missing name or type, copies the three settings into a new GenericComparer and sorts the inner
' ArrayList with it. The comparer reads the named property from each pair of elements and compares
' the values in the chosen direction.
Imports Norvelin.WHMCS.CollectionHelpers
Imports System.Reflection

Namespace WHMCS.CollectionHelpers.DecryptPasswordBase
#Region " SORTER "

    ''' <summary>
    ''' This allows the sorting of the collection by 
    ''' ANY property.
    ''' </summary>
    ''' <remarks>A generic use sorter to sort any object by any property</remarks>
    Public NotInheritable Class GenericComparer
        Implements IGenericComparer

        ''' <summary>
        ''' Compare only checks for Ascending (0). Descending, or any other integer, sorts in
        ''' reverse.
        ''' </summary>
        Public Enum SorterDirection
            Ascending
            Descending
        End Enum

        Private m_SortObjectType As Type
        Private m_SortByName As String = ""
        ''' <summary>
        ''' Held as Integer. The initial value 0 matches Ascending.
        ''' </summary>
        Private m_SortDirection As Integer = 0

        Public Property SortObjectType() As Type Implements IGenericComparer.SortObjectType
            Get
                Return m_SortObjectType
            End Get
            Set(ByVal Value As Type)
                m_SortObjectType = Value
            End Set
        End Property

        Public Property SortByName() As String Implements IGenericComparer.SortByName
            Get
                Return m_SortByName
            End Get
            Set(ByVal Value As String)
                m_SortByName = Value
            End Set
        End Property

        Public Property SortDirection() As Integer Implements IGenericComparer.SortDirection
            Get
                Return m_SortDirection
            End Get
            Set(ByVal Value As Integer)
                m_SortDirection = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the SortByName property from both objects by reflection and compares the values.
        ''' The lookup is case-sensitive and finds public properties only. An unknown name leaves
        ''' objPropertyInfo as Nothing and the call throws. The values must implement IComparable,
        ''' and Nothing compares below any value.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IGenericComparer.Compare
            Dim val1 As IComparable
            Dim val2 As IComparable

            ' Lookup happens on every call, so a sort of n items repeats it about n log n times.
            Dim objPropertyInfo As PropertyInfo = SortObjectType.GetProperty(m_SortByName)
            ' x and y must be SortObjectType or a type derived from it, otherwise GetValue throws.
            val1 = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
            val2 = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)
            If SortDirection = SorterDirection.Ascending Then
                ' For example, Integer values 3 and 7 give a negative result, so 3 goes first.
                ' Strings follow current-culture ordering.
                Return Comparer.Default.Compare(val1, val2)
            Else
                ' Swapping the operands gives a positive result for 3 and 7, so 7 goes first.
                Return Comparer.Default.Compare(val2, val1)
            End If
        End Function


    End Class


#End Region

#Region " COLLECTION "


    Public MustInherit Class SortableCollectionBase
        Inherits CollectionBase
        Implements ISortable

        Private m_SortByName As String = ""
        ''' <summary>
        ''' Ascending until changed.
        ''' </summary>
        Private m_SortDirection As GenericComparer.SorterDirection
        Private m_SortObjectType As Type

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

        Public Property SortObjectType() As Type Implements ISortable.SortObjectType
            Get
                Return m_SortObjectType
            End Get
            Set(ByVal Value As Type)
                m_SortObjectType = Value
            End Set
        End Property

        ''' <summary>
        ''' Sorts the current items in place. Items added after a call stay where they are put.
        ''' </summary>
        Public Overridable Sub Sort() Implements ISortable.Sort
            ' VB string = treats Nothing as "", so a Nothing name throws here too.
            If m_SortByName = "" Then Throw New Exception("First Set SortByName")
            ' A derived class sets this before Sort is called.
            If m_SortObjectType Is Nothing Then Throw New Exception("First Set theSortObjectType")

            ' Each call builds its own comparer from the current settings.
            Dim cmpr As IGenericComparer = New GenericComparer
            cmpr.SortObjectType = m_SortObjectType
            cmpr.SortByName = m_SortByName
            ' The enum widens to Integer: Ascending is 0 and Descending is 1.
            cmpr.SortDirection = m_SortDirection
            ' Sorting InnerList bypasses CollectionBase's On... hooks. ArrayList's sort is
            ' unstable, so equal values can swap places.
            InnerList.Sort(cmpr)
        End Sub


    End Class


#End Region


    ''' <summary>
    ''' SortDirection here uses the enum, which the base class widens to Integer when it fills the
    ''' comparer.
    ''' </summary>
    Public Interface ISortable
        Property SortByName() As String
        Property SortDirection() As GenericComparer.SorterDirection
        Property SortObjectType() As System.Type
        Sub Sort()
    End Interface
End Namespace
