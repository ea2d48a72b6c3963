''' <summary>
''' Opens a dialog on a database file as the accounting program does, and prints what came back.
''' Example bch DB_FILE BRANCH (frmBchC), Example sec DB_FILE BRANCH (frmBchSec), Example lic DB_FILE
''' </summary>
Module Example
    <STAThread>
    Sub Main(ByVal args() As String)
        Dim strCon As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & args(1)
        If args(0) = "lic" Then
            clsGrdLcm.clsLcCk.ChkLic(strCon)
            Console.WriteLine("Licence check closed")
        Else
            Console.WriteLine("Branch changed: " & clsClntBch.clsBch.ChgBranch(strCon, CInt(args(2)), args(0) = "sec"))
        End If
    End Sub
End Module
