' Edits a video opened in an embedded Windows Media Player control. Start and end marks taken from
' the player position become rows of lvPositions, stored as time text such as 01:15.500, and every
' later step reads that text back through MinToSec. A selected row can be nudged with the
' FineTuner slider or played back through Timer_Tick, and GetSegmentArray turns the rows into
' Segment arrays for the Save of the handler that CreateHandler picked from the file extension. A
' second list, lvFiles, gathers files for the handler's Join; after a successful join the input
' files are sent to the Recycle Bin. Marks are also appended to a trace file that ResetTrace
' rotates on each open, so the previous session can be reloaded; keys wait for mFileLoaded, and
' FinishTheList must run before segments are read so the last row has an end.
Imports System.IO
Imports System.IO.StreamReader
Imports System.IO.StreamWriter
Imports WMPLib

Public Class frmMain

  Public Sub New()
    MyBase.New()
    mPath = AppDomain.CurrentDomain.BaseDirectory
    ' Appends to any existing trace until OpenFile calls ResetTrace, which closes this writer and
    ' starts a new file; mTypes is read only by FindLikeFiles.
    mTrace = New StreamWriter(mPath & "Edit.Trace", True)
    mTypes = New MediaTypes
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' ANSI entry point of the shell file operation, used only by TrashFile.
  ''' </summary>
  Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

  ''' <summary>
  ''' The fields stay in this order because the structure is marshalled by reference to the native
  ''' call, which reads them by position.
  ''' </summary>
  Private Structure SHFILEOPSTRUCT
    Public hwnd As Integer
    Public wFunc As Integer
    Public pFrom As String
    Public pTo As String
    Public fFlags As Short
    Public fAnyOperationsAborted As Boolean
    Public hNameMappings As Integer
    Public lpszProgressTitle As String
  End Structure

  ''' <summary>
  ''' FO_DELETE asks for a delete; with FOF_ALLOWUNDO the file goes to the Recycle Bin, and
  ''' FOF_NOCONFIRMATION skips the shell's prompt.
  ''' </summary>
  Private Const FO_DELETE As Short = &H3
  Private Const FOF_ALLOWUNDO As Short = &H40
  Private Const FOF_NOCONFIRMATION As Short = &H10
  ''' <summary>
  ''' False from OpenFile until mPlayer_OpenStateChange sees the media open; both key handlers
  ''' ignore every key while it is False.
  ''' </summary>
  Private mFileLoaded As Boolean
  Private mSliderMoving As Boolean
  Private mInFile As String
  ''' <summary>
  ''' Built by CreateHandler for the opened file; the Join button puts in a handler for the join
  ''' list and restores this one afterwards.
  ''' </summary>
  Private mHandler As AbstractMediaHandler
  ''' <summary>
  ''' Start and end, in seconds, of the row selected when lvPositions_SelectedIndexChanged last ran.
  ''' DoFineTunerChanges scales both handles against this pair and never updates it, so repeated
  ''' nudges stay relative to the original segment.
  ''' </summary>
  Private mSelStrt As Double
  Private mSelStop As Double
  Private mPath As String
  Private mTrace As StreamWriter
  ''' <summary>
  ''' Rows copied for pasting, held by reference; a one-slot array whose slot is Nothing, as
  ''' mPlayer_OpenStateChange leaves it, means there is nothing to paste.
  ''' </summary>
  Private mItems() As ListViewItem
  Private mTypes As MediaTypes
  ''' <summary>
  ''' At most one of the two is True: each toggle clears the other, and a stop clears both.
  ''' </summary>
  Private mFFwd As Boolean
  Private mFRev As Boolean
  ''' <summary>
  ''' While False, lvPositions_SelectedIndexChanged returns at once and leaves the tuner handles
  ''' where the arrow keys put them; lvPositions_KeyUp sets it back to True on its next key that
  ''' passes the empty-list and no-selection checks.
  ''' </summary>
  Private mAllowListIndexChange As Boolean = True
  ''' <summary>
  ''' While mPlaySelected is True, Timer_Tick watches the segment at mPlaySelIndex and moves on to
  ''' the next one.
  ''' </summary>
  Private mPlaySelected As Boolean = False
  Private mPlaySelIndex As Integer = 0
  Private mPlaySegments() As Segment

  ''' <summary>
  ''' Slider units left on each side of the segment: the handles start at mEditMargin and at Maximum
  ''' - mEditMargin, so they can still move a little past the original start and end.
  ''' </summary>
  Private Const mEditMargin As Integer = 20
  ''' <summary>
  ''' Seconds taken off the player position whenever a start or end mark is recorded; a start
  ''' position below this becomes 0.
  ''' </summary>
  Private Const mReactTime As Double = 0.15

  <STAThread()> Public Shared Sub Main()
    Application.Run(New frmMain)
  End Sub

#Region "Form Events"

  ''' <summary>
  ''' Only the exact texts True and False change the box; an absent setting comes back as the empty
  ''' default and leaves the designer's state.
  ''' </summary>
  Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim mValue As String
    '
    mValue = GetSetting("Movica", "Joining", "AutoDetect", "")
    If mValue = "True" Then
      Me.chkAuto.Checked = True
    ElseIf mValue = "False" Then
      Me.chkAuto.Checked = False
    End If
    '
    ' Mono's scaling by AutoScaleBaseSize leaves the anchored check box beyond the Join tab's right
    ' edge; placed once at the top right, the anchor keeps it there.
    Me.chkAuto.Left = tabJoin.Width - chkAuto.Width - 3
    ' The control bar drives mPlayer directly and starts at the player's current volume.
    MPcontrols.Player = mPlayer
    MPcontrols.Volume = mPlayer.settings.volume
    ' With the caret at the end, each later assignment to SelectedText appends to the trace view.
    rtfTrace.SelectionStart = rtfTrace.TextLength
  End Sub

  Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    ' Keeps the form wide enough for lvPositions plus 390 pixels, and only in the normal window
    ' state.
    If WindowState = FormWindowState.Normal AndAlso Me.Width < 390 + lvPositions.Width Then
      Me.Width = 390 + lvPositions.Width
    End If
  End Sub

#End Region

#Region "Menu Item Events"

  Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
    ' Display file open dialog
    dlgOpenFile.Filter = "Video Files|*.wmv;*.asf;*.mpg;*.mpeg"
    dlgOpenFile.Multiselect = False
    If dlgOpenFile.ShowDialog() = DialogResult.OK Then
      If Len(dlgOpenFile.FileName()) > 0 Then
        OpenFile(dlgOpenFile.FileName())
      End If
    End If
  End Sub

  ''' <summary>
  ''' mFileLoaded stays False until the player reports the media open. mInFile is set before
  ''' CreateHandler because both handler constructors take it. An unsupported extension clears the
  ''' player URL inside CreateHandler, after the title and the trace have already changed.
  ''' </summary>
  Private Sub OpenFile(ByVal Filename As String)
    Dim fInfo As System.IO.FileInfo
    '
    mFileLoaded = False
    mInFile = Filename
    mPlayer.URL = mInFile
    fInfo = New FileInfo(mInFile)
    Me.Text = "Movica - [" & fInfo.Name & "]"
    mainTabs.SelectedTab = tabPlayer
    ResetTrace()
    CreateHandler(fInfo.Extension)
  End Sub

  ''' <summary>
  ''' Rotates the trace. The previous Edit.Trace becomes EditLast.Trace and replaces an older one,
  ''' and a fresh Edit.Trace is opened without append and flushed on every write, so its lines
  ''' outlive a crash. On any failure the form closes and False is returned.
  ''' </summary>
  Private Function ResetTrace() As Boolean
    Dim ex As Exception
    '
    Try
      mTrace.Close()
      mTrace = Nothing
      If File.Exists(mPath & "EditLast.Trace") Then File.Delete(mPath & "EditLast.Trace")
      If File.Exists(mPath & "Edit.Trace") Then File.Move(mPath & "Edit.Trace", mPath & "EditLast.Trace")
      mTrace = New StreamWriter(mPath & "Edit.Trace")
      mTrace.AutoFlush = True
      ResetTrace = True
    Catch ex
      MsgBox("Error with Trace file creation. Exiting" & vbCrLf & ex.Message)
      Me.Close()
      ResetTrace = False
    End Try
  End Function

  ''' <summary>
  ''' One handler serves both menu items: the sender chooses between the marked parts (SaveSelected)
  ''' and the gaps between them (DeleteSelected).
  ''' </summary>
  Private Sub mnuPlaySel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPlaySel.Click, mnuPlayUns.Click
    '
    If lvPositions.Items.Count = 0 Then
      Exit Sub
    End If
    ' Make sure the last part has an end
    FinishTheList()
    ' Placeholder only; the returned array replaces it at once.
    ReDim mPlaySegments(0)
    If sender Is mnuPlaySel Then
      mPlaySegments = GetSegmentArray(AbstractMediaHandler.Mode.SaveSelected)
    Else
      mPlaySegments = GetSegmentArray(AbstractMediaHandler.Mode.DeleteSelected)
    End If
    ' Nothing is left to play when the marked parts cover the whole media, and Timer_Tick must not
    ' look for a segment then.
    If UBound(mPlaySegments) < 0 Then
      mPlaySelected = False
      Exit Sub
    End If
    PlaySelectedSegments()
  End Sub

  ''' <summary>
  ''' Needs at least one segment. Seeks to the first start and enables Timer, whose ticks do the
  ''' rest of the sequencing.
  ''' </summary>
  Private Sub PlaySelectedSegments()
    mPlaySelected = True
    mPlaySelIndex = 0
    Timer.Enabled = True
    mPlayer.Ctlcontrols.currentPosition = mPlaySegments(0).Start
    mPlayer.Ctlcontrols.play()
  End Sub

  Private Sub mnuTestSeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTestSeg.Click
    TestSegment()
  End Sub

  ''' <summary>
  ''' Plays only the selected rows, one after another in list order, through the same timer-driven
  ''' sequence as the Play menu items.
  ''' </summary>
  Private Sub TestSegment()
    Dim lvItems As ListView.SelectedListViewItemCollection
    Dim i As Integer
    '
    If lvPositions.Items.Count = 0 Then
      Exit Sub
    End If
    lvItems = lvPositions.SelectedItems
    If lvItems.Count = 0 Then
      Exit Sub
    End If
    ' Make sure the last part has an end, as every selected item needs one
    FinishTheList()
    ReDim mPlaySegments(lvItems.Count - 1)
    For i = 0 To lvItems.Count - 1
      mPlaySegments(i) = New Segment
      mPlaySegments(i).Start = MinToSec(lvItems(i).Text)
      mPlaySegments(i).Finish = MinToSec(lvItems(i).SubItems(1).Text)
    Next
    lvItems = Nothing
    PlaySelectedSegments()
  End Sub

  ''' <summary>
  ''' The position is polled, not signalled, so each segment plays up to one timer interval past its
  ''' Finish. After the last segment the player stops, which runs mPlayer_PlayStateChange and with
  ''' it FinishTheList.
  ''' </summary>
  Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
    '
    If mPlaySelected Then
      ' Shows True or False for whether the position has passed the current Finish.
      Debugs.Text = mPlayer.Ctlcontrols.currentPosition > mPlaySegments(mPlaySelIndex).Finish
      If mPlayer.Ctlcontrols.currentPosition >= mPlaySegments(mPlaySelIndex).Finish Then
        If UBound(mPlaySegments) > mPlaySelIndex Then
          mPlaySelIndex += 1
          mPlayer.Ctlcontrols.currentPosition = mPlaySegments(mPlaySelIndex).Start
        Else
          mPlayer.Ctlcontrols.stop()
          mPlaySelected = False
          Timer.Enabled = False
        End If
      End If
    End If
  End Sub

  Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
    If MsgBox("Are you sure you want to close the application?", MsgBoxStyle.YesNo, "Exit ?") = MsgBoxResult.Yes Then
      Me.Close()
    End If
  End Sub

  Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
    SaveOutput()
  End Sub

  Private Sub mnuSaveX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveX.Click
    SaveOutput(AbstractMediaHandler.Mode.DeleteSelected)
  End Sub

  ''' <summary>
  ''' FinishTheList returns False only for an empty list, which ends the save before any dialog
  ''' opens.
  ''' </summary>
  Private Sub SaveOutput(Optional ByVal Mode As AbstractMediaHandler.Mode = AbstractMediaHandler.Mode.SaveSelected)
    Dim fileOutput As String
    Dim mSegments() As Segment
    '
    ' Make sure the last part has an end
    If Not FinishTheList() Then
      Exit Sub
    End If
    '
    dlgSaveFile.InitialDirectory = dlgOpenFile.InitialDirectory
    ' The handler's default property gives the dialog its extension when passed False and its
    ' filter description when passed True.
    dlgSaveFile.DefaultExt = mHandler(False)
    dlgSaveFile.Filter = mHandler(True) & " |" & "*" & mHandler(False)
    '
    If dlgSaveFile.ShowDialog() = DialogResult.OK Then
      fileOutput = dlgSaveFile.FileName()
      '
      If fileOutput = mHandler.InputFile Then
        MsgBox("Output cannot be the same as the input file")
        Exit Sub
      End If
      '
      If Len(fileOutput) > 0 Then
        Me.mainTabs.SelectedTab = tabTrace
        Me.rtfTrace.SelectedText = vbCrLf
        statMain.Text = "Saving output..."
        Try
          mSegments = GetSegmentArray(Mode)
          With rtfTrace
            Dim i As Integer
            ' The array already holds the parts to keep in either mode, because GetSegmentArray
            ' turns DeleteSelected into the gaps, so Save is always passed SaveSelected.
            If mHandler.Save(fileOutput, mSegments, rtfTrace, AbstractMediaHandler.Mode.SaveSelected) Then
              i = .TextLength
              .SelectedText = vbCrLf & "Success !!" & vbCrLf
              .SelectionStart = i
              ' The rich text box counts the line break as one character, so 11 colours the break
              ' plus the ten characters of Success !!; the failure branch uses 21 for the break
              ' plus Conversion Failed !!.
              .SelectionLength = 11
              .SelectionColor = Color.Blue
              ' The caret goes back to the end with nothing selected, so the next appended text
              ' follows the message.
              .SelectionStart = .TextLength
              .SelectionLength = 0
            Else
              i = .TextLength
              .SelectedText = vbCrLf & "Conversion Failed !!" & vbCrLf
              .SelectionStart = i
              .SelectionLength = 21
              .SelectionColor = Color.Red
              .SelectionStart = .TextLength
              .SelectionLength = 0
            End If
            .SelectionColor = Color.Black
          End With
        Catch ex As Exception
          MsgBox(ex.Message)
        End Try
        statMain.Text = "Done"
      End If
    End If
    mTrace.Flush()
  End Sub

  ''' <summary>
  ''' Turns rows into Segment values in seconds. SaveSelected gives one segment per row, from start
  ''' to end. DeleteSelected gives the complement: from 0 to the first start when that start is
  ''' above 0, from each end to the next start, and from the last end to the media duration unless
  ''' that end already equals it. Example: rows 00:10.000-00:20.000 and 00:30.000-00:40.000 in 60 s
  ''' of media give 0-10, 20-30 and 40-60. An empty list returns Nothing.
  ''' </summary>
  Private Function GetSegmentArray(ByVal Mode As AbstractMediaHandler.Mode) As Segment()
    Dim mSegments() As Segment
    Dim i As Integer
    Dim reverse As Integer
    '
    If lvPositions.Items.Count = 0 Then
      Exit Function
    End If
    'Segments are always smaller by 1
    ReDim mSegments(lvPositions.Items.Count - 1)
    Select Case Mode
    Case AbstractMediaHandler.Mode.DeleteSelected
      'the first segment is reversed with the (mode = saveselected) condition
      reverse = 1
      If MinToSec(lvPositions.Items(0).Text) > 0.0# Then
        ' Count + 1 slots: the leading gap, Count - 1 gaps between rows and the trailing gap.
        ReDim mSegments(lvPositions.Items.Count)
        mSegments(0) = New Segment
        mSegments(0).Start = 0.0#
        mSegments(0).Finish = MinToSec(lvPositions.Items(0).Text)
        reverse = 0
      End If
      'loop gets the same thing as the for loop below except reversed
      For i = 1 To lvPositions.Items.Count - 1
        mSegments(i - reverse) = New Segment
        mSegments(i - reverse).Start = MinToSec(lvPositions.Items(i - 1).SubItems(1).Text)
        mSegments(i - reverse).Finish = MinToSec(lvPositions.Items(i).Text)
      Next
      'Add last segment if needed
      If lvPositions.Items(i - 1).SubItems(1).Text = SecToMin(Math.Round(mPlayer.currentMedia.duration, 3)) Then
        ' Drops the unused trailing slot. A single row from 0 to the duration leaves an empty
        ' array, which mnuPlaySel_Click checks for.
        ReDim Preserve mSegments(lvPositions.Items.Count - 1 - reverse)
        Exit Select
      End If
      mSegments(i - reverse) = New Segment
      mSegments(i - reverse).Start = MinToSec(lvPositions.Items(i - 1).SubItems(1).Text)
      mSegments(i - reverse).Finish = Math.Round(mPlayer.currentMedia.duration, 3)
    Case AbstractMediaHandler.Mode.SaveSelected
      For i = 0 To lvPositions.Items.Count - 1
        mSegments(i) = New Segment
        mSegments(i).Start = MinToSec(lvPositions.Items(i).Text)
        mSegments(i).Finish = MinToSec(lvPositions.Items(i).SubItems(1).Text)
      Next
    End Select
    GetSegmentArray = mSegments
  End Function

  ''' <summary>
  ''' Gives the last row an end at the media duration when it has none, pauses the player and
  ''' appends that row to the trace. A failed write recreates the trace through ResetTrace, which
  ''' also rotates the current file to EditLast.Trace. Returns True when the list has rows; an empty
  ''' list falls through to the default False.
  ''' </summary>
  Private Function FinishTheList() As Boolean
    Dim i As Integer
    Dim endTime As String
    '
    i = lvPositions.Items.Count - 1
    If i >= 0 Then
      ' if no end for last, create one
      If lvPositions.Items(i).SubItems.Count = 1 Then
        endTime = SecToMin(Math.Round(mPlayer.currentMedia.duration, 3))
        lvPositions.Items(i).SubItems.Add(endTime)
      End If
      ' Save last position in case crash occurs
      mPlayer.Ctlcontrols.pause()
      Try
        mTrace.WriteLine(lvPositions.Items(i).Text & ", " & lvPositions.Items(i).SubItems(1).Text)
      Catch ex As Exception
        ResetTrace()
      End Try
      Return True
    End If
  End Function

  Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
    ShowHelp()
  End Sub

  Public Sub ShowHelp()
    Help.ShowHelp(Me, "Movica.chm")
  End Sub

#End Region

#Region "Tool Item Events"

  Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
    Dim frmA As New frmAbout
    '
    frmA.ShowDialog()
  End Sub

#End Region

#Region "Control Events"

  ''' <summary>
  ''' Button names from MPcontrols map to player actions; any name not listed is ignored.
  ''' </summary>
  Private Sub Mpcontrols_ButtonPress(ByVal Name As String) Handles MPcontrols.ButtonPress
    Select Case Name
    Case "cStop"
      mPlayer.Ctlcontrols.stop()
    Case "cPlay"
      If mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
        mPlayer.Ctlcontrols.pause()
      Else
        mPlayer.Ctlcontrols.play()
      End If
    Case "cBegin"
      mPlayer.Ctlcontrols.currentPosition = 0
    Case "cFRev"
      ToggleFastReverse()
    Case "cFFwd"
      ToggleFastForward()
    Case "cEnd"
      mPlayer.Ctlcontrols.pause()
      mPlayer.Ctlcontrols.currentPosition = mPlayer.currentMedia.duration
    Case "cSelStrt"
      StartSelection()
    Case "cSelEnd"
      EndSelection()
    Case "cMute"
      If MPcontrols.cMute.Pushed Then
        mPlayer.settings.mute = True
      Else
        mPlayer.settings.mute = False
      End If
    End Select
  End Sub

  Private Sub Mpcontrols_VolumeChanged(ByVal Value As Integer) Handles MPcontrols.VolumeChanged
    mPlayer.settings.volume = Value
  End Sub

  Private Sub Mpcontrols_SliderMoved(ByVal Start As Double) Handles MPcontrols.SliderMoved
    mPlayer.Ctlcontrols.currentPosition = Start
  End Sub

#End Region

#Region "Form Drag 'n Drop"

  Private Sub frmMain_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
    'react only if file(s)
    If e.Data.GetDataPresent(DataFormats.FileDrop) Then
      e.Effect = DragDropEffects.Copy
    Else
      e.Effect = DragDropEffects.None
    End If
  End Sub

  ''' <summary>
  ''' A single dropped file is opened if its extension is accepted. Several dropped files fill
  ''' lvFiles with the accepted ones, and each rejected file shows its own message. If only one was
  ''' accepted it is opened instead; if none was, lvFiles is emptied.
  ''' </summary>
  Private Sub frmMain_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
    Dim arrFiles As Array
    Dim Filename As String
    Dim nFiles As Integer
    Dim fName As String
    Dim i As Integer
    '
    arrFiles = e.Data.GetData(DataFormats.FileDrop)
    'only 1 file draged
    If arrFiles.GetLength(0) = 1 Then
      Filename = Convert.ToString(arrFiles.GetValue(0))
      Try
        ' isValidExtension throws instead of returning False, so the rejection message comes from
        ' this Catch.
        If isValidExtension(Filename) Then
          OpenFile(Filename)
        End If
      Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Invalid file format")
      End Try
    Else
      'Goto Join tab and add all the files
      Me.lvFiles.Items.Clear()
      For i = 0 To UBound(arrFiles)
        Filename = Convert.ToString(arrFiles.GetValue(i))
        Try
          If isValidExtension(Filename) Then
            Me.lvFiles.Items.Add(Filename)
            nFiles += 1
            fName = Filename
          End If
        Catch ex As Exception
          MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Invalid file format")
        End Try
      Next
      If nFiles > 1 Then
        Me.mainTabs.SelectedTab = Me.tabJoin
      ElseIf nFiles = 1 Then
        'Discard all and load the file
        OpenFile(fName)
      Else
        lvFiles.Items.Clear()
        statMain.Text = "No files could be opened !"
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns True for .mpg, .wmv, .asf or .mpeg in any letter case and throws ArgumentException for
  ''' any other extension, so it never returns False.
  ''' </summary>
  Private Function isValidExtension(ByVal Filename As String, Optional ByVal TestExt As String = ".mpg") As Boolean
    Dim testInfo As New FileInfo(Filename)
    Dim sExt As String
    Dim validExts() As String
    Dim idx As Integer
    '
    sExt = LCase(testInfo.Extension)
    validExts = Split(".mpg|.wmv|.asf|.mpeg", "|")
    For idx = 0 To UBound(validExts)
      If sExt = validExts(idx) Then
        Return True
      End If
    Next
    'throw a fit if invalid extension
    Throw New System.ArgumentException("Error in reading file " & Filename & vbCrLf & vbCrLf & _
                        "Files with extension '" & sExt & "' are not supported" & vbCrLf & _
                        "Only .wmv, .asf, .mpg and .mpeg files are allowed")
  End Function

#End Region

#Region "Player Events"

  ''' <summary>
  ''' Keys are ignored until the media is open. Home and End set marks, Ctrl+Delete removes the last
  ''' row, Space toggles pause, Ctrl+Left and Ctrl+Right jump two seconds, Ctrl+Up and Ctrl+Down
  ''' toggle fast forward and fast reverse, and plain Up and Down change the volume by 5 only while
  ''' playing.
  ''' </summary>
  Private Sub frmMain_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    '
    If Not mFileLoaded Then
      Exit Sub
    End If
    Select Case e.KeyCode
    Case System.Windows.Forms.Keys.Home
      StartSelection()
    Case System.Windows.Forms.Keys.End
      EndSelection()
    Case System.Windows.Forms.Keys.Delete
      If e.Control Then
        If lvPositions.Items.Count = 0 Then
          Exit Sub
        End If
        lvPositions.Items.RemoveAt(lvPositions.Items.Count - 1)
      End If
    Case System.Windows.Forms.Keys.Space
      ' Any state other than paused, stopped included, is treated as running and is paused.
      If mPlayer.playState <> WMPLib.WMPPlayState.wmppsPaused Then
        mPlayer.Ctlcontrols.pause()
        mPlayer.Focus()
      Else
        mPlayer.Ctlcontrols.play()
        mPlayer.Focus()
      End If
    Case System.Windows.Forms.Keys.Left
      If e.Control Then
        mPlayer.Ctlcontrols.currentPosition -= 2.0#
      End If
    Case System.Windows.Forms.Keys.Right
      If e.Control Then
        mPlayer.Ctlcontrols.currentPosition += 2.0#
      End If
    Case System.Windows.Forms.Keys.Up
      If e.Control Then
        Me.ToggleFastForward()
      ElseIf mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
        mPlayer.settings.volume += 5
        MPcontrols.Volume = mPlayer.settings.volume
      End If
    Case System.Windows.Forms.Keys.Down
      If e.Control Then
        Me.ToggleFastReverse()
      ElseIf mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
        mPlayer.settings.volume -= 5
        MPcontrols.Volume = mPlayer.settings.volume
      End If
    End Select
  End Sub

  ''' <summary>
  ''' On media open the row list and the copy buffer are emptied, mFileLoaded is set, and a Home key
  ''' is simulated to place the first start mark. mFileLoaded must be set first, or
  ''' mPlayer_KeyUpEvent would drop that key. Every other open state disables the control bar.
  ''' </summary>
  Private Sub mPlayer_OpenStateChange(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_OpenStateChangeEvent) Handles mPlayer.OpenStateChange
    Select Case mPlayer.openState
    Case WMPLib.WMPOpenState.wmposMediaOpen
      statMain.Text = "Media file opened"
      statDur.Text = SecToMin(mPlayer.currentMedia.duration)
      mPlayer.Focus()
      mFileLoaded = True
      lvPositions.Items.Clear()
      'no selection done as yet
      ReDim mItems(0)
      ' simulate the Home key
      mPlayer_KeyUpEvent(mPlayer, New AxWMPLib._WMPOCXEvents_KeyUpEvent(Keys.Home, 0))
      MPcontrols.SetToolbarMode(True)
    Case WMPLib.WMPOpenState.wmposMediaChanging
      statMain.Text = "Changing media file"
      MPcontrols.SetToolbarMode(False)
    Case Else
      MPcontrols.SetToolbarMode(False)
    End Select
  End Sub

  ''' <summary>
  ''' Same key map as frmMain_KeyUp, for keys that reach the player control. nShiftState is a bit
  ''' mask in which 2 is Ctrl, and the tests ask for equality, so Ctrl held together with Shift (3)
  ''' does not count.
  ''' </summary>
  Private Sub mPlayer_KeyUpEvent(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_KeyUpEvent) Handles mPlayer.KeyUpEvent
    If Not mFileLoaded Then
      Exit Sub
    End If
    '
    Select Case e.nKeyCode
    Case Keys.Home
      Me.StartSelection()
    Case Keys.End
      EndSelection()
    Case Keys.Delete
      If e.nShiftState = 2 Then
        If lvPositions.Items.Count = 0 Then
          Exit Sub
        End If
        lvPositions.Items.RemoveAt(lvPositions.Items.Count - 1)
      End If
    Case Keys.Space
      If mPlayer.playState <> WMPLib.WMPPlayState.wmppsPaused Then
        mPlayer.Ctlcontrols.pause()
      Else
        mPlayer.Ctlcontrols.play()
      End If
    Case Keys.Left
      If e.nShiftState = 2 Then
        mPlayer.Ctlcontrols.currentPosition -= 2.0#
      End If
    Case Keys.Right
      If e.nShiftState = 2 Then
        mPlayer.Ctlcontrols.currentPosition += 2.0#
      End If
    Case Keys.Up
      If e.nShiftState = 2 Then
        ToggleFastForward()
      ElseIf mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
        mPlayer.settings.volume += 5
        MPcontrols.Volume = mPlayer.settings.volume
      End If
    Case Keys.Down
      If e.nShiftState = 2 Then
        ToggleFastReverse()
      ElseIf mPlayer.playState = WMPLib.WMPPlayState.wmppsPlaying Then
        mPlayer.settings.volume -= 5
        MPcontrols.Volume = mPlayer.settings.volume
      End If
    End Select
  End Sub

  ''' <summary>
  ''' A stop, whether from the user or from Timer_Tick after the last segment, resets the fast modes
  ''' and the rate, completes the last row and moves the focus to the list.
  ''' </summary>
  Private Sub mPlayer_PlayStateChange(ByVal sender As System.Object, ByVal e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles mPlayer.PlayStateChange
    '
    With mPlayer
      If .playState = WMPLib.WMPPlayState.wmppsStopped Then
        mFFwd = False
        mFRev = False
        mPlayer.settings.rate = 1.0#
        'make sure terminated
        FinishTheList()
        lvPositions.Select()
      End If
      Debugs.Text = .settings.rate
    End With
  End Sub

  ''' <summary>
  ''' Shows the error code in hexadecimal together with the source URL and the player's description.
  ''' </summary>
  Private Sub Player_MediaError(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_MediaErrorEvent) Handles mPlayer.MediaError
    Dim mediaErrorItem As WMPLib.IWMPErrorItem
    Dim myMedia As WMPLib.IWMPMedia2
    Dim errorDescription As String
    '
    myMedia = CType(e.pMediaObject, WMPLib.IWMPMedia2)
    mediaErrorItem = myMedia.Error
    errorDescription = mediaErrorItem.errorDescription
    MessageBox.Show("Error " & mediaErrorItem.errorCode.ToString("X") & _
                    " in " & myMedia.sourceURL & vbCrLf & errorDescription, "Player Error")
  End Sub

#End Region

#Region "Fine Tuning Events"

  ''' <summary>
  ''' Maps slider positions to times around the selected segment. With span = Maximum - 2 *
  ''' mEditMargin, time = mSelStrt + (position - mEditMargin) * (mSelStop - mSelStrt) / span.
  ''' Example: a Maximum of 240 gives a span of 200; for a 10-30 s segment a handle at 20 is 10 s,
  ''' at 0 is 8 s and at 240 is 32 s, shown as -10 % and 110 %.
  ''' </summary>
  Private Sub DoFineTunerChanges(ByVal e As DoubleSliderEventArgs)
    Dim offsetLeft, offsetRight, constantShift As Integer
    Dim newStart, newEnd As Double
    Dim item As ListViewItem
    '
    'make sure last move is stopped and to give correct scale
    mPlayer.Ctlcontrols.pause()
    ' work out margins
    offsetLeft = e.Left - mEditMargin
    offsetRight = e.Right - mEditMargin
    constantShift = FineTuner.Maximum - 2 * mEditMargin
    statPos.Text = CStr(e.Left) & "/" & CStr(e.Right)
    ' work out times for messages
    newStart = mSelStrt + (offsetLeft * (mSelStop - mSelStrt)) / constantShift
    ' Clamped to the media: a start below 0 becomes 0, and an end past the duration becomes the
    ' duration.
    newStart = Math.Max(newStart, 0.0#)
    newEnd = mSelStrt + (offsetRight * (mSelStop - mSelStrt)) / constantShift
    newEnd = Math.Min(mPlayer.currentMedia.duration, newEnd)
    ' update listview and status messages
    statStrt.Text = CStr(CInt(100 * offsetLeft / constantShift)) & " %"
    statEnd.Text = CStr(CInt(100 * offsetRight / constantShift)) & " %"
    ' Update list
    item = lvPositions.SelectedItems(0)
    item.SubItems(0).Text = SecToMin(Math.Round(newStart, 3))
    item.SubItems(1).Text = SecToMin(Math.Round(newEnd, 3))
    item = Nothing
    ' Set new position
    Select Case e.Slider
    Case SelectedSlider.Left
      mPlayer.Ctlcontrols.currentPosition = newStart
    Case SelectedSlider.Right
      mPlayer.Ctlcontrols.currentPosition = newEnd
    End Select

  End Sub

#End Region

#Region "Tab events"

  Private Sub mainTabs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainTabs.SelectedIndexChanged
    ' The segment panel is 140 wide on the first two tabs and hidden on the third, where the file
    ' column takes the list's full width.
    Select Case mainTabs.SelectedIndex
    Case 0, 1
      panSegments.Width = 140
    Case 2
      panSegments.Width = 0
      lvFiles.Columns(0).Width = lvFiles.Width
    End Select
  End Sub

#End Region

#Region "Tool bar events"

  ''' <summary>
  ''' Buttons are told apart by their Tag text; any Tag not handled here shows a notice.
  ''' </summary>
  Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
    Select Case DirectCast(e.Button.Tag, String)
    Case "Open"
      With dlgOpenFile
        .Filter = "Video Files|*.wmv;*.asf;*.mpg;*.mpeg"
        .Multiselect = True
        If .ShowDialog() = DialogResult.OK Then
          If Len(.FileName()) > 0 Then
            ' Several chosen files are added as they are; only a single chosen file starts the
            ' search for like-named files.
            If .FileNames.Length > 1 Then
              Dim i As Integer
              For i = 0 To .FileNames.GetUpperBound(0)
                If IO.File.Exists(.FileNames(i)) Then lvFiles.Items.Add(.FileNames(i))
              Next
            Else
              If IO.File.Exists(.FileName) Then
                lvFiles.Items.Add(.FileName)
                ' Add like files
                If chkAuto.Checked Then
                  Dim strList() As String = FindLikeFiles(.FileName)
                  If strList IsNot Nothing Then
                    Dim i As Integer
                    For i = 0 To UBound(strList)
                      lvFiles.Items.Add(strList(i))
                    Next
                  End If
                End If
              End If
            End If
          End If
        End If
      End With
    Case "Join"
      Dim InFiles() As String
      Dim mFile, OutFile As String
      Dim ti As IO.FileInfo
      Dim i, j As Integer
      ' Kept so that mHandler can be restored after the join.
      Dim editHandler As AbstractMediaHandler = mHandler
      '
      If lvFiles.Items.Count = 0 Then
        Exit Sub
      End If
      mFile = lvFiles.Items(0).Text
      ti = New IO.FileInfo(mFile)
      ' The handler is chosen from the first file's extension and serves every listed part. The
      ' opened video's handler is put back after the join.
      If Not CreateHandler(ti.Extension) Then
        Exit Sub
      End If
      dlgSaveFile.InitialDirectory = dlgOpenFile.InitialDirectory
      dlgSaveFile.DefaultExt = mHandler(False)
      dlgSaveFile.FileName = ""
      dlgSaveFile.Filter = mHandler(True) & " |" & "*" & mHandler(False)
      If dlgSaveFile.ShowDialog() = DialogResult.OK Then
        OutFile = dlgSaveFile.FileName
        With lvFiles
          ' Inputs are joined in the list's current order, which the Sort button can change.
          ReDim InFiles(.Items.Count - 1)
          For i = 0 To .Items.Count - 1
            InFiles(i) = .Items(i).Text
          Next
          Me.mainTabs.SelectedTab = tabTrace
          Me.rtfTrace.SelectedText = vbCrLf
          With rtfTrace
            Dim k As Integer
            If mHandler.Join(InFiles, OutFile, rtfTrace) Then
              k = .TextLength
              .SelectedText = vbCrLf & "Success !!" & vbCrLf
              .SelectionStart = k
              .SelectionLength = 11
              .SelectionColor = Color.Blue
              .SelectionStart = .TextLength
              .SelectionLength = 0
              ' The inputs go to the Recycle Bin without a prompt, and only after a successful
              ' join.
              For j = 0 To lvFiles.Items.Count - 1
                TrashFile(InFiles(j))
              Next
            Else
              k = .TextLength
              .SelectedText = vbCrLf & "Conversion Failed !!" & vbCrLf
              .SelectionStart = k
              .SelectionLength = 21
              .SelectionColor = Color.Red
              .SelectionStart = .TextLength
              .SelectionLength = 0
            End If
            .SelectionColor = Color.Black
          End With
        End With
      End If
      mHandler = editHandler
    Case "Remove"
      If lvFiles.Items.Count = 0 Then
        Exit Sub
      End If
      Dim litem As ListViewItem
      For Each litem In lvFiles.SelectedItems
        lvFiles.Items.Remove(litem)
      Next
    Case "Sort"
      Dim Items() As String
      Dim i As Integer
      '
      With lvFiles
        ReDim Items(.Items.Count - 1)
        For i = 0 To .Items.Count - 1
          Items(i) = .Items(i).Text
        Next
        ' Array.Sort compares whole paths as culture-aware text, character by character, so clip10
        ' sorts before clip2.
        Array.Sort(Items)
        .Items.Clear()
        For i = 0 To UBound(Items)
          .Items.Add(Items(i))
        Next
      End With
    Case "Clear"
      lvFiles.Items.Clear()
    Case Else
      MsgBox("Not implemented yet", MsgBoxStyle.OKOnly, "Member " & e.Button.Tag)
    End Select
  End Sub

  ''' <summary>
  ''' Finds other files in the same folder that share the source's name stem and whose extension
  ''' mTypes.ExtSupported accepts for the source's format. The matches come in directory order and
  ''' leave out the source itself; Nothing means there were none.
  ''' </summary>
  Private Function FindLikeFiles(ByVal Filename As String) As String()
    Dim fileinfo As IO.FileInfo
    Dim dirInfo As IO.DirectoryInfo
    Dim list() As String
    Dim cnt As Integer
    Dim filelist() As IO.FileInfo
    Dim sName As String
    Dim type As MediaTypes.Format
    Dim finfo As IO.FileInfo
    Dim sAsc As Integer
    Dim i As Integer
    Dim numFound As Boolean
    '
    'Extract file name and strip of the numerical component at the end
    fileinfo = New IO.FileInfo(Filename)
    dirInfo = fileinfo.Directory
    sName = fileinfo.Name
    sName = sName.Remove(sName.Length - fileinfo.Extension.Length, fileinfo.Extension.Length)
    ' The stem loses its trailing digits and the one character before them: movie_01.mpg gives
    ' movie, so movie* is searched. A name without digits keeps its whole stem.
    For i = sName.Length - 1 To 0 Step -1
      sAsc = Asc(sName.Chars(i))
      If sAsc < 58 AndAlso sAsc > 47 Then
        numFound = True
      End If
      If numFound AndAlso (sAsc > 57 Or sAsc < 48) Then
        sName = sName.Remove(i, sName.Length - i)
        Exit For
      End If
    Next
    filelist = dirInfo.GetFiles(sName & "*")
    type = mTypes.FindFormat(fileinfo.Extension)
    'There will be at least 1 duplicate - the source
    If filelist.Length > 1 Then
      ' Room for every match but one, because the source always fits its own stem pattern; the
      ' array is trimmed to cnt afterwards.
      ReDim list(filelist.Length - 2)
      For Each finfo In filelist
        If finfo.FullName <> Filename AndAlso _
           mTypes.ExtSupported(type, finfo.Extension) Then
          list(cnt) = finfo.FullName
          cnt += 1
        End If
      Next
    End If
    If cnt > 0 Then
      ReDim Preserve list(cnt - 1)
    Else
      list = Nothing
    End If
    ' Returns Nothing when no other supported file matches; the caller checks for that.
    Return list
  End Function

  Private Sub chkAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAuto.CheckedChanged
    ' The designer's default raises this before Load has read the stored setting; it must not
    ' overwrite that setting.
    If Not IsHandleCreated Then Exit Sub
    SaveSetting("Movica", "Joining", "AutoDetect", chkAuto.Checked.ToString)
  End Sub

#End Region

#Region "List view events"

  ''' <summary>
  ''' Shared by lvPositions (on KeyDown) and lvFiles (on KeyUp). Delete removes the selected rows,
  ''' and F11 or F12 moves the selection up or down one place. Ctrl+C, Ctrl+V and the arrow nudges
  ''' act only on lvPositions: Left moves the tuner's left handle one unit, Shift+Left moves its
  ''' right handle, and Right does the same the other way.
  ''' </summary>
  Private Sub lvPositions_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvPositions.KeyDown, lvFiles.KeyUp
    Dim lvControl As ListView
    Dim i As Integer
    Dim lastIndex As Integer
    Dim sliderEvent As DoubleSliderEventArgs
    Dim jumpTo As Integer
    '
    lvControl = CType(sender, ListView)
    With lvControl
      If .Items.Count = 0 Then
        Exit Sub
      End If
      If .SelectedItems.Count = 0 Then
        Exit Sub
      End If
      lastIndex = .SelectedIndices.Count - 1
      mAllowListIndexChange = True
      Select Case e.KeyCode
      Case Keys.Delete ' Delete
        DeleteSelected(lvControl)
      Case Keys.F11
        ' No move when the first row is selected. Each run of adjacent selected rows moves up by
        ' carrying the row just above the run to the slot after it: in A B C D with C selected, B
        ' is copied to index 3 and removed, giving A C B D.
        If .SelectedIndices.Contains(0) Then Exit Sub
        jumpTo = .SelectedIndices.Item(lastIndex) + 1
        For i = .SelectedIndices.Count - 1 To 0 Step -1 'process backwards otherwise we will be shifting already shifted items
          If i > 0 Then
            If .SelectedIndices(i - 1) <> .SelectedIndices(i) - 1 Then
              JumpItem(lvControl, .Items(.SelectedIndices(i) - 1), jumpTo)
              jumpTo = .SelectedIndices(i - 1) + 1
            End If
          Else
            JumpItem(lvControl, .Items(.SelectedIndices(i) - 1), jumpTo)
          End If
        Next
      Case Keys.F12
        ' The mirror case: the row just below each run is carried to the run's first slot, so A B
        ' C D with B selected gives A C B D.
        If .SelectedIndices.Contains(.Items.Count - 1) Then Exit Sub
        jumpTo = .SelectedIndices(0)
        For i = 0 To .SelectedIndices.Count - 1 'process forwards, otherwise we will be shifting already shifted items
          If i < lastIndex Then
            If .SelectedIndices(i + 1) <> .SelectedIndices(i) + 1 Then
              JumpItem(lvControl, .Items(.SelectedIndices(i) + 1), jumpTo)
              jumpTo = .SelectedIndices(i + 1)
            End If
          Else
            JumpItem(lvControl, .Items(.SelectedIndices(i) + 1), jumpTo)
          End If
        Next
      Case Keys.C ' Copy
        ' Copy, paste and the fine tuner work on the segment list alone, not on the join list.
        If e.Control AndAlso lvControl Is lvPositions Then
          CopySelected()
        End If
      Case Keys.V 'Paste
        If e.Control AndAlso lvControl Is lvPositions Then
          PasteSelected()
        End If
      Case Keys.Left
        If lvControl IsNot lvPositions Then Exit Sub
        mAllowListIndexChange = False ' Update event not done here
        sliderEvent = New DoubleSliderEventArgs
        If e.Control Then
          Exit Sub
        ElseIf e.Shift Then
          sliderEvent.Slider = SelectedSlider.Right
          ' Clamped to the slider's Minimum and Maximum.
          FineTuner.RightValue = Math.Max(FineTuner.RightValue - 1, FineTuner.Minimum)
        Else
          sliderEvent.Slider = SelectedSlider.Left
          FineTuner.LeftValue = Math.Max(FineTuner.LeftValue - 1, FineTuner.Minimum)
        End If
        ' The event carries both handle positions, as a drag of the slider would, so
        ' DoFineTunerChanges updates the start and the end together.
        sliderEvent.Left = FineTuner.LeftValue
        sliderEvent.Right = FineTuner.RightValue
        DoFineTunerChanges(sliderEvent)
        FineTuner.Refresh()
      Case Keys.Right
        If lvControl IsNot lvPositions Then Exit Sub
        mAllowListIndexChange = False ' Update event not done here
        sliderEvent = New DoubleSliderEventArgs
        If e.Control Then
          Exit Sub
        ElseIf e.Shift Then
          sliderEvent.Slider = SelectedSlider.Right
          FineTuner.RightValue = Math.Min(FineTuner.RightValue + 1, FineTuner.Maximum)
        Else
          sliderEvent.Slider = SelectedSlider.Left
          FineTuner.LeftValue = Math.Min(FineTuner.LeftValue + 1, FineTuner.Maximum)
        End If
        sliderEvent.Left = FineTuner.LeftValue
        sliderEvent.Right = FineTuner.RightValue
        DoFineTunerChanges(sliderEvent)
        FineTuner.Refresh()
      End Select
    End With
  End Sub

  Private Sub lvPositions_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lvPositions.PreviewKeyDown
    ' Mono's ListView leaves Shift+Left and Shift+Right to the form, which moves the focus away;
    ' as input keys they reach lvPositions_KeyUp and tune the end handle.
    If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then e.IsInputKey = True
  End Sub

  ''' <summary>
  ''' A single selected row with an end becomes the tuner's segment: its times are stored, the
  ''' handles go back to the margins and the player shows its start frame. A row without an end
  ''' leaves the tuner as it was, and no selection or several selected rows hide the tuner.
  ''' </summary>
  Private Sub lvPositions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPositions.SelectedIndexChanged
    '
    If Not mAllowListIndexChange Then
      Exit Sub ' update not required
    End If
    With lvPositions
      If .SelectedItems.Count = 1 Then
        With .SelectedItems(0)
          If .SubItems.Count = 1 Then Exit Sub
          mSelStrt = MinToSec(.Text)
          mSelStop = MinToSec(.SubItems(1).Text)
        End With
        ' Set up slider
        FineTuner.Visible = True
        ' The margins put the handles exactly on mSelStrt and mSelStop.
        FineTuner.LeftValue = mEditMargin
        FineTuner.RightValue = FineTuner.Maximum - mEditMargin
        FineTuner.Refresh()
        statStrt.Text = "0 %"
        statEnd.Text = "100 %"
        mPlayer.Ctlcontrols.currentPosition = mSelStrt
        ' Play and an immediate pause leave the player paused at mSelStrt.
        mPlayer.Ctlcontrols.play()
        mPlayer.Ctlcontrols.pause()
      Else
        FineTuner.Visible = False
      End If
    End With
  End Sub

  ''' <summary>
  ''' When focus arrives with nothing selected, the first row is selected, so the key handlers,
  ''' which skip a list with no selection, have a row to act on.
  ''' </summary>
  Private Sub lvPositions_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPositions.GotFocus, lvFiles.GotFocus
    Dim lvControl As ListView
    '
    lvControl = CType(sender, ListView)
    With lvControl
      If .Items.Count = 0 Then
        Exit Sub
      End If
      If .SelectedIndices.Count = 0 Then
        .Items(0).Selected = True
      End If
    End With
  End Sub

#End Region

#Region "Menu items"

  ''' <summary>
  ''' Paste is enabled only when the copy buffer holds rows, and Copy and Delete only when rows are
  ''' selected.
  ''' </summary>
  Private Sub SegMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles SegMenu.Popup
    '
    If mItems Is Nothing OrElse mItems(0) Is Nothing Then
      mnuPaste.Enabled = False
    Else
      mnuPaste.Enabled = True
    End If
    If lvPositions.SelectedItems.Count = 0 Then
      mnuCopy.Enabled = False
      mnuDelete.Enabled = False
    Else
      mnuCopy.Enabled = True
      mnuDelete.Enabled = True
    End If
  End Sub

  Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
    If lvPositions.SelectedItems.Count = 0 Then Exit Sub
    CopySelected()
  End Sub

  Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
    If lvPositions.SelectedItems.Count = 0 Then Exit Sub
    DeleteSelected(lvPositions)
  End Sub

  Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
    PasteSelected()
  End Sub
#End Region

#Region "Private helper functions"

  Private Sub DeleteSelected(ByVal lvControl As ListView)
    Dim litem As ListViewItem
    '
    With lvControl
      For Each litem In .SelectedItems
        .Items.Remove(litem)
      Next
    End With
  End Sub

  ''' <summary>
  ''' Keeps references to the selected rows, not copies. Their texts are read at paste time, so a
  ''' copied row that is edited before pasting is pasted with its new times. The buffer is sized
  ''' from the selection, and every caller first checks that a row is selected.
  ''' </summary>
  Private Sub CopySelected()
    Dim i As Integer
    '
    With lvPositions
      ReDim mItems(.SelectedItems.Count - 1)
      For i = 0 To .SelectedItems.Count - 1
        mItems(i) = .SelectedItems(i)
      Next
    End With
  End Sub

  Private Sub PasteSelected()
    Dim ipos As Integer
    Dim jpos As Integer
    Dim ii As ListViewItem
    '
    If mItems Is Nothing OrElse mItems(0) Is Nothing Then Exit Sub
    With lvPositions
      If .SelectedItems.Count = 0 Then
        ' With an empty list and no selection, ipos is -1, so the copies start at index 0.
        ipos = .Items.Count - 1
      Else
        ipos = .SelectedItems(0).Index
      End If
      ' Copies go after the first selected item, or after the last item when none is selected,
      ' keeping their copied order. Example: ipos 2 with two copied items fills positions 3 and 4.
      ' A new copy each time lets the same copy be pasted repeatedly.
      For jpos = 1 To mItems.Length
        ii = CopyItem(mItems(jpos - 1))
        .Items.Insert(ipos + jpos, ii)
      Next
    End With
  End Sub

  Private Sub FineTuner_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FineTuner.MouseUp
    ' Ensure slider for player and finetuner are synchronised
    mPlayer.Ctlcontrols.play()
    mPlayer.Ctlcontrols.pause()
  End Sub

  Private Sub FineTuner_SliderChanged(ByVal sender As Object, ByVal e As Editor.DoubleSliderEventArgs) Handles FineTuner.SliderChanged
    DoFineTunerChanges(e)
  End Sub

  Private Sub JumpItem(ByVal lvControl As ListView, ByVal Item As ListViewItem, ByVal Jump2Pos As Integer)
    Dim newItem As ListViewItem
    '
    With lvControl
      ' The copy is inserted before the original is removed, so Jump2Pos counts positions as they
      ' were before the move. A ListViewItem can sit in only one list at a time, hence the copy.
      newItem = CopyItem(Item)
      .Items.Insert(Jump2Pos, newItem)
      .Items.Remove(Item)
    End With
  End Sub

  ''' <summary>
  ''' Only the column texts carry over; every other property of the row keeps its default in the
  ''' copy.
  ''' </summary>
  Private Function CopyItem(ByVal Item As ListViewItem) As ListViewItem
    Dim texts(Item.SubItems.Count - 1) As String
    Dim i As Integer
    '
    ' Made from the item's texts: Mono's Clone leaves the copy's sub-items owned by the original,
    ' so the copy's End column is laid out on the original's line and never drawn.
    For i = 0 To Item.SubItems.Count - 1
      texts(i) = Item.SubItems(i).Text
    Next
    Return New ListViewItem(texts)
  End Function

  ''' <summary>
  ''' Picks the handler type from the extension in any letter case; both types are built on mInFile,
  ''' the opened file. An unsupported extension shows a message, clears the player URL and leaves
  ''' mHandler unchanged.
  ''' </summary>
  Private Function CreateHandler(ByVal Extension As String) As Boolean
    '
    Select Case LCase(Extension)
    Case ".mpg", ".mpeg"
      mHandler = New MPGhandler(mInFile)
      Return True
    Case ".wmv", ".asf"
      mHandler = New ASFhandler(mInFile)
      Return True
    Case Else
      MsgBox("Filetype not supported: " & Extension)
      mPlayer.URL = ""
      Return False
    End Select
  End Function

  ''' <summary>
  ''' Replaces the rows with the pairs logged in EditLast.Trace, which is the trace of the previous
  ''' opening after ResetTrace rotated it. Each line is split on a comma and a space, and a line
  ''' without one gives a row with no end. Every line makes a row, so a pair logged twice appears
  ''' twice. A missing file makes the reader throw before the list is cleared.
  ''' </summary>
  Private Sub mnuLoadTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadTrace.Click
    Dim mReader As StreamReader
    Dim aLine As String
    Dim Elements() As String
    Dim item As ListViewItem
    '
    mReader = New StreamReader(mPath & "EditLast.Trace")
    lvPositions.Items.Clear()
    Do
      aLine = mReader.ReadLine()
      ' ReadLine gives Nothing at the end of the file; Len treats that as 0, so it is skipped
      ' before the loop test stops the reading.
      If Len(aLine) > 0 Then
        Elements = Split(aLine, ", ")
        item = lvPositions.Items.Add(Elements(0))
        If UBound(Elements) > 0 Then item.SubItems.Add(Elements(1))
      End If
    Loop Until aLine Is Nothing
    mReader.Close()
  End Sub

  ''' <summary>
  ''' Formats seconds by treating them as a fraction of a day. Example: 75.5 gives 01:15.500 and
  ''' 3725 gives 01:02:05.000; hours count within one day, so 90000 s shows as 01:00:00.000.
  ''' </summary>
  Private Function SecToMin(ByVal Sec As Double) As String
    Dim dTime As DateTime
    '
    dTime = DateTime.FromOADate(Sec / 86400.0)
    If Sec >= 3600 Then
      Return dTime.ToString("HH:mm:ss.fff")
    Else
      Return dTime.ToString("mm:ss.fff")
    End If
  End Function

  ''' <summary>
  ''' Reverses SecToMin by splitting on colons: 01:15.500 gives 60 + 15.5 = 75.5, and 01:02:05.000
  ''' gives 3725. Val reads a period as the decimal point in any culture, and a bare number such as
  ''' the start 0 is taken as seconds. Text with more than two colons returns 0.
  ''' </summary>
  Private Function MinToSec(ByVal Min As String) As Double
    Dim mTime As String()
    '
    mTime = Split(Min, ":")
    Select Case UBound(mTime)
    Case 0
      Return Val(mTime(0))
    Case 1
      Return Val(mTime(0)) * 60.0# + Val(mTime(1))
    Case 2
      Return Val(mTime(0)) * 3600.0# + Val(mTime(1)) * 60.0# + Val(mTime(2))
    End Select
  End Function

  ''' <summary>
  ''' Sends one file to the Recycle Bin without a prompt. A missing file only shows a message and
  ''' returns True; the path through the shell call ends with the default False.
  ''' </summary>
  Private Function TrashFile(ByRef sPath As String) As Boolean
    Dim FileOP As SHFILEOPSTRUCT
    '
    If Not IO.File.Exists(sPath) Then
      MsgBox("Could not find " & sPath & "." & vbCrLf & _
                     "Please verify the path.")
      Return True
    End If
    With FileOP
      .wFunc = FO_DELETE
      ' pFrom must end in two null characters: the one added here and the terminator added when
      ' the string is marshalled make the pair.
      .pFrom = sPath & vbNullChar
      .pTo = vbNullChar
      .fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION
      .lpszProgressTitle = "Sending " & sPath & " to the Recycle Bin"
    End With
    Try
      SHFileOperation(FileOP)
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Toggles between double speed and normal speed, cancelling fast reverse each time and keeping
  ''' both control-bar buttons in step.
  ''' </summary>
  Private Sub ToggleFastForward()
    Dim fRate As Double
    '
    ' Pause the player so that the current position is not lost
    mPlayer.Ctlcontrols.pause()
    mFRev = False
    MPcontrols.cFRev.Pushed = False
    If mFFwd Then
      mFFwd = False
      fRate = 1.0#
    Else
      mFFwd = True
      fRate = 2.0#
    End If
    mPlayer.settings.rate = fRate
    mPlayer.Ctlcontrols.play()
    MPcontrols.cFFwd.Pushed = mFFwd
  End Sub

  ''' <summary>
  ''' Works as ToggleFastForward does, with a rate of -2 for reverse.
  ''' </summary>
  Private Sub ToggleFastReverse()
    Dim fRate As Double
    '
    ' Pause the player so that the current position is not lost
    mPlayer.Ctlcontrols.pause()
    mFFwd = False
    MPcontrols.cFFwd.Pushed = False
    mPlayer.Ctlcontrols.pause()
    If mFRev Then
      mFRev = False
      fRate = 1.0#
    Else
      mFRev = True
      fRate = -2.0#
    End If
    mPlayer.settings.rate = fRate
    mPlayer.Ctlcontrols.play()
    MPcontrols.cFRev.Pushed = mFRev
  End Sub

  ''' <summary>
  ''' Records a start at the player position minus mReactTime, rounded to milliseconds. With no
  ''' rows, or when the last row already has an end, a new row is added; in the second case the
  ''' completed last row is logged to the trace. When the last row has only a start, that start is
  ''' replaced. Example: position 12.400 gives 00:12.250.
  ''' </summary>
  Private Sub StartSelection()
    Dim iPos As Integer
    Dim dPos As Double
    Dim item As ListViewItem
    '
    With mPlayer.Ctlcontrols
      dPos = Math.Round(.currentPosition, 3)
    End With
    iPos = lvPositions.Items.Count - 1
    With lvPositions
      If iPos < 0 Then
        item = New ListViewItem()
        If dPos < mReactTime Then
          item.Text = "0"
        Else
          item.Text = SecToMin(dPos - mReactTime)
        End If
        lvPositions.Items.Add(item)
      ElseIf .Items(iPos).SubItems.Count > 1 Then
        item = New ListViewItem()
        If dPos < mReactTime Then
          item.Text = "0"
        Else
          item.Text = SecToMin(dPos - mReactTime)
        End If
        lvPositions.Items.Add(item)
        mTrace.WriteLine(lvPositions.Items(iPos).Text & ", " & lvPositions.Items(iPos).SubItems(1).Text)
      ElseIf dPos < mReactTime Then
        .Items(iPos).Text = "0"
      Else
        .Items(iPos).Text = SecToMin(dPos - mReactTime)
      End If
    End With
  End Sub

  ''' <summary>
  ''' Sets or moves the end of the last row to the position minus mReactTime, but only if that time
  ''' falls after the row's start. Example: with a start of 00:10.000, position 10.100 gives 9.95,
  ''' so nothing changes. The row is logged later, by StartSelection or FinishTheList.
  ''' </summary>
  Private Sub EndSelection()
    Dim iPos As Integer
    Dim dPos As Double
    '
    With mPlayer.Ctlcontrols
      dPos = Math.Round(.currentPosition, 3)
    End With
    iPos = lvPositions.Items.Count - 1
    If iPos < 0 Then Exit Sub
    With lvPositions.Items(iPos)
      If dPos - mReactTime <= MinToSec(.Text) Then
        Exit Sub
      End If
      If .SubItems.Count = 1 Then
        .SubItems.Add(SecToMin(dPos - mReactTime))
      Else
        .SubItems(1).Text = SecToMin(dPos - mReactTime)
      End If
    End With
  End Sub

#End Region

  Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
  End Sub
End Class
