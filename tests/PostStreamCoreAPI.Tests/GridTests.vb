Imports System.Windows.Forms
Imports PostStream_Core_API

Public Class GridTests

    Public Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' Column 0 holds the check boxes read by Checks, and column 1 holds each row's link number.
    ''' With AllowUserToAddRows off there is no trailing new-row, so each link gives exactly one
    ''' row.
    ''' </summary>
    Private Shared Function Grid(ParamArray links As Integer()) As DataGridView
        Dim dgv As New DataGridView With {.AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        dgv.Columns.Add(New DataGridViewCheckBoxColumn())
        dgv.Columns.Add("link", "link")
        Dim form As New Form
        form.Controls.Add(dgv)
        ' The grid is hosted in a form and the control is created before rows are added and
        ' selected.
        form.CreateControl()
        For Each link In links
            dgv.Rows.Add(False, link)
        Next
        dgv.ClearSelection()
        Return dgv
    End Function

    Private Shared Function Checks(dgv As DataGridView) As Boolean()
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CBool(r.Cells(0).Value)).ToArray()
    End Function

    <Fact>
    Public Sub DoOrUndoCheck_TogglesTheSelectedRowAndItsLinkedRows()
        ' With links 0, 5, 7, 0 and row 0 selected, rows 0 to 2 get checked but the last row does
        ' not. A second call clears them all.
        Dim dgv = Grid(0, 5, 7, 0)
        dgv.Rows(0).Selected = True
        DoOrUndoCheck(dgv)
        Assert.Equal({True, True, True, False}, Checks(dgv))
        DoOrUndoCheck(dgv)
        Assert.Equal({False, False, False, False}, Checks(dgv))

        dgv.ClearSelection()
        dgv.Rows(2).Selected = True
        ' With row 2 selected (link 7), only that row is toggled.
        DoOrUndoCheck(dgv)
        Assert.Equal({False, False, True, False}, Checks(dgv))
    End Sub

    <Fact>
    Public Sub DoOrUndoCheck_NeedsTwoRows()
        ' A grid with a single row is left unchanged.
        Dim dgv = Grid(0)
        dgv.Rows(0).Selected = True
        DoOrUndoCheck(dgv)
        Assert.Equal({False}, Checks(dgv))
    End Sub

End Class
