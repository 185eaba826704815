<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows that the code under test opens. A timer on the test's thread hands
''' each new modal window, in turn, to the next answer, which runs after the tick. An answer that
''' throws, or a window with no answer left, closes that window and fails the test at Dispose.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly seen As New HashSet(Of Form)
    Private ReadOnly timer As New Timer With {.Interval = 50}
    Private ReadOnly failures As New List(Of String)
    ''' <summary>
    ''' The texts of the message boxes answered, in order.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' Runs on every tick, e.g. to watch a label while the code under test is busy.
    ''' </summary>
    Public OnTick As Action

    Public Sub New(ByVal ParamArray answers() As Action(Of Form))
        For Each a As Action(Of Form) In answers
            Me.answers.Enqueue(a)
        Next
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If OnTick IsNot Nothing Then OnTick()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Modal OrElse Not f.Visible OrElse seen.Contains(f) Then Continue For
            seen.Add(f)
            Dim text As String = MessageText(f)
            If text IsNot Nothing Then Messages.Add(text)
            If answers.Count = 0 Then
                failures.Add("No answer for " & f.GetType().Name & ": " & If(text, f.Text))
                f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                Exit For
            End If
            Dim answer As Action(Of Form) = answers.Dequeue()
            f.BeginInvoke(New MethodInvoker(Sub() Run(answer, f)))
            Exit For
        Next
    End Sub

    Private Sub Run(ByVal answer As Action(Of Form), ByVal f As Form)
        Try
            answer(f)
        Catch ex As Exception
            failures.Add(f.GetType().Name & ": " & ex.ToString())
            If Not f.IsDisposed Then f.Close()
        End Try
    End Sub

    Private Shared Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field Is Nothing Then Return Nothing
        Return CStr(field.GetValue(f))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
        Assert.Empty(failures)
        Assert.Equal(0, answers.Count)
    End Sub

    ''' <summary>
    ''' Clicks the button with this text (a message box's "OK", "Yes", "No").
    ''' </summary>
    Public Shared Function Press(ByVal buttonText As String) As Action(Of Form)
        Return Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = buttonText).PerformClick()
    End Function

    ''' <summary>
    ''' Types the path into a file dialog and clicks Open or Save.
    ''' </summary>
    Public Shared Function PickFile(ByVal path As String) As Action(Of Form)
        Return Sub(f)
                   Dim combos As ComboBox() = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).ToArray()
                   combos(0).Text = path
                   f.Controls.OfType(Of Button)().Where(Function(b) b.Text = "Open" OrElse b.Text = "Save").OrderBy(Function(b) b.Top).First().PerformClick()
               End Sub
    End Function

    Public Shared Function Answer(Of T As Form)(ByVal steps As Action(Of T)) As Action(Of Form)
        Return Sub(f) steps(CType(f, T))
    End Function
End Class

''' <summary>
''' Each test starts with no forms open and the settings at their defaults, and leaves none.
''' </summary>
Public MustInherit Class UiTest
    Implements IDisposable

    Protected Sub New()
        Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Reset()
    End Sub
End Class

Friend Module Ui
    ''' <summary>
    ''' Runs the message loop until the condition holds or the time is up; returns the condition.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 5000) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If watch.ElapsedMilliseconds > timeoutMs Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Sub Pump(ByVal ms As Integer)
        WaitFor(Function() False, ms)
    End Sub

    Public Function Call_(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m As MethodInfo = target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' Raises the control's KeyDown as a key press would.
    ''' </summary>
    Public Sub KeyDown(ByVal target As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {New KeyEventArgs(key)})
    End Sub

    Public Function Main() As spotqte.frmMain
        Return spotqte.My.MyProject.Forms.frmMain
    End Function

    ''' <summary>
    ''' Shows the main window the way the program starts it, cancelling the activation dialog.
    ''' </summary>
    Public Function StartMain() As spotqte.frmMain
        Using New Dialogs(Dialogs.Press("Cancel"))
            Main().Show()
            Assert.True(WaitFor(Function() Main().Visible AndAlso Application.OpenForms.OfType(Of spotqte.frmActivate)().Count = 0))
        End Using
        Return Main()
    End Function

    ''' <summary>
    ''' Opens the clip through the recent-videos list, as choosing an entry there does.
    ''' </summary>
    Public Sub OpenClip(ByVal form As spotqte.frmMain, ByVal path As String)
        form.cboVideoSource.Items.Add(path)
        form.cboVideoSource.SelectedIndex = form.cboVideoSource.Items.IndexOf(path)
        Pump(100)
    End Sub

    Public Function Video(ByVal form As spotqte.frmMain) As spotqte.clsVideoFile
        Return CType(form.GetType().GetProperty("Video", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), spotqte.clsVideoFile)
    End Function

    Public Function Frame(ByVal form As spotqte.frmMain) As Integer
        Return CInt(Video(form).GetPositionSeeking() * 25)
    End Function

    ''' <summary>
    ''' Closes the main window and drops every form and setting a test may have left.
    ''' </summary>
    Public Sub Reset()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
        Dim forms As Object = spotqte.My.MyProject.Forms
        For Each field As FieldInfo In forms.GetType().GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim f As Form = TryCast(field.GetValue(forms), Form)
            If f IsNot Nothing Then f.Dispose()
        Next
        spotqte.My.MySettings.Default.Reset()
        spotqte.Files.lstSubtitle = Nothing
        spotqte.Globals.currentSubtitle = 0
        spotqte.Globals.videoTargetFileName = Nothing
    End Sub
End Module

''' <summary>
''' Writes the input files the tests read.
''' </summary>
Friend Module Make
    Public Function TempFile(ByVal extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "spotqte-test-" & Guid.NewGuid().ToString("N") & extension)
    End Function

    Private Sub Chunk(ByVal w As BinaryWriter, ByVal id As String, ByVal data As Byte())
        w.Write(Encoding.ASCII.GetBytes(id))
        w.Write(data.Length)
        w.Write(data)
        If data.Length Mod 2 = 1 Then w.Write(CByte(0))
    End Sub

    Private Function Bytes(ByVal fill As Action(Of BinaryWriter)) As Byte()
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            fill(w)
            w.Flush()
            Return ms.ToArray()
        End Using
    End Function

    Private Function List(ByVal type As String, ByVal fill As Action(Of BinaryWriter)) As Byte()
        Return Bytes(Sub(w)
                         w.Write(Encoding.ASCII.GetBytes(type))
                         fill(w)
                     End Sub)
    End Function

    ''' <summary>
    ''' The headers of a RIFF AVI file with a video stream and, if asked, an audio stream; the
    ''' movie list is empty.
    ''' </summary>
    Public Function Avi(ByVal frames As Integer, Optional ByVal width As Integer = 320, Optional ByVal height As Integer = 240, Optional ByVal audio As Boolean = True, Optional ByVal microSecPerFrame As Integer = 40000) As String
        Dim file As String = TempFile(".avi")
        Dim avih As Byte() = Bytes(Sub(w)
                                       For Each v As Integer In {microSecPerFrame, 0, 0, &H10, frames, 0, If(audio, 2, 1), 0, width, height, 0, 0, 0, 0}
                                           w.Write(v)
                                       Next
                                   End Sub)
        Dim hdrl As Byte() = List("hdrl", Sub(w)
                                              Chunk(w, "avih", avih)
                                              Chunk(w, "LIST", List("strl", Sub(s) Chunk(s, "strh", Encoding.ASCII.GetBytes("vidsMJPG").Concat(New Byte(47) {}).ToArray())))
                                              If audio Then Chunk(w, "LIST", List("strl", Sub(s) Chunk(s, "strh", Encoding.ASCII.GetBytes("auds").Concat(New Byte(51) {}).ToArray())))
                                          End Sub)
        Dim body As Byte() = List("AVI ", Sub(w)
                                              Chunk(w, "LIST", hdrl)
                                              Chunk(w, "LIST", List("movi", Sub(m)
                                                                               End Sub))
                                          End Sub)
        IO.File.WriteAllBytes(file, Bytes(Sub(w) Chunk(w, "RIFF", body)))
        Return file
    End Function

    Private Function Fixed(ByVal text As String, ByVal length As Integer) As Byte()
        Return Encoding.ASCII.GetBytes(text.PadRight(length).Substring(0, length))
    End Function

    Public Class SpotSub
        Public InCue As String
        Public OutCue As String
        Public Align As Integer = 1
        Public Italics As Integer
        Public Outline As Integer = &H80
        Public Row As Integer = 10
        Public Text As String
        Public Comment As String = ""
        Public ForcedAlign As String = "00000000000"
    End Class

    ''' <summary>
    ''' A Spot 4 file: the 158-byte header (headerLength in its first field), each subtitle's 52-byte
    ''' record with its text and comment, then, with ForcedAlign=1, one 112-byte record each.
    ''' </summary>
    Public Function Spot(ByVal subs As SpotSub(), Optional ByVal forcedAlign As Boolean = False, Optional ByVal headerLength As Integer = 158) As String
        Dim file As String = TempFile(".spt")
        Using w As New BinaryWriter(IO.File.Create(file))
            For Each v As Integer In {headerLength, 4, 0, 0, 25}
                w.Write(v)
            Next
            w.Write(CShort(0))
            w.Write(subs.Length)
            w.Write(0)
            w.Write(Fixed(If(forcedAlign, "ForcedAlign=1", ""), 128))
            For Each s As SpotSub In subs
                w.Write(Fixed(s.InCue, 8))
                w.Write(Fixed(s.OutCue, 8))
                For Each v As Integer In {s.Align, s.Italics, s.Outline, s.Row, 0, s.Text.Length, s.Comment.Length}
                    w.Write(v)
                Next
                w.Write(0.0)
                w.Write(Encoding.ASCII.GetBytes(s.Text))
                w.Write(Encoding.ASCII.GetBytes(s.Comment))
            Next
            If forcedAlign Then
                For Each s As SpotSub In subs
                    w.Write(Fixed(s.ForcedAlign, 11))
                    w.Write(0)
                    w.Write(0)
                    w.Write(0)
                    w.Write(Fixed("", 89))
                Next
            End If
        End Using
        Return file
    End Function

    ''' <summary>
    ''' A PAC file: 20 header bytes (the first one given), then per subtitle its type, label,
    ''' qualifier, in and out times as HHMM and SSFF numbers, length, row byte, three style bytes
    ''' and rows (FE, alignment and font byte, colour byte, text bytes); FF ends it.
    ''' </summary>
    Public Function Pac(ByVal subs As (inTime As Short(), outTime As Short(), row As Byte, outline As Byte, rows As (format As Byte, text As Byte())())(), Optional ByVal firstByte As Byte = 1) As String
        Dim file As String = TempFile(".pac")
        Using w As New BinaryWriter(IO.File.Create(file))
            Dim header(19) As Byte
            header(0) = firstByte
            w.Write(header)
            Dim label As Short = 1
            For Each s In subs
                Dim data As New List(Of Byte)
                For Each r In s.rows
                    data.AddRange({CByte(&HFE), r.format, CByte(3)})
                    data.AddRange(r.text)
                Next
                w.Write(CByte(0))
                w.Write(label)
                w.Write(CByte(0))
                w.Write(s.inTime(0))
                w.Write(s.inTime(1))
                w.Write(s.outTime(0))
                w.Write(s.outTime(1))
                w.Write(CShort(4 + data.Count))
                w.Write(s.row)
                w.Write({CByte(0), CByte(0), s.outline})
                w.Write(data.ToArray())
                label += 1S
            Next
            w.Write(CByte(&HFF))
        End Using
        Return file
    End Function

    ''' <summary>
    ''' An EBU STL file: the 1024-byte header with the code table given, then one 128-byte text
    ''' block per entry (extension block number, cues, justification, comment flag, text).
    ''' </summary>
    Public Function Ebu(ByVal blocks As (ebn As Byte, inCue As Byte(), outCue As Byte(), just As Byte, comment As Byte, text As Byte())(), Optional ByVal codeTable As String = "00") As String
        Dim file As String = TempFile(".stl")
        Using w As New BinaryWriter(IO.File.Create(file))
            Dim gsi As Byte() = Encoding.ASCII.GetBytes(New String(" "c, 1024))
            Encoding.ASCII.GetBytes("850STL25.01 " & codeTable).CopyTo(gsi, 0)
            w.Write(gsi)
            Dim number As Short = 0
            For Each b In blocks
                w.Write(CByte(0))
                w.Write(number)
                w.Write(b.ebn)
                w.Write(CByte(0))
                w.Write(b.inCue)
                w.Write(b.outCue)
                w.Write(CByte(20))
                w.Write(b.just)
                w.Write(b.comment)
                Dim text(111) As Byte
                For i As Integer = 0 To 111
                    text(i) = &H8F
                Next
                b.text.CopyTo(text, 0)
                w.Write(text)
                If b.ebn = 255 Then number += 1S
            Next
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Lines with the EBU line break, 8A, between them; each character is the byte of its code.
    ''' </summary>
    Public Function EbuText(ByVal ParamArray lines() As String) As Byte()
        Return Encoding.GetEncoding(28591).GetBytes(String.Join(vbTab, lines)).Select(Function(b) If(b = 9, CByte(&H8A), b)).ToArray()
    End Function

    Public Function Srt(ByVal text As String, ByVal encoding As Encoding) As String
        Dim file As String = TempFile(".srt")
        IO.File.WriteAllBytes(file, encoding.GetBytes(text.Replace(vbLf, vbCrLf)))
        Return file
    End Function

    ''' <summary>
    ''' The JPEG images, one after another, that the encoder wrote.
    ''' </summary>
    Public Function Frames(ByVal movie As String) As List(Of Bitmap)
        Dim data As Byte() = IO.File.ReadAllBytes(movie)
        Dim starts As New List(Of Integer)
        For i As Integer = 0 To data.Length - 3
            If data(i) = &HFF AndAlso data(i + 1) = &HD8 AndAlso data(i + 2) = &HFF Then starts.Add(i)
        Next
        starts.Add(data.Length)
        Dim result As New List(Of Bitmap)
        For i As Integer = 0 To starts.Count - 2
            result.Add(New Bitmap(New MemoryStream(data, starts(i), starts(i + 1) - starts(i))))
        Next
        Return result
    End Function

    ''' <summary>
    ''' How many pixels in the area are brighter than the blank (black) frames.
    ''' </summary>
    Public Function Lit(ByVal picture As Bitmap, ByVal area As Rectangle) As Integer
        Dim count As Integer = 0
        For y As Integer = area.Top To Math.Min(area.Bottom, picture.Height) - 1
            For x As Integer = area.Left To Math.Min(area.Right, picture.Width) - 1
                If picture.GetPixel(x, y).GetBrightness() > 0.3 Then count += 1
            Next
        Next
        Return count
    End Function
End Module
