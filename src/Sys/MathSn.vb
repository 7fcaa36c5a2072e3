Imports System.Windows.Forms
Imports Ralmerio.Win.Forms

Namespace Sys
    Public Class MathSn
        Public Const PI As Decimal = 3.14159265358979323846D
        Public Const SI_CGS As Decimal = 9.80665D


        ''' <summary>
        ''' Private so the class is never instantiated; every member is Shared.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' ArrayeValueから指定した範囲の最大値を出力する。
        ''' </summary>
        ''' <param name="value">配列（動的）</param>
        ''' <param name="scopeStart">範囲の開始点</param>
        ''' <param name="scopeEnd">範囲の終点</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        ''' <remarks>Decimal型変換出来ない場合、範囲外の値として扱う</remarks>
        Shared Function ScopeMaxValue( _
            ByVal value As ArrayList, _
            ByVal scopeEnd As Decimal, _
            Optional ByVal scopeStart As Decimal = Nothing, _
            Optional ByVal bln As Boolean = True _
        ) As Decimal


            ' The range is half-open: an item counts only when it parses as Decimal and scopeStart
            ' <= value < scopeEnd. The default scopeStart of Nothing is 0, so calls without it
            ' search [0, scopeEnd). Example: {"5", "x", "12", "3"} with scopeEnd 10 keeps 5 and 3,
            ' giving 5 for the maximum and 3 for the minimum. 12 fails value < 10.
            Dim Length As Integer = value.Count
            Dim i As Integer
            Dim dec As Decimal

            If bln = True Then
                ' Nullable, so that "no qualifying item yet" is different from a real 0. The first
                ' qualifying value seeds it.
                Dim MaxValue As Decimal?
                For i = 0 To Length - 1
                    ' Each item is read through its ToString text, so numbers, numeric strings and
                    ' any object whose text parses all count. Text that fails to parse is skipped,
                    ' as if it were out of range.
                    If Decimal.TryParse(value(i).ToString, dec) _
                    AndAlso scopeStart <= dec _
                    AndAlso scopeEnd > dec Then
                        If MaxValue Is Nothing Then
                            MaxValue = dec
                        ElseIf MaxValue < dec Then
                            MaxValue = dec
                        End If
                    End If
                Next
                ' GetValueOrDefault gives 0 when nothing qualified, so a result of 0 alone does
                ' not tell "no match" apart from a real 0.
                Return MaxValue.GetValueOrDefault()
            ElseIf bln = False Then
                Dim MinValue As Decimal?
                For i = 0 To Length - 1
                    If Decimal.TryParse(value(i).ToString, dec) _
                    AndAlso scopeStart <= dec _
                    AndAlso scopeEnd > dec Then
                        If MinValue Is Nothing Then
                            MinValue = dec
                        ElseIf MinValue > dec Then
                            MinValue = dec
                        End If
                    End If
                Next
                ' Same empty-case rule as the maximum branch: 0 when no item qualified.
                Return MinValue.GetValueOrDefault()
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' 指定した数値配列の範囲の最大値出力する。
        ''' </summary>
        ''' <param name="decValue">数値配列</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValue(ByVal decValue() As Decimal, Optional ByVal bln As Boolean = True) As Decimal

            ' Scans the whole array. The first element seeds result, and later elements replace it
            ' only when strictly better. An empty array skips the loop and returns 0. Example: {4,
            ' -2, 9} gives 9 for the maximum and -2 for the minimum.
            Dim Length As Integer = decValue.GetLength(0)
            Dim i As Integer

            Dim result As Decimal
            For i = 0 To Length - 1
                ' bln is tested for every element, but each iteration still follows the single
                ' branch the caller chose.
                If bln = True Then
                    If i = 0 Then
                        result = decValue(i)
                    ElseIf result < decValue(i) Then
                        result = decValue(i)
                    End If
                ElseIf bln = False Then
                    If i = 0 Then
                        result = decValue(i)
                    ElseIf result > decValue(i) Then
                        result = decValue(i)
                    End If
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' 指定したカラムにおける範囲の最大値出力する。
        ''' </summary>
        ''' <param name="column">データレコード</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValue( _
            ByVal column As DataColumn, _
            Optional ByVal bln As Boolean = True _
        ) As Decimal

            ' Scans every row of the column's owning table and reads the cell by column name. For
            ' an empty table lastIndex is -1, so DecArray has one element and the loop does not
            ' run.
            Dim lastIndex As Integer = column.Table.Rows.Count - 1
            Dim isFirst As Boolean = True
            Dim i As Integer
            Dim result As Decimal
            ' DecArray(i) is only the TryParse target for row i. Only result and isFirst carry
            ' over from row to row.
            Dim DecArray(lastIndex) As Decimal
            For i = 0 To lastIndex
                ' A DBNull cell gives empty text and fails to parse, so null cells are skipped
                ' rather than treated as 0.
                If Decimal.TryParse(column.Table.Rows.Item(i).Item(column.ColumnName).ToString, DecArray(i)) Then
                    If bln = True Then
                        If isFirst Then
                            result = DecArray(i)
                        ElseIf result < DecArray(i) Then
                            result = DecArray(i)
                        End If
                    ElseIf bln = False Then
                        If isFirst Then
                            result = DecArray(i)
                        ElseIf result > DecArray(i) Then
                            result = DecArray(i)
                        End If
                    End If
                    ' Set only after a successful parse, so isFirst stays True when no cell in the
                    ' column is numeric.
                    isFirst = False
                End If
            Next

            ' When no cell is numeric, 0 is returned, which looks the same as a real extreme of 0.
            If isFirst Then
                Return Decimal.Zero
            Else
                Return result
            End If

        End Function

        ''' <summary>
        ''' 指定したカラムにおける範囲の最大値出力する。
        ''' </summary>
        ''' <param name="column">データレコード</param>
        ''' <param name="startIndex">検索範囲開始インデックス</param>
        ''' <param name="endIndex">検索範囲終了インデックス</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValue( _
            ByVal column As DataColumn, _
            ByVal startIndex As Integer, _
            ByVal endIndex As Integer, _
            Optional ByVal bln As Boolean = True _
        ) As Decimal

            ' Same scan as the whole-column overload, limited to rows startIndex through endIndex
            ' inclusive, after the bounds are checked.
            Dim lastIndex As Integer = column.Table.Rows.Count - 1
            Dim isFirst As Boolean = True
            Dim i As Integer
            Dim result As Decimal
            Dim DecArray(lastIndex) As Decimal
            ' All three checks must pass: startIndex <= endIndex, startIndex <= lastIndex and
            ' endIndex <= lastIndex. Example: with 5 rows (lastIndex 4), start 1 and end 4 scan
            ' rows 1 to 4, while end 5 fails the third check.
            If startIndex <= endIndex Then
                If lastIndex >= startIndex Then
                    If lastIndex >= endIndex Then
                        For i = startIndex To endIndex
                            ' Parsed values land at their absolute row index in DecArray, which is
                            ' sized for the whole table, not for the range.
                            If Decimal.TryParse(column.Table.Rows.Item(i).Item(column.ColumnName).ToString, DecArray(i)) Then
                                If bln = True Then
                                    If isFirst Then
                                        result = DecArray(i)
                                    ElseIf result < DecArray(i) Then
                                        result = DecArray(i)
                                    End If
                                ElseIf bln = False Then
                                    If isFirst Then
                                        result = DecArray(i)
                                    ElseIf result > DecArray(i) Then
                                        result = DecArray(i)
                                    End If
                                End If
                                isFirst = False
                            End If
                        Next

                        ' When the range holds no numeric cell, 0 is returned, as in the
                        ' whole-column overload.
                        If isFirst Then
                            Return Decimal.Zero
                        Else
                            Return result
                        End If
                    End If
                End If
            End If
            ' Every failed bounds check ends here, including an end beyond the last row, not only
            ' a start greater than the end.
            Throw New ArgumentException( _
                "開始インデックスに最終インデックスより小さな値が指定されています。" + Environment.NewLine + _
                "開始インデックスは最終インデックス以下の値を指定する必要があります。" _
                )

        End Function

        ''' <summary>
        ''' 指定した数値配列の範囲の最大値インデックスを出力する。
        ''' </summary>
        ''' <param name="decValue">数値配列</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValueIndex(ByVal decValue() As Decimal, Optional ByVal bln As Boolean = True) As Integer
            ' Returns the position of the extreme, not its value, and -1 for an empty array.
            ' Strict comparisons keep the earliest position among equal values: {3, 7, 7, 1} gives
            ' 1 for the maximum and 3 for the minimum.
            Dim Length As Integer = decValue.GetLength(0)
            Dim i As Integer
            Dim result As Integer = -1
            Dim tmp As Decimal
            For i = 0 To Length - 1
                If bln = True Then
                    If i = 0 Then
                        tmp = decValue(i)
                        result = i
                    ElseIf tmp < decValue(i) Then
                        tmp = decValue(i)
                        result = i
                    End If
                ElseIf bln = False Then
                    If i = 0 Then
                        tmp = decValue(i)
                        result = i
                    ElseIf tmp > decValue(i) Then
                        tmp = decValue(i)
                        result = i
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' 指定したカラムにおける範囲の最大値インデックス出力する。
        ''' </summary>
        ''' <param name="column">データレコード</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValueIndex( _
            ByVal column As DataColumn, _
            Optional ByVal bln As Boolean = True _
        ) As Integer

            ' Returns the row index within column.Table of the first numeric cell that holds the
            ' extreme, or -1 when no cell parses.
            Dim lastIndex As Integer = column.Table.Rows.Count - 1
            Dim isFirst As Boolean = True
            Dim i As Integer
            Dim result As Integer = -1
            Dim tmp As Decimal
            Dim DecArray(lastIndex) As Decimal
            For i = 0 To lastIndex
                ' Same parse-and-skip rule as the value overloads: DBNull and non-numeric cells
                ' never become candidates.
                If Decimal.TryParse(column.Table.Rows.Item(i).Item(column.ColumnName).ToString, DecArray(i)) Then
                    If bln = True Then
                        If isFirst Then
                            tmp = DecArray(i)
                            result = i
                        ElseIf tmp < DecArray(i) Then
                            tmp = DecArray(i)
                            result = i
                        End If
                    ElseIf bln = False Then
                        If isFirst Then
                            tmp = DecArray(i)
                            result = i
                        ElseIf tmp > DecArray(i) Then
                            tmp = DecArray(i)
                            result = i
                        End If
                    End If
                    ' Marks that tmp and result now hold a real candidate; until then, the next
                    ' cell that parses seeds them.
                    isFirst = False
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' 指定したカラムにおける範囲の最大値インデックス出力する。
        ''' </summary>
        ''' <param name="column">データレコード</param>
        ''' <param name="startIndex">検索範囲開始インデックス</param>
        ''' <param name="endIndex">検索範囲終了インデックス</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValueIndex( _
            ByVal column As DataColumn, _
            ByVal startIndex As Integer, _
            ByVal endIndex As Integer, _
            Optional ByVal bln As Boolean = True _
        ) As Integer

            ' Unlike the matching value overload, bad bounds return -1 instead of throwing. So -1
            ' means either an invalid range or no numeric cell in the range.
            Dim lastIndex As Integer = column.Table.Rows.Count - 1
            Dim isFirst As Boolean = True
            Dim i As Integer
            Dim result As Integer = -1
            Dim tmp As Decimal
            Dim DecArray(lastIndex) As Decimal
            If Not startIndex > endIndex Then
                If lastIndex >= startIndex Then
                    ' An end past the last row is rejected before any row is read.
                    If lastIndex < endIndex Then
                        Return -1
                    End If
                    ' The returned index is the absolute row index, not an offset from startIndex.
                    ' Example: with start 2, end 4 and cells 5, 9, 1 in rows 2 to 4, the maximum
                    ' returns 3 and the minimum returns 4.
                    For i = startIndex To endIndex
                        If Decimal.TryParse(column.Table.Rows.Item(i).Item(column.ColumnName).ToString, DecArray(i)) Then
                            If bln = True Then
                                If isFirst Then
                                    tmp = DecArray(i)
                                    result = i
                                ElseIf tmp < DecArray(i) Then
                                    tmp = DecArray(i)
                                    result = i
                                End If
                            ElseIf bln = False Then
                                If isFirst Then
                                    tmp = DecArray(i)
                                    result = i
                                ElseIf tmp > DecArray(i) Then
                                    tmp = DecArray(i)
                                    result = i
                                End If
                            End If
                            isFirst = False
                        End If
                    Next
                    Return result
                End If
            End If
            Return -1

        End Function

        ''' <summary>
        ''' 指定した行レコードの範囲の最大値出力する。
        ''' </summary>
        ''' <param name="row">データレコード</param>
        ''' <param name="bln">True:最大値、Flase：最小値</param>
        Shared Function ScopeMaxValue( _
            ByVal row As DataRow, _
            Optional ByVal bln As Boolean = True _
        ) As Decimal

            ' Scans across one row, reading every column by position and skipping cells that do
            ' not parse. Example: a row ("A", 3, 8.5, DBNull) gives 8.5 for the maximum and 3 for
            ' the minimum.
            Dim lastIndex As Integer = row.Table.Columns.Count - 1
            Dim isFirst As Boolean = True
            Dim i As Integer
            Dim result As Decimal
            Dim DecArray(lastIndex) As Decimal
            For i = 0 To lastIndex
                If Decimal.TryParse(row.Item(i).ToString, DecArray(i)) Then
                    If bln = True Then
                        If isFirst Then
                            result = DecArray(i)
                        ElseIf result < DecArray(i) Then
                            result = DecArray(i)
                        End If
                    ElseIf bln = False Then
                        If isFirst Then
                            result = DecArray(i)
                        ElseIf result > DecArray(i) Then
                            result = DecArray(i)
                        End If
                    End If
                    isFirst = False
                End If
            Next

            ' A row with no numeric cell returns 0, the same value as a row whose real extreme is
            ' 0.
            If isFirst Then
                Return Decimal.Zero
            Else
                Return result
            End If

        End Function

        ''' <summary>
        ''' 指定したカラムの範囲の最大出力する。
        ''' </summary>
        ''' <param name="table">データテーブル</param>
        ''' <param name="bln">True:最大、Flase：最小値</param>
        Shared Function ScopeMaxValue( _
            ByVal table As DataTable, _
            Optional ByVal bln As Boolean = True _
        ) As Decimal

            ' Scans every cell, row by row and then column by column, and returns the single
            ' extreme over the whole table, or 0 if no cell parses.
            Dim ColumnLength As Integer = table.Columns.Count
            Dim isFirst As Boolean = True
            Dim RowLength As Integer = table.Rows.Count
            Dim result As Decimal
            Dim DecArray(ColumnLength * RowLength) As Decimal
            Dim i1, i2 As Integer
            For i1 = 0 To RowLength - 1
                For i2 = 0 To ColumnLength - 1
                    ' Each parsed cell is written into its row's slot DecArray(i1), overwriting
                    ' the previous cell of that row. The comparison uses the slot immediately, so
                    ' the result still accounts for every cell.
                    If Decimal.TryParse(table.Rows(i1).Item(i2).ToString, DecArray(i1)) Then
                        If bln = True Then
                            If isFirst Then
                                result = DecArray(i1)
                            ElseIf result < DecArray(i1) Then
                                result = DecArray(i1)
                            End If
                        ElseIf bln = False Then
                            If isFirst Then
                                result = DecArray(i1)
                            ElseIf result > DecArray(i1) Then
                                result = DecArray(i1)
                            End If
                        End If
                        isFirst = False
                    End If
                Next
            Next
            If isFirst Then
                Return Decimal.Zero
            Else
                Return result
            End If

        End Function

        ''' <summary>
        ''' 条件に応じて文字列を返す
        ''' </summary>
        ''' <param name="jyouken">条件</param>
        ''' <param name="TrueStr">条件に一致した時の結果</param>
        ''' <param name="FalseStr">条件に不一致した時の結果</param>
        Public Shared Function MyIIF(ByVal jyouken As Boolean, _
        ByVal TrueStr As String, ByVal FalseStr As String) As String
            ' Returns the chosen String without passing through Object. Both strings are evaluated
            ' by the caller before the call, whichever one is returned.
            If jyouken Then
                Return TrueStr
            Else
                Return FalseStr
            End If
        End Function

        ''' <summary>
        ''' 条件に応じて数値を返す
        ''' </summary>
        ''' <param name="jyouken">条件</param>
        ''' <param name="TrueInt">条件に一致した時の結果</param>
        ''' <param name="FalseInt">条件に不一致した時の結果</param>
        Public Shared Function MyIIF(ByVal jyouken As Boolean, _
        ByVal TrueInt As Integer, ByVal FalseInt As Integer) As Integer
            ' Integer form of the same selection; both values are evaluated before the call.
            If jyouken Then
                Return TrueInt
            Else
                Return FalseInt
            End If
        End Function

        ''' <summary>
        ''' 条件に応じて数値を返す
        ''' </summary>
        ''' <param name="jyouken">条件</param>
        ''' <param name="TrueDec">条件に一致した時の結果</param>
        ''' <param name="FalseDec">条件に不一致した時の結果</param>
        Public Shared Function MyIIF(ByVal jyouken As Boolean, _
        ByVal TrueDec As Decimal, ByVal FalseDec As Decimal) As Decimal
            ' Decimal form of the same selection, so the chosen value keeps its Decimal precision
            ' and scale.
            If jyouken Then
                Return TrueDec
            Else
                Return FalseDec
            End If
        End Function

        ''' <summary>
        ''' 指定した小数点で切り上げる
        ''' </summary>
        ''' <param name="Value">処理する値</param>
        ''' <param name="DecPoint">切り上げを行う小数第何位か（４位、５位、など）</param>
        Public Overloads Shared Function MyRoundUp(ByVal Value As Decimal, _
        ByVal DecPoint As Integer, Optional ByVal bln As Boolean = False, _
        Optional ByVal msg As String = "") As Decimal
            Dim RetVal As Decimal = Nothing
            ' 10 ^ DecPoint is computed as a Double and then converted, so DecPoint 2 gives 100. A
            ' negative DecPoint gives 0.1, 0.01 and so on, which moves rounding to the tens or
            ' hundreds: 1234 with DecPoint -1 becomes 1240.
            Dim DecPowerValue As Decimal = _
            Convert.ToDecimal(10 ^ DecPoint)
            ' Rounds away from zero: Ceiling for positive values, Floor for zero and negatives.
            ' Example with DecPoint 2: 1.231 becomes 123.1, then 124, then 1.24. -1.231 becomes
            ' -123.1, then -124, then -1.24.
            If Value > 0 Then
                RetVal = Math.Ceiling(Value * DecPowerValue) / DecPowerValue
            Else
                RetVal = Math.Floor(Value * DecPowerValue) / DecPowerValue
            End If
            ' The notice appears only when bln is True and Value has more decimals than DecPoint,
            ' that is, when digits are actually dropped. It names digit DecPoint + 1 as the
            ' position being rounded.
            If bln AndAlso DecPointUC(Value) > DecPoint Then
                ' msg is a caller-supplied lead line; a newline is inserted only when it is
                ' non-empty.
                If msg <> "" Then
                    msg += Environment.NewLine
                End If
                MessageBoxCust.Show( _
                    msg + _
                    "小数点【第" & (DecPoint + 1) & _
                    "位】で切り上げられます。", _
                    "入力値の切り上げ", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If
            Return RetVal

        End Function

        ''' <summary>
        ''' 指定した小数点で切り上げる
        ''' </summary>
        ''' <param name="Value">処理する値</param>
        ''' <param name="DecPoint">切り上げを行う小数第何位か（４位、５位、など）</param>
        Public Overloads Shared Function MyRoundUp(ByVal Value As Double, _
        ByVal DecPoint As Integer, Optional ByVal bln As Boolean = False, _
        Optional ByVal msg As String = "") As Double
            Dim RetVal As Double = 0
            Dim DecPowerValue As Double = 10 ^ DecPoint
            ' NaN is returned unchanged because Convert.ToDecimal below would throw on it.
            ' Infinities, and products beyond the Decimal range, still throw OverflowException
            ' there.
            If Double.IsNaN(Value) Then
                Return Value
            ElseIf Value > 0 Then
                ' Decimal's 15 significant digits drop the binary error of a product such as 1.1 * 100.
                RetVal = Math.Ceiling(Convert.ToDecimal(Value * DecPowerValue)) / DecPowerValue
            Else
                ' Zero and negatives floor away from zero, as in the Decimal overload. Dividing
                ' the Decimal by the Double power produces a Double result.
                RetVal = Math.Floor(Convert.ToDecimal(Value * DecPowerValue)) / DecPowerValue
            End If
            ' The decimal count comes from the Decimal form of Value, which Convert.ToDecimal
            ' rounds to 15 significant digits. So 0.1 counts as 1 decimal rather than its longer
            ' binary expansion.
            If bln AndAlso DecPointUC(Convert.ToDecimal(Value)) > DecPoint Then
                If msg <> "" Then
                    msg += Environment.NewLine
                End If
                MessageBoxCust.Show( _
                    msg + _
                    "小数点【第" & (DecPoint + 1) & _
                    "位】で切り上げられます。", _
                    "入力値の切り上げ", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If

            Return RetVal

        End Function

        ''' <summary>
        ''' 指定した小数点で切り捨てる
        ''' </summary>
        ''' <param name="value">処理する値</param>
        ''' <param name="DecPoint">切り捨てを行う小数第何位か（４位、５位、など）</param>
        Public Overloads Shared Function MyRoundDown(ByVal value As Decimal, _
        ByVal DecPoint As Integer, Optional ByVal bln As Boolean = False, _
        Optional ByVal msg As String = "") As Decimal
            Dim RetVal As Decimal = Nothing
            Dim DecPowerValue As Decimal = _
            Convert.ToDecimal(10 ^ DecPoint)
            ' Truncates toward zero: Floor for positive values, Ceiling for zero and negatives.
            ' Example with DecPoint 2: 1.239 becomes 123.9, then 123, then 1.23. -1.239 becomes
            ' -123.9, then -123, then -1.23.
            If value > 0 Then
                RetVal = Math.Floor(value * DecPowerValue) / DecPowerValue
            Else
                RetVal = Math.Ceiling(value * DecPowerValue) / DecPowerValue
            End If
            ' Same notice rule as rounding up: shown only when bln is True and digits exist beyond
            ' DecPoint.
            If bln AndAlso (DecPointUC(value) > DecPoint) Then
                If msg <> "" Then
                    msg += Environment.NewLine
                End If
                MessageBoxCust.Show( _
                    msg + _
                    "小数点【第" & (DecPoint + 1) & _
                    "位】以下は切り捨てられます。", _
                    "入力値の切り捨て", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If

            Return RetVal

        End Function

        ''' <summary>
        ''' 指定した小数点で切り捨てる
        ''' </summary>
        ''' <param name="value">処理する値</param>
        ''' <param name="DecPoint">切り捨てを行う小数第何位か（４位、５位、など）</param>
        Public Overloads Shared Function MyRoundDown(ByVal value As Double, _
        ByVal DecPoint As Integer, Optional ByVal bln As Boolean = False, _
        Optional ByVal msg As String = "") As Double
            Dim RetVal As Double = 0
            Dim DecPowerValue As Double = 10 ^ DecPoint
            ' NaN is returned as is; other non-finite input makes the Decimal conversion below
            ' throw.
            If Double.IsNaN(value) Then
                Return value
            ElseIf value > 0 Then
                ' Converting the product to Decimal stops 0.29 * 100 from truncating to 28. The
                ' binary product lands just under 29, and the 15-digit Decimal conversion brings
                ' it back to 29.
                RetVal = Math.Floor(Convert.ToDecimal(value * DecPowerValue)) / DecPowerValue
            Else
                RetVal = Math.Ceiling(Convert.ToDecimal(value * DecPowerValue)) / DecPowerValue
            End If
            If bln AndAlso (DecPointUC(Convert.ToDecimal(value)) > DecPoint) Then
                If msg <> "" Then
                    msg += Environment.NewLine
                End If
                MessageBoxCust.Show( _
                    msg + _
                    "小数点【第" & (DecPoint + 1) & _
                    "位】以下は切り捨てられます。", _
                    "入力値の切り捨て", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If
            Return RetVal

        End Function

        ''' <summary>
        ''' 指定した小数点で四捨五入する
        ''' </summary>
        ''' <param name="value">処理する値</param>
        ''' <param name="DecPoint">四捨五入を行う小数第何位か（４位、５位、など）</param>
        Public Overloads Shared Function MyRound(ByVal value As Decimal, _
        ByVal DecPoint As Integer, Optional ByVal bln As Boolean = False, _
        Optional ByVal msg As String = "") As Decimal
            Dim RetVal As Decimal = Nothing
            Dim DecPowerValue As Decimal = _
            Convert.ToDecimal(10 ^ DecPoint)
            ' Rounds half away from zero by adding or subtracting 0.5 before Floor or Ceiling.
            ' Example with DecPoint 2: 1.235 becomes 123.5 + 0.5 = 124, then 1.24. 1.234 becomes
            ' 123.9, then 123, then 1.23. -1.235 becomes -124, then -1.24.
            If value > 0 Then
                RetVal = Math.Floor(value * DecPowerValue + 0.5D) / DecPowerValue
            Else
                RetVal = Math.Ceiling(value * DecPowerValue - 0.5D) / DecPowerValue
            End If
            ' Notice shown only when bln is True and value has more decimals than DecPoint.
            If bln AndAlso (DecPointUC(value) > DecPoint) Then
                If msg <> "" Then
                    msg += Environment.NewLine
                End If
                MessageBoxCust.Show( _
                    msg + _
                    "小数点【第" & (DecPoint + 1) & _
                    "位】で四捨五入されます。", _
                    "入力値の四捨五入", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If
            Return RetVal

        End Function

        ''' <summary>
        ''' 指定した小数点で四捨五入する
        ''' </summary>
        ''' <param name="value">処理する値</param>
        ''' <param name="DecPoint">四捨五入を行う小数第何位か（４位、５位、など）</param>
        Public Overloads Shared Function MyRound(ByVal value As Double, _
        ByVal DecPoint As Integer, Optional ByVal bln As Boolean = False, _
        Optional ByVal msg As String = "") As Double
            Dim RetVal As Double = 0
            Dim DecPowerValue As Double = 10 ^ DecPoint
            ' NaN passes through. Otherwise the scaled product is converted to Decimal first, so
            ' 1.005 * 100, which is just under 100.5 in binary, becomes 100.5, then 101, and the
            ' result is 1.01.
            If Double.IsNaN(value) Then
                Return value
            ElseIf value > 0 Then
                RetVal = Math.Floor(Convert.ToDecimal(value * DecPowerValue) + 0.5D) / DecPowerValue
            Else
                RetVal = Math.Ceiling(Convert.ToDecimal(value * DecPowerValue) - 0.5D) / DecPowerValue
            End If
            If bln AndAlso (DecPointUC(Convert.ToDecimal(value)) > DecPoint) Then
                If msg <> "" Then
                    msg += Environment.NewLine
                End If
                MessageBoxCust.Show( _
                    msg + _
                    "小数点【第" & (DecPoint + 1) & _
                    "位】で四捨五入されます。", _
                    "入力値の四捨五入", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If
            Return RetVal

        End Function

        ''' <summary>
        ''' 小数点以下の桁数を戻す
        ''' </summary>
        ''' <param name="value">処理する値</param>
        Public Shared Function DecPointUC(ByVal value As Decimal) As Integer
            ' Math.Floor moves toward negative infinity, so fValue is always in [0, 1), also for
            ' negatives: -1.25 gives the fraction 0.75, which still has 2 decimals.
            Dim calValue As Decimal = Math.Floor(value)
            Dim fValue As Decimal = (value - calValue)
            If fValue = Decimal.Zero Then
                Return 0
            Else
                ' Length of the fraction's text minus the leading "0" and the separator, after
                ' trailing zeros from the Decimal scale are trimmed. Example: 3.1250D gives the
                ' fraction 0.1250, then "0.125", then 5 - 2 = 3.
                Return fValue.ToString.TrimEnd("0"c).Length - 2
            End If
        End Function


        ''' <summary>
        ''' 指定された文字列の全角数字を半角に変換する
        ''' </summary>
        ''' <param name="str">対象となる文字列</param>
        ''' <returns>変換された文字列</returns>
        Public Shared Function NumHalfConvert(ByVal str As String) As String
            ' Maps only the full-width digits U+FF10 to U+FF19 to ASCII digits; full-width signs,
            ' points and commas are left unchanged.
            Return str _
                .Replace("０", "0") _
                .Replace("１", "1") _
                .Replace("２", "2") _
                .Replace("３", "3") _
                .Replace("４", "4") _
                .Replace("５", "5") _
                .Replace("６", "6") _
                .Replace("７", "7") _
                .Replace("８", "8") _
                .Replace("９", "9")
        End Function

        ''' <summary>
        ''' 数値にできる文字か返す（☆全角は除く）
        ''' </summary>
        ''' <param name="value">対象となる文字列</param>
        ''' <param name="bln">True：全角半角数字を含める、False：半角数字のみ</param>
        Shared Function NumberOf(ByVal value As String, Optional ByVal bln As Boolean = False) As Boolean
            ' With bln True, full-width digits are converted first, so "１２３" counts as numeric;
            ' with bln False it does not. Decimal.TryParse uses the current culture and also
            ' accepts a leading sign, surrounding spaces and group separators such as "1,234".
            Dim dec As Decimal
            Return If( _
                bln, _
                Decimal.TryParse(NumHalfConvert(value), dec), _
                Decimal.TryParse(value, dec))

        End Function

        ''' <summary>
        ''' 正負ゼロを返す
        ''' </summary>
        ''' <param name="value">対象となる数値</param>
        Shared Function MySgn(ByVal value As Decimal) As Integer
            ' Returns 0, 1 or -1 according to the sign of value.
            If value = 0 Then
                Return 0
            ElseIf value > 0 Then
                Return 1
            Else
                Return -1
            End If
        End Function
        Shared Function MySgn(ByVal value As Double) As Integer
            ' NaN fails both comparisons and so yields -1, while -0.0 equals 0 and yields 0.
            If value = 0 Then
                Return 0
            ElseIf value > 0 Then
                Return 1
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' 絶対値を返す
        ''' </summary>
        ''' <param name="value">対象となる数値</param>
        Shared Function MyAbs(ByVal value As Decimal) As Decimal
            ' Negates by multiplying by -1. The Decimal range is symmetric, so every negative
            ' value has a positive counterpart.
            If value < 0 Then
                Return value * -1
            Else
                Return value
            End If
        End Function
        Shared Function MyAbs(ByVal value As Double) As Double
            ' Same rule for Double: only values below zero are negated.
            If value < 0 Then
                Return value * -1
            Else
                Return value
            End If
        End Function


        ''' <summary>
        ''' 文字列を数値化し、プラスを追加する
        ''' </summary>
        ''' <param name="str">対象となる文字列</param>
        Shared Function StringSignPlus(ByVal str As String) As String
            ' Adds "+" only to text that parses to a value above zero, and then returns the parsed
            ' value's text rather than the input: " 007.50" becomes "+7.50". Zero, negatives and
            ' unparsable text come back exactly as given.
            Dim tempdec As Decimal = Nothing
            If Decimal.TryParse(str, tempdec) Then
                If tempdec > 0 Then
                    Return "+" + tempdec.ToString
                Else
                    Return str
                End If
            Else
                Return str
            End If
        End Function

    End Class
End Namespace
