''' <summary>
''' Segment lines are set directly with SetSegments or built by marking, then read back as text
''' through Segments. There a line is "start-end", and an unfinished line shows only its start. The
''' tests cover the list's editing commands, the playing of selected and unselected parts, the fine
''' tuner that retimes a selected line, and the trace that keeps one video's lines so they can be
''' reloaded later. Every test opens a clip first, because marking and playing depend on the
''' player's position and the media's duration.
''' </summary>
Public Class SegmentTests

    <Fact>
    Sub MarkingWithKeysAndButtonsLogsCompletedSegments()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            ' Each mark records a time 0.15 s before the player position. An End at 2.15 therefore
            ' closes the first line, which starts at 0, at 00:02.000.
            App.Mark(2.15, Keys.End)
            App.Player.Ctlcontrols.currentPosition = 5.15
            App.Press("MPcontrols.tbButtons", "cSelStrt")
            ' An End at 4 becomes 3.85, which is before the open start at 5.000. It leaves that
            ' line open.
            App.Mark(4, Keys.End)
            Assert.Equal({"0-00:02.000", "00:05.000"}, App.Segments())
            App.Player.Ctlcontrols.currentPosition = 7.15
            App.Press("MPcontrols.tbButtons", "cSelEnd")
            ' A second Home on an open line replaces its start instead of adding a line: 8.5 −
            ' 0.15 gives 00:08.350.
            App.Mark(8.15, Keys.Home)
            App.Mark(8.5, Keys.Home)
            Assert.Equal({"0-00:02.000", "00:05.000-00:07.000", "00:08.350"}, App.Segments())
            ' Control+Delete drops the unfinished last line.
            App.Key(Keys.Control Or Keys.Delete)
            Assert.Equal({"0-00:02.000", "00:05.000-00:07.000"}, App.Segments())
            ' The trace file holds only the completed lines, each written as "start, end".
            Assert.Equal({"0, 00:02.000", "00:05.000, 00:07.000"}, App.TraceFile("Edit.Trace"))
        End Using
    End Sub

    <Fact>
    Sub DeleteCopyPasteAndMovingLines()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            App.SetSegments("00:01.000-00:02.000", "00:03.000-00:04.000", "00:05.000-00:06.000")
            Dim Lines As ListView = App.List("lvPositions")
            ' Each line's End is laid out on that line, so that it is drawn.
            Dim EndsOnTheirLines As Action = Sub() Assert.All(Lines.Items.Cast(Of ListViewItem), Sub(i) Assert.Equal(i.Bounds.Y, i.SubItems(1).Bounds.Y))
            Lines.Items(1).Selected = True
            App.Key(Keys.Control Or Keys.C, "lvPositions")
            Lines.Items(1).Selected = False
            Lines.Items(2).Selected = True
            ' The copied line is pasted after the selected one, which here is the last line, so
            ' the copy ends the list.
            App.Key(Keys.Control Or Keys.V, "lvPositions")
            EndsOnTheirLines()
            Assert.Equal({"00:01.000-00:02.000", "00:03.000-00:04.000", "00:05.000-00:06.000", "00:03.000-00:04.000"}, App.Segments())
            ' F11 moves the 00:05–00:06 line up one place, and the F12 below moves it back down.
            App.Key(Keys.F11, "lvPositions")
            EndsOnTheirLines()
            Assert.Equal({"00:01.000-00:02.000", "00:05.000-00:06.000", "00:03.000-00:04.000", "00:03.000-00:04.000"}, App.Segments())
            App.Key(Keys.F12, "lvPositions")
            EndsOnTheirLines()
            Assert.Equal({"00:01.000-00:02.000", "00:03.000-00:04.000", "00:05.000-00:06.000", "00:03.000-00:04.000"}, App.Segments())
            ' Delete removes the 00:05–00:06 line that F12 just moved.
            App.Key(Keys.Delete, "lvPositions")
            Assert.Equal({"00:01.000-00:02.000", "00:03.000-00:04.000", "00:03.000-00:04.000"}, App.Segments())
            Lines.Items(0).Selected = True
            App.Menu("mnuCopy")
            App.Menu("mnuDelete")
            Lines.Items(1).Selected = True
            ' The menu Copy and Delete take the first line. Paste then puts it after the new
            ' second line, at the end of the list.
            App.Menu("mnuPaste")
            EndsOnTheirLines()
            Assert.Equal({"00:03.000-00:04.000", "00:03.000-00:04.000", "00:01.000-00:02.000"}, App.Segments())
        End Using
    End Sub

    <Fact>
    Sub PlaySelectedAndNotSelectedPlayEachPartInTurnThenStop()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            App.SetSegments("00:01.000-00:01.400", "00:03.000-00:03.400")
            App.Menu("mnuPlaySel")
            Dim Seen As List(Of Double) = App.PlayedPositions(3)
            Assert.All(Seen, Sub(p) Assert.True((p >= 1 AndAlso p < 1.9) OrElse (p >= 3 AndAlso p < 3.9), p.ToString()))
            ' Reaching past 3 shows that the second part plays after the first.
            Assert.Contains(Seen, Function(p) p > 3)
            ' Playback must have stopped once the last part is done.
            Assert.NotEqual(WMPLib.WMPPlayState.wmppsPlaying, App.Player.playState)
            App.SetSegments("0-00:07.500", "00:08.000-00:09.500")
            App.Menu("mnuPlayUns")
            Seen = App.PlayedPositions(3)
            ' The unselected parts are the gap from 7.5 to 8 and the stretch from 9.5 to the
            ' media's end.
            Assert.All(Seen, Sub(p) Assert.True((p >= 7.5 AndAlso p < 8.5) OrElse p >= 9.5, p.ToString()))
            Assert.Contains(Seen, Function(p) p > 9.5)
            Assert.NotEqual(WMPLib.WMPPlayState.wmppsPlaying, App.Player.playState)
            ' An open last line ends at the media's end, and then nothing may be left to play.
            App.SetSegments("00:01.000-00:01.400", "00:09.000")
            App.Menu("mnuPlaySel")
            Assert.Contains(App.PlayedPositions(3), Function(p) p > 9)
            App.SetSegments("0")
            App.Menu("mnuPlayUns")
            MainWindow.Pump(0.3)
            ' With "0" alone, playing the unselected parts closes that line at the duration. That
            ' leaves nothing unselected, so nothing plays.
            Assert.Equal({"0-" & App.Text("statDur")}, App.Segments())
            Assert.NotEqual(WMPLib.WMPPlayState.wmppsPlaying, App.Player.playState)
        End Using
    End Sub

    <Theory>
    <InlineData("00:03.000-00:03.400", 3, 3.9)>
    <InlineData("00:09.500", 9.5, 10.2)>
    Sub TestSelectedSegmentPlaysOnlyTheSelectedLine(ByVal Line As String, ByVal From As Double, ByVal Till As Double)
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            App.SetSegments("00:01.000-00:01.400", Line)
            App.List("lvPositions").Items(1).Selected = True
            App.Menu("mnuTestSeg")
            Dim Seen As List(Of Double) = App.PlayedPositions(3)
            Assert.NotEmpty(Seen)
            Assert.All(Seen, Sub(p) Assert.InRange(p, From, Till))
        End Using
    End Sub

    <Fact>
    Sub FineTunerMovesTheSelectedSegmentWithinTheMedia()
        Using App As New MainWindow
            App.Open(Make("clip.mpg"))
            App.SetSegments("00:01.000-00:03.000", "00:08.000-00:10.000")
            App.List("lvPositions").Items(1).Selected = True
            Dim Tuner As Editor.DoubleSlider = CType(App.Get("FineTuner"), Editor.DoubleSlider)
            Assert.True(Tuner.Visible)
            ' Selecting a line shows the tuner with that line at thumbs 20 and 80 and moves the
            ' player to the line's start. For the 8–10 s line, the 60 units between the thumbs
            ' span 2 s, so 30 units make one second.
            Assert.Equal({20, 80}, {Tuner.LeftValue, Tuner.RightValue})
            Assert.Equal(8, App.Player.Ctlcontrols.currentPosition)
            ' This converts a thumb value to a pixel, with 3 px margins. On a 206 px tuner, X(20)
            ' = 43 and X(50) = 103.
            Dim X As Func(Of Integer, Integer) = Function(v) 3 + CInt(v * (Tuner.Width - 6) / 100)
            MainWindow.Drag(Tuner, X(20), X(50))
            ' Moving the left thumb from 20 to 50 is 30 units, or one second, so the start moves
            ' from 8 to 9.
            Assert.Equal("00:09.000-00:10.000", App.Segments()(1))
            Assert.Equal({"50/80", "50 %", "100 %"}, {App.Text("statPos"), App.Text("statStrt"), App.Text("statEnd")})
            ' The player follows the line's new start.
            Assert.Equal(9, App.Player.Ctlcontrols.currentPosition)
            App.Key(Keys.Left, "lvPositions")
            For i As Integer = 1 To 25
                App.Key(Keys.Shift Or Keys.Right, "lvPositions")
            Next
            ' Left has put the left thumb at 49. The twenty-five Shift+Right presses push the end
            ' toward the media's end, where the right thumb stops at 100 and the line's end equals
            ' the duration.
            Assert.Equal({49, 100}, {Tuner.LeftValue, Tuner.RightValue})
            Assert.Equal(App.Text("statDur"), App.Segments()(1).Split("-"c)(1))
        End Using
    End Sub

    <Fact>
    Sub ReloadTraceBringsBackThePreviousVideosSegments()
        Using App As New MainWindow
            App.Open(Make("first.mpg"))
            App.Mark(2.15, Keys.End)
            App.Mark(5.15, Keys.Home)
            App.Mark(7.15, Keys.End)
            App.Open(Make("second.mpg"))
            ' Opening another file resets the list to a single open line at 0.
            Assert.Equal({"0"}, App.Segments())
            App.Menu("mnuLoadTrace")
            ' Loading the trace brings back the first video's completed lines.
            Assert.Equal({"0-00:02.000", "00:05.000-00:07.000"}, App.Segments())
        End Using
    End Sub
End Class
