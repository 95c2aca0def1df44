Imports Norvelin.WHMCS
Imports Xunit

Public Class SortingTests

    ''' <summary>
    ''' Builds invoices that differ only in UserID, kept in the order given, as input for sorting.
    ''' </summary>
    Private Shared Function Invoices(ParamArray userIds As Integer()) As GetInvoicesCollection
        Dim list As New GetInvoicesCollection
        For Each id As Integer In userIds
            list.Add(New GetInvoices With {.UserID = id})
        Next
        Return list
    End Function

    <Fact>
    Public Sub SortsByPropertyAscendingThenDescending()
        Dim list = Invoices(7, 3, 5)
        ' Only SortByName is set before the first Sort, so ascending is expected to be the
        ' default: 7, 3, 5 becomes 3, 5, 7.
        list.SortByName = "UserID"
        list.Sort()
        Assert.Equal({3, 5, 7}, {list(0).UserID, list(1).UserID, list(2).UserID})

        list.SortDirection = Norvelin.GetInvoicesBase.GenericComparer.SorterDirection.Descending
        list.Sort()
        Assert.Equal({7, 5, 3}, {list(0).UserID, list(1).UserID, list(2).UserID})
    End Sub

    <Fact>
    Public Sub SortsItemsWhoseValueIsNothing()
        Dim list = Invoices(1, 2, 3)
        list(0).Status = "Unpaid"
        list(1).Status = Nothing
        list(2).Status = "Paid"
        list.SortByName = "Status"
        list.Sort()
        ' The item whose Status is Nothing is expected to sort ahead of every string.
        Assert.Equal({Nothing, "Paid", "Unpaid"}, {list(0).Status, list(1).Status, list(2).Status})
    End Sub

    <Fact>
    Public Sub SortWithoutSortByNameThrows()
        Dim ex = Assert.Throws(Of Exception)(Sub() Invoices(2, 1).Sort())
        Assert.Equal("First Set SortByName", ex.Message)
    End Sub

End Class
