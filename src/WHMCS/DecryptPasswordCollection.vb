Imports Norvelin.WHMCS.CollectionHelpers.DecryptPasswordBase

Namespace WHMCS
''' <summary>
''' Typed list of DecryptPassword, sorted through the DecryptPasswordBase copies of the helper
''' classes.
''' </summary>
Public Class DecryptPasswordCollection
    Inherits SortableCollectionBase

    ''' <summary>
    ''' Sets the element type the inherited sort works on, so each new collection can be sorted
    ''' straight away.
    ''' </summary>
    Public Sub New()
        ' Without this, Sort throws before comparing anything.
        SortObjectType = GetType(DecryptPassword)
    End Sub

    Public Default Property Item(ByVal Index As Integer) As DecryptPassword
        Get
            ' CType returns Nothing for a Nothing entry and throws InvalidCastException if the
            ' underlying List holds any other type.
            Return CType(List(Index), DecryptPassword)
        End Get
        Set(ByVal value As DecryptPassword)
            List(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the position that List.Add reports, so callers can keep the new item's index without
    ''' searching.
    ''' </summary>
    Public Function Add(ByVal Item As DecryptPassword) As Integer
        Return List.Add(Item)
    End Function

    ''' <summary>
    ''' Matching is left to List.IndexOf, so it uses whatever equality DecryptPassword provides.
    ''' </summary>
    Public Function IndexOf(ByVal Item As DecryptPassword) As Integer
        Return List.IndexOf(Item)
    End Function

    ''' <summary>
    ''' Index is passed straight to List.Insert, which does any range checking.
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, ByVal Item As DecryptPassword)
        List.Insert(Index, Item)
    End Sub

    Public Sub Remove(ByVal Item As DecryptPassword)
        List.Remove(Item)
    End Sub

    Public Function Contains(ByVal Item As DecryptPassword) As Boolean
        Return List.Contains(Item)
    End Function

End Class
End Namespace
