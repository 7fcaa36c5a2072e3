' Extends a WinForms ComboBox with a designer-visible read-only mode, four extra value columns
' read from the bound DataTable or DataView, owner-draw text alignment, and a hierarchical
' tab-order string. The ReadOnly setter and the two key handlers cooperate: OnKeyDown decides per
' key whether to swallow it outright or flag it, and OnKeyPress consumes that flag on the very
' next character. The background colour captured at construction, and again before each switch
' into read-only mode, is shared state that the setter restores when read-only is turned off.
Imports System.Data
Imports System.ComponentModel
Imports System.Drawing

Namespace Win.Forms
    Public Class ComboBox_Cust

        Public Sub New()

            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            ' Captured after InitializeComponent so that designer-set colours are what gets
            ' restored when ReadOnly is later set back to False.
            _DefaultBackColor = BackColor
        End Sub

#Region " _name2(Name2)プロパティ"
        '日本語でのコントロールの名前等を格納するプロパティ
        Private _name2 As String
        <Category("データ2"), _
         Description("日本語でのコントロールの名前等を格納する。")> _
        Public Property Name2() As String
            Get
                Return _name2
            End Get
            Set(ByVal Value As String)
                _name2 = Value
            End Set
        End Property

#End Region

#Region " _memo(Memo)プロパティ"
        Private _memo As String
        <Category("データ2"), _
         Description("自由に使用")> _
        Public Property Memo() As String
            Get
                Return _memo
            End Get
            Set(ByVal Value As String)
                _memo = Value
            End Set
        End Property

#End Region

#Region " _valueMember2-5(ValueMember2-5)プロパティ"
        Private _valueMember2 As String
        <Category("データ2"), _
         Description("項目の実際の値として使用するプロパティの設定")> _
        Public Property ValueMember2() As String
            Get
                Return _valueMember2
            End Get
            Set(ByVal value As String)
                _valueMember2 = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid because the value only exists at run time. It reads the
        ''' column named by ValueMember2 from the row at SelectedIndex, using Rows for a DataTable
        ''' and the view's own row order for a DataView. Any other DataSource, including an unbound
        ''' list, yields Nothing. SelectedValue3 to SelectedValue5 repeat this pattern with their
        ''' own member names.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property SelectedValue2()
            Get
                If TypeOf DataSource Is DataTable Then
                    Return (CType(DataSource, DataTable).Rows(SelectedIndex)(Me.ValueMember2))
                Else
                    If TypeOf DataSource Is DataView Then
                        Return (CType(DataSource, DataView)(SelectedIndex)(Me.ValueMember2))
                    Else
                        Return Nothing
                    End If
                End If
            End Get
        End Property

        Private _valueMember3 As String
        <Category("データ2"), _
         Description("項目の実際の値として使用するプロパティの設定")> _
        Public Property ValueMember3() As String
            Get
                Return _valueMember3
            End Get
            Set(ByVal value As String)
                _valueMember3 = value
            End Set
        End Property

        <Browsable(False)> _
        Public ReadOnly Property SelectedValue3()
            Get
                If TypeOf DataSource Is DataTable Then
                    Return (CType(DataSource, DataTable).Rows(SelectedIndex)(Me.ValueMember3))
                Else
                    If TypeOf DataSource Is DataView Then
                        Return (CType(DataSource, DataView)(SelectedIndex)(Me.ValueMember3))
                    Else
                        Return Nothing
                    End If
                End If
            End Get
        End Property

        Private _valueMember4 As String
        <Category("データ2"), _
         Description("項目の実際の値として使用するプロパティの設定")> _
        Public Property ValueMember4() As String
            Get
                Return _valueMember4
            End Get
            Set(ByVal value As String)
                _valueMember4 = value
            End Set
        End Property

        <Browsable(False)> _
        Public ReadOnly Property SelectedValue4()
            Get
                If TypeOf DataSource Is DataTable Then
                    Return (CType(DataSource, DataTable).Rows(SelectedIndex)(Me.ValueMember4))
                Else
                    If TypeOf DataSource Is DataView Then
                        Return (CType(DataSource, DataView)(SelectedIndex)(Me.ValueMember4))
                    Else
                        Return Nothing
                    End If
                End If
            End Get
        End Property

        Private _valueMember5 As String
        <Category("データ2"), _
         Description("項目の実際の値として使用するプロパティの設定")> _
        Public Property ValueMember5() As String
            Get
                Return _valueMember5
            End Get
            Set(ByVal value As String)
                _valueMember5 = value
            End Set
        End Property

        <Browsable(False)> _
        Public ReadOnly Property SelectedValue5()
            Get
                If TypeOf DataSource Is DataTable Then
                    Return (CType(DataSource, DataTable).Rows(SelectedIndex)(Me.ValueMember5))
                Else
                    If TypeOf DataSource Is DataView Then
                        Return (CType(DataSource, DataView)(SelectedIndex)(Me.ValueMember5))
                    Else
                        Return Nothing
                    End If
                End If
            End Get
        End Property
#End Region

#Region " ReadOnlyプロパティ 修正"
        Private _ReadOnly As Boolean = False
        <Category("動作2"), _
        Description("ユーザがコンボボックスを操作できるかどうかを指定します。"), _
        DefaultValue(False)> _
        Public Overloads Property [ReadOnly]() As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    ' The colour is saved before the first tint so that switching back restores it.
                    If Not _ReadOnly Then _DefaultBackColor = BackColor
                    ' Fixed tint marking the control as read-only; the colour saved just above is
                    ' what the False branch puts back.
                    Me.BackColor = Color.FromArgb(255, 251, 223)
                    ' An empty menu replaces the default right-click edit menu, so cut and paste
                    ' cannot be reached by mouse while read-only.
                    Me.ContextMenu = New ContextMenu
                    ' Clearing Selectable together with setting UserMouse changes how the control
                    ' takes focus and handles mouse input while read-only; the False branch
                    ' reverses both styles.
                    Me.SetStyle(ControlStyles.Selectable, False)
                    Me.SetStyle(ControlStyles.UserMouse, True)
                Else
                    Me.BackColor = _DefaultBackColor
                    Me.ContextMenu = Nothing
                    Me.SetStyle(ControlStyles.Selectable, True)
                    Me.SetStyle(ControlStyles.UserMouse, False)
                End If
                ' Stored last, so the Not _ReadOnly check above still sees the previous state and
                ' the colour is saved only on the first switch into read-only mode.
                _ReadOnly = value
            End Set
        End Property

        Private _DefaultBackColor As System.Drawing.Color
        ''' <summary>
        ''' Set in OnKeyDown when the next KeyPress must be swallowed, and cleared in OnKeyPress
        ''' after one use.
        ''' </summary>
        Private _keyHandled As Boolean
        Protected Overloads Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            If Me.ReadOnly = False Then
                MyBase.OnKeyDown(e)
            Else
                ' Keys that would open the list, delete, or change the selection are stopped here
                ' at KeyDown, since they produce no KeyPress character.
                If e.KeyCode = Keys.F4 OrElse e.KeyCode = Keys.Delete OrElse _
                    e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse _
                    e.KeyCode = Keys.PageUp OrElse e.KeyCode = Keys.PageDown Then
                    e.Handled = True
                ElseIf e.KeyCode = Keys.Back Then
                    ' Backspace, Ctrl+V and Ctrl+X produce control characters that the IsControl
                    ' test in OnKeyPress would let through, so they are flagged here for
                    ' OnKeyPress to reject.
                    _keyHandled = True
                ElseIf e.Control AndAlso (e.KeyCode = Keys.V OrElse e.KeyCode = Keys.X) Then
                    _keyHandled = True
                ElseIf Not e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.Insert Then
                    ' Shift+Insert pastes without a KeyPress, so it is also stopped at KeyDown;
                    ' the flag is set as well in case a character does follow.
                    _keyHandled = True
                    e.Handled = True
                Else
                    ' Any other key clears a stale flag so that an unrelated character is not
                    ' swallowed by mistake.
                    _keyHandled = False
                    MyBase.OnKeyDown(e)
                End If
            End If
        End Sub

        Protected Overloads Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Me.ReadOnly = False Then
                MyBase.OnKeyPress(e)
            Else
                ' The flag covers exactly one character: it is consumed here and then reset.
                If _keyHandled Then
                    e.Handled = True
                    _keyHandled = False
                Else
                    ' Printable characters are rejected so typing cannot change the text, while
                    ' control characters such as Enter or Escape still reach the base handler.
                    If Char.IsControl(e.KeyChar) = False Then
                        e.Handled = True
                    End If
                    _keyHandled = False
                    MyBase.OnKeyPress(e)
                End If
            End If
        End Sub
#End Region

#Region "OwnerDrawプロパティ 修正"
        '入力中の文字の配置を変えるスクリプト
        Private _horizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left
        <Category("表示2"), _
        Description("表示テキストの配置を指定" & vbCrLf & _
                    "※OwnerDraw有効時のみ" & vbCrLf & _
                    "　現状DataSourceはDataTableのみに対応")> _
        Public Shadows Property TextAlign() As HorizontalAlignment
            Get
                Return _horizontalAlignment
            End Get
            Set(ByVal value As HorizontalAlignment)
                _horizontalAlignment = value
            End Set
        End Property

        ''' <summary>
        ''' The designer finds ShouldSerializeTextAlign and ResetTextAlign by name, which is how
        ''' Left comes to act as the default value for this shadowing property.
        ''' </summary>
        Private Function ShouldSerializeTextAlign() As Boolean
            'TextAlignプロパティがHorizontalAlignment.Left以外に変更されている時だけデザイナのコードを生成 
            Return Not TextAlign.Equals(HorizontalAlignment.Left)
        End Function

        ' デフォルト値状態にリセット 
        Private Sub ResetTextAlign()
            TextAlign = HorizontalAlignment.Left
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            ' The item's text is measured from Items when unbound, or from the DisplayMember
            ' column of the DataTable row. For any other DataSource, sizeText stays zero and no
            ' text is drawn.
            If e.Index <> -1 Then 'IndexがマイナスならExit
                '日本語処理
                Dim sizeText As SizeF
                If DataSource Is Nothing Then
                    sizeText = e.Graphics.MeasureString(Me.Items(e.Index).ToString(), e.Font)
                ElseIf TypeOf DataSource Is DataTable Then
                    sizeText = e.Graphics.MeasureString(CType(DataSource, DataTable).Rows(e.Index)(Me.DisplayMember).ToString(), e.Font)
                End If

                '配置
                Dim sngX As Single
                If _horizontalAlignment = HorizontalAlignment.Center Then
                    ' Centre and Right are computed from the item width alone, not from Bounds.X.
                    ' With a width of 100 and text 40 wide, Centre gives 30 and Right gives 60.
                    sngX = (e.Bounds.Width - sizeText.Width) / 2
                ElseIf _horizontalAlignment = HorizontalAlignment.Left Then
                    sngX = e.Bounds.X
                ElseIf _horizontalAlignment = HorizontalAlignment.Right Then
                    sngX = e.Bounds.Width - sizeText.Width
                End If

                '今回は背景（背景色、フォーカス矩形）を描画するDrawBackgroundとDrawFocusRectangleのみ残して「文字列描画部分」を手作り
                Using myBrush As New System.Drawing.SolidBrush(e.ForeColor)
                    ' Only the background and focus rectangle come from the framework; the text is
                    ' drawn manually at sngX so the chosen alignment applies.
                    e.DrawBackground()
                    If DataSource Is Nothing Then
                        e.Graphics.DrawString(Me.Items(e.Index).ToString(), e.Font, myBrush, sngX, e.Bounds.Y)
                    ElseIf TypeOf DataSource Is DataTable Then
                        e.Graphics.DrawString(CType(DataSource, DataTable).Rows(e.Index)(Me.DisplayMember).ToString(), e.Font, myBrush, sngX, e.Bounds.Y)
                    End If
                    e.DrawFocusRectangle()
                End Using
            End If
            ' The base call still runs, including for Index -1, so DrawItem event handlers are
            ' raised for every item.
            MyBase.OnDrawItem(e)
        End Sub

#End Region

#Region " TabOrderプロパティ"
        ''' <summary>
        ''' The result is built from this control's TabIndex, prefixed by each ancestor's TabIndex,
        ''' with each part zero-padded to three digits.
        ''' </summary>
        <Category("動作2"), _
        Description("TabIndex 現状1グループに付き999コントロールまで")> _
        Public ReadOnly Property TabOrder() As String
            Get
                Dim tmpWord As String
                Dim tmpControl As Control
                tmpControl = Me.Parent
                tmpWord = String.Format("{0:000}", Me.TabIndex)
                ' The walk stops before the topmost ancestor, which has no parent, so a form's own
                ' TabIndex is never included. For a combo with TabIndex 5 inside a panel with
                ' TabIndex 2 on a form, the result is "002005". When placed directly on the form,
                ' the result is "005".
                Do While Not tmpControl Is Nothing
                    If tmpControl.Parent Is Nothing Then
                        Exit Do
                    Else
                        ' Prepending keeps the outermost container first, so sorting the strings
                        ' orders controls by container and then by position within it.
                        tmpWord = String.Format("{0:000}", tmpControl.TabIndex) & tmpWord
                        tmpControl = tmpControl.Parent
                    End If
                Loop
                Return tmpWord
            End Get
        End Property

#End Region

    End Class
End Namespace
