''' <summary>
''' A part of the media to keep, from Start to Finish in seconds.
''' </summary>
Public Class Segment
    Public Start As Double
    Public Finish As Double
End Class

''' <summary>
''' Cuts and joins one kind of media file through a command-line converter.
''' </summary>
Public MustInherit Class AbstractMediaHandler
    Enum Mode
        SaveSelected
        DeleteSelected
    End Enum

    Protected mConverter As String
    Protected mInFile As String
    Protected mOutFile As String
    Protected mSegments() As Segment
    Protected mJoinFiles() As String

    Sub New(ByVal InputFile As String)
        mInFile = InputFile
    End Sub

    ReadOnly Property InputFile() As String
        Get
            Return mInFile
        End Get
    End Property

    MustOverride ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String

    ''' <summary>
    ''' Extension(LongForm) as the default property, so that mHandler(False) gives ".mpg".
    ''' </summary>
    Default ReadOnly Property Item(ByVal LongForm As Boolean) As String
        Get
            Return Extension(LongForm)
        End Get
    End Property

    Overridable Function Save(ByVal Filename As String, ByVal Segments() As Segment, ByVal rtfBox As RichTextBox, Optional ByVal Mode As AbstractMediaHandler.Mode = AbstractMediaHandler.Mode.SaveSelected) As Boolean
        mOutFile = Filename
        mSegments = Segments
    End Function

    Overridable Function Join(ByVal InFiles() As String, ByVal OutFile As String, ByVal rtfBox As RichTextBox) As Boolean
        mJoinFiles = InFiles
        mOutFile = OutFile
    End Function

    ''' <summary>
    ''' Runs the converter with Arguments and waits for it to end, writing the command and the
    ''' converter's output into rtfBox. NoWindow asks that no console window be shown.
    ''' </summary>
    Protected Sub RunConverter(ByVal Arguments As String, ByVal rtfBox As RichTextBox, ByVal NoWindow As Boolean)
        Dim Converter As New Process
        Dim Errors As Threading.Tasks.Task(Of String)
        '
        With Converter.StartInfo
            .FileName = mConverter.Trim()
            .Arguments = Arguments
            .UseShellExecute = False
            .CreateNoWindow = NoWindow
            .RedirectStandardOutput = True
            .RedirectStandardError = True
        End With
        AddTrace(rtfBox, mConverter & Arguments & vbCrLf)
        Converter.Start()
        ' stderr is read alongside stdout, so that neither pipe fills and stops the converter.
        Errors = Converter.StandardError.ReadToEndAsync()
        AddTrace(rtfBox, Converter.StandardOutput.ReadToEnd() & Errors.Result)
        Converter.WaitForExit()
    End Sub

    Private Sub AddTrace(ByVal rtfBox As RichTextBox, ByVal Text As String)
        With rtfBox
            .SelectionStart = .TextLength
            .SelectedText = Text
        End With
    End Sub
End Class
