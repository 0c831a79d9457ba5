' Fills a list view from the phone call log in one of two modes, chosen by iViewType when the form
' is built. History mode shows at most iMaxRow rows, one per distinct name or number. Usage mode
' shows calls between zFrom and zTo whose type flag is set, and can mark some local outgoing calls
' "F" for the plan in iPlanIndex. Each time the form is activated it refills only if
' CallLogChanged reports a change, and then sets bUpdateMainPage. Rows always hold date/time, name
' or number, type, duration, number and number type, and the key handling and export rely on those
' column positions.
Option Explicit On 

Imports System
Imports OpenNETCF
Imports OpenNETCF.Phone
Imports OpenNETCF.Windows.Forms
Imports System.Windows.Forms

Public Class frmCallList

    Private Const ExportFile As String = "\CallUsage.csv"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        lvCallList.Width = Screen.PrimaryScreen.WorkingArea.Width
        lvCallList.Height = 272

        ' Column 1 takes the width left after a fixed 157 pixels for the other columns.
        lvCallList.Columns(1).Width = Screen.PrimaryScreen.WorkingArea.Width - 157

        ' ViewCallUsage selects the usage view; any other value selects the history view.
        If iViewType = ViewCallUsage Then
            Me.Text = "Call Usage"
            ShowUsageList()
        Else
            Me.Text = "Call History"
            If sDeviceName = "P505" Then
                lvCallList.Height = Screen.PrimaryScreen.WorkingArea.Height \ 2
            End If
            ShowHistoryList()
        End If

        lvCallList.Focus()

    End Sub

    ''' <summary>
    ''' Lists log records in log order, skipping any whose displayed name is already listed, so each
    ''' contact appears once, taken from its first record in the log.
    ''' </summary>
    Private Sub ShowHistoryList()
        Dim i As Integer
        Dim sName As String
        Dim lvlRcd As ListViewItem
        Dim zTime As DateTime

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim zCallLog As CallLog = New CallLog()
        Dim iCount As Integer = 0

        lvCallList.Items.Clear()

        For i = 0 To zCallLog.Count - 1
            ' Stops once iMaxRow distinct rows are shown, even if more records remain.
            If iCount >= iMaxRow Then
                Exit For
            End If
            sName = zCallLog.Item(i).Name
            ' Records without a name fall back to the number, so duplicates are matched on
            ' whatever text column 1 shows.
            If sName = "" Then
                sName = zCallLog.Item(i).Number
            End If
            If bNameExists(sName) = False Then
                zTime = zCallLog.Item(i).StartTime.ToLocalTime()
                lvlRcd = New ListViewItem
                lvlRcd.Text = Format(zTime, "d/M H:mm")
                lvlRcd.SubItems.Add(sName)
                Select Case zCallLog.Item(i).CallType
                    Case CallType.Outgoing
                        lvlRcd.SubItems.Add("O")
                    Case CallType.Incoming
                        lvlRcd.SubItems.Add("I")
                    Case CallType.Missed
                        lvlRcd.SubItems.Add("M")
                End Select
                lvlRcd.SubItems.Add(SecToMin(DateDiff(DateInterval.Second, zTime, zCallLog.Item(i).EndTime.ToLocalTime)))
                lvlRcd.SubItems.Add(zCallLog.Item(i).Number)
                lvlRcd.SubItems.Add(zCallLog.Item(i).NameType)
                lvCallList.Items.Add(lvlRcd)
                lvlRcd = Nothing

                iCount = iCount + 1
            End If
        Next i
        zCallLog.Dispose()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Scans column 1 of every row; this stays short because history mode caps the list at iMaxRow
    ''' rows.
    ''' </summary>
    Private Function bNameExists(ByVal sName As String) As Boolean
        Dim Obj As Object

        For Each Obj In lvCallList.Items
            If CType(Obj, ListViewItem).SubItems.Item(1).Text = sName Then
                Return True
            End If
        Next Obj
        Return False

    End Function

    ''' <summary>
    ''' Walks the log backwards from the last record inside the date range to index 0, so rows are
    ''' processed oldest first and the per-day counter runs in time order.
    ''' </summary>
    Private Sub ShowUsageList()
        Dim i As Integer
        Dim iCallType As Integer

        Dim zTime As DateTime
        Dim zDate As DateTime
        Dim zPrevDate As DateTime

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim zCallLog As CallLog = New CallLog()

        iTodayCount = 0
        lvCallList.Items.Clear()

        ' If no record is older than zFrom, the whole log is walked.
        Dim iTop As Integer = zCallLog.Count - 1

        ' Locate the first record
        For i = 0 To zCallLog.Count - 1
            ' DateValue drops the time, so range checks compare dates only. For example, if index
            ' 3 is the first record before zFrom, iTop becomes 2 and indices 2, 1 and 0 are
            ' processed. If index 0 is already before zFrom, iTop is -1 and no rows are added.
            If DateValue(zCallLog.Item(i).StartTime.ToLocalTime()) < zFrom Then
                iTop = i - 1
                Exit For
            End If
        Next i

        ' Assign call rate and fill listview columns
        For i = iTop To 0 Step -1
            zTime = zCallLog.Item(i).StartTime.ToLocalTime()
            zDate = DateValue(zTime)

            ' Because the walk moves toward newer records, the first date past zTo ends the loop.
            If zDate <= zTo Then
                If zDate >= zFrom Then
                    iCallType = zCallLog.Item(i).CallType

                    If (iCallType = CallType.Outgoing And zOutgoing) Or _
                       (iCallType = CallType.Incoming And zIncoming) Or _
                       (iCallType = CallType.Missed And zMissing) Then

                        Dim lvlRcd As ListViewItem = New ListViewItem

                        lvlRcd.Text = Format(zTime, "d/M H:mm")
                        If zCallLog.Item(i).Name <> "" Then
                            lvlRcd.SubItems.Add(zCallLog.Item(i).Name)
                        Else
                            lvlRcd.SubItems.Add(zCallLog.Item(i).Number)
                        End If
                        ' zPrevDate starts at the default date, so the first row shown resets the
                        ' counter. It is updated only for rows that pass the filters.
                        If zPrevDate <> zDate Then iTodayCount = 0

                        Select Case iCallType
                            Case CallType.Outgoing

                                ' Only outgoing local calls with a positive duration on plan 1 are
                                ' counted. Every fourth counted call of a day (the 4th, 8th and so
                                ' on) is marked "F".
                                If iPlanIndex = 1 And _
                                    IsLocalNumber(zCallLog.Item(i).Number) And _
                                    DateDiff(DateInterval.Second, zTime, zCallLog.Item(i).EndTime.ToLocalTime()) > 0 Then
                                    iTodayCount = iTodayCount + 1

                                    If iTodayCount <> 0 And iTodayCount Mod 4 = 0 Then
                                        lvlRcd.SubItems.Add("F")
                                    Else
                                        lvlRcd.SubItems.Add("O")
                                    End If
                                Else
                                    lvlRcd.SubItems.Add("O")
                                End If

                            Case CallType.Incoming
                                lvlRcd.SubItems.Add("I")
                            Case CallType.Missed
                                lvlRcd.SubItems.Add("M")

                        End Select

                        zPrevDate = zDate

                        lvlRcd.SubItems.Add(SecToMin(DateDiff(DateInterval.Second, zTime, zCallLog.Item(i).EndTime.ToLocalTime)))
                        lvlRcd.SubItems.Add(zCallLog.Item(i).Number)
                        lvlRcd.SubItems.Add(zCallLog.Item(i).NameType)
                        ' Inserting at the top puts the newest call first, although rows are built
                        ' oldest first.
                        lvCallList.Items.Insert(0, lvlRcd)
                        lvlRcd = Nothing


                    End If
                End If
            Else
                Exit For
            End If
        Next i
        zCallLog.Dispose()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Enter or key value 200 confirms and dials the focused row's number. Left or 201 closes the
    ''' form, and Right copies the column 1 text to the clipboard.
    ''' </summary>
    Public Sub ProcessKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyValue
            Case Keys.Enter, 200
                If lvCallList.FocusedItem Is Nothing Then
                    Return
                End If
                Dim sName As String = lvCallList.FocusedItem.SubItems.Item(1).Text
                Dim sNumber As String = lvCallList.FocusedItem.SubItems.Item(4).Text
                Dim sNumberType As String = Trim(lvCallList.FocusedItem.SubItems.Item(5).Text)
                Dim sPrompt As String
                If sNumberType <> "" Then
                    sNumberType = " (" & sNumberType & ")"
                End If
                ' Name and number differ only when the log had a name, and then the prompt shows
                ' both.
                If sName <> sNumber Then
                    sPrompt = "Call """ & sName & """" & vbLf & "at " & sNumber & sNumberType & " ?"
                Else
                    sPrompt = "Call """ & sNumber & """ ?"
                End If
                If MsgBoxResult.Yes = _
                    MsgBox(sPrompt, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Make A Call") Then
                    OpenNETCF.Phone.Phone.MakeCall(sNumber, False, sName)
                End If

            Case Keys.Left, 201
                ' Close form
                Me.Close()

            Case Keys.Right
                'Copy
                If lvCallList.FocusedItem Is Nothing Then
                    Return
                End If
                OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(lvCallList.FocusedItem.SubItems.Item(1).Text)
        End Select
    End Sub

    Private Sub lvCallList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCallList.KeyDown
        ProcessKeyDown(e)
    End Sub

    Private Sub frmCallList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        lvCallList.Focus()
    End Sub

    ''' <summary>
    ''' CallLogChanged updates the shared cached state, so a change already seen by another caller
    ''' does not trigger a refill here.
    ''' </summary>
    Private Sub frmCallList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not CallLogChanged() Then Return

        If iViewType = ViewCallUsage Then
            ShowUsageList()
        Else
            ShowHistoryList()
        End If

        bUpdateMainPage = True
    End Sub
    ''' <summary>
    ''' Overwrites the export file in the system default encoding. It writes one line per row,
    ''' taking each column in turn, under a fixed six-name header.
    ''' </summary>
    Private Sub ExportCallUsage()
        Dim iRow As Integer
        Dim iCol As Integer
        Dim sLine As String
        Dim sField As String
        Dim file As System.IO.StreamWriter

        file = New System.IO.StreamWriter(ExportFile, False, System.Text.Encoding.Default)

        ' *** Write the column headings
        file.WriteLine("Date/Time,Name/Number,Call Type,Duration,Number,Number Type")

        ' *** Now write each row
        For iRow = 0 To lvCallList.Items.Count - 1
            sLine = ""
            For iCol = 0 To lvCallList.Columns.Count - 1
                sField = lvCallList.Items.Item(iRow).SubItems.Item(iCol).Text
                ' A field holding a comma, a quote or a line break is quoted, its quotes doubled.
                If sField.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then sField = """" & Replace(sField, """", """""") & """"
                ' Each field is prefixed with a comma, and the leading comma is removed below. For
                ' example, fields "a" and "b,c" give ,a,"b,c", which becomes a,"b,c".
                sLine = sLine & "," & sField
            Next iCol
            sLine = Mid(sLine, 2)   ' *** Chop off the first comma
            file.WriteLine(sLine)
        Next iRow

        file.Close()
        file = Nothing

        MsgBox("Exported to " & ExportFile, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Call Usage")
    End Sub

    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        ExportCallUsage()
    End Sub

End Class
