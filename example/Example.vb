''' <summary>
''' A short program that uses the library: a form with a checked text box, a bound combo box and
''' a numbered grid, and the error dialog for exceptions the form does not handle.
''' </summary>
Module Example
  Sub Main()
    AddHandler Application.ThreadException, Sub(s, e) MessageBoxError.Show("Example", e.Exception.ToString(), e.Exception)

    Dim table As New DataTable()
    table.Columns.Add("id")
    table.Columns.Add("name")
    table.Columns.Add("kana")
    table.Rows.Add("1", "東京", "とうきょう")
    table.Rows.Add("2", "大阪", "おおさか")
    table.Rows.Add("3", "名古屋", "なごや")

    Dim score As New TextBox_Cust With {.Location = New Point(10, 10)}
    AddHandler score.Leave, Sub() Check.CheckValueScope(score, "0", "100")
    Dim city As New ComboBox_Cust With {.Location = New Point(10, 40), .DataSource = table,
                                        .DisplayMember = "name", .ValueMember = "id", .ValueMember2 = "kana"}
    Dim kana As New Label With {.Location = New Point(140, 44), .AutoSize = True}
    AddHandler city.SelectionChangeCommitted, Sub() kana.Text = CStr(city.SelectedValue2)
    Dim grid As New DataGridView_Cust With {.Location = New Point(10, 70), .Size = New Size(360, 200),
                                            .DataSource = table, .ShowRowNumber = True, .NotDeleteRowCount = 1}

    Dim frm As New Form_Cust With {.Text = "Ralmerio", .Size = New Size(400, 320), .FormMinWidth = True, .FormMinHeight = True}
    frm.Controls.AddRange({score, city, kana, grid})
    Application.Run(frm)
  End Sub
End Module
