' Positions and sizes WinForms forms against a screen's work area and walks control trees.
' CenterPosition centres a form in the primary screen's work area, pinning it to the area's top or
' left edge along any axis where it does not fit. ChangeFormSize limits a form to a maximum size
' or the work area minus a margin, whichever is smaller. CenterOfTheParentForm centres a form over
' its Owner. The two Get methods collect descendants depth-first, each control ahead of its own
' children.
Namespace Sys
Public Class FormControl
  Private Sub New()
  End Sub
#Region "指定のフォームを中央に表示する"
  ''' <summary>指定のフォームを中央に表示する</summary>
  ''' <param name="frm">中央表示の対象とするフォームを指定</param>
  Public Shared Sub CenterPosition(ByVal frm As System.Windows.Forms.Form)

    'プライマリスクリーンの作業領域を取得する
    Dim screenWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
    Dim screenHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
    Dim screenX As Integer = Screen.PrimaryScreen.WorkingArea.X
    Dim screenY As Integer = Screen.PrimaryScreen.WorkingArea.Y
    Dim left As Integer
    Dim top As Integer

    'フォームが作業領域に収まる場合
    If screenWidth >= frm.Width AndAlso _
       screenHeight >= frm.Height Then
      ' The form fits both ways, so each offset is half the spare space, passed through
      ' MathSn.MyRoundDown with 0 digits, plus the work area's origin; the four sub-branches
      ' differ only in skipping a zero screenX or screenY, so all of them add the origin. E.g. a
      ' 1920×1040 area at (0, 40) and an 800×600 form give left 560 and top 220 + 40 = 260.
      If screenX = 0 AndAlso screenY <> 0 Then
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, ""))
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, "")) _
              + screenY
      ElseIf screenX <> 0 AndAlso screenY = 0 Then
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, "")) _
               + screenX
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, ""))
      ElseIf screenX <> 0 AndAlso screenY <> 0 Then
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, "")) _
               + screenX
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, "")) _
              + screenY
      Else
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, ""))
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, ""))
      End If
      '■高さのみ作業領域を超える場合
    ElseIf screenWidth >= frm.Width AndAlso _
        screenHeight < frm.Height Then
      ' The form is too tall, so it is centred horizontally and its top is pinned to the work
      ' area's top edge, which keeps that edge on screen.
      If screenX = 0 AndAlso screenY <> 0 Then
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, ""))
        top = screenY
      ElseIf screenX <> 0 AndAlso screenY = 0 Then
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, "")) + screenX
        top = screenY
      ElseIf screenX <> 0 AndAlso screenY <> 0 Then
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, "")) + screenX
        top = screenY
      Else
        left = CInt(MathSn.MyRoundDown(CDec(screenWidth - frm.Width) / 2, 0, False, ""))
        top = 0
      End If
      '■幅のみ作業領域を超える場合
    ElseIf screenWidth < frm.Width AndAlso _
       screenHeight >= frm.Height Then
      ' The form is too wide, so left is pinned to the work area's left edge and the form is
      ' centred vertically as in the fitting case.
      If screenX = 0 AndAlso screenY <> 0 Then
        left = 0
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, "")) _
              + screenY
      ElseIf screenX <> 0 AndAlso screenY = 0 Then
        left = screenX
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, ""))
      ElseIf screenX <> 0 AndAlso screenY <> 0 Then
        left = screenX
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, "")) _
              + screenY
      Else
        left = 0
        top = CInt(MathSn.MyRoundDown(CDec(screenHeight - frm.Height) / 2, 0, False, ""))
      End If
      '■幅・高さとも作業領域を超える場合
    Else
      ' The form is too large both ways, so its top-left corner goes to the work area's origin.
      If screenX = 0 AndAlso screenY <> 0 Then
        left = 0
        top = screenY
      ElseIf screenX <> 0 AndAlso screenY = 0 Then
        left = screenX
        top = 0
      ElseIf screenX <> 0 AndAlso screenY <> 0 Then
        left = screenX
        top = screenY
      Else
        left = 0
        top = 0
      End If
    End If
    ' Only the position changes; the size is kept and no screen other than the primary one is
    ' consulted.
    frm.Location = New Point(left, top)

  End Sub
#End Region
#Region "フォームの幅・高さを変更する"
  ''' <summary>
  '''  フォームの幅・高さを変更する。
  ''' </summary>
  ''' <param name="frm">対象のフォーム</param>
  ''' <param name="primary">
  ''' プライマリスクリーンの描画領域なら、true<br/>
  ''' フォームが表示されているスクリーンの描画領域なら、false<br/>
  ''' <br/>
  ''' ・フォームが表示されるモニタがプライマリスクリーンか否かで 、<br/>
  ''' 幅や高さが変わることを考慮してます。
  ''' </param>
  ''' <param name="maxHeight">フォーム最大高さ（ピクセル単位）</param>
  ''' <param name="maxWidth">フォーム最大幅（ピクセル単位）</param>
  ''' <param name="MarginTopBottom">上下余白（ピクセル単位） </param>
  ''' <param name="MarginLeftRight">左右余白（ピクセル単位） </param>
  ''' <remarks>
  ''' ①解像度がプライマリスクリーン以上の場合、描画領域が対象
  '''PC本体とモニタ間をUSBやHDMIで接続した場合に正しいサイズができなかった
  ''' 修正
  ''' 解像度から描画領域幅へ比較対象を変更
  ''' プライマリースクリーンからフォームが表示されるモニタが存在するスクリーンへ変更
  ''' ②解像度より描画領域幅が小さい場合に、正しいサイズができない
  ''' 修正
  ''' 描画領域幅から余白を減算処理の追加
  ''' </remarks>
  Public Shared Sub ChangeFormSize(ByRef frm As System.Windows.Forms.Form, _
                                   ByVal primary As Boolean, _
                                   ByVal maxHeight As Integer, _
                                   ByVal maxWidth As Integer, _
                                   Optional ByVal MarginTopBottom As Integer = 0, _
                                   Optional ByVal MarginLeftRight As Integer = 0)
    '描画領域の幅と高さ
    Dim w As Integer
    Dim h As Integer
    '現在のスクリーンの描画領域幅
    Dim ScreenH As Integer
    Dim ScreenW As Integer
    ' primary chooses between the primary screen and the screen that FromControl finds for the
    ' form, which differs when the form sits on another monitor.
    If primary = True Then
      'プライマリースクリーンの描画領域なら
      ScreenW = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
      ScreenH = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
    Else
      'フォームが表示されているスクリーンの描画領域なら
      ScreenW = System.Windows.Forms.Screen.FromControl(frm).WorkingArea.Width
      ScreenH = System.Windows.Forms.Screen.FromControl(frm).WorkingArea.Height
    End If
    ' Each dimension is the smaller of the requested maximum and the work area minus the margin;
    ' e.g. maxHeight 1200 with a 1040-pixel area and a margin of 40 gives 1000. The margin is
    ' subtracted once, so it should hold both sides together.
    If maxHeight <= ScreenH - MarginTopBottom Then
      h = maxHeight
    Else
      h = ScreenH - MarginTopBottom
    End If
    If maxWidth <= ScreenW - MarginLeftRight Then
      w = maxWidth
    Else
      w = ScreenW - MarginLeftRight
    End If
    ' Width is set before Height; the location is not changed.
    frm.Width = w
    frm.Height = h
  End Sub
#End Region
#Region "指定するフォームを親フォームの中央にずらす"
    ''' <summary>指定するフォームを親フォームの中央にずらす</summary>
    ''' <param name="currentForm">対象のフォーム</param>
  Public Shared Function CenterOfTheParentForm(ByVal currentForm As Form) As Point
    Dim parent_formPointX As Integer
    Dim parent_formPointY As Integer
    Dim parent_formLocation As Point
    Dim parent_formSize As Size
    Dim current_formSize As Size
    ' A missing form or owner returns Nothing, which for a Point is (0, 0) and cannot be told
    ' apart from a real location at the origin; in that case the form is not moved.
    If currentForm Is Nothing Then
      Return Nothing
    ElseIf currentForm.Owner Is Nothing Then
      Return Nothing
    End If

    ' The reference is the Owner, not the Parent, so the form needs an owner, for example from
    ' Show(owner).
    parent_formLocation = currentForm.Owner.Location
    parent_formSize = currentForm.Owner.Size
    current_formSize = currentForm.Size

    '整数を求めるために2で整数除算を行っています。
    parent_formPointX = parent_formLocation.X + (parent_formSize.Width \ 2 - current_formSize.Width \ 2)
    ' Halves use integer division; e.g. an owner at (100, 100) sized 801×600 and a 300×200 form
    ' give X = 100 + (400 − 150) = 350 and Y = 100 + (300 − 100) = 300.
    parent_formPointY = parent_formLocation.Y + (parent_formSize.Height \ 2 - current_formSize.Height \ 2)
    '子フォーム位置変更
    currentForm.Location = New Point(parent_formPointX, parent_formPointY)

    '再度子フォーム情報取得
    Return currentForm.Location
  End Function
#End Region
#Region "指定したコントロール内にあるtextboxcust及びcombocustをすべて取得する"
    ''' <summary>指定したコントロール内にあるtextboxcust及びcombocustをすべて取得する</summary>
    ''' <param name="topCtrl">コントロール(フォームも可、グループボックスでもOK)</param>
  Public Shared Function GetAllTxtCmbCustControls(ByVal topCtrl As Control) As Control()
    ' Recurses into every child, matched or not, so custom boxes nested in panels, in group boxes
    ' or inside one another are all found; topCtrl itself is never included.
    Dim al As New ArrayList()
    ' topCtrlの配下のコントロールをすべて列挙する
    For Each ctrl As Control In topCtrl.Controls
      '対象指定のコントロールか調べる
      If (TypeOf ctrl Is Win.Forms.TextBox_Cust) OrElse _
         (TypeOf ctrl Is Win.Forms.ComboBox_Cust) Then
        al.Add(ctrl)
      End If
      ' ctrlの配下のコントロールをすべて取得する
      al.AddRange(GetAllTxtCmbCustControls(ctrl))
    Next
    Return DirectCast(al.ToArray(GetType(Control)), Control())
  End Function
#End Region
#Region "フォームの子コントロールの一覧をすべて取得する"
  ''' <summary>
  ''' フォームの子コントロールの一覧をすべて取得する
  ''' </summary>
  ''' <param name="topCtrl">コントロール(フォームも可、グループボックスでもOK)</param>
  Public Shared Function GetAllControls(ByVal topCtrl As Control) As Control()
    Dim al As New ArrayList()
    ' topCtrlの配下のコントロールをすべて列挙する
    For Each ctrl As Control In topCtrl.Controls
      ' Each descendant is added before its own children; the Count test only skips a recursive
      ' call that would add nothing, and topCtrl is not part of the result.
      al.Add(ctrl)
      ' ctrlに子要素があれば、再帰処理
      If ctrl.Controls.Count > 0 Then
        al.AddRange(GetAllControls(ctrl))
      End If
    Next
    Return DirectCast(al.ToArray(GetType(Control)), Control())
  End Function
#End Region
End Class
End Namespace
