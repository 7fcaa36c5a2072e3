Imports System.IO
Imports Ralmerio.Sys.FIOsn

Public Class FIOsnTests
  Implements IDisposable

  ' A folder of its own: the file dialogs list the folder, and /tmp can hold pipes that block them.
  Private ReadOnly _folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
  ''' <summary>
  ''' Each test instance gets its own random folder, which Dispose deletes with its contents.
  ''' </summary>
  Private ReadOnly _path As String = Path.Combine(_folder, "data")

  Public Sub Dispose() Implements IDisposable.Dispose
    Directory.Delete(_folder, True)
  End Sub

  ''' <summary>
  ''' The first two tests drive no dialog, so only the preset FileName tells the open calls which
  ''' file to read.
  ''' </summary>
  Private Function Opened() As OpenFileDialog
    Return New OpenFileDialog With {.FileName = _path}
  End Function

  <Fact>
  Public Sub BinaryFileRoundTripsAndReportsFailures()
    Assert.True(SaveToBinaryFile(New List(Of String) From {"a", "b"}, _path))
    Assert.Equal({"a", "b"}, CType(OpenFromBinaryFile(Opened()), List(Of String)))
    ' A Form cannot be binary-serialized, so the save reports False. A file holding plain text
    ' does not read back and gives Nothing.
    Assert.False(SaveToBinaryFile(New Form(), _path))
    File.WriteAllText(_path, "no data")
    Assert.Null(OpenFromBinaryFile(Opened()))
  End Sub

  <Fact>
  Public Sub XmlFileRoundTripsAndReportsFailures()
    Assert.True(SaveToXmlFile(New List(Of Integer) From {1, 2}, _path))
    Assert.Equal({1, 2}, CType(OpenFromXmlFile(Opened(), GetType(List(Of Integer))), List(Of Integer)))
    ' An ArrayList holding a Point fails XML serialization, so the save gives False.
    Assert.False(SaveToXmlFile(New ArrayList From {New Point(1, 2)}, _path))
    File.WriteAllText(_path, "no data")
    Assert.Null(OpenFromXmlFile(Opened(), GetType(List(Of Integer))))
  End Sub

  <Fact>
  Public Sub FileDialogsGiveOkMissOrCancel()
    ' Clicking the form's accept button confirms the file dialog that the call opens.
    Dim accept As Action(Of Form) = Sub(f) f.AcceptButton.PerformClick()
    Dim r As FileSOResult
    ' OverwritePrompt is off so that confirming over the existing file raises no second prompt.
    Dim boxes = Modal.Boxes(Sub() r = SaveToBinaryFile(12, New SaveFileDialog With {.FileName = _path, .OverwritePrompt = False}), accept)
    Assert.Equal(FileSOResult.OK, r)
    Dim result As Object = Nothing
    Modal.Boxes(Sub() r = OpenFromBinaryFile(Opened(), result), accept)
    Assert.Equal(FileSOResult.OK, r)
    Assert.Equal(12, result)
    Modal.Boxes(Sub() r = SaveToXmlFile(New ArrayList From {New Point(1, 2)}, New SaveFileDialog With {.FileName = _path, .OverwritePrompt = False}), accept)
    ' Miss means the dialog was accepted but the save or read then failed. Cancel, below, comes
    ' from a dialog that was dismissed without accepting.
    Assert.Equal(FileSOResult.Miss, r)
    Modal.Boxes(Sub() r = OpenFromXmlFile(Opened(), GetType(Integer), result), accept)
    Assert.Equal(FileSOResult.Miss, r)
    Modal.Boxes(Sub() r = SaveToXmlFile(1, New SaveFileDialog With {.InitialDirectory = _folder}))
    Assert.Equal(FileSOResult.Cancel, r)
    Modal.Boxes(Sub() r = OpenFromBinaryFile(New OpenFileDialog With {.InitialDirectory = _folder}, result))
    Assert.Equal(FileSOResult.Cancel, r)
  End Sub
End Class
