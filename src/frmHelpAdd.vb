' Fills and sizes a grid of keyword search examples when the form loads, then fits the form around
' it. Load places two buttons over the column headers, adds four rows with resource-based header
' text and fixed heights, and shrinks the grid to its last cell before sizing the form. A
' RowPostPaint handler repaints each row header after its row is drawn.
Partial Public Class frmHelpAdd

    Private Sub frmHelpAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = InternalResources.kstrAddKeywordsTitle
        ' add data to the grid
        ' fill the Columns widths, and the Column Rows heights, in accordance with the grid width...
        dgvCompare.ColumnHeadersHeight = cmdKeywordsAdd.Height + 20
        Dim rect As Rectangle
        ' Row index -1 gives the column's header cell. Its rectangle is relative to the grid, so
        ' the grid's current Top and Left are added to get form coordinates.
        rect = dgvCompare.GetCellDisplayRectangle(0, -1, False)
        cmdKeywordsAdd.Top = dgvCompare.Top + rect.Top + 10
        cmdKeywordsAdd.Left = dgvCompare.Left + rect.Left + 5

        rect = dgvCompare.GetCellDisplayRectangle(1, -1, False)
        cmdKeywordsFileAdd.Top = dgvCompare.Top + rect.Top + 10
        cmdKeywordsFileAdd.Left = dgvCompare.Left + rect.Left + 5

        'non-lookup search option(s)
        dgvCompare.Rows.Add("SEQ", "SEQ")
        ' Rows.Count - 1 addresses the last row for its header text and height.
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).HeaderCell.Value = InternalResources.kstrNumOfMatches
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).Height = 100


        'target search scope
        dgvCompare.Rows.Add("IN", "IN")
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).HeaderCell.Value = InternalResources.kstrSearchSurrounding
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).Height = 50

        dgvCompare.Rows.Add("MAX", "MAX")
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).HeaderCell.Value = InternalResources.kstrSearchAlways
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).Height = 50

        'search and then replace
        dgvCompare.Rows.Add("NEXT", InternalResources.kstrSearchAndStopAt)
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).HeaderCell.Value = InternalResources.kstrSearchOnly
        dgvCompare.Rows(dgvCompare.Rows.Count - 1).Height = 50

        ' Column 1 of the last row is the bottom-right cell, so its Bottom and Right give the size
        ' needed to show every row and both columns.
        Dim tRectTemp As Rectangle = Me.dgvCompare.GetCellDisplayRectangle(1, Me.dgvCompare.Rows.Count - 1, False)
        Me.dgvCompare.Height = tRectTemp.Bottom
        Me.dgvCompare.Width = tRectTemp.Right
        Me.dgvCompare.Left = 10
        Me.dgvCompare.Top = 10
        ' The 20 leaves a 10-pixel margin on each side. The caption is added to the height and two
        ' border widths to the width.
        Me.Height = Me.dgvCompare.Height + 20 + SystemInformation.CaptionHeight
        Me.Width = Me.dgvCompare.Width + 20 + SystemInformation.BorderSize.Width * 2
        'this will de-select the text in the cell
        dgvCompare.ClearSelection()
    End Sub

    Private Sub dgvCompare_FormatAddRowHeading(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles dgvCompare.RowPostPaint
        ' ContentBackground is not among the parts repainted.
        e.PaintHeader(DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or _
                      DataGridViewPaintParts.ContentForeground Or DataGridViewPaintParts.ErrorIcon Or _
                      DataGridViewPaintParts.Focus Or DataGridViewPaintParts.SelectionBackground)
    End Sub
End Class
