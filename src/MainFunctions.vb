' Wraps two external command-line converters behind a shared media handler base, turning the
' segments or file list passed to Save or Join into one argument string per tool. Each Save or
' Join calls the base method first, then builds its command from mInFile, mSegments, mJoinFiles
' and mOutFile, which these classes never assign, so the base call must stay ahead of the command
' builders. Success is judged afterwards only by finding a non-empty output file, not by anything
' the converter reports. MediaTypes maps lower-case extensions to two named formats, and TraceLog
' turns a base name into trace file paths.
Imports System.IO

Public Class TraceLog
    Private mName As String
    Private mBackname As String
    Private mTrace As StreamWriter
    Private mBackup As StreamWriter

    Sub New(ByVal Name As String)
        mName = Name
    End Sub

    Sub Initialize(ByVal Path As String)
        ' The backup path is built before mName is overwritten, so both use the bare name; Path
        ' "C:\t\" and name "Run" give "C:\t\RunLast.Trace" and "C:\t\Run.Trace". A second call
        ' would prefix Path again to the already full mName.
        mBackname = Path + mName + "Last.Trace"
        mName = Path + mName + ".Trace"

        ' mTrace stays Nothing until Initialize runs, so nothing may write to it before then.
        mTrace = New StreamWriter(mName)
    End Sub

End Class

Public Class MPGhandler
    Inherits Editor.AbstractMediaHandler

    Sub New(ByVal InputFile As String)
        MyBase.New(InputFile)
        mConverter = "mpgtx "
    End Sub

    Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm = True Then
                Return "MPEG Files"
            Else
                Return ".mpg"
            End If
        End Get
    End Property

    Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, ByVal rtfBox As RichTextBox, Optional ByVal Mode As AbstractMediaHandler.Mode = Editor.AbstractMediaHandler.Mode.SaveSelected) As Boolean
        MyBase.Save(Filename, Segments, rtfBox, Mode)

        ' Three converter calls run in order: "-i" on the source, the cut command, and "-i" on the
        ' result only when the result exists.
        RunConverter("-i " + ControlChars.Quote + mInFile + ControlChars.Quote, rtfBox, True)
        RunConverter(GetSaveCommand, rtfBox, False)

        ' Success needs an output file that exists and is not empty.
        If File.Exists(mOutFile) Then
            RunConverter("-i " + ControlChars.Quote + mOutFile + ControlChars.Quote, rtfBox, True)
            Dim info As New System.IO.FileInfo(mOutFile)
            If info.Length > 0 Then
                Return True
            End If
        End If

        Return False
    End Function

    Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String, ByVal rtfbox As System.Windows.Forms.RichTextBox) As Boolean
        Dim Counter As Integer

        MyBase.Join(InFiles, OutFile, rtfbox)

        For Counter = 0 To UBound(InFiles)
            RunConverter("-i " + ControlChars.Quote + InFiles(Counter) + ControlChars.Quote, rtfbox, True)
        Next

        RunConverter(GetFileJoinCommand, rtfbox, True)

        If File.Exists(mOutFile) Then
            RunConverter("-i " + ControlChars.Quote + mOutFile + ControlChars.Quote, rtfbox, True)

            Dim info As New System.IO.FileInfo(mOutFile)
            If info.Length > 0 Then
                Return True
            End If
        End If

        Return False
    End Function

    Private Function GetSaveCommand() As String
        Dim Result As String
        Dim Segment As Segment

        ' A source "a.mpg" with one segment from 10 to 20 seconds gives -j "a.mpg"
        ' [00:10.000-00:20.000] -o "out.mpg" -f, with one bracket per segment in mSegments order.
        Result = "-j " + ControlChars.Quote + mInFile + ControlChars.Quote

        For Each Segment In mSegments
            Result = Result + " [" + CFmt(Segment.Start) + "-" + CFmt(Segment.Finish) + "]"
        Next

        Result = Result + " -o " + ControlChars.Quote + mOutFile + ControlChars.Quote + " -f"
        Return Result
    End Function

    Private Function CFmt(ByVal DblTime As Double) As String
        Dim CTime As DateTime

        ' A start of zero is sent as 0.01 seconds, so it prints "00:00.010" rather than all zeros.
        If DblTime = 0 Then DblTime = 0.01

        ' Seconds divided by 86400 give a day fraction that FromOADate turns into a time of day;
        ' 3725.5 becomes 01:02:05.500.
        CTime = DateTime.FromOADate(DblTime / 86400)
        ' Hours appear only from 3600 seconds up, so 90 prints "01:30.000" and 3600 prints
        ' "01:00:00.000".
        If DblTime >= 3600 Then
            Return CTime.ToString("HH:mm:ss.fff")
        Else
            Return CTime.ToString("mm:ss.fff")
        End If
    End Function

    Private Function GetFileJoinCommand() As String
        Dim Result As String
        Dim Counter As Integer

        Result = "-j "

        For Counter = 0 To UBound(mJoinFiles)
            Result = Result + ControlChars.Quote + mJoinFiles(Counter) + ControlChars.Quote + " "
        Next

        Result = Result + " -o " + ControlChars.Quote + mOutFile + ControlChars.Quote + " -f"
        Return Result
    End Function
End Class

Public Class MediaTypes
    Public Structure Format
        Dim Name As String
        Dim Extensions() As String
    End Structure

    ''' <summary>
    ''' Formats(1) declares two elements, indexes 0 and 1, both filled in New.
    ''' </summary>
    Public Formats(1) As Format

    Sub New()
        Formats(0) = New Format
        With Formats(0)
            .Name = "Windows Media Format"
            ReDim .Extensions(1)
            .Extensions(0) = ".wmv"
            .Extensions(1) = ".asf"
        End With
        Formats(1) = New Format
        With Formats(1)
            .Name = "MPEG Format"
            ReDim .Extensions(1)
            .Extensions(0) = ".mpg"
            .Extensions(1) = ".mpeg"
        End With
    End Sub

    ''' <summary>
    ''' Extension must include its leading dot; when no format lists it, the loop ends without
    ''' Return and the result is an empty Format whose Name and Extensions are Nothing.
    ''' </summary>
    Function FindFormat(ByVal Extension As String) As Format
        Dim Counter As Integer
        For Counter = 0 To UBound(Formats)
            ' Extensions are compared in lower case, so ".MPG" finds the MPEG format.
            If Array.IndexOf(Formats(Counter).Extensions, LCase(Extension)) > -1 Then
                Return Formats(Counter)
            End If
        Next
    End Function

    ''' <summary>
    ''' SelectedFormat must carry an Extensions array, because Array.IndexOf throws on Nothing,
    ''' which is what FindFormat returns for an unknown extension.
    ''' </summary>
    Function ExtSupported(ByVal SelectedFormat As Format, ByVal Extension As String) As Boolean
        If Array.IndexOf(SelectedFormat.Extensions, LCase(Extension)) > -1 Then
            ExtSupported = True
        Else
            ExtSupported = False
        End If
    End Function
End Class

Public Class ASFhandler
    Inherits Editor.AbstractMediaHandler

    Sub New(ByVal InputFile As String)
        MyBase.New(InputFile)
        mConverter = "ffmpeg "
    End Sub

    Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm = True Then
                Return "Windows Media Files"
            Else
                Return ".wmv"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike the MPEG handler, one ffmpeg run does all the work, and the leading "-y" lets it
    ''' overwrite an existing output.
    ''' </summary>
    Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, ByVal rtfBox As RichTextBox, Optional ByVal Mode As AbstractMediaHandler.Mode = Editor.AbstractMediaHandler.Mode.SaveSelected) As Boolean
        MyBase.Save(Filename, Segments, rtfBox, Mode)
        RunConverter(GetSaveCommand, rtfBox, True)
        Return OutputWritten()
    End Function

    Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String, ByVal rtfbox As System.Windows.Forms.RichTextBox) As Boolean
        MyBase.Join(InFiles, OutFile, rtfbox)
        RunConverter(GetFileJoinCommand, rtfbox, True)
        Return OutputWritten()
    End Function

    ''' <summary>
    ''' With no output file the function ends without Return and so yields False.
    ''' </summary>
    Private Function OutputWritten() As Boolean
        ' Success needs an output file that exists and is not empty.
        If File.Exists(mOutFile) Then
            Return New FileInfo(mOutFile).Length > 0
        End If
    End Function

    Private Function GetSaveCommand() As String
        Dim Result As String
        Dim Segment As Segment

        ' Each segment is read as an input of its own, e.g. " -ss 1.5 -to 3 -i "in.wmv"".
        Result = "-y"
        For Each Segment In mSegments
            Result = Result + " -ss " + CFmt(Segment.Start) + " -to " + CFmt(Segment.Finish) + _
                     " -i " + ControlChars.Quote + mInFile + ControlChars.Quote
        Next

        Return Result + GetConcatOutput(mSegments.Length)
    End Function

    Private Function CFmt(ByVal DblTime As Double) As String
        ' ffmpeg reads seconds with a point and a leading digit, such as "0.15", in any culture.
        Return DblTime.ToString("0.###", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function GetFileJoinCommand() As String
        Dim Result As String
        Dim Counter As Integer

        ' Join files are added as inputs in array order, so input n in the concat filter is
        ' mJoinFiles(n).
        Result = "-y"
        For Counter = 0 To UBound(mJoinFiles)
            Result = Result + " -i " + ControlChars.Quote + mJoinFiles(Counter) + ControlChars.Quote
        Next

        Return Result + GetConcatOutput(mJoinFiles.Length)
    End Function

    ''' <summary>
    ''' Inputs must equal the number of "-i" entries already in the command, and each input needs
    ''' both a video and a sound stream because every index is named as [n:v] and [n:a]; the quoted
    ''' output path comes last.
    ''' </summary>
    Private Function GetConcatOutput(ByVal Inputs As Integer) As String
        Dim Result As String
        Dim Counter As Integer

        ' The inputs' video and sound follow each other in their order, e.g. for two
        ' "[0:v][0:a][1:v][1:a]concat=n=2:v=1:a=1".
        Result = " -filter_complex " + ControlChars.Quote
        For Counter = 0 To Inputs - 1
            Result = Result + "[" + CStr(Counter) + ":v][" + CStr(Counter) + ":a]"
        Next
        Result = Result + "concat=n=" + CStr(Inputs) + ":v=1:a=1" + ControlChars.Quote

        Return Result + " " + ControlChars.Quote + mOutFile + ControlChars.Quote
    End Function
End Class
