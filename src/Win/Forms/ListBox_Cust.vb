' Adds SelectedIndex2: the index of the item under the mouse pointer, or ListBox.NoMatches (-1) if
' none.
Namespace Win.Forms
Public Class ListBox_Cust
    Inherits System.Windows.Forms.ListBox
    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Public ReadOnly Property SelectedIndex2() As Integer
        Get
            Return Me.IndexFromPoint(Me.PointToClient(MousePosition))
        End Get
    End Property
End Class
End Namespace
