Imports Ralmerio.Win.Forms.MessageBoxError
Imports UnhandledExceptionEventArgs = Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs

Public Class MessageBoxErrorTests
  ''' <summary>
  ''' Searches only the form's direct children by Name, so a control nested in a panel would not be
  ''' found.
  ''' </summary>
  Private Shared Function Find(ByVal f As Form, ByVal name As String) As Control
    Return f.Controls(name)
  End Function

  ''' <summary>
  ''' Returns a callback instead of clicking at once, so it can be handed straight to Modal.Boxes as
  ''' the act, as the second exit press below does.
  ''' </summary>
  Private Shared Function Press(ByVal name As String) As Action(Of Form)
    Return Sub(f) CType(Find(f, name), Button).PerformClick()
  End Function

  <Fact>
  Public Sub ShowWithAnExceptionOpensCollapsedAndExitSetsTheResult()
    ' The dialog blocks until a button closes it, so the callback records these values and they
    ' are checked after Show returns.
    Dim seen As String = Nothing
    Dim result As DialogResultMsg
    Dim boxes = Modal.Boxes(Sub() result = Show("Sample", "stack", New InvalidOperationException("boom")),
                            Sub(f)
                              seen = Find(f, "lblErrorMessage").Text
                              Assert.NotNull(CType(Find(f, "picIcon"), PictureBox).Image)
                              Assert.False(Find(f, "rtxtStackTrace").Visible)
                              ' When collapsed, the client area ends above the stack trace box but
                              ' still below the exit button.
                              Assert.True(f.ClientSize.Height < Find(f, "rtxtStackTrace").Top + 1)
                              Assert.True(f.ClientSize.Height > Find(f, "btnExit").Bottom)
                              Press("btnExit")(f)
                            End Sub)
    ' The caption is the given title followed by a fixed suffix.
    Assert.Equal("Sample エラー", boxes.Single().Item1)
    ' The label shows the exception's full type name, a line break, then its message.
    Assert.Equal("System.InvalidOperationException" & Environment.NewLine & "boom", seen)
    Assert.Equal(DialogResultMsg.Exit, result)
  End Sub

  <Fact>
  Public Sub DetailsOpensAndClosesTheStackTraceAndCopyTakesTheDetails()
    Dim sizes As New List(Of Integer)
    Dim shown As New List(Of Boolean)
    Modal.Boxes(Sub() Show("Sample", "at Sample.Run()", New Exception("x")),
                Sub(f)
                  Dim details = CType(Find(f, "btnDetails"), Button)
                  ' Two clicks toggle the details: the first shows the stack trace and makes the
                  ' form taller, and the second hides it again.
                  For i = 1 To 2
                    details.PerformClick()
                    sizes.Add(f.Height)
                    shown.Add(Find(f, "rtxtStackTrace").Visible)
                  Next
                  Assert.Equal("at Sample.Run()", Find(f, "rtxtStackTrace").Text)
                  Press("btnCopy")(f)
                  Press("btnExit")(f)
                End Sub)
    Assert.True(sizes(0) > sizes(1))
    Assert.Equal({True, False}, shown)
    ' Copy puts the stack trace text on the clipboard.
    Assert.Equal("at Sample.Run()", Clipboard.GetText())
  End Sub

  <Fact>
  Public Sub UnhandledExceptionContinueAndExitSetExitApplication()
    ' The same event args serve both boxes, so ExitApplication is checked after Continue and again
    ' after Exit.
    Dim e As New UnhandledExceptionEventArgs(True, New ArgumentException("bad"))
    Dim message As String = Nothing
    ' This starts at Exit, so the first check proves that Continue was really returned.
    Dim result = DialogResultMsg.Exit
    Modal.Boxes(Sub() result = Show("Sample", "stack", e),
                Sub(f)
                  message = Find(f, "lblErrorMessage").Text
                  Press("btnContinue")(f)
                End Sub)
    Assert.Equal(DialogResultMsg.Continue, result)
    Assert.False(e.ExitApplication)
    Assert.StartsWith("System.ArgumentException" & Environment.NewLine & "bad", message)
    Modal.Boxes(Sub() result = Show("Sample", "stack", e), Press("btnExit"))
    Assert.Equal(DialogResultMsg.Exit, result)
    Assert.True(e.ExitApplication)
  End Sub

  <Fact>
  Public Sub NotContinueHidesContinueAndNamesOnlyExit()
    ' With True as the last argument, both overloads hide Continue and leave the checked word out
    ' of the message.
    Dim e As New UnhandledExceptionEventArgs(False, New Exception("x"))
    For Each show As Action In {Sub() MessageBoxError.Show("A", "s", New Exception("x"), True),
                                Sub() MessageBoxError.Show("A", "s", e, True)}
      Modal.Boxes(show, Sub(f)
                          Assert.False(Find(f, "btnContinue").Visible)
                          Assert.DoesNotContain("続行", Find(f, "lblMessage01").Text)
                          Press("btnExit")(f)
                        End Sub)
    Next
    ' With Continue hidden, exiting through the event-args overload still sets ExitApplication.
    Assert.True(e.ExitApplication)
  End Sub
End Class
