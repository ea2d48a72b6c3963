''' <summary>
''' Lets the user replace a branch number with a new one and rewrite that number across the
''' database. btnOK checks the new number in txtBranch against the old one in txtOldBranch and looks
''' it up in clntBranch so a number already in use is refused. After a Yes confirmation it rewrites
''' bchID from old to new in many tables inside one transaction on dbCon. dbCon must already be open
''' when OK is clicked, and this form closes and releases it when the form closes. On success
''' boIsChgd is set and the form closes; on failure the work is rolled back and the form stays open.
''' </summary>
Public Class frmBchSec

    Private Sub frmBchSec_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The state check means a connection that is already closed is not closed again.
        ' Afterwards dbCon is set to Nothing, so any later use of it finds no connection.
        If dbCon.State = ConnectionState.Open Then dbCon.Close()
        dbCon.Dispose() : dbCon = Nothing : Dispose(True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing raises FormClosed, which releases dbCon; nothing is written to the database.
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Reader As OleDb.OleDbDataReader
        Dim dbCommand As OleDb.OleDbCommand
        ' Starts as Nothing so the Catch block can tell whether BeginTransaction ever succeeded.
        Dim dbTrans As OleDb.OleDbTransaction = Nothing

        ' Val gives 0 for an empty, blank or non-numeric entry, and 0 compares equal to Nothing,
        ' so "", "  " and "0" all stop here, and so does text that is not a whole Integer, such as
        ' "1 2" or a number too large, which CInt below could not convert.
        If Val(txtBranch.Text) = Nothing OrElse Not Integer.TryParse(txtBranch.Text, Nothing) Then
            ' Focus goes back to the box so the user can correct the entry straight away.
            MessageBox.Show("Enter the branch number then try again!", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Hand) : txtBranch.Focus()
            Exit Sub
        End If
        ' The comparison is numeric, so "05" against an old value of "5" gives 5 = 5 and is
        ' refused as the same number.
        If Val(txtBranch.Text) = Val(txtOldBranch.Text) Then
            MessageBox.Show("Enter new branch number then try again!", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Hand) : txtBranch.Focus()
            Exit Sub
        End If

        dbCommand = New OleDb.OleDbCommand
        ' The text has already passed Integer.TryParse, so CInt converts it without failing. The
        ' query returns a row only if some branch already has that bchID.
        dbCommand.CommandText = "SELECT bchID FROM clntBranch WHERE bchID = " & CInt(txtBranch.Text)
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = dbCon
        Reader = dbCommand.ExecuteReader
        ' The loop acts as an If: a first row means the number is taken. The reader and command
        ' are released before leaving, and nothing is changed.
        While Reader.Read
            dbCommand.Dispose() : Reader.Close()
            MessageBox.Show("The branch number has been used for another branch, try again", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Hand) : txtBranch.Focus()
            Exit Sub
        End While
        ' The reader has to be closed before the UPDATEs, because a connection with an open
        ' DataReader cannot run other commands.
        dbCommand.Dispose() : Reader.Close() : dbCommand = Nothing : Reader = Nothing

        ' Button2 is the default, so pressing Enter answers No. No leaves every table unchanged
        ' and the form open.
        If MessageBox.Show("Are you sure you want to change the current branch number?", "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' The UPDATEs run in one transaction; if one throws, it is rolled back and every table
            ' keeps the old number.
            Try
                ' Every command run while this transaction is pending has to carry it in its
                ' Transaction property. The With block sets that property for the first UPDATE.
                dbTrans = dbCon.BeginTransaction()
                dbCommand = New OleDb.OleDbCommand With {.Connection = dbCon, .Transaction = dbTrans}
                ' With an old number of 3 and a new one of 7, this runs "UPDATE Expenses SET bchID
                ' = 7 WHERE bchID = 3". Only rows holding 3 change, and a table with no such rows
                ' is left as it is.
                dbCommand.CommandText = "UPDATE Expenses SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                ' Each following statement sets Connection and Transaction again on the same
                ' command object before replacing its text. That keeps every UPDATE inside
                ' dbTrans.
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Assets SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Income SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Employees SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE empETP SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Payroll SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE payothers SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE BasHist SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE BasSet SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE BSheet SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE bsAsset SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE bsItems SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE PLItems SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE PLState SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE FinStock SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE FuelRec SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE InvCredits SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Invoice SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Journals SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE rcJobBill SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE rcJobInv SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE rcJobPay SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE rcJobTrans SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE supBills SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE supCredits SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose()
                dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE tSheet SET bchID = " & CInt(txtBranch.Text) & " WHERE bchID = " & CInt(txtOldBranch.Text)
                ' The Company statement has no WHERE clause, so every Company row gets the new
                ' number whatever its current value.
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose() : dbCommand.Connection = dbCon : dbCommand.Transaction = dbTrans : dbCommand.CommandText = "UPDATE Company SET bchID = " & CInt(txtBranch.Text)
                ' Commit is reached only after every UPDATE has run. An exception in any of them
                ' jumps to the Catch, so commit is skipped.
                dbCommand.ExecuteNonQuery() : dbCommand.Dispose() : dbTrans.Commit()

                ' boIsChgd is set only after a successful commit. Me.Close then triggers
                ' FormClosed, which closes and releases dbCon.
                MessageBox.Show("Branch number has been changed successfully", "Successful", MessageBoxButtons.OK, MessageBoxIcon.Information) : boIsChgd = True 'continue changes
                Me.Close()

            Catch ex As Exception
                ' dbTrans is still Nothing if BeginTransaction itself threw, so there is nothing
                ' to roll back. The form stays open with the entered number so the user can try
                ' again or cancel.
                If dbTrans IsNot Nothing Then dbTrans.Rollback()
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End If
    End Sub

    Private Sub txtBranch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBranch.KeyPress
        ' Backspace (8) always passes, so the user can delete characters. Any other key has to be
        ' a digit from 48 to 57 or a space (32), or Handled is set and the character is dropped. A
        ' space can still be typed, and the TryParse check in btnOK then refuses entries such as
        ' "1 2".
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                If Asc(e.KeyChar) <> 32 Then e.Handled = True
            End If
        End If
    End Sub

    Private Sub txtBranch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBranch.GotFocus
        txtBranch.Focus()
    End Sub

End Class
