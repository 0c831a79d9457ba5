' Stand-in for OpenNETCF.Windows.Forms: the phone's controls built on the desktop's System.Windows.Forms.
Namespace OpenNETCF.Windows.Forms
    ' Same value as the desktop's DateTimePickerFormat.Short.
    Public Enum DateTimePickerFormat
        [Short] = 2
    End Enum

    Public Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        Public Shadows WriteOnly Property Format() As DateTimePickerFormat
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
