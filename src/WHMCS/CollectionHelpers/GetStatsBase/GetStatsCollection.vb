' Provides a typed collection of GetStats objects that sorts itself by a property chosen through
' its name. The GetStatsCollection constructor records the element type. The caller provides
' SortByName and a direction, and then Sort validates both settings, copies them into a new
' GenericComparer and sorts the inner ArrayList. Compare gets the named property's value from each
' element by reflection and orders the pair with Comparer.Default, reversing the operands for
' descending order.
Imports Norvelin.WHMCS.CollectionHelpers
Imports System.Reflection

Namespace WHMCS.CollectionHelpers.GetStatsBase
#Region " SORTER "

    ''' <summary>
    ''' This allows the sorting of the collection by 
    ''' ANY property.
    ''' </summary>
    ''' <remarks>A generic use sorter to sort any object by any property</remarks>
    Public NotInheritable Class GenericComparer
        Implements IGenericComparer

        ''' <summary>
        ''' Compare treats 0 as Ascending and every other value as descending.
        ''' </summary>
        Public Enum SorterDirection
            Ascending
            Descending
        End Enum

        Private m_SortObjectType As Type
        Private m_SortByName As String = ""
        ''' <summary>
        ''' Integer, not the enum. The initial 0 means ascending.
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
        ''' Property lookup by name is case-sensitive and public-only. An unknown name throws here.
        ''' The values must implement IComparable; Nothing compares below any value.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                Implements IGenericComparer.Compare
            Dim val1 As IComparable
            Dim val2 As IComparable

            ' GetStats declares no properties of its own, so the name must match one it inherits,
            ' with exact case.
            Dim objPropertyInfo As PropertyInfo = SortObjectType.GetProperty(m_SortByName)
            ' GetValue throws if an element is not SortObjectType or a type derived from it.
            val1 = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
            val2 = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)
            If SortDirection = SorterDirection.Ascending Then
                ' For example, values 10 and 20 give a negative result, so 10 goes first. String
                ' values follow current-culture rules.
                Return Comparer.Default.Compare(val1, val2)
            Else
                ' The swapped operands make 20 go first for the same pair.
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
        ''' Starts at Ascending.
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
        ''' Sorts once per call. New items are not placed into sorted position automatically.
        ''' </summary>
        Public Overridable Sub Sort() Implements ISortable.Sort
            ' An unset name and a name of Nothing both fail here, because VB compares Nothing
            ' equal to "".
            If m_SortByName = "" Then Throw New Exception("First Set SortByName")
            If m_SortObjectType Is Nothing Then Throw New Exception("First Set theSortObjectType")

            ' A fresh comparer picks up whatever settings are current.
            Dim cmpr As IGenericComparer = New GenericComparer
            cmpr.SortObjectType = m_SortObjectType
            cmpr.SortByName = m_SortByName
            ' Enum to Integer: Ascending gives 0 and Descending gives 1.
            cmpr.SortDirection = m_SortDirection
            ' Sorting InnerList bypasses CollectionBase notifications. Equal values may change
            ' relative order because the sort is not stable.
            InnerList.Sort(cmpr)
        End Sub


    End Class


#End Region


    Public Interface ISortable
        Property SortByName() As String
        Property SortDirection() As GenericComparer.SorterDirection
        Property SortObjectType() As System.Type
        Sub Sort()
    End Interface
End Namespace

Namespace WHMCS

#Region " COLLECTION "

    Public Class GetStatsCollection
        Inherits CollectionHelpers.GetStatsBase.SortableCollectionBase


        Public Sub New()
            ' Sets the type that Compare searches for the SortByName property.
            Me.SortObjectType = GetType(GetStats)
        End Sub

        Default Public Property Item(ByVal Index As Integer) As GetStats
            Get
                ' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException.
                Return CType(List.Item(Index), GetStats)
            End Get
            Set(ByVal Value As GetStats)
                List.Item(Index) = Value
            End Set
        End Property

        Public Function Add(ByVal Item As GetStats) As Integer
            ' Gives back the new item's index. Adding Nothing throws ArgumentNullException.
            Return List.Add(Item)
        End Function

        Public Function IndexOf(ByVal Item As GetStats) As Integer
            ' Compares with Equals and returns -1 when nothing matches.
            Return List.IndexOf(Item)
        End Function

        Public Sub Insert(ByVal Index As Integer, ByVal Item As GetStats)
            ' Index equal to Count appends. A higher index throws.
            List.Insert(Index, Item)
        End Sub

        Public Sub Remove(ByVal Item As GetStats)
            ' Removes the first equal element. If there is none, ArgumentException is thrown.
            List.Remove(Item)
        End Sub

        Public Function Contains(ByVal Item As GetStats) As Boolean
            Return List.Contains(Item)
        End Function


    End Class

#End Region

End Namespace
