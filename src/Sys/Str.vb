' Measures text in two ways: a TextBox's line count, read through the Win32 EM_GETLINECOUNT
' message, and a string's length in Shift_JIS bytes.
Namespace Sys
Public Class Str
  Private Sub New()
  End Sub

#Region "TextBoxのコントロールハンドルを渡し、改行数を返す"
  Public Shared Function TextBoxRowCount(ByVal handle As System.IntPtr) As Integer
    Return SendMessage(handle, EM_GETLINECOUNT, 0, 0)
  End Function

  'TextBoxの行数を取得する関数
  Private Declare Auto Function SendMessage Lib "user32" ( _
      ByVal hWnd As System.IntPtr, _
      ByVal Msg As Integer, _
      ByVal wParam As Integer, _
      ByVal lParam As Integer) As Integer

  Const EM_GETLINECOUNT As Integer = &HBA
#End Region
#Region "文字列のByte数を返す"
  Public Shared Function StringByteReturn(ByVal str As String) As Integer
    ' e.g. "あa" counts 3 bytes, 2 for the kana and 1 for the ASCII letter.
    Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(str)
  End Function
#End Region
End Class
End Namespace
