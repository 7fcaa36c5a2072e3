' The tests drive Windows Forms on one display, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal boxes that a call opens: a timer hands each new open form to act (by
''' default it is closed) and records its caption and, for a message box, its text.
''' </summary>
Friend Module Modal
  Function Boxes(ByVal show As Action, Optional ByVal act As Action(Of Form) = Nothing) As List(Of Tuple(Of String, String))
    Dim seen As New List(Of Tuple(Of String, String))
    Dim known As New List(Of Form)(Application.OpenForms.Cast(Of Form))
    Dim failure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
    Dim t As New Timer With {.Interval = 50}
    AddHandler t.Tick, Sub()
                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                           If known.Contains(f) OrElse Not f.Visible Then Continue For
                           known.Add(f)
                           ' Mono's message box keeps its text in this private field.
                           Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                           seen.Add(Tuple.Create(f.Text, If(text Is Nothing, "", CStr(text.GetValue(f)))))
                           Try
                             If act Is Nothing Then f.Close() Else act(f)
                           Catch ex As Exception
                             ' A failed check closes the box, so the call returns and the test fails.
                             failure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                             f.Close()
                           End Try
                         Next
                       End Sub
    t.Start()
    Try
      show()
    Finally
      t.Dispose()
    End Try
    If failure IsNot Nothing Then failure.Throw()
    Return seen
  End Function
End Module
