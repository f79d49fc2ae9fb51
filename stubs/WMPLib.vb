' Stand-in for the WMPLib interop types of the Windows Media Player control, which are not to be
' had here: only the members the editor uses. The I-named types are plain classes here.
Namespace WMPLib

    Public Enum WMPPlayState
        wmppsUndefined
        wmppsStopped
        wmppsPaused
        wmppsPlaying
    End Enum

    Public Enum WMPOpenState
        wmposUndefined
        wmposMediaChanging
        wmposMediaOpen
    End Enum

    Public Class IWMPErrorItem
        Public errorCode As Integer
        Public errorDescription As String
    End Class

    Public Class IWMPMedia2
        Public sourceURL As String
        Public duration As Double
        Public [Error] As IWMPErrorItem
    End Class

    Public Class IWMPSettings
        Private mVolume As Integer = 50
        Public mute As Boolean
        Public rate As Double = 1.0#

        Public Property volume() As Integer
            Get
                Return mVolume
            End Get
            Set(ByVal Value As Integer)
                mVolume = Math.Max(0, Math.Min(Value, 100))
            End Set
        End Property

        Public Function isAvailable(ByVal Item As String) As Boolean
            Return Item = "rate"
        End Function
    End Class

End Namespace
