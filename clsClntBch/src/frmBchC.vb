' Renumbers a branch. frmBchC takes the current number from txtOldBranch and the new one from
' txtBranch. On OK it checks that the new number is a whole number, differs from the old one and
' is not already in clntBranch, then rewrites bchID in many tables inside one OleDb transaction.
' All database work uses the shared connection clsBch.dbCon, which the form expects to be open and
' which it closes and releases when the form closes. clsBch.boIsChgd is set to True only after
' that transaction commits.
Imports System.Data.OleDb

Public Class frmBchC
    ''' <summary>
    ''' Runs however the form closes, whether through Cancel, after a successful change or from the
    ''' window frame. It closes and disposes the shared clsBch.dbCon and sets it to Nothing, so any
    ''' later code that uses that field must first assign a new connection to it.
    ''' </summary>
    Private Sub frmBchC_FormClosed(sender As Object, e As FormClosedEventArgs) _
    Handles Me.FormClosed

        If clsBch.dbCon.State = ConnectionState.Open Then clsBch.dbCon.Close()
        clsBch.dbCon.Dispose()
        clsBch.dbCon = Nothing
        Dispose(True)

    End Sub

    ''' <summary>
    ''' Closing here also fires frmBchC_FormClosed, so cancelling releases the shared connection
    ''' too, and no table is touched.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) _
    Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim myReader As OleDbDataReader
        Dim myCommand As OleDbCommand = New OleDbCommand()
        ' Starts as Nothing so that the Catch block can tell whether BeginTransaction ever
        ' succeeded before it tries a rollback.
        Dim myTrans As OleDbTransaction = Nothing

        ' Val returns 0 for blank, "0" or text that does not start with a digit, and 0 compares
        ' equal to Nothing, so all of these count as not entered. So does text that is not a whole
        ' Integer, such as "1 2" or a number too large, which CInt below could not convert.
        If Val(Me.txtBranch.Text) = Nothing OrElse Not Integer.TryParse(Me.txtBranch.Text, Nothing) Then
            MessageBox.Show("Enter the branch number then try again!", "Update Error", _
              MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtBranch.Focus()
            Exit Sub
        End If

        ' The two numbers are compared as numbers, not as text. For example "007" and "7" both
        ' give 7, so that entry is rejected as unchanged.
        If Val(Me.txtBranch.Text) = Val(Me.txtOldBranch.Text) Then
            MessageBox.Show("Enter new branch number then try again!", "Update Error", _
              MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtBranch.Focus()
            Exit Sub
        End If

        ' CInt cannot fail here because Integer.TryParse already accepted the text. This query
        ' only reads clntBranch, to see whether any branch already uses the new number.
        myCommand.CommandText = "SELECT bchID FROM clntBranch WHERE bchID = " & CInt(Me.txtBranch.Text)
        myCommand.CommandType = CommandType.Text
        myCommand.Connection = clsBch.dbCon
        myReader = myCommand.ExecuteReader()

        ' Works as an If, not a loop. The first row found means the number is taken, so the body
        ' closes the reader and exits the sub, and the body never runs more than once. Closing the
        ' reader first frees the shared connection for later commands.
        Do While (myReader.Read())
            'Clean up
            myCommand.Dispose()
            myReader.Close()

            MessageBox.Show("The branch number has been used for another branch, try again", "Update Error", _
              MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtBranch.Focus()
            Exit Sub
        Loop

        'Clean up
        myCommand.Dispose()
        myReader.Close()
        myCommand = Nothing
        myReader = Nothing

        ' The default button is No (Button2), so pressing Enter cancels. Any answer other than Yes
        ' leaves every table unchanged.
        If MessageBox.Show("Are you sure you want to change the current branch number?", "Continue?", _
        MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then _
            Exit Sub

        ' The UPDATEs run in one transaction. If one throws, it is rolled back, every table keeps
        ' the old number, and the dialog stays open.
        Try 'to change branch number
            ' Needs clsBch.dbCon to be open. If this call throws, myTrans stays Nothing and the
            ' Catch block skips the rollback.
            myTrans = clsBch.dbCon.BeginTransaction()
            ' Each UPDATE moves rows from the old number to the new one. For old 3 and new 5, this
            ' runs "UPDATE Expenses SET bchID = 5 WHERE bchID = 3". A table with no matching rows
            ' just changes zero rows and raises no error.
            myCommand = New OleDbCommand() With {.Connection = clsBch.dbCon, .Transaction = myTrans,
                .CommandText = "UPDATE Expenses" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)}
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            ' The Transaction property is set again before each statement. OleDb refuses to run a
            ' command on a connection with a pending local transaction unless the command is
            ' enlisted in that transaction.
            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE Assets" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE Income" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE Employees" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE empETP" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE Payroll" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE payothers" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE BasHist" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE BasSet" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE BSheet" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE bsAsset" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE bsItems" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE PLItems" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE PLState" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE FinStock" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE FuelRec" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE InvCredits" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE Invoice" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE Journals" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE ProdDmg" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE ProdLocation" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE ProdTrans" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            ' ProdTrans has a second branch column, bchID2, so it gets its own statement. A row
            ' whose bchID and bchID2 both hold the old number is changed by both UPDATEs.
            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE ProdTrans" & _
                    " SET bchID2 = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID2 = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE rcJobBill" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE rcJobInv" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE rcJobPay" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE rcJobTrans" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE supBills" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE supCredits" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            myCommand.CommandText = "UPDATE tSheet" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text) & _
                    " WHERE bchID = " & CInt(Me.txtOldBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()

            'Company
            myCommand.Connection = clsBch.dbCon : myCommand.Transaction = myTrans
            ' This statement has no WHERE clause, so every Company row gets the new number,
            ' whatever bchID it held before.
            myCommand.CommandText = "UPDATE Company" & _
                    " SET bchID = " & CInt(Me.txtBranch.Text)
            myCommand.ExecuteNonQuery()
            'Clean up
            myCommand.Dispose()
            ' Reached only if every UPDATE above succeeded. Until this point none of the changes
            ' are permanent.
            myTrans.Commit()

            MessageBox.Show("Successfully changed", "Successful", _
            MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Set only on this success path, after the commit, so the flag is True only when the
            ' renumbering has really been saved.
            clsBch.boIsChgd = True
            Me.Close()

        Catch ex As Exception
            ' Undoes all UPDATEs run so far, so no table is left holding a mix of old and new
            ' numbers. The message then shows the error and the dialog stays open for another try.
            If myTrans IsNot Nothing Then myTrans.Rollback()
            MessageBox.Show(ex.Message, "Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub txtBranch_KeyPress(sender As Object, e As KeyPressEventArgs) _
    Handles txtBranch.KeyPress

        ' Character code 8 is Backspace, so it is always allowed through. Digits (48 to 57) and
        ' space (32) are also allowed, and setting Handled drops every other key. Text pasted into
        ' the box is not filtered here; btnOK_Click checks the value again before using it.
        If (Asc(e.KeyChar) <> 8) Then
            If (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) AndAlso _
            Asc(e.KeyChar) <> 32 Then e.Handled = True
        End If

    End Sub

    Private Sub txtBranch_GotFocus(sender As Object, e As EventArgs) _
    Handles txtBranch.GotFocus

        Me.txtBranch.Focus()

    End Sub

End Class
