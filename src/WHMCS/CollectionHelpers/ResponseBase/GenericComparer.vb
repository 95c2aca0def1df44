Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection
Namespace WHMCS.CollectionHelpers.ResponseBase

    ''' <summary>
    ''' Handles comparisons of any object 
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class GenericComparer
        Implements System.Collections.IComparer
        Implements IGenericComparer

        ''' <summary>
        ''' Public enum controls direction of sort
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum SorterDirection
            Ascending = 0
            Descending = 1
        End Enum

        ''' <summary>
        ''' Private member to hold type of object to sort (set via new declaration)
        ''' </summary>
        ''' <remarks></remarks>
        Private m_SortObjectType As Type

        ''' <summary>
        ''' Private memeber to hold name of property for comparison
        ''' </summary>
        ''' <remarks></remarks>
        Private m_SortByName As String = ""

        ''' <summary>
        ''' Private member to hold the direction of the sort
        ''' </summary>
        ''' <remarks></remarks>
        Private m_SortDirection As Integer = SorterDirection.Ascending

        ''' <summary>
        ''' Property to provide public access to private sort object type.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SortObjectType() As System.Type Implements IGenericComparer.SortObjectType
            Get
                Return m_SortObjectType
            End Get
            Set(ByVal value As System.Type)
                m_SortObjectType = value
            End Set
        End Property

        ''' <summary>
        ''' Property to provide public access to private property name.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SortByName() As String Implements IGenericComparer.SortByName
            Get
                Return m_SortByName
            End Get
            Set(ByVal value As String)
                m_SortByName = value
            End Set
        End Property

        ''' <summary>
        ''' Property to provide public access to private sort direction
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SortDirection() As Integer Implements IGenericComparer.SortDirection
            Get
                Return m_SortDirection
            End Get
            Set(ByVal value As Integer)
                m_SortDirection = value
            End Set
        End Property

        ''' <summary>
        ''' Generic Compare function (IComparer for Response Type)
        ''' </summary>
        ''' <param name="x">Response X</param>
        ''' <param name="y">Response Y</param>
        ''' <returns>Integer  -1, 0 or 1 depending on X thru Y compare</returns>
        ''' <remarks></remarks>
        Public Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            'Generic portion of Compare method.  Need ordering object to access IComparable
            Dim Order1 As System.IComparable
            Dim Order2 As System.IComparable

            'Get the executing property info for the supplied type
            Dim objPropertyInfo As PropertyInfo = SortObjectType.GetProperty(m_SortByName)

            'Can stop coding here as GenericComparer will handle ordering any orders
            Order1 = CType(objPropertyInfo.GetValue(x, Nothing), System.IComparable)
            Order2 = CType(objPropertyInfo.GetValue(y, Nothing), System.IComparable)

            'Mostly because I hate negative logic; if SortDirection = 0 then ascending. Else descending.
            If SortDirection = SorterDirection.Ascending Then
                Return Comparer.Default.Compare(Order1, Order2)
            Else
                Return Comparer.Default.Compare(Order2, Order1)
            End If

        End Function
    End Class
End Namespace
