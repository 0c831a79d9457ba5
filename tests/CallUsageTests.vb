Imports System.Reflection
Imports CallUsage

' Drives the program's own forms under Mono and Xvfb. Each test writes its own call log (CALLLOG),
' starts with no saved settings, and answers message boxes from a timer.
Public Class CallUsageTests
    Implements IDisposable

    Private ReadOnly sLogFile As String = IO.Path.GetTempFileName()
    Private ReadOnly sBoxes As New List(Of String)
    Private ReadOnly tBoxes As New Timer With {.Interval = 100}
    Private ReadOnly tLists As New List(Of Timer)
    Private zAnswer As DialogResult = DialogResult.Yes

    ' Outgoing local calls today of 20, 40, 50 and 200 seconds, an incoming and a missed one; newest first.
    Private ReadOnly sDay() As String = {
        CallLine(0, 12, 200, "Outgoing", "081-234-5678", "Chris"),
        CallLine(0, 11, 45, "Incoming", "0899999999", "Ann"),
        CallLine(0, 10, 50, "Outgoing", "0812345678"),
        CallLine(0, 9, 7, "Missed", "0877777777"),
        CallLine(0, 8, 40, "Outgoing", "0812345678"),
        CallLine(0, 7, 20, "Outgoing", "0812345678"),
        CallLine(-1, 7, 25, "Outgoing", "0812345678")}

    Public Sub New()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\CallUsage", False)
        Environment.SetEnvironmentVariable("CALLLOG", sLogFile)
        iRecordCount = -1
        bUpdateMainPage = False
        ' Answers every message box with zAnswer and keeps "caption|text".
        AddHandler tBoxes.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" Then
                                            sBoxes.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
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
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        IO.File.Delete(sLogFile)
    End Sub

    Private Shared Function CallLine(ByVal iDay As Integer, ByVal iHour As Integer, ByVal iSec As Integer, ByVal sType As String, ByVal sNumber As String, Optional ByVal sName As String = "") As String
        Dim zStart As DateTime = Today.AddDays(iDay).AddHours(iHour).ToUniversalTime()
        Return zStart.ToString("o") & "," & zStart.AddSeconds(iSec).ToString("o") & "," & sType & "," & sNumber & "," & sName & ",m"
    End Function

    Private Sub WriteLog(ByVal sCalls As IEnumerable(Of String))
        IO.File.WriteAllLines(sLogFile, sCalls)
    End Sub

    Private Shared Function NewMain(ByVal iPlan As Integer, Optional ByVal iFrom As Integer = 0, Optional ByVal iTo As Integer = 0) As frmMain
        Dim f As New frmMain
        f.cbbPlan.SelectedIndex = iPlan
        f.dtStartDate.Value = Today.AddDays(iFrom)
        f.dtEndDate.Value = Today.AddDays(iTo)
        Return f
    End Function

    ' Sends a key as the message loop does: a WM_KEYDOWN to PreProcessMessage, then to the control's WndProc.
    Private Shared Sub PressKey(ByVal c As Control, ByVal k As Keys)
        Dim m As Message = Message.Create(c.Handle, &H100, New IntPtr(k), IntPtr.Zero)
        If c.PreProcessMessage(m) Then Return
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {m})
    End Sub

    ' Runs act on the call list once it is shown modally, then closes it if act left it open.
    Private Sub OnList(ByVal act As Action(Of frmCallList))
        Dim t As New Timer With {.Interval = 100}
        tLists.Add(t)
        AddHandler t.Tick, Sub()
                               Dim f As frmCallList = Application.OpenForms.OfType(Of frmCallList)().FirstOrDefault()
                               If f Is Nothing Then Return
                               t.Stop()
                               Try
                                   act(f)
                               Finally
                                   If f.Visible Then f.Close()
                               End Try
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Rows(ByVal f As frmCallList) As List(Of String)
        Return f.lvCallList.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToList()
    End Function

    <Fact>
    Public Sub SavedSettingsComeBackAtStartAndCalculate()
        WriteLog(sDay)
        Dim f As New frmMain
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
        Dim f As frmMain = NewMain(0)
        f.btnCalculate.PerformClick()
        Assert.Equal("Used 3:35 minute(s) from 2 out call(s) in 1 day(s) with 0 day(s) to go.", f.lbUsed.Text)

        ' The log has not changed: only the time is refreshed, even though the range has.
        f.dtStartDate.Value = Today.AddDays(-2)
        f.dtEndDate.Value = Today.AddDays(-1)
        f.lbElapse.Text = ""
        f.btnCalculate.PerformClick()
        Assert.Equal("Used 3:35 minute(s) from 2 out call(s) in 1 day(s) with 0 day(s) to go.", f.lbUsed.Text)
        Assert.StartsWith("(", f.lbElapse.Text)

        f.mnuRecalculate.PerformClick()
        Assert.Equal("Used 0:30 minute(s) from 1 out call(s) in 2 day(s).", f.lbUsed.Text)

        f.dtEndDate.Value = Today.AddDays(-3)
        f.mnuRecalculate.PerformClick()
        Assert.Equal("Error: Please check the From and To date.", f.lbUsed.Text)
        f.dtStartDate.Value = Today.AddDays(1)
        f.dtEndDate.Value = Today.AddDays(2)
        f.mnuRecalculate.PerformClick()
        Assert.Equal("Error: Please check the From and To date.", f.lbUsed.Text)
    End Sub

    <Fact>
    Public Sub KeysInTheMainWindowCalculateAndOpenTheLists()
        WriteLog(sDay)
        Dim f As frmMain = NewMain(0)
        PressKey(f.chkMissed, Keys.Enter)
        Assert.StartsWith("Used 5:20 minute(s) from 4 out call(s)", f.lbUsed.Text)
        Dim sTitles As New List(Of String)
        OnList(Sub(l) sTitles.Add(l.Text))
        PressKey(f.chkMissed, Keys.Down)
        OnList(Sub(l) sTitles.Add(l.Text))
        PressKey(f.chkMissed, Keys.Up)
        Assert.Equal({"Call Usage", "Call History"}, sTitles)
    End Sub

End Class
