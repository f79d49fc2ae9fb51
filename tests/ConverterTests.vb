''' <summary>
''' These tests drive the main window end to end with real videos made by ffmpeg. Each test opens or
''' drops files and answers the file dialogs in the order they appear. It then checks the trace box
''' text, the saved files' lengths counted in frames and, for a join, the freedesktop trash folder.
''' </summary>
Public Class ConverterTests

    <Theory>
    <InlineData("clip.mpg", "mpgtx -j ")>
    <InlineData("clip.wmv", "ffmpeg -y -ss 0.5 -to 3 ")>
    Sub SaveSelectedKeepsTheSegmentsAndDeleteSelectedTheRest(ByVal Name As String, ByVal Command As String)
        Using App As New MainWindow
            App.Open(Make(Name))
            ' The segments keep 2.5 s plus 2 s of the 10 s clip. So the saved file should last
            ' about 4.5 s, and the rest saved with mnuSaveX about 5.5 s, within the ranges below.
            App.SetSegments("00:00.500-00:03.000", "00:05.000-00:07.000")
            Dim Kept As String = NewFile(Name)
            Using New Answerer(Kept)
                App.Menu("mnuSave")
            End Using
            Dim Trace As RichTextBox = CType(App.Get("rtfTrace"), RichTextBox)
            Assert.Contains(Command, Trace.Text)
            Assert.EndsWith("Success !!", Trace.Text.TrimEnd())
            ' Selects exactly "Success !!" so that its colour can be read back.
            Trace.Select(Trace.Text.LastIndexOf("Success"), 10)
            Assert.Equal(Drawing.Color.Blue.ToArgb(), Trace.SelectionColor.ToArgb())
            Assert.InRange(Seconds(Kept), 4.4, 5.9)
            Dim Rest As String = NewFile(Name)
            Using New Answerer(Rest)
                App.Menu("mnuSaveX")
            End Using
            Assert.EndsWith("Success !!", Trace.Text.TrimEnd())
            Assert.InRange(Seconds(Rest), 5.4, 6.9)
        End Using
    End Sub

    <Fact>
    Sub OutputOverTheInputIsRefusedAndAFailureIsShown()
        Using App As New MainWindow
            Dim Input As String = Make("clip.mpg")
            App.Open(Input)
            ' Answers the save dialog with the input's own name, then accepts the message box that
            ' refuses it.
            Using Dialogs As New Answerer(Input, DialogResult.OK, DialogResult.OK)
                App.Menu("mnuSave")
                Assert.Equal("Output cannot be the same as the input file", Dialogs.Messages.Last())
            End Using
            ' With the input deleted, the converter has nothing to read, so a save to a fresh name
            ' must end in the failure line.
            IO.File.Delete(Input)
            Using New Answerer(NewFile("out.mpg"))
                App.Menu("mnuSave")
            End Using
            Assert.EndsWith("Conversion Failed !!", App.Text("rtfTrace").TrimEnd())
        End Using
    End Sub

    <Theory>
    <InlineData("clip.mpg")>
    <InlineData("clip.wmv")>
    Sub JoinWritesOneFileAndSendsThePartsToTheTrash(ByVal Name As String)
        Dim Trash As String = NewFile("data")
        ' Points the freedesktop trash into a fresh folder, so that the parts sent there can be
        ' found.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Trash)
        Dim Parts() As String = {Make(Name), Make(Name)}
        Dim Joined As String = NewFile(Name)
        ' A video of the other format is open for editing, and is saved after the join.
        Dim Edited As String = Make(If(Name.EndsWith(".mpg"), "edit.wmv", "edit.mpg"))
        Using App As New MainWindow
            App.Open(Edited)
            Using Dialogs As New Answerer(Joined, NewFile(IO.Path.GetFileName(Edited)))
                App.Drop(Parts)
                App.Press("ToolBar1", "Join")
                Assert.EndsWith("Success !!", App.Text("rtfTrace").TrimEnd())
                Assert.InRange(Seconds(Joined), 19.5, 20.6)
                Dim Joining As Integer = App.Text("rtfTrace").Length
                App.SetSegments("00:01.000-00:02.000")
                App.Menu("mnuSave")
                ' Only the trace written after the join is checked here: the save must use the
                ' converter of the edited video's format, not the format of the joined files.
                Assert.StartsWith(If(Name.EndsWith(".mpg"), "ffmpeg ", "mpgtx "), App.Text("rtfTrace").Substring(Joining).Trim())
                Assert.EndsWith("Success !!", App.Text("rtfTrace").TrimEnd())
                Assert.Empty(Dialogs.Messages)
            End Using
        End Using
        Assert.False(Parts.Any(Function(p) IO.File.Exists(p)))
        ' Two parts with the same name land in the trash as Name and Name.2, and the info file of
        ' the second records its original path.
        Assert.Equal({Name, Name & ".2"}, IO.Directory.GetFiles(Trash & "/Trash/files").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Contains("Path=" & Parts(1), IO.File.ReadAllText(Trash & "/Trash/info/" & Name & ".2.trashinfo"))
    End Sub
End Class
