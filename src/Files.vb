''' <summary>
''' Loads subtitle files into the shared list lstSubtitle, one clsSubtitleTemplate per subtitle.
''' Spot files are a binary stream in which each fixed record is followed by its own text and
''' comment bytes, so reads must keep the file's order; GetSpotFileZDepths walks the same layout
''' into three arrays instead. EBU files are opened twice: once for the header's character-set code,
''' then as 128-byte blocks whose lines go through ParseEBU, which picks a character branch and, for
''' non-Latin sets, one of the four ANSI-to-Unicode lookup functions. SRT text is split into blocks
''' and PAC files go to clsPACReader.
''' </summary>
Module Files
    ' Defaults
    Public clsSubtitle As New clsSubtitleTemplate
    ''' <summary>
    ''' Shared output of the readers. OpenSpotFile and OpenEBUFile write entries by position using
    ''' their loop counter, so the list must exist and be empty before they run. OpenSRTFile always
    ''' writes to the last entry, so it appends to whatever is already there. The list is declared
    ''' without New, so it has to be assigned before any reader is called.
    ''' </summary>
    Public lstSubtitle As List(Of clsSubtitleTemplate)
    ''' <summary>
    ''' Header of the Spot file read last. OpenSpotFile and GetSpotFileZDepths both load into it,
    ''' and their loops and the ForcedAlign test read TotalSubtitles and Reserved from it after that
    ''' load.
    ''' </summary>
    Private SpotHeader As SPOTFILEHEADER
    ''' <summary>
    ''' Scratch record reused for every subtitle of a Spot file. Each FileGet overwrites it, so its
    ''' values are copied into the list or the arrays before the next record is read.
    ''' </summary>
    Private SpotFile As SPOTSUBTITLE

    ''' <summary>
    ''' Scratch record for the optional per-subtitle block that OpenSpotFile reads after all
    ''' subtitle records, when the header's Reserved field asks for it.
    ''' </summary>
    Private ExtraData As ExtraSpotData

    ''' <summary>
    ''' One block of an EBU file. Len sums 1 + 2 + 1 + 1 for the first four fields, eleven single
    ''' bytes and 112 for Title, which is 128. OpenEBUFile opens the file in Random mode with that
    ''' record length, so each FileGet returns exactly one block. The 1024-byte header is eight such
    ''' blocks, which is why the reader skips eight.
    ''' </summary>
    Private Structure EBU_FILE
        Public SGN As Byte
        ''' <summary>
        ''' Copied to the Number of the entry made for every block, so each surviving entry keeps
        ''' the value of its own block.
        ''' </summary>
        Public Num As Short
        Public EBN As Byte
        Public CS As Byte
        Public hIn As Byte
        ''' <summary>
        ''' A value of 255 makes OpenEBUFile leave TimeIn empty instead of formatting the four
        ''' in-cue bytes; mOut plays the same part for TimeOut.
        ''' </summary>
        Public mIn As Byte
        Public sIn As Byte
        Public fIn As Byte
        Public hOut As Byte
        Public mOut As Byte
        Public sOut As Byte
        Public fOut As Byte
        Public Row As Byte
        ''' <summary>
        ''' OpenEBUFile maps 0 and 1 to centre, 2 to right and 3 to left; any other value leaves
        ''' HAlign as the new entry had it.
        ''' </summary>
        Public Just As Byte
        ''' <summary>
        ''' On a block whose EBN is not 255, a value of 1 makes OpenEBUFile treat Title as the
        ''' comment for the next subtitle block.
        ''' </summary>
        Public Com As Byte

        ''' <summary>
        ''' Text bytes of the block. OpenEBUFile splits them into lines at &amp;H8A marks, and
        ''' ParseEBU drops every &amp;H8F byte, so those bytes add nothing to the subtitle text.
        ''' </summary>
        <VBFixedString(112)> Public Title As String
    End Structure

    ' The struct for the TCD file
    Public Structure TCDFILE
        'The Timecode for one subtitle, must be in the Hex format eg "3d,12,1d,08"
        <VBFixedString(11)> Public TC As String
        'Scene Change Flag: = 1 if a scene change occurs at this subtitle point
        Public SC As Boolean
        'Placeholder so we can tell Absolute-Miracle which of the 16 Scene Change Graphs is to be displayed in the Genlock Box
        Public SCGraphData As Integer

        ' Header Info: the following data is used to standardise the Genlock signal and maximize the amount of data in each VBI (Vertical Blanking Interval)
        Public Offset As Integer 'This is an offset that is used to reduce filesize by limiting the range of Time Code values to store/transmit
        Public OffsetMarker As Boolean 'This is a Header Info Flag to tell the playout whether to ADD or SUBTRACT OFFSET from the appropriate TCD entries
        ' - False = TCD entries are offset, so SUBTRACT the Offset, True = TCD entries are not offset, so ADD Offset

        Public PositionFlag As Boolean 'Position Flag would be used to determine screen position such as Left/Right, Bottom/Top
        ' - False = Picture mixed to left of screen, True = Picture mixed to right of screen

        ' Audio data as well, depending on users requirements
        Public AudioLeft As Short   'Audio Levels for left channel
        Public AudioRight As Short  ' Audio Levels for right channel

    End Structure

#Region "SPOT FORMAT"
    ''' <summary>
    ''' This is the header at the start of the Spot file, 
    ''' we really only care about the TotalSubtitles variable
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure SPOTFILEHEADER
        ''' <summary>
        ''' Both Spot readers accept a file only when this equals Len of the structure: five
        ''' Integers of 4 bytes, the Boolean counted as 2, two more Integers and the 128 reserved
        ''' characters, 158 in all.
        ''' </summary>
        Public HeaderLen As Integer       'Length of this header, Header shouldn't be longer than 32K
        Public VersionNumber As Integer   'Version number of this header structure
        Public FileCharSet As Integer     'Character set to use the default is Latin charset
        Public FileLanguage As Integer    'Language to use the default is English
        Public FrameRate As Integer       'Fixed to 25, can be changed to 24 for cinema work if required
        Public DropFrame As Boolean       'Is this a drop frame file
        ''' <summary>
        ''' Sets how many records both Spot readers loop over and, in GetSpotFileZDepths, the size
        ''' of the three arrays. A value of 0 gives no loop passes and empty arrays.
        ''' </summary>
        Public TotalSubtitles As Integer  'How many subtitles keyframes in this file
        Public LastEditedTitle As Integer 'Used when you come to edit the file to save you looking at the whole file
        ''' <summary>
        ''' OpenSpotFile reads the per-subtitle ExtraSpotData blocks only when the first 13
        ''' characters here are exactly "ForcedAlign=1".
        ''' </summary>
        <VBFixedString(128)> Public Reserved As String   'Keep some reserved space in here in case we need more data
    End Structure

    ' Structure to store one Subtitle element
    ''' <summary>
    ''' This structure holds one Subtitle element in the Spot file.
    ''' SubtitleLen and CommentsLen say how big the following subtitle
    ''' and comment fields in the file are (SubtitleLen=0 mean no following subtitle)
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure SPOTSUBTITLE
        ''' <summary>
        ''' Eight characters read as they stand. OpenSpotFile trims the surrounding spaces before
        ''' storing it as TimeIn, while GetSpotFileZDepths passes it untrimmed to
        ''' Utils.CalculateFrames.
        ''' </summary>
        <VBFixedString(8)> Public InCue As String ' Starting position of Subtitle in the form "20:13:40:20"
        <VBFixedString(8)> Public OutCue As String ' Ending position of Subtitle in the form "20:13:40:20"
        Public Align As Integer     ' Attributes
        Public Italics As Integer   'Italics: 1 = Italics on, 0 = Italics off
        Public Outline As Integer   'Outline: 1 = Outline box on, 0 = off
        ''' <summary>
        ''' OpenSpotFile copies this to the entry's Row and also picks VAlign from it: 0 to 2 top, 3
        ''' to 6 middle and 7 to 10 bottom. A value outside 0 to 10 leaves VAlign unchanged.
        ''' </summary>
        Public Row As Integer       'Row showing Top..centre..Bottom,  0 - 5 = top rows, 6 - 10 = bottom rows
        Public XOffset As Integer   'X Offset, not used so far
        ''' <summary>
        ''' Number of text bytes that follow this record in the file; CommentsLen counts the comment
        ''' bytes after those. The readers must consume both counts exactly, or the next record read
        ''' starts in the middle of text. A value of 0 means nothing follows.
        ''' </summary>
        Public SubtitleLen As Integer 'Length of subtitle text which will follow
        Public CommentsLen As Integer 'Length of comments which will follow the subtitle
        Public Colour As Double    'changed for ANSI spec
        'Raw Subtitle text data goes here - This is undeclared in this structure
        'Raw Comments data goes here - This is undeclared in this structure
    End Structure

    ''' <summary>
    ''' One of these follows the last subtitle for each subtitle, in the same order, when the
    ''' header's Reserved field starts with "ForcedAlign=1". Its size in the file grows with
    ''' MAX_LINES.
    ''' </summary>
    Public Structure ExtraSpotData
        ''' <summary>
        ''' Copied unchanged into the entry's ForcedAlign; being fixed-length, it is read as
        ''' MAX_LINES characters.
        ''' </summary>
        <VBFixedString(MAX_LINES)> Public ForcedAlign As String
        Public KaraokeData As Integer
        Public KaraokeGenTimeIn As Integer
        Public KaraokeGenTimeOut As Integer
        <VBFixedString(89)> Public Reserved As String
    End Structure

    ''' <summary>
    ''' This subroutine opens a SPOT format file (with all its keyframe subtitles)
    ''' and creates a linked list of Subtitles within the TCDEditor program
    ''' </summary>
    ''' <remarks></remarks>
    Public Function OpenSpotFile(ByVal filename As String) As Boolean
        ' Each FileGet into this Byte reads exactly one byte, which is how a text of a given
        ' length is pulled from the file.
        Dim NextChar As Byte                 'Next subtitle character to be read from the file
        Dim FileHandle As Integer            'The file handle returned by VB
        Dim SpotFileRec As SPOTFILEHEADER   'The file header record structure
        Dim SpotSubRec As SPOTSUBTITLE     'Region where we can access each Spot Subtitle structure
        Dim SpotExtraRec As ExtraSpotData

        ' Reads the header and checks its length. Then, for each of TotalSubtitles, it reads one
        ' SPOTSUBTITLE followed by its text and comment bytes and fills one entry; the optional
        ' ForcedAlign blocks come last. In Binary mode with no position given, every FileGet
        ' continues where the last one stopped, so the order of reads here must match the file
        ' layout exactly.
        FileHandle = FreeFile() 'get a valid file handle
        Try
            ' Any open failure, such as a missing file, returns False before anything is added to
            ' the list.
            FileOpen(FileHandle, filename, OpenMode.Binary)
        Catch ex As Exception
            Return False
        End Try

        'Load the file header with the general info
        With SpotFileRec
            ' Fills the module-level SpotHeader from the start of the file. GetSpotFileZDepths
            ' loads the same field, so whichever reader ran last leaves its header there.
            FileGet(FileHandle, SpotHeader)
        End With

        'Check this isn't a Spot 3 file here as the header will be different
        'This check may not be watertight but has worked up to now
        If SpotHeader.HeaderLen <> Len(SpotHeader) Then
            ' A length mismatch stops the read with a message box. The file is closed and Exit
            ' Function returns the Boolean default, False, with no entries added.
            MsgBox("This is not a valid Spot 4 file")
            'Close the file
            FileClose(FileHandle)
            Exit Function
        End If

        Dim strIgnore As String
        ' Text and comment buffers live outside the loop and are emptied after each record, so
        ' they must be reset before the next record's bytes arrive.
        Dim strText As String = ""
        Dim strComment As String = ""

        'Now loop for the amount of subtitles in the file and read their headers and Subtitle and Comments data in
        For loopchar = 0 To SpotHeader.TotalSubtitles - 1

            ' The new entry sits at index loopchar only if the list was empty at the start; every
            ' assignment below relies on that.
            lstSubtitle.Add(New clsSubtitleTemplate)

            'get the first subtitle
            With SpotFile
                ' Reads the next fixed record at the current position; on the first pass that is
                ' straight after the header.
                FileGet(FileHandle, SpotFile)
            End With
            strIgnore = SpotFile.InCue
            ' Trim drops spaces at both ends, so a cue padded to eight characters is stored
            ' without the padding.
            lstSubtitle(loopchar).TimeIn = Trim(strIgnore)

            strIgnore = SpotFile.OutCue
            lstSubtitle(loopchar).TimeOut = Trim(strIgnore)

            ' Read attributes
            lstSubtitle(loopchar).AllItalics = (SpotFile.Italics <> 0)
            ' Outline is copied as stored, while AllItalics above treats any non-zero Italics
            ' value as on, so a stored 2 counts the same as 1.
            lstSubtitle(loopchar).Outline = (SpotFile.Outline)

            lstSubtitle(loopchar).HAlign = SpotAlignToWinAlign(SpotFile.Align)
            lstSubtitle(loopchar).Row = SpotFile.Row
            ' Example: Row 8 falls in 7 To 10 and gives Bottom. Row 11 or a negative row matches
            ' no case, so VAlign keeps whatever the new entry started with, while Row above still
            ' stores the raw value.
            Select Case SpotFile.Row
                Case 0 To 2
                    lstSubtitle(loopchar).VAlign = SubtitleTextLocation.Top
                Case 3 To 6
                    lstSubtitle(loopchar).VAlign = SubtitleTextLocation.Middle
                Case 7 To 10
                    lstSubtitle(loopchar).VAlign = SubtitleTextLocation.Bottom
            End Select


            'Now read the subtitle and comments
            For loopinner = 1 To SpotFile.SubtitleLen
                ' One byte per FileGet, exactly SubtitleLen of them; reading fewer or more would
                ' shift every following record. A SubtitleLen of 0 skips the loop and leaves the
                ' text empty.
                FileGet(FileHandle, NextChar)   'Get the next character from the file
                ' Chr converts each byte through the system's ANSI code page, so bytes above 127
                ' come out as that code page's characters.
                strText = strText & Chr(NextChar) 'Add the next character to the Subtitle String
            Next

            ' Storr the Subtitle in the subtitle entry
            lstSubtitle(loopchar).Text = strText
            ' Cleared because the same string collects the next record's text; without this, the
            ' texts would run together.
            strText = ""

            'And similarly for the comments
            For loopinner = 1 To SpotFile.CommentsLen
                ' Comment bytes are always read, because they sit between this record's text and
                ' the next record and must be consumed to reach it.
                FileGet(FileHandle, NextChar)   'Get the next character from the file
                strComment = strComment & Chr(NextChar) 'Add the next character to the Comment String
            Next
            lstSubtitle(loopchar).Comment = strComment
            ' Reset so the next record's comment starts empty.
            strComment = ""
        Next

        ' Checked only after all records and their bytes have been read, because the extra blocks
        ' are stored behind them; by then the read position is already at the first extra block.
        If Left(SpotHeader.Reserved, 13) = "ForcedAlign=1" Then

            Try
                ' Second pass over the same count: block n belongs to list entry n, which again
                ' assumes the list started empty.
                For loopchar = 0 To SpotHeader.TotalSubtitles - 1
                    With ExtraData
                        ' If the file ends early or a read fails, the Catch ends the whole pass
                        ' silently. Entries before the failure keep their ForcedAlign, the rest
                        ' keep their defaults, and the function still returns True.
                        FileGet(FileHandle, ExtraData)
                    End With
                    lstSubtitle(loopchar).ForcedAlign = ExtraData.ForcedAlign

                Next
            Catch ex As Exception
                'skip
            End Try

        End If

        'All done! Close the file and return the Struct with all the Subtitle data in
        FileClose(FileHandle) 'close it.

        ' True means the header matched and every subtitle record was read; the ForcedAlign pass
        ' cannot change this result.
        Return True
    End Function

#End Region
    ''' <summary>
    ''' Gets just the Z Depths from the Spot file (including in sequence or out of sequence)
    ''' in three arrays
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <param name="RangeIn"></param>
    ''' <param name="RangeOut"></param>
    ''' <param name="RangeOffset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpotFileZDepths(ByVal filename As String, ByRef RangeIn() As Integer, ByRef RangeOut() As Integer, ByRef RangeOffset() As Single) As Boolean
        Dim NextChar As Byte                 'Next subtitle character to be read from the file
        Dim FileHandle As Integer            'The file handle returned by VB
        Dim SpotFileRec As SPOTFILEHEADER   'The file header record structure
        Dim SpotSubRec As SPOTSUBTITLE     'Region where we can access each Spot Subtitle structure

        ' Walks a Spot file with the same layout as OpenSpotFile but adds nothing to the list. It
        ' fills RangeIn and RangeOut with the frame counts of each record's cues, and RangeOffset
        ' with the record's text taken as a number, index n for record n. The arrays are replaced
        ' by ReDim, so anything the caller passed in is discarded.
        FileHandle = FreeFile() 'get a valid file handle
        Try
            FileOpen(FileHandle, filename, OpenMode.Binary)
        Catch ex As Exception
            Return False
        End Try

        'Load the file header with the general info
        With SpotFileRec
            ' Overwrites the shared SpotHeader. A later OpenSpotFile reloads it, so neither reader
            ' depends on the other's header.
            FileGet(FileHandle, SpotHeader)
        End With

        'Check this isn't a Spot 3 file here as the header will be different
        'This check may not be watertight but has worked up to now
        If SpotHeader.HeaderLen <> Len(SpotHeader) Then
            ' Same length test and exit as OpenSpotFile: message, close, default False. The arrays
            ' keep whatever the caller passed, because ReDim has not run yet.
            MsgBox("This is not a valid Spot file")
            'Close the file
            FileClose(FileHandle)
            Exit Function
        End If

        ' Sized from the header so index loopchar is valid for every record. With TotalSubtitles
        ' 0, the upper bound is -1 and each array is empty.
        ReDim RangeIn(SpotHeader.TotalSubtitles - 1)
        ReDim RangeOut(SpotHeader.TotalSubtitles - 1)
        ReDim RangeOffset(SpotHeader.TotalSubtitles - 1)

        ' Same buffers as in OpenSpotFile, emptied after each record so texts do not run together.
        Dim strText As String = ""
        Dim strComment As String = ""

        'Now loop for the amount of subtitles in the file and read their headers and Subtitle and Comments data in
        For loopchar = 0 To SpotHeader.TotalSubtitles - 1

            'get the first subtitle
            With SpotFile
                ' The read position moves through record, text bytes and comment bytes in turn,
                ' exactly as in OpenSpotFile.
                FileGet(FileHandle, SpotFile)
            End With
            ' Utils.CalculateFrames turns each cue string into a frame count, which is what
            ' RangeIn and RangeOut hold.
            RangeIn(loopchar) = Utils.CalculateFrames(SpotFile.InCue)
            RangeOut(loopchar) = Utils.CalculateFrames(SpotFile.OutCue)

            'Now read the subtitle and comments
            For loopinner = 1 To SpotFile.SubtitleLen
                ' The collected text is stored in RangeOffset, whose element type is Single, so VB
                ' converts the text on assignment; each record's text therefore has to read as a
                ' number for this call to finish.
                FileGet(FileHandle, NextChar)   'Get the next character from the file
                strText = strText & Chr(NextChar) 'Add the next character to the Subtitle String
            Next

            ' Storr the Subtitle in the subtitle entry
            RangeOffset(loopchar) = strText
            strText = ""

            'And similarly for the comments
            For loopinner = 1 To SpotFile.CommentsLen
                ' Comment bytes are read only to move past them, and the buffer is discarded
                ' straight after.
                FileGet(FileHandle, NextChar)   'Get the next character from the file
                strComment = strComment & Chr(NextChar) 'Add the next character to the Comment String
            Next
            strComment = ""
        Next

        'All done! Close the file and return the Struct with all the Subtitle data in
        FileClose(FileHandle) 'close it.

        Return True
    End Function

    ''' <summary>
    ''' Asks for the two font languages of a PAC file and, when they are confirmed, hands the file
    ''' to clsPACReader; the result is then whatever ReadPACFile returns. userCancel is set to True
    ''' only when the dialog is not confirmed and is never reset to False here, so the caller must
    ''' clear it before the call.
    ''' </summary>
    Public Function OpenPACFile(ByVal filename As String, ByRef userCancel As Boolean) As Boolean
        Dim fontLang1 As String
        Dim fontLang2 As String

        ' Any result other than OK, including closing the window, is handled as a cancel.
        If frmGetPACFontLanguages.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Both labels are read before Dispose, because the next reference to the form's
            ' default instance gets a fresh form.
            fontLang1 = frmGetPACFontLanguages.labelFontOne.Text
            fontLang2 = frmGetPACFontLanguages.labelFontTwo.Text

            ' Clean up the dialog and show it again later
            frmGetPACFontLanguages.Dispose()

            ' Init the DLL
            clsPACReader.OpenUniPAC()

            ' Do the fun stuff
            Return clsPACReader.ReadPACFile(filename, fontLang1, fontLang2)

        End If

        ' Clean up the dialog and show it again later
        frmGetPACFontLanguages.Dispose()

        ' If they hit cancel do not show the file-not-found message.
        userCancel = True

        ' Returning False with userCancel set lets the caller tell a cancel apart from a failed
        ' read.
        Return False

    End Function
    ''' <summary>
    ''' Reads an EBU file with two opens. GetEBUHeader first takes the character-set code from the
    ''' 1024-byte header; then the file is reopened in 128-byte records, the header records are
    ''' skipped, and each following block gets a list entry. Text blocks are decoded line by line
    ''' with ParseEBU, while comment and continuation blocks are held over and attached to the next
    ''' block whose EBN is 255.
    ''' </summary>
    Public Function OpenEBUFile(ByVal FileName As String) As Boolean
        Dim FileHandle As Integer
        Dim EBUFileRec As EBU_FILE
        ' Carries Title text from blocks that are neither subtitle nor comment over to the next
        ' EBN 255 block, where it is placed in front of that block's own Title.
        Dim NextLine As String = ""
        Dim EBUITALS As Boolean
        Dim NumEBUBlocks As Integer
        Dim loopInner As Integer
        Dim TIMEIN As String
        Dim TIMEOUT As String
        ' Filled by Utils.ParseString with the lines of one subtitle; entries from index 1 up to
        ' the returned count are read.
        Dim Subtitle(0) As String
        Dim SUBS As String = ""
        Dim NumSUBSLines As Integer
        ' Holds the decoded comment until the next EBN 255 block takes it.
        Dim Comment As String = ""
        Dim CommentSUBS As String
        Dim SubtitleCharset As String

        ' Must run before any text is decoded, because ParseEBU chooses its character branch from
        ' SubtitleCharset. GetEBUHeader closes its own handle before the second FileOpen below.
        Call GetEBUHeader(FileName, SubtitleCharset)

        FileHandle = FreeFile()

        Try
            ' Random mode with a record length of Len(EBUFileRec), which is 128, so FileGet
            ' without a record number returns consecutive blocks.
            FileOpen(FileHandle, FileName, OpenMode.Random, , , Len(EBUFileRec))
        Catch ex As Exception
            Return False
        End Try

        ' Block count including the header. A file of 1024 + 3 × 128 = 1408 bytes gives 11, and
        ' the loop below runs 0 To 2 for the three blocks after the header. CInt rounds a size
        ' that is not a multiple of 128 to a whole number of blocks.
        NumEBUBlocks = CInt(FileLen(FileName) / Len(EBUFileRec))

        ' Skip the 8 header blocks of the EBU
        For loopchar = 1 To 8
            ' Eight reads of 128 bytes move past the 1024 header bytes already parsed by
            ' GetEBUHeader.
            FileGet(FileHandle, EBUFileRec)
        Next

        ' Number of subfile blocks
        For loopchar = 0 To NumEBUBlocks - 9
            'get the first subtitle
            FileGet(FileHandle, EBUFileRec)

            ' An entry is added for every text block, so the list index stays equal to the block
            ' index while the blocks are read. Only blocks with EBN 255 receive cues, text and
            ' alignment; the entries of the others are removed after the loop.
            lstSubtitle.Add(New clsSubtitleTemplate)
            ' Set for every block, including those removed later, so each surviving entry carries
            ' the Num of its own block.
            lstSubtitle(loopchar).Number = EBUFileRec.Num

            ' Convert cumulative subtitle status
            Select Case EBUFileRec.Com
                Case &H1
                    EBUITALS = True
                Case &H0
                    EBUITALS = False
            End Select

            ' Only blocks with EBN 255 produce a subtitle. Text held in NextLine from earlier
            ' continuation blocks is joined in front of this block's Title before decoding.
            If EBUFileRec.EBN = 255 Then
                ' Convert In point of current subtitle
                ' Check if the subtitle is valid first:
                If EBUFileRec.mIn <> 255 Then
                    ' Each byte becomes two digits, and the four are joined without separators:
                    ' hours 10, minutes 2, seconds 30 and frames 5 give "10023005".
                    TIMEIN = Format(EBUFileRec.hIn, "00") & Format(EBUFileRec.mIn, "00") & Format(EBUFileRec.sIn, "00") & Format(EBUFileRec.fIn, "00")
                Else
                    ' Only mIn is tested for 255; the other three bytes are not checked before
                    ' formatting.
                    TIMEIN = ""
                End If

                ' Convert Out point of current subtitle
                ' Check if the subtitle is valid first:
                If EBUFileRec.mOut <> 255 Then
                    TIMEOUT = Format(EBUFileRec.hOut, "00") & Format(EBUFileRec.mOut, "00") & Format(EBUFileRec.sOut, "00") & Format(EBUFileRec.fOut, "00")
                Else
                    TIMEOUT = ""
                End If

                ' Assign In and Out cues
                lstSubtitle(loopchar).TimeIn = TIMEIN
                ' Both cues are assigned even when empty, so an entry with mIn 255 has TimeIn ""
                ' rather than Nothing.
                lstSubtitle(loopchar).TimeOut = TIMEOUT

                ' This is aligin, not position
                Select Case EBUFileRec.Just

                        ' Set Justification
                    Case &H0, &H1
                        ' Both 0 and 1 give centre alignment; values above 3 match no case and
                        ' leave HAlign at the entry's default.
                        lstSubtitle(loopchar).HAlign = SpotAlignToWinAlign(SpotAlign.Centre)
                    Case &H2
                        lstSubtitle(loopchar).HAlign = SpotAlignToWinAlign(SpotAlign.Right)
                    Case &H3
                        lstSubtitle(loopchar).HAlign = SpotAlignToWinAlign(SpotAlign.Left)

                End Select

                ' Now accumulate the subtitle text
                SUBS = NextLine & EBUFileRec.Title
                ' Remove NSC marks from the Subtitle
                SUBS = Replace(SUBS, Chr(&H8A) & Chr(&H8A), Chr(&H8A))

                ' Before the split, each doubled &H8A is reduced to one, so two marks give one
                ' line break instead of an empty line. Replace works left to right without
                ' overlap, so three marks in a row become two, not one.
                NumSUBSLines = Utils.ParseString(Subtitle, SUBS, Chr(&H8A))
                CommentSUBS = ""
                For loopInner = 1 To NumSUBSLines
                    ' Each line is trimmed, decoded with the header's character set and joined
                    ' with vbCrLf, with no break after the last: lines "ab" and "cd" give "ab" &
                    ' vbCrLf & "cd".
                    CommentSUBS += ParseEBU(Trim(Subtitle(loopInner)), SubtitleCharset) & IIf(loopInner = NumSUBSLines, "", vbCrLf)
                Next
                Console.WriteLine("Row: " & EBUFileRec.Row)

                SUBS = CommentSUBS

                ' Strip it down into lines to allow for the removal of NSC's and to allow italics.
                ' Store the Subtitle in the subtitle entry
                lstSubtitle(loopchar).Text = SUBS
                ' Clear it just in case there is an empty line somewhere
                NextLine = ""

                ' The comment comes from the last comment block seen since the previous subtitle;
                ' earlier ones were overwritten. It is cleared after use, so it is not attached
                ' twice.
                lstSubtitle(loopchar).Comment = Comment

                ' Clear out the pieces
                SUBS = ""
                ' A comment block after the last subtitle block is kept here but never attached to
                ' any entry.
                Comment = ""
            ElseIf EBUFileRec.EBN = 254 Or EBUFileRec.Com = 1 Then
                ' Store the comment block for the next subtitle
                Comment = ParseEBU(EBUFileRec.Title, SubtitleCharset)
            Else
                ' Store it for the next line which still has a valid subfile
                NextLine &= EBUFileRec.Title
            End If
        Next
        ' Drops the entries of blocks that were not EBN 255, whose Text was never assigned. Every
        ' EBN 255 block was given a String, even an empty one, so empty subtitles stay in the list
        ' and keep their Number.
        lstSubtitle.RemoveAll(Function(entry) entry.Text Is Nothing)

        FileClose(FileHandle)

        ' True once every block has been read; the decoded text itself is not checked.
        Return True
    End Function


    ''' <summary>
    ''' Opens the file on its own handle, reads the first 1024 bytes as one EBU_FILE_HEADER record,
    ''' returns the two-character CCT field through subtitleCharset and closes the file again.
    ''' </summary>
    Private Sub GetEBUHeader(ByVal Filename As String, ByRef subtitleCharset As String)
        Dim FileHandle As Integer = FreeFile()
        Dim EBUFileHeader As EBU_FILE_HEADER
        ' One record of the header's own 1024 bytes; the default record of 128 is too short.
        FileOpen(FileHandle, Filename, OpenMode.Random, , , Len(EBUFileHeader))
        Try
            ' Reads the first record, the start of the file. The Finally closes the handle even
            ' when this read fails, and the failure still reaches the caller.
            FileGet(FileHandle, EBUFileHeader)
        Finally
            FileClose(FileHandle)
        End Try
        ' Copied after the file is closed. The header structure is local, so only this field
        ' leaves the method.
        subtitleCharset = EBUFileHeader.CCT
    End Sub

    ''' <summary>
    ''' Laid out so Len totals 1024: 3 + 8 + 1 + 2 + 2 + 6 × 32 + 16 + 6 + 6 + 2 + 5 + 5 + 3 + 2 + 2
    ''' + 1 + 8 + 8 + 1 + 1 + 3 + 3 × 32 + 75 + 576. That record length lets one Random-mode FileGet
    ''' read the whole header.
    ''' </summary>
    Private Structure EBU_FILE_HEADER
        <VBFixedString(3)> Public CPN As String
        <VBFixedString(8)> Public DFC As String
        Public DSC As Byte
        ''' <summary>
        ''' ParseEBU passes this through Val: "00" gives 0 and the Latin accent branch, "01"
        ''' Cyrillic, "02" Arabic, "03" Greek and "04" Hebrew.
        ''' </summary>
        <VBFixedString(2)> Public CCT As String
        <VBFixedString(2)> Public lC As String
        <VBFixedString(32)> Public opt As String
        <VBFixedString(32)> Public OET As String
        <VBFixedString(32)> Public TPT As String
        <VBFixedString(32)> Public TET As String
        <VBFixedString(32)> Public tn As String
        <VBFixedString(32)> Public TCD As String
        <VBFixedString(16)> Public SLR As String
        <VBFixedString(6)> Public cd As String
        <VBFixedString(6)> Public RD As String
        <VBFixedString(2)> Public RN As String
        <VBFixedString(5)> Public TNB As String
        <VBFixedString(5)> Public TNS As String
        <VBFixedString(3)> Public TNG As String
        <VBFixedString(2)> Public MNC As String
        <VBFixedString(2)> Public MNR As String
        <VBFixedString(1)> Public TCS As String
        <VBFixedString(8)> Public TCP As String
        <VBFixedString(8)> Public TCF As String
        Public TND As Byte
        Public DSN As Byte
        <VBFixedString(3)> Public CO As String
        <VBFixedString(32)> Public PUB As String
        <VBFixedString(32)> Public EN As String
        <VBFixedString(32)> Public ECD As String
        <VBFixedString(75)> Public SPARE As String
        <VBFixedString(576)> Public UDA As String
    End Structure

    ''' <summary>
    ''' Turns one line of EBU text into display text, character by character, using subtitleCharset
    ''' for characters from 160 to 255. Several cases also read the next character and then move
    ''' loopChar past it. Control codes become markers, a line break or nothing, and other
    ''' characters outside 160 to 255 pass through unchanged.
    ''' </summary>
    Public Function ParseEBU(ByVal subtitleText As String, ByVal subtitleCharset As String) As String
        Dim efBack As String
        Dim efFront As String
        ' The end value is taken once from Len, and loopChar may be raised inside the body: a
        ' branch that combines two characters adds 1, so the For's own step then lands after the
        ' second one.
        For loopChar = 1 To Len(subtitleText)
            Dim currentCharacter As String
            currentCharacter = Mid(subtitleText, loopChar, 1)
            ' Characters 160 to 255 go to the character-set branches first, so the cases further
            ' down only see the other values.
            Select Case Asc(currentCharacter)
                Case 160 To 255
                    ' When Val of the code is none of 0 to 4, no branch assigns efFront, it stays
                    ' empty, and the character is dropped.
                    Select Case Val(subtitleCharset)
                        Case 0
                            Select Case currentCharacter
                                ' Latin branch: single characters map directly, and &HC1 to &HCF
                                ' are accent prefixes combined with the letter that follows. A
                                ' byte in this range with no case, such as &HA6 or &HC0, produces
                                ' nothing.
                                Case Chr(&HA0)
                                    efFront = " "
                                Case Chr(&HA1)
                                    efFront = "¡"
                                Case Chr(&HA2)
                                    efFront = "¢"
                                Case Chr(&HA3)
                                    efFront = "£"
                                Case Chr(&HA4)
                                    efFront = "$"
                                Case Chr(&HA5)
                                    efFront = "¥"
                                Case Chr(&HA7)
                                    efFront = "§"
                                Case Chr(&HA9)
                                    efFront = "‘"
                                Case Chr(&HAA)
                                    efFront = ChrW(&H201C)
                                Case Chr(&HAB)
                                    efFront = "«"
                                Case Chr(&HAC), Chr(&HAD), Chr(&HAE), Chr(&HAF)
                                    efFront = ""
                                Case Chr(&HB0)
                                    efFront = "°"
                                Case Chr(&HB1)
                                    efFront = "±"
                                Case Chr(&HB2)
                                    efFront = "²"
                                Case Chr(&HB3)
                                    efFront = "³"
                                Case Chr(&HB4)
                                    efFront = "×"
                                Case Chr(&HB5)
                                    efFront = "µ"
                                Case Chr(&HB6)
                                    efFront = "¶"
                                Case Chr(&HB7)
                                    efFront = "•"
                                Case Chr(&HB8)
                                    efFront = "÷"
                                Case Chr(&HB9)
                                    efFront = "’"
                                Case Chr(&HBA)
                                    efFront = ChrW(&H201D)
                                Case Chr(&HBB)
                                    efFront = "»"
                                Case Chr(&HBC)
                                    efFront = "¼"
                                Case Chr(&HBD)
                                    efFront = "½"
                                Case Chr(&HBE)
                                    efFront = "¾"
                                Case Chr(&HBF)
                                    efFront = "¿"
                                Case Chr(&HD0)
                                    efFront = "—"
                                Case Chr(&HD1)
                                    efFront = "¹"
                                Case Chr(&HD2)
                                    efFront = "®"
                                Case Chr(&HD3)
                                    efFront = "©"
                                Case Chr(&HD4)
                                    efFront = "™"
                                Case Chr(&HD5)
                                    efFront = "♪"
                                Case Chr(&HD6)
                                    efFront = "¬"
                                Case Chr(&HD7)
                                    efFront = "¦"
                                Case Chr(&HE0)
                                    efFront = "Ω"
                                Case Chr(&HE1)
                                    efFront = "Æ"
                                Case Chr(&HE2)
                                    efFront = "Ð"
                                Case Chr(&HE3)
                                    efFront = "ạ"
                                Case Chr(&HE4)
                                    efFront = "Ħ"
                                Case Chr(&HE6)
                                    efFront = "Ĳ"
                                Case Chr(&HE7)
                                    efFront = "Ŀ"
                                Case Chr(&HE8)
                                    efFront = "Ł"
                                Case Chr(&HE9)
                                    efFront = "Ø"
                                Case Chr(&HEA)
                                    efFront = "Œ"
                                Case Chr(&HEB)
                                    efFront = "ọ"
                                Case Chr(&HEC)
                                    efFront = "Þ"
                                Case Chr(&HED)
                                    efFront = "Ŧ"
                                Case Chr(&HEE)
                                    efFront = "Ņ"
                                Case Chr(&HEF)
                                    efFront = "ŉ"
                                Case Chr(&HF0)
                                    efFront = "ĸ"
                                Case Chr(&HF1)
                                    efFront = "æ"
                                Case Chr(&HF2)
                                    efFront = "đ"
                                Case Chr(&HF3)
                                    efFront = "ð"
                                Case Chr(&HF4)
                                    efFront = "ħ"
                                Case Chr(&HF5)
                                    efFront = "ı"
                                Case Chr(&HF6)
                                    efFront = "ĳ"
                                Case Chr(&HF7)
                                    efFront = "ŀ"
                                Case Chr(&HF8)
                                    efFront = "ł"
                                Case Chr(&HF9)
                                    efFront = "ø"
                                Case Chr(&HFA)
                                    efFront = "œ"
                                Case Chr(&HFB)
                                    efFront = "ß"
                                Case Chr(&HFC)
                                    efFront = "þ"
                                Case Chr(&HFD)
                                    efFront = "ŧ"
                                Case Chr(&HFE)
                                    efFront = "ŋ"
                                ' Prefix followed by a letter: with "e" next, the pair gives "è"
                                ' and loopChar is raised by 1 so the "e" is not output again. An
                                ' unmatched next character gives the plain mark instead, and the
                                ' -1 in Case Else cancels the +1 below, so that character is
                                ' decoded on its own pass.
                                Case Chr(&HC1)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "à"
                                        Case "e"
                                            efFront = "è"
                                        Case "i"
                                            efFront = "ì"
                                        Case "o"
                                            efFront = "ò"
                                        Case "u"
                                            efFront = "ù"
                                        Case "A"
                                            efFront = "À"
                                        Case "E"
                                            efFront = "È"
                                        Case "I"
                                            efFront = "Ì"
                                        Case "O"
                                            efFront = "Ò"
                                        Case "U"
                                            efFront = "Ù"
                                        Case Else
                                            efFront = "`"
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC2)
                                    ' At the end of the line, Mid returns an empty string, which
                                    ' matches no letter; a trailing prefix therefore becomes the
                                    ' plain mark and nothing is skipped.
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "á"
                                        Case "e"
                                            efFront = "é"
                                        Case "i"
                                            efFront = "í"
                                        Case "o"
                                            efFront = "ó"
                                        Case "u"
                                            efFront = "ú"
                                        Case "c"
                                            efFront = "ć"
                                        Case "l"
                                            efFront = "ĺ"
                                        Case "n"
                                            efFront = "ń"
                                        Case "r"
                                            efFront = "ŕ"
                                        Case "s"
                                            efFront = "ś"
                                        Case "y"
                                            efFront = "ý"
                                        Case "z"
                                            efFront = "ź"
                                        Case "A"
                                            efFront = "Á"
                                        Case "E"
                                            efFront = "É"
                                        Case "I"
                                            efFront = "Í"
                                        Case "O"
                                            efFront = "Ó"
                                        Case "U"
                                            efFront = "Ú"
                                        Case "C"
                                            efFront = "Ć"
                                        Case "L"
                                            efFront = "Ĺ"
                                        Case "N"
                                            efFront = "Ń"
                                        Case "R"
                                            efFront = "Ŕ"
                                        Case "S"
                                            efFront = "Ś"
                                        Case "Y"
                                            efFront = "Ý"
                                        Case "Z"
                                            efFront = "Ź"

                                        Case Else
                                            efFront = "´"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC3)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "â"
                                        Case "e"
                                            efFront = "ê"
                                        Case "i"
                                            efFront = "î"
                                        Case "o"
                                            efFront = "ô"
                                        Case "u"
                                            efFront = "û"
                                        Case "A"
                                            efFront = "Â"
                                        Case "E"
                                            efFront = "Ê"
                                        Case "I"
                                            efFront = "Î"
                                        Case "O"
                                            efFront = "Ô"
                                        Case "U"
                                            efFront = "Û"
                                        Case Else
                                            efFront = "ˆ"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC4)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "ã"
                                        Case "o"
                                            efFront = "õ"
                                        Case "n"
                                            efFront = "ñ"
                                        Case "A"
                                            efFront = "Ã"
                                        Case "O"
                                            efFront = "Õ"
                                        Case "N"
                                            efFront = "Ñ"
                                        Case Else
                                            efFront = "~"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC5)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "A"
                                            efFront = "Ā"
                                        Case "E"
                                            efFront = "Ē"
                                        Case "I"
                                            efFront = "Ī"
                                        Case "O"
                                            efFront = "Ō"
                                        Case "U"
                                            efFront = "Ū"
                                        Case "a"
                                            efFront = "ā"
                                        Case "e"
                                            efFront = "ē"
                                        Case "i"
                                            efFront = "ī"
                                        Case "o"
                                            efFront = "ō"
                                        Case "u"
                                            efFront = "ū"
                                        Case Else
                                            efFront = "¯"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC6)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "ă"
                                        Case "A"
                                            efFront = "Ă"
                                        Case "E"
                                            efFront = "Ĕ"
                                        Case "e"
                                            efFront = "ĕ"
                                        Case "G"
                                            efFront = "Ğ"
                                        Case "g"
                                            efFront = "ğ"
                                        Case "I"
                                            efFront = "Ĭ"
                                        Case "i"
                                            efFront = "ĭ"
                                        Case "O"
                                            efFront = "Ŏ"
                                        Case "o"
                                            efFront = "ŏ"
                                        Case "U"
                                            efFront = "Ŭ"
                                        Case "u"
                                            efFront = "ŭ"
                                        Case Else
                                            efFront = "˘"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC7)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "E"
                                            efFront = "Ė"
                                        Case "e"
                                            efFront = "ė"
                                        Case "C"
                                            efFront = "Ċ"
                                        Case "c"
                                            efFront = "ċ"
                                        Case "G"
                                            efFront = "Ġ"
                                        Case "g"
                                            efFront = "ġ"
                                        Case "I"
                                            efFront = "İ"
                                        Case "i"
                                            efFront = "ı"
                                        Case "z"
                                            efFront = "ż"
                                        Case "Z"
                                            efFront = "Ż"
                                        Case Else
                                            efFront = "˙"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HC8)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "ä"
                                        Case "e"
                                            efFront = "ë"
                                        Case "i"
                                            efFront = "ï"
                                        Case "o"
                                            efFront = "ö"
                                        Case "u"
                                            efFront = "ü"
                                        Case "y"
                                            efFront = "ÿ"

                                        Case "A"
                                            efFront = "Ä"
                                        Case "E"
                                            efFront = "Ë"
                                        Case "I"
                                            efFront = "Ï"
                                        Case "O"
                                            efFront = "Ö"
                                        Case "U"
                                            efFront = "Ü"
                                        Case "Y"
                                            efFront = "Ÿ"
                                        Case Else
                                            ' The standalone mark here is built with Chr, so the
                                            ' character it gives depends on the system's ANSI code
                                            ' page; the same holds for the Chr results in the &HCB
                                            ' branch.
                                            efFront = Chr(&HA8)
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HCA)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "a"
                                            efFront = "å"
                                        Case "A"
                                            efFront = "Å"

                                        Case "u"
                                            efFront = "ů"
                                        Case "U"
                                            efFront = "Ů"
                                        Case Else
                                            efFront = "˚"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                ' Apart from c and C, the results in this branch are built with
                                ' ChrW from fixed code points, so they do not depend on the code
                                ' page.
                                Case Chr(&HCB)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "c"
                                            efFront = Chr(&HE7)
                                        Case "C"
                                            efFront = Chr(&HC7)
                                        Case "s"
                                            efFront = ChrW(&H15F)
                                        Case "S"
                                            efFront = ChrW(&H15E)
                                        Case "t"
                                            efFront = ChrW(&H163)
                                        Case "T"
                                            efFront = ChrW(&H162)
                                        Case "R"
                                            efFront = ChrW(&H156)
                                        Case "r"
                                            efFront = ChrW(&H157)

                                            '****missing from IBM

                                        Case "G"
                                            efFront = ChrW(&H122)
                                        Case "g"
                                            efFront = ChrW(&H123)
                                        Case "K"
                                            efFront = ChrW(&H136)
                                        Case "k"
                                            efFront = ChrW(&H137)
                                        Case "L"
                                            efFront = ChrW(&H13B)
                                        Case "l"
                                            efFront = ChrW(&H13C)
                                        Case "N"
                                            efFront = ChrW(&H145)
                                        Case "n"
                                            efFront = ChrW(&H146)
                                        Case Else
                                            efFront = Chr(&HB8)
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                ' No lookahead here: &HCC always gives one underscore and the next
                                ' character is left for its own pass.
                                Case Chr(&HCC)
                                    efFront = "_"
                                Case Chr(&HCD)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "o"
                                            efFront = "ő"
                                        Case "O"
                                            efFront = "Ő"
                                        Case "u"
                                            efFront = "ű"
                                        Case "U"
                                            efFront = "Ű"

                                        Case Else
                                            efFront = "˝"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HCE)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "A"
                                            efFront = "Ą"
                                        Case "a"
                                            efFront = "ą"
                                        Case "E"
                                            efFront = "Ę"
                                        Case "e"
                                            efFront = "ę"
                                        Case "I"
                                            efFront = "Į"
                                        Case "i"
                                            efFront = "į"
                                        Case "U"
                                            efFront = "Ų"
                                        Case "u"
                                            efFront = "ų"
                                        Case Else
                                            efFront = "˛"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                Case Chr(&HCF)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case "c"
                                            efFront = "č"
                                        Case "C"
                                            efFront = "Č"
                                        Case "d"
                                            efFront = "ď"
                                        Case "D"
                                            efFront = "Ď"
                                        Case "e"
                                            efFront = "ě"
                                        Case "E"
                                            efFront = "Ě"
                                        Case "l"
                                            efFront = "ľ"
                                        Case "L"
                                            efFront = "Ľ"
                                        Case "n"
                                            efFront = "ň"
                                        Case "N"
                                            efFront = "Ň"

                                        Case "r"
                                            efFront = "ř"
                                        Case "R"
                                            efFront = "Ř"
                                        Case "s"
                                            efFront = "š"
                                        Case "S"
                                            efFront = "Š"
                                        Case "t"
                                            efFront = "ť"
                                        Case "T"
                                            efFront = "Ť"
                                        Case "z"
                                            efFront = "ž"
                                        Case "Z"
                                            efFront = "Ž"

                                        Case Else
                                            efFront = "ˇ"
                                            ' Don't swollow the next character
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                            End Select
                        ' Greek branch: most characters go through ANSIGreekToUnicode with their
                        ' own value, a few are first swapped to another table index, and &HB4 and
                        ' &HA8 combine with the following character like the Latin accent
                        ' prefixes.
                        Case 3
                            Select Case currentCharacter
                                Case Chr(&HA0)
                                    efFront = " "
                                ' Swapped before the lookup: &HB5 is looked up as &HA1 and gives
                                ' &H385, while &HA1 below is looked up as &H91 and gives &H2018.
                                Case Chr(&HB5)
                                    efFront = ChrW(ANSIGreekToUnicode(&HA1))
                                Case Chr(&HB6)
                                    efFront = ChrW(ANSIGreekToUnicode(&HA2))
                                Case Chr(&HA1)
                                    efFront = ChrW(ANSIGreekToUnicode(&H91))
                                Case Chr(&HA2)
                                    efFront = ChrW(ANSIGreekToUnicode(&H92))
                                Case Chr(&HA3)
                                    efFront = ChrW(ANSIGreekToUnicode(&HA3))
                                Case Chr(&HA6)
                                    efFront = ChrW(ANSIGreekToUnicode(&HA6))
                                Case "'", Chr(&HB4)
                                    ' &HB4 followed by a listed byte yields one character, and the
                                    ' +1 below skips that byte: &HB4 then &HC1 is looked up as
                                    ' &HA2 and gives &H386; &HB4 then &HC5 is looked up as &HB8
                                    ' and gives &H388.
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case Chr(&HC1)
                                            efFront = ChrW(ANSIGreekToUnicode(&HA2))
                                        Case Chr(&HC5)
                                            efFront = ChrW(ANSIGreekToUnicode(&HB8))
                                        Case Chr(&HC7)
                                            efFront = ChrW(ANSIGreekToUnicode(&HB9))
                                        Case Chr(&HC9)
                                            efFront = ChrW(ANSIGreekToUnicode(&HBA))
                                        Case Chr(&HCF)
                                            efFront = ChrW(ANSIGreekToUnicode(&HBC))
                                        Case Chr(&HD5)
                                            efFront = ChrW(ANSIGreekToUnicode(&HBE))
                                        Case Chr(&HD9)
                                            efFront = ChrW(ANSIGreekToUnicode(&HBF))

                                        Case Chr(&HDC)
                                            efFront = ChrW(ANSIGreekToUnicode(&HDC))
                                        Case Chr(&HDD)
                                            efFront = ChrW(ANSIGreekToUnicode(&HDD))
                                        Case Chr(&HDE)
                                            efFront = ChrW(ANSIGreekToUnicode(&HDE))
                                        Case Chr(&HDF)
                                            efFront = ChrW(ANSIGreekToUnicode(&HDF))
                                        Case Chr(&HFC)
                                            efFront = ChrW(ANSIGreekToUnicode(&HFC))
                                        Case Chr(&HFD)
                                            efFront = ChrW(ANSIGreekToUnicode(&HFD))
                                        Case Chr(&HFE)
                                            efFront = ChrW(ANSIGreekToUnicode(&HFE))
                                        Case Else
                                            ' The accent alone; the next character gets its own pass.
                                            efFront = ChrW(ANSIGreekToUnicode(Asc(currentCharacter)))
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                ' &HA8 then &HC9 or &HDA gives the table value for &HDA, which is
                                ' &H3AA. With no match, the table value for &HA8, which is &HA8
                                ' itself, is output and the next character is decoded separately.
                                Case Chr(&HA8)
                                    Select Case Mid(subtitleText, loopChar + 1, 1)
                                        Case Chr(&HC9), Chr(&HDA)
                                            efFront = ChrW(ANSIGreekToUnicode(&HDA))
                                        Case Chr(&HE9), Chr(&HFA)
                                            efFront = ChrW(ANSIGreekToUnicode(&HFA))

                                        Case Chr(&HD5), Chr(&HDB)
                                            efFront = ChrW(ANSIGreekToUnicode(&HDB))
                                        Case Chr(&HF5), Chr(&HFB)
                                            efFront = ChrW(ANSIGreekToUnicode(&HFB))
                                        Case Else
                                            efFront = ChrW(ANSIGreekToUnicode(&HA8))
                                            loopChar -= 1
                                    End Select
                                    loopChar += 1
                                    '5.4.1.2.9 NSC by turning these next two off
                                    ' This needs to be enabled if we want subtitle line spacing.
                                Case Chr(&HB5)
                                    Select Case Asc(Mid(subtitleText, loopChar + 1, 1))
                                        Case &HC0, &HE9
                                            efFront = ChrW(ANSIGreekToUnicode(&HC0))
                                        Case &HE0, &HF5
                                            efFront = ChrW(ANSIGreekToUnicode(&HE0))
                                    End Select
                                    loopChar += 1
                                ' Didn't want to be a pain but these are the three sepcial chars
                                Case Else
                                    ' Try for a Unicode compination
                                    efFront = ChrW(ANSIGreekToUnicode(Asc(currentCharacter)))
                            End Select

                        ' Arabic branch: from &HD7 on, most bytes are looked up at a higher table
                        ' index, so &HD7 is looked up as &HD8 and gives &H637, and &HE4 as &HE1
                        ' gives &H644. Bytes &HC1 to &HD6 keep their own index.
                        Case 2
                            Select Case currentCharacter
                                Case Chr(&HA4)
                                    efFront = ChrW(ANSIArabicToUnicode(&HA4))
                                ' &HAC is looked up as &HA1 and gives &H60C; &HBB below is looked
                                ' up as &HBA and gives &H61B.
                                Case Chr(&HAC)
                                    efFront = ChrW(ANSIArabicToUnicode(&HA1))
                                Case Chr(&HBB)
                                    efFront = ChrW(ANSIArabicToUnicode(&HBA))
                                Case Chr(&HBF)
                                    efFront = ChrW(ANSIArabicToUnicode(&HBF))
                                Case Chr(&HC1)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC1))
                                Case Chr(&HC2)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC2))
                                Case Chr(&HC3)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC3))
                                Case Chr(&HC4)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC4))
                                Case Chr(&HC5)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC5))
                                Case Chr(&HC6)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC6))
                                Case Chr(&HC7)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC7))
                                Case Chr(&HC8)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC8))
                                Case Chr(&HC9)
                                    efFront = ChrW(ANSIArabicToUnicode(&HC9))
                                Case Chr(&HCA)
                                    efFront = ChrW(ANSIArabicToUnicode(&HCA))
                                Case Chr(&HCB)
                                    efFront = ChrW(ANSIArabicToUnicode(&HCB))
                                Case Chr(&HCC)
                                    efFront = ChrW(ANSIArabicToUnicode(&HCC))
                                Case Chr(&HCD)
                                    efFront = ChrW(ANSIArabicToUnicode(&HCD))
                                Case Chr(&HCE)
                                    efFront = ChrW(ANSIArabicToUnicode(&HCE))
                                Case Chr(&HCF)
                                    efFront = ChrW(ANSIArabicToUnicode(&HCF))
                                Case Chr(&HD0)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD0))
                                Case Chr(&HD1)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD1))
                                Case Chr(&HD2)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD2))
                                Case Chr(&HD3)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD3))
                                Case Chr(&HD4)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD4))
                                Case Chr(&HD5)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD5))
                                Case Chr(&HD6)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD6))
                                Case Chr(&HD7)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD8))

                                Case Chr(&HD8)
                                    efFront = ChrW(ANSIArabicToUnicode(&HD9))
                                Case Chr(&HD9)
                                    efFront = ChrW(ANSIArabicToUnicode(&HDA))
                                Case Chr(&HE0)
                                    efFront = ChrW(ANSIArabicToUnicode(&HDC))
                                Case Chr(&HE1)
                                    efFront = ChrW(ANSIArabicToUnicode(&HDD))
                                Case Chr(&HE2)
                                    efFront = ChrW(ANSIArabicToUnicode(&HDE))
                                Case Chr(&HE3)
                                    efFront = ChrW(ANSIArabicToUnicode(&HDF))
                                Case Chr(&HE4)
                                    efFront = ChrW(ANSIArabicToUnicode(&HE1))
                                Case Chr(&HE5)
                                    efFront = ChrW(ANSIArabicToUnicode(&HE3))
                                Case Chr(&HE6)
                                    efFront = ChrW(ANSIArabicToUnicode(&HE4))
                                Case Chr(&HE7)
                                    efFront = ChrW(ANSIArabicToUnicode(&HE5))

                                Case Chr(&HE8)
                                    efFront = ChrW(ANSIArabicToUnicode(&HEC))
                                Case Chr(&HE9)
                                    efFront = ChrW(ANSIArabicToUnicode(&HED))
                                Case Chr(&HEB)
                                    efFront = ChrW(ANSIArabicToUnicode(&HF0))
                                Case Chr(&HED)
                                    efFront = ChrW(ANSIArabicToUnicode(&HF2))
                                Case Chr(&HEE)
                                    efFront = ChrW(ANSIArabicToUnicode(&HF3))
                                Case Chr(&HEF)
                                    efFront = ChrW(ANSIArabicToUnicode(&HF5))
                                Case Chr(&HF1)
                                    efFront = ChrW(ANSIArabicToUnicode(&HF8))
                                Case Chr(&HF2)
                                    efFront = ChrW(ANSIArabicToUnicode(&HFA))
                                ' Unlisted bytes use their own index; for &HEA,
                                ' ANSIArabicToUnicode returns &HEA, so ChrW gives the character
                                ' with that code.
                                Case Else
                                    ' Try for a Unicode compination
                                    efFront = ChrW(ANSIArabicToUnicode(Asc(currentCharacter)))
                            End Select
                        ' Hebrew branch: &HA0 becomes a space, and most of &HA2 to &HBF are looked
                        ' up at their own index. &HB9 is looked up as &H92 and gives &H2019.
                        Case 4
                            Select Case currentCharacter
                                Case Chr(&HA0)
                                    efFront = " "
                                Case Chr(&HA2)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA2))
                                Case Chr(&HA3)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA3))
                                Case Chr(&HA4)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA4))
                                Case Chr(&HA5)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA5))
                                Case Chr(&HA6)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA6))
                                Case Chr(&HA7)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA7))
                                Case Chr(&HA8)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA8))
                                Case Chr(&HA9)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HA9))
                                Case Chr(&HB9)
                                    efFront = ChrW(ANSIHebrewToUnicode(&H92))
                                    'non-standard
                                Case Chr(&HAA)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HAA))
                                Case Chr(&HAB)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HAB))
                                Case Chr(&HAC)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HAC))
                                Case Chr(&HAE)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HAE))
                                Case Chr(&HAF)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HAF))
                                Case Chr(&HB0)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB0))
                                Case Chr(&HB1)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB1))
                                Case Chr(&HB2)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB2))
                                Case Chr(&HB3)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB3))
                                Case Chr(&HB4)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB4))
                                Case Chr(&HB5)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB5))
                                Case Chr(&HB6)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB6))
                                Case Chr(&HB7)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB7))
                                Case Chr(&HB8)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB8))
                                Case Chr(&HB9)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HB9))
                                Case Chr(&HBA)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HBA))
                                Case Chr(&HBB)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HBB))
                                Case Chr(&HBC)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HBC))
                                Case Chr(&HBD)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HBD))
                                Case Chr(&HBE)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HBE))
                                Case Chr(&HBF)
                                    efFront = ChrW(ANSIHebrewToUnicode(&HBF))

                                ' &HDF produces nothing in this branch.
                                Case Chr(&HDF)
                                    efFront = ""

                                ' These cases compare the character with the table's output for
                                ' &HE0 to &HFA, such as ChrW(&H5D0) for &HE0; a match yields Chr
                                ' of that byte, whose character depends on the ANSI code page.
                                Case ChrW(ANSIHebrewToUnicode(&HE0))
                                    efFront = Chr(&HE0)
                                Case ChrW(ANSIHebrewToUnicode(&HE1))
                                    efFront = Chr(&HE1)
                                Case ChrW(ANSIHebrewToUnicode(&HE2))
                                    efFront = Chr(&HE2)
                                Case ChrW(ANSIHebrewToUnicode(&HE3))
                                    efFront = Chr(&HE3)
                                Case ChrW(ANSIHebrewToUnicode(&HE4))
                                    efFront = Chr(&HE4)
                                Case ChrW(ANSIHebrewToUnicode(&HE5))
                                    efFront = Chr(&HE5)
                                Case ChrW(ANSIHebrewToUnicode(&HE6))
                                    efFront = Chr(&HE6)
                                Case ChrW(ANSIHebrewToUnicode(&HE7))
                                    efFront = Chr(&HE7)
                                Case ChrW(ANSIHebrewToUnicode(&HE8))
                                    efFront = Chr(&HE8)
                                Case ChrW(ANSIHebrewToUnicode(&HE9))
                                    efFront = Chr(&HE9)
                                Case ChrW(ANSIHebrewToUnicode(&HEA))
                                    efFront = Chr(&HEA)
                                Case ChrW(ANSIHebrewToUnicode(&HEB))
                                    efFront = Chr(&HEB)
                                Case ChrW(ANSIHebrewToUnicode(&HEC))
                                    efFront = Chr(&HEC)
                                Case ChrW(ANSIHebrewToUnicode(&HED))
                                    efFront = Chr(&HED)
                                Case ChrW(ANSIHebrewToUnicode(&HEE))
                                    efFront = Chr(&HEE)
                                Case ChrW(ANSIHebrewToUnicode(&HEF))
                                    efFront = Chr(&HEF)
                                Case ChrW(ANSIHebrewToUnicode(&HF0))
                                    efFront = Chr(&HF0)
                                Case ChrW(ANSIHebrewToUnicode(&HF1))
                                    efFront = Chr(&HF1)
                                Case ChrW(ANSIHebrewToUnicode(&HF2))
                                    efFront = Chr(&HF2)
                                Case ChrW(ANSIHebrewToUnicode(&HF3))
                                    efFront = Chr(&HF3)
                                Case ChrW(ANSIHebrewToUnicode(&HF4))
                                    efFront = Chr(&HF4)
                                Case ChrW(ANSIHebrewToUnicode(&HF5))
                                    efFront = Chr(&HF5)
                                Case ChrW(ANSIHebrewToUnicode(&HF6))
                                    efFront = Chr(&HF6)
                                Case ChrW(ANSIHebrewToUnicode(&HF7))
                                    efFront = Chr(&HF7)
                                Case ChrW(ANSIHebrewToUnicode(&HF8))
                                    efFront = Chr(&HF8)
                                Case ChrW(ANSIHebrewToUnicode(&HF9))
                                    efFront = Chr(&HF9)
                                Case ChrW(ANSIHebrewToUnicode(&HFA))
                                    efFront = Chr(&HFA)
                                ' Characters reaching here use their own value as the index; for
                                ' &HE0 to &HFA the table adds &H4F0, so &HE5 gives &H5D5.
                                Case Else
                                    ' Try for a Unicode compination
                                    efFront = ChrW(ANSIHebrewToUnicode(Asc(currentCharacter)))

                            End Select
                        ' Cyrillic branch: &HB0 to &HEF are each looked up &H10 higher, so &HB0
                        ' uses &HC0 and gives &H410, and &HEF uses &HFF and gives &H44F. &HA0
                        ' becomes a space, and the other cases are individual swaps.
                        Case 1
                            Select Case currentCharacter
                                '2.4.2 Cryllic Standard Code Page 1
                                Case Chr(&HA0)
                                    efFront = " "
                                Case Chr(&HA1)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HA8))
                                Case Chr(&HA2)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H80))
                                Case Chr(&HA3)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H81))
                                Case Chr(&HA4)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HAA))
                                Case Chr(&HA5)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HBD))
                                Case Chr(&HA6)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HB2))
                                Case Chr(&HA7)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HAF))

                                Case Chr(&HA8)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HA3))
                                Case Chr(&HAA)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H8C))
                                Case Chr(&HAB)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H8E))
                                Case Chr(&HAC)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H8D))
                                Case Chr(&HAE)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HA1))

                                    'Non-standard
                                Case Chr(&HAF)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H8F))

                                Case Chr(&HB0)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC0))
                                Case Chr(&HB1)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC1))
                                Case Chr(&HB2)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC2))
                                Case Chr(&HB3)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC3))
                                    'NSC via switching off the next two lines
                                Case Chr(&HB4)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC4))
                                Case Chr(&HB5)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC5))
                                Case Chr(&HB6)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC6))
                                Case Chr(&HB7)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC7))
                                Case Chr(&HB8)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC8))
                                Case Chr(&HB9)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HC9))
                                Case Chr(&HBA)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HCA))
                                Case Chr(&HBB)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HCB))
                                Case Chr(&HBC)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HCC))
                                Case Chr(&HBD)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HCD))
                                Case Chr(&HBE)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HCE))
                                Case Chr(&HBF)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HCF))
                                Case Chr(&HC0)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD0))
                                Case Chr(&HC1)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD1))
                                Case Chr(&HC2)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD2))
                                Case Chr(&HC3)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD3))
                                Case Chr(&HC4)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD4))
                                Case Chr(&HC5)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD5))
                                Case Chr(&HC6)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD6))
                                Case Chr(&HC7)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD7))
                                Case Chr(&HC8)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD8))
                                Case Chr(&HC9)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HD9))
                                Case Chr(&HCA)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HDA))
                                Case Chr(&HCB)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HDB))
                                Case Chr(&HCC)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HDC))
                                Case Chr(&HCD)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HDD))
                                Case Chr(&HCE)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HDE))
                                Case Chr(&HCF)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HDF))
                                Case Chr(&HD0)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE0))
                                Case Chr(&HD1)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE1))
                                Case Chr(&HD2)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE2))
                                Case Chr(&HD3)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE3))
                                Case Chr(&HD4)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE4))
                                Case Chr(&HD5)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE5))
                                Case Chr(&HD6)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE6))
                                Case Chr(&HD7)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE7))
                                Case Chr(&HD8)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE8))
                                Case Chr(&HD9)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HE9))
                                Case Chr(&HDA)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HEA))
                                Case Chr(&HDB)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HEB))
                                Case Chr(&HDC)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HEC))
                                Case Chr(&HDD)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HED))
                                Case Chr(&HDE)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HEE))
                                Case Chr(&HDF)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HEF))
                                Case Chr(&HE0)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF0))
                                Case Chr(&HE1)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF1))
                                Case Chr(&HE2)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF2))
                                Case Chr(&HE3)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF3))
                                Case Chr(&HE4)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF4))
                                Case Chr(&HE5)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF5))
                                Case Chr(&HE6)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF6))
                                Case Chr(&HE7)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF7))
                                Case Chr(&HE8)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF8))
                                Case Chr(&HE9)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HF9))
                                Case Chr(&HEA)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HFA))
                                Case Chr(&HEB)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HFB))
                                Case Chr(&HEC)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HFC))
                                Case Chr(&HED)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HFD))
                                Case Chr(&HEE)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HFE))
                                Case Chr(&HEF)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HFF))
                                ' &HF0 to &HFF are individual swaps: &HF0 is looked up as &HB9 and
                                ' gives &H2116, and &HFF as &H9F gives &H45F.
                                Case Chr(&HF0)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HB9))
                                Case Chr(&HF1)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HB8))
                                Case Chr(&HF2)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H90))
                                Case Chr(&HF3)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H83))
                                Case Chr(&HF4)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HBA))
                                Case Chr(&HF5)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HBE))
                                Case Chr(&HF6)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HB3))
                                Case Chr(&HF7)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HBF))
                                Case Chr(&HF8)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HBC))
                                Case Chr(&HF9)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H9A))
                                Case Chr(&HFA)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H9C))
                                Case Chr(&HFB)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H9E))
                                Case Chr(&HFC)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H9D))
                                Case Chr(&HFD)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HA7))
                                Case Chr(&HFE)
                                    efFront = ChrW(ANSICyrillicToUnicode(&HA2))
                                Case Chr(&HFF)
                                    efFront = ChrW(ANSICyrillicToUnicode(&H9F))
                                ' &HA9 and &HAD have no case above; they use their own index,
                                ' which ANSICyrillicToUnicode returns unchanged.
                                Case Else
                                    ' Try for a Unicode resultivation
                                    efFront = ChrW(ANSICyrillicToUnicode(Asc(currentCharacter)))
                            End Select
                    End Select

                ' Every &H8F is removed, so a line made only of &H8F bytes decodes to an empty
                ' result.
                Case &H8F
                    efFront = ""
                ' Trace of a pair: the first mark sees another mark after it and emits nothing;
                ' the second sees its own follower and emits vbNewLine. So a pair yields one line
                ' break, not an empty subtitle.
                Case &H8A
                    ' This is an NSC (noise space control) checking next two chars
                    ' if it is two NSCs we dump the subtitle (return an empty string
                    ' if only one NSC we do a linebreak.
                    On Error Resume Next

                    ' A mark at the very end has no following character, so Asc fails. On Error
                    ' Resume Next keeps that failure from raising, and On Error GoTo 0 restores
                    ' normal error handling afterwards.
                    Select Case Asc(Mid(subtitleText, loopChar + 1, 1))
                        Case &H8A
                            efFront = ""
                        Case Else
                            efFront = vbNewLine
                    End Select
                    On Error GoTo 0
                Case &H80
                    ' < is italics on
                    efFront = "<"
                Case &H81
                    ' > is italics off
                    ' If this is the first character though it will turn all the italics off
                    ' and make the subtitle look wrong
                    If loopChar = 1 OrElse Mid(subtitleText, loopChar - 1, 1) = Chr(&H8A) Then
                        efFront = ""
                    Else
                        efFront = ">"
                    End If
                Case &H82
                    ' Our own variant on an EBU operator
                    ' used for [
                    ' [ is a moving block start
                    efFront = "["
                Case &H83
                    ' Our own variant on an EBU operator
                    ' used for ]
                    ' ] is a moving block finish
                    efFront = "]"
                Case &H84
                    ' Single width character space
                    ' I am guessing that we will take no action here for now
                    efFront = ""
                Case &H85
                    ' Double width character space
                    ' I am guessing that we will take no action here for now
                    efFront = ""
                Case &H0, &H8, &H9, &H1A, &H1C, &HF
                    ' Nothing
                    ' Reserved for the opptionally displayed text
                    ' Need to consider how to do this. Perhaps text in brackets
                    ' Final char is escape
                    ' Basic clean up. Store in a case statement to stop strange characters appearing
                    ' In effect this just means convertring the word into an empty string

                    ' Convert from 0 to 15 (Yellow to Blank)

                    efFront = ""
                Case &H1 To &H7
                    ' Alpha-Geometric characters
                    ' We need to consider this.
                    ' I guess convert it to block characters
                    efFront = ""

                Case &HA0
                    efFront = " "
                ' Any character with no case, including ordinary letters and digits, is copied
                ' unchanged.
                Case Else
                    efFront = currentCharacter
            End Select

            'vbCrLf checker
            efBack = efBack & efFront
            ' Reset after every character, so a case that assigns nothing, such as an unknown
            ' character set, adds nothing instead of repeating the previous output.
            efFront = ""
        Next loopChar

        ' Drops one leading vbCrLf, which a line starting with a single &H8A produces: &H8A
        ' followed by "ab" decodes to vbNewLine & "ab" and returns "ab". Only one leading pair is
        ' removed.
        If Left(efBack, 2) = vbCrLf Then
            efBack = Right(efBack, Len(efBack) - 2)
        End If

        ' An empty input never enters the loop, so efBack is still Nothing, and Nothing is
        ' returned rather than an empty string.
        Return efBack

    End Function


    '2.4.3 Unicode of Greek ANSI
    Public Function ANSIGreekToUnicode(ByVal charIn As Integer) As Integer
        ' Looks up one byte value and returns a code point for ChrW; any value without a case is
        ' returned unchanged. From &HC0 to &HFE, every listed byte maps to byte + &H2D0, so &HC1
        ' gives &H391.
        Select Case charIn
            Case &H80
                Return (&H20AC)
            Case &H82
                Return (&H201A)
            Case &H83
                Return (&H192)
            Case &H84
                Return (&H201E)
            Case &H85
                Return (&H2026)
            Case &H86
                Return (&H2020)
            Case &H87
                Return (&H2021)
            Case &H89
                Return (&H2030)
            Case &H8B
                Return (&H2039)

            Case &H91
                Return (&H2018)
            Case &H92
                Return (&H2019)
            Case &H93
                Return (&H201C)
            Case &H94
                Return (&H201D)
            Case &H95
                Return (&H2022)
            Case &H96
                Return (&H2013)
            Case &H97
                Return (&H2014)
            Case &H99
                Return (&H2122)
            Case &H9B
                Return (&H203A)
            Case &HA1
                Return (&H385)
            Case &HA2
                Return (&H386)
            Case &HA3   ' A3 (Greek) -> 00A3 (Latin, Symbol range)
                Return (&HA3)
            Case &HA4   ' A4 (Greek) -> 00A4 (Latin, Symbol range)
                Return (&HA4)
            Case &HA5   ' A5 (Greek) -> 00A5 (Latin, Symbol range)
                Return (&HA5)
            Case &HA6
                Return (&HA6)
            Case &HA7
                Return (&HA7)
            Case &HA8
                Return (&HA8)
            Case &HA9
                Return (&HA9)
            Case &HAB
                Return (&HAB)
            Case &HAC
                Return (&HAC)
            Case &HAD
                Return (&HAD)
            Case &HAE
                Return (&HAE)
            Case &HAF
                Return (&H2015)
            Case &HB0
                Return (&HB0)
            Case &HB1
                Return (&HB1)
            Case &HB2
                Return (&HB2)
            Case &HB3
                Return (&HB3)
            Case &HB4
                Return (&H384)
            Case &HB5
                Return (&HB5)
            Case &HB6
                Return (&HB6)
            Case &HB7
                Return (&HB7)
            Case &HB8
                Return (&H388)
            Case &HB9
                Return (&H389)
            Case &HBA
                Return (&H38A)
            Case &HBB
                Return (&HBB)
            Case &HBC
                Return (&H38C)
            Case &HBD
                Return (&HBD)
            Case &HBE
                Return (&H38E)
            Case &HBF
                Return (&H38F)
            Case &HC0
                Return (&H390)
            Case &HC1
                Return (&H391)
            Case &HC2
                Return (&H392)
            Case &HC3
                Return (&H393)
            Case &HC4
                Return (&H394)
            Case &HC5
                Return (&H395)
            Case &HC6
                Return (&H396)
            Case &HC7
                Return (&H397)
            Case &HC8
                Return (&H398)
            Case &HC9
                Return (&H399)
            Case &HCA
                Return (&H39A)
            Case &HCB
                Return (&H39B)
            Case &HCC
                Return (&H39C)
            Case &HCD
                Return (&H39D)
            Case &HCE
                Return (&H39E)
            Case &HCF
                Return (&H39F)
            Case &HD0
                Return (&H3A0)
            Case &HD1
                Return (&H3A1)
                ' Missing D2
            Case &HD3
                Return (&H3A3)
            Case &HD4
                Return (&H3A4)
            Case &HD5
                Return (&H3A5)
            Case &HD6
                Return (&H3A6)
            Case &HD7
                Return (&H3A7)
            Case &HD8
                Return (&H3A8)
            Case &HD9
                Return (&H3A9)
            Case &HDA
                Return (&H3AA)
            Case &HDB
                Return (&H3AB)
            Case &HDC
                Return (&H3AC)
            Case &HDD
                Return (&H3AD)
            Case &HDE
                Return (&H3AE)
            Case &HDF
                Return (&H3AF)
            Case &HE0
                Return (&H3B0)
            Case &HE1
                Return (&H3B1)
            Case &HE2
                Return (&H3B2)
            Case &HE3
                Return (&H3B3)
            Case &HE4
                Return (&H3B4)
            Case &HE5
                Return (&H3B5)
            Case &HE6
                Return (&H3B6)
            Case &HE7
                Return (&H3B7)
            Case &HE8
                Return (&H3B8)
            Case &HE9
                Return (&H3B9)
            Case &HEA
                Return (&H3BA)
            Case &HEB
                Return (&H3BB)
            Case &HEC
                Return (&H3BC)
            Case &HED
                Return (&H3BD)
            Case &HEE
                Return (&H3BE)
            Case &HEF
                Return (&H3BF)
            Case &HF0
                Return (&H3C0)
            Case &HF1
                Return (&H3C1)
            Case &HF2
                Return (&H3C2)
            Case &HF3
                Return (&H3C3)
            Case &HF4
                Return (&H3C4)
            Case &HF5
                Return (&H3C5)
            Case &HF6
                Return (&H3C6)
            Case &HF7
                Return (&H3C7)
            Case &HF8
                Return (&H3C8)
            Case &HF9
                Return (&H3C9)
            Case &HFA
                Return (&H3CA)
            Case &HFB
                Return (&H3CB)
            Case &HFC
                Return (&H3CC)
            Case &HFD
                Return (&H3CD)
            Case &HFE
                Return (&H3CE)
                ' Missing FF
            Case Else
                Return (charIn)
        End Select
    End Function

    '2.4.4 ANSI Arabic to Unicode
    Public Function ANSIArabicToUnicode(ByVal charIn As Integer) As Integer
        ' Same contract as the Greek lookup: values without a case come back unchanged. From &HC1
        ' to &HD6 every byte maps to byte + &H560, so &HC8 gives &H628; above that the offsets
        ' vary, and some bytes map to themselves.
        Select Case charIn
            Case &H80
                Return (&H20AC)
            Case &H81
                Return (&H67E)
            Case &H82
                Return (&H201A)
            Case &H83
                Return (&H192)
            Case &H84
                Return (&H201E)
            Case &H85
                Return (&H2026)
            Case &H86
                Return (&H2020)
            Case &H87
                Return (&H2021)
            Case &H88
                Return (&H2C6)
            Case &H89
                Return (&H2030)
            Case &H8A
                Return (&H679)
            Case &H8B
                Return (&H2039)
            Case &H8C
                Return (&H152)
            Case &H8D
                Return (&H686)
            Case &H8E
                Return (&H698)
            Case &H8F
                Return (&H688)
            Case &H90
                Return (&H6AF)
            Case &H91
                Return (&H2018)
            Case &H92
                Return (&H2019)
            Case &H93
                Return (&H201C)
            Case &H94
                Return (&H201D)
            Case &H95
                Return (&H2022)
            Case &H96
                Return (&H2013)
            Case &H97
                Return (&H2014)
            Case &H98
                Return (&H6A9)
            Case &H99
                Return (&H2122)
            Case &H9A
                Return (&H691)
            Case &H9B
                Return (&H203A)
            Case &H9C
                Return (&H153)
            Case &H9F
                Return (&H6BA)
            Case &HA1
                Return (&H60C)
            Case &HA2
                Return (&HA2)
            Case &HA3
                Return (&HA3)
            Case &HA4
                Return (&HA4)
            Case &HA5
                Return (&HA5)
            Case &HA6
                Return (&HA6)
            Case &HA7
                Return (&HA7)
            Case &HA8
                Return (&HA8)
            Case &HA9
                Return (&HA9)
            Case &HAA
                Return (&H6BE)
            Case &HAB
                Return (&HAB)
            Case &HAC
                Return (&HAC)
            Case &HAD
                Return (&HAD)
            Case &HAE
                Return (&HAE)
            Case &HAF
                Return (&H2015)
            Case &HB0
                Return (&HB0)
            Case &HB1
                Return (&HB1)
            Case &HB2
                Return (&HB2)
            Case &HB3
                Return (&HB3)
            Case &HB4
                Return (&HB4)
            Case &HB5
                Return (&HB5)
            Case &HB6
                Return (&HB6)
            Case &HB7
                Return (&HB7)
            Case &HB8
                Return (&HB8)
            Case &HB9
                Return (&HB9)
            Case &HBA
                Return (&H61B)
            Case &HBB
                Return (&HBB)
            Case &HBC
                Return (&HBC)
            Case &HBD
                Return (&HBD)
            Case &HBE
                Return (&H38E)
            Case &HBF
                Return (&H61F)
            Case &HC0
                Return (&H6C1)
            Case &HC1
                Return (&H621)
            Case &HC2
                Return (&H622)
            Case &HC3
                Return (&H623)
            Case &HC4
                Return (&H624)
            Case &HC5
                Return (&H625)
            Case &HC6
                Return (&H626)
            Case &HC7
                Return (&H627)
            Case &HC8
                Return (&H628)
            Case &HC9
                Return (&H629)
            Case &HCA
                Return (&H62A)
            Case &HCB
                Return (&H62B)
            Case &HCC
                Return (&H62C)
            Case &HCD
                Return (&H62D)
            Case &HCE
                Return (&H62E)
            Case &HCF
                Return (&H62F)
            Case &HD0
                Return (&H630)
            Case &HD1
                Return (&H631)
            Case &HD2
                Return (&H632)
            Case &HD3
                Return (&H633)
            Case &HD4
                Return (&H634)
            Case &HD5
                Return (&H635)
            Case &HD6
                Return (&H636)
            Case &HD7
                Return (&HD7)
            Case &HD8
                Return (&H637)
            Case &HD9
                Return (&H638)
            Case &HDA
                Return (&H639)
            Case &HDB
                Return (&H63A)
            Case &HDC
                Return (&H640)
            Case &HDD
                Return (&H641)
            Case &HDE
                Return (&H642)
            Case &HDF
                Return (&H643)
            Case &HE0
                Return (&HE0)
            Case &HE1
                Return (&H644)
            Case &HE2
                Return (&HE2)
            Case &HE3
                Return (&H645)
            Case &HE4
                Return (&H646)
            Case &HE5
                Return (&H647)
            Case &HE6
                Return (&H648)
            Case &HE7
                Return (&HE7)
            Case &HE8
                Return (&HE8)
            Case &HE9
                Return (&HE9)
            Case &HEA
                Return (&HEA)
            Case &HEB
                Return (&HEB)
            Case &HEC
                Return (&H649)
            Case &HED
                Return (&H64A)
            Case &HEE
                Return (&HEE)
            Case &HEF
                Return (&HEF)
            Case &HF0
                Return (&H64B)
            Case &HF1
                Return (&H64C)
            Case &HF2
                Return (&H64D)
            Case &HF3
                Return (&H64E)
            Case &HF4
                Return (&HF4)
            Case &HF5
                Return (&H64F)
            Case &HF6
                Return (&H650)
            Case &HF7
                Return (&HF7)
            Case &HF8
                Return (&H651)
            Case &HF9
                Return (&HF9)
            Case &HFA
                Return (&H652)
            Case &HFB
                Return (&HFB)
            Case &HFC
                Return (&HFC)
            Case &HFF
                Return (&H6D2)
            Case Else
                Return (charIn)
        End Select
    End Function

    '2.4.5 ASCII Hebrew to Unicode
    Public Function ANSIHebrewToUnicode(ByVal charIn As Integer) As Integer
        ' Unlisted values come back unchanged. &HC0 to &HC9, &HCB to &HD3 and &HE0 to &HFA map to
        ' byte + &H4F0, and &HD4 to &HD8 to byte + &H51C, so &HE0 gives &H5D0 and &HD4 gives
        ' &H5F0.
        Select Case charIn
            Case &H80
                Return (&H20AC)
            Case &H82
                Return (&H201A)
            Case &H83
                Return (&H192)
            Case &H84
                Return (&H201E)
            Case &H85
                Return (&H2026)
            Case &H86
                Return (&H2020)
            Case &H87
                Return (&H2021)
            Case &H88
                Return (&H2C6)
            Case &H89
                Return (&H2030)
            Case &H8B
                Return (&H2039)
            Case &H91
                Return (&H2018)
            Case &H92
                Return (&H2019)
            Case &H93
                Return (&H201C)
            Case &H94
                Return (&H201D)
            Case &H95
                Return (&H2022)
            Case &H96
                Return (&H2013)
            Case &H97
                Return (&H2014)
            Case &H98
                Return (&H2DC)
            Case &H99
                Return (&H2122)
            Case &H9B
                Return (&H203A)
                ' Missing A0
            Case &HA1
                Return (&HA1)
            Case &HA2
                Return (&HA2)
            Case &HA3
                Return (&HA3)
            Case &HA4
                Return (&H20AA)
            Case &HA5
                Return (&HA5)
            Case &HA6
                Return (&HA6)
            Case &HA7
                Return (&HA7)
            Case &HA8
                Return (&HA8)
            Case &HA9
                Return (&HA9)
            Case &HAA
                Return (&HD7)
            Case &HAB
                Return (&HAB)
            Case &HAC
                Return (&HAC)
            Case &HAD
                Return (&HAD)
            Case &HAE
                Return (&HAE)
            Case &HAF
                Return (&HA5)
            Case &HB0
                Return (&HB0)
            Case &HB1
                Return (&HB1)
            Case &HB2
                Return (&HB2)
            Case &HB3
                Return (&HB3)
            Case &HB4
                Return (&HB4)
            Case &HB5
                Return (&HB5)
            Case &HB6
                Return (&HB6)
            Case &HB7
                Return (&HB7)
            Case &HB8
                Return (&HB8)
            Case &HB9
                Return (&HB9)
            Case &HBA
                Return (&HF7)
            Case &HBB
                Return (&HBB)
            Case &HBC
                Return (&HBC)
            Case &HBD
                Return (&HBD)
            Case &HBE
                Return (&HBE)
            Case &HBF
                Return (&HBF)
            Case &HC0
                Return (&H5B0)
            Case &HC1
                Return (&H5B1)
            Case &HC2
                Return (&H5B2)
            Case &HC3
                Return (&H5B3)
            Case &HC4
                Return (&H5B4)
            Case &HC5
                Return (&H5B5)
            Case &HC6
                Return (&H5B6)
            Case &HC7
                Return (&H5B7)
            Case &HC8
                Return (&H5B8)
            Case &HC9
                Return (&H5B9)
                ' Missing CA
            Case &HCB
                Return (&H5BB)
            Case &HCC
                Return (&H5BC)
            Case &HCD
                Return (&H5BD)
            Case &HCE
                Return (&H5BE)
            Case &HCF
                Return (&H5BF)

            Case &HD0
                Return (&H5C0)
            Case &HD1
                Return (&H5C1)
            Case &HD2
                Return (&H5C2)
            Case &HD3
                Return (&H5C3)
            Case &HD4
                Return (&H5F0)
            Case &HD5
                Return (&H5F1)
            Case &HD6
                Return (&H5F2)
            Case &HD7
                Return (&H5F3)
            Case &HD8
                Return (&H5F4)
                ' Missing D9
                ' Missing DA
                ' Missing DB
                ' Missing DC
            Case &HE0
                Return (&H5D0)
            Case &HE1
                Return (&H5D1)
            Case &HE2
                Return (&H5D2)
            Case &HE3
                Return (&H5D3)
            Case &HE4
                Return (&H5D4)
            Case &HE5
                Return (&H5D5)
            Case &HE6
                Return (&H5D6)
            Case &HE7
                Return (&H5D7)
            Case &HE8
                Return (&H5D8)
            Case &HE9
                Return (&H5D9)
            Case &HEA
                Return (&H5DA)
            Case &HEB
                Return (&H5DB)
            Case &HEC
                Return (&H5DC)
            Case &HED
                Return (&H5DD)
            Case &HEE
                Return (&H5DE)
            Case &HEF
                Return (&H5DF)
            Case &HF0
                Return (&H5E0)
            Case &HF1
                Return (&H5E1)
            Case &HF2
                Return (&H5E2)

            Case &HF3
                Return (&H5E3)
            Case &HF4
                Return (&H5E4)
            Case &HF5
                Return (&H5E5)
            Case &HF6
                Return (&H5E6)
            Case &HF7
                Return (&H5E7)
            Case &HF8
                Return (&H5E8)
            Case &HF9
                Return (&H5E9)
            Case &HFA
                Return (&H5EA)
            Case Else
                Return (charIn)
                ' &FB -> FF   - missing from our char list
        End Select
    End Function

    '2.4.6 Well there is nothing in the DVB spec for Cyrillic
    'Well. This what I think it should be.

    '2.4.6 Cyrillic Standard Code Page 1
    Public Function ANSICyrillicToUnicode(ByVal charIn As Integer) As Integer
        ' Unlisted values, such as &HA0, come back unchanged. &HC0 to &HFF map to byte + &H350, so
        ' &HC0 gives &H410, while &H80 to &HBF are individual entries.
        Select Case charIn
            Case &H80
                Return (&H402)
            Case &H81
                Return (&H403)
            Case &H82
                Return (&H201A)
            Case &H83
                Return (&H453)
            Case &H84
                Return (&H201E)
            Case &H85
                Return (&H2026)
            Case &H86
                Return (&H2020)
            Case &H87
                Return (&H2021)
            Case &H88
                Return (&H20AC)
            Case &H89
                Return (&H2030)
            Case &H8A
                Return (&H409)
            Case &H8B
                Return (&H2039)
            Case &H8C
                Return (&H40A)
            Case &H8D
                Return (&H40C)
            Case &H8E
                Return (&H40B)
            Case &H8F
                Return (&H40F)
            Case &H90
                Return (&H452)
            Case &H91
                Return (&H2018)
            Case &H92
                Return (&H2019)
            Case &H93
                Return (&H201C)
            Case &H94
                Return (&H201D)
            Case &H95
                Return (&H2022)
            Case &H96
                Return (&H2013)
            Case &H97
                Return (&H2014)
            Case &H99
                Return (&H2122)
            Case &H9A
                Return (&H459)
            Case &H9B
                Return (&H203A)
            Case &H9C
                Return (&H45A)
            Case &H9D
                Return (&H45C)
            Case &H9E
                Return (&H45B)
            Case &H9F
                Return (&H45F)

            Case &HA1
                Return (&H40E)
            Case &HA2
                Return (&H45E)
            Case &HA3
                Return (&H408)
            Case &HA4 ' &A4->Curency Sign 20 in unicode
                Return (&HA4)
            Case &HA5
                Return (&H490)
            Case &HA6 ' &A4->Pipe 00 in unicode
                Return (&HA6)
            Case &HA7
                Return (&HA7)
            Case &HA8
                Return (&H401)
            Case &HA9
                Return (&HA9)
            Case &HAA
                Return (&H404)
            Case &HAB
                Return (&HAB)
            Case &HAC
                Return (&HAC)
            Case &HAD
                Return (&HAD)
            Case &HAE
                Return (&HAE)
            Case &HAF
                Return (&H407)
            Case &HB0
                Return (&HB0)
            Case &HB1
                Return (&HB1)
            Case &HB2
                Return (&H406)
            Case &HB3
                Return (&H456)
            Case &HB4
                Return (&H491)
            Case &HB5
                Return (&HB5)
            Case &HB6
                Return (&HB6)
            Case &HB7
                Return (&HB7)
            Case &HB8
                Return (&H451)
            Case &HB9
                Return (&H2116)
            Case &HBA
                Return (&H454)
            Case &HBB
                Return (&HBB)
            Case &HBC
                Return (&H458)
            Case &HBD
                Return (&H405)
            Case &HBE
                Return (&H455)
            Case &HBF
                Return (&H457)

                ' I am guessing we plug the hole. We never use it anyway
            Case &HC0
                Return (&H410)
            Case &HC1
                Return (&H411)
            Case &HC2
                Return (&H412)
            Case &HC3
                Return (&H413)
            Case &HC4
                Return (&H414)
            Case &HC5
                Return (&H415)
            Case &HC6
                Return (&H416)
            Case &HC7
                Return (&H417)
            Case &HC8
                Return (&H418)
            Case &HC9
                Return (&H419)
            Case &HCA
                Return (&H41A)
            Case &HCB
                Return (&H41B)
            Case &HCC
                Return (&H41C)
            Case &HCD
                Return (&H41D)
            Case &HCE
                Return (&H41E)
            Case &HCF
                Return (&H41F)
            Case &HD0
                Return (&H420)
            Case &HD1
                Return (&H421)
            Case &HD2
                Return (&H422)
            Case &HD3
                Return (&H423)
            Case &HD4
                Return (&H424)
            Case &HD5
                Return (&H425)
            Case &HD6
                Return (&H426)
            Case &HD7
                Return (&H427)
            Case &HD8
                Return (&H428)
            Case &HD9
                Return (&H429)
            Case &HDA
                Return (&H42A)
            Case &HDB
                Return (&H42B)
            Case &HDC
                Return (&H42C)
            Case &HDD
                Return (&H42D)
            Case &HDE
                Return (&H42E)
            Case &HDF
                Return (&H42F)
            Case &HE0
                Return (&H430)
            Case &HE1
                Return (&H431)
            Case &HE2
                Return (&H432)
            Case &HE3
                Return (&H433)
            Case &HE4
                Return (&H434)
            Case &HE5
                Return (&H435)
            Case &HE6
                Return (&H436)
            Case &HE7
                Return (&H437)
            Case &HE8
                Return (&H438)
            Case &HE9
                Return (&H439)
            Case &HEA
                Return (&H43A)
            Case &HEB
                Return (&H43B)
            Case &HEC
                Return (&H43C)
            Case &HED
                Return (&H43D)
            Case &HEE
                Return (&H43E)
            Case &HEF
                Return (&H43F)
            Case &HF0
                Return (&H440)
            Case &HF1
                Return (&H441)
            Case &HF2
                Return (&H442)
            Case &HF3
                Return (&H443)
            Case &HF4
                Return (&H444)
            Case &HF5
                Return (&H445)
            Case &HF6
                Return (&H446)
            Case &HF7
                Return (&H447)
            Case &HF8
                Return (&H448)
            Case &HF9
                Return (&H449)
            Case &HFA
                Return (&H44A)
            Case &HFB
                Return (&H44B)
            Case &HFC
                Return (&H44C)
            Case &HFD
                Return (&H44D)
            Case &HFE
                Return (&H44E)
            Case &HFF
                Return (&H44F)
            Case Else
                Return (charIn)
        End Select
    End Function
    ''' <summary>
    ''' Reads the whole text file with the given encoding and appends one entry per block that has a
    ''' number line, a timing line and at least one text line. Blocks are split at blank lines and
    ''' lines at vbNewLine, so only CRLF line ends are recognised. A file with bare LF ends forms
    ''' one single-line block, adds nothing and still returns True.
    ''' </summary>
    Public Function OpenSRTFile(ByVal FileName As String, ByVal encoding As Text.Encoding) As Boolean
        ' Collects one block's text and is reset after each entry. A trailing blank line at the
        ' end of the file makes an empty last block, which the guard skips.
        Dim strSUBS As String = ""
        Dim NumSUBSLines As Integer
        Dim tmpStr As String

        Try

            ' read inputfile entireley
            tmpStr = IO.File.ReadAllText(FileName, encoding)

            ' split by empty line
            Dim subtitles As String() = Split(tmpStr, vbNewLine & vbNewLine)

            ' for each subtitle
            For y = 0 To subtitles.Length - 1 Step 1
                ' split to lines
                Dim lines As String() = Split(subtitles(y), vbNewLine)
                ' ignore subtitles without text
                If lines.GetUpperBound(0) > 1 Then
                    ' get time into first line
                    Dim timing As String() = Split(lines(1), " --> ")

                    NumSUBSLines = lines.GetUpperBound(0)

                    For i = 2 To NumSUBSLines
                        ' Lines are joined with vbNewLine and no break after the last, giving
                        ' "Hello" & vbNewLine & "World" for that example.
                        strSUBS += lines(i) & IIf(i < NumSUBSLines, vbNewLine, "")
                    Next

                    ' create record and insert it
                    lstSubtitle.Add(New clsSubtitleTemplate)
                    ' Number comes from the block's position after splitting, not from the number
                    ' written in lines(0). A block without text adds no entry, so the entry is
                    ' the last one in the list, not the one at the block's position.
                    lstSubtitle(lstSubtitle.Count - 1).Number = y + 1
                    ' Each cue passes through Utils.SubripMSToFrames and then Utils.UnformatCues.
                    ' If the timing line lacks " --> ", timing(1) does not exist and the next line
                    ' throws; the entry already added, with Number and TimeIn set, stays in the
                    ' list when False is returned.
                    lstSubtitle(lstSubtitle.Count - 1).TimeIn = Utils.UnformatCues(Utils.SubripMSToFrames(timing(0)))
                    lstSubtitle(lstSubtitle.Count - 1).TimeOut = Utils.UnformatCues(Utils.SubripMSToFrames(timing(1)))
                    lstSubtitle(lstSubtitle.Count - 1).Text = strSUBS
                    ' The file gives no alignment, so each entry takes the default saved in
                    ' My.Settings.
                    lstSubtitle(lstSubtitle.Count - 1).HAlign = My.Settings.DefaultSubtitleAlignment
                    strSUBS = ""
                End If
            Next

        Catch ex As Exception
            ' Any failure, from reading the file to a malformed block, returns False; entries from
            ' earlier blocks stay in the list.
            Return False
        End Try

        Return True

    End Function


End Module
