' Lists guards whose primary licence (grdLics.licID = 1) is due for a check, verifies the ticked
' ones against an online security register, and writes the results to Employees and grdLics
' through the shared connection clsLcCk.dbCon. Load reads the API key, encoded client key, cached
' bearer token, its expiry and the re-check interval from Settings into labels, and the web
' methods later read those labels as credentials. The verify button first renews the token if it
' has expired. It then uses a GET verify call when one row is ticked and a POST multi-search
' otherwise, storing a status code in column 9 that drives the colStat icon. The OK button instead
' saves manually entered check dates for rows not verified online.
Option Explicit On
Imports System.Data.OleDb
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.IO
Imports System.Data

Public Class frmLicChk
    ''' <summary>
    ''' Shared by Load and both grid fill methods; each sets the command text again before
    ''' executing, and each closes the reader before the next query runs on the same connection.
    ''' </summary>
    Dim objDataReader As OleDbDataReader
    Dim cmdReader As New OleDbCommand
    ''' <summary>
    ''' intCounter is the loop index for the grid fill, tick, verify and OK methods. intWks is the
    ''' re-check interval in days once Load has multiplied it by 7. intRecs first counts ticked rows
    ''' in btnValid_Click and is later reused as an index into dgTemp and the invalid-number array.
    ''' </summary>
    Dim intCounter, intWks, intRecs As Integer
    Dim boFound As Boolean
    ''' <summary>
    ''' Working copy of a typed date while slashes are inserted in dgItems_CellValidated.
    ''' </summary>
    Dim strTempDate As String
    ''' <summary>
    ''' Outcome of the latest web call: "Success" when a response was read, otherwise the exception
    ''' message or "Error". Callers read it after a Nothing result to choose the error text.
    ''' </summary>
    Dim strResMsg As String
    ''' <summary>
    ''' Blank 1x1 image shown in colStat for rows whose status code is not 1, 2 or 5, so that image
    ''' cell always has a value to draw.
    ''' </summary>
    Dim oBM As New Bitmap(1, 1)
    ''' <summary>
    ''' Request body for the multi-licence search; JavaScriptSerializer uses these field names as
    ''' the JSON property names, so renaming a field changes what the service receives.
    ''' </summary>
    Private Structure licnums
        Public licencenumber As String
        Public licencetype As String
        Public returncurrentlicenceonly As String
        Public returnchangessince As String
    End Structure
    ''' <summary>
    ''' Closes and disposes the shared connection and sets clsLcCk.dbCon to Nothing, so anything
    ''' using that field afterwards must create a new connection first.
    ''' </summary>
    Private Sub frmLicChk_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        cmdReader = Nothing
        objDataReader = Nothing
        oBM.Dispose()
        If clsLcCk.dbCon.State = ConnectionState.Open Then clsLcCk.dbCon.Close()
        clsLcCk.dbCon.Dispose()
        clsLcCk.dbCon = Nothing
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' The labels are cleared first so that, if Settings returns no row, the key labels stay empty
    ''' and btnValid_Click reports missing settings. If several rows come back, the last one's
    ''' values win.
    ''' </summary>
    Private Sub frmLicChk_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblApiKey.Text = "" : lblAuth.Text = "" : lblEncKey.Text = ""
        cmdReader.CommandText = "SELECT licChk,apiKey,encKey,encAuth,encExp FROM Settings WHERE ProgSet = 'system'"
        cmdReader.CommandType = CommandType.Text
        cmdReader.Connection = clsLcCk.dbCon
        objDataReader = cmdReader.ExecuteReader
        While objDataReader.Read
            ' licChk is the interval in weeks; the later multiply by 7 turns it into days, e.g. 4
            ' becomes 28. With no Settings row it stays 0.
            intWks = objDataReader("licChk")
            lblApiKey.Text = objDataReader("apiKey").ToString
            lblEncKey.Text = objDataReader("encKey").ToString
            lblAuth.Text = objDataReader("encAuth").ToString
            ' Once the stored encExp is reached the token counts as expired; lblAuthOK "N" makes
            ' btnValid_Click fetch a new one before any licence call.
            If Now() > CDate(objDataReader("encExp")) Then lblAuthOK.Text = "N" Else lblAuthOK.Text = "Y"
        End While
        cmdReader.Dispose()
        objDataReader.Close()
        ' Any selection event raised by this assignment is ignored because lblLoad is not yet "Y";
        ' getRecs is called directly below instead.
        cmbState.Text = "All Guards"
        intWks = intWks * 7
        getRecs()
        ' lblLoad serves as the loaded flag read by cmbState_SelectedIndexChanged.
        lblLoad.Text = "Y"
    End Sub

    Private Sub cmbState_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbState.SelectedIndexChanged
        If lblLoad.Text = "Y" Then
            ' The state filter and the "show all" checkbox reload through the same choice between
            ' getAllRecs and getRecs, so each keeps the other's setting.
            If chkAll.CheckState = CheckState.Checked Then getAllRecs() Else getRecs()
        End If
    End Sub
    ''' <summary>
    ''' Fills dgItems with only the guards due for a check: never checked, or last checked at least
    ''' intWks days ago. "NSW Guards" adds a State filter, and any other combo text lists every
    ''' state.
    ''' </summary>
    Private Sub getRecs()
        dgItems.Rows.Clear()
        If cmbState.Text = "NSW Guards" Then
            cmdReader.CommandText = "SELECT Employees.EmployeeID, Employees.GFName,Employees.GLName,Employees.isSLChkd,Employees.SLchkDate, grdLics.licNo, grdLics.licExp FROM Employees, grdLics WHERE Employees.EmployeeID = grdLics.licGuardID AND Employees.IsHide = False AND Employees.State = 'NSW' AND grdLics.licID = 1 ORDER BY Employees.GFName,Employees.GLName"
        Else
            cmdReader.CommandText = "SELECT Employees.EmployeeID, Employees.GFName,Employees.GLName,Employees.isSLChkd,Employees.SLchkDate, grdLics.licNo, grdLics.licExp FROM Employees, grdLics WHERE Employees.EmployeeID = grdLics.licGuardID AND Employees.IsHide = False AND grdLics.licID = 1 ORDER BY Employees.GFName,Employees.GLName"
        End If
        cmdReader.CommandType = CommandType.Text
        cmdReader.Connection = clsLcCk.dbCon
        objDataReader = cmdReader.ExecuteReader
        intCounter = 0
        While objDataReader.Read
            ' With intWks = 28, a guard whose SLchkDate is 28 or more days before today is listed;
            ' one checked 27 days ago is not.
            If CBool(objDataReader("isSLChkd")) Then
                If CDate(objDataReader("SLchkDate")) <= Now.Date.AddDays(-intWks) Then
                    ' Row layout used throughout: 0 select tick, 1 full name, 2 EmployeeID, 3
                    ' licence number, 4 expiry as dd/MM/yyyy, 5 checked tick, 6 check date text, 7
                    ' status text, 8 status image, 9 status code starting at 0.
                    dgItems.Rows.Add(0, objDataReader("GFName").ToString & " " & objDataReader("GLName").ToString, objDataReader("EmployeeID").ToString, objDataReader("licNo").ToString, Format(objDataReader("licExp"), "dd/MM/yyyy"), False, "", "", Nothing, 0)
                    intCounter += 1
                End If
            Else
                ' Guards never checked are listed whatever the interval.
                dgItems.Rows.Add(0, objDataReader("GFName").ToString & " " & objDataReader("GLName").ToString, objDataReader("EmployeeID").ToString, objDataReader("licNo").ToString, Format(objDataReader("licExp"), "dd/MM/yyyy"), False, "", "", Nothing, 0)
                intCounter += 1
            End If
        End While
        objDataReader.Close()
        cmdReader.Dispose()
        dgItems.ClearSelection()
    End Sub
    ''' <summary>
    ''' Runs the same queries as getRecs but adds every non-hidden guard with a primary licence,
    ''' ignoring the last check date.
    ''' </summary>
    Private Sub getAllRecs()
        dgItems.Rows.Clear()
        If cmbState.Text = "NSW Guards" Then
            cmdReader.CommandText = "SELECT Employees.EmployeeID, Employees.GFName,Employees.GLName,Employees.isSLChkd,Employees.SLchkDate, grdLics.licNo, grdLics.licExp FROM Employees, grdLics WHERE Employees.EmployeeID = grdLics.licGuardID AND Employees.IsHide = False AND Employees.State = 'NSW' AND grdLics.licID = 1 ORDER BY Employees.GFName,Employees.GLName"
        Else
            cmdReader.CommandText = "SELECT Employees.EmployeeID, Employees.GFName,Employees.GLName,Employees.isSLChkd,Employees.SLchkDate, grdLics.licNo, grdLics.licExp FROM Employees, grdLics WHERE Employees.EmployeeID = grdLics.licGuardID AND Employees.IsHide = False AND grdLics.licID = 1 ORDER BY Employees.GFName,Employees.GLName"
        End If
        cmdReader.CommandType = CommandType.Text
        cmdReader.Connection = clsLcCk.dbCon
        objDataReader = cmdReader.ExecuteReader
        intCounter = 0
        While objDataReader.Read
            dgItems.Rows.Add(0, objDataReader("GFName").ToString & " " & objDataReader("GLName").ToString, objDataReader("EmployeeID").ToString, objDataReader("licNo").ToString, Format(objDataReader("licExp"), "dd/MM/yyyy"), False, "", "", Nothing, 0)
            intCounter += 1
        End While
        objDataReader.Close()
        cmdReader.Dispose()
        dgItems.ClearSelection()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each time a cell is left, the grid goes back to starting an edit on a keystroke.
    ''' </summary>
    Private Sub dgItems_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgItems.CellLeave
        dgItems.EditMode = DataGridViewEditMode.EditOnKeystroke
    End Sub

    ''' <summary>
    ''' Handles both validation and end of edit. Ticking hdrChecked puts today's date in column 6
    ''' only if that cell is empty, so a typed date is kept, and unticking clears it. In hdrNDate, a
    ''' value of exactly 6 or 8 characters gets slashes inserted and is kept only if the result
    ''' parses as a date.
    ''' </summary>
    Private Sub dgItems_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgItems.CellValidated, dgItems.CellEndEdit
        Try
            If dgItems.Columns(e.ColumnIndex).Name = "hdrChecked" Then
                ' FormattedValue of a checkbox cell is its Boolean tick state.
                If dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue Then
                    If Len(CStr(dgItems.Rows(e.RowIndex).Cells(6).Value)) = 0 Then dgItems.Rows(e.RowIndex).Cells(6).Value = (Format(Today.Date, "dd/MM/yyyy"))
                Else
                    dgItems.Rows(e.RowIndex).Cells(6).Value = ""
                End If
            ElseIf dgItems.Columns(e.ColumnIndex).Name = "hdrNDate" Then
                If dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing Then
                    If dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Length = 6 Or dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Length = 8 Then
                        strTempDate = dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                        If strTempDate.Length = 6 Then
                            ' Six digits ddMMyy become dd/MM/20yy: Insert(2) gives dd/MMyy, then
                            ' Insert(5) puts "/20" before the two-digit year.
                            strTempDate = strTempDate.Insert(2, "/").Insert(5, "/20")
                        Else
                            ' Eight digits ddMMyyyy become dd/MM/yyyy with the same two insert
                            ' positions.
                            strTempDate = strTempDate.Insert(2, "/").Insert(5, "/")
                        End If

                        'Here we check it's a valid date
                        If IsDate(strTempDate) Then
                            'If so, put the inserted "/" characters into the textbox
                            dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = strTempDate
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The editing control is reused between cells, so a handler is removed before it is added,
    ''' which stops one key press running the same filter twice. Column 6 gets the digit-only
    ''' filter.
    ''' </summary>
    Private Sub dgItems_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgItems.EditingControlShowing
        If dgItems.CurrentCellAddress.X = 6 Then
            RemoveHandler e.Control.KeyPress, AddressOf txtAll_KeyPress
            RemoveHandler e.Control.KeyPress, AddressOf txtNum_KeyPress
            AddHandler e.Control.KeyPress, AddressOf txtNum_KeyPress
        Else
            RemoveHandler e.Control.KeyPress, AddressOf txtNum_KeyPress
            AddHandler e.Control.KeyPress, AddressOf txtAll_KeyPress
        End If
    End Sub
    Private Sub txtAll_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = False
    End Sub
    Private Sub txtNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Backspace (code 8) always passes. Any other key outside '0' to '9' (codes 48 to 57) is
        ' swallowed, so only digits reach the cell, matching the 6 or 8 digit forms handled on
        ' validation.
        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Strips the slashes when a date cell is entered so the user edits raw digits, which
    ''' dgItems_CellValidated turns back into a slashed date.
    ''' </summary>
    Private Sub dgItems_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgItems.CellEnter
        If dgItems.Columns(e.ColumnIndex).Name = "hdrNDate" Then
            If dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing Then dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = dgItems.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString.Replace("/", "")
        End If
    End Sub
    ''' <summary>
    ''' The empty handler keeps the grid from showing its default dialog when a cell value cannot be
    ''' converted.
    ''' </summary>
    Private Sub dgItems_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgItems.DataError
    End Sub
    ''' <summary>
    ''' Maps the status code in column 9 to the colStat image: 1 connected, 2 warning, 5 not found,
    ''' anything else the blank bitmap. Val reads empty or non-numeric text as 0.
    ''' </summary>
    Private Sub dgItems_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgItems.CellFormatting
        Dim s As Double
        If e.RowIndex >= 0 Then
            If dgItems.Columns(e.ColumnIndex).Name = "colStat" Then
                s = Val(dgItems.Rows(e.RowIndex).Cells(9).Value)
                If s = 1 Then
                    e.Value = My.Resources.connected
                ElseIf s = 2 Then
                    e.Value = My.Resources.warnme
                ElseIf s = 5 Then
                    e.Value = My.Resources.notFound
                Else
                    e.Value = oBM
                End If
            End If
        End If
    End Sub
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        If chkAll.CheckState = CheckState.Checked Then getAllRecs() Else getRecs()
    End Sub

    ''' <summary>
    ''' Ticks only rows whose status code is still 0, so rows that already have a result this
    ''' session are not selected again.
    ''' </summary>
    Private Sub lkbchkAll_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lkbchkAll.LinkClicked
        For intCounter = 0 To dgItems.RowCount - 1
            'This is the checbox
            If Val(dgItems.Rows(intCounter).Cells(9).Value) = 0 Then dgItems.Rows(intCounter).Cells(0).Value = True
        Next
    End Sub

    ''' <summary>
    ''' Unticks every row, including rows that already have a result.
    ''' </summary>
    Private Sub lkbClear_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lkbClear.LinkClicked
        For intCounter = 0 To dgItems.RowCount - 1
            'This is the checbox
            dgItems.Rows(intCounter).Cells(0).Value = False
        Next
    End Sub

    ''' <summary>
    ''' Verifies the ticked rows online. Rows that already hold a status code are unticked first, so
    ''' each licence is sent at most once per load of the grid. The cached token is renewed if it
    ''' has expired. One ticked row uses chkSingleLic, and several use PostChkLic.
    ''' </summary>
    Private Sub btnValid_Click(sender As Object, e As EventArgs) Handles btnValid.Click
        'Here we need to fet the access key then process the records
        Dim objResdJSON As Object
        Dim strTokenJSON As String
        Dim aTokenKey As String

        ' Both the API key and the encoded client key must have been loaded from Settings; without
        ' them neither web call can authenticate.
        If lblApiKey.Text.Length = 0 Or lblEncKey.Text.Length = 0 Then
            MessageBox.Show("Could not find the appropriate settings to perform an auto licence check." & vbNewLine & "You must obtain the required information to perform an auto licnece check!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        If dgItems.RowCount = 0 Then Exit Sub
        intRecs = 0
        For intCounter = 0 To dgItems.RowCount - 1
            If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                ' A nonzero code means the row already has a result, so it is unticked and not
                ' counted.
                If Val(dgItems.Rows(intCounter).Cells(9).Value) > 0 Then
                    dgItems.Rows(intCounter).Cells(0).Value = False
                Else
                    intRecs += 1
                End If
            End If
        Next
        If intRecs = 0 Then
            MessageBox.Show("Select one or more guards then try again!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' No is the default button, so pressing Enter cancels.
        If MessageBox.Show("Are you sure you want to verify the selected licences now?", "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub


        Try
            Cursor = Cursors.WaitCursor
            Dim objCommand As New OleDbCommand
            'Here I need to get the update key the this needs to be saved in the database
            If lblAuthOK.Text = "N" Then
                strTokenJSON = GetAuthKey()
                If strTokenJSON IsNot Nothing Then
                    ' The token reply is read as a JSON object with access_token and status; only
                    ' a status of "approved", in any letter case, is accepted.
                    objResdJSON = New JavaScriptSerializer().Deserialize(Of Object)(strTokenJSON)
                    aTokenKey = objResdJSON("access_token")
                    If CStr(objResdJSON("status")).ToLower = "approved" Then
                        lblAuth.Text = aTokenKey
                        lblAuthOK.Text = "Y"
                        objCommand.Connection = clsLcCk.dbCon
                        objCommand.CommandText = "UPDATE Settings SET encExp = ?, encAuth = ? WHERE ProgSet = 'system'"
                        objCommand.Parameters.Clear()
                        ' The new token is stored with an expiry 12 hours ahead, written as text
                        ' through CStr, so the next Load reuses it until then.
                        objCommand.Parameters.AddWithValue("?", CStr(Now.AddHours(12)))
                        objCommand.Parameters.AddWithValue("?", lblAuth.Text)
                        objCommand.ExecuteNonQuery()
                        objCommand.Dispose()
                    Else
                        Cursor = Cursors.Arrow
                        objResdJSON = Nothing
                        MessageBox.Show("Obtaining a validation key was rejected, check your consumer and encoded keys then try again!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    objResdJSON = Nothing
                Else
                    Cursor = Cursors.Arrow
                    If strResMsg <> "Success" Then
                        MessageBox.Show("An error has occurred while attempting to obtain a validation key, try again later!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If
                    Exit Sub
                End If
            End If

            ' intRecs still holds the count of ticked, unresolved rows at this point.
            If intRecs = 1 Then
                Dim strCheck = ""
                Dim strResult As String
                'Here we just chek the one line
                For intCounter = 0 To dgItems.RowCount - 1
                    If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                        ' The first ticked row with a licence number supplies the query. If none
                        ' has one, strCheck stays empty and the request goes out with an empty
                        ' query string.
                        If CStr(dgItems.Rows(intCounter).Cells(3).Value).Length > 0 Then
                            strCheck = "licenceNumber=" & dgItems.Rows(intCounter).Cells(3).Value
                            Exit For
                        End If
                    End If
                Next
                strResult = chkSingleLic(strCheck)
                If strResult IsNot Nothing Then
                    Try
                        Dim liStatus, liNum, liExp As String
                        Dim objNew As Object
                        liStatus = "" : liNum = "" : liExp = ""
                        'Update the record
                        objNew = New JavaScriptSerializer().Deserialize(Of Object)(strResult)
                        For Each itm In objNew
                            For Each jtm In itm
                                If jtm.key = "status" Then liStatus = jtm.value
                                If jtm.key = "licenceNumber" Then liNum = jtm.value
                                If jtm.key = "expiryDate" Then liExp = jtm.value
                            Next
                        Next
                        ' An empty status means no entry came back; the Else branch then marks
                        ' every ticked row still at code 0 as Not Found.
                        If liStatus.Length > 0 Then
                            If IsDate(liExp) Then liExp = Format(CDate(liExp), "dd/MM/yyyy")
                            For intCounter = 0 To dgItems.RowCount - 1
                                If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                                    ' Only the row whose licence number equals the returned number
                                    ' is updated; any other ticked row keeps its code.
                                    If CStr(dgItems.Rows(intCounter).Cells(3).Value) = liNum Then
                                        If liStatus = "Current" Then
                                            objCommand.Connection = clsLcCk.dbCon
                                            objCommand.CommandText = "UPDATE Employees SET isSLChkd = True , SLchkDate = ? WHERE EmployeeID = ?"
                                            objCommand.Parameters.Clear()
                                            ' Dates go to the database as dd/MMM/yyyy, with the
                                            ' month as an abbreviated name, while the grid shows
                                            ' dd/MM/yyyy.
                                            objCommand.Parameters.AddWithValue("?", Format(Today.Date, "dd/MMM/yyyy"))
                                            objCommand.Parameters.AddWithValue("?", CStr(dgItems.Rows(intCounter).Cells(2).Value))
                                            objCommand.ExecuteNonQuery()
                                            objCommand.Dispose()

                                            'Add the expiry date if required
                                            If IsDate(liExp) Then
                                                ' The grdLics expiry is rewritten only when the
                                                ' register's date differs from the one shown; equal
                                                ' dates skip the update.
                                                If CDate(dgItems.Rows(intCounter).Cells(4).Value) <> CDate(liExp) Then
                                                    objCommand.Connection = clsLcCk.dbCon
                                                    objCommand.CommandText = "UPDATE grdLics SET licExp = ? WHERE licID = 1 AND licGuardID = ?"
                                                    objCommand.Parameters.Clear()
                                                    objCommand.Parameters.AddWithValue("?", Format(CDate(liExp), "dd/MMM/yyyy"))
                                                    objCommand.Parameters.AddWithValue("?", CStr(dgItems.Rows(intCounter).Cells(2).Value))
                                                    objCommand.ExecuteNonQuery()
                                                    objCommand.Dispose()
                                                End If
                                            End If
                                            ' Codes written to column 9 are 1 for a current
                                            ' licence and 5 for any other returned status, and
                                            ' colStat shows the matching icon.
                                            dgItems.Rows(intCounter).Cells(4).Value = liExp
                                            dgItems.Rows(intCounter).Cells(5).Value = True
                                            dgItems.Rows(intCounter).Cells(6).Value = Format(Today.Date, "dd/MM/yyyy")
                                            dgItems.Rows(intCounter).Cells(7).Value = liStatus
                                            dgItems.Rows(intCounter).Cells(9).Value = "1"
                                        Else
                                            dgItems.Rows(intCounter).Cells(7).Value = liStatus
                                            dgItems.Rows(intCounter).Cells(9).Value = "5"
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            For intCounter = 0 To dgItems.RowCount - 1
                                If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                                    'This is the one to check/uncheck
                                    If Val(dgItems.Rows(intCounter).Cells(9).Value) = 0 Then
                                        dgItems.Rows(intCounter).Cells(7).Value = "Not Found"
                                        dgItems.Rows(intCounter).Cells(9).Value = "5"
                                    End If
                                End If
                            Next
                        End If
                        objNew = Nothing
                        objCommand = Nothing

                        ' Refresh repaints the grid so CellFormatting picks up the new status
                        ' codes.
                        dgItems.Refresh()
                        Cursor = Cursors.Arrow
                        MessageBox.Show("licence check details have been completed succesfully", "Update Successful", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    Catch ex As Exception
                        Cursor = Cursors.Arrow
                        MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try
                Else
                    Cursor = Cursors.Arrow
                    If strResMsg <> "Success" Then
                        MessageBox.Show("Could not connect to verify the selected licences, try again later!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If
                    Exit Sub
                End If

            Else
                'Here we have multiple lic numbers to check so the code changes
                'Set up the lics to check first
                Dim strCheck As String = ""
                Dim liChkN As licnums
                Dim strTmp As String
                Dim bytRes As Byte()
                Dim strFromServer As String

                ' Licence numbers of ticked rows are joined with commas, e.g. rows holding A1 and
                ' B2 give "A1,B2". The trailing comma is trimmed next, and rows without a number
                ' are left out.
                For intCounter = 0 To dgItems.RowCount - 1
                    If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                        If CStr(dgItems.Rows(intCounter).Cells(3).Value).Length > 0 Then strCheck += dgItems.Rows(intCounter).Cells(3).Value & ","
                    End If
                Next
                If strCheck.Length > 0 Then strCheck = strCheck.Substring(0, strCheck.Length - 1)

                liChkN = New licnums
                liChkN.licencenumber = strCheck
                liChkN.licencetype = "Operator Security Licence"
                liChkN.returncurrentlicenceonly = "false"  'Added 22/04/2018
                ' Asks for changes within the past year, formatted with a 12-hour clock and an
                ' AM/PM marker.
                liChkN.returnchangessince = Format(Today.Date.AddYears(-1), "dd/MM/yyyy hh:mm:ss tt")
                strTmp = New JavaScriptSerializer().Serialize(liChkN)
                ' Returns Nothing on any failure, leaving the reason in strResMsg.
                bytRes = PostChkLic(strTmp)
                If bytRes IsNot Nothing Then
                    Try
                        ' dgTemp is a scratch grid holding one row per returned licence: name,
                        ' number, end date as dd/MM/yyyy, and status.
                        dgTemp.Rows.Clear()
                        strFromServer = System.Text.Encoding.UTF8.GetString(bytRes)
                        'Process the returned results in here
                        Dim oRes As New JavaScriptSerializer
                        Dim recLic As clsSecLic.rootLic
                        ' The reply is deserialized into clsSecLic.rootLic. Its licencedetails
                        ' list fills dgTemp, and its invalidlicencenumbers text lists the numbers
                        ' the register did not recognise.
                        recLic = oRes.Deserialize(Of clsSecLic.rootLic)(strFromServer)
                        For Each licDetail As clsSecLic.mainLic In recLic.licencedetails
                            dgTemp.Rows.Add(licDetail.licenseename.ToString, licDetail.licencenumber.ToString, Format(CDate(licDetail.enddate), "dd/MM/yyyy"), licDetail.currentstatus.ToString)
                        Next

                        For intCounter = 0 To dgItems.RowCount - 1
                            If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                                'Loop through the temp dgrid
                                For intRecs = 0 To dgTemp.RowCount - 1 'Type, number, date, status
                                    ' Matching uses the exact licence number text. Exit For stops
                                    ' at the first matching dgTemp row, so a number repeated in
                                    ' the reply uses its first entry.
                                    If CStr(dgItems.Rows(intCounter).Cells(3).Value) = CStr(dgTemp.Rows(intRecs).Cells(1).Value) Then
                                        'Here we Check each valid lic - use valid licence numbers only
                                        If CStr(dgTemp.Rows(intRecs).Cells(3).Value) = "Current" Then
                                            'Update the record to reflect the correct status
                                            objCommand.Connection = clsLcCk.dbCon
                                            objCommand.CommandText = "UPDATE Employees SET isSLChkd = True , SLchkDate = ? WHERE EmployeeID = ?"
                                            objCommand.Parameters.Clear()
                                            objCommand.Parameters.AddWithValue("?", Format(Today.Date, "dd/MMM/yyyy"))
                                            objCommand.Parameters.AddWithValue("?", CStr(dgItems.Rows(intCounter).Cells(2).Value))
                                            objCommand.ExecuteNonQuery()
                                            objCommand.Dispose()

                                            'Add the expiry date if required
                                            If CDate(dgItems.Rows(intCounter).Cells(4).Value) <> CDate(dgTemp.Rows(intRecs).Cells(2).Value) Then
                                                objCommand.Connection = clsLcCk.dbCon
                                                objCommand.CommandText = "UPDATE grdLics SET licExp = ? WHERE licID = 1 AND licGuardID = ?"
                                                objCommand.Parameters.Clear()
                                                objCommand.Parameters.AddWithValue("?", Format(CDate(dgTemp.Rows(intRecs).Cells(2).Value), "dd/MMM/yyyy"))
                                                objCommand.Parameters.AddWithValue("?", CStr(dgItems.Rows(intCounter).Cells(2).Value))
                                                objCommand.ExecuteNonQuery()
                                                objCommand.Dispose()
                                            End If
                                            dgItems.Rows(intCounter).Cells(4).Value = dgTemp.Rows(intRecs).Cells(2).Value
                                            dgItems.Rows(intCounter).Cells(5).Value = True
                                            dgItems.Rows(intCounter).Cells(6).Value = Format(Today.Date, "dd/MM/yyyy")
                                            dgItems.Rows(intCounter).Cells(7).Value = CStr(dgTemp.Rows(intRecs).Cells(3).Value)
                                            dgItems.Rows(intCounter).Cells(9).Value = "1"

                                        Else
                                            dgItems.Rows(intCounter).Cells(7).Value = CStr(dgTemp.Rows(intRecs).Cells(3).Value)
                                            dgItems.Rows(intCounter).Cells(9).Value = "5"
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        Next

                        Dim strQ() As String
                        ' Second pass: each number in the comma-separated invalid list marks the
                        ' first ticked row that carries it and is still at code 0 as "Not Found"
                        ' with code 5.
                        strQ = Split(recLic.invalidlicencenumbers, ",")
                        'License not found
                        For intRecs = 0 To UBound(strQ)
                            For intCounter = 0 To dgItems.RowCount - 1
                                If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                                    If CStr(dgItems.Rows(intCounter).Cells(3).Value) = strQ(intRecs) Then
                                        'Unknown lic number
                                        If Val(dgItems.Rows(intCounter).Cells(9).Value) = 0 Then
                                            dgItems.Rows(intCounter).Cells(7).Value = "Not Found"
                                            dgItems.Rows(intCounter).Cells(9).Value = "5"
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        strQ = Nothing

                        ' Third pass: any ticked row still at code 0 got neither a detail nor an
                        ' invalid entry, so it is marked "Unknown" with code 2, shown as the
                        ' warning icon.
                        For intCounter = 0 To dgItems.RowCount - 1
                            'License not accessed
                            If CBool(dgItems.Rows(intCounter).Cells(0).Value) = True Then
                                'Unknown lic number
                                If Val(dgItems.Rows(intCounter).Cells(9).Value) = 0 Then
                                    dgItems.Rows(intCounter).Cells(7).Value = "Unknown"
                                    dgItems.Rows(intCounter).Cells(9).Value = "2"
                                End If
                            End If
                        Next

                        recLic = Nothing
                        objCommand = Nothing
                        dgItems.Refresh()
                        Cursor = Cursors.Arrow
                        MessageBox.Show("licence check details have been completed succesfully", "Update Successful", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    Catch ex As Exception
                        Cursor = Cursors.Arrow
                        ' The outer Catch would show the same message; this inner one makes sure
                        ' the wait cursor is reset before it appears.
                        MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try
                Else
                    Cursor = Cursors.Arrow
                    If strResMsg <> "Success" Then
                        MessageBox.Show("Could not connect to verify the selected licences, try again later!" & vbCrLf & vbCrLf & strResMsg, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            Cursor = Cursors.Arrow
            MessageBox.Show(ex.Message, "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Posts the JSON body to the multi-search endpoint with the API key and bearer token, then
    ''' returns the raw reply bytes. The reply is read in 1 KB chunks until Read returns 0. On any
    ''' exception it returns Nothing and leaves the reason in strResMsg.
    ''' </summary>
    Private Function PostChkLic(strCont As String) As Byte()
        Dim respData As Byte() = Nothing
        Dim dataStream As Stream = Nothing
        Try
            Dim WebUrl As String = My.Settings.apiUrl & "/securityregister/v1/multisearch"
            ' These ServicePointManager settings apply to the whole process, not only to this
            ' request.
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim objRequest As WebRequest = WebRequest.Create(WebUrl)

            ' The timeout is in milliseconds, so 120000 is two minutes.
            objRequest.Timeout = 120000
            objRequest.Method = "POST"
            objRequest.Headers("apikey") = lblApiKey.Text
            objRequest.Headers("Authorization") = "Bearer " & lblAuth.Text

            Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(strCont)
            'Set the content type of the data being posted.
            objRequest.ContentType = "application/json"

            'Set the content length of the string being posted.
            objRequest.ContentLength = byteArray.Length
            'Get the request stream.
            dataStream = objRequest.GetRequestStream()
            'Write the data to the request stream.
            dataStream.Write(byteArray, 0, byteArray.Length)
            'Close the Stream object.
            dataStream.Close()
            'Get the response.
            Dim response As WebResponse = objRequest.GetResponse()

            dataStream = response.GetResponseStream()

            Dim aBR As New MemoryStream
            Dim aBytesChunk As Int32 = 0
            Dim fromOptimusBuffer() As Byte = New Byte(1023) {}

            'Return the data in the stream
            Do
                aBytesChunk = dataStream.Read(fromOptimusBuffer, 0, fromOptimusBuffer.Length)
                If aBytesChunk = 0 Then
                    Exit Do
                End If
                aBR.Write(fromOptimusBuffer, 0, aBytesChunk)
            Loop
            ' The MemoryStream gathers however many chunks arrive, so the reply size is not
            ' limited by the 1024-byte buffer.
            respData = aBR.ToArray
            'Close the Stream object.
            dataStream.Close()
            'Release the HttpWebResponse resource.
            response.Close()
            strResMsg = "Success"
        Catch WebEx As WebException
            ' An HTTP error status arrives as a WebException with a Response, and that response is
            ' closed here; a failure without one, such as no connection, reports only "Error".
            If WebEx.Response IsNot Nothing Then
                strResMsg = WebEx.Message
                WebEx.Response.Close()
            Else
                strResMsg = "Error"
            End If
        Catch Ex As Exception
            strResMsg = Ex.Message
            If dataStream IsNot Nothing Then dataStream.Close()
        End Try
        Return respData
    End Function
    ''' <summary>
    ''' Requests a client-credentials token, sending the encoded key as the Basic credential, and
    ''' returns the raw reply text. On failure it returns Nothing with the reason in strResMsg.
    ''' </summary>
    Private Function GetAuthKey() As String
        Dim AuthKey As String = Nothing
        Dim dataStream As Stream = Nothing
        Try
            Dim sURL As String = My.Settings.apiUrl & "/oauth/client_credential/accesstoken?"
            Dim sContent As String = "grant_type=client_credentials"

            Dim WebUrl As String = sURL & sContent
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim objRequest As WebRequest = WebRequest.Create(WebUrl)

            objRequest.Timeout = 120000
            objRequest.Method = "GET"
            objRequest.Headers("Authorization") = "Basic " & lblEncKey.Text
            Dim response As WebResponse = objRequest.GetResponse()
            dataStream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            AuthKey = reader.ReadToEnd()
            reader.Close()
            response.Close()
            reader.Dispose()

            strResMsg = "Success"
        Catch WebEx As WebException
            If WebEx.Response IsNot Nothing Then
                strResMsg = WebEx.Message
                WebEx.Response.Close()
            Else
                strResMsg = "Error"
            End If
        Catch Ex As Exception
            strResMsg = Ex.Message
        End Try
        Return AuthKey
    End Function
    ''' <summary>
    ''' Single-licence GET verify call. strCont is appended as the query string, e.g.
    ''' "licenceNumber=A1", and the reply text is returned, or Nothing on failure.
    ''' </summary>
    Private Function chkSingleLic(strCont As String) As String
        Dim retString As String = Nothing
        Dim dataStream As Stream = Nothing
        Try

            Dim WebUrl As String = My.Settings.apiUrl & "/securityregister/v1/verify"
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim sURL As String = WebUrl & "?" & strCont

            Dim objRequest As WebRequest = WebRequest.Create(sURL)

            objRequest.Timeout = 120000
            objRequest.Method = "GET"
            objRequest.Headers("apikey") = lblApiKey.Text
            objRequest.Headers("Authorization") = "Bearer " & lblAuth.Text
            Dim response As WebResponse = objRequest.GetResponse()
            dataStream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            retString = reader.ReadToEnd()
            reader.Close()
            response.Close()
            reader.Dispose()
            strResMsg = "Success"
        Catch WebEx As WebException
            If WebEx.Response IsNot Nothing Then
                strResMsg = WebEx.Message
                WebEx.Response.Close()
            Else
                strResMsg = "Error"
            End If
        Catch Ex As Exception
            strResMsg = Ex.Message
        End Try
        Return retString
    End Function
    ''' <summary>
    ''' Saves manually entered check dates for rows whose column 5 tick is set and whose status code
    ''' is not 1, since btnValid_Click has already written the rows verified online. Every such row
    ''' is checked before any is written, so one bad date stops the whole save.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'Update the selected items
        boFound = False
        For intCounter = 0 To dgItems.RowCount - 1
            If CBool(dgItems.Rows(intCounter).Cells(5).Value) = True AndAlso Val(dgItems.Rows(intCounter).Cells(9).Value) <> 1 Then
                'Then this is the one
                boFound = True
                ' The date must be non-empty, contain a slash and parse with IsDate. The first
                ' failing row gets focus so it can be corrected.
                If Len(dgItems.Rows(intCounter).Cells(6).Value) = 0 Then
                    MessageBox.Show("Enter a valid date then try again!", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    dgItems.CurrentCell = dgItems.Rows(intCounter).Cells(6)
                    dgItems.Focus()
                    Exit Sub
                ElseIf dgItems.Rows(intCounter).Cells(6).Value.ToString.Contains("/") = False Then
                    MessageBox.Show("Enter a valid date then try again!", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    dgItems.CurrentCell = dgItems.Rows(intCounter).Cells(6)
                    dgItems.Focus()
                    Exit Sub
                ElseIf IsDate(dgItems.Rows(intCounter).Cells(6).Value) = False Then
                    MessageBox.Show("Enter the a valid date then try again!", "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    dgItems.CurrentCell = dgItems.Rows(intCounter).Cells(6)
                    dgItems.Focus()
                    Exit Sub
                End If
            End If
        Next
        If boFound = False Then
            MessageBox.Show("Select one or more guards then try again!", "Update Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Try
            Cursor = Cursors.WaitCursor
            Dim objCommand As New OleDbCommand
            For intCounter = 0 To dgItems.RowCount - 1
                If CBool(dgItems.Rows(intCounter).Cells(5).Value) = True AndAlso Val(dgItems.Rows(intCounter).Cells(9).Value) <> 1 Then
                    'Then this is the one
                    objCommand.Connection = clsLcCk.dbCon
                    objCommand.CommandText = "UPDATE Employees SET isSLChkd = True , SLchkDate = ? WHERE EmployeeID = ?"
                    objCommand.Parameters.Clear()
                    ' The typed date is parsed again with CDate and stored as dd/MMM/yyyy, the
                    ' same form the online path writes.
                    objCommand.Parameters.AddWithValue("?", Format(CDate(dgItems.Rows(intCounter).Cells(6).Value), "dd/MMM/yyyy"))
                    objCommand.Parameters.AddWithValue("?", CStr(dgItems.Rows(intCounter).Cells(2).Value))
                    objCommand.ExecuteNonQuery()
                    objCommand.Dispose()
                End If
            Next
            objCommand = Nothing
            Cursor = Cursors.Arrow
            MessageBox.Show("Licences check details have been updated succesfully", "Update Successful", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            ' The reload leaves out rows just saved with a recent check date, since getRecs lists
            ' only guards who are due.
            If chkAll.CheckState = CheckState.Checked Then getAllRecs() Else getRecs()

        Catch ex As Exception
            ' If a write fails partway, rows already written stay saved and the grid is not
            ' reloaded.
            Cursor = Cursors.Arrow
            MessageBox.Show(ex.Message, "Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
