Imports System.ComponentModel

Namespace VeltaZa
''' <summary>
''' The document grid: it keeps its sort column and direction, so that a new data source is sorted
''' the same way again.
''' </summary>
Public Class SortableGrid
    Inherits DataGridView

    ''' <summary>The kept sort column, or Nothing.</summary>
    Public Property SortColumn As DataGridViewColumn
    ''' <summary>The kept sort direction.</summary>
    Public Property sortArrowDirection As ListSortDirection = ListSortDirection.Ascending

    ''' <summary>The kept sort column, or Nothing.</summary>
    Public Function GetSortColumn() As DataGridViewColumn
        Return SortColumn
    End Function

    ''' <summary>The kept sort direction.</summary>
    Public Function GetSortDirection() As ListSortDirection
        Return sortArrowDirection
    End Function

    ''' <summary>Keeps the sort and sorts the rows by it where a data source is bound.</summary>
    Public Sub SetSort(ByVal column As DataGridViewColumn, ByVal direction As ListSortDirection)
        SortColumn = column
        sortArrowDirection = direction
        If DataSource IsNot Nothing AndAlso column IsNot Nothing Then Sort(column, direction)
    End Sub
End Class
End Namespace
