''' <summary>
''' A user control that wraps a DataGridView with a label and a clear button, and re-raises most
''' grid events as its own so a host form can handle them. It keeps the label's total and selected
''' counts current as rows are added, removed or selected. It also accepts dropped files as new rows
''' and lets the user drag a row to a new position. That row drag works through fields shared across
''' handlers: MouseDown records the source row and a drag box, MouseMove starts the drag, DragOver
''' decides whether a drop is allowed, and DragDrop moves the cell values. Selected rows are painted
''' with a gradient, and the current row gets a single focus rectangle across all visible columns.
''' </summary>
Public Class UserDGV

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ToolTip1.SetToolTip(Me.btnClearList, "Clears selected items from the list or clears them all if no item is selected.")

        ' With StandardTab on, Tab moves focus to the next control instead of the next cell.
        Me.DataGridView1.StandardTab = True

        ' MouseDown is wired here rather than with Handles; it records the drag source that
        ' MouseMove and DragDrop later read.
        AddHandler Me.DataGridView1.MouseDown, AddressOf dataGridView1_MouseDown
    End Sub

#End Region

#Region "Variables"

    ''' <summary>
    ''' Area around the last mouse press. While the left button is held, leaving this area starts a
    ''' Move drag; Rectangle.Empty means no Move drag can start.
    ''' </summary>
    Dim dragBoxSrc As Rectangle
    ''' <summary>
    ''' Row under the last mouse press, or -1 when the press landed outside any row.
    ''' </summary>
    Dim rowIndexSrc As Integer
    ''' <summary>
    ''' Row under the drop point, recomputed on every drop.
    ''' </summary>
    Dim rowIndexTar As Integer
    ''' <summary>
    ''' Row that last held the current cell, kept so its focus rectangle can be erased; -1 means
    ''' there was none.
    ''' </summary>
    Dim oldRowIndex As Integer = 0

#End Region

#Region "Events"

    ''' <summary>
    ''' These events re-raise the inner grid's events unchanged, so handlers receive the grid, not
    ''' this control, as sender.
    ''' </summary>
    Public Event DataGridView_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Public Event DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Public Event DataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Public Event DataGridView_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Public Event DataGridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Public Event DataGridView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event DataGridView_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs)
    Public Event DataGridView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event DataGridView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event DataGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
    Public Event DataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DataGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs)
    Public Event DataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs)
    Public Event DataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs)

#End Region

#Region "Methods"

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        RaiseEvent DataGridView_CellClick(sender, e)
    End Sub

    Private Sub DataGridView1_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellMouseEnter
        RaiseEvent DataGridView_CellMouseEnter(sender, e)
    End Sub

    Public Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        RaiseEvent DataGridView_CellContentClick(sender, e)
    End Sub

    Public Sub DataGridView1_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        RaiseEvent DataGridView_CellContentDoubleClick(sender, e)
    End Sub

    Public Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        RaiseEvent DataGridView_CellDoubleClick(sender, e)
    End Sub

    Private Sub DataGridView1_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles DataGridView1.CellToolTipTextNeeded
        RaiseEvent DataGridView_CellToolTipTextNeeded(sender, e)
    End Sub

    Private Sub DataGridView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp
        RaiseEvent DataGridView_MouseUp(sender, e)
    End Sub

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        RaiseEvent DataGridView_DoubleClick(sender, e)
    End Sub

    Private Sub DataGridView1_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridView1.RowsAdded
        ' The label is refreshed before the event is raised, so handlers already see the updated
        ' counts.
        Me.Label1.Text = "Total: " & clsDataSetUtility.GetRowCount(Me.DataGridView1).ToString & ", Selected: " & clsDataSetUtility.GetSelectedRowsCount(Me.DataGridView1).ToString
        RaiseEvent DataGridView_RowsAdded(sender, e)
    End Sub

    Private Sub DataGridView1_RowHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseDoubleClick
        RaiseEvent RowHeaderMouseDoubleClick(sender, e)
    End Sub

    Private Sub DataGridView1_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridView1.RowsRemoved
        ' Here the selected count is read straight from the grid's SelectedRows.
        Me.Label1.Text = "Total: " & clsDataSetUtility.GetRowCount(Me.DataGridView1).ToString & ", Selected: " & Me.DataGridView1.SelectedRows.Count.ToString
        RaiseEvent DataGridView_RowsRemoved(sender, e)
    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        Me.Label1.Text = "Total: " & clsDataSetUtility.GetRowCount(Me.DataGridView1).ToString & ", Selected: " & clsDataSetUtility.GetSelectedRowsCount(Me.DataGridView1).ToString
        RaiseEvent DataGridView_SelectionChanged(sender, e)
    End Sub

    Private Sub DataGridView1_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles DataGridView1.SortCompare
        RaiseEvent DataGridView_SortCompare(sender, e)
    End Sub

#End Region

#Region "Functions"

    'Remove selected or all rows from the datagrid
    Private Sub btnClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearList.Click

        ' With a selection, only the selected rows are removed. The new-row placeholder is skipped
        ' because the grid will not remove it.
        If Me.DataGridView1.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In Me.DataGridView1.SelectedRows
                If row.IsNewRow = False Then Me.DataGridView1.Rows.Remove(row)
            Next

        Else
            ' With no selection, rows are removed from the last index down to 0, so the indices
            ' still to be visited stay valid; for example, with 3 rows it removes 2, then 1, then
            ' 0.
            For i As Integer = clsDataSetUtility.GetRowCount(Me.DataGridView1) - 1 To 0 Step -1
                Me.DataGridView1.Rows.RemoveAt(Me.DataGridView1.Rows(i).Index)
            Next

        End If

        ' No row is left selected after removal.
        Me.DataGridView1.ClearSelection()

    End Sub

    ''' <summary>
    ''' Returns True only for a data cell or a row header. Column headers, empty space and scroll
    ''' bars return False, which MouseMove and DragOver use to decide when a row drag may drop.
    ''' </summary>
    Private Function IsCellOrRowHeader(ByVal x As Integer, ByVal y As Integer) As Boolean

        Select Case Me.DataGridView1.HitTest(x, y).Type
            Case DataGridViewHitTestType.Cell, DataGridViewHitTestType.RowHeader
                Return True
        End Select

        Return False

    End Function

    ''' <summary>
    ''' Remembers the row under the pointer and a drag box of the system drag size centred on it.
    ''' Outside any row the box is empty, so no Move drag starts.
    ''' </summary>
    Private Sub dataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        rowIndexSrc = Me.DataGridView1.HitTest(e.X, e.Y).RowIndex
        If rowIndexSrc >= 0 Then
            Dim dragSize As Size = SystemInformation.DragSize
            ' The box is centred on the press point; for example, with a 4 by 4 drag size and a
            ' press at (100, 50), the box spans from (98, 48) to (102, 52).
            dragBoxSrc = New Rectangle(New Point(e.X - (dragSize.Width \ 2), e.Y - (dragSize.Height \ 2)), dragSize)
        Else
            dragBoxSrc = Rectangle.Empty
        End If
    End Sub

    ''' <summary>
    ''' DoDragDrop blocks until the drag ends, so DragOver and DragDrop run before this handler
    ''' returns.
    ''' </summary>
    Private Sub dataGridView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseMove
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' Once the pointer leaves the cells and row headers, this starts a drag that allows no
            ' effect. DragOver's Move test then fails, and a drop moves nothing.
            If Not IsCellOrRowHeader(e.X, e.Y) AndAlso rowIndexSrc >= 0 Then
                Me.DataGridView1.DoDragDrop(Me.DataGridView1.Rows(rowIndexSrc), DragDropEffects.None)
            ElseIf dragBoxSrc <> Rectangle.Empty AndAlso Not dragBoxSrc.Contains(e.X, e.Y) Then
                Me.DataGridView1.DoDragDrop(Me.DataGridView1.Rows(rowIndexSrc), DragDropEffects.Move)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the source cell's value into the target cell and returns the target's old value in
    ''' tmp0 and the source value in tmp1. The source cell itself is left for ShiftRows to
    ''' overwrite.
    ''' </summary>
    Private Sub SwapCell(ByVal c As Integer, ByVal srcRow As Integer, ByVal tarRow As Integer _
                         , ByRef tmp0 As Object, ByRef tmp1 As Object)
        Dim dgc0 As DataGridViewCell = Me.DataGridView1.Rows(srcRow).Cells(c)
        Dim dgc1 As DataGridViewCell = Me.DataGridView1.Rows(tarRow).Cells(c)
        tmp0 = dgc1.Value
        tmp1 = dgc0.Value
        dgc1.Value = tmp1
    End Sub

    ''' <summary>
    ''' Moves values one column at a time. Only cell Values travel, so row objects and their own
    ''' settings stay at their positions.
    ''' </summary>
    Private Sub MoveRow(ByVal srcRow As Integer, ByVal tarRow As Integer)
        For c As Integer = 0 To Me.DataGridView1.Rows(srcRow).Cells.Count - 1
            ShiftRows(srcRow, tarRow, c)
        Next
    End Sub

    Private Sub ShiftRows(ByVal srcRow As Integer, ByVal tarRow As Integer, ByVal c As Integer)
        Dim i As Integer
        Dim tmp0 As Object = Nothing
        Dim tmp1 As Object = Nothing
        SwapCell(c, srcRow, tarRow, tmp0, tmp1)

        ' Rows between target and source shift one step toward the source. For example, with rows
        ' A,B,C,D, source 3 and target 1: the target gets D, B goes to row 2 and C to row 3,
        ' giving A,D,B,C. When source equals target, the loop does not run and nothing changes.
        Dim step1 As Integer = If((tarRow < srcRow), +1, -1)
        For i = tarRow + step1 To srcRow Step step1
            tmp1 = Me.DataGridView1.Rows(i).Cells(c).Value
            Me.DataGridView1.Rows(i).Cells(c).Value = tmp0
            tmp0 = tmp1
        Next i
        ' This runs once per column, leaving the target row selected with its first cell current.
        Me.DataGridView1.Rows(tarRow).Selected = True
        Me.DataGridView1.CurrentCell = Me.DataGridView1.Rows(tarRow).Cells(0)
    End Sub

    Private Sub dataGridView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragOver
        ' Only drags whose allowed effect is exactly Move, as started by MouseMove, are handled
        ' here. DragEventArgs coordinates are screen points, so they are converted to grid
        ' coordinates first.
        If e.AllowedEffect = DragDropEffects.Move Then
            Dim screenPos As Point = New Point(e.X, e.Y)
            Dim clientPos As Point = Me.DataGridView1.PointToClient(screenPos)
            ' Move is allowed only over a cell or row header, so the hit test in DragDrop then
            ' yields a row index.
            If IsCellOrRowHeader(clientPos.X, clientPos.Y) Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        ElseIf e.AllowedEffect = (DragDropEffects.Copy Or DragDropEffects.Move Or DragDropEffects.Link) Then
        End If
    End Sub

    Private Sub dataGridView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragEnter
        ' Dropped files are accepted with every effect; the event raised afterwards lets the host
        ' change e.Effect.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.All
        End If
        RaiseEvent DataGridView_DragEnter(sender, e)
    End Sub

    Private Sub dataGridView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DataGridView1.DragDrop
        ' Each file path becomes a new row, with the path in its first cell.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
            For i As Integer = 0 To files.Length - 1
                Me.DataGridView1.Rows.Add(files(i))
            Next

            Me.DataGridView1.ClearSelection()

        End If

        Dim clientPos As Point = Me.DataGridView1.PointToClient(New Point(e.X, e.Y))
        ' The target row is resolved on every drop, but values are moved only when the drop's
        ' effect is Move.
        rowIndexTar = Me.DataGridView1.HitTest(clientPos.X, clientPos.Y).RowIndex
        If e.Effect = DragDropEffects.Move Then
            MoveRow(Me.rowIndexSrc, Me.rowIndexTar)
        End If
        ' The event is raised last, so handlers see rows already added or moved.
        RaiseEvent DataGridView_DragDrop(sender, e)
    End Sub

    Public Sub dataGridView1_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        ' The whole grid is repainted because the gradient and focus rectangle span the total
        ' width of the visible columns, which has just changed.
        Me.DataGridView1.Invalidate()
    End Sub

    Public Sub dataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        ' CurrentCellAddress.Y is -1 when there is no current cell. Invalidating the previous row
        ' erases its whole-row focus rectangle.
        If (oldRowIndex <> -1) Then
            Me.DataGridView1.InvalidateRow(oldRowIndex)
        End If
        Me.oldRowIndex = Me.DataGridView1.CurrentCellAddress.Y
    End Sub

    Public Sub dataGridView1_RowPrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs) Handles DataGridView1.RowPrePaint
        ' Do not paint the focus rectangle here; it is painted
        ' by the PostPaint handler.
        e.PaintParts = e.PaintParts And Not DataGridViewPaintParts.Focus
        If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            ' Paint the gradient on the row.
            Dim rowRect As New Rectangle(Me.DataGridView1.RowHeadersWidth, e.RowBounds.Top, Me.DataGridView1.Columns.GetColumnsWidth(DataGridViewElementStates.Visible) - Me.DataGridView1.HorizontalScrollingOffset + 1, e.RowBounds.Height)
            ' The gradient runs left to right, from the selection back color to the row's
            ' inherited fore color. The brush is disposed in Finally even if filling fails.
            Dim gradientBrush As New Drawing2D.LinearGradientBrush(rowRect, Me.DataGridView1.DefaultCellStyle.SelectionBackColor, e.InheritedRowStyle.ForeColor, Drawing2D.LinearGradientMode.Horizontal)
            Try
                e.Graphics.FillRectangle(gradientBrush, rowRect)
            Finally
                gradientBrush.Dispose()
            End Try
        End If
    End Sub

    Public Sub dataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        ' Same rectangle as in RowPrePaint. Because per-cell focus painting was removed, the
        ' current row gets one focus rectangle here instead.
        Dim rowRect As New Rectangle(Me.DataGridView1.RowHeadersWidth, e.RowBounds.Top, Me.DataGridView1.Columns.GetColumnsWidth(DataGridViewElementStates.Visible) - Me.DataGridView1.HorizontalScrollingOffset + 1, e.RowBounds.Height)
        If Me.DataGridView1.CurrentCellAddress.Y = e.RowIndex Then
            e.DrawFocus(rowRect, True)
        End If
    End Sub

    Public Sub dataGridView1_RowHeightChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView1.RowHeightChanged
        ' Measures the content height without the current bottom padding, then makes the bottom
        ' padding absorb the rest of the row height. For example, a 40-pixel row whose content
        ' needs 22 gets a bottom padding of 18.
        Dim preferredHeight As Integer = e.Row.GetPreferredHeight(e.Row.Index,
        DataGridViewAutoSizeRowMode.AllCellsExceptHeader, True) - e.Row.DefaultCellStyle.Padding.Bottom
        Dim cellPadding As Padding = e.Row.DefaultCellStyle.Padding
        cellPadding.Bottom = e.Row.Height - preferredHeight
        e.Row.DefaultCellStyle.Padding = cellPadding
    End Sub

#End Region

End Class
