Imports AxWMPLib

Public Class ucMPcontrols
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me_Load()
    End Sub

    Friend WithEvents mPlayer As AxWindowsMediaPlayer
    Public WriteOnly Property Player() As AxWindowsMediaPlayer
        Set(ByVal Value As AxWindowsMediaPlayer)
            ' mPlayer is WithEvents, so assigning it hooks PlayStateChange and PositionChange for
            ' the new player and unhooks the old one.
            mPlayer = Value
        End Set
    End Property
    Public Property Volume() As Integer
        Get
            Return VolBar.Value
        End Get
        Set(ByVal Value As Integer)
            ' The value must lie within 0..100 or the TrackBar throws. A change raises
            ' VolumeChanged through VolBar_ValueChanged.
            VolBar.Value = Value
        End Set
    End Property

#End Region

    'User Control Properties
    Dim mPenWide As Integer = 2     'width of the slider line, scaled for whole 16 x 600 area
    Dim mPenColor As Color = Color.Black
    Dim mTimeMin As Long            'Minimum Waveform Time
    Dim mTimeMax As Long            'Maximum Waveform Time

    'User Control Variables
    Dim mPen As Pen
    Dim mBitMap As Bitmap

    Dim mTimeStrt As Long           'Waveform play start time
    Dim mTimeEnd As Long            'Waveform play end time

    Dim mSliderW As Integer = 6     'Width of the cursor block

    Dim mGraphOn As Boolean              'Mouse is over the graph
    Dim mDragOn As Boolean              'Mouse drag of the slider is active

    ''' <summary>
    ''' The slider moves by the mouse's offset from this X, not to the mouse itself.
    ''' </summary>
    Dim mMousePos As Integer           'Figure which way to move slider
    Dim mSliderSrt As Integer           'Start position of slider
    Dim mSliderPos As Integer           'Current position of slider
    Dim mSegments() As Segment          'Graphic points for audio waveform

    'Events
    Event SliderMoved(ByVal Start As Double)
    Event VolumeChanged(ByVal Value As Integer)
    Event ButtonPress(ByVal Name As String)

    ''' <summary>
    ''' SetToolbarMode(False) never touches mPlayer, so this is safe before Player is set.
    ''' </summary>
    Private Sub Me_Load()
        'Set toolbar mode to false
        SetToolbarMode(False)
        'Create Slider Pen
        mPen = New Pen(mPenColor, mPenWide)
        Draw()
    End Sub

    Private Sub tbButtons_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbButtons.ButtonClick
        'Capture Button Press name
        Dim mName As String = CStr(e.Button.Tag)

        'Change button state
        Select Case mName
            Case "cStop"
                cPlay.ImageIndex = 1
            Case "cPlay"

            Case "cBegin", "cFRev", "cFFwd", "cEnd", "cSelStrt", "cSelEnd"

            Case "cMute"
                If cMute.Pushed = True Then
                    ' Index 10 is the pushed mute image and 0 the normal one.
                    cMute.ImageIndex = 10
                Else
                    cMute.ImageIndex = 0
                End If
        End Select

        'Return event with Context Name
        RaiseEvent ButtonPress(mName)
    End Sub

    Public Sub Draw()
        'Draw the time line with slider
        Dim mGraphic As Graphics
        Dim mPenGraph As Pen

        ' A Bitmap cannot be created with a zero width or height.
        If lplayPos.Height = 0 Then Exit Sub
        If lplayPos.Width = 0 Then Exit Sub

        mGraphic = lplayPos.CreateGraphics()

        mGraphic.Clear(Color.Beige)

        If mBitMap IsNot Nothing Then mBitMap.Dispose()
        mBitMap = Nothing
        mBitMap = New Bitmap(lplayPos.Width, lplayPos.Height, mGraphic)
        mPenGraph = New Pen(Color.Black, mPenWide)

        'Set graph pen and draw
        mPenGraph.Color = Color.Red

        'Draw to screen
        mGraphic.DrawImageUnscaled(mBitMap, 0, 0)

        'Draw slider
        mGraphic.DrawRectangle(mPenGraph, mSliderPos, 2, mSliderW, lplayPos.Height - 6)

        'Dispose of objects
        mPenGraph.Dispose()
        mGraphic.Dispose()
    End Sub


    Private Sub lplaypos_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lplayPos.Paint
        Dim mGraphic As Graphics = e.Graphics

        'Draw graph
        mGraphic.DrawImageUnscaled(mBitMap, 0, 0)

        'Draw slider
        mGraphic.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)
    End Sub

    Private Sub lplayPos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lplayPos.Resize
        Draw()
    End Sub

    Private Sub mPlayer_PlayStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PlayStateChangeEvent) Handles mPlayer.PlayStateChange
        ' The position timer runs only while playing. ImageIndex 6 and 1 switch the play button
        ' image in iList.
        If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then  'Playing
            Timer.Enabled = True
            cPlay.ImageIndex = 6
        Else                          'Not playing
            Timer.Enabled = False
            cPlay.ImageIndex = 1
        End If
    End Sub

    Private Sub mPlayer_PositionChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PositionChangeEvent) Handles mPlayer.PositionChange
        DrawSlider()
    End Sub

    Private Sub lplaypos_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lplayPos.MouseDown
        ' Only a press strictly inside the slider block starts a drag. The timer stops so ticks
        ' don't move the slider during the drag.
        If e.X > mSliderPos And e.X < (mSliderPos + mSliderW) Then
            mDragOn = True
            mMousePos = e.X
            mSliderSrt = mSliderPos
            Timer.Enabled = False
        End If
    End Sub

    Private Sub lplaypos_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lplayPos.MouseUp
        'Stop tracking slider
        mDragOn = False

        'Did it move??
        If mSliderSrt = mSliderPos Then Exit Sub

        'Get new start point
        mSliderSrt = mSliderPos

        'Send new start point to main window
        Dim mStartTime As Double = (mSliderSrt + 3) * mPlayer.currentMedia.duration / lplayPos.Width

        'Start playing if playing
        If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then  'Playing
            ' The timer restarts only while playing, since MouseDown stopped it.
            Timer.Enabled = True
        End If

        ' mStartTime undoes the mapping in DrawSlider by adding the 3 back. Slider 87, duration
        ' 120 and width 358 give 90 * 120 / 358, about 30.17 s.
        RaiseEvent SliderMoved(mStartTime)
    End Sub

    Private Sub lplaypos_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lplayPos.MouseMove
        'Slider dragging
        If mDragOn = True Then
            'Set new slider position
            mSliderPos = mSliderSrt + e.X - mMousePos

            'Check if slider is too far to left
            If mSliderPos <= 0 Then mSliderPos = 0

            'Check if slider is too far to the right
            If mSliderPos >= lplayPos.Width Then mSliderPos = lplayPos.Width - 3

            'Update Screen
            Dim g As Graphics = lplayPos.CreateGraphics
            g.Clear(Color.Beige)

            'Draw graph
            g.DrawImageUnscaled(mBitMap, 0, 0)

            'Draw slider
            g.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)
            g.Dispose()

        ElseIf mGraphOn = True Then


            'Update Screen
            Dim g As Graphics = lplayPos.CreateGraphics

            g.Clear(Color.Beige)

            'Draw to screen
            g.DrawImageUnscaled(mBitMap, 0, 0)

            'Draw slider
            g.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)

            'Draw line
            mPen.Color = Color.Blue
            g.DrawLine(mPen, e.X, 0, e.X, lplayPos.Height)
            g.Dispose()
        End If
    End Sub

    Private Sub DrawSlider()
        Dim g As Graphics = lplayPos.CreateGraphics()
        g.Clear(Color.Beige)

        'Draw graph
        g.DrawImageUnscaled(mBitMap, 0, 0)

        'Draw slider
        mSliderPos = CInt(lplayPos.Width * mPlayer.Ctlcontrols.currentPosition / mPlayer.currentMedia.duration) - 3
        g.DrawRectangle(mPen, mSliderPos, 2, mSliderW, lplayPos.Height - 6)

        'Show position
        lPos.Text = SecToMin(mPlayer.Ctlcontrols.currentPosition)
        g.Dispose()
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        DrawSlider()
    End Sub

    Private Sub VolBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VolBar.ValueChanged
        'Send new volume setting to holding class
        RaiseEvent VolumeChanged(VolBar.Value)
    End Sub

    ''' <summary>
    ''' cBegin and cEnd are always disabled, whatever Status is.
    ''' </summary>
    Public Sub SetToolbarMode(ByVal Status As Boolean)
        cPlay.Enabled = Status
        cStop.Enabled = Status
        cBegin.Enabled = False
        cEnd.Enabled = False
        cSelStrt.Enabled = Status
        cSelEnd.Enabled = Status
        cMute.Enabled = Status
        lplayPos.Enabled = Status
        'Check to see if rate is available
        If Status = True Then
            ' Player must be assigned before this is called with True, otherwise the lookup fails
            ' and a message box shows the error. Fast forward and reverse are only enabled when
            ' the player reports that "rate" is available.
            Try
                cFFwd.Enabled = mPlayer.settings.isAvailable("rate")
                cFRev.Enabled = mPlayer.settings.isAvailable("rate")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            cFFwd.Enabled = False
            cFRev.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sec / 86400 turns seconds into a fraction of a day for an OLE date, so 75.5 s reads
    ''' "01:15.50". From 3600 s on the format switches to hours with one decimal. The hour is the
    ''' hour of the day, so 25 h (90000 s) reads "1:00:00.0".
    ''' </summary>
    Private Function SecToMin(ByVal Sec As Double) As String
        Dim mTimeString As String
        Select Case Sec
            Case Is >= 3600
                mTimeString = Date.FromOADate(Sec / 86400).ToString("H:mm:ss.f")
            Case Else
                mTimeString = Date.FromOADate(Sec / 86400).ToString("mm:ss.ff")
        End Select
        Return mTimeString
    End Function

End Class
