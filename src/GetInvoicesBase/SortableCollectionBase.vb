Imports System
Imports System.Collections
Imports System.Collections.Generic
Namespace GetInvoicesBase
    ''' <summary>
    ''' sorteren van objecten in een collectie
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class SortableCollectionBase
        Inherits System.Collections.CollectionBase
        Implements ISortable

        ''' <summary>
        ''' Constructor (Protected and abstract as this class is intended for inheritance)
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Private member to hold the name of the property to sort by.  Set to empty string to avoid any cast exception.
        ''' </summary>
        ''' <remarks></remarks>
        Private m_SortByName As String = ""

        ''' <summary>
        ''' Public property to get set name of property to sort by
        ''' </summary>
        ''' <value>m_SortByName (String) </value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SortByName() As String Implements ISortable.SortByName
            Get
                Return m_SortByName
            End Get
            Set(ByVal value As String)
                m_SortByName = value
            End Set
        End Property

        ''' <summary>
        ''' Private member to hold the direction of the sort
        ''' </summary>
        ''' <remarks></remarks>
        Private m_SortDirection As GenericComparer.SorterDirection

        ''' <summary>
        ''' Get or set the direction of the sort (defaults to ascending as Zero is first ordinal of SorterDirection enumerator)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SortDirection() As GenericComparer.SorterDirection Implements ISortable.SortDirection
            Get
                Return m_SortDirection
            End Get
            Set(ByVal value As GenericComparer.SorterDirection)
                m_SortDirection = value
            End Set
        End Property

        ''' <summary>
        ''' Private member to hold the type of the object being sorted
        ''' </summary>
        ''' <remarks></remarks>
        Private m_SortObjectType As System.Type

        ''' <summary>
        ''' Public property to get or set the type of the object being sorted
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SortObjectType() As System.Type Implements ISortable.SortObjectType
            Get
                Return m_SortObjectType
            End Get
            Set(ByVal value As System.Type)
                m_SortObjectType = value
            End Set
        End Property

        ''' <summary>
        ''' Generalized Sort using GenericComparer class  can be overrided.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Sort() Implements ISortable.Sort

            'Check to make sure a sort property has been declared 
            If m_SortByName = "" Then Throw New Exception("First Set SortByName")
            'Make sure we can instantiate the type to be sorted( set via constructor in inheriting object class)
            If m_SortObjectType Is Nothing Then Throw New Exception("First Set theSortObjectType")

            ' Get an instance of the sort class, using the Generic.
            Dim comparer As IGenericComparer = New GenericComparer 'Using Generic Interface

            ' Set the sorting options.
            comparer.SortObjectType = m_SortObjectType
            comparer.SortByName = m_SortByName
            comparer.SortDirection = m_SortDirection

            'Sort returns the CollectionBased IList object
            InnerList.Sort(comparer)

        End Sub

    End Class
End Namespace
