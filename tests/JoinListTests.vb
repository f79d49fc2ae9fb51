Public Class JoinListTests

    Private Shared Function Names(ByVal App As MainWindow) As String()
        Return App.List("lvFiles").Items.Cast(Of ListViewItem).Select(Function(i) IO.Path.GetFileName(i.Text)).ToArray()
    End Function

    <Fact>
    Sub OpenAddsSeveralFilesOrOneFileWithItsLikeNumberedParts()
        Dim First As String = NewFile("part_1.mpg")
        For Each Name As String In {"part_1.mpg", "part_2.mpg", "part_3.mpg", "partial.txt", "other.mpg"}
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
            Assert.Equal({"part_1.mpg", "part_1.mpg", "part_2.mpg", "part_3.mpg"}, Names(App).Take(2).Concat(Names(App).Skip(2).OrderBy(Function(n) n)))
            App.Press("ToolBar1", "Clear")
            Using New Answerer("""other.mpg"" ""part_3.mpg""")
                App.Press("ToolBar1", "Open")
            End Using
            Assert.Equal({"other.mpg", "part_3.mpg"}, Names(App).OrderBy(Function(n) n))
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
            Assert.Equal({"/a/clip1.mpg", "/a/clip10.mpg", "/b/clip2.mpg"}, Files.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Files.Items(1).Selected = True
            App.Press("ToolBar1", "Remove")
            Assert.Equal({"clip1.mpg", "clip2.mpg"}, Names(App))
            App.Press("ToolBar1", "Clear")
            Assert.Empty(Names(App))
        End Using
    End Sub

    <Fact>
    Sub DroppingSeveralFilesListsTheVideosOnTheJoinTab()
        Using App As New MainWindow, Dialogs As New Answerer
            App.Drop("/tmp/a.mpg", "/tmp/notes.txt", "/tmp/b.asf")
            MainWindow.Pump(0.3)
            Assert.Equal({"a.mpg", "b.asf"}, Names(App))
            Assert.Contains("Files with extension '.txt' are not supported", Dialogs.Messages.Single())
            Assert.Equal("Join", CType(App.Get("mainTabs"), TabControl).SelectedTab.Text)
        End Using
    End Sub
End Class
