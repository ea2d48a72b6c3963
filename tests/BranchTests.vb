Imports Xunit

Public Class BranchTests
    ''' <summary>
    ''' The tests find both dialogs by this caption, so the same Entry steps drive frmBchC and
    ''' frmBchSec.
    ''' </summary>
    Private Const strCaption As String = "Changing Branch Number"

    ''' <summary>A row of branch 1 and one of branch 3 in every table of BranchTables.</summary>
    Private Function BranchDb() As String
        ' Company starts at branch 1, the current branch passed to ChgBranch. clntBranch holds 2,
        ' the number the tests expect to be refused as taken by another branch.
        Dim strFile As String = NewDb("INSERT INTO Company VALUES (1)", "INSERT INTO clntBranch VALUES (2)")
        For Each strTable In BranchTables(strFile)
            Exec(strFile, "INSERT INTO " & strTable & " (bchID) VALUES (1), (3)")
        Next
        ' Setting bchID2 to 4 - bchID makes the rows read 3 and 1, the reverse of bchID. A rewrite
        ' of bchID2 = 1 can then be told apart from one of bchID: frmBchC should give 3,5 and
        ' frmBchSec 3,1.
        Exec(strFile, "UPDATE ProdTrans SET bchID2 = 4 - bchID")
        Return strFile
    End Function

    ''' <summary>Every table with a bchID, bar Company and clntBranch.</summary>
    Private Function BranchTables(ByVal strFile As String) As String()
        Return Rows(strFile, "SELECT m.name FROM sqlite_master m, pragma_table_info(m.name) p WHERE p.name = 'bchID' AND m.name NOT IN ('Company', 'clntBranch')")
    End Function

    ''' <summary>Types the new branch number and presses Change.</summary>
    Private Function Entry(ByVal strNew As String) As Tuple(Of String, Action(Of Form))
        Return OnWindow(strCaption, Sub(f)
                                        Ctl(Of TextBox)(f, "txtBranch").Text = strNew
                                        Ctl(Of Button)(f, "btnOK").PerformClick()
                                    End Sub)
    End Function

    Private Function Branches(ByVal strFile As String, ByVal strTable As String) As String
        ' ORDER BY rowid keeps insertion order, so the branch-1 row comes first and a change to 5
        ' reads 5,3.
        Return String.Join(",", Rows(strFile, "SELECT bchID FROM " & strTable & " ORDER BY rowid"))
    End Function

    <Theory>
    <InlineData(False, "Successfully changed", "")>
    <InlineData(True, "Branch number has been changed successfully", "ProdDmg ProdLocation ProdTrans")>
    Public Sub ChangesTheBranchInEveryTable(ByVal boSec As Boolean, ByVal strDone As String, ByVal strLeft As String)
        Dim strFile As String = BranchDb()
        Dim boChanged As Boolean
        Drive(Sub() boChanged = clsClntBch.clsBch.ChgBranch(ConStr(strFile), 1, boSec),
              Entry("5"), Answer("Continue?", "Yes"), Answer("Successful", "OK"))

        Assert.True(boChanged)
        Assert.Equal(strDone, Messages(1))
        Assert.Equal("5", Branches(strFile, "Company"))
        Assert.Equal("2", Branches(strFile, "clntBranch"))
        For Each strTable In BranchTables(strFile)
            ' strLeft names the tables that frmBchSec leaves alone. For frmBchC it is empty, so
            ' every table must read 5,3.
            Assert.Equal(If(strLeft.Contains(strTable), "1,3", "5,3"), Branches(strFile, strTable))
        Next
        Assert.Equal(If(boSec, "3,1", "3,5"), String.Join(",", Rows(strFile, "SELECT bchID2 FROM ProdTrans ORDER BY rowid")))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub RefusesBadNumbersAndChangesNothing(ByVal boSec As Boolean)
        Dim strFile As String = BranchDb()
        ' Without tSheet the update fails after the Yes, and the end of the test shows that
        ' Company and Expenses still hold their old branch numbers.
        Exec(strFile, "DROP TABLE tSheet")
        ' Starts True, so the False asserted at the end can only come from ChgBranch's return.
        Dim boChanged As Boolean = True
        Dim typed As New List(Of Boolean)
        Drive(Sub() boChanged = clsClntBch.clsBch.ChgBranch(ConStr(strFile), 1, boSec),
              Entry("0"), Answer("Update Error", "OK"),
              Entry("1 2"), Answer("Update Error", "OK"),
              Entry("1"), Answer("Update Error", "OK"),
              Entry("2"), Answer("Update Error", "OK"),
              Entry("5"), Answer("Continue?", "No"),
              Entry("5"), Answer("Continue?", "Yes"), Answer("Error", "OK"),
              OnWindow(strCaption, Sub(f)
                                       For Each c In "a7 "
                                           Dim e As New KeyPressEventArgs(c)
                                           ' OnKeyPress is protected, so it is invoked by
                                           ' reflection to run the text box's KeyPress handling as
                                           ' a keystroke would. A rejected key comes back with
                                           ' Handled set.
                                           GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ctl(Of TextBox)(f, "txtBranch"), {e})
                                           typed.Add(Not e.Handled)
                                       Next
                                       Ctl(Of Button)(f, "btnCancel").PerformClick()
                                   End Sub))

        Assert.False(boChanged)
        Assert.Equal({"Enter the branch number then try again!", "Enter the branch number then try again!", "Enter new branch number then try again!",
                      "The branch number has been used for another branch, try again",
                      "Are you sure you want to change the current branch number?", "Are you sure you want to change the current branch number?"}, Messages.Take(6))
        Assert.EndsWith("no such table: tSheet", Messages(6))
        ' The letter is rejected while the digit and the space get through, which is how "1 2"
        ' could be typed above before being refused at Change.
        Assert.Equal({False, True, True}, typed)
        Assert.Equal("1", Branches(strFile, "Company"))
        Assert.Equal("1,3", Branches(strFile, "Expenses"))
    End Sub
End Class
