' Shared settings, cached call-log state and helpers for the call-list form. CallLogChanged reads
' the phone call log and compares its size and newest start time with iRecordCount and sLastCall.
' It then stores the new values, so it reports a given change only once to whichever caller sees
' it first. SecToMin formats durations, and IsLocalNumber decides whether an outgoing call counts
' toward the usage view's per-day tally.
Option Explicit On 

Imports System
Imports OpenNETCF
Imports OpenNETCF.Phone

Module Module1

    Public Const LF As Char = Chr(10)

    Public zFrom As DateTime
    Public zTo As DateTime
    Public zOutgoing As Boolean
    Public zIncoming As Boolean
    Public zMissing As Boolean
    Public iCallCount As Integer
    Public iFreeCount As Integer
    Public iFreeMinutes As Integer
    Public iTodayCount As Integer
    Public iPlanIndex As Integer
    Public iRecordCount As Integer = 0
    Public bUpdateMainPage As Boolean = False
    Public sLastCall As String = ""
    Public sDeviceName As String
    Public iViewType As Integer

    Public Const ViewCallUsage As Boolean = False
    Public Const ViewCallHistory As Boolean = True
    Public Const iMaxRow As Integer = 18

    ''' <summary>
    ''' Treats item 0 as the newest record. An empty log gives an empty date string, so a log that
    ''' stays empty reports no change.
    ''' </summary>
    Public Function CallLogChanged() As Boolean
        Dim zCallLog As CallLog = New CallLog()

        Dim iRecCount As Integer = zCallLog.Count
        Dim sDate As String = ""
        If iRecCount > 0 Then
            Dim zTime As DateTime = zCallLog.Item(0).StartTime.ToLocalTime()
            sDate = zTime.ToString
        End If

        If iRecordCount = iRecCount And sLastCall = sDate Then
            CallLogChanged = False
        Else
            iRecordCount = iRecCount
            sLastCall = sDate
            CallLogChanged = True
        End If
        zCallLog.Dispose()
    End Function

    ''' <summary>
    ''' Whole minutes come from integer division and the seconds are padded to two digits: 125 gives
    ''' "2:05" and 130 gives "2:10".
    ''' </summary>
    Public Function SecToMin(ByVal Sec As Integer) As String
        If Len(Trim(Format(Sec Mod 60, ""))) = 2 Then
            SecToMin = CStr(Sec \ 60) & ":" & Trim(Format(Sec Mod 60, ""))
        Else
            SecToMin = CStr(Sec \ 60) & ":0" & Trim(Format(Sec Mod 60, ""))
        End If
    End Function

    Public Function IsLocalNumber(ByVal sInput As String) As Boolean
        Dim i As Integer
        Dim iValue As Integer
        Dim sOutput As String


        ' Any nine-character input counts as local without checking its characters.
        If Len(sInput) = 9 Then
            Return True
        End If

        sOutput = ""
        For i = 0 To Len(sInput) - 1
            iValue = Asc(sInput(i))

            If iValue > 47 And iValue < 58 Then
                sOutput = sOutput & sInput.Chars(i)
            End If
        Next i

        ' Only the digits kept above are tested. For example, "(02) 1234 5678" reduces to
        ' "0212345678", which is 10 digits and does not start with "00", so it counts as local.
        Return ((Left(sOutput, 2) <> "00" And _
                 Left(sOutput, 1) <> "*") And _
                    (Len(sOutput) > 8 And _
                     Len(sOutput) < 13))
    End Function
End Module
