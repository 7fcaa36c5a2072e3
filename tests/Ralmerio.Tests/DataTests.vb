Imports Ralmerio.Sys.Data

Public Class DataTests
  <Fact>
  Public Sub DRowStateCountsAddedModifiedDeletedAndUnchanged()
    Dim table As New DataTable()
    table.Columns.Add("a")
    For i = 1 To 5
      table.Rows.Add(i)
    Next
    ' AcceptChanges makes all five rows Unchanged, so the later edits show up as Modified, Deleted
    ' and Added.
    table.AcceptChanges()
    table.Rows(0)("a") = "changed"
    table.Rows(1).Delete()
    table.Rows.Add("new")
    ' A row still in an edit counts by the state that ending the edit gives it.
    table.Rows(2).BeginEdit()
    table.Rows(2)("a") = "editing"
    ' The counts come in the order added, modified, deleted, unchanged. That is 1 added ("new"), 2
    ' modified (row 0 and the row in an edit), 1 deleted (row 1) and 2 unchanged (rows 3 and 4).
    Assert.Equal({1, 2, 1, 2}, DBsn.DRowState(table))
  End Sub

  <Fact>
  Public Sub DataTableCustReadsCellsAsDecimalOrInteger()
    Dim table As New DataTable_Cust("t")
    table.Columns.Add("n")
    table.Rows.Add("2.5")
    table.Rows.Add("abc")
    table.Rows.Add(DBNull.Value)
    table.Rows.Add("7")
    ' Text that parses reads as a Decimal, while text that does not parse and DBNull read as 0.
    Assert.Equal(2.5D, table(0, 0))
    Assert.Equal(2.5D, table(0, "n"))
    Assert.Equal(0D, table(1, "n"))
    Assert.Equal(0D, table(2, 0))
    Assert.Equal(7, table.CellInt(3, 0))
    Assert.Equal(7, table.CellInt(3, "n"))
    ' CellInt gives 0 for "2.5" rather than truncating it to 2.
    Assert.Equal(0, table.CellInt(0, "n"))
    ' A row index past the end throws instead of reading as 0.
    Assert.Throws(Of IndexOutOfRangeException)(Function() table(9, 0))
  End Sub
End Class
