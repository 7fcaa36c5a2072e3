' Converts between formats and units. It turns dates into Japanese-era text, gets the DataRow
' behind a bound DataGridView row, and converts inches and centimetres, degrees and radians, and
' force, moment, load and stress units chosen by the TaniTrans_Type enum. TaniTrans has a Decimal
' path and a Double path. Each path has a rounding overload that first calls the unrounded one and
' then rounds half away from zero to a set number of decimal places. The Decimal path takes its
' constants from MathSn, while the Double path writes 9.80665 and pi as literals.
Namespace Sys
Public Class ConvertSn
  Private Sub New()
  End Sub

#Region "日付をJpn形式へ変換する"
  ''' <summary>現在日付を<para>令和yy年M月d日の形式へ変換する</para></summary>
  ''' <returns>令和18年10月5日</returns>
  Public Shared Function DateTimeJpn() As String
    ' 表示形式を用意
    Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
    ' 暦は和暦を使う
    ci.DateTimeFormat.Calendar = _
        New System.Globalization.JapaneseCalendar()

    ' The JapaneseCalendar must be assigned because ja-JP formats with the Gregorian calendar by
    ' default; with it, "gg" gives the era name and "yy" the two-digit year within that era, while
    ' M and d are printed without leading zeros.
    Return System.DateTime.Now.ToString("ggyy年M月d日", ci)
  End Function
  ''' <summary><para>指定日付を和暦形式へ変換する</para></summary>
  ''' <remarks><para>Overloads</para></remarks>
  Public Shared Function DateTimeJpn(ByVal dateTime As DateTime) As String
    ' 表示形式を用意
    Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
    ' 暦は和暦を使う
    ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
    ' Applies the same era formatting to the given date; its time of day is dropped.
    Return dateTime.ToString("ggyy年M月d日", ci)
  End Function
#End Region
#Region "データグリッドビューのローに格納されているデータをDataRowでとって送り返す"
  ''' <summary>
  ''' The row must be bound to a DataView-backed source such as a DataTable, so that DataBoundItem
  ''' is a DataRowView; any other bound item makes DirectCast throw InvalidCastException, and an
  ''' unbound row fails when .Row is read.
  ''' </summary>
  Public Shared Function ConversionFromDgrToDr(ByVal dgvRow As System.Windows.Forms.DataGridViewRow) As System.Data.DataRow
    Dim dv As System.Data.DataRowView = DirectCast(dgvRow.DataBoundItem, _
        System.Data.DataRowView)
    ' The returned DataRow is the row in the underlying table, so edits to it change the grid's
    ' data source.
    Return dv.Row
  End Function
#End Region
#Region "インチ・センチの相互変換"
  ''' <summary>インチをセンチ(cm)へ変換。1in=2.54cm</summary>
  ''' <param name="inch">インチ</param>
  Public Shared Function InchToCm(ByVal inch As Single) As Single
    ' e.g. 10 in gives 25.4 cm; Single arithmetic keeps about seven significant digits.
    Return inch * 2.54F
  End Function
  ''' <summary>センチをインチ(in)へ変換。1in=2.54cm</summary>
  ''' <param name="cm">センチ</param>
  Public Shared Function CmToInch(ByVal cm As Single) As Single
    ' Inverse of InchToCm; e.g. 25.4 cm gives 10 in.
    Return cm / 2.54F
  End Function
#End Region
#Region "弧度法と度数法の変換"
  ''' <summary>度数法(degree)を弧度法(radian)へ変換</summary>
  ''' <param name="degree">度数法</param>
  ''' <returns>弧度法</returns>
  Public Shared Function DegreeToRadian(ByVal degree As Decimal) As Decimal
    ' The Decimal version takes pi from MathSn.PI; e.g. 180 degrees returns that constant.
    Return degree * MathSn.PI / 180
  End Function
  ''' <summary>度数法(degree)を弧度法(radian)へ変換</summary>
  ''' <param name="degree">度数法</param>
  ''' <returns>弧度法</returns>
  ''' <remarks>Double</remarks>
  Public Shared Function DegreeToRadian(ByVal degree As Double) As Double
    ' The Double version writes pi out; e.g. 90 degrees gives about 1.5708.
    Return degree * 3.1415926535897936R / 180
  End Function


  ''' <summary>弧度法(radian)を度数法(degree)へ変換</summary>
  ''' <param name="radian">弧度法</param>
  ''' <returns>度数法</returns>
  Public Shared Function RadianToDegree(ByVal radian As Decimal) As Decimal
    ' e.g. MathSn.PI radians gives 180 degrees.
    Return radian * 180 / MathSn.PI
  End Function
  ''' <summary>弧度法(radian)を度数法(degree)へ変換</summary>
  ''' <param name="radian">弧度法</param>
  ''' <returns>度数法</returns>
  ''' <remarks>Double</remarks>
  Public Shared Function RadianToDegree(ByVal radian As Double) As Double
    ' Double counterpart; e.g. 1 radian gives about 57.2958 degrees.
    Return radian * 180 / 3.1415926535897936R
  End Function

#End Region
#Region "単位系変換(テンプレート)"
  ''' <summary>単位系変換列挙体</summary>
  Public Enum TaniTrans_Type
    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so inserting a member mid-list shifts the
    ''' integer value of every later member and any stored integer would map to a different
    ''' conversion.
    ''' </summary>
    kgf_To_N                     'キログラム重をニュートンに変換する
    kgf_To_kN                    'キログラム重をキロニュートンに変換する
    tf_To_kN                     'トン重をキロニュートンに変換する
    kgfcm_To_Nmm                 'キログラム重センチをニュートンミリに変換する
    kgfcm_To_Nm                  'キログラム重センチをニュートンメートルに変換する
    kgf_cm2_To_N_mm2             'キログラム重毎平方センチをニュートン毎平方ミリに変換する
    kgf_cm3_To_N_mm3             'キログラム重毎立方センチをニュートン毎立方ミリに変換する
    kgfcm_To_kNm                 'キログラム重センチをキロニュートンメートルに変換する
    kgf_cm2_To_kN_m2             'キログラム重毎平方センチをキロニュートン毎平方メートルに変換する
    kgf_cm3_To_kN_m3             'キログラム重毎立方センチをキロニュートン毎立方メートルに変換する
    kgf_m_To_N_mm                'キログラム重毎メートルをニュートン毎ミリに変換する
    kgf_m_To_N_m                 'キログラム重毎メートルをニュートン毎メートルに変換する
    N_To_kgf                     'ニュートンをキログラム重に変換する
    kN_To_kgf                    'キロニュートンをキログラム重に変換する
    kN_To_tf                     'キロニュートンをトン重に変換する
    Nmm_To_kgfcm                 'ニュートンミリをキログラム重センチに変換する
    Nm_To_kgfcm                  'ニュートンメートルをキログラム重センチに変換する
    N_mm2_To_kgf_cm2             'ニュートン毎平方ミリをキログラム重毎平方センチに変換する
    N_mm3_To_kgf_cm3             'ニュートン毎立方ミリをキログラム重毎立方センチに変換する
    kNm_To_kgfcm                 'キロニュートンメートルをキログラム重センチに変換する
    kN_m2_To_kgf_cm2             'キロニュートン毎平方メートルをキログラム重毎平方センチに変換する
    kN_m3_To_kgf_cm3             'キロニュートン毎立方メートルをキログラム重毎立方センチに変換する
    N_mm_To_kgf_m                'ニュートン毎ミリをキログラム重毎メートルに変換する
    N_m_To_kgf_m                 'ニュートン毎メートルをキログラム重毎メートルに変換する
    kgf_mm2_To_kgf_cm2           'キログラム重毎平方ミリをキログラム重毎平方センチに変換する
    kgf_cm2_To_kgf_mm2           'キログラム重毎平方センチをキログラム重毎平方ミリに変換する
    N_mm2_To_N_cm2               'ニュートン毎平方ミリをニュートン毎平方センチに変換する
    N_cm2_To_N_mm2               'ニュートン毎平方センチをニュートン毎平方ミリに変換する
    kN_m2_To_N_mm2               'キロニュートン毎平方メートルをニュートン毎平方ミリに変換する
    N_mm2_To_kN_m2               'ニュートン毎平方ミリをキロニュートン毎平方メートルに変換する
  End Enum

  ''' <summary>単位系データを変換先の書式に基づいて変換して返します。</summary>
  ''' <param name="value">変換対象の数値</param>
  ''' <param name="type">TaniTrans_Typeを使用して、単位系を指定してください
  ''' </param>
  ''' <returns>指定書式へ変換後の単位を返す</returns>
  Public Shared Function TaniTrans(ByVal value As Decimal, ByVal type As TaniTrans_Type) As Decimal
    ' ret starts at 0 and there is no Case Else, so a type value outside the enum returns 0
    ' instead of raising an error.
    Dim ret As Decimal
    ret = 0
    Select Case type
      '重量変換
      Case TaniTrans_Type.kgf_To_N
        ' Force-based cases multiply or divide by MathSn.SI_CGS, in the places where the Double
        ' overload uses 9.80665, and then scale by powers of ten for length changes and kilo
        ' prefixes.
        ret = value * MathSn.SI_CGS
      Case TaniTrans_Type.kgf_To_kN
        ' kgf to kN: the result in N is multiplied by 0.001 for the kilo prefix.
        ret = value * MathSn.SI_CGS * 0.001D
      Case TaniTrans_Type.tf_To_kN
        ' tf to kN uses the same factor as kgf to N, because the 1000 in 1 tf = 1000 kgf cancels
        ' the 1000 in 1 kN = 1000 N.
        ret = value * MathSn.SI_CGS
        '集中荷重変換
      Case TaniTrans_Type.kgfcm_To_Nmm
        ' kgf·cm to N·mm: 1 cm = 10 mm adds a factor of 10.
        ret = value * MathSn.SI_CGS * 10
      Case TaniTrans_Type.kgfcm_To_Nm
        ret = value * MathSn.SI_CGS * 0.01D
        '分布荷重変換
      Case TaniTrans_Type.kgf_cm2_To_N_mm2
        ' kgf/cm² to N/mm²: 1 cm² = 100 mm², so the factor is 0.01.
        ret = value * MathSn.SI_CGS * 0.01D
      Case TaniTrans_Type.kgf_cm3_To_N_mm3
        ret = value * MathSn.SI_CGS * 0.001D
      Case TaniTrans_Type.kgfcm_To_kNm
        ' kgf·cm to kN·m: 0.01 for cm to m times 0.001 for N to kN gives 0.00001.
        ret = value * MathSn.SI_CGS * 0.00001D
      Case TaniTrans_Type.kgf_cm2_To_kN_m2
        ' kgf/cm² to kN/m²: 10000 for cm² to m² times 0.001 for the kilo prefix gives 10.
        ret = value * MathSn.SI_CGS * 10
      Case TaniTrans_Type.kgf_cm3_To_kN_m3
        ' kgf/cm³ to kN/m³: 1,000,000 for cm³ to m³ times 0.001 for the kilo prefix gives 1000.
        ret = value * MathSn.SI_CGS * 1000
        '荷重変換
      Case TaniTrans_Type.kgf_m_To_N_mm
        ret = value * MathSn.SI_CGS / 1000
      Case TaniTrans_Type.kgf_m_To_N_m
        ret = value * MathSn.SI_CGS
      Case TaniTrans_Type.N_To_kgf
        ' Reverse cases divide by the force factor and undo each power of ten; e.g. Nm_To_kgfcm
        ' divides by 0.01, which multiplies by 100.
        ret = value / MathSn.SI_CGS
      Case TaniTrans_Type.kN_To_kgf
        ret = value / MathSn.SI_CGS * 1000
      Case TaniTrans_Type.kN_To_tf
        ret = value / MathSn.SI_CGS
        '荷重変換
      Case TaniTrans_Type.Nmm_To_kgfcm
        ret = value / MathSn.SI_CGS / 10
      Case TaniTrans_Type.Nm_To_kgfcm
        ret = value / MathSn.SI_CGS / 0.01D
        '分布荷重変換
      Case TaniTrans_Type.N_mm2_To_kgf_cm2
        ret = value / MathSn.SI_CGS / 0.01D
      Case TaniTrans_Type.N_mm3_To_kgf_cm3
        ret = value / MathSn.SI_CGS / 0.001D
      Case TaniTrans_Type.kNm_To_kgfcm
        ret = value / MathSn.SI_CGS / 0.00001D
      Case TaniTrans_Type.kN_m2_To_kgf_cm2
        ret = value / MathSn.SI_CGS / 10
      Case TaniTrans_Type.kN_m3_To_kgf_cm3
        ret = value / MathSn.SI_CGS / 1000
      Case TaniTrans_Type.N_mm_To_kgf_m
        ret = value / MathSn.SI_CGS * 1000
      Case TaniTrans_Type.N_m_To_kgf_m
        ret = value / MathSn.SI_CGS
        '応力度変換
      Case TaniTrans_Type.kgf_mm2_To_kgf_cm2
        ' Stress cases change only the area unit and leave the force unit alone.
        ret = value * 100
      Case TaniTrans_Type.kgf_cm2_To_kgf_mm2
        ret = value / 100
      Case TaniTrans_Type.N_mm2_To_N_cm2
        ret = value * 100
      Case TaniTrans_Type.N_cm2_To_N_mm2
        ret = value / 100
      Case TaniTrans_Type.kN_m2_To_N_mm2
        ret = value / 1000
      Case TaniTrans_Type.N_mm2_To_kN_m2
        ret = value * 1000
    End Select
    Return ret
  End Function
  ''' <summary>単位系データを変換先の書式に基づいて変換して返します。</summary>
  ''' <param name="value">変換対象の数値</param>
  ''' <param name="type">TaniTrans_Typeを使用して、単位系を指定してください
  ''' </param>
  ''' <param name="decPoint">小数点以下何位まで保持するか(0以上)
  ''' </param>
  ''' <returns>指定書式へ変換後の単位を返す</returns>
  Public Shared Function TaniTrans(ByVal value As Decimal, ByVal type As TaniTrans_Type, _
                                   ByVal decPoint As Integer) As Decimal
    ' y is 10^decPoint; Math.Pow returns a Double that is converted to Decimal, and a decPoint of
    ' 29 or more exceeds the Decimal range, so Convert.ToDecimal throws OverflowException.
    Dim x As Decimal = TaniTrans(value, type)
    Dim y As Decimal = Convert.ToDecimal(Math.Pow(10, decPoint))
    ' Rounds half away from zero; e.g. with decPoint 2, 1.235 gives floor(123.5 + 0.5)/100 = 1.24
    ' and -1.235 gives ceiling(-123.5 - 0.5)/100 = -1.24, while zero takes the else branch and
    ' stays 0.
    If x > 0 Then
      Return Math.Floor(x * y + 0.5D) / y
    Else
      Return Math.Ceiling(x * y - 0.5D) / y
    End If
  End Function
  ''' <summary>単位系データを変換先の書式に基づいて変換して返します。
  ''' [Double型]</summary>
  ''' <param name="value">変換対象の数値</param>
  ''' <param name="type">TaniTrans_Typeを使用して、単位系を指定してください
  ''' </param>
  ''' <returns>指定書式へ変換後の単位を返す</returns>
  Public Shared Function TaniTrans(ByVal value As Double, ByVal type As TaniTrans_Type) As Double
    ' Mirrors the Decimal overload with 9.80665 written out, the same case arithmetic and the same
    ' 0 for an unmatched type; e.g. 2 kgf/cm² to N/mm² gives 2 × 9.80665 × 0.01 = 0.196133.
    Dim ret As Double = 0
    Select Case type
      '重量変換
      Case TaniTrans_Type.kgf_To_N
        ret = value * 9.80665R
      Case TaniTrans_Type.kgf_To_kN
        ret = value * 9.80665R * 0.001R
      Case TaniTrans_Type.tf_To_kN
        ret = value * 9.80665R
        '集中荷重変換
      Case TaniTrans_Type.kgfcm_To_Nmm
        ret = value * 9.80665R * 10.0R
      Case TaniTrans_Type.kgfcm_To_Nm
        ret = value * 9.80665R * 0.01R
        '分布荷重変換
      Case TaniTrans_Type.kgf_cm2_To_N_mm2
        ret = value * 9.80665R * 0.01R
      Case TaniTrans_Type.kgf_cm3_To_N_mm3
        ret = value * 9.80665R * 0.001R
      Case TaniTrans_Type.kgfcm_To_kNm
        ret = value * 9.80665R * 0.00001R
      Case TaniTrans_Type.kgf_cm2_To_kN_m2
        ret = value * 9.80665R * 10.0R
      Case TaniTrans_Type.kgf_cm3_To_kN_m3
        ret = value * 9.80665R * 1000.0R
        '荷重変換
      Case TaniTrans_Type.kgf_m_To_N_mm
        ret = value * 9.80665R / 1000.0R
      Case TaniTrans_Type.kgf_m_To_N_m
        ret = value * 9.80665R
      Case TaniTrans_Type.N_To_kgf
        ret = value / 9.80665R
      Case TaniTrans_Type.kN_To_kgf
        ret = value / 9.80665R * 1000.0R
      Case TaniTrans_Type.kN_To_tf
        ret = value / 9.80665R
        '荷重変換
      Case TaniTrans_Type.Nmm_To_kgfcm
        ret = value / 9.80665R / 10.0R
      Case TaniTrans_Type.Nm_To_kgfcm
        ret = value / 9.80665R / 0.01R
        '分布荷重変換
      Case TaniTrans_Type.N_mm2_To_kgf_cm2
        ret = value / 9.80665R / 0.01R
      Case TaniTrans_Type.N_mm3_To_kgf_cm3
        ret = value / 9.80665R / 0.001R
      Case TaniTrans_Type.kNm_To_kgfcm
        ret = value / 9.80665R / 0.00001R
      Case TaniTrans_Type.kN_m2_To_kgf_cm2
        ret = value / 9.80665R / 10.0R
      Case TaniTrans_Type.kN_m3_To_kgf_cm3
        ret = value / 9.80665R / 1000.0R
      Case TaniTrans_Type.N_mm_To_kgf_m
        ret = value / 9.80665R * 1000.0R
      Case TaniTrans_Type.N_m_To_kgf_m
        ret = value / 9.80665R
        '応力度変換
      Case TaniTrans_Type.kgf_mm2_To_kgf_cm2
        ret = value * 100.0R
      Case TaniTrans_Type.kgf_cm2_To_kgf_mm2
        ret = value / 100.0R
      Case TaniTrans_Type.N_mm2_To_N_cm2
        ret = value * 100.0R
      Case TaniTrans_Type.N_cm2_To_N_mm2
        ret = value / 100.0R
      Case TaniTrans_Type.kN_m2_To_N_mm2
        ret = value / 1000.0R
      Case TaniTrans_Type.N_mm2_To_kN_m2
        ret = value * 1000.0R
    End Select
    Return ret
  End Function
  ''' <summary>単位系データを変換先の書式に基づいて変換して返します。
  ''' [Double型]</summary>
  ''' <param name="value">変換対象の数値</param>
  ''' <param name="type">TaniTrans_Typeを使用して、単位系を指定してください
  ''' </param>
  ''' <param name="decPoint">小数点以下何位まで保持するか(0以上)
  ''' </param>
  ''' <returns>指定書式へ変換後の単位を返す</returns>
  Public Shared Function TaniTrans(ByVal value As Double, ByVal type As TaniTrans_Type, _
                                   ByVal decPoint As Integer) As Double
    Dim x As Double = TaniTrans(value, type)
    ' Uses the same half-away-from-zero rounding in Double; Double cannot hold most decimal
    ' fractions exactly, so a value such as 1.005 may fall just below the halfway point and round
    ' down.
    Dim y As Double = Math.Pow(10, decPoint)
    If x > 0 Then
      Return Math.Floor(x * y + 0.5R) / y
    Else
      Return Math.Ceiling(x * y - 0.5R) / y
    End If
  End Function
#End Region
End Class
End Namespace
