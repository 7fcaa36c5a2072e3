Namespace Win.Forms
''' <summary>
''' The message box that the checks, the rounding notices, the database update and the grid's
''' delete limit show. The private constructor keeps the class from being instantiated.
''' </summary>
Public Class MessageBoxCust
  Private Sub New()
  End Sub

  ''' <summary>メッセージボックスを表示し、押されたボタンを返す</summary>
  ''' <param name="text">表示するメッセージ</param>
  ''' <param name="caption">タイトル</param>
  ''' <param name="buttons">表示するボタン</param>
  ''' <param name="icon">表示するアイコン</param>
  Public Shared Function Show(ByVal text As String, _
                              ByVal caption As String, _
                              ByVal buttons As MessageBoxButtons, _
                              ByVal icon As MessageBoxIcon) As DialogResult
    Return MessageBox.Show(text, caption, buttons, icon)
  End Function
End Class
End Namespace
