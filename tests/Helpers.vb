Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A main window as the program starts it, with its private members reached by name.
''' </summary>
Public Class MainWindow
    Implements IDisposable

    Public ReadOnly Form As New Editor.frmMain
    Public Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Sub New()
        Form.Show()
        Pump(0.2)
    End Sub

    ''' <summary>
    ''' A control, field or property of frmMain, or of one of its controls: "MPcontrols.cPlay".
    ''' </summary>
    Function [Get](ByVal Path As String) As Object
        Dim Target As Object = Form
        For Each Name As String In Path.Split("."c)
            Dim Field As FieldInfo = Target.GetType().GetField(Name, Flags)
            If Field Is Nothing Then
                Target = Target.GetType().GetProperty(Name, Flags).GetValue(Target, Nothing)
            Else
                Target = Field.GetValue(Target)
            End If
        Next
        Return Target
    End Function

    Function List(ByVal Name As String) As ListView
        Return CType([Get](Name), ListView)
    End Function

    Function Text(ByVal Name As String) As String
        Return [Get](Name).Text
    End Function

    ReadOnly Property Player() As AxWMPLib.AxWindowsMediaPlayer
        Get
            Return CType([Get]("mPlayer"), AxWMPLib.AxWindowsMediaPlayer)
        End Get
    End Property

    ''' <summary>
    ''' The list's lines as "start-end".
    ''' </summary>
    Function Segments() As String()
        Return List("lvPositions").Items.Cast(Of ListViewItem).Select(Function(i) String.Join("-", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    ''' <summary>
    ''' Fills the segment list with lines such as "00:01.000-00:03.000".
    ''' </summary>
    Sub SetSegments(ByVal ParamArray Lines() As String)
        List("lvPositions").Items.Clear()
        For Each Line As String In Lines
            List("lvPositions").Items.Add(New ListViewItem(Line.Split("-"c)))
        Next
    End Sub

    Function TraceFile(ByVal Name As String) As String()
        Using Reader As New IO.StreamReader(New IO.FileStream(AppDomain.CurrentDomain.BaseDirectory & Name, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Return Reader.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.TrimEnd(vbCr(0))).ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Pumps events while the player plays, at most Seconds, and returns the positions seen.
    ''' </summary>
    Function PlayedPositions(ByVal Seconds As Double) As List(Of Double)
        Dim Seen As New List(Of Double)
        Dim Until As Date = Date.Now.AddSeconds(Seconds)
        Do While Player.playState = WMPLib.WMPPlayState.wmppsPlaying AndAlso Date.Now < Until
            Seen.Add(Player.Ctlcontrols.currentPosition)
            Pump(0.02)
        Loop
        Return Seen
    End Function

    Function [Call](ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Invoke(Form, Name, Args)
    End Function

    Shared Function Invoke(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Try
            Return Target.GetType().GetMethod(Name, Flags).Invoke(Target, Args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' A key released in the window (KeyPreview), or pressed in a list when one is named. As Mono's
    ''' message loop does, a Shift+arrow key reaches the list's KeyDown only when its PreviewKeyDown
    ''' marks it as an input key; otherwise the form takes it and moves the focus.
    ''' </summary>
    Sub Key(ByVal KeyData As Keys, Optional ByVal InList As String = Nothing)
        Dim Args As New KeyEventArgs(KeyData)
        Dim Preview As New PreviewKeyDownEventArgs(KeyData)
        If InList Is Nothing Then
            Invoke(Form, "OnKeyUp", Args)
        Else
            Invoke(List(InList), "OnPreviewKeyDown", Preview)
            If Preview.IsInputKey OrElse Not Args.Shift OrElse Args.KeyCode < Keys.Left OrElse Args.KeyCode > Keys.Down Then
                Invoke(List(InList), "OnKeyDown", Args)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicks the button with this Tag on a toolbar: "MPcontrols.tbButtons" or "ToolBar1".
    ''' </summary>
    Sub Press(ByVal Bar As String, ByVal Tag As String)
        Dim Tools As ToolBar = CType([Get](Bar), ToolBar)
        Invoke(Tools, "OnButtonClick", New ToolBarButtonClickEventArgs(Tools.Buttons.Cast(Of ToolBarButton).First(Function(b) CStr(b.Tag) = Tag)))
    End Sub

    Sub Menu(ByVal Name As String)
        CType([Get](Name), MenuItem).PerformClick()
    End Sub

    Sub Open(ByVal File As String)
        Using New Answerer(File)
            Menu("mnuOpen")
        End Using
        Pump(0.1)
    End Sub

    ''' <summary>
    ''' Moves the player to Seconds and presses Home or End there.
    ''' </summary>
    Sub Mark(ByVal Seconds As Double, ByVal KeyData As Keys)
        Player.Ctlcontrols.currentPosition = Seconds
        Key(KeyData)
    End Sub

    ''' <summary>
    ''' Presses the left mouse button on Target at FromX, moves it to ToX and lets it go there.
    ''' </summary>
    Shared Sub Drag(ByVal Target As Control, ByVal FromX As Integer, ByVal ToX As Integer)
        Invoke(Target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, FromX, 5, 0))
        Invoke(Target, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, ToX, 5, 0))
        Invoke(Target, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, ToX, 5, 0))
    End Sub

    Sub Drop(ByVal ParamArray Files() As String)
        Invoke(Form, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, Files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    Shared Sub Pump(ByVal Seconds As Double)
        Dim Until As Date = Date.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Date.Now < Until
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        CType([Get]("mTrace"), IO.StreamWriter).Close()
        Form.Dispose()
    End Sub
End Class

''' <summary>
''' Answers the modal dialogs that open while it lives, in turn: a file name (or names) for a file
''' dialog, a DialogResult for another. Messages keeps a message box's text, or another dialog's
''' title and its controls' texts joined by "|".
''' </summary>
Public Class Answerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly mAnswers As Queue(Of Object)
    Private WithEvents mTimer As New Timer

    Sub New(ByVal ParamArray Answers() As Object)
        mAnswers = New Queue(Of Object)(Answers)
        mTimer.Interval = 100
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Dialog.Modal OrElse Not Dialog.Visible Then Continue For
            Dim Answer As Object = If(mAnswers.Count > 0, mAnswers.Dequeue(), DialogResult.OK)
            If Dialog.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(Dialog.GetType().GetField("msgbox_text", MainWindow.Flags).GetValue(Dialog)))
                Dialog.DialogResult = CType(Answer, DialogResult)
            ElseIf TypeOf Answer Is String Then
                Find(Of ComboBox)(Dialog, Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = CStr(Answer)
                ' Clicked once this tick has ended, so that a dialog it opens is answered too.
                Dim Accept As Button = Find(Of Button)(Dialog, Function(b) b.Text.Contains("Open") OrElse b.Text.Contains("Save"))
                Dialog.BeginInvoke(New Action(AddressOf Accept.PerformClick))
            Else
                Messages.Add(String.Join("|", {Dialog.Text}.Concat(Dialog.Controls.Cast(Of Control).Select(Function(c) c.Text))))
                Dialog.DialogResult = CType(Answer, DialogResult)
            End If
        Next
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Match As Func(Of T, Boolean)) As T
        For Each Child As Control In Parent.Controls
            If TypeOf Child Is T AndAlso Match(CType(Child, T)) Then Return CType(Child, T)
            Dim Found As T = Find(Of T)(Child, Match)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class

''' <summary>
''' Videos made by ffmpeg: 10 s of test picture and a tone, each in a new folder of its own.
''' </summary>
Public Module Media
    Function Make(ByVal Name As String) As String
        Dim File As String = NewFile(Name)
        Dim Codecs As String = If(Name.EndsWith(".wmv"), "-c:v wmv2 -c:a wmav2", "-c:v mpeg1video -c:a mp2 -f mpeg")
        Run("ffmpeg", "-v error -f lavfi -i testsrc=duration=10:size=160x120:rate=25 -f lavfi -i sine=duration=10 " & Codecs & " """ & File & """")
        Return File
    End Function

    ''' <summary>
    ''' How long a video made here lasts, counted in its frames at 25 a second.
    ''' </summary>
    Function Seconds(ByVal File As String) As Double
        Return Val(Run("ffprobe", "-v error -count_packets -select_streams v -show_entries stream=nb_read_packets -of csv=p=0 """ & File & """")) / 25
    End Function

    Function NewFile(ByVal Name As String) As String
        Return IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName, Name)
    End Function

    Function Run(ByVal Command As String, ByVal Arguments As String) As String
        Dim Info As New ProcessStartInfo(Command, Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using Started As Process = Process.Start(Info)
            Run = Started.StandardOutput.ReadToEnd()
            Started.WaitForExit()
        End Using
    End Function
End Module
