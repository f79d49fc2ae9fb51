''' <summary>
''' These tests check the join tab's file list. They cover how Open adds one file or, with chkAuto
''' checked, its numbered siblings, and how Sort, Remove and Clear act. They also check that keys in
''' the list leave the segment list alone, and that a drop lists only the supported videos. Names
''' reduces the list to bare file names, so the random temp folders don't matter.
''' </summary>
Public Class JoinListTests

    Private Shared Function Names(ByVal App As MainWindow) As String()
        Return App.List("lvFiles").Items.Cast(Of ListViewItem).Select(Function(i) IO.Path.GetFileName(i.Text)).ToArray()
    End Function

    <Fact>
    Sub OpenAddsSeveralFilesOrOneFileWithItsLikeNumberedParts()
        Dim First As String = NewFile("part_1.mpg")
        ' Empty files are enough here: part_2 and part_3 should be picked up as siblings of
        ' part_1.mpg, while partial.txt and the other files differ in name or extension.
        For Each Name As String In {"part_1.mpg", "part_2.mpg", "part_3.mpg", "partial.txt", "other.mpg", "other.txt", "Take_1.MPG", "Take_2.MPG"}
            IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetDirectoryName(First), Name), "")
        Next
        Using App As New MainWindow
            CType(App.Get("chkAuto"), CheckBox).Checked = False
            Using New Answerer(First)
                App.Press("ToolBar1", "Open")
            End Using
            Assert.Equal({"part_1.mpg"}, Names(App))
            CType(App.Get("chkAuto"), CheckBox).Checked = True
            Using New Answerer(First)
                App.Press("ToolBar1", "Open")
            End Using
            ' The opened file comes first and its siblings follow in no set order, so only the
            ' names after the first two are sorted. The part_1.mpg added earlier is listed again,
            ' not skipped.
            Assert.Equal({"part_1.mpg", "part_1.mpg", "part_2.mpg", "part_3.mpg"}, Names(App).Take(2).Concat(Names(App).Skip(2).OrderBy(Function(n) n)))
            App.Press("ToolBar1", "Clear")
            ' Several quoted names in one dialog answer add exactly those files, with no siblings,
            ' even with chkAuto checked.
            Using New Answerer("""other.mpg"" ""part_3.mpg""")
                App.Press("ToolBar1", "Open")
            End Using
            Assert.Equal({"other.mpg", "part_3.mpg"}, Names(App).OrderBy(Function(n) n))
            App.Press("ToolBar1", "Clear")
            For Each Name As String In {"other.mpg", "Take_1.MPG"}
                Using New Answerer(Name)
                    App.Press("ToolBar1", "Open")
                End Using
            Next
            ' other.mpg brings nothing, while Take_1.MPG brings Take_2.MPG, so an upper-case
            ' extension is matched too.
            Assert.Equal({"other.mpg", "Take_1.MPG", "Take_2.MPG"}, Names(App))
        End Using
    End Sub

    <Fact>
    Sub SortRemoveAndClear()
        Using App As New MainWindow
            CType(App.Get("mainTabs"), TabControl).SelectedIndex = 2
            Dim Files As ListView = App.List("lvFiles")
            For Each Name As String In {"/b/clip2.mpg", "/a/clip10.mpg", "/a/clip1.mpg"}
                Files.Items.Add(Name)
            Next
            App.Press("ToolBar1", "Sort")
            ' Sorting is on the full path: both /a files come before /b/clip2.mpg.
            Assert.Equal({"/a/clip1.mpg", "/a/clip10.mpg", "/b/clip2.mpg"}, Files.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Files.Items(1).Selected = True
            App.Press("ToolBar1", "Remove")
            Assert.Equal({"clip1.mpg", "clip2.mpg"}, Names(App))
            App.Press("ToolBar1", "Clear")
            Assert.Empty(Names(App))
        End Using
    End Sub

    <Fact>
    Sub KeysInTheJoinListLeaveTheSegmentListAlone()
        Using App As New MainWindow
            Dim Files As ListView = App.List("lvFiles")
            ' These keys go to the join list itself, not through the form's KeyPreview as App.Key
            ' does when no list is named.
            Dim KeyUp As Action(Of Keys) = Sub(k) MainWindow.Invoke(Files, "OnKeyUp", New KeyEventArgs(k))
            App.Open(Make("clip.mpg"))
            App.SetSegments("00:01.000-00:02.000")
            CType(App.Get("mainTabs"), TabControl).SelectedIndex = 2
            Files.Items.Add("/a/clip1.mpg")
            Files.Items.Add("/a/clip2.mpg")
            Files.Items(0).Selected = True
            ' Ctrl+C in the join list must not fill the segment clipboard, so the segment menu's
            ' Paste stays disabled after its Popup.
            KeyUp(Keys.Control Or Keys.C)
            MainWindow.Invoke(App.Get("SegMenu"), "OnPopup", EventArgs.Empty)
            Assert.False(CType(App.Get("mnuPaste"), MenuItem).Enabled)
            App.List("lvPositions").Items(0).Selected = True
            App.Key(Keys.Control Or Keys.C, "lvPositions")
            ' The arrows and Ctrl+V must change nothing. Delete must remove only the selected
            ' clip1.mpg, and the segment list must keep its one line.
            For Each Key As Keys In {Keys.Left, Keys.Shift Or Keys.Right, Keys.Control Or Keys.V, Keys.Delete}
                KeyUp(Key)
            Next
            Assert.Equal({"clip2.mpg"}, Names(App))
            Assert.Equal({"00:01.000-00:02.000"}, App.Segments())
        End Using
    End Sub

    <Fact>
    Sub DroppingSeveralFilesListsTheVideosOnTheJoinTab()
        ' An Answerer with no answers closes each dialog with OK and records its text.
        Using App As New MainWindow, Dialogs As New Answerer
            App.Drop("/tmp/a.mpg", "/tmp/notes.txt", "/tmp/b.asf")
            ' Pumping lets the Answerer's timer find and close the message box shown for the text
            ' file.
            MainWindow.Pump(0.3)
            ' The .asf file is listed alongside the .mpg, while the .txt file is refused with a
            ' single message.
            Assert.Equal({"a.mpg", "b.asf"}, Names(App))
            Assert.Contains("Files with extension '.txt' are not supported", Dialogs.Messages.Single())
            Assert.Equal("Join", CType(App.Get("mainTabs"), TabControl).SelectedTab.Text)
        End Using
    End Sub
End Class
