' Extends the WinForms Form in two ways: it can report the focused control through nested
' containers, and it has design-time flags that turn the form's size at load into its maximum or
' minimum size. Each of the four Boolean flags writes -1 or 0 into one dimension of
' FormMaximumSize or FormMinimumSize. OnLoad then calls FormMaxMinSetting, which merges the flags,
' those two sizes and the current Size into the standard MaximumSize and MinimumSize. The limits
' are applied once, after Load handlers have run, and only while the standard property is still
' (0, 0).
Namespace Win.Forms

    ''' <summary>
    ''' カスタムForm
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Form_Cust : Inherits System.Windows.Forms.Form

#Region "Form設定プロパティ"

#Region "ActiveContorolプロパティ拡張"

        ''' <summary>
        ''' Follows ActiveControl down through nested ContainerControls, such as a UserControl, and
        ''' returns the first control that is not a container. If a container in the chain has no
        ''' active control, the walk ends on Nothing and Nothing is returned. The setter only
        ''' forwards to ActiveControl. Browsable(False) and Hidden keep the property out of the
        ''' property grid and out of designer code.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Overloads Property ActiveControlNotIncludeContainer() As System.Windows.Forms.Control
            Get
                ' With no focused control on the form there is nothing to walk.
                If MyBase.ActiveControl Is Nothing Then
                    Return Nothing
                End If
                '変数に取り出す
                Dim actC As Control = MyBase.ActiveControl

                'ContainerControlの場合、さらに掘り下げる
                If TypeOf actC Is ContainerControl Then
                    'actCがコンテナでなくなるまで繰り返す
                    Do While (TypeOf actC Is ContainerControl)
                        'actCがさしているコントロールを取得する
                        actC = CType(actC, ContainerControl).ActiveControl
                    Loop
                End If

                Return actC
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                MyBase.ActiveControl = value
            End Set
        End Property


        ''' <summary>
        ''' Walks the chain the same way as ActiveControlNotIncludeContainer, but when it ends at a
        ''' container with no active control, it returns that container instead of Nothing. Example:
        ''' the form's active control is UserControl A and A.ActiveControl is Nothing; this property
        ''' returns A, while the other one returns Nothing.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Overloads Property ActiveControlIncludeContainer() As System.Windows.Forms.Control
            Get
                If MyBase.ActiveControl Is Nothing Then
                    Return Nothing
                End If
                '変数に取り出す
                Dim actC As Control = MyBase.ActiveControl

                'ContainerControlの場合、さらに掘り下げる
                If TypeOf actC Is ContainerControl Then
                    'ContainerControlの場合、さらに掘り下げる
                    Dim resOld As Control = Nothing
                    'actCがコンテナでなくなるまで繰り返す
                    Do While (TypeOf actC Is ContainerControl)

                        'actCがさしているコントロールを取得する
                        If DirectCast(actC, ContainerControl).ActiveControl Is Nothing Then
                            ' This is set only on the final pass, because the next line then makes
                            ' actC Nothing and ends the loop. So resOld is non-Nothing only when
                            ' the chain ended without a leaf.
                            resOld = actC
                        End If
                        actC = CType(actC, ContainerControl).ActiveControl
                    Loop

                    'contactCがnothingになる場合⇒コンテナコントロールのためresOldを実行
                    If resOld Is Nothing = False Then actC = resOld

                End If
                Return actC
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                MyBase.ActiveControl = value
            End Set
        End Property
#End Region

#Region "Form横幅・高さ"
        Private _FormMaxWidth As Boolean
        ''' <summary>
        ''' Setting this writes -1 (True) or 0 (False) into FormMaximumSize.Width. At load, True
        ''' makes FormMaxMinSetting take the width from the form's current Size instead of from
        ''' FormMaximumSize.
        ''' </summary>
        <System.ComponentModel.Category("配置2")> _
        <System.ComponentModel.DefaultValue(False)> _
        <System.ComponentModel.Description("現在のフォーム横幅(OSにより数ピクセル変動)を最大横幅とするかどうかを指定します。" & vbNewLine & _
                                   "※「MaximumSizeプロパティ」を指定している場合、そちらが優先されます。")> _
        Public Property FormMaxWidth() As Boolean
            Get
                Return Me._FormMaxWidth
            End Get
            Set(ByVal value As Boolean)
                Me._FormMaxWidth = value
                ' Only the width is replaced; the stored height is carried over, so the width and
                ' height flags can be set independently.
                If value Then
                    Me.FormMaximumSize = New Size(-1, Me.FormMaximumSize.Height)
                Else
                    Me.FormMaximumSize = New Size(0, Me.FormMaximumSize.Height)
                End If
            End Set
        End Property

        Private _FormMaxHeight As Boolean
        ''' <summary>
        ''' Same as FormMaxWidth, but for the height of FormMaximumSize.
        ''' </summary>
        <System.ComponentModel.Category("配置2")> _
        <System.ComponentModel.DefaultValue(False)> _
        <System.ComponentModel.Description("現在のフォーム高さ(OSにより数ピクセル変動)を最大高さとするかどうかを指定します。" & vbNewLine & _
                                   "※「MaximumSizeプロパティ」を指定している場合、そちらが優先されます。")> _
        Public Property FormMaxHeight() As Boolean
            Get
                Return Me._FormMaxHeight
            End Get
            Set(ByVal value As Boolean)
                Me._FormMaxHeight = value
                If value Then
                    Me.FormMaximumSize = New Size(Me.FormMaximumSize.Width, -1)
                Else
                    Me.FormMaximumSize = New Size(Me.FormMaximumSize.Width, 0)
                End If
            End Set
        End Property

        Private _FormMinWidth As Boolean
        ''' <summary>
        ''' Writes -1 or 0 into FormMinimumSize.Width. At load, True takes the minimum width from
        ''' the current Size.
        ''' </summary>
        <System.ComponentModel.Category("配置2")> _
        <System.ComponentModel.DefaultValue(False)> _
        <System.ComponentModel.Description("現在のフォーム横幅(OSにより数ピクセル変動)を最小高さとするかどうかを指定します。" & vbNewLine & _
                                   "※「MinimumSizeプロパティ」を指定している場合、そちらが優先されます。")> _
        Public Property FormMinWidth() As Boolean
            Get
                Return Me._FormMinWidth
            End Get
            Set(ByVal value As Boolean)
                Me._FormMinWidth = value
                If value Then
                    Me.FormMinimumSize = New Size(-1, Me.FormMinimumSize.Height)
                Else
                    Me.FormMinimumSize = New Size(0, Me.FormMinimumSize.Height)
                End If
            End Set
        End Property

        Private _FormMinHeight As Boolean
        ''' <summary>
        ''' Writes -1 or 0 into FormMinimumSize.Height. At load, True takes the minimum height from
        ''' the current Size.
        ''' </summary>
        <System.ComponentModel.Category("配置2")> _
        <System.ComponentModel.DefaultValue(False)> _
        <System.ComponentModel.Description("現在のフォーム高さ(OSにより数ピクセル変動)を最小高さとするかどうかを指定します。" & vbNewLine & _
                                   "※「MinimumSizeプロパティ」を指定している場合、そちらが優先されます。")> _
        Public Property FormMinHeight() As Boolean
            Get
                Return Me._FormMinHeight
            End Get
            Set(ByVal value As Boolean)
                Me._FormMinHeight = value
                If value Then
                    Me.FormMinimumSize = New Size(Me.FormMinimumSize.Width, -1)
                Else
                    Me.FormMinimumSize = New Size(Me.FormMinimumSize.Width, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the fallback maximum for FormMaxMinSetting. Each dimension is used only while its
        ''' flag is False, and a 0 in either used dimension leaves MaximumSize unchanged.
        ''' EditorBrowsable(Never) hides it from IntelliSense, but it still appears in the property
        ''' grid under its category.
        ''' </summary>
        Private _FormMaximumSize As Size
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        <System.ComponentModel.Category("配置2")> _
        <System.ComponentModel.Description("フォームの最大サイズ" & vbNewLine & vbNewLine & _
                "負数が表示されている部分は現在のフォームサイズが適応されます。" & vbNewLine & _
                "※「MaximumSizeプロパティ」を指定している場合、そちらが優先されます。")> _
        Public Property FormMaximumSize() As Size
            Get
                Return Me._FormMaximumSize
            End Get
            Set(ByVal value As Size)
                Me._FormMaximumSize = value
            End Set
        End Property

        ''' <summary>
        ''' Fallback minimum, read by FormMaxMinSetting under the same rules as FormMaximumSize.
        ''' </summary>
        Private _FormMinimumSize As Size
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        <System.ComponentModel.Category("配置2")> _
        <System.ComponentModel.Description("フォームの最小サイズ" & vbNewLine & vbNewLine & _
                "負数が表示されている部分は現在のフォームサイズが適応されます。" & vbNewLine & _
                "※「MinimumSizeプロパティ」を指定している場合、そちらが優先されます。")> _
        Public Property FormMinimumSize() As Size
            Get
                Return Me._FormMinimumSize
            End Get
            Set(ByVal value As Size)
                Me._FormMinimumSize = value
            End Set
        End Property

#End Region

#End Region

#Region "フォーム最大・最小値設定"

        ''' <summary>
        ''' The base call comes first so that Load handlers run, and may resize the form, before its
        ''' Size is captured as a limit.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            FormMaxMinSetting()
        End Sub

        ''' <summary>
        ''' Builds each limit from the current Size and the custom properties, then assigns it to
        ''' MaximumSize or MinimumSize. Running it again would see the limits already set and do
        ''' nothing.
        ''' </summary>
        Private Sub FormMaxMinSetting()

            Dim maxWidth As Integer
            Dim maxHeight As Integer
            Dim minWidth As Integer
            Dim minHeight As Integer

            ' A nonzero value in either dimension of the standard MaximumSize means it was set
            ' explicitly, and the custom values are then ignored entirely.
            If Me.MaximumSize.Width = 0 AndAlso Me.MaximumSize.Height = 0 Then

                ' Starts from the current size. Each branch below overwrites the dimensions whose
                ' flag is False; with both flags True, both stay at the current size.
                maxWidth = Me.Size.Width
                maxHeight = Me.Size.Height

                If FormMaxWidth = False AndAlso FormMaxHeight = False Then
                    maxWidth = Me.FormMaximumSize.Width
                    maxHeight = Me.FormMaximumSize.Height
                ElseIf FormMaxWidth = True AndAlso FormMaxHeight = False Then
                    maxHeight = Me.FormMaximumSize.Height
                ElseIf FormMaxWidth = False AndAlso FormMaxHeight = True Then
                    maxWidth = Me.FormMaximumSize.Width
                End If

                ' A 0 in either dimension cancels both. Example: Size 400x300, FormMaxWidth True,
                ' FormMaxHeight False and FormMaximumSize (-1, 600) give MaximumSize 400x600. With
                ' FormMaximumSize (-1, 0), nothing is set.
                If maxWidth <> 0 AndAlso maxHeight <> 0 Then
                    Me.MaximumSize = New Size(maxWidth, maxHeight)
                End If
            End If

            ' The minimum follows the same rules but is checked separately, so one limit can be
            ' applied while the other is skipped.
            If Me.MinimumSize.Width = 0 AndAlso Me.MinimumSize.Height = 0 Then

                ' As with the maximum, a flag set to True keeps the current size for its
                ' dimension.
                minWidth = Me.Size.Width
                minHeight = Me.Size.Height

                If FormMinWidth = False AndAlso FormMinHeight = False Then
                    minWidth = Me.FormMinimumSize.Width
                    minHeight = Me.FormMinimumSize.Height
                ElseIf FormMinWidth = True AndAlso FormMinHeight = False Then
                    minHeight = Me.FormMinimumSize.Height
                ElseIf FormMinWidth = False AndAlso FormMinHeight = True Then
                    minWidth = Me.FormMinimumSize.Width
                End If

                If minWidth <> 0 AndAlso minHeight <> 0 Then
                    Me.MinimumSize = New Size(minWidth, minHeight)
                End If
            End If

        End Sub

#End Region

    End Class

End Namespace
