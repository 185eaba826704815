Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
''' <summary>
''' All state is kept at module level, so the whole program shares one UniPAC session and one
''' current transcoder. OpenUniPAC has to succeed first, because ReadPACFile and PACBytesToUnicode
''' pass uniPacHandle to the native library without checking PACIsOpen.
''' </summary>
Module clsPACReader
    ''' <summary>
    ''' Filled field by field from BinaryReader in declaration order, 14 bytes per record header,
    ''' with Int16 values read little-endian; it is never marshaled as a block.
    ''' </summary>
    Private Structure PACSubtitleHeader
        Dim type As Byte
        Dim label As Int16
        Dim qualifier As Char
        Dim inTime1 As Int16
        Dim inTime2 As Int16
        Dim outTime1 As Int16
        Dim outTime2 As Int16
        Dim length As Int16
    End Structure

    ''' <summary>
    ''' Charset name strings; ReadPACFile passes its two charset arguments unchanged to
    ''' UniPACCreateTranscoder.
    ''' </summary>
    Public Const UNIPAC_ROMAN As String = "ROMANPAC"
    Public Const UNIPAC_GREEK As String = "GREEKPAC"
    Public Const UNIPAC_CYRILLIC As String = "CYRILLICPAC"
    Public Const UNIPAC_THAI As String = "THAIPAC"
    Public Const UNIPAC_ARABIC As String = "ARABICPAC"
    Public Const UNIPAC_HEBREW As String = "HEBREWPAC"
    Public Const UNIPAC_BIG5 As String = "Big5"
    Public Const UNIPAC_SJIS As String = "Shift-Jis"
    Public Const UNIPAC_KSC As String = "Korean"
    Public Const UNIPAC_GBK As String = "GBK"
    ''' <summary>
    ''' Filled by UniPACOpen through ByRef and passed to every later native call.
    ''' </summary>
    Private uniPacHandle As Integer
    ''' <summary>
    ''' Replaced each time a row marker picks a font; PACBytesToUnicode transcodes with whichever
    ''' transcoder was created last, including one left from an earlier file.
    ''' </summary>
    Private transcoderHandle As Integer
    ''' <summary>
    ''' True only after UniPACOpen returned 0; OpenUniPAC checks it to avoid a second open, and
    ''' CloseUniPAC clears it.
    ''' </summary>
    Public PACIsOpen As Boolean
    ''' <summary>
    ''' Shared scratch header, overwritten by every record read.
    ''' </summary>
    Private psh As New PACSubtitleHeader()

#Region "Constants"
    ''''Initialises the UniPAC handle
    <DllImport("UniPAC.dll", EntryPoint:="UniPACOpen", CallingConvention:=CallingConvention.Cdecl)> _
    Public Function UniPACOpen(ByRef uniPacHandle As Integer) As Integer

    End Function

    ''''Closes the UniPAC handle
    <DllImport("UniPAC.dll", EntryPoint:="UniPACClose", CallingConvention:=CallingConvention.Cdecl)> _
    Public Function UniPACClose(ByVal uniPacHandle As Integer) As Integer

    End Function

    ''''Creates a transcoder for the named character set
    <DllImport("UniPAC.dll", EntryPoint:="UniPACCreateTranscoder", CallingConvention:=CallingConvention.Cdecl)> _
    Public Function UniPACCreateTranscoder(ByVal uniPacHandle As Integer, ByRef transcoderHandle As Integer, _
        ByVal encodingName As String) As Integer

    End Function

    ''' <summary>
    ''' toFill receives the first element of the output array by reference, so the native side gets
    ''' that element's address and writes the UTF-16 result from there; bytesEaten and charsMade
    ''' come back through ByRef.
    ''' </summary>
    <DllImport("UniPAC.dll", EntryPoint:="UniPACTranscodeFrom", CallingConvention:=CallingConvention.Cdecl)> _
    Public Function UniPACTranscodeFrom(ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, _
        ByVal srcData As Byte(), ByVal srcCount As Integer, ByRef toFill As Byte, _
        ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer, ByVal charSizes As Byte()) As Integer

    End Function

    <DllImport("UniPAC.dll", EntryPoint:="UniPACTranscodeTo", CallingConvention:=CallingConvention.Cdecl)> _
    Public Function UniPACTranscodeTo(ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, _
        ByVal srcData As Byte(), ByVal srcCount As Integer, ByRef toFill As Byte, _
        ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer) As Integer

    End Function

    ''' <summary>
    ''' Declare-based entry points marshal String arguments as ANSI and use the platform default
    ''' calling convention rather than Cdecl.
    ''' </summary>
    Private Declare Ansi Function stdUniPACOpen Lib "UniPAC.dll" (ByRef uniPacHandle As Integer) As Integer

    Private Declare Ansi Function stdUniPACClose Lib "UniPAC.dll" (ByVal uniPacHandle As Integer) As Integer

    ''''Get the UniPAC version
    Private Declare Ansi Function stdUniPACGetVersion Lib "UniPAC.dll" (ByRef version As Int32) As Integer

    Private Declare Ansi Function stdUniPACCreateTranscoder Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByRef transcoderHandle As Integer, _
        ByVal encodingName As String) As Integer

    Private Declare Ansi Function stdUniPACTranscodeFrom Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, _
        ByVal srcData As Byte(), ByVal srcCount As Integer, ByRef toFill As Byte, _
        ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer, ByVal charSizes As String) As Integer

    Private Declare Ansi Function stdUniPACTranscodeTo Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByVal transcoderHandle As Integer, _
        ByVal srcData As Byte(), ByVal srcCount As Integer, ByRef toFill As Byte, _
        ByVal maxChars As Integer, ByRef bytesEaten As Integer, ByRef charsMade As Integer) As Integer

    Private Declare Ansi Function stdUniPACNormalise Lib "UniPAC.dll" (ByVal uniPacHandle As Integer, ByRef srcData As Byte(), ByVal srcCount As Integer, _
        ByVal maxChars As Integer, ByVal normalForm As Integer) As Integer
#End Region

#Region "Public routines"
    ''' <summary>
    ''' Does nothing when a session is already open, so repeated calls keep the first handle.
    ''' </summary>
    Public Sub OpenUniPAC()
        If PACIsOpen Then
            Exit Sub
        End If
        Dim res As Integer = UniPACOpen(uniPacHandle)
        Console.WriteLine("OpenUniPAC returned " & res)
        ' A return code of 0 is the only value treated as success.
        PACIsOpen = (res = 0)
    End Sub

    ''' <summary>
    ''' Not guarded by PACIsOpen; the flag is cleared whenever the native call returns, whatever its
    ''' code, and keeps its value if the call throws.
    ''' </summary>
    Public Sub CloseUniPAC()
        Try
            Dim res As Integer = UniPACClose(uniPacHandle)
            Console.WriteLine("CloseUniPAC returned " & res)
            PACIsOpen = False
        Catch ex As Exception
            Console.WriteLine("CloseUniPAC failed")
        End Try

    End Sub

    ''' <summary>
    ''' Returns False if the file cannot be opened, if the first header byte is not 1, or if
    ''' creating a transcoder throws. Otherwise it appends one clsSubtitleTemplate per record to
    ''' Files.lstSubtitle until it reads a type byte of &amp;HFF or a length of 1 or less.
    ''' </summary>
    Public Function ReadPACFile(ByVal filename As String, ByVal fontOneCharset As String, ByVal fontTwoCharset As String) As Boolean
        Dim br As BinaryReader
        Dim ByteMarker As Integer = &HEF
        Dim HAlignMarker As Integer = &H43
        Dim ColMarker As Integer = &H57
        Dim header As Byte()
        Try
            ' FileShare.ReadWrite lets other processes keep the file open for writing while it is
            ' read.
            br = New BinaryReader(File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
        Catch ex As Exception
            Return False
        End Try
        ' Of the 20 header bytes, only byte 0 is checked.
        header = br.ReadBytes(20)
        ''header doesnt need decoding, its just binary values
        If header(0) <> &H1 Then
            br.Close()
            Return False
        End If

        Dim i As Integer = 0
        ''loop until 0xff subtitle type - end of file
        Do While True
            ' cnt and subCount are declared inside the loop, but as VB locals they keep their
            ' values across iterations; cnt is reset below, while subCount keeps counting records.
            Dim cnt As Integer
            Dim subCount As Integer
            psh.type = br.ReadByte()
            ''''end of file, so exit
            If psh.type = &HFF Then
                Exit Do
            End If

            Dim hAlignment As Integer()
            Dim cFont As Integer()
            Dim dataBytes As Byte()
            Dim Subtitle As String
            Dim CAPSubtitle As String

            psh.label = br.ReadInt16()
            psh.qualifier = ChrW(br.ReadByte())
            psh.inTime1 = br.ReadInt16()
            psh.inTime2 = br.ReadInt16()
            psh.outTime1 = br.ReadInt16()
            psh.outTime2 = br.ReadInt16()
            ' length counts the bytes after this field: the row byte, the optional &H27 byte,
            ' three style bytes and the text data.
            psh.length = br.ReadInt16()
            cnt = 0
            ' A length of 0 or 1 ends the file just like &HFF, and subtitles already added are
            ' kept.
            If psh.length <= 1 Then
                Exit Do
            End If
            ''''the row alignment byte
            Dim rowAlign As Byte = br.ReadByte()
            cnt += 1
            If br.ReadByte() = &H27 Then
                cnt += 1
            Else
                ' Not &H27, so step back and let this byte be the first style byte.
                br.BaseStream.Position -= 1
            End If
            ''''read the style bytes - the third byte gives the outline style. Assumption here is that
            ''''all lines in a subtitle have the same outline style.
            Dim styleBytes As Byte() = br.ReadBytes(3)
            cnt += 3
            ' Example: length 20 with the &H27 byte gives cnt 5 and 15 data bytes; without it, cnt
            ' 4 and 16 bytes.
            dataBytes = br.ReadBytes(psh.length - cnt)

            Subtitle = ""
            CAPSubtitle = ""
            ' curPos is the current row index; hAlignment and cFont hold one entry per row.
            Dim curPos As Integer = 0
            hAlignment = New Integer(0) {}
            cFont = New Integer(0) {}
            Dim cLoop As Integer = 0
            ' Each case also moves cLoop, leaving it one before the next byte to handle, because
            ' Next adds one more.
            For cLoop = 0 To dataBytes.Length - 1
                Select Case dataBytes(cLoop)
                    ''''end of row marker
                    Case &HFE
                        ' A marker at position 0 starts the first row, so no line break or new row
                        ' index is added.
                        If cLoop <> 0 Then
                            Subtitle &= vbCrLf
                            curPos += 1
                        End If
                        ReDim Preserve hAlignment(curPos)
                        ReDim Preserve cFont(curPos)
                        ''''nothing more follows, dont read past the end of the array
                        If cLoop + 1 < dataBytes.Length Then
                            ' The byte after the marker gives the row's alignment from bits 0 and
                            ' 1 and its font from bit 3.
                            hAlignment(curPos) = GetRowAlignment(dataBytes(cLoop + 1))
                            cFont(curPos) = GetFont(dataBytes(cLoop + 1))

                            ' Font 1 selects fontOneCharset and any other font selects
                            ' fontTwoCharset; the return code is discarded, and only an exception
                            ' from the call stops the read.
                            If cFont(curPos) = 1 Then
                                Try
                                    Dim ress As Integer = UniPACCreateTranscoder(uniPacHandle, transcoderHandle, fontOneCharset)
                                Catch ex As Exception
                                    Console.WriteLine("Failed to create transcoder handle: " & ex.Message)
                                    br.Close()
                                    Return False
                                End Try
                            Else
                                Try
                                    Dim ress As Integer = UniPACCreateTranscoder(uniPacHandle, transcoderHandle, fontTwoCharset)
                                Catch ex As Exception
                                    Console.WriteLine("Failed to create transcoder handle: " & ex.Message)
                                    br.Close()
                                    Return False
                                End Try
                            End If
                        End If
                        ' Skips the two bytes after the marker: a marker at 0 resumes at 3 after
                        ' Next.
                        cLoop += 2
                    Case &H1F
                        ' The byte after &H1F selects the escape kind; any other value is not
                        ' consumed, so the loop resumes at that byte.
                        Select Case dataBytes(cLoop + 1)
                            Case ByteMarker
                                Dim UTF8bytes As Byte() = {}
                                Dim ii As Integer = 0
                                While True
                                    ' Text starts four bytes past &H1F and runs up to &H2E; the
                                    ' bound is Length - 1, so the last data byte never joins the
                                    ' run.
                                    If cLoop + ii + 4 < dataBytes.Length - 1 Then
                                        If dataBytes(cLoop + ii + 4) <> &H2E Then
                                            ReDim Preserve UTF8bytes(ii)
                                            ' An &HFF byte is stored as &H2E, the value that
                                            ' otherwise ends the run, so it becomes part of the
                                            ' decoded text.
                                            If dataBytes(cLoop + ii + 4) = &HFF Then
                                                dataBytes(cLoop + ii + 4) = &H2E
                                            End If
                                            UTF8bytes(ii) = dataBytes(cLoop + ii + 4)
                                            ii += 1
                                        Else
                                            ' Decoded as UTF-8, and cLoop lands on the &H2E.
                                            ' Example: &H1F at 10, text at 14 to 16, &H2E at 17
                                            ' gives ii 3 and cLoop 17, so the next byte read is
                                            ' 18.
                                            Subtitle &= Encoding.Unicode.GetString(Encoding.Convert(Encoding.UTF8, Encoding.Unicode, UTF8bytes))
                                            UTF8bytes = New Byte(0) {}
                                            cLoop += ii + 4
                                            Exit While
                                        End If
                                    Else
                                        Subtitle &= Encoding.Unicode.GetString(Encoding.Convert(Encoding.UTF8, Encoding.Unicode, UTF8bytes))
                                        UTF8bytes = New Byte(0) {}
                                        cLoop += ii + 4
                                        Exit While
                                    End If
                                End While
                            ' This branch gathers UTF-8 from two bytes past &H1F up to &H2E into
                            ' CAPSubtitle, which becomes the subtitle's Comment.
                            Case HAlignMarker
                                Dim UTF8Comment As Byte() = {}
                                Dim ii As Integer = 0
                                While True
                                    If cLoop + ii + 2 < dataBytes.Length Then
                                        ''''read until lozenge character
                                        If dataBytes(cLoop + ii + 2) <> &H2E Then
                                            ReDim Preserve UTF8Comment(ii)
                                            UTF8Comment(ii) = dataBytes(cLoop + ii + 2)
                                            ii += 1
                                        Else
                                            CAPSubtitle &= Encoding.Unicode.GetString(Encoding.Convert(Encoding.UTF8, Encoding.Unicode, UTF8Comment))
                                            UTF8Comment = New Byte(0) {}
                                            ' Lands on the &H2E so Next moves past it.
                                            cLoop += ii + 2
                                            Exit While
                                        End If
                                    Else
                                        CAPSubtitle &= Encoding.Unicode.GetString(Encoding.Convert(Encoding.UTF8, Encoding.Unicode, UTF8Comment))
                                        UTF8Comment = New Byte(0) {}
                                        cLoop += ii + 2
                                        Exit While
                                    End If
                                End While

                            ''''this marker is new subtitle on same row
                            Case ColMarker
                                Dim PACbytes As Byte()
                                Dim ii As Integer = 0
                                While True
                                    ' Text begins five bytes past &H1F and stops before the next
                                    ' &HFE or &H1F, which is left for the loop to handle.
                                    If cLoop + ii + 5 < dataBytes.Length Then
                                        ''''need to read until either colmarker or rowmarker
                                        If dataBytes(cLoop + ii + 5) <> &HFE AndAlso _
                                           dataBytes(cLoop + ii + 5) <> &H1F Then
                                            ReDim Preserve PACbytes(ii)
                                            PACbytes(ii) = dataBytes(cLoop + ii + 5)
                                            ii += 1
                                        Else
                                            ' PACbytes is Nothing when the terminator comes at
                                            ' once, and PACBytesToUnicode turns that into an empty
                                            ' string.
                                            Subtitle &= PACBytesToUnicode(PACbytes)
                                            PACbytes = New Byte(0) {}
                                            ' Leaves cLoop one before the terminator: &H1F at 20,
                                            ' text at 25 to 27 and &HFE at 28 give cLoop 27, so
                                            ' the row marker is read next.
                                            cLoop += ii + 4
                                            Exit While
                                        End If
                                    Else
                                        Subtitle &= PACBytesToUnicode(PACbytes)
                                        PACbytes = New Byte(0) {}
                                        ' Moves cLoop to or past the last index so the For loop
                                        ' ends.
                                        cLoop += ii + 5
                                        Exit While
                                    End If
                                End While
                            Case Else
                        End Select
                    ' Plain bytes from here to the next &H1F or &HFE are transcoded as one run
                    ' with the current transcoder.
                    Case Else
                        Dim PACbytes As Byte()
                        Dim ii As Integer = 0
                        While True
                            If cLoop + ii < dataBytes.Length Then
                                Select Case dataBytes(cLoop + ii)
                                    Case &H1F, &HFE
                                        Subtitle &= PACBytesToUnicode(PACbytes)
                                        PACbytes = New Byte(0) {}
                                        ' ii - 1 puts cLoop just before the marker, so Next hands
                                        ' the marker to its own case.
                                        cLoop += ii - 1
                                        Exit While
                                End Select
                                ReDim Preserve PACbytes(ii)
                                PACbytes(ii) = dataBytes(cLoop + ii)
                                ii += 1
                            Else
                                Subtitle &= PACBytesToUnicode(PACbytes)
                                PACbytes = New Byte(0) {}
                                ' Reached at the end of the data; cLoop becomes the array length
                                ' and the For loop ends.
                                cLoop += ii
                                Exit While
                            End If
                        End While

                End Select

            Next cLoop
            ' Item(subCount + i) is the entry just added only when lstSubtitle was empty at the
            ' start of the call, since i stays 0 and subCount counts the records read by this
            ' call.
            Files.lstSubtitle.Add(New clsSubtitleTemplate)
            Files.lstSubtitle.Item(subCount + i).Number = psh.label
            Dim timeIn As String
            Dim timeOut As String
            ' &HFFFFS is the Int16 value -1; if either half of a time is -1, the time is left
            ' empty.
            If psh.inTime1 = &HFFFFS Or psh.inTime2 = &HFFFFS Then
                timeIn = ""
            Else
                ' Each half is padded to four digits: 1002 and 1530 give "10021530".
                timeIn = Format(psh.inTime1, "0000") & Format(psh.inTime2, "0000")
            End If
            If psh.outTime1 = &HFFFFS Or psh.outTime2 = &HFFFFS Then
                timeOut = ""
            Else
                timeOut = Format(psh.outTime1, "0000") & Format(psh.outTime2, "0000")
            End If
            Files.lstSubtitle.Item(subCount + i).TimeIn = timeIn
            Files.lstSubtitle.Item(subCount + i).TimeOut = timeOut
            Files.lstSubtitle.Item(subCount + i).Text = Subtitle
            ' hAlignment.Length is the number of rows found in the data.
            Files.lstSubtitle.Item(subCount + i).Row = GetRowCode(rowAlign, hAlignment.Length)
            ' Example: row 5 gives VAlign 1; a row outside 0 to 10 leaves VAlign at its default 0.
            Select Case Files.lstSubtitle(subCount + i).Row
                Case 0 To 2
                    Files.lstSubtitle(subCount + i).VAlign = 0
                Case 3 To 6
                    Files.lstSubtitle(subCount + i).VAlign = 1
                Case 7 To 10
                    Files.lstSubtitle(subCount + i).VAlign = 2
            End Select
            Files.lstSubtitle.Item(subCount + i).Outline = styleBytes(2)
            Files.lstSubtitle.Item(subCount + i).Comment = CAPSubtitle
            ' Only the first row's alignment is kept; it stays 0 when the data does not begin with
            ' a row marker.
            Files.lstSubtitle.Item(subCount + i).HAlign = hAlignment(0)
            subCount += 1
        Loop
        br.Close()
        Return True
    End Function
#End Region

#Region "Private routines"
    ''''return the string in the correct charset
    Private Function PACBytesToUnicode(ByVal src As Byte()) As String
        ' At most 255 characters come back per call; the whole output buffer is decoded, then cut
        ' to charsMade characters and stripped of null characters.
        Dim bytesEaten As Integer
        Dim charsMade As Integer
        Dim maxChars As Integer = 255
        Dim UnicodeString As String
        Dim CleanString As String
        Dim strLength As Integer
        Dim result As Integer

        If src Is Nothing OrElse src.Length = 0 Then
            Return ""
        End If
        ''''one size entry per output character
        Dim iArray As Byte() = New Byte(maxChars - 1) {}
        ''''output is UTF-16, two bytes per character
        Dim UniArray(maxChars * 2 - 1) As Byte
        strLength = src.Length
        ' Uses the module's transcoderHandle, so the charset is the one chosen by the most recent
        ' row marker.
        result = UniPACTranscodeFrom(uniPacHandle, transcoderHandle, src, _
               strLength, UniArray(0), maxChars, bytesEaten, charsMade, iArray)
        UnicodeString = Encoding.Unicode.GetString(UniArray)
        ' Example: charsMade 12 keeps the first 12 of the 255 decoded UTF-16 characters.
        CleanString = Replace(Left$(UnicodeString, charsMade), vbNullChar, "")
        Return CleanString
    End Function

    ''' <summary>
    ''' Declares a Byte() result but assigns none, so a call returns Nothing.
    ''' </summary>
    Private Function UnicodeToPACBytes(ByVal Unicode As String) As Byte()
        ''''not to be used for now
    End Function

    ''' <summary>
    ''' Example: &amp;H08 gives font 2 and &amp;H07 gives font 1.
    ''' </summary>
    Private Function GetFont(ByVal b As Byte) As Integer
        ''' if bit 4 = 0 then F1 else F2
        Dim bits As Byte() = ByteToBits(b)
        If bits(3) = 0 Then
            Return 1
        End If
        Return 2
    End Function

    ''' <summary>
    ''' If bit 0 is set the result is 0 whatever bit 1 is; bit 1 alone gives 2 and neither gives 1.
    ''' Example: &amp;H02 gives 2, &amp;H00 gives 1 and &amp;H03 gives 0.
    ''' </summary>
    Private Function GetRowAlignment(ByVal b As Byte) As Integer
        Dim bits As Byte() = ByteToBits(b)
        If bits(0) = 0 AndAlso bits(1) = 0 Then
            Return 1
        End If
        If bits(0) = 0 AndAlso bits(1) = 1 Then
            Return 2
        End If
        If bits(0) = 1 AndAlso bits(1) = 0 Then
            Return 0
        End If
        If bits(0) = 1 AndAlso bits(1) = 1 Then
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Index 0 is the least significant bit, and each masked value is normalised to 0 or 1, so
    ''' &amp;H0A gives 1 at indexes 1 and 3.
    ''' </summary>
    Private Function ByteToBits(ByVal ByteIn As Byte) As Byte()
        Dim bits As Byte() = New Byte(7) {}
        bits(0) = ByteIn And 1
        bits(1) = ByteIn And 2
        bits(2) = ByteIn And 4
        bits(3) = ByteIn And 8
        bits(4) = ByteIn And 16
        bits(5) = ByteIn And 32
        bits(6) = ByteIn And 64
        bits(7) = ByteIn And 128
        For i As Integer = 0 To 7
            If bits(i) > 0 Then
                bits(i) = 1
            End If
        Next i
        Return bits
    End Function

#End Region
End Module
