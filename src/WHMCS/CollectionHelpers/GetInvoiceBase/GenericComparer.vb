Imports System

Namespace WHMCS.CollectionHelpers.GetInvoiceBase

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
            ''' <summary>
            ''' Compare only tests for 0, so Ascending must stay 0. Any other value of the Integer
            ''' property sorts descending, including values outside this enum.
            ''' </summary>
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
                ' Must be set before Compare runs, because Compare looks the property up on this
                ' type without a null check.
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
                ' GetProperty is case-sensitive and finds only public properties. If the name is
                ' unknown it returns Nothing, and Compare then fails.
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
        ''' Generic Compare function (IComparer for GetInvoices Type)
        ''' </summary>
        ''' <param name="x">GetInvoices X</param>
        ''' <param name="Y">GetInvoices Y</param>
        ''' <returns>Integer  -1, 0 or 1 depending on X thru Y compare</returns>
        ''' <remarks></remarks>
        Public Overloads Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare

            'Generic portion of Compare method.  Need ordering object to access IComparable
            Dim Order1 As System.IComparable
            ' The property is looked up again on every call; both values must implement
            ' IComparable or the cast fails.
            Dim Order2 As System.IComparable

            'Get the executing property info for the supplied type
            Dim objPropertyInfo As System.Reflection.PropertyInfo = SortObjectType.GetProperty(m_SortByName)

            'Can stop coding here as GenericComparer will handle ordering any orders
            Order1 = CType(objPropertyInfo.GetValue(x, Nothing), System.IComparable)
            ' GetValue throws if x or y is not an instance of SortObjectType.
            Order2 = CType(objPropertyInfo.GetValue(y, Nothing), System.IComparable)

            'Mostly because I hate negative logic; if SortDirection = 0 then ascending. Else descending.
            If SortDirection = SorterDirection.Ascending Then
                ' Nothing compares below any value.
                Return Comparer.Default.Compare(Order1, Order2)
            Else
                ' Swapping the operands reverses the order without negating the result, so an
                ' Integer.MinValue result cannot overflow. Values 3 and 5 give a negative result
                ' ascending and a positive one descending.
                Return Comparer.Default.Compare(Order2, Order1)
            End If

        End Function

    End Class
End Namespace
