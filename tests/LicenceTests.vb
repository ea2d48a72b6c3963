Imports Xunit

Public Class LicenceTests
    Private Const strLic As String = "Guards Security Licence Check"

    ''' <summary>
    ''' Checks every 4 weeks; the stored token has expired. Due: Alan (never checked), Beth (VIC,
    ''' 28 days ago), Fay (no licence number) and Gus (a number the register doesn't hold). Not
    ''' due: Carl (27 days ago). Never listed: Dana (hidden) and Eric (no licence with licID 1).
    ''' </summary>
    Private Function LicDb() As String
        Return NewDb("INSERT INTO Settings VALUES ('system', 4, 'test-api-key', 'dGVzdDprZXk=', 'old', '01/01/2020 9:00:00 AM')",
                     "INSERT INTO Employees VALUES (1, 'Alan', 'Bell', 'NSW', False, False, NULL, 1), " &
                     "(2, 'Beth', 'Cole', 'VIC', False, True, strftime('%d/%m/%Y', 'now', 'localtime', '-28 days'), 1), " &
                     "(3, 'Carl', 'Dean', 'NSW', False, True, strftime('%d/%m/%Y', 'now', 'localtime', '-27 days'), 1), " &
                     "(4, 'Dana', 'Egan', 'NSW', True, False, NULL, 1), (5, 'Eric', 'Finn', 'NSW', False, False, NULL, 1), " &
                     "(6, 'Fay', 'Gold', 'NSW', False, False, NULL, 1), (7, 'Gus', 'Hill', 'NSW', False, False, NULL, 1)",
                     "INSERT INTO grdLics VALUES (1, 1, '100001', '30/Jun/2026'), (1, 2, '100002', '31/Mar/2026'), (1, 3, '100003', '01/Jan/2027'), " &
                     "(1, 4, '100004', '01/Jan/2027'), (2, 5, '100005', '01/Jan/2027'), (1, 6, '', '01/Jan/2027'), (1, 7, '100099', '01/Jan/2027')")
    End Function

    ''' <summary>
    ''' The stand-in of the register, on the port of apiUrl in the tests' config (example/App.config).
    ''' Mono reads a library's settings from the config of the program that started, and the test
    ''' runner's domain has none, so the tests' apiUrl is handed to the part's settings here.
    ''' </summary>
    Private Function StartRegister(ByVal strBasicKey As String) As Process
        Dim strUrl As String = CType(Configuration.ConfigurationManager.GetSection("applicationSettings/clsGrdLcm.My.MySettings"), Configuration.ClientSettingsSection).Settings.Get("apiUrl").Value.ValueXml.InnerText
        ' MySettings and its Default field are Friend, so reflection reaches the shared instance
        ' and overrides apiUrl for this run.
        CType(GetType(clsGrdLcm.clsLcCk).Assembly.GetType("clsGrdLcm.My.MySettings").GetField("Default", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Configuration.ApplicationSettingsBase)("apiUrl") = strUrl
        Dim strFile As String = IO.Path.GetTempFileName()
        ' The register holds only Alan (Current until 30/06/2028) and Beth (Expired), so Gus's
        ' 100099 comes back as not held.
        IO.File.WriteAllLines(strFile, {"100001,Alan Bell,30/06/2028,Current", "100002,Beth Cole,31/03/2026,Expired"})
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicRegister.exe") & " " & New Uri(strUrl).Port & " " & strFile & " test-api-key " & strBasicKey) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine()
        Return p
    End Function

    Private Function Grid(ByVal f As Form) As DataGridView
        Return Ctl(Of DataGridView)(f, "dgItems")
    End Function

    ''' <summary>Each row's name and the given columns, joined by "|"; rows joined by ",".</summary>
    Private Function Shown(ByVal f As Form, ParamArray cols() As Integer) As String
        ' Cells(1) holds the guard's name and comes first. An empty cell joins as nothing, which
        ' is why Fay's missing licence number shows as "Fay Gold||".
        Return String.Join(",", Grid(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", {r.Cells(1).Value}.Concat(cols.Select(Function(c) r.Cells(c).Value)))))
    End Function

    Private Function RowOf(ByVal f As Form, ByVal strName As String) As DataGridViewRow
        Return Grid(f).Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = strName)
    End Function

    ''' <summary>Edits a cell as a user does: enters it, sets the value and leaves it.</summary>
    Private Sub Edit(ByVal f As Form, ByVal strName As String, ByVal intCol As Integer, ByVal value As Object)
        Dim row As DataGridViewRow = RowOf(f, strName)
        ' Making the cell current and calling BeginEdit opens its editing control, as a click
        ' would.
        Grid(f).CurrentCell = row.Cells(intCol)
        Grid(f).BeginEdit(True)
        ' A check box cell has no text box, so its formatted value is set and the cell is marked
        ' dirty for the grid to take the change.
        If TypeOf value Is Boolean Then
            CType(row.Cells(intCol), IDataGridViewEditingCell).EditingCellFormattedValue = value
            Grid(f).NotifyCurrentCellDirty(True)
        Else
            Grid(f).EditingControl.Text = CStr(value)
        End If
        ' Moving to the name column ends the edit and commits the value, raising the grid's
        ' end-of-edit events as leaving the cell does for a user.
        Grid(f).CurrentCell = row.Cells(1)
    End Sub

    Private Sub ClickLink(ByVal f As Form, ByVal strLink As String)
        Dim lk As LinkLabel = Ctl(Of LinkLabel)(f, strLink)
        ' LinkLabel has no PerformClick and OnLinkClicked is protected, so reflection raises
        ' LinkClicked for the label's first link.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lk, {New LinkLabelLinkClickedEventArgs(lk.Links(0))})
    End Sub

    <Fact>
    Public Sub ListsTheGuardsDue()
        Dim lists As New List(Of String)
        Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(LicDb())),
              OnWindow(strLic, Sub(f)
                                   ' Columns 3 and 4 show the licence number and expiry. The
                                   ' stored 30/Jun/2026, for example, comes back reformatted as
                                   ' 30/06/2026.
                                   lists.Add(Shown(f, 3, 4))
                                   Ctl(Of ComboBox)(f, "cmbState").Text = "NSW Guards"
                                   lists.Add(Shown(f))
                                   ' chkAll adds the guards who are not yet due, here Carl. Dana
                                   ' and Eric stay out.
                                   Ctl(Of CheckBox)(f, "chkAll").Checked = True
                                   lists.Add(Shown(f))
                                   Ctl(Of ComboBox)(f, "cmbState").Text = "All Guards"
                                   lists.Add(Shown(f))
                                   f.Close()
                               End Sub))
        Assert.Equal({"Alan Bell|100001|30/06/2026,Beth Cole|100002|31/03/2026,Fay Gold||01/01/2027,Gus Hill|100099|01/01/2027",
                      "Alan Bell,Fay Gold,Gus Hill", "Alan Bell,Carl Dean,Fay Gold,Gus Hill",
                      "Alan Bell,Beth Cole,Carl Dean,Fay Gold,Gus Hill"}, lists)
    End Sub

    <Fact>
    Public Sub CheckAllTicksRowsNotYetCheckedAndClearAllUnticks()
        Dim lists As New List(Of String)
        Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(LicDb())),
              OnWindow(strLic, Sub(f)
                                   ' Column 9 is set to 1, the value Alan's row takes after a
                                   ' Current result in ChecksLicencesWithTheRegister. Check-all
                                   ' then passes Beth by: her tick cell keeps its loaded 0 while
                                   ' the others become True.
                                   RowOf(f, "Beth Cole").Cells(9).Value = "1"
                                   ClickLink(f, "lkbchkAll")
                                   lists.Add(Shown(f, 0))
                                   ClickLink(f, "lkbClear")
                                   lists.Add(Shown(f, 0))
                                   f.Close()
                               End Sub))
        Assert.Equal({"Alan Bell|True,Beth Cole|0,Fay Gold|True,Gus Hill|True", "Alan Bell|False,Beth Cole|False,Fay Gold|False,Gus Hill|False"}, lists)
    End Sub

    <Fact>
    Public Sub UpdateSavesTheCheckDates()
        Dim strFile As String = LicDb()
        Dim lists As New List(Of String)
        Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(strFile)),
              OnWindow(strLic, Sub(f)
                                   ' Ticking column 5 for Alan, with no date given, fills column 6
                                   ' with today's date, as the first list shows.
                                   Edit(f, "Alan Bell", 5, True)
                                   Edit(f, "Beth Cole", 5, True)
                                   ' Six digits are read as ddMMyy: 010526 becomes 01/05/2026 in
                                   ' the grid and 01/May/2026 in Employees.
                                   Edit(f, "Beth Cole", 6, "010526")
                                   lists.Add(Shown(f, 5, 6))
                                   Ctl(Of Button)(f, "btnOK").PerformClick()
                               End Sub),
              Answer("Update Successful", "OK"),
              OnWindow(strLic, Sub(f)
                                   ' After the update the list is reloaded. Alan, now checked
                                   ' today, is no longer due and drops out.
                                   lists.Add(Shown(f))
                                   f.Close()
                               End Sub))
        Dim strToday As String = Format(Today, "dd/MM/yyyy")
        Assert.Equal({"Alan Bell|True|" & strToday & ",Beth Cole|True|01/05/2026,Fay Gold|False|,Gus Hill|False|", "Beth Cole,Fay Gold,Gus Hill"}, lists)
        Assert.Equal({"1|True|" & Format(Today, "dd/MMM/yyyy"), "2|True|01/May/2026"}, Rows(strFile, "SELECT EmployeeID, isSLChkd, SLchkDate FROM Employees WHERE EmployeeID IN (1, 2)"))
    End Sub

    <Fact>
    Public Sub UpdateRefusesMissingAndBadDates()
        Dim strFile As String = LicDb()
        Dim seen As New List(Of String)
        ' Pressing Update and recording the grid are steps used more than once. The record step
        ' also notes the current cell, which the form moves to the refused date.
        Dim update = OnWindow(strLic, Click("btnOK"))
        Dim record = OnWindow(strLic, Sub(f) seen.Add(Shown(f, 6) & " at " & Grid(f).CurrentCell.RowIndex & "," & Grid(f).CurrentCell.ColumnIndex))
        Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(strFile)),
              update, Answer("Update Warning", "OK"),
              OnWindow(strLic, Sub(f)
                                   Edit(f, "Alan Bell", 5, True)
                                   ' Eight digits are read as ddMMyyyy, so 01052026 is accepted as
                                   ' 01/05/2026 and only Fay's empty date is refused.
                                   Edit(f, "Alan Bell", 6, "01052026")
                                   Edit(f, "Fay Gold", 5, True)
                                   Edit(f, "Fay Gold", 6, "")
                               End Sub),
              update, Answer("Update Error", "OK"), record,
              OnWindow(strLic, Sub(f) Edit(f, "Fay Gold", 6, "1234")),
              update, Answer("Update Error", "OK"), record,
              OnWindow(strLic, Sub(f)
                                   Edit(f, "Fay Gold", 5, False)
                                   seen.Add(Shown(f, 6))
                                   f.Close()
                               End Sub))
        Assert.Equal({"Select one or more guards then try again!", "Enter a valid date then try again!", "Enter a valid date then try again!"}, Messages)
        ' Row 2, column 6 is Fay's check date, since the rows are Alan, Beth, Fay, Gus. The
        ' refused cell is made current both times, and 1234 is kept as typed.
        Assert.Equal({"Alan Bell|01/05/2026,Beth Cole|,Fay Gold|,Gus Hill| at 2,6", "Alan Bell|01/05/2026,Beth Cole|,Fay Gold|1234,Gus Hill| at 2,6",
                      "Alan Bell|01/05/2026,Beth Cole|,Fay Gold|,Gus Hill|"}, seen)
        ' Only Beth and Carl had dates to begin with, so a count of 0 shows the refused updates
        ' saved nothing, Alan's valid date included.
        Assert.Equal({"0"}, Rows(strFile, "SELECT COUNT(*) FROM Employees WHERE SLchkDate IS NOT NULL AND EmployeeID <> 2 AND EmployeeID <> 3"))
    End Sub

    ''' <summary>Ticks the guards as a user does, and presses Check.</summary>
    Private Function Check(ByVal ParamArray strNames() As String) As Tuple(Of String, Action(Of Form))
        Return OnWindow(strLic, Sub(f)
                                    For Each strName In strNames
                                        Edit(f, strName, 0, True)
                                    Next
                                    Ctl(Of Button)(f, "btnValid").PerformClick()
                                End Sub)
    End Function

    ''' <summary>Each guard's check and licence expiry, then the stored token and its expiry.</summary>
    Private Function Saved(ByVal strFile As String) As String()
        ' There is one row per guard, seven in LicDb, so index 7 is the Settings row with the
        ' token and its expiry.
        Return Rows(strFile, "SELECT e.EmployeeID, e.isSLChkd, e.SLchkDate, g.licExp FROM Employees e, grdLics g WHERE e.EmployeeID = g.licGuardID ORDER BY 1").
            Concat(Rows(strFile, "SELECT encAuth, encExp FROM Settings")).ToArray
    End Function

    <Theory>
    <InlineData("Alan Bell;Beth Cole;Gus Hill", "|0")>
    <InlineData("Alan Bell,Beth Cole,Fay Gold,Gus Hill", "Unknown|2")>
    Public Sub ChecksLicencesWithTheRegister(ByVal strChecks As String, ByVal strFay As String)
        Dim strFile As String = LicDb()
        Dim strBefore() As String = Saved(strFile)
        Dim strShown As String = ""
        Dim steps As New List(Of Tuple(Of String, Action(Of Form)))
        ' The first case checks Alan, Beth and Gus one at a time in three rounds and never ticks
        ' Fay. The second checks all four at once, so Fay, with no licence number, comes back
        ' Unknown with 2 in column 9.
        For Each strGroup In strChecks.Split(";"c)
            steps.AddRange({Check(strGroup.Split(","c)), Answer("Continue?", "Yes"), Answer("Update Successful", "OK")})
        Next
        steps.Add(OnWindow(strLic, Sub(f)
                                       strShown = Shown(f, 4, 7, 9)
                                       f.Close()
                                   End Sub))
        Dim reg As Process = StartRegister("dGVzdDprZXk=")
        Try
            Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(strFile)), steps.ToArray)
        Finally
            reg.Kill()
        End Try

        ' Alan's expiry is replaced by the register's 30/06/2028. Gus's 100099 isn't held, so he
        ' shows Not Found and keeps his stored expiry.
        Assert.Equal("Alan Bell|30/06/2028|Current|1,Beth Cole|31/03/2026|Expired|5,Fay Gold|01/01/2027|" & strFay & ",Gus Hill|01/01/2027|Not Found|5", strShown)
        Dim strAfter() As String = Saved(strFile)
        ' Alan, whose licence came back Current, gets today's check date, and the register's
        ' expiry is saved in grdLics.
        Assert.Equal("1|True|" & Format(Today, "dd/MMM/yyyy") & "|" & Format(#6/30/2028#, "dd/MMM/yyyy"), strAfter(0))
        ' Rows 1 to 6 (Beth to Gus) match their saved state, so the Expired and not-found results
        ' stored nothing.
        Assert.Equal(strBefore.Skip(1).Take(6), strAfter.Skip(1).Take(6))
        Dim strToken() As String = strAfter(7).Split("|"c)
        Assert.Equal(32, strToken(0).Length)
        Assert.InRange(CDate(strToken(1)), Now.AddHours(11.9), Now.AddHours(12))
    End Sub

    <Fact>
    Public Sub CheckRefusesAndReportsFailuresWithoutSaving()
        Dim strFile As String = LicDb()
        Dim strBefore() As String = Saved(strFile)
        Dim seen As New List(Of String)
        Dim reg As Process = StartRegister("d3Jvbmc6a2V5")
        Try
            Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(strFile)),
                  Check(), Answer("Warning", "OK"),
                  Check("Alan Bell"), Answer("Continue?", "Yes"), Answer("Error", "OK"),
                  OnWindow(strLic, Sub(f)
                                       reg.Kill()
                                       reg.WaitForExit()
                                       Ctl(Of Button)(f, "btnValid").PerformClick()
                                   End Sub), Answer("Continue?", "Yes"), Answer("Error", "OK"),
                  OnWindow(strLic, Sub(f) f.Close()))
            seen.AddRange(Messages.Where(Function(m) Not m.StartsWith("Are you sure")))

            ' With the API key blanked, the next Check stops at the missing-settings warning
            ' before any confirmation, since the steps give no Continue? answer.
            Exec(strFile, "UPDATE Settings SET apiKey = ''")
            reg = StartRegister("dGVzdDprZXk=")
            Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(strFile)),
                  Check("Alan Bell"), Answer("Warning", "OK"), OnWindow(strLic, Sub(f) f.Close()))
            seen.AddRange(Messages)
        Finally
            reg.Kill()
        End Try
        Assert.Equal(strBefore, Saved(strFile))

        Exec(strFile, "UPDATE Settings SET apiKey = 'test-api-key', encExp = strftime('%d/%m/%Y %H:%M:%S', 'now', 'localtime', '+1 hours')")
        Drive(Sub() clsGrdLcm.clsLcCk.ChkLic(ConStr(strFile)),
              Check("Alan Bell"), Answer("Continue?", "Yes"), Answer("Error", "OK"), OnWindow(strLic, Sub(f) f.Close()))
        seen.Add(Messages(1))
        ' Only the guard rows are compared, since the test itself rewrote encExp.
        Assert.Equal(strBefore.Take(7), Saved(strFile).Take(7))

        Assert.Equal({"Select one or more guards then try again!",
                      "Obtaining a validation key was rejected, check your consumer and encoded keys then try again!",
                      "An error has occurred while attempting to obtain a validation key, try again later!",
                      "Could not find the appropriate settings to perform an auto licence check." & vbNewLine & "You must obtain the required information to perform an auto licnece check!",
                      "Could not connect to verify the selected licences, try again later!"}, seen)
    End Sub
End Class
