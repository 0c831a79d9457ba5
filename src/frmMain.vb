' Main window of a phone call-usage calculator: it reads the device call log through OpenNETCF,
' totals call seconds in a chosen date range and shows a summary label. Calculate walks the log
' oldest to newest inside the range. It passes each outgoing call through AdjustDuration, which
' applies the billing rule of the plan selected in cbbPlan and updates the counters iCallCount,
' iFreeCount, iFreeMinutes and iTodayCount, so Calculate must reset those counters before the
' walk. Settings persist in the current-user registry through SaveRegistry and ReadRegistry.
' ViewCallList hands the range and filters to frmCallList through fields set before the list
' opens.
Imports System.Math
Imports OpenNETCF
Imports OpenNETCF.Phone
Imports OpenNETCF.Win32
Imports OpenNETCF.Win32.Registry


Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.Show()
        ' Settings are loaded before the optional first calculation, so the date range, filters
        ' and plan it uses come from the registry rather than the designer defaults.
        ReadRegistry()
        If chkCalOnStart.Checked Then CheckBeforeCalculate()
        Me.Focus()
    End Sub

    Public Shared Sub Main()
        ' Entry point; the message loop runs until this form closes.
        Application.Run(New frmMain)
    End Sub 'Main

    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        CheckBeforeCalculate()
    End Sub

    Private Sub CheckBeforeCalculate()
        ' Or does not short-circuit, so CallLogChanged runs on every call even when
        ' bUpdateMainPage is already set; without a recalculation only the timestamp label is
        ' refreshed.
        If CallLogChanged() Or bUpdateMainPage Then
            'update main page if call log changed or main page return from call history
            Calculate()
        Else
            lbElapse.Text = "(" & Now & ")"
            Me.Focus()
        End If
    End Sub

    Private Sub Calculate()
        ' DateValue drops the time of day, so only calendar dates are compared when rejecting a
        ' From date in the future or a To date before From.
        If DateValue(dtStartDate.Value) > Today Or DateValue(dtEndDate.Value) < DateValue(dtStartDate.Value) Then
            lbUsed.Text = "Error: Please check the From and To date."
        Else

            Dim nTick As Integer = EnvironmentEx.TickCount

            Dim dShow, dValue, dThisDate As DateTime
            Dim i, nCallType, StartIndex, EndIndex As Integer

            lbUsed.Text = "Calculating..."
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor

            Dim clog As New CallLog
            Dim sCall As String
            Dim nDur As Integer = 0

            ' AdjustDuration updates these counters, so they must start at zero on each pass or
            ' totals would accumulate across runs.
            iCallCount = 0
            iFreeCount = 0
            iFreeMinutes = 0
            iTodayCount = 0

            'only retrieve data in the date range

            StartIndex = clog.Count - 1
            EndIndex = 0
            ' The scan assumes index 0 is the newest entry. StartIndex becomes the entry just
            ' newer than the first one dated before From, or the oldest entry when none is older.
            ' If entry 0 already predates From, StartIndex is -1 and the loop below does not run.
            For i = 0 To clog.Count - 1
                If DateValue(clog.Item(i).StartTime.ToLocalTime) < DateValue(dtStartDate.Value) Then
                    StartIndex = i - 1
                    Exit For
                End If
            Next i

            ' Stepping from StartIndex down to 0 visits calls oldest first, which AdjustDuration
            ' needs in order to count calls per day. The first entry past the To date ends the
            ' walk because every lower index is newer.
            For i = StartIndex To EndIndex Step -1
                dThisDate = clog.Item(i).StartTime.ToLocalTime
                dValue = DateValue(dThisDate)
                If dValue <= DateValue(dtEndDate.Value) Then
                    nCallType = clog.Item(i).CallType
                    ' dShow holds the date of the previous outgoing call, so dValue = dShow tells
                    ' AdjustDuration whether this call falls on the same day; dShow starts as
                    ' Nothing, so the first outgoing call counts as a new day.
                    If nCallType = CallType.Outgoing And chkOutgoing.Checked Then
                        'Out Call
                        nDur += AdjustDuration(DateDiff(DateInterval.Second, dThisDate, clog.Item(i).EndTime.ToLocalTime), dValue = dShow, IsLocalNumber(clog.Item(i).Number))
                        dShow = dValue

                    End If
                    ' Incoming and missed calls are added at their raw length, with no plan rule
                    ' and no change to any call counter.
                    If (nCallType = CallType.Incoming And chkIncoming.Checked) Or (nCallType = CallType.Missed And chkMissed.Checked) Then
                        'In Call
                        nDur += DateDiff(DateInterval.Second, dThisDate, clog.Item(i).EndTime.ToLocalTime)

                    End If

                Else
                    Exit For 'out of date range, skip the rest
                End If
            Next i

            sCall = "Used " & SecToMin(nDur) & " minute(s) from " & iCallCount & " out call(s) in "

            ' Example: From the 1st, today the 10th and To the 31st gives 10 day(s), counted
            ' inclusively, with 21 day(s) to go.
            If DateValue(dtEndDate.Value) >= Today Then
                'if now count not included today
                sCall = sCall & DateDiff(DateInterval.Day, DateValue(dtStartDate.Value), Today) + 1 & " day(s) with " & DateDiff(DateInterval.Day, Today, DateValue(dtEndDate.Value)) & " day(s) to go."
            Else
                ' For a past range, the day count runs only up to the date of the last outgoing
                ' call, or to the To date when no outgoing call was counted.
                If dShow = Nothing Then dShow = DateValue(dtEndDate.Value)
                sCall = sCall & DateDiff(DateInterval.Day, DateValue(dtStartDate.Value), dShow) + 1 & " day(s)."
            End If

            ' Index 1 is the plan with every fourth local call of a day free. iFreeMinutes holds
            ' seconds, like nDur, since both go through SecToMin.
            If chkOutgoing.Checked And cbbPlan.SelectedIndex = 1 Then
                sCall = sCall & vbLf & "Not include " & SecToMin(iFreeMinutes) & " minute(s) from " & iFreeCount & " free call(s)"
                If dShow = DateValue(Today) Then
                    sCall = sCall & vbLf & "You've made " & iTodayCount & " call(s) today"

                    ' An iTodayCount of 3, 7, 11 and so on means the next local call that day is
                    ' the fourth of a group, which AdjustDuration bills as free.
                    If (iTodayCount Mod 4) = 3 Then
                        sCall = sCall & vbLf & "The next call will be *FREE* for 2 minutes !!!"
                    End If
                ElseIf DateValue(dtEndDate.Value) >= Today Then
                    sCall = sCall & vbLf & "You've made 0 call today"
                End If
            End If
            lbUsed.Text = sCall
            lbElapse.Text = "(" & Format((EnvironmentEx.TickCount - nTick) / 1000, "0.000") & " Second)"
            ' Clearing the flag lets CheckBeforeCalculate skip the next pass unless the call log
            ' changes or the flag is set again.
            bUpdateMainPage = False
            clog.Dispose()
            Me.Focus()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Returns the billed seconds for one outgoing call under the selected plan. A zero-length call
    ''' bills 0 and is not counted. On a new day it resets iTodayCount to 0, and because the caller
    ''' still records its date, the next local call that day counts as 1.
    ''' </summary>
    Private Function AdjustDuration(ByVal Sec As Integer, ByVal bSameDate As Boolean, ByVal bIsLocalNumber As Boolean) As Integer
        If Sec = 0 Then
            AdjustDuration = 0
            If Not bSameDate Then iTodayCount = 0
            Exit Function
        End If

        iCallCount = iCallCount + 1

        Select Case cbbPlan.SelectedIndex
            Case 0 ' DTAC - Happy
                ' Example: a 12-second call bills 30; a 45-second call bills 45.
                If Sec < 30 Then AdjustDuration = 30 Else AdjustDuration = Sec
            Case 1 'DTAC - My
                ' Only local calls on the same day as the previous outgoing call advance
                ' iTodayCount; the first outgoing call of a day sets it to 1 whatever the number.
                If bSameDate Then
                    If bIsLocalNumber Then
                        iTodayCount = iTodayCount + 1
                        ' Every fourth counted call is free for up to 120 seconds. Example: a
                        ' 150-second call bills 30 and adds 120 to iFreeMinutes; an 80-second call
                        ' bills 0 and adds 80; a 10-second call bills 0 and adds the 30-second
                        ' minimum.
                        If iTodayCount Mod 4 = 0 Then
                            If Sec < 30 Then
                                AdjustDuration = 0
                                iFreeMinutes = iFreeMinutes + 30
                            ElseIf Sec < 120 Then
                                AdjustDuration = 0
                                iFreeMinutes = iFreeMinutes + Sec
                            Else
                                AdjustDuration = Sec - 120
                                iFreeMinutes = iFreeMinutes + 120
                            End If
                            iFreeCount = iFreeCount + 1
                            'count total free duration usage for the day
                        Else
                            If Sec < 30 Then AdjustDuration = 30 Else AdjustDuration = Sec
                        End If
                    Else 'not local number
                        If Sec < 30 Then AdjustDuration = 30 Else AdjustDuration = Sec
                    End If
                Else
                    iTodayCount = 1
                    If Sec < 30 Then AdjustDuration = 30 Else AdjustDuration = Sec
                End If
            Case 2 ' DTAC - ZAD
                If Sec < 60 Then AdjustDuration = 60 Else AdjustDuration = Sec
            Case 3 ' GSM - round up
                ' Rounds up to whole minutes: 61 seconds bills 120, and 120 bills 120. An index
                ' outside 0 to 3 matches no case, so the call bills 0 while still counted.
                If (Sec Mod 60) = 0 Then
                    AdjustDuration = Sec
                Else
                    AdjustDuration = (Sec \ 60) * 60 + 60
                End If
        End Select

    End Function

    Private Sub SaveRegistry()
        ' CreateSubKey opens the key or makes it if absent, and every value is stored as text.
        ' ReadRegistry reads the same names back, so renaming one here, including Missing for the
        ' missed-call box, needs the same change there.
        Dim oKey = CurrentUser.CreateSubKey("Software\CallUsage")
        oKey.SetValue("CalOnStart", Format(chkCalOnStart.Checked))
        oKey.SetValue("StartDate", Format(DateValue(dtStartDate.Value)))
        oKey.SetValue("EndDate", Format(DateValue(dtEndDate.Value)))
        oKey.SetValue("Outgoing", Format(chkOutgoing.Checked))
        oKey.SetValue("Incoming", Format(chkIncoming.Checked))
        oKey.SetValue("Missing", Format(chkMissed.Checked))
        oKey.SetValue("Plan", Format(cbbPlan.SelectedIndex))
        oKey.Close()
    End Sub

    Private Sub ReadRegistry()
        ' On the first run the key is empty, so each GetValue falls back to its default: today's
        ' date for both ends, outgoing calls only, and plan 0.
        Dim oKey = CurrentUser.CreateSubKey("Software\CallUsage")
        chkCalOnStart.Checked = CType(oKey.GetValue("CalOnStart", False), Boolean)
        dtStartDate.Value = CType(oKey.GetValue("StartDate", Today), DateTime)
        dtEndDate.Value = CType(oKey.GetValue("EndDate", Today), DateTime)
        chkOutgoing.Checked = CType(oKey.GetValue("Outgoing", True), Boolean)
        chkIncoming.Checked = CType(oKey.GetValue("Incoming", False), Boolean)
        chkMissed.Checked = CType(oKey.GetValue("Missing", False), Boolean)
        cbbPlan.SelectedIndex = CType(oKey.GetValue("Plan", "0"), Integer)
        oKey.Close()
        ' The device name from the machine-wide Platform key is kept in sDeviceName for use
        ' outside this method.
        oKey = LocalMachine.CreateSubKey("Platform")
        sDeviceName = CType(oKey.GetValue("Name", ""), String)
        oKey.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveRegistry()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim sAbout As String = "Call Usage" & vbLf & "Version 0.7.1 Beta" & vbLf & "22 March 2005" & vbLf & "by mw"
        MsgBox(sAbout, MsgBoxStyle.Information, "About")
    End Sub

    ''' <summary>
    ''' ViewCallUsage copies the current range, filters and plan into the fields read by frmCallList.
    ''' ViewCallHistory keeps the values left from the last copy.
    ''' </summary>
    Private Sub ViewCallList(ByVal bViewType As Integer)
        ' Any value other than ViewCallUsage leaves zFrom, zTo, the filter fields and iPlanIndex
        ' as they were.
        If bViewType = ViewCallUsage Then
            'If bViewType = ViewCallHistory then no need below
            zFrom = DateValue(dtStartDate.Value)
            zTo = DateValue(dtEndDate.Value)
            zOutgoing = chkOutgoing.Checked
            zIncoming = chkIncoming.Checked
            zMissing = chkMissed.Checked
            iPlanIndex = cbbPlan.SelectedIndex
        End If
        iViewType = bViewType
        Dim oFormList As New frmCallList
        ' ShowDialog blocks until the list closes, so Dispose runs only after the user leaves it;
        ' coming back activates this form again, which can recalculate through frmMain_Activated.
        oFormList.ShowDialog()
        oFormList.Dispose()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' The lines follow the order of the case comments in AdjustDuration, indices 0 to 3.
        Dim sInfo As String = "DTAC - Happy => 30 Seconds Minimum" & vbLf & vbLf & "DTAC - My => 30 Seconds Minimum, Call 3 Free 1" & vbLf & vbLf & "DTAC - ZAD => 60 Seconds Minimum" & vbLf & vbLf & "GSM => 60 Seconds Round-up"
        MsgBox(sInfo, MsgBoxStyle.OkOnly, "Call Usage")
    End Sub


    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ProcessKeyDown(e)
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' The arrows that ProcessKeyDown uses reach KeyDown (KeyPreview) instead of moving the focus.
        If keyData = Keys.Up Or keyData = Keys.Down Or keyData = Keys.Left Then Return False
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub ProcessKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Key values 200 and 201 share branches with Enter and Left; Enter recalculates only when
        ' CheckBeforeCalculate finds a reason.
        Select Case e.KeyValue
            Case 200, Keys.Enter
                CheckBeforeCalculate()
            Case 201, Keys.Left
                Me.Hide()
                Me.Show()
            Case Keys.Down
                ViewCallList(ViewCallUsage)
            Case Keys.Up
                ViewCallList(ViewCallHistory)
        End Select
    End Sub


    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Runs on each activation, including the return from the call list dialog, so the summary
        ' can pick up a call-log change or a set bUpdateMainPage.
        If chkCalOnStart.Checked Then CheckBeforeCalculate()
    End Sub

    Private Sub mnuCallUsage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCallUsage.Click
        ViewCallList(ViewCallUsage)
    End Sub

    Private Sub mnuCallHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCallHistory.Click
        ViewCallList(ViewCallHistory)
    End Sub

    Private Sub mnuRecalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecalculate.Click
        ' Calls Calculate directly, so this menu forces a full pass even when the log is
        ' unchanged.
        Calculate()
    End Sub
End Class
