Imports System.Reflection
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' Databases made from schema.sql, and modal dialogs driven as a user drives them: a timer started
''' before the modal call waits for each window in turn by its caption and acts on it.
''' </summary>
Module TestKit
    ''' <summary>The texts of the message boxes answered by the last Drive.</summary>
    Public Messages As New List(Of String)

    Function NewDb(ParamArray sql() As String) As String
        Dim strFile As String = IO.Path.GetTempFileName()
        Exec(strFile, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")) & String.Join(";", sql))
        Return strFile
    End Function

    Function ConStr(ByVal strFile As String) As String
        Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFile
    End Function

    Sub Exec(ByVal strFile As String, ByVal sql As String)
        Using con As New SqliteConnection("Data Source=" & strFile)
            con.Open()
            Using cmd As New SqliteCommand(sql, con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The rows of a query, each as its values joined by "|".</summary>
    Function Rows(ByVal strFile As String, ByVal sql As String) As String()
        Dim lst As New List(Of String)
        Using con As New SqliteConnection("Data Source=" & strFile)
            con.Open()
            Using rdr = New SqliteCommand(sql, con).ExecuteReader()
                While rdr.Read()
                    lst.Add(String.Join("|", Enumerable.Range(0, rdr.FieldCount).Select(Function(i) If(rdr.IsDBNull(i), "", If(rdr.GetDataTypeName(i) = "DATETIME", rdr.GetString(i), Convert.ToString(rdr.GetValue(i)))))))
                End While
            End Using
        End Using
        Return lst.ToArray
    End Function

    ''' <summary>A step: wait for the window with this caption, then act on it.</summary>
    Function OnWindow(ByVal strCaption As String, ByVal act As Action(Of Form)) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(strCaption, act)
    End Function

    ''' <summary>A step that records a message box's text and presses one of its buttons.</summary>
    Function Answer(ByVal strCaption As String, ByVal strButton As String) As Tuple(Of String, Action(Of Form))
        Return OnWindow(strCaption, Sub(f)
                                        Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                        f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = strButton).PerformClick()
                                    End Sub)
    End Function

    ''' <summary>
    ''' Runs start, which shows a modal dialog, and takes the steps in order, each on the top window.
    ''' When a step fails or its window doesn't come, the windows are closed and the test fails.
    ''' </summary>
    Sub Drive(ByVal start As Action, ParamArray steps() As Tuple(Of String, Action(Of Form)))
        Dim intStep As Integer = 0
        Dim failure As Exception = Nothing
        Dim dtEnd As Date = Now.AddSeconds(20)
        Dim tmr As New Timer With {.Interval = 50}
        Messages.Clear()
        AddHandler tmr.Tick,
            Sub()
                Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                If failure Is Nothing AndAlso Now > dtEnd Then failure = New TimeoutException("No window " & steps(Math.Min(intStep, steps.Length - 1)).Item1 & " over " & frm?.Text)
                If frm Is Nothing Then
                ElseIf failure IsNot Nothing Then
                    frm.Close()
                ElseIf intStep < steps.Length AndAlso frm.Text = steps(intStep).Item1 Then
                    Dim act As Action(Of Form) = steps(intStep).Item2
                    intStep += 1
                    ' Posted, so that a message box it opens doesn't hold up the timer.
                    frm.BeginInvoke(Sub()
                                        Try
                                            act(frm)
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                    End Sub)
                End If
            End Sub
        tmr.Start()
        start()
        tmr.Stop()
        If failure IsNot Nothing Then Throw New Exception("Step " & intStep & " failed", failure)
        Assert.Equal(steps.Length, intStep)
    End Sub

    Function Ctl(Of T As Control)(ByVal frm As Form, ByVal strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    Function Click(ByVal strButton As String) As Action(Of Form)
        Return Sub(f) Ctl(Of Button)(f, strButton).PerformClick()
    End Function
End Module
