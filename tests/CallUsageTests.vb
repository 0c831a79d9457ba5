Imports System.Reflection
Imports CallUsage

' Drives the program's own forms under Mono and Xvfb. Each test writes its own call log (CALLLOG),
' starts with no saved settings, and answers message boxes from a timer.
Public Class CallUsageTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh temporary file for each test instance; the constructor points CALLLOG at it, so
    ''' every read of the call log sees only what WriteLog put there.
    ''' </summary>
    Private ReadOnly sLogFile As String = IO.Path.GetTempFileName()
    Private ReadOnly sBoxes As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so it still fires while a modal message box
    ''' runs its own message loop and can answer it.
    ''' </summary>
    Private ReadOnly tBoxes As New Timer With {.Interval = 100}
    Private ReadOnly tLists As New List(Of Timer)
    ''' <summary>
    ''' The answer given to each message box from then on; a test may change it partway, as
    ''' ListKeysCallCopyAndClose does to decline its second call.
    ''' </summary>
    Private zAnswer As DialogResult = DialogResult.Yes

    ' Newest first: local outgoing calls today of 20, 40, 50 and 200 seconds, an incoming and a missed
    ' one, and an outgoing call yesterday. The settings start at today for From and To, plan 0.
    Private ReadOnly sDay() As String = {
        CallLine(0, 12, 200, "Outgoing", "081-234-5678", "Chris"),
        CallLine(0, 11, 45, "Incoming", "0899999999", "Ann"),
        CallLine(0, 10, 50, "Outgoing", "0812345678"),
        CallLine(0, 9, 7, "Missed", "0877777777"),
        CallLine(0, 8, 40, "Outgoing", "0812345678"),
        CallLine(0, 7, 20, "Outgoing", "0812345678"),
        CallLine(-1, 7, 25, "Outgoing", "0812345678")}

    Public Sub New()
        ' Removing the saved settings key makes each test start from the form's defaults; passing
        ' False means a missing key is not an error.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\CallUsage", False)
        Environment.SetEnvironmentVariable("CALLLOG", sLogFile)
        ' iRecordCount and bUpdateMainPage are not fields of this class, so a new test instance
        ' does not reset them; setting them here keeps one test's state from leaking into the
        ' next.
        iRecordCount = -1
        bUpdateMainPage = False
        ' Answers every message box with zAnswer and keeps "caption|text".
        AddHandler tBoxes.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" Then
                                            sBoxes.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                            ' Setting DialogResult on a modal form closes it. Exit
                                            ' For answers at most one box per tick, and any
                                            ' further box waits for the next tick, 100 ms later.
                                            f.DialogResult = zAnswer
                                            Exit For
                                        End If
                                    Next
                                End Sub
        tBoxes.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tBoxes.Stop()
        tLists.ForEach(Sub(t) t.Stop())
        ' OpenForms is copied to a list first, because disposing a form removes it from the
        ' collection being walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        IO.File.Delete(sLogFile)
    End Sub

    Private Shared Function CallLine(ByVal iDay As Integer, ByVal iHour As Integer, ByVal iSec As Integer, ByVal sType As String, ByVal sNumber As String, Optional ByVal sName As String = "") As String
        ' Midnight today in local time, shifted by iDay days and iHour hours, then made UTC. For
        ' example, (-1, 7, 25) starts yesterday at 07:00 local and ends 25 seconds later. "o"
        ' writes round-trip ISO 8601, which the call log reader parses back to UTC.
        Dim zStart As DateTime = Today.AddDays(iDay).AddHours(iHour).ToUniversalTime()
        Return zStart.ToString("o") & "," & zStart.AddSeconds(iSec).ToString("o") & "," & sType & "," & sNumber & "," & sName & ",m"
    End Function

    Private Sub WriteLog(ByVal sCalls As IEnumerable(Of String))
        IO.File.WriteAllLines(sLogFile, sCalls)
    End Sub

    ' Sends a key as the message loop does: a WM_KEYDOWN to PreProcessMessage, then to the control's WndProc.
    Private Shared Sub PressKey(ByVal c As Control, ByVal k As Keys)
        ' The key code travels in WParam and LParam is left zero.
        Dim m As Message = Message.Create(c.Handle, &H100, New IntPtr(k), IntPtr.Zero)
        ' A key that PreProcessMessage takes is not dispatched further, just as the message loop
        ' would stop there.
        If c.PreProcessMessage(m) Then Return
        ' WndProc is protected, so it is reached through reflection on the Control base type.
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {m})
    End Sub

    ' Runs act on the call list once it is shown modally, then closes it if act left it open.
    Private Sub OnList(ByVal act As Action(Of frmCallList))
        ' Each timer is kept in tLists so Dispose can stop any that never found a list.
        Dim t As New Timer With {.Interval = 100}
        tLists.Add(t)
        AddHandler t.Tick, Sub()
                               Dim f As frmCallList = Application.OpenForms.OfType(Of frmCallList)().FirstOrDefault()
                               If f Is Nothing Then Return
                               ' The timer is stopped before act runs, so a later tick cannot
                               ' start act again while act is still waiting on a message box.
                               t.Stop()
                               Try
                                   act(f)
                               Finally
                                   ' Closing the list in Finally ends its modal loop even when act
                                   ' throws; otherwise the click that opened the list would never
                                   ' return and the test would hang.
                                   If f.Visible Then f.Close()
                               End Try
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Rows(ByVal f As frmCallList) As List(Of String)
        ' Each row becomes its subitem texts joined with "|", in column order.
        Return f.lvCallList.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToList()
    End Function

    <Fact>
    Public Sub SavedSettingsComeBackAtStartAndCalculate()
        WriteLog(sDay)
        Dim f As New frmMain
        ' With no saved settings, calculate-on-start is off and the label keeps its opening text.
        Assert.False(f.chkCalOnStart.Checked)
        Assert.Equal(0, f.cbbPlan.SelectedIndex)
        Assert.Equal("hello...", f.lbUsed.Text)

        f.dtStartDate.Value = Today.AddDays(-3)
        f.chkCalOnStart.Checked = True
        f.chkOutgoing.Checked = False
        f.chkIncoming.Checked = True
        f.chkMissed.Checked = True
        f.cbbPlan.SelectedIndex = 3
        f.btnSave.PerformClick()
        f.Dispose()

        ' Reloading from the registry with calculate-on-start ticked calculates straight away.
        ' Only the incoming 45 s and missed 7 s calls count, which gives 0:52 from 0 outgoing
        ' calls over four days, today-3 to today inclusive.
        f = New frmMain
        Assert.Equal(Today.AddDays(-3), f.dtStartDate.Value.Date)
        Assert.Equal(Today, f.dtEndDate.Value.Date)
        Assert.Equal({True, False, True, True}, {f.chkCalOnStart.Checked, f.chkOutgoing.Checked, f.chkIncoming.Checked, f.chkMissed.Checked})
        Assert.Equal(3, f.cbbPlan.SelectedIndex)
        Assert.StartsWith("Used 0:52 minute(s) from 0 out call(s) in 4 day(s)", f.lbUsed.Text)
    End Sub

    <Fact>
    Public Sub CalculateCountsTheRangeChecksDatesAndSkipsAnUnchangedLog()
        WriteLog({CallLine(0, 9, 10, "Outgoing", "0812345678"), CallLine(0, 8, 185, "Outgoing", "0812345678"),
                  CallLine(-1, 8, 25, "Outgoing", "0812345678"), CallLine(-3, 8, 100, "Outgoing", "0812345678")})
        Dim f As New frmMain
        f.btnCalculate.PerformClick()
        ' Plan 0 bills today's 10 s call as 30 and the 185 s call as is, so 30 + 185 = 215 s =
        ' 3:35. Yesterday's call and the one three days back fall outside the range.
        Assert.Equal("Used 3:35 minute(s) from 2 out call(s) in 1 day(s) with 0 day(s) to go.", f.lbUsed.Text)

        ' The log has not changed: only the time is refreshed, even though the range has.
        f.dtStartDate.Value = Today.AddDays(-2)
        f.dtEndDate.Value = Today.AddDays(-1)
        f.lbElapse.Text = ""
        f.btnCalculate.PerformClick()
        Assert.Equal("Used 3:35 minute(s) from 2 out call(s) in 1 day(s) with 0 day(s) to go.", f.lbUsed.Text)
        ' lbElapse was cleared above, so text that starts with "(" shows the time was written
        ' again.
        Assert.StartsWith("(", f.lbElapse.Text)

        f.mnuRecalculate.PerformClick()
        ' mnuRecalculate recounts even when the log has not changed. Yesterday's 25 s call rounds
        ' up to 30 s, and no "to go" clause appears because the range ends before today.
        Assert.Equal("Used 0:30 minute(s) from 1 out call(s) in 2 day(s).", f.lbUsed.Text)

        f.dtEndDate.Value = Today.AddDays(-3)
        f.mnuRecalculate.PerformClick()
        ' Both an end date before the start date and a range that begins in the future are
        ' rejected with the same message.
        Assert.Equal("Error: Please check the From and To date.", f.lbUsed.Text)
        f.dtStartDate.Value = Today.AddDays(1)
        f.dtEndDate.Value = Today.AddDays(2)
        f.mnuRecalculate.PerformClick()
        Assert.Equal("Error: Please check the From and To date.", f.lbUsed.Text)
    End Sub

    <Fact>
    Public Sub KeysInTheMainWindowCalculateAndOpenTheLists()
        WriteLog(sDay)
        Dim f As New frmMain
        ' Plan 0 on today's local outgoing calls: 30 + 40 + 50 + 200 = 320 s = 5:20.
        PressKey(f.chkMissed, Keys.Enter)
        Assert.StartsWith("Used 5:20 minute(s) from 4 out call(s)", f.lbUsed.Text)
        Dim sTitles As New List(Of String)
        ' OnList has to be armed before the key press, because the list opens modally and PressKey
        ' only returns once it has closed.
        OnList(Sub(l) sTitles.Add(l.Text))
        PressKey(f.chkMissed, Keys.Down)
        OnList(Sub(l) sTitles.Add(l.Text))
        PressKey(f.chkMissed, Keys.Up)
        Assert.Equal({"Call Usage", "Call History"}, sTitles)
    End Sub

    <Fact>
    Public Sub PlansBillOutgoingCallsByTheirRules()
        WriteLog(sDay)
        Dim f As New frmMain
        Dim sUsed As New List(Of String)
        For iPlan As Integer = 0 To 3
            f.cbbPlan.SelectedIndex = iPlan
            f.mnuRecalculate.PerformClick()
            ' LF splits off the first line, the usage total. Plan 1 frees 120 s of the 200 s call
            ' (200 s total). Plan 2 bills each short call as 60 s (380 s). Plan 3 rounds 200 s up
            ' to 240 s (420 s).
            sUsed.Add(f.lbUsed.Text.Split(LF)(0))
        Next
        Assert.Equal({"Used 5:20 minute(s) from 4 out call(s) in 1 day(s) with 0 day(s) to go.",
                      "Used 3:20 minute(s) from 4 out call(s) in 1 day(s) with 0 day(s) to go.",
                      "Used 6:20 minute(s) from 4 out call(s) in 1 day(s) with 0 day(s) to go.",
                      "Used 7:00 minute(s) from 4 out call(s) in 1 day(s) with 0 day(s) to go."}, sUsed)

        ' "DTAC - My": the fourth local call of the day is free for 120 of its 200 seconds.
        f.cbbPlan.SelectedIndex = 1
        f.mnuRecalculate.PerformClick()
        Assert.Equal({"Not include 2:00 minute(s) from 1 free call(s)", "You've made 4 call(s) today"}, f.lbUsed.Text.Split(LF).Skip(1))

        ' Incoming and missed calls add their raw 45 and 7 seconds once ticked.
        f.chkIncoming.Checked = True
        f.chkMissed.Checked = True
        f.mnuRecalculate.PerformClick()
        ' 200 + 45 + 7 = 252 s = 4:12.
        Assert.StartsWith("Used 4:12 minute(s) from 4 out call(s)", f.lbUsed.Text)

        ' An international fourth call is not free, and three local calls announce the next free one.
        sDay(0) = CallLine(0, 12, 200, "Outgoing", "00812345678")
        WriteLog(sDay)
        ' A number starting with 00 is not local, so the 200 s call is billed in full: 320 + 52 =
        ' 372 s = 6:12. Only three local calls are counted.
        f.mnuRecalculate.PerformClick()
        Assert.Equal({"Used 6:12 minute(s) from 4 out call(s) in 1 day(s) with 0 day(s) to go.",
                      "Not include 0:00 minute(s) from 0 free call(s)", "You've made 3 call(s) today",
                      "The next call will be *FREE* for 2 minutes !!!"}, f.lbUsed.Text.Split(LF))
    End Sub

    <Fact>
    Public Sub CallUsageListsTheRangeNewestFirstWithFreeCalls()
        WriteLog(sDay)
        Dim f As New frmMain
        f.cbbPlan.SelectedIndex = 1
        f.chkIncoming.Checked = True
        Dim sRows As List(Of String) = Nothing
        OnList(Sub(l) sRows = Rows(l))
        f.mnuCallUsage.PerformClick()
        ' Plan 1 shows the freed call at 3:20 with type F. The missed call drops out because
        ' chkMissed is left off. A named call shows its name, and an unnamed one shows its number.
        Assert.Equal({Format(Today.AddHours(12), "d/M H:mm") & "|Chris|F|3:20|081-234-5678|m",
                      Format(Today.AddHours(11), "d/M H:mm") & "|Ann|I|0:45|0899999999|m",
                      Format(Today.AddHours(10), "d/M H:mm") & "|0812345678|O|0:50|0812345678|m",
                      Format(Today.AddHours(8), "d/M H:mm") & "|0812345678|O|0:40|0812345678|m",
                      Format(Today.AddHours(7), "d/M H:mm") & "|0812345678|O|0:20|0812345678|m"}, sRows)
    End Sub

    <Fact>
    Public Sub CallHistoryListsEachCallerOnceUpTo18()
        ' Forty incoming calls, each number used twice through i \ 2, with only i = 2 named.
        ' Number 812345601 therefore lists once as "Bo" and once bare, and 17 numbers plus "Bo"
        ' fill the 18 rows, ending at 812345616.
        WriteLog(Enumerable.Range(0, 40).Select(Function(i) CallLine(0, 0, 60, "Incoming", CStr(812345600 + i \ 2), If(i = 2, "Bo", ""))))
        Dim f As New frmMain
        Dim sRows As List(Of String) = Nothing
        OnList(Sub(l) sRows = Rows(l))
        f.mnuCallHistory.PerformClick()
        Assert.Equal(18, sRows.Count)
        Assert.Equal({"812345600", "Bo", "812345601", "812345602"}, sRows.Take(4).Select(Function(r) r.Split("|"c)(1)))
        Assert.EndsWith("|812345616|m", sRows(17))
    End Sub

    <Fact>
    Public Sub ListKeysCallCopyAndClose()
        WriteLog(sDay)
        Dim f As New frmMain
        Dim zOut As New IO.StringWriter
        Dim zStdOut As IO.TextWriter = Console.Out
        Dim bClosedByLeft As Boolean
        Console.SetOut(zOut)
        OnList(Sub(l)
                   ' Only the plan 0 outgoing rows are listed, so row 2 is the 08:00 call. It is
                   ' declined, which leaves Chris's call as the only MakeCall line.
                   l.lvCallList.Items(0).Focused = True
                   PressKey(l.lvCallList, Keys.Enter)
                   zAnswer = DialogResult.No
                   l.lvCallList.Items(2).Focused = True
                   PressKey(l.lvCallList, Keys.Enter)
                   l.lvCallList.Items(0).Focused = True
                   ' Right on the focused row copies its name to the clipboard, and Left closes
                   ' the list.
                   PressKey(l.lvCallList, Keys.Right)
                   PressKey(l.lvCallList, Keys.Left)
                   bClosedByLeft = Not l.Visible
               End Sub)
        f.mnuCallUsage.PerformClick()
        Console.SetOut(zStdOut)
        Assert.Equal({"Make A Call|Call ""Chris""" & LF & "at 081-234-5678 (m) ?", "Make A Call|Call ""0812345678"" ?"}, sBoxes)
        Assert.Equal("MakeCall: 081-234-5678 (Chris)", zOut.ToString().Trim())
        Assert.Equal("Chris", Clipboard.GetText())
        Assert.True(bClosedByLeft)
    End Sub

    <Fact>
    Public Sub ExportWritesTheListedRows()
        WriteLog(sDay)
        Dim f As New frmMain
        ' Export is run from inside the modal list, and its confirmation box is answered by the
        ' tBoxes timer.
        OnList(Sub(l) l.mnuExport.PerformClick())
        f.mnuCallUsage.PerformClick()
        Assert.Equal({"Call Usage|Exported to \CallUsage.csv"}, sBoxes)
        Assert.Equal({"Date/Time,Name/Number,Call Type,Duration,Number,Number Type",
                      Format(Today.AddHours(12), "d/M H:mm") & ",Chris,O,3:20,081-234-5678,m",
                      Format(Today.AddHours(10), "d/M H:mm") & ",0812345678,O,0:50,0812345678,m",
                      Format(Today.AddHours(8), "d/M H:mm") & ",0812345678,O,0:40,0812345678,m",
                      Format(Today.AddHours(7), "d/M H:mm") & ",0812345678,O,0:20,0812345678,m"}, IO.File.ReadAllLines("\CallUsage.csv"))
    End Sub

    <Fact>
    Public Sub InfoAndAboutShowTheirMessages()
        Dim f As New frmMain
        f.btnInfo.PerformClick()
        f.mnuAbout.PerformClick()
        Assert.Equal({"Call Usage|DTAC - Happy => 30 Seconds Minimum" & LF & LF & "DTAC - My => 30 Seconds Minimum, Call 3 Free 1" & LF & LF & "DTAC - ZAD => 60 Seconds Minimum" & LF & LF & "GSM => 60 Seconds Round-up",
                      "About|Call Usage" & LF & "Version 0.7.1 Beta" & LF & "22 March 2005" & LF & "by mw"}, sBoxes)
    End Sub

    <Fact>
    Public Sub ListActivatedAfterALogChangeRebuildsAndMainRecounts()
        ' The log starts without the 200 s call: 30 + 40 + 50 = 120 s = 2:00.
        WriteLog(sDay.Skip(1))
        Dim f As New frmMain
        f.btnCalculate.PerformClick()
        Assert.StartsWith("Used 2:00 minute(s) from 3 out call(s)", f.lbUsed.Text)
        Dim iRows As Integer
        OnList(Sub(l)
                   WriteLog(sDay)
                   ' OnActivated is raised by hand after the log grows, so the list rebuilds to
                   ' four rows; the main form must still recount afterwards.
                   GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(l, New Object() {EventArgs.Empty})
                   iRows = l.lvCallList.Items.Count
               End Sub)
        f.mnuCallUsage.PerformClick()
        Assert.Equal(4, iRows)
        f.btnCalculate.PerformClick()
        Assert.StartsWith("Used 5:20 minute(s) from 4 out call(s)", f.lbUsed.Text)
    End Sub

    <Fact>
    Public Sub Module1Rules()
        Assert.Equal({"2:05", "12:34"}, {SecToMin(125), SecToMin(754)})
        ' Nine characters of any kind, else 9 to 12 digits not starting with 00.
        Assert.Equal({True, True, False, False, True, False},
                     {IsLocalNumber("+66-12345"), IsLocalNumber("(081) 234-5678"), IsLocalNumber("0081234567"),
                      IsLocalNumber("12345678"), IsLocalNumber("123456789012"), IsLocalNumber("1234567890123")})
        WriteLog(sDay)
        ' The first check sees a new log and the second sees it unchanged.
        Assert.Equal({True, False}, {CallLogChanged(), CallLogChanged()})
        ' Same count, newer first call.
        sDay(0) = CallLine(0, 13, 200, "Outgoing", "0812345678")
        WriteLog(sDay)
        Assert.True(CallLogChanged())
    End Sub
End Class
