Namespace Win.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageBoxError
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage01 = New System.Windows.Forms.Label
        Me.rtxtStackTrace = New System.Windows.Forms.RichTextBox
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.btnDetails = New System.Windows.Forms.Button
        Me.btnContinue = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.lblErrorMessage = New System.Windows.Forms.Label
        Dim lblMessage02 As System.Windows.Forms.Label
        lblMessage02 = New System.Windows.Forms.Label
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage01
        '
        Me.lblMessage01.Location = New System.Drawing.Point(64, 8)
        Me.lblMessage01.Name = "lblMessage01"
        Me.lblMessage01.Size = New System.Drawing.Size(360, 48)
        Me.lblMessage01.TabIndex = 3
        Me.lblMessage01.Text = "アプリケーションのコンポーネントで、例外が発生しました。[続行]をクリックすると、アプリケーション" & _
            "はこのエラーを無視し、続行しようとします。[終了]をクリックすると、アプリケーションは直ち" & _
            "に終了します。"
        '
        'lblMessage02
        '
        lblMessage02.AutoSize = True
        lblMessage02.Location = New System.Drawing.Point(64, 112)
        lblMessage02.Name = "lblMessage02"
        lblMessage02.Size = New System.Drawing.Size(269, 12)
        lblMessage02.TabIndex = 9
        lblMessage02.Text = "詳細内容をコピーし管理者にお知らせください。"
        '
        'rtxtStackTrace
        '
        Me.rtxtStackTrace.BackColor = System.Drawing.SystemColors.Control
        Me.rtxtStackTrace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtxtStackTrace.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.rtxtStackTrace.Location = New System.Drawing.Point(8, 167)
        Me.rtxtStackTrace.Name = "rtxtStackTrace"
        Me.rtxtStackTrace.ReadOnly = True
        Me.rtxtStackTrace.Size = New System.Drawing.Size(422, 153)
        Me.rtxtStackTrace.TabIndex = 2
        Me.rtxtStackTrace.Text = ""
        Me.rtxtStackTrace.WordWrap = False
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(16, 16)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(32, 32)
        Me.picIcon.TabIndex = 2
        Me.picIcon.TabStop = False
        '
        'btnDetails
        '
        Me.btnDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnDetails.Image = My.Resources.Resources.yajirushi_up
        Me.btnDetails.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDetails.Location = New System.Drawing.Point(8, 136)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(88, 23)
        Me.btnDetails.TabIndex = 0
        Me.btnDetails.Text = "詳細(&D)"
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'btnContinue
        '
        Me.btnContinue.Location = New System.Drawing.Point(248, 136)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(88, 23)
        Me.btnContinue.TabIndex = 3
        Me.btnContinue.Text = "続行(&C)"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(344, 136)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(88, 23)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "終了(&Q)"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(104, 136)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(88, 23)
        Me.btnCopy.TabIndex = 1
        Me.btnCopy.Text = "詳細コピー"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.AutoEllipsis = True
        Me.lblErrorMessage.Location = New System.Drawing.Point(64, 72)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(352, 32)
        Me.lblErrorMessage.TabIndex = 8
        Me.lblErrorMessage.Text = "Error Type"
        '
        'MessageBoxError
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(440, 328)
        Me.ControlBox = False
        Me.Controls.Add(lblMessage02)
        Me.Controls.Add(Me.lblErrorMessage)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.btnDetails)
        Me.Controls.Add(Me.lblMessage01)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.rtxtStackTrace)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MessageBoxError"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Error"
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents rtxtStackTrace As System.Windows.Forms.RichTextBox
    Private WithEvents picIcon As System.Windows.Forms.PictureBox
    Private WithEvents btnDetails As System.Windows.Forms.Button
    Private WithEvents btnContinue As System.Windows.Forms.Button
    Private WithEvents btnExit As System.Windows.Forms.Button
    Private WithEvents btnCopy As System.Windows.Forms.Button
    Private WithEvents lblErrorMessage As System.Windows.Forms.Label
    Friend WithEvents lblMessage01 As System.Windows.Forms.Label

End Class
End Namespace
