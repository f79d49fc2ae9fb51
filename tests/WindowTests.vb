''' <summary>
''' Checks the shell around the editor: the menus, tabs and status at start, the exit confirmation,
''' the least window width, a checkbox kept across starts, the About box, and the help file beside
''' the program. Dialog answers are handed to an Answerer in order, and its Messages collects the
''' text of each dialog shown.
''' </summary>
Public Class WindowTests

    <Fact>
    Sub StartShowsMenusTabsListAndStatusBar()
        Using App As New MainWindow
            Dim Menus = CType(App.Get("MainMenu1"), MainMenu).MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text)
            Assert.Equal({"&File", "&Tools", "&Play", "&Help"}, Menus)
            Dim Tabs = CType(App.Get("mainTabs"), TabControl).TabPages.Cast(Of TabPage).Select(Function(t) t.Text)
            Assert.Equal({"Player", "Trace", "Join"}, Tabs)
            Assert.True(App.List("lvPositions").Visible)
            Assert.Equal("Status displayed here", App.Text("statMain"))
        End Using
    End Sub

    <Fact>
    Sub ExitAsksAndOnlyYesCloses()
        Using App As New MainWindow, Dialogs As New Answerer(DialogResult.No, DialogResult.Yes)
            App.Menu("mnuExit")
            ' The first answer, No, keeps the window open. The second, Yes, closes it.
            Assert.Equal("Are you sure you want to close the application?", Dialogs.Messages.Single())
            Assert.True(App.Form.Visible)
            App.Menu("mnuExit")
            Assert.False(App.Form.Visible)
        End Using
    End Sub

    <Fact>
    Sub NarrowWindowSnapsBackToTheLeastWidth()
        Using App As New MainWindow
            App.Form.Width = 300
            ' A width below the least snaps back to 390 plus the list's width.
            Assert.Equal(390 + App.List("lvPositions").Width, App.Form.Width)
        End Using
    End Sub

    <Fact>
    Sub AutoDetectPartsIsRememberedAcrossStarts()
        Using App As New MainWindow
            ' Unchecking this box in one window must carry over into the next start.
            CType(App.Get("chkAuto"), CheckBox).Checked = False
        End Using
        Using App As New MainWindow
            Assert.False(CType(App.Get("chkAuto"), CheckBox).Checked)
            Dim Join As TabPage = CType(App.Get("tabJoin"), TabPage)
            CType(App.Get("mainTabs"), TabControl).SelectedTab = Join
            MainWindow.Pump(0.1)
            ' On the Join tab, the checkbox must lie wholly inside the page.
            Assert.True(Join.ClientRectangle.Contains(CType(App.Get("chkAuto"), CheckBox).Bounds))
            ' Checking it again here is what the last start must find.
            CType(App.Get("chkAuto"), CheckBox).Checked = True
        End Using
        Using App As New MainWindow
            Assert.True(CType(App.Get("chkAuto"), CheckBox).Checked)
        End Using
    End Sub

    <Fact>
    Sub AboutShowsTitleAndVersionAndOkCloses()
        Using App As New MainWindow, Dialogs As New Answerer(DialogResult.OK)
            App.Menu("mnuAbout")
            ' The About dialog's title, product, version and button come back joined with "|".
            Assert.Equal("About|Editor|Version 1.0.0.0|OK", Dialogs.Messages.Single())
        End Using
    End Sub

    <Fact>
    Sub HelpFileIsBuiltBesideTheProgram()
        Dim Chm As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Movica.chm"))
        ' "ITSF" is the signature that a compiled HTML help file starts with.
        Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(Chm, 0, 4))
        Assert.Contains("Help.html", Text.Encoding.ASCII.GetString(Chm))
    End Sub
End Class
