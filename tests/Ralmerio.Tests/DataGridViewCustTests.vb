Imports Ralmerio.Win.Forms.DataGridView_Cust

Public Class DataGridViewCustTests
  ''' <summary>Reaches the protected key handlers.</summary>
  Private Class Grid
    Inherits DataGridView_Cust

    ''' <summary>
    ''' Keys reach the grid either as dialog keys or through its own key processing. The tests use
    ''' both paths because they differ once no editable cell is left.
    ''' </summary>
    Public Function Dialog(ByVal key As Keys) As Boolean
      Return ProcessDialogKey(key)
    End Function

    Public Sub GridKey(ByVal key As Keys)
      ProcessDataGridViewKey(New KeyEventArgs(key))
    End Sub

    Public Sub Down(ByVal key As Keys)
      OnKeyDown(New KeyEventArgs(key))
    End Sub

    Public ReadOnly Property At() As Point
      Get
        ' X is the column index and Y is the row index.
        Return CurrentCellAddress
      End Get
    End Property
  End Class

  ' A shown form holding a grid of rows by four columns, B read-only and C hidden, and a button after it.
  Private Shared Function Shown(ByVal rows As Integer, ByRef grid As Grid) As Form
    Dim frm As New Form()
    ' The new-row line is off, so the row count equals the rows added.
    grid = New Grid With {.AllowUserToAddRows = False, .Dock = DockStyle.Top}
    For Each col In {"A", "B", "C", "D"}
      grid.Columns.Add(col, col)
    Next
    grid.Columns("B").ReadOnly = True
    grid.Columns("C").Visible = False
    For i = 1 To rows
      grid.Rows.Add()
    Next
    ' The button follows the grid in tab order, so leaving the grid lands on it.
    frm.Controls.Add(New Button With {.Dock = DockStyle.Bottom, .TabIndex = 1})
    frm.Controls.Add(grid)
    frm.Show()
    ' The grid needs focus for the ActiveControl checks to mean anything.
    grid.Focus()
    Return frm
  End Function

  <Fact>
  Public Sub ShowRowNumberWidensTheHeaderByDigitCountAfterAPaint()
    Dim grid As Grid = Nothing
    Using frm = Shown(12, grid)
      ' Without ShowRowNumber, a paint leaves the hand-set width alone.
      grid.RowHeadersWidth = 60
      grid.Refresh()
      Assert.Equal(60, grid.RowHeadersWidth)
      grid.ShowRowNumber = True
      grid.Refresh()
      ' The width changes on paint, hence the Refresh calls. 12 rows need two digits and give 38;
      ' 150 rows need three and give 43.
      Assert.Equal(38, grid.RowHeadersWidth)
      grid.Rows.Add(150 - 12)
      grid.Refresh()
      Assert.Equal(43, grid.RowHeadersWidth)
    End Using
  End Sub

  <Fact>
  Public Sub EnterAndArrowsMoveTheGridsOwnWay()
    Dim grid As Grid = Nothing
    Using frm = Shown(3, grid)
      grid.EnterFocus = EnterMode_Type.UpDown
      ' In UpDown mode Enter moves down a row and Shift+Enter moves back up.
      grid.GridKey(Keys.Enter)
      Assert.Equal(New Point(0, 1), grid.At)
      grid.GridKey(Keys.Enter Or Keys.Shift)
      Assert.Equal(New Point(0, 0), grid.At)
      grid.EnterFocus = EnterMode_Type.LeftRight
      ' In LeftRight mode Enter moves to column 1, because read-only B is still a stop while
      ' TabStopNotReadOnly is off.
      grid.GridKey(Keys.Enter)
      Assert.Equal(New Point(1, 0), grid.At)
      grid.RightLeftFocus = RightLeftMode_Type.LeftRight
      grid.Dialog(Keys.Right)
      ' Right from B skips hidden column C and lands on D.
      Assert.Equal(New Point(3, 0), grid.At)
      grid.Dialog(Keys.Right)
      ' Right at the last column wraps to the first column of the next row, and Left from there
      ' wraps back.
      Assert.Equal(New Point(0, 1), grid.At)
      grid.GridKey(Keys.Left)
      Assert.Equal(New Point(3, 0), grid.At)
    End Using
  End Sub

  <Fact>
  Public Sub TabStopNotReadOnlySkipsHiddenAndReadOnlyCellsThenLeavesTheGrid()
    Dim grid As Grid = Nothing
    Using frm = Shown(2, grid)
      grid.TabStopNotReadOnly = True
      grid.EnterFocus = EnterMode_Type.LeftRight
      grid.GridKey(Keys.Enter)
      ' With TabStopNotReadOnly on, Enter from A skips read-only B and hidden C and lands on D.
      Assert.Equal(New Point(3, 0), grid.At)
      grid.Dialog(Keys.Tab)
      ' Tab wraps from D to A on the next row, and Shift+Tab returns.
      Assert.Equal(New Point(0, 1), grid.At)
      grid.Dialog(Keys.Tab Or Keys.Shift)
      Assert.Equal(New Point(3, 0), grid.At)
      grid.RightLeftFocus = RightLeftMode_Type.LeftRight
      grid.GridKey(Keys.Left)
      ' Left from D skips back over C and B to A.
      Assert.Equal(New Point(0, 0), grid.At)
      grid.EnterFocus = EnterMode_Type.UpDown
      grid.GridKey(Keys.Enter)
      ' With TabStopNotReadOnly on, Enter in UpDown mode still lands on D of the same row, not on
      ' the row below.
      Assert.Equal(New Point(3, 0), grid.At)
      grid.Dialog(Keys.Right)
      grid.Dialog(Keys.Right)
      ' Right goes from D on row 0 to A on row 1, then to D on row 1.
      Assert.Equal(New Point(3, 1), grid.At)
      grid.Dialog(Keys.Right)
      ' No editable cell is left: the dialog-key path stays, the grid-key path moves on.
      Assert.Equal(New Point(3, 1), grid.At)
      Assert.Same(grid, frm.ActiveControl)
      grid.GridKey(Keys.Tab)
      Assert.IsType(Of Button)(frm.ActiveControl)
    End Using
    ' With no rows there is no current cell: Tab stays, or on the grid-key path moves on.
    Using frm = Shown(0, grid)
      grid.TabStopNotReadOnly = True
      grid.Dialog(Keys.Tab Or Keys.Shift)
      Assert.Same(grid, frm.ActiveControl)
      grid.GridKey(Keys.Tab)
      Assert.IsType(Of Button)(frm.ActiveControl)
    End Using
  End Sub

  <Fact>
  Public Sub DeleteIsRefusedBelowNotDeleteRowCount()
    Dim grid As Grid = Nothing
    Using frm = Shown(3, grid)
      grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
      ' With three rows and a floor of three, deleting is refused: the box names the row count and
      ' no row goes. A floor of two lets the selected row go with no box.
      grid.NotDeleteRowCount = 3
      grid.Rows(0).Selected = True
      Dim boxes = Modal.Boxes(Sub() grid.Down(Keys.Delete))
      Assert.Equal("行削除上限オーバー", boxes.Single().Item1)
      Assert.Contains("【3行】", boxes.Single().Item2)
      Assert.Equal(3, grid.Rows.Count)
      grid.NotDeleteRowCount = 2
      Assert.Empty(Modal.Boxes(Sub() grid.Down(Keys.Delete)))
      Assert.Equal(2, grid.Rows.Count)
    End Using
  End Sub

  <Fact>
  Public Sub NegativeNotDeleteRowCountIsRefused()
    Using grid As New Grid With {.NotDeleteRowCount = 4}
      ' A negative value raises a box and the old value is kept.
      Dim boxes = Modal.Boxes(Sub() grid.NotDeleteRowCount = -1)
      Assert.Equal("正の整数を入力してください。", boxes.Single().Item1)
      Assert.Equal(4, grid.NotDeleteRowCount)
    End Using
  End Sub
End Class
