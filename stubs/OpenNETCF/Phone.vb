' Stand-in for the phone's call log and dialler (OpenNETCF.Phone). The call log is a CSV file named by
' the environment variable CALLLOG, else calllog.csv in the current folder; one call a line, newest
' first: start time, end time (UTC, ISO 8601), call type, number, name, name type. No file is an empty log.
Namespace OpenNETCF.Phone
    Public Enum CallType
        Missed = 0
        Incoming = 1
        Outgoing = 2
    End Enum

    Public Class CallLogEntry
        Public StartTime As DateTime
        Public EndTime As DateTime
        Public CallType As CallType
        Public Number As String
        Public Name As String
        Public NameType As String
    End Class

    Public Class CallLog
        Implements IDisposable

        Private ReadOnly zEntries As New List(Of CallLogEntry)

        Public Sub New()
            Dim sFile As String = Environment.GetEnvironmentVariable("CALLLOG")
            If String.IsNullOrEmpty(sFile) Then sFile = "calllog.csv"
            If Not IO.File.Exists(sFile) Then Return
            For Each sLine As String In IO.File.ReadAllLines(sFile)
                If sLine.Trim() = "" Then Continue For
                Dim sField() As String = (sLine & ",,,,,").Split(","c)
                Dim zEntry As New CallLogEntry
                zEntry.StartTime = ParseTime(sField(0))
                zEntry.EndTime = ParseTime(sField(1))
                zEntry.CallType = CType([Enum].Parse(GetType(CallType), sField(2).Trim(), True), CallType)
                zEntry.Number = sField(3).Trim()
                zEntry.Name = sField(4).Trim()
                zEntry.NameType = sField(5).Trim()
                zEntries.Add(zEntry)
            Next
        End Sub

        Private Shared Function ParseTime(ByVal sValue As String) As DateTime
            Return DateTime.Parse(sValue.Trim(), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal)
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return zEntries.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As CallLogEntry
            Get
                Return zEntries(index)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            zEntries.Clear()
        End Sub
    End Class

    Public Class Phone
        ' The dialler is a device: this only says what it would call.
        Public Shared Sub MakeCall(ByVal number As String, ByVal prompt As Boolean, ByVal name As String)
            Console.WriteLine("MakeCall: " & number & " (" & name & ")")
        End Sub
    End Class
End Namespace
