' Shows a modal error dialog with the exception's type and message, a collapsible box holding the
' detail text, a copy button, and Continue and Exit buttons. Callers use the Shared Show
' overloads, which build the dialog, show it modally, read DialogResult2 and dispose it. Continue
' and Exit set DialogResult2 and close the form. When the dialog was built from an application
' UnhandledException event, FormClosing also writes that choice into the event's ExitApplication.
' The dialog opens collapsed, and the details button switches between two sizes computed from the
' layout, with SizeChanged showing or hiding the box to match.
Namespace Win.Forms

    ''' <summary>
    ''' 例外処理用フォーム
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MessageBoxError

        ''' <summary>
        ''' UEE返値。UEE.ExitApplicationプロパティを制御する。未対応はプロパティをフォームレベルで定義
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum DialogResultMsg
            ''' <summary>
            ''' Continue is 0, so DialogResult2 also holds Continue when the dialog closes without
            ''' either button being clicked.
            ''' </summary>
            [Continue] = 0
            [Exit] = 1
        End Enum

        ''' <summary>
        ''' 例外発生(他)
        ''' </summary>
        ''' <param name="title">エラータイトル</param>
        ''' <param name="detailMsg">エラー詳細</param>
        ''' <param name="e">Appの例外</param>
        ''' <remarks></remarks>
        Public Shared Function Show(ByVal title As String, ByVal detailMsg As String, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) As DialogResultMsg
            ' The Using block disposes the form only after DialogResult2 has been read for the
            ' return value.
            Using dialog As New MessageBoxError(title, detailMsg, e)
                dialog.ShowDialog()
                Return dialog.DialogResult2
            End Using
        End Function

        ''' <summary>
        ''' 例外発生（他）
        ''' </summary>
        ''' <param name="title">エラータイトル</param>
        ''' <param name="detailMsg">エラー詳細</param>
        ''' <param name="e">Appの例外</param>
        ''' <param name="notContinue">続行ボタン非表示</param>
        ''' <remarks>致命的例外等で続行しない場合に用いる</remarks>
        Public Shared Function Show(ByVal title As String, ByVal detailMsg As String, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs, ByVal notContinue As Boolean) As DialogResultMsg
            Using dialog As New MessageBoxError(title, detailMsg, e)
                ' This overload hides Continue and replaces the message before display, so Exit is
                ' the only button left.
                dialog.btnContinue.Visible = False
                dialog.lblMessage01.Text = "アプリケーションのコンポーネントで、例外が発生しました。" & Environment.NewLine & "[終了]をクリックすると、アプリケーションは直ちに終了します。"
                dialog.ShowDialog()
                Return dialog.DialogResult2
            End Using
        End Function

        ''' <summary>
        ''' 例外処理
        ''' </summary>
        ''' <param name="title">エラータイトル</param>
        ''' <param name="detailMsg">エラー詳細</param>
        ''' <param name="ex">例外</param>
        ''' <remarks></remarks>
        Public Shared Function Show(ByVal title As String, ByVal detailMsg As String, ByVal ex As Exception) As DialogResultMsg
            ' A dialog built from a plain Exception never writes an application exit flag; the
            ' caller must act on the returned value.
            Using dialog As New MessageBoxError(title, detailMsg, ex)
                dialog.ShowDialog()
                Return dialog.DialogResult2
            End Using
        End Function

        ''' <summary>
        ''' 例外処理
        ''' </summary>
        ''' <param name="title">エラータイトル</param>
        ''' <param name="detailMsg">エラー詳細</param>
        ''' <param name="ex">例外</param>
        ''' <param name="notContinue">続行ボタン非表示</param>
        ''' <remarks>致命的例外等で続行しない場合に用いる</remarks>
        Public Shared Function Show(ByVal title As String, ByVal detailMsg As String, ByVal ex As Exception, ByVal notContinue As Boolean) As DialogResultMsg
            ' Same as the three-argument Exception overload, except that Continue is hidden and
            ' the message replaced before display.
            Using dialog As New MessageBoxError(title, detailMsg, ex)
                dialog.btnContinue.Visible = False
                dialog.lblMessage01.Text = "アプリケーションのコンポーネントで、例外が発生しました。" & Environment.NewLine & "[終了]をクリックすると、アプリケーションは直ちに終了します。"
                dialog.ShowDialog()
                Return dialog.DialogResult2
            End Using
        End Function

        ''' <summary>
        ''' フォーム表示
        ''' </summary>
        ''' <returns>DialogResult</returns>
        ''' <remarks></remarks>
        Private Shadows Function ShowDialog() As DialogResult
            ' The Show methods read DialogResult2, not this result.
            Return MyBase.ShowDialog()
        End Function

        ''' <summary>ダイアログ戻り値</summary>
        Private _dialogResult2 As DialogResultMsg

        ''' <summary>
        ''' ダイアログ戻り値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DialogResult2() As DialogResultMsg
            Get
                Return _dialogResult2
            End Get
            Set(ByVal value As DialogResultMsg)
                _dialogResult2 = value
            End Set
        End Property

        ''' <summary>
        ''' 閉じる前処理
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub MessageBoxError_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

            '続行以外は本来の動作を行う
            If _newUEE Then
                ' FormClosing runs on every close path, so a close without a button leaves
                ' DialogResult2 at Continue and sets ExitApplication to False.
                If DialogResult2 = DialogResultMsg.Continue Then
                    _unhandledExceptionE.ExitApplication = False
                ElseIf DialogResult2 = DialogResultMsg.Exit Then
                    _unhandledExceptionE.ExitApplication = True
                End If
            End If
        End Sub


#Region "ダイアログ初期設定"

        ''' <summary>UnhandledExceptionイベント</summary>
        Private _unhandledExceptionE As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs
        ''' <summary>ApplicationEventを経由しているか</summary>
        Private _newUEE As Boolean
        ''' <summary>詳細メッセージ</summary>
        Private _detailMsg As String
        ''' <summary>ダイアログ最大サイズ</summary>
        Private _sizeMax As Size
        ''' <summary>ダイアログ最小サイズ</summary>
        Private _sizeMin As Size

        ''' <summary>
        ''' 初期化(UnhandledException)
        ''' </summary>
        ''' <remarks>ApplicationEvents.vbの処理（.Net2.0以上）</remarks>
        Friend Sub New(ByVal title As String, ByVal detailMsg As String, ByRef e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs)

            ' この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

            'Cant use UnhandledExceptionEventArgs normal initialize.. Only UnhandledExceptionEventArgs.ExitApplication can change
            _unhandledExceptionE = e

            _detailMsg = detailMsg
            ' This flag marks the dialog as the only kind whose FormClosing writes
            ' ExitApplication.
            _newUEE = True

            'Setting for form
            DialogSettings()
            Me.Text = title & " エラー"
            ' The parameterless getErrorMessage reads _unhandledExceptionE, so the assignment
            ' above must come first.
            lblErrorMessage.Text = getErrorMessage()
            rtxtStackTrace.Text = detailMsg
            ' Putting the caret at the start makes the box show the top of the text.
            rtxtStackTrace.SelectionStart = 0
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub New(ByVal title As String, ByVal detailMsg As String, ByVal ex As Exception)
            ' この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

            ' This constructor leaves _newUEE False and _unhandledExceptionE Nothing, so the
            ' parameterless getErrorMessage must not be used on this path.
            DialogSettings()
            Me.Text = title & " エラー"
            lblErrorMessage.Text = getErrorMessage(ex)
            rtxtStackTrace.Text = detailMsg
            rtxtStackTrace.SelectionStart = 0
            _detailMsg = detailMsg
        End Sub

        ''' <summary>
        ''' 初期設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MessageBoxError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            'Setting for form
            DialogSettings()

        End Sub

        ''' <summary>
        ''' 各種条件にそって初期設定
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub DialogSettings()

            'Setting for form
            IconSetting()
            ' Both sizes come from the designed layout, so they stay the same on every call. The
            ' small one ends just below the buttons, where the stack-trace box begins.
            _sizeMax = SizeFromClientSize(New Size(ClientSize.Width, rtxtStackTrace.Bottom + rtxtStackTrace.Left))
            ' Example: if the box has Left 12, Top 120 and Bottom 300, the client heights are 312
            ' (a bottom margin equal to the left margin) and 120; SizeFromClientSize then adds the
            ' border and title bar.
            _sizeMin = SizeFromClientSize(New Size(ClientSize.Width, rtxtStackTrace.Top))
            ' This runs in the constructor and again on Load, so the dialog is shown collapsed.
            Me.Size = _sizeMin
            ' KeyPreview makes the form's KeyDown handler receive keys before the focused control
            ' does.
            Me.KeyPreview = True

        End Sub

        ''' <summary>
        ''' アイコンを設定する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub IconSetting()

            ' _Icon is set by its field initializer, which runs before any constructor body, so it
            ' is ready here. Each call makes a new bitmap and disposes the old image before
            ' replacing it.
            Dim im As New Bitmap(32, 32)
            Using g As Graphics = Graphics.FromImage(im)
                'アイコンからBitmapを描画する（32*32で描画)
                g.DrawIcon(Me._Icon, 0, 0)
            End Using
            If picIcon.Image IsNot Nothing Then picIcon.Image.Dispose()
            picIcon.Image = im

        End Sub

        ''' <summary>
        ''' Altを押している時、F4を無効な状態にする
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MessageBoxError_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            ' Marks Alt+F4 as handled; KeyPreview, set in DialogSettings, routes the key to this
            ' handler first.
            If e.KeyCode = Keys.F4 AndAlso e.Alt Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' UnhandledExceptionの型とメッセージを返す
        ''' </summary>
        Private Function getErrorMessage() As String
            ' Valid only after the UnhandledException constructor has stored the event arguments.
            Return getErrorMessage(_unhandledExceptionE.Exception)
        End Function

        ''' <summary>
        ''' 例外の型とメッセージを返す
        ''' </summary>
        Private Function getErrorMessage(ByVal ex As Exception) As String
            ' Example: an IOException gives "System.IO.IOException", a line break, then its
            ' message. ex must not be Nothing.
            Return ex.GetType().FullName & Environment.NewLine & ex.Message
        End Function

#End Region

#Region "詳細部分表示変更"

        ''' <summary>アイコン</summary>
        Private _Icon As System.Drawing.Icon = SystemIcons.Error

        ''' <summary>
        ''' 詳細部分の表示切り替え
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub DetailsSectionChange()

            ' Only the two exact layout sizes change the arrow and the box; any other size leaves
            ' them as they are.
            Select Case Me.Size
                Case _sizeMax
                    btnDetails.Image = My.Resources.yajirushi_up
                    rtxtStackTrace.Visible = True
                Case _sizeMin
                    btnDetails.Image = My.Resources.yajirushi_down
                    rtxtStackTrace.Visible = False
            End Select

        End Sub

        ''' <summary>
        ''' 詳細ボタンをクリックするとダイアログの大きさを変える
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click

            ' Toggles between the two sizes, and does nothing while the form has any other size.
            ' The resize raises SizeChanged, which updates the arrow and the box.
            Select Case Me.Size
                Case _sizeMax
                    Me.Size = _sizeMin
                Case _sizeMin
                    Me.Size = _sizeMax
            End Select

        End Sub

        ''' <summary>
        ''' フォームのサイズ変更に合せて詳細部分の表示を変える
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MessageBoxError_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
            ' Runs on every resize, including the collapse done in DialogSettings, so the box
            ' visibility follows the size.
            DetailsSectionChange()
        End Sub

#End Region

        ''' <summary>
        ''' クリップボードに詳細メッセージをコピー
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
            ' Copies the detail text as it was passed in, not the type and message shown in the
            ' label.
            Windows.Forms.Clipboard.SetText(_detailMsg)
        End Sub

        ''' <summary>
        ''' 「続行」ボタン押下イベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
            ' The choice is stored before Close so that FormClosing can read it.
            DialogResult2 = DialogResultMsg.Continue
            Me.Close()
        End Sub

        ''' <summary>
        ''' 「終了」ボタン押下イベント
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
            ' The choice is stored before Close; on the UnhandledException path, FormClosing turns
            ' it into ExitApplication = True.
            DialogResult2 = DialogResultMsg.Exit
            Me.Close()
        End Sub

    End Class
End Namespace
