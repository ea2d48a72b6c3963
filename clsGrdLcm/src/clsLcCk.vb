''' <summary>
''' The start that the accounting program calls, and the connection shared with frmLicChk.
''' </summary>
Public Module clsLcCk
    Public dbCon As OleDb.OleDbConnection

    ''' <summary>
    ''' Opens a new connection on strCon (the form disposes it on close) and shows frmLicChk.
    ''' </summary>
    Public Sub ChkLic(ByVal strCon As String)
        dbCon = New OleDb.OleDbConnection(strCon)
        dbCon.Open()
        Dim frm As New frmLicChk
        frm.ShowDialog()
    End Sub
End Module
