Imports Ralmerio.Sys.FormControl

Public Class FormControlTests
  ''' <summary>
  ''' The working area is the screen minus docked bars, and it is what the positioning methods
  ''' measure against.
  ''' </summary>
  Private Shared ReadOnly Area As Rectangle = Screen.PrimaryScreen.WorkingArea

  Private Shared Function Sized(ByVal width As Integer, ByVal height As Integer) As Form
    ' No border and a manual start position make Size and Location exactly what the tests set, and
    ' MinimumSize keeps the form at that size.
    Return New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual,
                          .MinimumSize = New Size(width, height), .Size = New Size(width, height)}
  End Function

  <Fact>
  Public Sub CenterPositionCentresInTheWorkAreaAndPinsWhatDoesNotFit()
    Using frm = Sized(201, 101)
      CenterPosition(frm)
      ' Integer division floors the half gap, so a 201-wide form sits at X plus (width - 201) \ 2.
      Assert.Equal(New Point(Area.X + (Area.Width - 201) \ 2, Area.Y + (Area.Height - 101) \ 2), frm.Location)
    End Using
    ' A side larger than the work area is pinned to the work area's top or left edge instead of
    ' getting a negative offset.
    Using frm = Sized(201, Area.Height + 50)
      CenterPosition(frm)
      Assert.Equal(New Point(Area.X + (Area.Width - 201) \ 2, Area.Y), frm.Location)
    End Using
    Using frm = Sized(Area.Width + 50, 101)
      CenterPosition(frm)
      Assert.Equal(New Point(Area.X, Area.Y + (Area.Height - 101) \ 2), frm.Location)
    End Using
    Using frm = Sized(Area.Width + 50, Area.Height + 50)
      CenterPosition(frm)
      Assert.Equal(Area.Location, frm.Location)
    End Using
  End Sub

  <Fact>
  Public Sub ChangeFormSizeTakesTheSmallerOfTheMaximumAndTheWorkArea()
    Using frm = New Form With {.FormBorderStyle = FormBorderStyle.None}
      ChangeFormSize(frm, True, 150, 10000, 20, 30)
      ' Each side takes the smaller of the requested value and the work area less the margin.
      ' 10000 exceeds the screen, so the work area less 30 or 40 is used, while 150 and 120 fit
      ' and are kept.
      Assert.Equal(New Size(Area.Width - 30, 150), frm.Size)
      ChangeFormSize(frm, False, 10000, 120, 40)
      Assert.Equal(New Size(120, Area.Height - 40), frm.Size)
    End Using
  End Sub

  <Fact>
  Public Sub CenterOfTheParentFormCentresOnTheOwner()
    Using owner = Sized(601, 401), child = Sized(300, 200)
      owner.Location = New Point(100, 100)
      child.Location = New Point(5, 5)
      ' Without an owner, and for Nothing, the method returns Point.Empty and does not move the
      ' form.
      Assert.Equal(Point.Empty, CenterOfTheParentForm(child))
      Assert.Equal(New Point(5, 5), child.Location)
      child.Owner = owner
      ' With the owner at 100,100 and 601×401 and the child 300×200, the result is 100 + 601\2 -
      ' 300\2 = 250 and 100 + 401\2 - 200\2 = 200. The child is also moved there.
      Assert.Equal(New Point(100 + 300 - 150, 100 + 200 - 100), CenterOfTheParentForm(child))
      Assert.Equal(New Point(250, 200), child.Location)
      Assert.Equal(Point.Empty, CenterOfTheParentForm(Nothing))
    End Using
  End Sub

  <Fact>
  Public Sub GetAllControlsWalksTheTreeAndTheCustomBoxesAreFound()
    Using frm As New Form()
      Dim text As New TextBox_Cust()
      Dim group As New GroupBox()
      Dim combo As New ComboBox_Cust()
      Dim plain As New TextBox()
      group.Controls.AddRange({combo, plain})
      frm.Controls.AddRange({text, group})
      ' The custom walk goes into the group box and keeps only TextBox_Cust and ComboBox_Cust,
      ' skipping the plain TextBox. GetAllControls lists parents before their children, and a leaf
      ' control yields nothing.
      Assert.Equal(New Control() {text, combo}, GetAllTxtCmbCustControls(frm))
      Assert.Equal(New Control() {text, group, combo, plain}, GetAllControls(frm))
      Assert.Empty(GetAllControls(plain))
    End Using
  End Sub
End Class
