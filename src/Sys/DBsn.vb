Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Ralmerio.Win.Forms

Namespace Sys
    Public Class DBsn
        ''' <summary>
        ''' Private so the class cannot be instantiated; every member is Shared and called through
        ''' the class name.
        ''' </summary>
        Private Sub New()

        End Sub
        ''' <summary>
        ''' Runs the statements in sqlArray on one connection inside one transaction, so either all
        ''' of them take effect or none do. Returns True only after a commit. Any failure shows an
        ''' error box and returns False, so callers check the result rather than catch an exception.
        ''' msg controls only the success notice.
        ''' </summary>
        Overloads Shared Function DataUpdate( _
            ByVal cnString As String, _
            ByVal sqlArray As ArrayList, _
            Optional ByVal msg As Boolean = True _
        ) As Boolean

            Dim cn As New OleDbConnection()
            cn.ConnectionString = cnString
            Dim cm As New OleDbCommand()
            Dim trn As OleDbTransaction
            Try
                cn.Open()
                ' Opening the connection and starting the transaction share one Try. If either
                ' fails, trn is never assigned, so this path disposes what exists and returns
                ' before the later Finally, which would use trn.
                trn = cn.BeginTransaction()
            Catch ex As Exception
                MessageBoxCust.Show( _
                    "接続に失敗しました。", _
                    "接続エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error _
                )
                cn.Close()
                cn.Dispose()
                cm.Dispose()
                Return False
            End Try
            cm.Connection = cn
            cm.Transaction = trn

            Try
                Dim sql As String
                ' Statements run in list order. Nothing or empty entries are skipped, so a list
                ' made only of placeholders, or an empty list, still commits and returns True.
                For Each sql In sqlArray
                    If Not String.IsNullOrEmpty(sql) Then
                        cm.CommandText = sql
                        cm.ExecuteNonQuery()
                    End If
                Next
                cm.Transaction.Commit()
            Catch ex As Exception
                ' Rollback undoes the statements already run in this batch, and the message from
                ' the failing statement is appended to the error text.
                cm.Transaction.Rollback()
                MessageBoxCust.Show( _
                    "更新処理に失敗しました。" _
                    & "ロールバックが実行されます。" + Environment.NewLine + Environment.NewLine _
                    & ex.Message, _
                    "更新失敗", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error _
                )
                Return False
            Finally
                ' Finally runs both after a commit and after the Return False in Catch, so the
                ' connection, command and transaction are released on either outcome.
                cn.Close()
                cn.Dispose()
                cm.Dispose()
                trn.Dispose()
            End Try

            ' Reached only after a successful commit.
            If msg Then
                MessageBoxCust.Show( _
                    "更新が完了しました。", _
                    "更新成功", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information _
                )
            End If
            Return True
        End Function

        ''' <summary>
        ''' 指定したデータテーブルのレコード状態をカウント
        ''' </summary>
        ''' <param name="dt">データテーブル</param>
        Shared Function DRowState(ByVal dt As DataTable) As Integer()
            ' Slots 0 to 3 count Added, Modified, Deleted and Unchanged rows. Detached rows match
            ' no branch and are not counted. Example: 2 new rows, 1 edited row and 5 untouched
            ' rows give {2, 1, 0, 5}.
            Dim result(3) As Integer
            For Each dr As DataRow In dt.Rows
                ' EndEdit ends any pending BeginEdit, so a row in the middle of an edit is counted
                ' as Modified rather than by its pre-edit state.
                dr.EndEdit()
                If dr.RowState = DataRowState.Added Then
                    result(0) += 1
                ElseIf dr.RowState = DataRowState.Modified Then
                    result(1) += 1
                ElseIf dr.RowState = DataRowState.Deleted Then
                    result(2) += 1
                ElseIf dr.RowState = DataRowState.Unchanged Then
                    result(3) += 1
                End If
            Next
            Return result
        End Function

    End Class
End Namespace
