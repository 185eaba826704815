' Gathers the program's shared helpers: timecode arithmetic that converts between frame counts,
' SMPTE strings, film feet, media positions and milliseconds; mappings between alignment codes and
' names; filling and searching list controls; line and word editing of text boxes through Win32
' edit messages; and text measurement in which "<" and ">" switch italics on and off. The timecode
' functions read the globals gbTCFrameRate and gbDropFrame, and SubripMSToFrames reads
' oneFrameinMS, so these must be set before the functions are called. CalculateFrames and
' CalculateSMPTE are inverses for the same settings, and FeetToSMPTE builds on CalculateSMPTE.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Module Utils
    ''' <summary>
    ''' Win32 edit-control message codes, sent to a text box's window handle through SendMessage
    ''' below to ask for line counts, line starts and line lengths.
    ''' </summary>
    Private Const EM_GETLINECOUNT As Int32 = &HBA
    Private Const EM_GETLINE As Int32 = &HC4
    Private Const EM_LINELENGTH As Int32 = &HC1
    Private Const EM_LINEFROMCHAR As Int32 = &HC9
    Private Const EM_LINEINDEX As Int32 = &HBB

    ' API declaration for SendMessage
    Declare Function SendMessage Lib "user32" _
        Alias "SendMessageA" _
        (ByVal hwnd As Int32, _
         ByVal wMsg As Int32, _
        ByVal wParam As Int32, _
        ByVal lParam As Int32) As Int32

    ''' <summary>
    ''' Returns the position of the drive in the order that DriveInfo.GetDrives reports them,
    ''' matching Name exactly, so the argument must use the same form as DriveInfo.Name, such as
    ''' "C:\". Returns -1 when no drive matches.
    ''' </summary>
    Public Function GetDiskDeviceNumber(ByVal disk As String) As Integer
        Dim drives() As IO.DriveInfo = IO.DriveInfo.GetDrives()
        Dim drivecount As Integer = 0
        For Each drive As IO.DriveInfo In drives
            If drive.Name = disk Then 'We have a match
                Return drivecount
            End If
            drivecount += 1
        Next
        Return -1 'not found
    End Function

    Public Function MediaPositionToTime(ByVal Pos As Long) As String
        ' The position is taken as TimeSpan ticks of 100 nanoseconds; for example 123456789 ticks
        ' gives "00:00:12.345". Only the Hours component is shown, so whole days are dropped from
        ' the text.
        Dim ts As TimeSpan = New TimeSpan(Pos)
        Return String.Format("{0:00}:{1:00}:{2:00}.{3:000}", _
                     ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds)
    End Function

    Public Function PositionToFrames(ByVal Position As Double, ByVal FrameLength As Double) As Integer
        ' The 0.001 nudge lets a quotient that floating-point error leaves just under a whole
        ' number reach it before Int truncates; for example 0.4 / 0.04 comes out a hair below 10
        ' and still yields 10 frames.
        Return Math.Round(Int((Position / FrameLength) + 0.001))
    End Function

    Public Function FramesToPosition(ByVal Frames As Integer, ByVal FrameLength As Double) As Double
        Return Frames * FrameLength
    End Function


    ''' <summary>
    ''' Parses "HH:MM:SS:FF" or "HHMMSSFF" into a frame count; any input that is too short, contains
    ''' a space or is not numeric gives 0 rather than an error.
    ''' </summary>
    Public Function CalculateFrames(ByVal SMPTE As String) As Integer
        Dim Seconds As Integer
        Dim Frames As Integer

        ' At least eight characters are needed because the digits are read from fixed positions
        ' after the colons are removed.
        If SMPTE.Length < 8 Then
            Return 0
        End If

        SMPTE = Replace(SMPTE, ":", "")  'Remove separators
        If (InStr(SMPTE, " ") <> 0) Then
            Return 0
        End If
        If IsNumeric(SMPTE) Then 'rock solid validation
        Else
            Return 0
        End If

        ' Hours, minutes and seconds come from the first six digits, and the frames always from
        ' the last two, whatever the string's length.
        Dim Hours As Integer = CInt(Left(SMPTE, 2))
        Dim Minutes As Integer = CInt(Mid(SMPTE, 3, 2))
        Dim Secs As Integer = CInt(Mid(SMPTE, 5, 2))
        Frames = CInt(Right(SMPTE, 2))
        Seconds = Hours * 3600 + Minutes * 60 + Secs

        ' Non-drop frame: total seconds times the frame rate plus the frame count, so 00:00:01:05
        ' at 25 gives 30.
        If gbDropFrame = False Then
            Return Seconds * gbTCFrameRate + Frames

        End If

        'Drop frame calculations
        Dim TotalMins As Integer = 60 * Hours + Minutes
        ' Drop frame counts with fixed 30-frame figures and removes two frame numbers for every
        ' minute except each tenth. Example 00:10:00:00: TotalMins is 10, 18000 - 2 * (10 - 1) =
        ' 17982. Example 00:01:00:02: 1802 - 2 * 1 = 1800.
        Return (108000 * Hours) + (1800 * Minutes) + (30 * Secs) + Frames - (2 * (TotalMins - (TotalMins \ 10)))
    End Function


    ''' <summary>
    ''' Turns a frame count back into a timecode string; with Formatted the fields are joined by
    ''' colons, otherwise the digits run together. Hours wrap at 24.
    ''' </summary>
    Public Function CalculateSMPTE(ByVal TotalFrames As Integer, Optional ByVal Formatted As Boolean = False, Optional ByVal FourDigitsOnly As Boolean = False) As String
        Dim Hours As Integer
        Dim Seconds As Integer
        Dim Minutes As Integer
        Dim Frames As Integer
        Dim separator As String = ""
        ' Drop-frame counts are first turned back into nominal 30-frame counts by adding the
        ' skipped numbers, 18 for each whole block of 17982 frames (ten minutes) and 2 for each
        ' further 1798-frame minute after the first of the block.
        If gbTCFrameRate = 30 And gbDropFrame = True Then 'Drop frame calculations
            Dim TotalMins As Integer = TotalFrames \ 17982
            Dim Remainder As Integer = TotalFrames Mod 17982
            ' Example 1800 frames: no whole block, remainder 1800, (1800 - 2) \ 1798 = 1, so 2 is
            ' added and the result reads 00:01:00:02. A remainder of 0 gives (0 - 2) \ 1798 = 0,
            ' because integer division truncates toward zero, so 17982 becomes 18000, or
            ' 00:10:00:00.
            TotalFrames = TotalFrames + (18 * TotalMins) + (2 * ((Remainder - 2) \ 1798))
        End If

        ' Each field is the integer quotient by the frame rate, then by 60 and 60 again, reduced
        ' to its range with Mod.
        Frames = TotalFrames Mod gbTCFrameRate
        Seconds = TotalFrames \ (gbTCFrameRate) Mod 60
        Minutes = TotalFrames \ (gbTCFrameRate) \ 60 Mod 60
        Hours = TotalFrames \ (gbTCFrameRate) \ 60 \ 60 Mod 24

        If Formatted Then
            separator = ":"
        Else
            separator = ""
        End If
        If Not FourDigitsOnly Then
            Return Format(Hours, "00") & separator & Format(Minutes, "00") & separator & Format(Seconds, "00") & separator & Format(Frames, "00")
        Else
            ' Minutes and seconds are folded into total seconds within the hour and hours are left
            ' out; for 01:02:05:10 unformatted this returns "12510".
            Return Format(Minutes * 60 + Seconds, "00") & separator & Format(Frames, "00")
        End If

    End Function

    ''' <summary>
    ''' Another frame-count to HH:MM:SS:FF formatter; the local names do not match their contents,
    ''' as traced at the steps below.
    ''' </summary>
    Public Function FramesToMins(ByVal Frames As Integer, Optional ByVal Formatted As Boolean = False) As String
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim Hours As Integer
        Dim separator As String = ""
        If Formatted Then
            separator = ":"
        Else
            separator = ""
        End If

        ' Same drop-frame expansion as in CalculateSMPTE, applied whenever gbDropFrame is set,
        ' whatever the frame rate. The >= 1800 guard changes nothing numerically, since smaller
        ' remainders add nothing anyway.
        If gbDropFrame = True Then 'Drop frame calculations
            Dim TotalMins As Integer = Frames + ((Frames \ 17982) * (18))
            If Frames Mod 17982 >= 1800 Then
                TotalMins = TotalMins + ((Frames Mod 17982 - 2) \ 1798) * 2
            End If
            Frames = TotalMins
        End If

        ' Minutes first holds total seconds, Seconds then holds total minutes, and after the Mod
        ' steps Seconds is the minute field and Minutes the second field. Example at 30 fps,
        ' 111760 frames: 3725 s and 10 frames, 62 minutes, 5 s, 1 hour, 2 minutes.
        Minutes = Frames \ CInt(gbTCFrameRate)
        Frames = Frames Mod CInt(gbTCFrameRate)
        Seconds = Minutes \ 60
        Minutes = Minutes Mod 60
        Hours = Seconds \ 60
        Seconds = Seconds Mod 60
        ' Prints the fields in hour, minute, second, frame order, giving 01:02:05:10 for the
        ' example above.
        Return Format(Hours, "00") & separator & Format(Seconds, "00") & separator & Format(Minutes, "00") & separator & Format(Frames, "00")

    End Function
    ''' <summary>
    ''' Same result as FramesToMins, but the frame field is recovered from the fractional part of
    ''' the seconds rather than with Mod.
    ''' </summary>
    Public Function FramesToMins2(ByVal Frames As Integer, Optional ByVal Formatted As Boolean = False) As String
        Dim Hours As Integer
        Dim FrameFraction As Single
        Dim Minutes As Integer
        Dim separator As String = ""
        If Formatted Then
            separator = ":"
        Else
            separator = ""
        End If

        If gbDropFrame = True Then 'Drop frame calculations
            Dim TotalMins As Integer = Frames + ((Frames \ 17982) * (18))
            If Frames Mod 17982 >= 1800 Then
                TotalMins = TotalMins + ((Frames Mod 17982 - 2) \ 1798) * 2
            End If
            Frames = TotalMins
        End If

        Dim Seconds As Integer = Frames \ gbTCFrameRate
        ' Example at 25 fps, 130 frames: Seconds is 5 and FrameFraction 0.2, so Frames becomes 5
        ' again; assigning a Single to an Integer rounds, which absorbs small float error.
        FrameFraction = Frames / gbTCFrameRate - Seconds
        Frames = gbTCFrameRate * FrameFraction
        Minutes = Seconds \ 60
        Seconds = Seconds Mod 60
        Hours = Minutes \ 60
        Minutes = Minutes Mod 60

        Return Format(Hours, "00") & separator & Format(Minutes, "00") & separator & Format(Seconds, "00") & separator & Format(Frames, "00")

    End Function
    ''' <summary>
    ''' Converts a film footage string such as "12.8" (feet, then frames) into a timecode at 16
    ''' frames per foot.
    ''' </summary>
    Public Function FeetToSMPTE(ByVal szFeet As String) As String
        szFeet = Replace(szFeet, "/", "")
        Dim FeetBreakPosition As Integer

        ' Any slash is stripped first, so the dot is the only separator recognised; with no dot
        ' the whole string is feet and the frame part is 0.
        FeetBreakPosition = InStr(szFeet, ".")
        Dim Feet As String
        Dim F_frames As String
        If FeetBreakPosition > 0 Then
            Feet = Left(szFeet, FeetBreakPosition - 1)
            F_frames = Right(szFeet, Len(szFeet) - FeetBreakPosition)
        Else
            Feet = szFeet
            F_frames = "0"
        End If
        ' Example "12.8": 12 * 16 + 8 = 200 frames, passed to CalculateSMPTE unformatted. Val
        ' reads leading digits and gives 0 for non-numeric text.
        Return Utils.CalculateSMPTE(CInt(Val(Feet) * 16 + Val(F_frames)), False, False)
    End Function

    ''' <summary>
    ''' Maps codes 1, 2, 3 to 2, 0, 1, which AlignmentToString names Centre, Left and Right. Any
    ''' other value reaches End Function and returns 0.
    ''' </summary>
    Public Function SpotAlignToWinAlign(ByVal align As Integer) As Integer
        Select Case align
            Case 1
                Return 2
            Case 2
                Return 0
            Case 3
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Inverse of SpotAlignToWinAlign: 0, 1, 2 back to 2, 3, 1; other values return 0.
    ''' </summary>
    Public Function WinAlignToSpotAlign(ByVal align As Integer) As Integer
        Select Case align
            Case 2
                Return 1
            Case 0
                Return 2
            Case 1
                Return 3
        End Select

    End Function

    Public Function AlignmentToString(ByVal iAlign As Integer) As String
        Select Case iAlign
            Case 0
                Return "Left"
            Case 1
                Return "Right"
            Case 2
                Return "Centre"
            Case Else
                Return "None"
        End Select
    End Function

    ''' <summary>
    ''' Unknown names, empty strings included, fall through to 0, the same value as "Left", so a
    ''' round trip through AlignmentToString turns "None" into Left.
    ''' </summary>
    Public Function StringToAlignment(ByVal szAlign As String) As Integer
        Select Case szAlign
            Case "Left"
                Return 0
            Case "Right"
                Return 1
            Case "Centre"
                Return 2
        End Select
        Return 0
    End Function


    Public Function VAlignmentToString(ByVal iAlign As Integer) As String
        Select Case iAlign
            Case 0
                Return "Top"
            Case 1
                Return "Middle"
            Case 2
                Return "Bottom"
            Case Else
                Return "None"
        End Select
    End Function

    ''' <summary>
    ''' As with StringToAlignment, unknown names give 0, the same value as "Top".
    ''' </summary>
    Public Function StringToVAlignment(ByVal szAlign As String) As Integer
        Select Case szAlign
            Case "Top"
                Return 0
            Case "Middle"
                Return 1
            Case "Bottom"
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Strips the colons from a cue such as "01:02:05:10", which is 11 characters; anything shorter
    ''' or Nothing gives an empty string.
    ''' </summary>
    Public Function UnformatCues(ByVal szTime As String) As String
        If IsNothing(szTime) Then
            Return ""
        End If
        If szTime.Length < 11 Then
            Return ""
        End If

        szTime = Replace(szTime, ":", "")

        Return szTime
    End Function

    ''' <summary>
    ''' Inverse of UnformatCues: inserts colons into an eight-digit cue, so "01020510" becomes
    ''' "01:02:05:10".
    ''' </summary>
    Public Function FormatCues(ByVal szTime As String) As String
        If IsNothing(szTime) Then
            Return ""
        End If
        If szTime.Length < 8 Then
            Return ""
        End If

        ' The frame pair is taken with Right, so in a string longer than eight characters the
        ' digits after the sixth are skipped except the last two.
        Return Left(szTime, 2) & ":" & Mid(szTime, 3, 2) & ":" & Mid(szTime, 5, 2) & ":" & Right(szTime, 2)

    End Function

    ''' <summary>
    ''' Converts a frame count into whole milliseconds using a fixed per-frame duration for each
    ''' supported rate.
    ''' </summary>
    Public Function FramesToMilliseconds(ByVal frames As Integer) As String
        Dim szMs As String
        'per frame ms:  23.976 = 41.708
        '24fps = 41.666
        '25fps=40ms
        '30=33.333ms
        '60=16.666ms
        On Error Resume Next
        ' Rates are matched as exact values, so any rate not listed, including a slightly
        ' different fraction, falls to Case Else and uses 40 ms.
        Select Case gbTCFrameRate
            Case 23.976
                szMs = Format(frames * 41.708, "000")
                Return szMs
            Case 24
                szMs = Format(frames * 41.666, "000")
                Return szMs
            Case 25
                szMs = Format(frames * 40, "000")
                Return szMs
            Case 30

                ' Format "000" rounds and pads to three digits but does not cap: 3 frames is
                ' 99.999 and prints "100", and 30 frames at 25 fps prints "1200".
                szMs = Format(frames * 33.333, "000")
                Return szMs
            Case 59.94
                szMs = Format(frames * 16.683, "000")
                Return szMs
            Case 60
                szMs = Format(frames * 16.666, "000")
                Return szMs

            Case Else
                szMs = Format(frames * 40, "000")
                Return szMs
        End Select

    End Function

    ''' <summary>
    ''' Returns True on the first item equal to szItem; the ListBox overload below does the same for
    ''' list boxes.
    ''' </summary>
    Public Function ComboItemExists(ByVal szItem As String, ByVal cbo As ComboBox) As Boolean
        For i As Integer = 0 To cbo.Items.Count - 1
            If cbo.Items.Item(i) = szItem Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function ComboItemExists(ByVal szItem As String, ByVal cbo As ListBox) As Boolean
        For i As Integer = 0 To cbo.Items.Count - 1
            If cbo.Items.Item(i) = szItem Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Copies into a new String array only the elements whose Length exceeds emptyThreshold,
    ''' growing it by one slot per kept element.
    ''' </summary>
    Public Function RemoveEmptyArrayElements(ByVal arrayIn As Array, Optional ByVal emptyThreshold As Integer = 0) As Array
        Dim i, j As Integer
        ' Stays Nothing if no element is kept, so callers receive Nothing rather than an empty
        ' array.
        Dim result() As String = Nothing
        j = 0
        For i = 0 To arrayIn.Length - 1
            If arrayIn(i).Length > emptyThreshold Then
                ReDim Preserve result(j)
                result(j) = CStr(arrayIn(i))
                j += 1
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Splits on spaces and tabs and drops the empty pieces from runs of them; "a  b" &amp; vbTab
    ''' &amp; "c" gives a, b, c. Pipes already in the input also split, because whitespace is turned
    ''' into pipes first.
    ''' </summary>
    Public Function RemoveSpacesAndTabs(ByVal stringIn As String) As Array
        stringIn = Replace(stringIn, " ", "|") 'replace whitespace with pipes
        stringIn = Replace(stringIn, vbTab, "|") 'replace tabs with pipes
        Dim arr As String() = Split(stringIn, "|")
        arr = RemoveEmptyArrayElements(arr)
        Return arr
    End Function

    ''' <summary>
    ''' Decides whether a subtitle of one or two lines is wholly wrapped in the "&lt;" and "&gt;"
    ''' italic markers. Only the first vbCrLf is looked at, so a third line is not checked.
    ''' </summary>
    Public Function IsAllItalic(ByVal SomeString As String) As Boolean
        Dim crlf As Integer
        Dim iStart As Integer = InStr(SomeString, "<")
        Dim iEnd As Integer = InStr(SomeString, ">")
        crlf = InStr(SomeString, vbCrLf)
        ' Text with neither marker cannot be italic.
        If iStart = 0 AndAlso iEnd = 0 Then
            Return False
        End If

        ' With a closing marker present, each line must start with "<" and end with ">"; for
        ' example "<a>" & vbCrLf & "<b>" returns True.
        If iEnd > 0 Then
            If crlf = 0 Then 'One-liner
                If Left(SomeString, 1) = "<" And Right(SomeString, 1) = ">" Then
                    Return True
                Else
                    Return False
                End If
            Else 'Two liner possibility
                If Left(SomeString, 1) = "<" And Right(SomeString, 1) = ">" Then
                    ' The character just before the line break must close the first line and the
                    ' one after the CR LF pair must open the second.
                    If Mid(SomeString, crlf - 1, 1) = ">" And Mid(SomeString, crlf + 2, 1) = "<" Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Else 'One or more lines did not end with >
            ' With no ">" at all, an opening "<" at the start of every line is enough.
            If crlf = 0 Then
                If Left(SomeString, 1) = "<" Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Left(SomeString, 1) = "<" And Mid(SomeString, crlf + 2, 1) = "<" Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits text at the italic markers, keeping each marker with its tagged text: "&lt;x&gt;y"
    ''' becomes "|&lt;x&gt;|y" and then "", "&lt;x&gt;", "y". Empty pieces can appear at either end.
    ''' </summary>
    Public Function SplitStringItalics(ByVal szIn As String) As String()
        szIn = Replace(szIn, "<", "|<")
        szIn = Replace(szIn, ">", ">|")
        Dim parts() As String = Split(szIn, "|")
        Return parts
    End Function

    ''' <summary>
    ''' Replaces the last three characters, the milliseconds of a cue such as "00:00:12,480", with a
    ''' two-digit frame count; if oneFrameinMS were 40 this gives "00:00:12:12".
    ''' </summary>
    Public Function SubripMSToFrames(ByVal Cue As String) As String
        Return Left(Cue, 8) & ":" & Format(Val(Right(Cue, 3)) / oneFrameinMS, "00")
    End Function

    ''' <summary>
    ''' Measures the bounding box of the whole text as laid out in Rect. The character range is set
    ''' on the caller's StringFormat, so sf keeps it after the call.
    ''' </summary>
    Public Function GetCharacterRange(ByVal szText As String, ByVal Rect As Rectangle, ByVal g As Graphics, ByVal sf As StringFormat, ByVal f As Font) As RectangleF
        Dim cr(0) As CharacterRange
        cr(0) = New CharacterRange(0, Len(szText))
        Dim cr1() As CharacterRange = cr
        ' MeasureCharacterRanges returns one Region per range set here, so regions(0) is the only
        ' result.
        sf.SetMeasurableCharacterRanges(cr1)
        Dim regions(0) As Region
        regions = g.MeasureCharacterRanges(szText, f, Rect, sf)
        GetCharacterRange = regions(0).GetBounds(g)
    End Function

    Private Function GetCharacterRange(ByVal szText As String, ByVal Rect As Rectangle, ByVal g As Graphics, ByVal sf As StringFormat, ByVal f As Font, ByVal FirstChar As Integer, ByVal LastChar As Integer) As RectangleF
        Dim cr(0) As CharacterRange
        ' The second value given to CharacterRange is its length, so LastChar is used as a
        ' character count starting at FirstChar.
        cr(0) = New CharacterRange(FirstChar, LastChar)
        Dim cr1() As CharacterRange = cr
        sf.SetMeasurableCharacterRanges(cr1)
        Dim regions(0) As Region
        regions = g.MeasureCharacterRanges(szText, f, Rect, sf)
        GetCharacterRange = regions(0).GetBounds(g)
    End Function

    ''' <summary>
    ''' Returns a string for use with a standard Windows open dialog box filter
    ''' </summary>
    Public Function GetFileOpenFilterList() As String
        ' Each entry is a description and a wildcard pattern separated by "|", and entries are
        ' joined by "|" too; the last entry has no trailing pipe, since the dialog filter format
        ' expects none.
        Dim sb As StringBuilder = New StringBuilder()
        sb.Append("Spot 5 subtitle file (*.spt)|*.spt|")
        sb.Append("Screen Subtitling Systems PAC file (*.pac)|*.pac|")
        sb.Append("EBU STL file (*.ebu)|*.stl|")
        sb.Append("Scantitling 890 file (*.890)|*.890|")
        sb.Append("Text file (*.txt)|*.txt|")
        sb.Append("SubRip text file (*.srt)|*.srt|")
        sb.Append("MicroDVD text files (*.sub, *.txt)|*.sub;*.txt")

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Cuts the string at the first Chr(0), as found at the end of fixed-size text buffers; "If
    ''' pos" is true for any nonzero position.
    ''' </summary>
    Public Function TrimNull(ByVal startstr As String) As String
        Dim pos As Integer
        pos = InStr(startstr, Chr(0))
        If pos Then
            TrimNull = Left(startstr, pos - 1)
        Else
            TrimNull = startstr
        End If
    End Function

    ''' <summary>
    ''' Appends the language names without clearing the combo, so calling it twice duplicates them.
    ''' Index must be less than the count added, or setting SelectedIndex fails.
    ''' </summary>
    Public Sub FillLanguageToolStripCombo(ByVal combo As ToolStripComboBox, Optional ByVal Index As Integer = 0)
        combo.Items.Add("Albanian")
        combo.Items.Add("Arabic (Saudia Arabia)")
        combo.Items.Add("Arabic (Algeria)")
        combo.Items.Add("Arabic (Bahrain)")
        combo.Items.Add("Arabic (Egypt)")
        combo.Items.Add("Arabic (Iraq)")
        combo.Items.Add("Arabic (Jordan)")
        combo.Items.Add("Arabic (Kuwait)")
        combo.Items.Add("Arabic (Lebanon)")
        combo.Items.Add("Arabic (Libya)")
        combo.Items.Add("Arabic (Morocco)")
        combo.Items.Add("Arabic (Oman)")
        combo.Items.Add("Arabic (Qatar)")
        combo.Items.Add("Arabic (Syria)")
        combo.Items.Add("Arabic (Tunisia)")
        combo.Items.Add("Arabic (UAE)")
        combo.Items.Add("Arabic (Yemen)")
        combo.Items.Add("Basque")
        combo.Items.Add("Belarusian")
        combo.Items.Add("Bulgarian")
        combo.Items.Add("Catalan")
        combo.Items.Add("Chinese PRC")
        combo.Items.Add("Chinese Singapore")
        combo.Items.Add("Chinese Taiwan")
        combo.Items.Add("Chinese Hong Kong")
        combo.Items.Add("Chinese Macao")
        combo.Items.Add("Croatian")
        combo.Items.Add("Czech")
        combo.Items.Add("Danish")
        combo.Items.Add("Dutch (Netherlands)")
        combo.Items.Add("Dutch (Belgium)")
        combo.Items.Add("English (SDH)")
        combo.Items.Add("English (Template)")
        combo.Items.Add("English (UK)")
        combo.Items.Add("English (US)")
        combo.Items.Add("Estonian")
        combo.Items.Add("Faroese")
        combo.Items.Add("Farsi")
        combo.Items.Add("Filipino")
        combo.Items.Add("Finnish")
        combo.Items.Add("French")
        combo.Items.Add("French (Belgium)")
        combo.Items.Add("French (Canada)")
        combo.Items.Add("French (Luxembourg")
        combo.Items.Add("French (Switzerland)")
        combo.Items.Add("Frisian (Netherlands)")
        combo.Items.Add("FYRO Macedonian")
        combo.Items.Add("Galician")
        combo.Items.Add("German")
        combo.Items.Add("German (Austria)")
        combo.Items.Add("German (Luxembourg)")
        combo.Items.Add("German (Switzerland)")
        combo.Items.Add("Greek")
        combo.Items.Add("Hebrew")
        combo.Items.Add("Hindi")
        combo.Items.Add("Hungarian")
        combo.Items.Add("Icelandic")
        combo.Items.Add("Indonesian")
        combo.Items.Add("Italian")
        combo.Items.Add("Italian (Switzerland)")
        combo.Items.Add("Japanese")
        combo.Items.Add("Korean")
        combo.Items.Add("Latvian")
        combo.Items.Add("Lithuanian")
        combo.Items.Add("Mongolian")
        combo.Items.Add("Norwegian (Bokmal)")
        combo.Items.Add("Norwegian (Nynorsk)")
        combo.Items.Add("Polish")
        combo.Items.Add("Portuguese (Portugal)")
        combo.Items.Add("Portuguese (Brazil)")
        combo.Items.Add("Romanian")
        combo.Items.Add("Russian")
        combo.Items.Add("Serbian")
        combo.Items.Add("Serbo-Croatian")
        combo.Items.Add("Slovak")
        combo.Items.Add("Slovenian")
        combo.Items.Add("Spanish (Spain)")
        combo.Items.Add("Spanish (Latin America)")
        combo.Items.Add("Swedish")
        combo.Items.Add("Swedish (Finland)")
        combo.Items.Add("Thai")
        combo.Items.Add("Turkish")
        combo.Items.Add("Ukrainian")
        combo.Items.Add("Urdu")
        combo.Items.Add("Uzbec (Cyrillic)")
        combo.Items.Add("Uzbec (Latin)")
        combo.Items.Add("Vietnamese")
        combo.Items.Add("Yiddish")
        combo.SelectedIndex = Index
    End Sub
    ''' <summary>
    ''' The same names in the same order as FillLanguageToolStripCombo, so an index chosen in one
    ''' control refers to the same language in the other.
    ''' </summary>
    Public Sub FillLanguageList(ByVal list As ListBox, Optional ByVal Index As Integer = 0)
        list.Items.Add("Albanian")
        list.Items.Add("Arabic (Saudia Arabia)")
        list.Items.Add("Arabic (Algeria)")
        list.Items.Add("Arabic (Bahrain)")
        list.Items.Add("Arabic (Egypt)")
        list.Items.Add("Arabic (Iraq)")
        list.Items.Add("Arabic (Jordan)")
        list.Items.Add("Arabic (Kuwait)")
        list.Items.Add("Arabic (Lebanon)")
        list.Items.Add("Arabic (Libya)")
        list.Items.Add("Arabic (Morocco)")
        list.Items.Add("Arabic (Oman)")
        list.Items.Add("Arabic (Qatar)")
        list.Items.Add("Arabic (Syria)")
        list.Items.Add("Arabic (Tunisia)")
        list.Items.Add("Arabic (UAE)")
        list.Items.Add("Arabic (Yemen)")
        list.Items.Add("Basque")
        list.Items.Add("Belarusian")
        list.Items.Add("Bulgarian")
        list.Items.Add("Catalan")
        list.Items.Add("Chinese PRC")
        list.Items.Add("Chinese Singapore")
        list.Items.Add("Chinese Taiwan")
        list.Items.Add("Chinese Hong Kong")
        list.Items.Add("Chinese Macao")
        list.Items.Add("Croatian")
        list.Items.Add("Czech")
        list.Items.Add("Danish")
        list.Items.Add("Dutch (Netherlands)")
        list.Items.Add("Dutch (Belgium)")
        list.Items.Add("English (SDH)")
        list.Items.Add("English (Template)")
        list.Items.Add("English (UK)")
        list.Items.Add("English (US)")
        list.Items.Add("Estonian")
        list.Items.Add("Faroese")
        list.Items.Add("Farsi")
        list.Items.Add("Filipino")
        list.Items.Add("Finnish")
        list.Items.Add("French")
        list.Items.Add("French (Belgium)")
        list.Items.Add("French (Canada)")
        list.Items.Add("French (Luxembourg")
        list.Items.Add("French (Switzerland)")
        list.Items.Add("Frisian (Netherlands)")
        list.Items.Add("FYRO Macedonian")
        list.Items.Add("Galician")
        list.Items.Add("German")
        list.Items.Add("German (Austria)")
        list.Items.Add("German (Luxembourg)")
        list.Items.Add("German (Switzerland)")
        list.Items.Add("Greek")
        list.Items.Add("Hebrew")
        list.Items.Add("Hindi")
        list.Items.Add("Hungarian")
        list.Items.Add("Icelandic")
        list.Items.Add("Indonesian")
        list.Items.Add("Italian")
        list.Items.Add("Italian (Switzerland)")
        list.Items.Add("Japanese")
        list.Items.Add("Korean")
        list.Items.Add("Latvian")
        list.Items.Add("Lithuanian")
        list.Items.Add("Mongolian")
        list.Items.Add("Norwegian (Bokmal)")
        list.Items.Add("Norwegian (Nynorsk)")
        list.Items.Add("Polish")
        list.Items.Add("Portuguese (Portugal)")
        list.Items.Add("Portuguese (Brazil)")
        list.Items.Add("Romanian")
        list.Items.Add("Russian")
        list.Items.Add("Serbian")
        list.Items.Add("Serbo-Croatian")
        list.Items.Add("Slovak")
        list.Items.Add("Slovenian")
        list.Items.Add("Spanish (Spain)")
        list.Items.Add("Spanish (Latin America)")
        list.Items.Add("Swedish")
        list.Items.Add("Swedish (Finland)")
        list.Items.Add("Thai")
        list.Items.Add("Turkish")
        list.Items.Add("Ukrainian")
        list.Items.Add("Urdu")
        list.Items.Add("Uzbec (Cyrillic)")
        list.Items.Add("Uzbec (Latin)")
        list.Items.Add("Vietnamese")
        list.Items.Add("Yiddish")
        list.SelectedIndex = Index
    End Sub

    ''' <summary>
    ''' Selects the first item whose text equals entry; with no match the current selection is left
    ''' as it was.
    ''' </summary>
    Public Sub SetListIndexFromString(ByVal list As ListBox, ByVal entry As String)
        For i As Integer = 0 To list.Items.Count - 1
            If list.Items(i).ToString = entry Then
                list.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub
    Public Sub SetListIndexFromString(ByVal list As ComboBox, ByVal entry As String)
        For i As Integer = 0 To list.Items.Count - 1
            If list.Items(i).ToString = entry Then
                list.SelectedIndex = i
                Exit Sub
            End If
        Next

    End Sub
    Public Sub SetListIndexFromString(ByVal list As ToolStripComboBox, ByVal entry As String)
        For i As Integer = 0 To list.Items.Count - 1
            If list.Items(i).ToString = entry Then
                list.SelectedIndex = i
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds seven video standards at indices 0 to 6; as with the language lists, the combo is not
    ''' cleared first.
    ''' </summary>
    Public Sub FillVideoStandardList(ByVal Combo As ComboBox, Optional ByVal Index As Integer = 0)
        Combo.Items.Add("23.976 fps")
        Combo.Items.Add("24 fps")
        Combo.Items.Add("PAL")
        Combo.Items.Add("NTSC DF")
        Combo.Items.Add("NTSC NDF")
        Combo.Items.Add("59.94 fps")
        Combo.Items.Add("60 fps")
        Combo.SelectedIndex = Index
    End Sub

    ''' <summary>
    ''' Maps alignment codes 0, 1, 2 to flag values; any other code returns 0.
    ''' </summary>
    Public Function labelAlign(ByVal tbAlign As Integer) As Integer
        Select Case tbAlign
            Case 0
                Return &H10
            Case 1
                Return &H40
            Case 2
                Return &H20
        End Select
    End Function

    ''' <summary>
    ''' One font line height plus one pixel per line; for example 3 lines at 15.5 give 49.5, rounded
    ''' to 50 when assigned to the Integer height.
    ''' </summary>
    Public Sub SetTextboxHeight(ByVal tb As TextBox, ByVal f As Font, ByVal numberOfLines As Integer)
        tb.Height = (f.GetHeight * numberOfLines) + (1 * numberOfLines)
    End Sub

    ''' <summary>
    ''' Returns the text of one line as the control lays it out, so word-wrapped lines count
    ''' separately.
    ''' </summary>
    Public Function GetTextBoxLine(ByVal tb As TextBox, ByVal lineIndex As Integer) As String
        If tb.Text.Length < 1 Then
            Return "" 'Must return an empty string if textbox is empty, otherwise an error occurs
        End If
        ' The line is located with the .NET call, and its length comes from EM_LINELENGTH, which
        ' takes a character index and reports the length of the line holding that character.
        Dim firstchar As Integer = tb.GetFirstCharIndexFromLine(lineIndex)
        Dim lineLength As Integer = SendMessage(tb.Handle, EM_LINELENGTH, firstchar, 0)

        ' Mid is 1-based, hence the +1 on the zero-based character index.
        Return Mid(tb.Text, firstchar + 1, lineLength)
    End Function
    Public Function GetTextBoxLine(ByVal tb As RichTextBox, ByVal lineIndex As Integer) As String
        If tb.Text.Length < 1 Then
            Return "" 'Must return an empty string if textbox is empty, otherwise an error occurs
        End If
        Dim firstchar As Integer = tb.GetFirstCharIndexFromLine(lineIndex)
        Dim lineLength As Integer = SendMessage(tb.Handle, EM_LINELENGTH, firstchar, 0)
        Return Mid(tb.Text, firstchar + 1, lineLength)
    End Function
    Public Function GetTextBoxLineLength(ByVal tb As TextBox, ByVal lineIndex As Integer) As Integer
        Dim line As String = GetTextBoxLine(tb, lineIndex)
        Return line.Length
    End Function
    Public Function GetTextBoxLineLength(ByVal tb As RichTextBox, ByVal lineIndex As Integer) As Integer
        Dim line As String = GetTextBoxLine(tb, lineIndex)
        Return line.Length
    End Function


    ''' <summary>
    ''' Each of the wrappers from here on sends one edit message and returns the control's reply
    ''' unchanged.
    ''' </summary>
    Public Function GetTextBoxLineCount(ByVal tb As TextBox) As Integer
        Return SendMessage(tb.Handle, EM_GETLINECOUNT, 0, 0)
    End Function
    Public Function GetTextBoxLineCount(ByVal tb As RichTextBox) As Integer
        Return SendMessage(tb.Handle, EM_GETLINECOUNT, 0, 0)
    End Function
    ''' <summary>
    ''' EM_LINEINDEX returns the zero-based index of the first character on the given line.
    ''' </summary>
    Public Function GetTextBoxFirstCharIndexFromLine(ByVal tb As TextBox, ByVal lineIndex As Integer) As Integer
        Return SendMessage(tb.Handle, EM_LINEINDEX, lineIndex, 0)
    End Function
    Public Function GetTextBoxFirstCharIndexFromLine(ByVal tb As RichTextBox, ByVal lineIndex As Integer) As Integer
        Return SendMessage(tb.Handle, EM_LINEINDEX, lineIndex, 0)
    End Function
    ''' <summary>
    ''' EM_LINEFROMCHAR returns the zero-based line that holds the given character index.
    ''' </summary>
    Public Function GetTextBoxLineNumberFromCharIndex(ByVal tb As TextBox, ByVal charIndex As Integer) As Integer
        Return SendMessage(tb.Handle, EM_LINEFROMCHAR, charIndex, 0)
    End Function

    Public Function GetTextBoxLineNumberFromCharIndex(ByVal tb As RichTextBox, ByVal charIndex As Integer) As Integer
        Return SendMessage(tb.Handle, EM_LINEFROMCHAR, charIndex, 0)
    End Function
    ''' <summary>
    ''' Counts the occurrences of the character with code bChar, resuming each search one past the
    ''' previous hit; an empty string gives 0.
    ''' </summary>
    Public Function GetCharCount(ByVal szText As String, ByVal bChar As Byte) As Integer
        Dim pos As Integer
        Dim Counter As Integer
        Dim Offset As Integer = 1
        Do
            pos = InStr(Offset, szText, Chr(bChar))
            If pos = 0 Then Exit Do
            Counter += 1
            Offset = pos + 1
        Loop
        Return Counter
    End Function
    ''' <summary>
    ''' Deletes the line holding the caret together with its line break.
    ''' </summary>
    Public Sub DeleteLine(ByVal tb As TextBox)
        ' Passing -1 makes both messages refer to the line holding the caret.
        Dim lFirstLineChar As Integer = SendMessage(tb.Handle, EM_LINEINDEX, -1, 0)
        Dim lLineLength As Integer = SendMessage(tb.Handle, EM_LINELENGTH, -1, 0)
        tb.SelectionStart = lFirstLineChar
        ' If a CR LF pair follows the line it is selected too, so "a" & vbCrLf & "b" & vbCrLf &
        ' "c" with the caret on b becomes "a" & vbCrLf & "c".
        Dim Ahead As String = Mid(tb.Text, tb.SelectionStart + lLineLength + 1, 2)
        If Ahead = vbCrLf Then
            tb.SelectionLength = lLineLength + 2
        Else
            tb.SelectionLength = lLineLength
        End If

        tb.SelectedText = ""
        ' Deleting the last line leaves the previous line's break at the end of the text, so it is
        ' trimmed here.
        If Right(tb.Text, 2) = vbCrLf Then
            tb.Text = Left(tb.Text, Len(tb.Text) - 2)
        End If

    End Sub

    Public Sub DeleteLine(ByVal tb As RichTextBox)
        ' Same steps as the TextBox overload, but a rich text box ends its lines with vbLf alone.
        Dim lFirstLineChar As Integer = SendMessage(tb.Handle, EM_LINEINDEX, -1, 0)
        Dim lLineLength As Integer = SendMessage(tb.Handle, EM_LINELENGTH, -1, 0)
        tb.SelectionStart = lFirstLineChar
        ' The single character after the line is checked, matching the one-character line ending.
        Dim Ahead As String = Mid(tb.Text, tb.SelectionStart + lLineLength + 1, 1)
        If Ahead = vbLf Then
            tb.SelectionLength = lLineLength + 1
        Else
            tb.SelectionLength = lLineLength
        End If

        tb.SelectedText = ""
        If Right(tb.Text, 1) = vbLf Then
            tb.Text = Left(tb.Text, Len(tb.Text) - 1)
        End If

    End Sub


    ''' <summary>
    ''' Deletes from CurPos to the end of the next word. It only sets SelectionLength, so the caller
    ''' must have placed SelectionStart at CurPos beforehand.
    ''' </summary>
    Public Sub DeleteWord(ByVal tb As TextBox, ByVal CurPos As Integer)
        Dim SearchString As String
        Dim i As Long
        Dim j As Long
        ' A caret at or past the end has nothing after it to delete.
        If CurPos >= tb.Text.Length Then
            Exit Sub
        End If
        SearchString = tb.Text
        ' i is 1-based, so CurPos + 1 is the first character after the zero-based caret position.
        For i = CurPos + 1 To Len(tb.Text)
            Select Case (Asc(Mid(tb.Text, i, 1)))
                Case 13
                    ' Stops before the CR LF pair; right before it, the pair alone is deleted.
                    tb.SelectionLength = i - CurPos - 1
                    If tb.SelectionLength = 0 Then
                        tb.SelectionLength = 2
                    End If
                    Exit For
                ' Line feed and the punctuation marks , . ! ? ; : end the word before them.
                ' Example "hello, world" at CurPos 0 deletes "hello"; at CurPos 5 the length would
                ' be 0, so the comma alone is deleted.
                Case 10, 44, 46, 33, 63, 59, 58
                    tb.SelectionLength = (i - CurPos - 1)
                    If tb.SelectionLength = 0 Then
                        tb.SelectionLength = 1
                    End If
                    Exit For
                Case 32
                    ' A space ends the word, and this loop stretches the selection over the whole
                    ' run of spaces after it, so the word and its trailing spaces go together,
                    ' up to the end of the text when the spaces run that far.
                    For j = 1 To Len(tb.Text)
                        If i + j > Len(tb.Text) OrElse Asc(Mid(tb.Text, i + j, 1)) <> 32 Then
                            tb.SelectionLength = i + j - CurPos - 1
                            Exit For
                        End If
                    Next
                    Exit For
                ' Reaching the last character without a stop selects everything to the end of the
                ' text.
                Case Else
                    If i = Len(tb.Text) Then
                        tb.SelectionLength = i - CurPos
                        Exit For
                    End If
            End Select
        Next
        tb.SelectedText = ""
    End Sub

    ''' <summary>
    ''' The same scan as the TextBox overload, rule for rule.
    ''' </summary>
    Public Sub DeleteWord(ByVal tb As RichTextBox, ByVal CurPos As Integer)
        Dim SearchString As String
        Dim i As Long
        Dim j As Long
        If CurPos >= tb.Text.Length Then
            Exit Sub
        End If
        SearchString = tb.Text
        For i = CurPos + 1 To Len(tb.Text)
            Select Case (Asc(Mid(tb.Text, i, 1)))
                Case 13
                    ' Stops before the CR LF pair; right before it, the pair alone is deleted.
                    tb.SelectionLength = i - CurPos - 1
                    If tb.SelectionLength = 0 Then
                        tb.SelectionLength = 2
                    End If
                    Exit For
                Case 10, 44, 46, 33, 63, 59, 58
                    tb.SelectionLength = (i - CurPos - 1)
                    If tb.SelectionLength = 0 Then
                        tb.SelectionLength = 1
                    End If
                    Exit For
                ' Example "ab  cd" at CurPos 0: the space at i = 3 starts the run, the first
                ' non-space is at 5, so the length is 4 and "ab  " is deleted.
                Case 32
                    For j = 1 To Len(tb.Text)
                        If i + j > Len(tb.Text) OrElse Asc(Mid(tb.Text, i + j, 1)) <> 32 Then
                            tb.SelectionLength = i + j - CurPos - 1
                            Exit For
                        End If
                    Next
                    Exit For
                Case Else
                    If i = Len(tb.Text) Then
                        tb.SelectionLength = i - CurPos
                        Exit For
                    End If
            End Select
        Next
        tb.SelectedText = ""
    End Sub
    ''' <summary>
    ''' Returns the word just before the caret, bounded on the left by a space or line feed.
    ''' </summary>
    Public Function GetLastWord(ByVal tBox As System.Windows.Forms.TextBox) As String

        Dim tStart As Integer
        ' The scan starts at 1-based position SelectionStart - 1, the second character before the
        ' caret, and moves left.
        For i As Integer = tBox.SelectionStart - 1 To 1 Step -1
            If Asc(Mid(tBox.Text, i)) = 32 Or Asc(Mid(tBox.Text, i)) = 10 Or i = 0 Then
                tStart = i
                Exit For
            End If
        Next i
        ' Example "say hello" with the caret at 9: the space at 4 gives tStart 4, and Mid(text, 5,
        ' 5) returns "hello". If no space or line feed is found, tStart stays 0 and the word runs
        ' from the start of the text.
        GetLastWord = Trim(Mid(tBox.Text, (tStart) + 1, tBox.SelectionStart - tStart))
    End Function

    Public Function GetLastWord(ByVal tBox As System.Windows.Forms.RichTextBox) As String

        Dim tStart As Integer
        For i As Integer = tBox.SelectionStart - 1 To 1 Step -1
            If Asc(Mid(tBox.Text, i)) = 32 Or Asc(Mid(tBox.Text, i)) = 10 Or i = 0 Then
                tStart = i
                Exit For
            End If
        Next i
        GetLastWord = Trim(Mid(tBox.Text, (tStart) + 1, tBox.SelectionStart - tStart))
    End Function

    ''' <summary>
    ''' Tells whether the intLen characters at 1-based intPos stand as a separate word. Only the
    ''' characters in the two lists below count as boundaries, so any other neighbour makes the
    ''' result False, the function's default value.
    ''' </summary>
    Public Function IsWholeWord(ByVal strInput As String, ByVal intPos As Integer, ByVal intLen As Integer) As Boolean

        'Initialise variables
        Dim bolNotAtStart As Boolean
        Dim bolNotAtEnd As Boolean

        'Check that the character before
        'and the character after the
        'substring are not alphanumeric.
        'Nb. This string is not exhaustive;
        'if you want to treat other characters,
        'like apostrophe for example, as being
        'part of the word, or you wish to treat
        'accented characters as alphanumeric,
        'you need to add them to the check.
        If intPos = 1 Then
            ' A substring at the start of the string has nothing before it to check.
            bolNotAtStart = True
        Else
            ' Allowed before the word: space, double quote, opening parenthesis, hyphen and "<".
            Select Case (Asc(Mid(strInput, intPos - 1, 1)))
                Case _
                    32, 34, 40, 45, 60
                    bolNotAtStart = True
            End Select
        End If
        ' A substring that ends on the last character has nothing after it to check.
        If intPos + intLen - 1 = Len(strInput) Then
            bolNotAtEnd = True
        Else
            ' Allowed after the word: space ! " ) , . : ; > and ?. Example "a cat." with intPos 3
            ' and intLen 3 has a space before and a period after, so it returns True.
            Select Case (Asc(Mid(strInput, intPos + intLen, 1)))
                Case _
                     32, 33, 34, 41, 44, 46, 58, 59, 62, 63
                    bolNotAtEnd = True
            End Select
        End If
        'Only return True if substring is
        'at start and end of string
        If bolNotAtStart And bolNotAtEnd Then IsWholeWord = True

    End Function

    Public Function MeasureString(ByVal szText As String, ByVal g As Graphics, ByVal f As Font) As SizeF
        ' Typographic format with trailing spaces measured, so a single space has width, which
        ' GetStringWidth relies on when it measures the markers.
        Dim sf As StringFormat = StringFormat.GenericTypographic()
        sf.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
        Dim sizeF As New SizeF()
        ' Int32.MaxValue as the layout width keeps the text from wrapping, so the width is that of
        ' one line.
        sizeF = g.MeasureString(szText, f, Int32.MaxValue, sf)
        sf.Dispose()
        Return (sizeF)
    End Function

    ''' <summary>
    ''' Width of text in which "&lt;" switches to fontItalic and "&gt;" back to fontNormal; each
    ''' marker is measured as a space in the font it selects. An empty array gives a zero Size.
    ''' </summary>
    Public Function GetStringWidth(ByVal chars() As Char, ByVal g As Graphics, ByVal fontBase As Font, ByVal fontItalic As Font, ByVal fontNormal As Font) As Size
        Dim italic As Boolean = False
        GetStringWidth = New Size
        Dim szChar As String = ""
        If chars.Length = 0 Then
            Exit Function
        End If
        For i As Integer = 0 To chars.Length - 1
            If chars(i) = "<" Then
                italic = True
                szChar = " "
                fontBase = fontItalic
            ElseIf chars(i) = ">" Then
                italic = False
                szChar = " "
                fontBase = fontNormal
            Else
                szChar = chars(i)
            End If
            ' Size holds Integers, so the running total is rounded back to an Integer after each
            ' character is added.
            GetStringWidth.Width += MeasureString(szChar, g, fontBase).Width
        Next
        ' The height comes from the first character measured in whichever font is in force after
        ' the last character.
        GetStringWidth.Height = MeasureString(chars(0), g, fontBase).Height
    End Function
    ''' <summary>
    ''' 72 points make an inch, so 12 points at 96 dpi is 16 pixels.
    ''' </summary>
    Private Function GetPixelsFromPoints(ByVal points As Single, ByVal dpi As Single) As Single
        Return (dpi * points) / 72
    End Function

    ''' <summary>
    ''' The dpi cancels out, so the result is points / 72; 36 points is 0.5 inch at any dpi.
    ''' </summary>
    Public Function GetInchesFromPoints(ByVal points As Single, ByVal dpi As Single) As Single
        Return GetPixelsFromPoints(points, dpi) / dpi
    End Function

    ''' <summary>
    ''' Treats font.Size as points and scales design units by pixels per em; for 12 points at 96 dpi
    ''' with an em height of 2048, 1024 design units give 8 pixels.
    ''' </summary>
    Public Function GetPixelsFromDesignUnits(ByVal designUnits As Single, ByVal font As Font, ByVal dpi As Single) As Single
        Dim pointSize As Single = GetPixelsFromPoints(font.Size, dpi)
        Dim pixelsPerDesignUnit As Single = pointSize / font.FontFamily.GetEmHeight(font.Style)
        Return designUnits * pixelsPerDesignUnit
    End Function

    Private Function GetPointsFromPixels(ByVal pixels As Single, ByVal dpi As Single) As Single
        Return (pixels * 72) / dpi
    End Function

    ''' <summary>
    ''' Splits SrcStr on a delimiter of any length into SubStrs(1) through SubStrs(c) and returns c;
    ''' SubStrs(0) is left empty.
    ''' </summary>
    Public Function ParseString(ByRef SubStrs() As String, ByVal SrcStr As String, ByVal Delimiter As String) As Integer
        On Error Resume Next
        ReDim SubStrs(0)
        ' Wrapping the source in delimiters makes every piece, the first and last included, sit
        ' between two delimiters, so one loop handles them all; ",a,b,,c," yields a, b, "", c and
        ' returns 4.
        SrcStr = Delimiter & SrcStr & Delimiter
        Dim DLen As Integer = Len(Delimiter)
        Dim c As Integer = 0
        Dim pos1, pos2 As Integer
        pos1 = 1
        ' Each search starts just past the delimiter before the current piece; an empty source
        ' yields one empty piece.
        pos2 = InStr(pos1 + DLen, SrcStr, Delimiter)
        Do Until pos2 = 0
            Dim dummy As String = Mid(SrcStr, pos1 + DLen, pos2 - pos1 - DLen)
            c = c + 1
            ReDim Preserve SubStrs(c)
            SubStrs(c) = dummy
            pos1 = pos2
            pos2 = InStr(pos1 + DLen, SrcStr, Delimiter)
        Loop
        Return c
    End Function


    Public Function CountChars(ByVal str As String, ByVal ch As String) As Integer
        Dim c As Integer    'count of char
        Dim p As Integer    'starting position
        Do
            ' The next search starts one character after the previous match's start, so
            ' overlapping matches of a longer ch are all counted: "aa" occurs twice in "aaa".
            p = InStr(p + 1, str, ch, CompareMethod.Binary)
            Select Case p
                Case Is > 0
                    c = c + 1
            End Select
        Loop Until p = 0
        CountChars = c
    End Function

    ''' <summary>
    ''' Gets an integer from a four-digit hexadecimal string
    ''' </summary>
    Public Function GetReversedInteger(ByVal InString As String) As Integer
        ' Reads four hexadecimal digits, either case, with weights 4096, 256, 16 and 1. Letters
        ' past F and other non-digits go through Val and count as 0.
        Dim digit1 As Single
        Dim digit2 As Integer
        Dim digit3 As Integer
        Dim digit4 As Integer
        Dim character As String
        character = UCase(Left(InString, 1))
        Select Case character
            Case "A"
                digit1 = 10
            Case "B"
                digit1 = 11
            Case "C"
                digit1 = 12
            Case "D"
                digit1 = 13
            Case "E"
                digit1 = 14
            Case "F"
                digit1 = 15
            Case Else
                digit1 = CInt(Val(UCase(Left(InString, 1))))
        End Select
        ' The first digit is scaled by 409.6 here and by 10 in the return, 4096 in all; held in a
        ' Single, so the sum is rounded when returned as an Integer.
        digit1 = 409.6 * digit1
        Dim character2 As String
        character2 = UCase(Mid(InString, 2, 1))
        Select Case character2
            Case "A"
                digit2 = 10
            Case "B"
                digit2 = 11
            Case "C"
                digit2 = 12
            Case "D"
                digit2 = 13
            Case "E"
                digit2 = 14
            Case "F"
                digit2 = 15
            Case Else
                digit2 = Val(UCase(Mid(InString, 2, 1)))
        End Select
        digit2 = 256 * digit2
        Dim character3 As String
        character3 = UCase(Mid(InString, 3, 1))
        Select Case character3
            Case "A"
                digit3 = 10
            Case "B"
                digit3 = 11
            Case "C"
                digit3 = 12
            Case "D"
                digit3 = 13
            Case "E"
                digit3 = 14
            Case "F"
                digit3 = 15
            Case Else
                digit3 = Val(UCase(Mid(InString, 3, 1)))
        End Select
        digit3 = 16 * digit3
        Dim character4 As String
        character4 = UCase(Right(InString, 1))
        Select Case character4
            Case "A"
                digit4 = 10
            Case "B"
                digit4 = 11
            Case "C"
                digit4 = 12
            Case "D"
                digit4 = 13
            Case "E"
                digit4 = 14
            Case "F"
                digit4 = 15
            Case Else
                digit4 = Val(UCase(Right(InString, 1)))
        End Select
        digit4 = digit4
        ' Example "1A2F": 4096 + 2560 + 32 + 15 = 6703. The digits come from characters 1, 2 and 3
        ' and the last character, so for a four-character string these are its four digits.
        Return digit1 * 10 + digit2 + digit3 + digit4
    End Function

    Public Sub ShowMe(ByVal textOut As String)
    End Sub

    ''' <summary>
    ''' Any index not matching one of the three encoding constants reaches End Function and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetEncodingFromIndex(ByVal index As Integer) As Encoding
        Select Case index
            Case ENCODING_DEFAULT
                Return Encoding.Default
            Case ENCODING_UNICODE
                Return Encoding.Unicode
            Case ENCODING_UTF8
                Return Encoding.UTF8
        End Select
    End Function

    ''' <summary>
    ''' Bounds of lines stacked vertically: X is the smallest X, Y the first rectangle's Y, Width
    ''' the widest rectangle's width and Height the sum of all heights. Rectangles (10, 5, 100, 20)
    ''' and (30, 25, 60, 20) give (10, 5, 100, 40). An empty array throws on rects(0).
    ''' </summary>
    Public Function GetTextBounds(ByVal rects() As Rectangle) As Rectangle
        Dim minX As Integer
        Dim maxWidth As Integer
        Dim bounds As Rectangle
        Dim totalHeight As Integer = 0
        ' 99999 serves as a starting value above any expected X, so the first rectangle always
        ' replaces it.
        minX = 99999
        maxWidth = 0
        bounds.Y = rects(0).Y
        For i As Integer = 0 To rects.Length - 1
            If rects(i).X < minX Then
                minX = rects(i).X
            End If
            If rects(i).Width > maxWidth Then
                maxWidth = rects(i).Width
            End If
            totalHeight += rects(i).Height
        Next
        bounds.X = minX
        bounds.Width = maxWidth
        bounds.Height = totalHeight
        Return bounds
    End Function

End Module
