Imports WMPLib

''' <summary>
''' Each test builds its own MainWindow inside a Using block, so the window is disposed when the
''' test ends.
''' </summary>
Public Class PlayerTests

    <Fact>
    Sub OpenShowsTheDurationAndEnablesTheTransport()
        Using App As New MainWindow
            ' Before any media is open, the Play button must be disabled.
            Assert.False(CType(App.Get("MPcontrols.cPlay"), ToolBarButton).Enabled)
            App.Open(Make("clip.mpg"))
            Assert.Equal("Media file opened", App.Text("statMain"))
            ' The clip lasts ten seconds. The duration field is checked only on its "00:10.0"
            ' start.
            Assert.StartsWith("00:10.0", App.Text("statDur"))
            Assert.True(CType(App.Get("MPcontrols.cPlay"), ToolBarButton).Enabled)
            ' A freshly opened file leaves one open line that starts at 0.
            Assert.Equal({"0"}, App.Segments())
        End Using
    End Sub

    <Fact>
    Sub PlayPauseStopAndJumps()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            App.Press("MPcontrols.tbButtons", "cPlay")
            MainWindow.Pump(0.5)
            Assert.Equal(WMPPlayState.wmppsPlaying, App.Player.playState)
            ' Pump lets about half a second pass. The position must then lie between 0.3 and 1.5
            ' s, a wide band that allows for the player's start-up lag.
            Assert.InRange(App.Player.Ctlcontrols.currentPosition, 0.3, 1.5)
            ' While the clip plays, the Play button shows image 6.
            Assert.Equal(6, CType(App.Get("MPcontrols.cPlay"), ToolBarButton).ImageIndex)
            App.Key(Keys.Space)
            Assert.Equal(WMPPlayState.wmppsPaused, App.Player.playState)
            App.Key(Keys.Space)
            Assert.Equal(WMPPlayState.wmppsPlaying, App.Player.playState)
            App.Press("MPcontrols.tbButtons", "cStop")
            Assert.Equal(0, App.Player.Ctlcontrols.currentPosition)
            App.Key(Keys.Control Or Keys.Right)
            App.Key(Keys.Control Or Keys.Right)
            App.Key(Keys.Control Or Keys.Left)
            ' Stop resets the position to 0. Two Control+Right presses and one Control+Left net a
            ' single jump, so each jump must be 2 s: 0 + 2 + 2 − 2 = 2.
            Assert.Equal(2, App.Player.Ctlcontrols.currentPosition)
            ' The position label uses two decimals, unlike the three of the segment lines.
            Assert.Equal("00:02.00", App.Text("MPcontrols.lPos"))
        End Using
    End Sub

    <Fact>
    Sub FastForwardReverseVolumeAndMute()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            App.Player.Ctlcontrols.currentPosition = 5
            App.Key(Keys.Control Or Keys.Up)
            ' Control+Up sets the rate to 2, shown in Debugs. In half a second that should move
            ' the position from 5 to about 6.
            Assert.Equal("2", App.Text("Debugs"))
            MainWindow.Pump(0.5)
            Assert.InRange(App.Player.Ctlcontrols.currentPosition, 5.8, 7)
            App.Key(Keys.Control Or Keys.Down)
            Dim Reversed As Double = App.Player.Ctlcontrols.currentPosition
            Assert.Equal("-2", App.Text("Debugs"))
            Assert.False(CType(App.Get("MPcontrols.cFFwd"), ToolBarButton).Pushed)
            MainWindow.Pump(0.5)
            ' A Control+Down during fast forward turns it into reverse at −2 and releases the FFwd
            ' button. In half a second the position then falls by about 1 s.
            Assert.InRange(Reversed - App.Player.Ctlcontrols.currentPosition, 0.8, 2)
            App.Key(Keys.Control Or Keys.Down)
            ' A second Control+Down brings the rate back to 1.
            Assert.Equal(1, App.Player.settings.rate)
            Dim Volume As Integer = App.Player.settings.volume
            App.Key(Keys.Up)
            ' Up raises the control's Volume by 5. After Space and Down, the player's volume must
            ' still hold that raised value.
            Assert.Equal(Volume + 5, CType(App.Get("MPcontrols"), Editor.ucMPcontrols).Volume)
            App.Key(Keys.Space)
            App.Key(Keys.Down)
            Assert.Equal(Volume + 5, App.Player.settings.volume)
            ' Pushed is set before the press, and mute must then be on.
            CType(App.Get("MPcontrols.cMute"), ToolBarButton).Pushed = True
            App.Press("MPcontrols.tbButtons", "cMute")
            Assert.True(App.Player.settings.mute)
        End Using
    End Sub

    <Fact>
    Sub DraggingTheSeekBarMovesThePosition()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            Dim Bar As Label = CType(App.Get("MPcontrols.lplayPos"), Label)
            App.Player.Ctlcontrols.currentPosition = 0
            MainWindow.Drag(Bar, 0, 100)
            ' The seek bar maps pixels linearly onto the duration. Dragging 100 px on a 400 px bar
            ' over a 10 s clip gives 2.5 s, which is checked to three decimals.
            Assert.Equal(100 * App.Player.currentMedia.duration / Bar.Width, App.Player.Ctlcontrols.currentPosition, 3)
        End Using
    End Sub

    <Fact>
    Sub DropOpensOneVideoAndRefusesOtherFiles()
        Using App As New MainWindow, Dialogs As New Answerer
            App.Drop(Make("clip.wmv"))
            Assert.Equal("Media file opened", App.Text("statMain"))
            App.Drop("/tmp/notes.txt")
            MainWindow.Pump(0.3)
            ' Single also requires that the refused drop raised exactly one dialog.
            Assert.Contains("Files with extension '.txt' are not supported", Dialogs.Messages.Single())
        End Using
    End Sub

    <Fact>
    Sub AFileThatIsNoVideoGivesThePlayerError()
        ' This temp file has an .mpg extension but holds only text, so the player fails on it.
        Dim Bad As String = IO.Path.GetTempFileName() & ".mpg"
        IO.File.WriteAllText(Bad, "no video here")
        Using App As New MainWindow, Dialogs As New Answerer(Bad, DialogResult.OK)
            App.Menu("mnuOpen")
            MainWindow.Pump(0.3)
            Assert.StartsWith("Error ", Dialogs.Messages.Single())
            Assert.Contains(" in " & Bad, Dialogs.Messages.Single())
            ' A failed open must leave the transport disabled.
            Assert.False(CType(App.Get("MPcontrols.cPlay"), ToolBarButton).Enabled)
        End Using
    End Sub
End Class
