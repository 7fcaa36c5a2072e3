Imports Ralmerio.Sys.MathSn

Public Class MathSnTests
  ''' <summary>
  ''' Column a holds 3, text, 9 and -1, and column b starts with text, so both columns test skipping
  ''' cells that are not numbers.
  ''' </summary>
  Private Shared Function Table() As DataTable
    Dim t As New DataTable()
    t.Columns.Add("a")
    t.Columns.Add("b")
    t.Rows.Add("3", "x")
    t.Rows.Add("text", "-4")
    t.Rows.Add("9", "2")
    t.Rows.Add("-1", "8")
    Return t
  End Function

  <Fact>
  Public Sub ScopeMaxValueOverAnArrayListRange()
    ' Text counts as out of range.
    Dim values As New ArrayList From {1, 5, "x", 9, 12}
    ' A value counts when it is at least the lower limit and below the upper limit. Limits 10 and
    ' 2 leave 5 and 9, so the maximum is 9; limits 9 and 5 leave only 5; False asks for the
    ' minimum.
    Assert.Equal(9D, ScopeMaxValue(values, 10D, 2D))
    Assert.Equal(5D, ScopeMaxValue(values, 9D, 5D))
    Assert.Equal(5D, ScopeMaxValue(values, 10D, 2D, False))
    ' With only an upper limit of 1, no value counts and the result is 0.
    Assert.Equal(0D, ScopeMaxValue(values, 1D))
    ' Zero is a value like any other, not a mark of "nothing found yet".
    Assert.Equal(0D, ScopeMaxValue(New ArrayList From {-3, 0, -1}, 1D, -5D))
    Assert.Equal(0D, ScopeMaxValue(New ArrayList From {5, 0, 3}, 10D, -1D, False))
  End Sub

  <Fact>
  Public Sub ScopeMaxValueAndIndexOverAnArray()
    Dim values = {3D, -1D, 7D, 7D}
    Assert.Equal(7D, ScopeMaxValue(values))
    Assert.Equal(-1D, ScopeMaxValue(values, False))
    ' On a tie the first index wins, so 7 at indexes 2 and 3 gives 2. An empty array gives -1.
    Assert.Equal(2, ScopeMaxValueIndex(values))
    Assert.Equal(1, ScopeMaxValueIndex(values, False))
    Assert.Equal(-1, ScopeMaxValueIndex(New Decimal() {}))
  End Sub

  <Fact>
  Public Sub ScopeMaxValueAndIndexOverAColumnSkipText()
    Dim a = Table().Columns("a")
    ' Text cells are skipped, leaving a maximum of 9 at row 2 and a minimum of -1 at row 3.
    Assert.Equal(9D, ScopeMaxValue(a))
    Assert.Equal(-1D, ScopeMaxValue(a, False))
    Assert.Equal(2, ScopeMaxValueIndex(a))
    Assert.Equal(3, ScopeMaxValueIndex(a, False))
    ' Both row bounds are inclusive. Rows 0 to 1 hold 3 and text, giving 3. Rows 1 to 3 have a
    ' minimum of -1, plus 4 is 3. Row 1 alone is text, giving 0, or index -1.
    Assert.Equal(3D, ScopeMaxValue(a, 0, 1))
    Assert.Equal(3D, ScopeMaxValue(a, 1, 3, False) + 4D)
    Assert.Equal(0D, ScopeMaxValue(a, 1, 1))
    Assert.Equal(2, ScopeMaxValueIndex(a, 1, 3))
    Assert.Equal(-1, ScopeMaxValueIndex(a, 1, 1))
  End Sub

  <Fact>
  Public Sub ScopeOverAColumnRangeRefusesABadRange()
    Dim a = Table().Columns("a")
    ' A reversed range, or an end past the last row, throws for the value form but gives -1 for
    ' the index form.
    Assert.Throws(Of ArgumentException)(Function() ScopeMaxValue(a, 2, 1))
    Assert.Throws(Of ArgumentException)(Function() ScopeMaxValue(a, 0, 4))
    Assert.Equal(-1, ScopeMaxValueIndex(a, 2, 1))
    Assert.Equal(-1, ScopeMaxValueIndex(a, 0, 4))
  End Sub

  <Fact>
  Public Sub ScopeMaxValueOverARowAndATable()
    Dim t = Table()
    ' Row 0 holds 3 and text, giving 3. Row 1 holds text and -4, giving a minimum of -4. The whole
    ' table has a maximum of 9 and a minimum of -4, and an empty table gives 0.
    Assert.Equal(3D, ScopeMaxValue(t.Rows(0)))
    Assert.Equal(-4D, ScopeMaxValue(t.Rows(1), False))
    Assert.Equal(9D, ScopeMaxValue(t))
    Assert.Equal(-4D, ScopeMaxValue(t, False))
    t.Rows.Clear()
    Assert.Equal(0D, ScopeMaxValue(t))
  End Sub

  <Fact>
  Public Sub RoundingMovesAwayFromOrTowardsZero()
    ' Rounding up moves away from zero, rounding down moves toward it, and MyRound sends halves
    ' away from zero, for both signs. For example, -1.231 rounds up to -1.24.
    Assert.Equal(1.24D, MyRoundUp(1.231D, 2))
    Assert.Equal(-1.24D, MyRoundUp(-1.231D, 2))
    Assert.Equal(1.23D, MyRoundDown(1.239D, 2))
    Assert.Equal(-1.23D, MyRoundDown(-1.239D, 2))
    Assert.Equal(1.24D, MyRound(1.235D, 2))
    Assert.Equal(-1.24D, MyRound(-1.235D, 2))
    Assert.Equal(1.23D, MyRound(1.2349D, 2))
    Assert.Equal(1.24R, MyRoundUp(1.231R, 2), 12)
    Assert.Equal(-1.24R, MyRoundUp(-1.231R, 2), 12)
    Assert.Equal(1.23R, MyRoundDown(1.239R, 2), 12)
    Assert.Equal(-1.23R, MyRoundDown(-1.239R, 2), 12)
    Assert.Equal(3.0R, MyRound(2.5R, 0), 12)
    Assert.Equal(-3.0R, MyRound(-2.5R, 0), 12)
    ' NaN passes through unchanged.
    Assert.True(Double.IsNaN(MyRound(Double.NaN, 1)))
    ' 1.1 * 100 is a hair over 110 in binary, 0.29 * 100 a hair under 29, 1.005 * 100 under 100.5.
    Assert.Equal(1.1R, MyRoundUp(1.1R, 2), 12)
    Assert.Equal(0.29R, MyRoundDown(0.29R, 2), 12)
    Assert.Equal(1.01R, MyRound(1.005R, 2), 12)
  End Sub

  <Fact>
  Public Sub RoundingShowsItsNoticeOnlyWhenDigitsAreLost()
    Dim result As Decimal
    ' A notice appears only when digits are dropped. 1.235 loses its third decimal, so the body
    ' names the item and the third place. 1.23 already fits two places, so no box is shown.
    Dim boxes = Modal.Boxes(Sub() result = MyRound(1.235D, 2, True, "重量"))
    Assert.Equal(1.24D, result)
    Assert.Equal(Tuple.Create("入力値の四捨五入", "重量" & Environment.NewLine & "小数点【第3位】で四捨五入されます。"), boxes.Single())
    Dim down As Double
    Assert.Equal("入力値の切り捨て", Modal.Boxes(Sub() down = MyRoundDown(1.239R, 2, True)).Single().Item1)
    Assert.Equal(1.23R, down, 12)
    Assert.Equal("入力値の切り上げ", Modal.Boxes(Sub() MyRoundUp(1.231D, 2, True)).Single().Item1)
    Assert.Empty(Modal.Boxes(Sub() MyRoundUp(1.23R, 2, True)))
  End Sub

  <Fact>
  Public Sub DecPointUCCountsDecimalPlaces()
    ' The count of decimal places ignores the sign.
    Assert.Equal(0, DecPointUC(3D))
    Assert.Equal(2, DecPointUC(1.25D))
    Assert.Equal(2, DecPointUC(-1.25D))
    Assert.Equal(1, DecPointUC(-0.5D))
  End Sub

  <Fact>
  Public Sub ValueHelpers()
    Assert.Equal("yes", MyIIF(True, "yes", "no"))
    Assert.Equal(2, MyIIF(False, 1, 2))
    Assert.Equal(1.5D, MyIIF(True, 1.5D, 2D))
    ' MySgn returns -1, 0 or 1 for both Decimal and Double.
    Assert.Equal({-1, 0, 1}, {MySgn(-2D), MySgn(0D), MySgn(0.1D)})
    Assert.Equal({-1, 0, 1}, {MySgn(-2.0R), MySgn(0.0R), MySgn(0.1R)})
    Assert.Equal(2.5D, MyAbs(-2.5D))
    Assert.Equal(2.5R, MyAbs(-2.5R))
    ' Only positive numbers gain a plus sign; zero, negatives and text come back unchanged.
    Assert.Equal({"+5", "-5", "0", "abc"}, {"5", "-5", "0", "abc"}.Select(AddressOf StringSignPlus))
  End Sub

  <Fact>
  Public Sub NumHalfConvertAndNumberOf()
    ' Full-width digits become half-width ones.
    Assert.Equal("0123456789", NumHalfConvert("０１２３４５６７８９"))
    ' The second argument lets full-width digits count as a number. Without it, full-width text is
    ' not a number.
    Assert.True(NumberOf("１２.５", True))
    Assert.False(NumberOf("１２"))
    Assert.True(NumberOf("12.5"))
    Assert.False(NumberOf("1a", True))
  End Sub
End Class
