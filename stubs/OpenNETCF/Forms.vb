' Stand-in for OpenNETCF.Windows.Forms: the phone's controls built on the desktop's System.Windows.Forms.
Namespace OpenNETCF.Windows.Forms
    Public Enum DateTimePickerFormat
        [Long] = 1
        [Short] = 2
        Time = 4
        Custom = 8
    End Enum

    Public Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        Public Shadows Property Format() As DateTimePickerFormat
            Get
                Return CType(MyBase.Format, DateTimePickerFormat)
            End Get
            Set(ByVal value As DateTimePickerFormat)
                MyBase.Format = CType(value, System.Windows.Forms.DateTimePickerFormat)
            End Set
        End Property

        ' The phone's control takes Text as plain text and keeps its date; the desktop's would parse it.
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
            End Set
        End Property
    End Class

    Public Class GroupBox
        Inherits System.Windows.Forms.GroupBox
    End Class

    Public Class Clipboard
        Public Shared Sub SetClipboardText(ByVal text As String)
            System.Windows.Forms.Clipboard.SetText(text)
        End Sub
    End Class
End Namespace
