' Compares two objects by the value of one public property, named in SortByName and looked up on
' SortObjectType by reflection. SortDirection set to Descending reverses the order.
' SortableCollectionBase creates and configures a new instance for each Sort call.
Namespace WHMCS.Data.CollectionHelpers.ClientBase
Public NotInheritable Class GenericComparer
    Implements IGenericComparer

    Private m_SortObjectType As System.Type
    Private m_SortByName As String = ""
    Private m_SortDirection As Integer = 0

    Public Property SortObjectType() As System.Type Implements IGenericComparer.SortObjectType
        Get
            Return m_SortObjectType
        End Get
        Set(ByVal Value As System.Type)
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
    Public Enum SorterDirection
        Ascending = 0
        Descending = 1
    End Enum

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IGenericComparer.Compare
        ' GetProperty matches the name case-sensitively; an unknown name returns Nothing, and the
        ' GetValue call below then throws.
        Dim objPropertyInfo As System.Reflection.PropertyInfo = SortObjectType.GetProperty(m_SortByName)
        ' The property's type must implement IComparable. Nothing compares below any value.
        Dim xValue As IComparable = CType(objPropertyInfo.GetValue(x, Nothing), IComparable)
        Dim yValue As IComparable = CType(objPropertyInfo.GetValue(y, Nothing), IComparable)

        ' For example, sorting by Id with values 3 and 5: ascending returns a negative number, so
        ' 3 comes first; descending swaps the arguments, so 5 comes first.
        If SortDirection = SorterDirection.Ascending Then
            Return Comparer.Default.Compare(xValue, yValue)
        Else
            Return Comparer.Default.Compare(yValue, xValue)
        End If
    End Function
End Class
End Namespace
