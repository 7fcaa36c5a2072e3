Imports Ralmerio.Sys.ConvertSn

Public Class ConvertSnTests
  <Fact>
  Public Sub DateTimeJpnWritesTheEraAndTwoDigitYear()
    ' 2026 is year 8 of the era that began on 1 May 2019, written as 08. 30 April 2019 is still
    ' year 31 of the previous era, and the next day is year 01. Month and day are not padded.
    Assert.Equal("令和08年12月15日", DateTimeJpn(#12/15/2026#))
    Assert.Equal("平成31年4月30日", DateTimeJpn(#4/30/2019#))
    Assert.Equal("令和01年5月1日", DateTimeJpn(#5/1/2019#))
    ' The overload without arguments formats the current date.
    Assert.Equal(DateTimeJpn(Date.Now), DateTimeJpn())
  End Sub

  <Fact>
  Public Sub ConversionFromDgrToDrReturnsTheBoundSourceRow()
    Dim table As New DataTable()
    table.Columns.Add("a")
    table.Rows.Add("x")
    table.Rows.Add("y")
    ' The BindingContext lets the grid bind and create its rows without a form. The conversion
    ' returns the very DataRow behind the grid row, not a copy.
    Using grid As New DataGridView With {.BindingContext = New BindingContext(), .DataSource = table}
      Assert.Same(table.Rows(1), ConversionFromDgrToDr(grid.Rows(1)))
    End Using
  End Sub

  <Fact>
  Public Sub InchAndCentimetre()
    ' One inch is 2.54 cm, as Single values.
    Assert.Equal(2.54F, InchToCm(1))
    Assert.Equal(1.0F, CmToInch(2.54F))
  End Sub

  <Fact>
  Public Sub DegreeAndRadian()
    ' The Decimal overloads are compared exactly against MathSn.PI, and the Double ones against
    ' Math.PI to 12 digits.
    Assert.Equal(Sys.MathSn.PI, DegreeToRadian(180D))
    Assert.Equal(180D, RadianToDegree(Sys.MathSn.PI))
    Assert.Equal(Math.PI / 2, DegreeToRadian(90.0R), 12)
    Assert.Equal(90.0R, RadianToDegree(Math.PI / 2), 12)
  End Sub

  ' Each forward conversion of one unit, and the member that converts back.
  <Theory>
  <InlineData(TaniTrans_Type.kgf_To_N, 9.80665, TaniTrans_Type.N_To_kgf)>
  <InlineData(TaniTrans_Type.kgf_To_kN, 0.00980665, TaniTrans_Type.kN_To_kgf)>
  <InlineData(TaniTrans_Type.tf_To_kN, 9.80665, TaniTrans_Type.kN_To_tf)>
  <InlineData(TaniTrans_Type.kgfcm_To_Nmm, 98.0665, TaniTrans_Type.Nmm_To_kgfcm)>
  <InlineData(TaniTrans_Type.kgfcm_To_Nm, 0.0980665, TaniTrans_Type.Nm_To_kgfcm)>
  <InlineData(TaniTrans_Type.kgf_cm2_To_N_mm2, 0.0980665, TaniTrans_Type.N_mm2_To_kgf_cm2)>
  <InlineData(TaniTrans_Type.kgf_cm3_To_N_mm3, 0.00980665, TaniTrans_Type.N_mm3_To_kgf_cm3)>
  <InlineData(TaniTrans_Type.kgfcm_To_kNm, 0.0000980665, TaniTrans_Type.kNm_To_kgfcm)>
  <InlineData(TaniTrans_Type.kgf_cm2_To_kN_m2, 98.0665, TaniTrans_Type.kN_m2_To_kgf_cm2)>
  <InlineData(TaniTrans_Type.kgf_cm3_To_kN_m3, 9806.65, TaniTrans_Type.kN_m3_To_kgf_cm3)>
  <InlineData(TaniTrans_Type.kgf_m_To_N_mm, 0.00980665, TaniTrans_Type.N_mm_To_kgf_m)>
  <InlineData(TaniTrans_Type.kgf_m_To_N_m, 9.80665, TaniTrans_Type.N_m_To_kgf_m)>
  <InlineData(TaniTrans_Type.kgf_mm2_To_kgf_cm2, 100.0, TaniTrans_Type.kgf_cm2_To_kgf_mm2)>
  <InlineData(TaniTrans_Type.N_mm2_To_N_cm2, 100.0, TaniTrans_Type.N_cm2_To_N_mm2)>
  <InlineData(TaniTrans_Type.kN_m2_To_N_mm2, 0.001, TaniTrans_Type.N_mm2_To_kN_m2)>
  Public Sub TaniTransConvertsAndTheInverseConvertsBack(ByVal type As TaniTrans_Type, ByVal one As Double, ByVal back As TaniTrans_Type)
    ' In Decimal, one unit gives exactly the listed factor. A round trip of 3 is compared after
    ' rounding to 20 places, so the inverse factor does not need to be exact.
    Assert.Equal(CDec(one), TaniTrans(1D, type))
    Assert.Equal(3D, Math.Round(TaniTrans(TaniTrans(3D, type), back), 20))
    ' Double results are compared to 12 and 9 digits because the binary factors are inexact.
    Assert.Equal(one, TaniTrans(1.0R, type), 12)
    Assert.Equal(3.0R, TaniTrans(TaniTrans(3.0R, type), back), 9)
  End Sub

  <Fact>
  Public Sub TaniTransRoundsHalfAwayFromZeroToDecPoint()
    ' 1 kgf is 9.80665 N, which is 9.81 at two places and 10 at none. 0.02345 kgf/mm² times 100 is
    ' 2.345, which rounds to 2.35 and to -2.35 for the negative value, so halves go away from zero
    ' rather than to even.
    Assert.Equal(9.81D, TaniTrans(1D, TaniTrans_Type.kgf_To_N, 2))
    Assert.Equal(2.35D, TaniTrans(0.02345D, TaniTrans_Type.kgf_mm2_To_kgf_cm2, 2))
    Assert.Equal(-2.35D, TaniTrans(-0.02345D, TaniTrans_Type.kgf_mm2_To_kgf_cm2, 2))
    Assert.Equal(10D, TaniTrans(1D, TaniTrans_Type.kgf_To_N, 0))
    Assert.Equal(9.81R, TaniTrans(1.0R, TaniTrans_Type.kgf_To_N, 2), 12)
    Assert.Equal(-9.81R, TaniTrans(-1.0R, TaniTrans_Type.kgf_To_N, 2), 12)
    ' An undefined member converts to 0 rather than throwing.
    Assert.Equal(0D, TaniTrans(5D, CType(99, TaniTrans_Type)))
  End Sub
End Class
