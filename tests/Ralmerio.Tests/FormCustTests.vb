''' <summary>
''' Checks Form_Cust's two readings of the active control, its load-time size limits and
''' ListBox_Cust's hover index. The active-control test nests a text box in a user control and adds
''' an empty user control, so the reading that digs through containers and the one that stops at
''' them can be told apart. Loaded applies the settings before Show because the limit flags take
''' effect when the form loads. It returns the shown form for the caller to dispose.
''' </summary>
Public Class FormCustTests
  <Fact>
  Public Sub ActiveControlDigsThroughContainers()
    Using frm As New Form_Cust()
      Dim outer As New UserControl With {.Dock = DockStyle.Top}
      Dim inner As New TextBox()
      Dim empty As New UserControl With {.Dock = DockStyle.Bottom}
      outer.Controls.Add(inner)
      frm.Controls.AddRange({outer, empty})
      frm.Show()
      ' A form that has never been shown has no active control.
      Assert.Null(New Form_Cust().ActiveControlIncludeContainer)
      frm.ActiveControlNotIncludeContainer = inner
      Assert.Same(inner, frm.ActiveControlNotIncludeContainer)
      ' Setting the inner box makes both readings return it.
      Assert.Same(inner, frm.ActiveControlIncludeContainer)
      frm.ActiveControlIncludeContainer = empty
      ' An empty container holds nothing to focus, so the reading that excludes containers gives
      ' Nothing.
      Assert.Null(frm.ActiveControlNotIncludeContainer)
      Assert.Same(empty, frm.ActiveControlIncludeContainer)
    End Using
  End Sub

  Private Shared Function Loaded(ByVal setUp As Action(Of Form_Cust)) As Form_Cust
    Dim frm As New Form_Cust With {.Size = New Size(300, 200)}
    setUp(frm)
    frm.Show()
    Return frm
  End Function

  <Fact>
  Public Sub FormMaxAndMinFlagsSetTheLimitsOnLoad()
    Using frm = Loaded(Sub(f)
                         f.FormMaximumSize = New Size(0, 400)
                         f.FormMaxWidth = True
                         f.FormMinWidth = True
                         f.FormMinHeight = True
                       End Sub)
      ' MaxWidth fixes the maximum width at the load width of 300, and the height of 400 comes
      ' from FormMaximumSize. The Min flags fix the minimum at the load size of 300×200. The zero
      ' width in FormMaximumSize reads back as -1 after load.
      Assert.Equal(New Size(300, 400), frm.MaximumSize)
      Assert.Equal(New Size(300, 200), frm.MinimumSize)
      Assert.Equal(New Size(-1, 400), frm.FormMaximumSize)
    End Using
    Using frm = Loaded(Sub(f)
                         f.FormMaxHeight = True
                         f.FormMinimumSize = New Size(100, 50)
                       End Sub)
      ' A zero width in FormMaximumSize leaves the form without a maximum.
      Assert.Equal(Size.Empty, frm.MaximumSize)
      ' FormMinimumSize is copied as the minimum.
      Assert.Equal(New Size(100, 50), frm.MinimumSize)
    End Using
    Using frm = Loaded(Sub(f)
                         f.MaximumSize = New Size(500, 500)
                         f.FormMaxWidth = True
                         f.FormMaxHeight = True
                       End Sub)
      ' A MaximumSize that was set directly is kept even with both Max flags on.
      Assert.Equal(New Size(500, 500), frm.MaximumSize)
    End Using
  End Sub

  <Fact>
  Public Sub ListBoxSelectedIndex2IsTheRowUnderTheMouse()
    Using frm As New Form(), list As New ListBox_Cust With {.Dock = DockStyle.Fill}
      list.Items.AddRange({"a", "b", "c"})
      frm.Controls.Add(list)
      frm.Show()
      Dim row = list.GetItemRectangle(2)
      ' Moving the real cursor over row 2 and pumping messages updates the hover index while the
      ' selection stays at -1.
      Cursor.Position = list.PointToScreen(New Point(row.X + 5, row.Y + row.Height \ 2))
      Application.DoEvents()
      Assert.Equal(2, list.SelectedIndex2)
      Assert.Equal(-1, list.SelectedIndex)
      Cursor.Position = list.PointToScreen(New Point(5, list.ClientSize.Height - 2))
      Application.DoEvents()
      ' Below the last item the hover index is NoMatches.
      Assert.Equal(ListBox.NoMatches, list.SelectedIndex2)
    End Using
  End Sub
End Class
