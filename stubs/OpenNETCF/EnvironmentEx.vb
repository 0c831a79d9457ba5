' Stand-in for OpenNETCF.EnvironmentEx: the system's tick count.
Namespace OpenNETCF
    Public Class EnvironmentEx
        Public Shared ReadOnly Property TickCount() As Integer
            Get
                Return System.Environment.TickCount
            End Get
        End Property
    End Class
End Namespace
