''' <summary>
''' Exercises the range and format checks in Check and the message box they raise. Each call runs
''' through Modal.Boxes, which yields one caption-and-text pair per box shown, so a test can assert
''' both the return value and whether a warning appeared. The first test fixes the pair order: the
''' caption comes first and the body second. The text-box and string overloads of CheckValueScope
''' are covered separately, as are bounds that do not parse and two small byte-count helpers.
''' </summary>
Public Class CheckTests
  <Fact>
  Public Sub MessageBoxCustShowsTextCaptionAndReturnsTheButton()
    Dim result As DialogResult
    Dim boxes = Modal.Boxes(Sub() result = MessageBoxCust.Show("本文", "題名", MessageBoxButtons.OK, MessageBoxIcon.Information))
    Assert.Equal({Tuple.Create("題名", "本文")}, boxes)
  End Sub

  <Fact>
  Public Sub TextBoxScopePassesEmptyAndInRangeWithoutABox()
    Dim box As New TextBox()
    Dim ok As Boolean
    ' An empty text box passes with no box shown.
    Assert.Empty(Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "0", "100")))
    Assert.True(ok)
    box.Text = "100"
    ' The fourth argument asks for whole numbers, and 100 equals the upper bound, so the bound
    ' itself is accepted.
    Assert.Empty(Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "0", "100", True)))
    Assert.True(ok)
  End Sub

  <Fact>
  Public Sub TextBoxScopeOutOfRangeWarnsAndClearsWithDel()
    Using frm As New Form()
      Dim box As New TextBox With {.Text = "101"}
      frm.Controls.Add(box)
      ' The form is shown so the box can hold a selection: after the failure the text "101" stays
      ' and all three of its characters are selected.
      frm.Show()
      Dim ok As Boolean = True
      Dim boxes = Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "0", "100"))
      Assert.False(ok)
      Assert.Equal("入力値の規定オーバー", boxes.Single().Item1)
      Assert.Contains("【入力可能範囲:0～100】", boxes.Single().Item2)
      Assert.Equal("101", box.Text)
      Assert.Equal(3, box.SelectionLength)
      ' A fifth argument of True clears the rejected text, and equal bounds switch the message to
      ' a single allowed value.
      boxes = Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "5", "5", True, True))
      Assert.False(ok)
      Assert.Contains("【入力可能値：5】", boxes.Single().Item2)
      Assert.Equal("", box.Text)
    End Using
  End Sub

  <Fact>
  Public Sub TextBoxScopeRejectsTextThatIsNotANumber()
    Dim box As New TextBox With {.Text = "abc"}
    Dim ok As Boolean = True
    Assert.Equal("値が数値ではありません。", Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "0", "100")).Single().Item1)
    Assert.False(ok)
    box.Text = "1.5"
    Assert.Equal("値が正の整数ではありません。", Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "0", "100", True)).Single().Item1)
    Assert.False(ok)
  End Sub

  <Fact>
  Public Sub StringScopeChecksTheFormatBeforeTheRange()
    Dim ok As Boolean = True
    ' A trailing sign, letters and an expression all fail the number check before any range is
    ' compared.
    For Each bad In {"5-", "abc", "1+2"}
      Dim boxes = Modal.Boxes(Sub() ok = Check.CheckValueScope(bad, "0", "10"))
      Assert.False(ok)
      Assert.Equal("値が数値ではありません。", boxes.Single().Item1)
    Next
    Assert.Equal("値が正の整数ではありません。", Modal.Boxes(Sub() ok = Check.CheckValueScope("1.5", "0", "10", True)).Single().Item1)
    Assert.False(ok)
    ' "-5" is a number, so it gets past the format checks and fails only on the range, which gives
    ' the over-range box instead of a format one.
    Dim value = "-5"
    Dim range = Modal.Boxes(Sub() ok = Check.CheckValueScope(value, "0", "10", True)).Single()
    Assert.False(ok)
    Assert.Equal("入力値の規定オーバー", range.Item1)
    Assert.Contains("【入力可能範囲:0～10】", range.Item2)
    value = "10.5"
    ' Without the whole-number flag, decimal bounds and values are accepted, and 10.5 equals the
    ' upper bound.
    Assert.Empty(Modal.Boxes(Sub() ok = Check.CheckValueScope(value, "0.5", "10.5")))
    Assert.True(ok)
    Assert.True(Check.CheckValueScope(CType(Nothing, String), "0", "1"))
  End Sub

  <Fact>
  Public Sub ScopeWithBoundsThatDoNotParseIsFalseWithoutABox()
    Dim ok As Boolean = True
    Dim value = "5"
    ' A bound that does not parse ("a"), or that is not whole when whole numbers are required
    ' ("1.5"), gives False with no box.
    Assert.Empty(Modal.Boxes(Sub() ok = Check.CheckValueScope(value, "a", "10", True)))
    Assert.False(ok)
    Dim box As New TextBox With {.Text = "5"}
    Assert.Empty(Modal.Boxes(Sub() ok = Check.CheckValueScope(box, "0", "1.5", True)))
    Assert.False(ok)
  End Sub

  <Fact>
  Public Sub OverByteCountHalvesTheBytesOverTheLimit()
    ' 15 bytes against a limit of 10 is 5 over, and halving that gives 2.5; a count at or under
    ' the limit gives 0.
    Assert.Equal(2.5F, Check.OverByteCount(10, 15))
    Assert.Equal(0F, Check.OverByteCount(10, 10))
    Assert.Equal(0F, Check.OverByteCount(10, 3))
  End Sub

  <Fact>
  Public Sub StringByteReturnCountsShiftJisBytes()
    ' In Shift_JIS "あ" takes two bytes and "A" takes one, 3 in all.
    Assert.Equal(3, Str.StringByteReturn("あA"))
  End Sub
End Class
