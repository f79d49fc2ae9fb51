' Stand-in for the Windows Media Player ActiveX control (AxWMPLib.AxWindowsMediaPlayer), which is
' not to be had here. It is no renderer and shows no picture: opening a file reads its duration
' with ffprobe, and a clock moves the position while playing, raising the control's events.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AxWMPLib

    Public Class _WMPOCXEvents_OpenStateChangeEvent
    End Class

    Public Class _WMPOCXEvents_PlayStateChangeEvent
    End Class

    Public Class _WMPOCXEvents_PositionChangeEvent
    End Class

    Public Class _WMPOCXEvents_MediaErrorEvent
        Public pMediaObject As Object
    End Class

    Public Class _WMPOCXEvents_KeyUpEvent
        Public nKeyCode As Short
        Public nShiftState As Short

        Public Sub New(ByVal nKeyCode As Short, ByVal nShiftState As Short)
            Me.nKeyCode = nKeyCode
            Me.nShiftState = nShiftState
        End Sub
    End Class

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize

        Private mURL As String = ""
        Private mMedia As WMPLib.IWMPMedia2
        Private mPosition As Double
        Private mLastTick As Date
        Private mSettings As New WMPLib.IWMPSettings
        Private mOpenState As WMPLib.WMPOpenState = WMPLib.WMPOpenState.wmposUndefined
        Private mPlayState As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsUndefined
        Private WithEvents mClock As New Timer With {.Interval = 50}

        Public Event OpenStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_OpenStateChangeEvent)
        Public Event PlayStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PlayStateChangeEvent)
        Public Event PositionChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PositionChangeEvent)
        Public Event MediaError(ByVal sender As Object, ByVal e As _WMPOCXEvents_MediaErrorEvent)
        ' Never raised: the editor's window previews the keys itself.
        Public Event KeyUpEvent(ByVal sender As Object, ByVal e As _WMPOCXEvents_KeyUpEvent)

        Public Property ContainingControl As ContainerControl
        Public Property OcxState As AxHost.State

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, while the real AxHost uses them around
        ''' the form's setup of the ActiveX control.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' A file name opens the file; "" unloads the media.
        ''' </summary>
        Public Property URL() As String
            Get
                Return mURL
            End Get
            Set(ByVal Value As String)
                [stop]()
                ' The stop's handlers may have played on; the new media starts still, at 0.
                mClock.Enabled = False
                mPosition = 0
                mURL = Value
                mMedia = Nothing
                If Value = "" Then
                    SetOpenState(WMPLib.WMPOpenState.wmposUndefined)
                    Exit Property
                End If
                SetOpenState(WMPLib.WMPOpenState.wmposMediaChanging)
                OpenMedia()
            End Set
        End Property

        ''' <summary>
        ''' Opening is synchronous in this stub: the URL setter returns only after ffprobe has
        ''' ended, with the open state already wmposMediaOpen or a MediaError already raised. The
        ''' real control opens media in the background and reports the outcome later through
        ''' OpenStateChange.
        ''' </summary>
        Private Sub OpenMedia()
            Dim Probe As New Process
            Dim Output, Errors As String
            Dim Media As New WMPLib.IWMPMedia2
            '
            Media.sourceURL = mURL
            With Probe.StartInfo
                .FileName = "ffprobe"
                .Arguments = "-v error -show_entries format=duration -of csv=p=0 """ & mURL & """"
                .UseShellExecute = False
                .RedirectStandardOutput = True
                .RedirectStandardError = True
            End With
            Probe.Start()
            Output = Probe.StandardOutput.ReadToEnd().Trim()
            Errors = Probe.StandardError.ReadToEnd().Trim()
            Probe.WaitForExit()
            If Probe.ExitCode <> 0 OrElse Not IsNumeric(Output) Then
                Media.Error = New WMPLib.IWMPErrorItem
                Media.Error.errorCode = Probe.ExitCode
                Media.Error.errorDescription = Errors
                RaiseEvent MediaError(Me, New _WMPOCXEvents_MediaErrorEvent With {.pMediaObject = Media})
                Exit Sub
            End If
            Media.duration = Val(Output)
            mMedia = Media
            SetOpenState(WMPLib.WMPOpenState.wmposMediaOpen)
        End Sub

        Public ReadOnly Property currentMedia() As WMPLib.IWMPMedia2
            Get
                Return mMedia
            End Get
        End Property

        Public ReadOnly Property openState() As WMPLib.WMPOpenState
            Get
                Return mOpenState
            End Get
        End Property

        Public ReadOnly Property playState() As WMPLib.WMPPlayState
            Get
                Return mPlayState
            End Get
        End Property

        Public ReadOnly Property settings() As WMPLib.IWMPSettings
            Get
                Return mSettings
            End Get
        End Property

        ''' <summary>
        ''' The transport: play, pause, stop and currentPosition stand on the control itself.
        ''' </summary>
        Public ReadOnly Property Ctlcontrols() As AxWindowsMediaPlayer
            Get
                Return Me
            End Get
        End Property

        Public Property currentPosition() As Double
            Get
                Return mPosition
            End Get
            Set(ByVal Value As Double)
                If mMedia IsNot Nothing Then Value = Math.Max(0, Math.Min(Value, mMedia.duration))
                mPosition = Value
                RaiseEvent PositionChange(Me, New _WMPOCXEvents_PositionChangeEvent)
            End Set
        End Property

        Public Sub play()
            If mMedia Is Nothing Then Exit Sub
            mLastTick = Date.Now
            mClock.Enabled = True
            SetPlayState(WMPLib.WMPPlayState.wmppsPlaying)
        End Sub

        Public Sub pause()
            mClock.Enabled = False
            SetPlayState(WMPLib.WMPPlayState.wmppsPaused)
        End Sub

        Public Sub [stop]()
            mClock.Enabled = False
            If mMedia Is Nothing Then Exit Sub
            currentPosition = 0
            SetPlayState(WMPLib.WMPPlayState.wmppsStopped)
        End Sub

        Private Sub mClock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mClock.Tick
            Dim Now As Date = Date.Now
            '
            mPosition += (Now - mLastTick).TotalSeconds * mSettings.rate
            mLastTick = Now
            ' The end going forward, or the start going backward, stops the player.
            If mPosition >= mMedia.duration OrElse mPosition <= 0 Then [stop]()
        End Sub

        Private Sub SetPlayState(ByVal State As WMPLib.WMPPlayState)
            If State = mPlayState Then Exit Sub
            mPlayState = State
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent)
        End Sub

        Private Sub SetOpenState(ByVal State As WMPLib.WMPOpenState)
            mOpenState = State
            RaiseEvent OpenStateChange(Me, New _WMPOCXEvents_OpenStateChangeEvent)
        End Sub

    End Class

End Namespace
