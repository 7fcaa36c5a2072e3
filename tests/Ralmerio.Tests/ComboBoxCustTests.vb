''' <summary>
''' Drives ComboBox_Cust through a subclass that exposes its protected key and drawing handlers. The
''' tests cover the extra value members, read-only mode, owner-drawn alignment and the joined tab
''' order. Key tests read the Handled flag the control sets. The drawing test paints into a bitmap
''' and measures where the dark pixels fall, so alignment is judged by position on screen. Source
''' builds a two-row table whose names are out of order, so a sorted view can show that the selected
''' row is read from the view rather than from the table.
''' </summary>
Public Class ComboBoxCustTests
  ''' <summary>Reaches the protected key and drawing handlers.</summary>
  Private Class Combo
    Inherits ComboBox_Cust

    ''' <summary>
    ''' The Handled flag the control sets is how read-only mode swallows a key.
    ''' </summary>
    Public Function Down(ByVal key As Keys) As Boolean
      Dim e As New KeyEventArgs(key)
      OnKeyDown(e)
      Return e.Handled
    End Function

    Public Function Press(ByVal c As Char) As Boolean
      Dim e As New KeyPressEventArgs(c)
      OnKeyPress(e)
      Return e.Handled
    End Function

    ' Draws item index into a white strip and returns the first and last columns with ink.
    Public Function Ink(ByVal index As Integer) As Integer()
      Using bmp As New Bitmap(200, 20), g = Graphics.FromImage(bmp)
        OnDrawItem(New DrawItemEventArgs(g, Font, New Rectangle(0, 0, 200, 20), index, DrawItemState.None, Color.Black, Color.White))
        ' A column counts as ink when any pixel in it has a red channel below 128, so on the white
        ' strip only the black glyphs register.
        Dim xs = Enumerable.Range(0, 200).Where(Function(x) Enumerable.Range(0, 20).Any(Function(y) bmp.GetPixel(x, y).R < 128)).ToList()
        Return {xs.First(), xs.Last()}
      End Using
    End Function
  End Class

  Private Shared Function Source() As DataTable
    Dim t As New DataTable()
    For Each c In {"id", "name", "v2", "v3", "v4", "v5"}
      t.Columns.Add(c)
    Next
    ' "b" comes before "a", so sorting by name swaps the two rows.
    t.Rows.Add("1", "b", "b2", "b3", "b4", "b5")
    t.Rows.Add("2", "a", "a2", "a3", "a4", "a5")
    Return t
  End Function

  <Fact>
  Public Sub SelectedValue2To5ReadTheSelectedRowOfATableOrView()
    Using frm As New Form(), combo As New Combo With {.DisplayMember = "name", .ValueMember = "id",
                                                      .ValueMember2 = "v2", .ValueMember3 = "v3", .ValueMember4 = "v4", .ValueMember5 = "v5"}
      frm.Controls.Add(combo)
      combo.DataSource = Source()
      ' Index 1 of the plain table is the "a" row.
      combo.SelectedIndex = 1
      Assert.Equal({"a2", "a3", "a4", "a5"}, {combo.SelectedValue2, combo.SelectedValue3, combo.SelectedValue4, combo.SelectedValue5})
      combo.DataSource = New DataView(Source()) With {.Sort = "name"}
      ' Index 1 of the view sorted by name is the "b" row, and the extra values follow it.
      combo.SelectedIndex = 1
      Assert.Equal({"b2", "b3", "b4", "b5"}, {combo.SelectedValue2, combo.SelectedValue3, combo.SelectedValue4, combo.SelectedValue5})
      ' With a plain item list and no data source, the extra values are Nothing.
      combo.DataSource = Nothing
      combo.Items.Add("x")
      combo.SelectedIndex = 0
      Assert.Null(combo.SelectedValue2)
    End Using
  End Sub

  <Fact>
  Public Sub ReadOnlyTintsAndRestoresTheColourAndEmptiesTheMenu()
    Using combo As New Combo With {.BackColor = Color.LightBlue}
      combo.ReadOnly = True
      ' Read-only paints the fixed tint 255,251,223 and installs a context menu with no items.
      Assert.Equal(Color.FromArgb(255, 251, 223), combo.BackColor)
      Assert.Empty(combo.ContextMenu.MenuItems)
      ' Setting True a second time must leave the saved colour alone, or turning it off would
      ' bring back the tint instead of LightBlue.
      combo.ReadOnly = True
      combo.ReadOnly = False
      Assert.Equal(Color.LightBlue, combo.BackColor)
      ' Turning read-only off removes the menu altogether.
      Assert.Null(combo.ContextMenu)
    End Using
  End Sub

  <Fact>
  Public Sub ReadOnlySwallowsEditingKeysAndTypedCharacters()
    Using combo As New Combo()
      Assert.False(combo.Down(Keys.F4))
      Assert.False(combo.Press("a"c))
      combo.ReadOnly = True
      ' When read-only, each listed key is handled: opening the list, deleting, moving the
      ' selection and Shift+Insert. Tab still passes through so focus can leave the control.
      Assert.True({Keys.F4, Keys.Delete, Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown, Keys.Shift Or Keys.Insert}.All(Function(k) combo.Down(k)))
      Assert.False(combo.Down(Keys.Tab))
      Assert.True(combo.Press("a"c))
      Assert.False(combo.Press(ControlChars.Tab))
      ' Backspace and Ctrl+V pass KeyDown but swallow the one character that follows.
      For Each key In {Keys.Back, Keys.Control Or Keys.V}
        Assert.False(combo.Down(key))
        Assert.True(combo.Press(ControlChars.Back))
        ' Only one character is swallowed: a second Backspace press passes through.
        Assert.False(combo.Press(ControlChars.Back))
      Next
    End Using
  End Sub

  <Fact>
  Public Sub TextAlignPlacesOwnerDrawnTextLeftCentreOrRight()
    Using combo As New Combo With {.DrawMode = DrawMode.OwnerDrawFixed}
      combo.Items.Add("WWW")
      Dim left = combo.Ink(0)
      combo.TextAlign = HorizontalAlignment.Center
      Dim centre = combo.Ink(0)
      combo.TextAlign = HorizontalAlignment.Right
      Dim right = combo.Ink(0)
      ' Left text starts near column 0. Centred text has its first and last ink columns summing to
      ' about 200, so its midpoint is near the middle of the 200-pixel strip. Right-aligned text
      ' ends past column 190.
      Assert.True(left(0) < 5)
      Assert.InRange(centre(0) + centre(1), 200 - 8, 200 + 8)
      Assert.True(right(1) > 190)
      combo.Items.Clear()
      ' With a data source, the drawn text comes from DisplayMember, and index 1 ("a") is still
      ' drawn right-aligned.
      combo.DataSource = Source()
      combo.DisplayMember = "name"
      Assert.True(combo.Ink(1)(1) > 190)
    End Using
  End Sub

  <Fact>
  Public Sub TabOrderJoinsTheTabIndexesBelowTheForm()
    Using frm As New Form(), panel As New Panel With {.TabIndex = 2}, combo As New Combo With {.TabIndex = 5}
      ' With no parent the order is just the control's own TabIndex in three digits. Each
      ' container's index is then prefixed, and the form adds nothing.
      Assert.Equal("005", combo.TabOrder)
      panel.Controls.Add(combo)
      frm.Controls.Add(panel)
      Assert.Equal("002005", combo.TabOrder)
    End Using
  End Sub
End Class
