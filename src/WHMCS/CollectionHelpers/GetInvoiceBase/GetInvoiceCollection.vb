' Wraps GetInvoice objects in a typed collection built on the inherited GetInvoiceBase sortable
' base. The constructor stores GetType(GetInvoice) as SortObjectType, and each member passes its
' GetInvoice argument to the inherited List.
Imports Norvelin.WHMCS.CollectionHelpers
Imports System.Reflection

Namespace WHMCS

#Region " COLLECTION "

    Public Class GetInvoiceCollection
        Inherits CollectionHelpers.GetInvoiceBase.SortableCollectionBase


        Public Sub New()
            ' Set here so that the sort type is fixed before any item is added.
            Me.SortObjectType = GetType(GetInvoice)
        End Sub

        Default Public Property Item(ByVal Index As Integer) As GetInvoice
            Get
                ' CType throws InvalidCastException if the stored element is not a GetInvoice.
                Return CType(List.Item(Index), GetInvoice)
            End Get
            Set(ByVal Value As GetInvoice)
                List.Item(Index) = Value
            End Set
        End Property

        Public Function Add(ByVal Item As GetInvoice) As Integer
            Return List.Add(Item)
        End Function

        Public Function IndexOf(ByVal Item As GetInvoice) As Integer
            Return List.IndexOf(Item)
        End Function

        Public Sub Insert(ByVal Index As Integer, ByVal Item As GetInvoice)
            List.Insert(Index, Item)
        End Sub

        Public Sub Remove(ByVal Item As GetInvoice)
            List.Remove(Item)
        End Sub

        Public Function Contains(ByVal Item As GetInvoice) As Boolean
            Return List.Contains(Item)
        End Function


    End Class

#End Region

End Namespace
