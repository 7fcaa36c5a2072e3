' Validates that a number held in a TextBox or a String lies inside an inclusive range whose
' bounds arrive as strings, and reports how far a byte count exceeds a limit. Both CheckValueScope
' overloads follow one flow. Empty input passes. The bounds and the input are parsed as Integer or
' Decimal according to the int flag. A failed parse or an out-of-range value shows a
' Win.Forms.MessageBoxCust dialog and returns False. The TextBox overload also refocuses the box,
' selects its text and can clear it, while the String overload only reports. The private
' constructor leaves only the shared members usable.
Namespace Sys
Public Class Check
  Private Sub New()
  End Sub
#Region "値の制限がかかっているかをチェックするメソッド"
  ''' <summary>
  ''' 値の制限がかかっているかをチェックするメソッド
  ''' </summary>
  ''' <param name="textBox">チェック対象のTextBox</param>
  ''' <param name="scpStart">入力可能範囲の開始値</param>
  ''' <param name="scpEnd">入力可能範囲の終了値</param>
  ''' <param name="int">整数のみ入力可能にする設定</param>
  ''' <param name="del">規定値オーバーの場合にTextを自動的に削除する設定</param>
  ''' <remarks>
  ''' 入力が空の場合はtrueを返します。
  ''' intパラメータはデフォルトでfalse(半角数値)
  ''' delパラメータはデフォルトでfalse(規定値オーバーの場合、自動的に入力されたTextを削除しない)
  ''' </remarks>
  Public Shared Function CheckValueScope(ByRef textBox As System.Windows.Forms.TextBox, _
                                        ByVal scpStart As String, _
                                        ByVal scpEnd As String, _
                                        Optional ByVal int As Boolean = False, _
                                        Optional ByVal del As Boolean = False) As Boolean
    '入力が空ならtrue、なにも入力されていないなら問題なし
    If String.IsNullOrEmpty(textBox.Text) = True Then
      ' An empty or Nothing Text counts as valid, so a required field must be checked elsewhere;
      ' whitespace is not empty and goes on to parsing.
      Return True
    End If
    ' int=True works in Integer; otherwise the Decimal branch below runs, since its ElseIf always
    ' matches when this test fails.
    If int = True Then
      Dim scpEndValue As Integer
      Dim scpStartValue As Integer
      ' Unparsable bounds make the check fail silently, with no dialog, before the input is looked
      ' at; e.g. scpStart "0.5" with int=True returns False for every non-empty input.
      If False = Int32.TryParse(scpStart, scpStartValue) OrElse _
         False = Int32.TryParse(scpEnd, scpEndValue) Then
        Return False
      End If
      Dim parseValue As Integer
      ' Int32.TryParse rejects fractions, thousands separators and values beyond the Int32 range,
      ' so "1.0", "1,000" and "9999999999" all land in this dialog.
      If False = Int32.TryParse(textBox.Text, parseValue) Then
        Win.Forms.MessageBoxCust.Show("正の整数のみ入力してください。", _
                                      "値が正の整数ではありません。", _
                                      MessageBoxButtons.OK, _
                                      MessageBoxIcon.Error)
        Return False
      End If
      '入力値が規定値の範囲に適合しないなら
      If (scpStartValue > parseValue OrElse _
          parseValue > scpEndValue) Then
        '入力チェック終了後のメッセージ
        If String.Compare(scpStart, scpEnd) = 0 Then
          ' Identical bound strings mean a single allowed value, so only that value is shown; the
          ' test compares the raw strings, so "5" and "5.0" still get the range wording.
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                        "【入力可能値：" + scpStart + "】", _
                                        "入力値の規定オーバー", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
        Else
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                 "【入力可能範囲:" + scpStart + "～" + scpEnd + "】", _
                                 "入力値の規定オーバー", _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation)
        End If
        ' With del the box is emptied, so the next call passes through the empty-input rule until
        ' something is typed again.
        If del = True Then
          textBox.Clear()
        End If
        ' Select returns focus to the box and SelectAll highlights the rejected text so that
        ' typing replaces it; after a Clear there is nothing left to highlight.
        textBox.Select()
        textBox.SelectAll()    '入力値が範囲外のため、選択状態にする
        Return False
      End If
    ElseIf int = False Then
      ' In the Decimal branch, bounds and input may carry fractions; e.g. the range "0"–"99.9"
      ' accepts "12.5" and rejects "100".
      Dim scpEndValue As Decimal
      Dim scpStartValue As Decimal
      If False = Decimal.TryParse(scpStart, scpStartValue) OrElse _
         False = Decimal.TryParse(scpEnd, scpEndValue) Then
        Return False
      End If
      Dim parseValue As Decimal
      ' Decimal.TryParse accepts thousands separators and a trailing sign in the current culture,
      ' so "1,000" passes here as 1000.
      If False = Decimal.TryParse(textBox.Text, parseValue) Then
        Win.Forms.MessageBoxCust.Show("数値のみ入力してください。", _
                                      "値が数値ではありません。", _
                                      MessageBoxButtons.OK, _
                                      MessageBoxIcon.Error)
        Return False
      End If
      '入力値が規定値の範囲に適合しないなら
      If (scpStartValue > parseValue OrElse _
          parseValue > scpEndValue) Then
        '入力チェック終了後のメッセージ
        If String.Compare(scpStart, scpEnd) = 0 Then
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                       "【入力可能値：" + scpStart + "】", _
                                       "入力値の規定オーバー", _
                                       MessageBoxButtons.OK, _
                                       MessageBoxIcon.Exclamation)
        Else
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                 "【入力可能範囲:" + scpStart + "～" + scpEnd + "】", _
                                 "入力値の規定オーバー", _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation)
        End If
        ' The same clear, refocus and select sequence as in the Integer branch.
        If del = True Then
          textBox.Clear()
        End If
        textBox.Select()
        textBox.SelectAll()   '入力値が範囲外のため、選択状態にする
        Return False
      End If
    End If
    ' Reached only when the input parsed and lies within both bounds, which are inclusive.
    Return True
  End Function
#End Region
#Region "値の制限がかかっているかをチェックするメソッド2"
  ''' <summary>
  ''' 値の制限がかかっているかをチェックするメソッド
  ''' </summary>
  ''' <param name="str">チェック対象のString変数</param>
  ''' <param name="scpStart">入力可能範囲の開始値</param>
  ''' <param name="scpEnd">入力可能範囲の終了値</param>
  ''' <param name="int">整数のみ入力可能にする設定<br/>
  ''' デフォルト設定はfalse。
  ''' </param>
  ''' <remarks>
  ''' チェック対象である変数はByRefにて宣言。
  ''' </remarks>
  Public Shared Function CheckValueScope(ByRef str As String, _
                                         ByVal scpStart As String, _
                                         ByVal scpEnd As String, _
                                         Optional ByVal int As Boolean = False) As Boolean
    '入力が空ならtrue、なにも入力されていないなら問題なし
    If String.IsNullOrEmpty(str) = True Then
      ' Uses the same empty-input rule as the TextBox overload; str is never modified, despite
      ' being passed ByRef.
      Return True
    End If
    If int = True Then
      Dim scpEndValue As Integer
      Dim scpStartValue As Integer
      ' The input is parsed and sign-checked before the bounds, the reverse of the TextBox
      ' overload, so bad input shows its dialog even when the bounds are unparsable.
      Dim parseValue As Integer
      '入力チェックはクリップボードからペーストされた場合等もあるので行う
      If False = Int32.TryParse(str, parseValue) OrElse _
          str.LastIndexOf("-") >= 1 OrElse _
         str.LastIndexOf("+") >= 1 Then
        ' Reached when parsing fails or when a '-' or '+' sits anywhere after the first character;
        ' e.g. " -5" with a leading space parses as -5 but is rejected because its '-' is at index
        ' 1.
        Win.Forms.MessageBoxCust.Show("正の整数のみ入力してください。", _
                                      "値が正の整数ではありません。", _
                                      MessageBoxButtons.OK, _
                                      MessageBoxIcon.Error)
        Return False
      End If
      ' Unparsable bounds fail silently here too, with no dialog.
      If False = Int32.TryParse(scpStart, scpStartValue) OrElse _
         False = Int32.TryParse(scpEnd, scpEndValue) Then
        Return False
      End If
      '入力値が規定値の範囲に適合しないなら
      If (scpStartValue > parseValue OrElse _
          parseValue > scpEndValue) Then
        '入力チェック終了後のメッセージ
        If String.Compare(scpStart, scpEnd) = 0 Then
          ' The wording is chosen by raw string equality, as in the TextBox overload; no control
          ' is involved, so nothing is cleared or selected.
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                        "【入力可能値：" + scpStart + "】", _
                                        "入力値の規定オーバー", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation)
        Else
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                 "【入力可能範囲:" + scpStart + "～" + scpEnd + "】", _
                                 "入力値の規定オーバー", _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation)
        End If
        Return False
      End If
    ElseIf int = False Then
      Dim scpEndValue As Decimal
      Dim scpStartValue As Decimal
      Dim parseValue As Decimal
      If False = Decimal.TryParse(str, parseValue) OrElse _
          str.LastIndexOf("-") >= 1 OrElse _
         str.LastIndexOf("+") >= 1 Then
        ' Decimal parsing would accept a trailing sign, turning "5-" into -5; the LastIndexOf
        ' tests send it to this dialog instead.
        Win.Forms.MessageBoxCust.Show("数値のみ入力してください。", _
                                      "値が数値ではありません。", _
                                      MessageBoxButtons.OK, _
                                      MessageBoxIcon.Error)
        Return False
      End If
      If False = Decimal.TryParse(scpStart, scpStartValue) OrElse _
         False = Decimal.TryParse(scpEnd, scpEndValue) Then
        Return False
      End If
      '入力値が規定値の範囲に適合しないなら
      If (scpStartValue > parseValue OrElse _
          parseValue > scpEndValue) Then
        '入力チェック終了後のメッセージ
        If String.Compare(scpStart, scpEnd) = 0 Then
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                       "【入力可能値：" + scpStart + "】", _
                                       "入力値の規定オーバー", _
                                       MessageBoxButtons.OK, _
                                       MessageBoxIcon.Exclamation)
        Else
          Win.Forms.MessageBoxCust.Show("入力値が範囲外です。" + Environment.NewLine + _
                                 "【入力可能範囲:" + scpStart + "～" + scpEnd + "】", _
                                 "入力値の規定オーバー", _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation)
        End If
        Return False
      End If
    End If
    Return True
  End Function
#End Region
#Region "Byte数の超過をチェックする"
  ''' <summary>
  ''' Byte数の超過をチェックします
  ''' </summary>
  ''' <param name="MaxByte">最大Byte数</param>
  ''' <param name="NowByte">現在のByte数</param>
  ''' <returns>超過した場合、超過Byte数を2で割った値を返します</returns>
  Public Shared Function OverByteCount(ByVal MaxByte As Integer, ByVal NowByte As Integer) As Single
    ' Half of the overage is returned; e.g. MaxByte 10 and NowByte 15 give 2.5, while an equal or
    ' smaller NowByte gives 0.
    If MaxByte < NowByte Then
      '超過している場合、超過Byte数を2で除算して返す
      Return (NowByte - MaxByte) / 2
    Else
      Return 0
    End If
  End Function
#End Region
End Class
End Namespace
