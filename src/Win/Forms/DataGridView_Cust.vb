' Extends the WinForms DataGridView with three optional behaviours: numbers painted in the row
' headers, custom Enter/Tab/Right/Left navigation, and a minimum row count that blocks the Delete
' key. The designer-visible properties are plain flags that the paint handler and the two
' key-processing overrides read on every event. ProcessDialogKey and ProcessDataGridViewKey share
' one decision tree that branches on TabStopNotReadOnly. When it is off, keys are translated into
' the grid's own down, up or Tab handling. When it is on, NextCell/PreviousCell find the next
' visible, editable cell, and NextCellMove/PreviousCellMove make it current; the
' ProcessDataGridViewKey path may also pass focus to another form control.
Imports System.ComponentModel

Namespace Win.Forms
Public Class DataGridView_Cust
    Inherits System.Windows.Forms.DataGridView

#Region "行番号表示"
    ''' <summary>
    ''' Read only by the RowPostPaint handler, so changing it affects rows painted after the change.
    ''' </summary>
    Private _ShowNumber As Boolean = False

    <Category("表示2"), Description("行番号を振るかどうかを指定します。"), DefaultValue(False)> _
    Public Property ShowRowNumber() As Boolean
        Get
            Return _ShowNumber

        End Get
        Set(ByVal value As Boolean)
            _ShowNumber = value
        End Set
    End Property


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub DataGridView_Cust_RowPostPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles Me.RowPostPaint
        ' With numbering off, the header is left exactly as the base grid painted it and its width
        ' is not adjusted.
        If _ShowNumber = False Then
            Exit Sub
        End If

        Dim tprRect As Rectangle

        ' The text box spans the row's height and stops 4 pixels short of the header's right edge,
        ' so right-aligned digits keep a small margin.
        tprRect = New Rectangle(e.RowBounds.Location.X, e.RowBounds.Location.Y, _
            RowHeadersWidth - 4, _
            Rows(e.RowIndex).Height)

        ' Row indexes are 0-based, so row 0 is labelled "1"; font and colour come from the header
        ' style so the number matches other header text.
        TextRenderer.DrawText(e.Graphics, _
            (e.RowIndex + 1).ToString, _
            RowHeadersDefaultCellStyle.Font, _
            tprRect, _
            RowHeadersDefaultCellStyle.ForeColor, _
            TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

        With Me
            ' Widens the header by 5 pixels for each extra digit in the row count; for example,
            ' 150 rows falls in 100 To 999 and gives 43. Counts of 1,000,000 or more match no
            ' case, so the width is left unchanged.
            Select Case .RowCount
                Case 0 To 9
                    .RowHeadersWidth = 33
                Case 10 To 99
                    .RowHeadersWidth = 38
                Case 100 To 999
                    .RowHeadersWidth = 43
                Case 1000 To 9999
                    .RowHeadersWidth = 48
                Case 10000 To 99999
                    .RowHeadersWidth = 53
                Case 100000 To 999999
                    .RowHeadersWidth = 58
            End Select
        End With
    End Sub
#End Region

#Region "上下左右フォーカス"
    ''' <summary>
    ''' 上下、左右フォーカス時のモード
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnterMode_Type

        ''' <summary>
        ''' 無効
        ''' </summary>
        ''' <remarks></remarks>
        None = 0

        ''' <summary>
        ''' 左右移動
        ''' </summary>
        ''' <remarks></remarks>
        LeftRight = 1

        ''' <summary>
        ''' 上下移動
        ''' </summary>
        ''' <remarks></remarks>
        UpDown = 2
    End Enum

    Private _EnterFocus As EnterMode_Type = EnterMode_Type.None

    <Category("キー"), Description("Enterキーによるフォーカスの上下、左右の移動を有効にします。")> _
    Public Property EnterFocus() As EnterMode_Type
        Get
            Return _EnterFocus
        End Get
        Set(ByVal value As EnterMode_Type)
            _EnterFocus = value
        End Set
    End Property
    ''' <summary>
    ''' Following the designer's ShouldSerialize/Reset naming convention, the property is written to
    ''' designer code only when it is not None, and Reset restores None.
    ''' </summary>
    Private Function ShouldSerializeEnterFocus() As Boolean
        Return Not EnterFocus.Equals(EnterMode_Type.None)
    End Function
    Private Sub ResetEnterFocus()
        _EnterFocus = EnterMode_Type.None
    End Sub

    ''' <summary>
    ''' 左右カーソルによる上下移動モード
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RightLeftMode_Type

        ''' <summary>
        ''' 無効
        ''' </summary>
        ''' <remarks></remarks>
        None = 0

        ''' <summary>
        ''' 左右移動
        ''' </summary>
        ''' <remarks></remarks>
        LeftRight = 1
    End Enum

    Private _RightLeftFocus As RightLeftMode_Type = RightLeftMode_Type.None

    <Category("キー"), Description("Right,Leftキーによるフォーカスの左右での改行移動を有効にします。")> _
    Public Property RightLeftFocus() As RightLeftMode_Type
        Get
            Return _RightLeftFocus
        End Get
        Set(ByVal value As RightLeftMode_Type)
            _RightLeftFocus = value
        End Set
    End Property
    Private Function ShouldSerializeRightLeftFocus() As Boolean
        Return Not RightLeftFocus.Equals(RightLeftMode_Type.None)
    End Function
    Private Sub ResetRightLeftFocus()
        _RightLeftFocus = RightLeftMode_Type.None
    End Sub
#End Region

    ''' <summary>
    ''' Handles keys as dialog keys. Every path that handles Enter, Tab or the arrows itself returns
    ''' early; other keys fall through to the base method.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim KeyResult As Boolean

        ' Off: keys are mapped onto the grid's built-in moves. On: the cell scan below replaces
        ' them, so only visible, non-read-only cells receive focus.
        If TabStopNotReadOnly = False Then

            If (EnterFocus) = EnterMode_Type.UpDown Then
                If (keyData And Keys.KeyCode) = Keys.Enter Then
                    ' Only a pure Shift counts as backwards; Ctrl+Shift+Enter does not equal
                    ' Keys.Shift, so it moves down.
                    If (keyData And Keys.Modifiers) <> Keys.Shift Then
                        Return ProcessDownKey(keyData)
                    Else
                        Return ProcessUpKey(keyData)
                    End If
                End If

            ElseIf EnterFocus = EnterMode_Type.LeftRight Then
                ' Re-entering with Keys.Tab matches none of the Enter, Right or Left tests, so the
                ' call reaches the base method and performs an ordinary Tab move.
                If (keyData And Keys.KeyCode) = Keys.Enter Then
                    If (keyData And Keys.Modifiers) <> Keys.Shift Then
                        'Tabと同じ動きをさせる
                        Return ProcessDialogKey(Keys.Tab)
                    Else
                        Return ProcessDialogKey(Keys.Tab Or Keys.Shift)
                    End If
                End If

            End If

            ' Right and Left are rewritten as Tab and Shift+Tab, so at a row's edge the caret
            ' wraps to the adjacent row rather than stopping.
            If RightLeftFocus = DataGridView_Cust.RightLeftMode_Type.LeftRight Then
                If (keyData And Keys.KeyCode) = Keys.Right Then
                    'Tabと同じ動きをさせる
                    Return ProcessDialogKey(Keys.Tab)
                ElseIf (keyData And Keys.KeyCode) = Keys.Left Then
                    Return ProcessDialogKey(Keys.Tab Or Keys.Shift)
                End If
            End If
            KeyResult = MyBase.ProcessDialogKey(keyData)
        ElseIf TabStopNotReadOnly = True Then

#Region "上下左右フォーカス"
            If TabStopNotReadOnly = True Then

                If (EnterFocus) = EnterMode_Type.UpDown Then
                    If (keyData And Keys.KeyCode) = Keys.Enter Then

                        If (keyData And Keys.Modifiers) <> Keys.Shift Then
                            ' Called without the flag, so at the last editable cell the focus
                            ' stays in the grid; the ProcessDataGridViewKey path passes True
                            ' instead.
                            Call NextCellMove()

                            Return False
                        Else
                            PreviousCellMove()
                            Return False

                        End If

                    End If
                ElseIf EnterFocus = EnterMode_Type.LeftRight Then
                    If (keyData And Keys.KeyCode) = Keys.Enter Then
                        If (keyData And Keys.Modifiers) <> Keys.Shift Then
                            'Tabと同じ動きをさせる
                            NextCellMove()
                            Return False
                        Else
                            PreviousCellMove()
                            Return False
                        End If
                    End If

                End If

                ' Tab is intercepted whatever EnterFocus is, so read-only and hidden cells are
                ' always skipped in this mode.
                If (keyData And Keys.KeyCode) = Keys.Tab Then


                    If (keyData And Keys.Modifiers) <> Keys.Shift Then
                        NextCellMove()
                        Return False
                    Else
                        PreviousCellMove()
                        Return False
                    End If

                End If

                If RightLeftFocus = DataGridView_Cust.RightLeftMode_Type.LeftRight Then
                    If (keyData And Keys.KeyCode) = Keys.Right Then
                        NextCellMove()
                        Return False
                    ElseIf (keyData And Keys.KeyCode) = Keys.Left Then
                        PreviousCellMove()
                        Return False
                    End If
                End If
#End Region
            End If

            ' Reached for keys none of the checks above matched, including Enter when EnterFocus
            ' is None.
            KeyResult = MyBase.ProcessDialogKey(keyData)
        End If


        Return KeyResult

    End Function

    ''' <summary>
    ''' Mirrors ProcessDialogKey but reads KeyCode and Modifiers from the event arguments instead of
    ''' masking a Keys value.
    ''' </summary>
    Protected Overloads Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        Dim KeyResult As Boolean

        If TabStopNotReadOnly = False Then

            If (EnterFocus = EnterMode_Type.UpDown) Then
                If (e.KeyCode = Keys.Enter) Then
                    If (e.Modifiers <> Keys.Shift) Then
                        ' Only the key code is passed, so the Shift modifier is dropped before the
                        ' down/up move runs.
                        Return ProcessDownKey(e.KeyCode)
                    Else
                        Return ProcessUpKey(e.KeyCode)
                    End If
                End If

            ElseIf EnterFocus = EnterMode_Type.LeftRight Then
                If (e.KeyCode = Keys.Enter) Then
                    If (e.Modifiers <> Keys.Shift) Then
                        'Tabと同じ動きをさせる
                        Return ProcessDialogKey(Keys.Tab)
                    Else
                        Return ProcessDialogKey(Keys.Tab Or Keys.Shift)
                    End If
                End If
            End If

            If RightLeftFocus = DataGridView_Cust.RightLeftMode_Type.LeftRight Then
                If (e.KeyCode = Keys.Right) Then
                    'Tabと同じ動きをさせる
                    Return ProcessDialogKey(Keys.Tab)
                ElseIf (e.KeyCode = Keys.Left) Then
                    Return ProcessDialogKey(Keys.Tab Or Keys.Shift)
                End If
            End If
            KeyResult = MyBase.ProcessDataGridViewKey(e)

        ElseIf TabStopNotReadOnly = True Then

#Region "上下左右フォーカス"
            If TabStopNotReadOnly = True Then
                If (EnterFocus) = EnterMode_Type.UpDown Then
                    If (e.KeyCode = Keys.Enter) Then

                        If (e.Modifiers <> Keys.Shift) Then
                            ' True lets focus go to the next control on the form when no editable
                            ' cell is left after the current one.
                            Call NextCellMove(True)
                            Return False
                        Else
                            Call PreviousCellMove(True)
                            Return False
                        End If
                    End If
                ElseIf EnterFocus = EnterMode_Type.LeftRight Then
                    If (e.KeyCode = Keys.Enter) Then
                        If (e.Modifiers <> Keys.Shift) Then
                            'Tabと同じ動きをさせる
                            NextCellMove(True)
                            Return False
                        Else
                            PreviousCellMove(True)
                            Return False
                        End If
                    End If
                End If

                ' As in ProcessDialogKey, Tab always uses the editable-cell scan in this mode,
                ' here with moves to neighbouring controls enabled.
                If (e.KeyCode = Keys.Tab) Then


                    If (e.Modifiers <> Keys.Shift) Then
                        Call NextCellMove(True)
                        Return False
                    Else
                        Call PreviousCellMove(True)
                        Return False
                    End If
                End If

                If RightLeftFocus = DataGridView_Cust.RightLeftMode_Type.LeftRight Then
                    If (e.KeyCode = Keys.Right) Then
                        Call NextCellMove(True)
                        Return False
                    ElseIf (e.KeyCode = Keys.Left) Then
                        Call PreviousCellMove(True)
                        Return False
                    End If
                End If
            End If
#End Region
            KeyResult = MyBase.ProcessDataGridViewKey(e)

        End If


        Return KeyResult

    End Function

    ''' <summary>
    ''' データグリッドビューに最低残す行数を指定します。0の場合は制限なし。
    ''' </summary>
    ''' <remarks></remarks>
    Private _NotDeleteRowCount As Integer = 0

    <Description("入力された行数より少ない行数に出来ないようにします。"), Category("キー")> _
    Public Property NotDeleteRowCount() As Integer
        Get
            Return _NotDeleteRowCount
        End Get
        Set(ByVal value As Integer)
            ' A negative value is rejected with a message and the previous value is kept; 0 means
            ' no limit.
            If value < 0 Then
                MessageBoxCust.Show("負の値は指定できません。", _
                                    "正の整数を入力してください。", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                Exit Property
            End If
            _NotDeleteRowCount = value
        End Set
    End Property
    ''' <summary>
    ''' Serialized only when non-zero, so the default of 0 stays out of designer code.
    ''' </summary>
    Private Function ShouldSerializeNotDeleteRowCount() As Boolean
        Return Not NotDeleteRowCount.Equals(0)
    End Function
    Private Sub ResetNotDeleteRowCount()
        _NotDeleteRowCount = 0
    End Sub

#Region "削除"
    ''' <summary>
    ''' Only a bare Delete key is checked. Modified keys and all other keys go straight to the base
    ''' handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        '削除
        If e.KeyData = Keys.Delete AndAlso _
        0 < NotDeleteRowCount AndAlso _
        Rows.Count - SelectedRows.Count < NotDeleteRowCount Then
            ' Example: with 5 rows, 3 selected and a limit of 3, 5 - 3 = 2 < 3 blocks the key;
            ' with 2 selected, 3 is not below 3 and the base handler runs. When the key is
            ' blocked, the base OnKeyDown is not called.
            MessageBoxCust.Show("レコードを【" & NotDeleteRowCount & "行】以下にすることはできません。", _
                                "行削除上限オーバー", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
        Else
            MyBase.OnKeyDown(e)
        End If

    End Sub
#End Region

#Region "ReadOnlyでないセルへのTabStop"

    ''' <summary>
    ''' ReadOnlyでないセルのみにTabStopを行うかどうか。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _TabStopNotReadOnly As Boolean = False
    ''' <summary>
    ''' Switches both key overrides between the grid's built-in moves and the editable-cell scan
    ''' below; it has no effect on painting.
    ''' </summary>
    <Description("ReadOnlyでないセルのみにTabStopを行うかどうか。"), DefaultValue(False), Category("動作2")> _
    Public Property TabStopNotReadOnly() As Boolean
        Get
            Return _TabStopNotReadOnly
        End Get
        Set(ByVal value As Boolean)
            _TabStopNotReadOnly = value
        End Set
    End Property

#Region "ユーティリティ"
    ''' <summary>
    ''' 現在のセルの次のセルを返します。取得できなければ時はNothingを返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function NextCell() As DataGridViewCell
        ' The scan covers the rest of the current row to the right, then each later row from
        ' column 0. The first cell that is both visible and not read-only wins. Nothing is
        ' returned when none is found, or when there is no current cell.
        If CurrentCell Is Nothing Then Return Nothing
        ' Rows are scanned top to bottom starting at the current row; the first branch handles
        ' that row and the second handles each later one.
        For i As Integer = CurrentRow.Index To Rows.Count - 1
            If CurrentRow.Index = i Then
                For j As Integer = CurrentCell.ColumnIndex + 1 To Columns.Count - 1
                    If CurrentCell.ColumnIndex + 1 > Columns.Count - 1 Then
                        'カラムが取得できない場合は次の行を跨ぐ
                        Exit For
                    Else
                        If Rows(i).Cells(j).Visible = True AndAlso _
                            Rows(i).Cells(j).ReadOnly = False Then
                            Return Rows(i).Cells(j)
                        End If
                    End If
                Next
            ElseIf CurrentRow.Index < i Then
                For j As Integer = 0 To Columns.Count - 1
                    If Rows(i).Cells(j).Visible = True AndAlso _
                        Rows(i).Cells(j).ReadOnly = False Then
                        Return Rows(i).Cells(j)
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 現在のセルの前のセルを返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PreviousCell() As DataGridViewCell
        ' With no current cell there is nothing to step back from, so the caller receives Nothing
        ' and does not move.
        If CurrentCell Is Nothing Then Return Nothing
        ' Mirror of NextCell: cells to the left in the current row, right to left, then each
        ' earlier row from its last column down to 0. The first cell that is both visible and not
        ' read-only is returned.
        For i As Integer = CurrentRow.Index To 0 Step -1
            If CurrentRow.Index = i Then
                ' At column 0 this range is -1 To 0 Step -1, which is empty, so the scan moves
                ' straight on to the previous row.
                For j As Integer = CurrentCell.ColumnIndex - 1 To 0 Step -1
                    If CurrentCell.ColumnIndex < 0 Then
                        Exit For
                    Else
                        If Rows(i).Cells(j).Visible = True AndAlso _
                            Rows(i).Cells(j).ReadOnly = False Then
                            Return Rows(i).Cells(j)
                        End If
                    End If
                Next
            ElseIf CurrentRow.Index > i Then
                For j As Integer = ColumnCount - 1 To 0 Step -1
                    If Rows(i).Cells(j).Visible = True AndAlso _
                        Rows(i).Cells(j).ReadOnly = False Then
                        Return Rows(i).Cells(j)
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region "上下移動"
    ''' <summary>
    ''' Moves to the cell NextCell finds. When none exists, focus stays put unless nextCtrl is True,
    ''' in which case it moves to the next control on the form.
    ''' </summary>
    Private Sub NextCellMove(Optional ByVal nextCtrl As Boolean = False)
        Dim TCell As DataGridViewCell = NextCell()
        ' Assumes the top-level control is a Form, since its ActiveControl is the starting point
        ' for the next focus move.
        Dim FRM As Form = CType(Me.TopLevelControl, Form)

        If TCell Is Nothing = True Then
            If nextCtrl = True Then
                ' Forward search for the next control with TabStop set, including nested controls
                ' and wrapping back to the first control.
                Me.TopLevelControl.SelectNextControl(FRM.ActiveControl, True, True, True, True)
            End If
        Else
            CurrentCell = TCell
        End If
    End Sub

    ''' <summary>
    ''' Backward counterpart of NextCellMove, built on PreviousCell.
    ''' </summary>
    Private Sub PreviousCellMove(Optional ByVal preCtrl As Boolean = False)
        Dim TCell As DataGridViewCell = PreviousCell()
        Dim FRM As Form = CType(Me.TopLevelControl, Form)

        If TCell Is Nothing = True Then
            If preCtrl = True Then
                ' forward is False here, so focus goes to the preceding tab-stop control, wrapping
                ' around at the first control.
                Me.TopLevelControl.SelectNextControl(FRM.ActiveControl, False, True, True, True)
            End If
        Else
            CurrentCell = TCell
        End If
    End Sub
#End Region
#End Region

End Class
End Namespace
