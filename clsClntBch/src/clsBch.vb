''' <summary>
''' The start that the accounting program calls, and the connection and result shared with
''' frmBchC and frmBchSec.
''' </summary>
Public Module clsBch
    Public dbCon As OleDb.OleDbConnection
    Public boIsChgd As Boolean

    ''' <summary>
    ''' Opens a new connection on strCon (the forms dispose it on close), shows frmBchSec when boSec
    ''' is True and frmBchC otherwise, and returns True when the branch number was changed.
    ''' </summary>
    Public Function ChgBranch(ByVal strCon As String, ByVal intBch As Integer, Optional ByVal boSec As Boolean = False) As Boolean
        dbCon = New OleDb.OleDbConnection(strCon)
        dbCon.Open()
        boIsChgd = False
        If boSec Then
            Dim frmSec As New frmBchSec
            frmSec.txtOldBranch.Text = Format(intBch, "000")
            frmSec.ShowDialog()
        Else
            Dim frm As New frmBchC
            frm.txtOldBranch.Text = Format(intBch, "000")
            frm.ShowDialog()
        End If
        Return boIsChgd
    End Function
End Module
