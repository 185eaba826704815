' Shared constants, state and helpers for rendering subtitle text to bitmaps, converting subtitle
' times to frames and logging. DrawBitmap reads its layout, font, box and border settings from
' My.Settings and makes two passes over the text lines: the first fills boxes and strokes borders,
' and the second lays out the same positions again and fills the glyphs. Between the passes an
' optional repeated blur feathers only the borders and boxes, and afterwards the image is cropped
' to the union of the line boxes. DrawBitmap also reads lstSubtitle(currentSubtitle).ForcedAlign,
' so currentSubtitle must index a valid entry before it is called.
Imports System.IO

Module Globals

    ''' <summary>
    ''' Log opens this file in append mode on every call, so the file is created on first use.
    ''' </summary>
    Public logFileName As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData _
        & "\log.txt"


    ''' <summary>
    ''' Values 1 to 4 follow the order of the formats listed in GetFileImportFilterList.
    ''' </summary>
    Public Const FILTER_SPOT = 1
    Public Const FILTER_PAC = 2
    Public Const FILTER_EBU = 3
    Public Const FILTER_SRT = 4
    Public Const ENCODING_DEFAULT = 0
    Public Const ENCODING_UNICODE = 1
    Public Const ENCODING_UTF8 = 2
    ''' <summary>
    ''' DrawBitmap uses this to split the vertical space into MAX_LINES minus the line count row
    ''' steps, and the row code helpers below use it too.
    ''' </summary>
    Public Const MAX_LINES = 11

    ''' <summary>
    ''' Builds a dialog filter string made of description|pattern pairs joined by "|", with no bar
    ''' after the last pair.
    ''' </summary>
    Public Function GetFileImportFilterList() As String
        Dim filters As New System.Text.StringBuilder
        filters.Append("Spot 5 subtitle file (*.spt)|*.spt|")
        filters.Append("Screen Subtitling Systems PAC file (*.pac)|*.pac|")
        filters.Append("EBU STL file (*.stl)|*.stl|")
        filters.Append("SubRip text file (*.srt)|*.srt")
        Return filters.ToString

    End Function


    ''' <summary>
    ''' Renders text (lines separated by vbNewLine) into a transparent bitmap cropped to the text;
    ''' xAlign 0 is left, 2 is centre and 1 is right; boxType above 128 fills a black box, 130 and
    ''' 132 make it opaque, and above 131 it spans the full width; rowNumber lifts the block by
    ''' whole row steps above the baseline margin; xPos and yPos receive the top-left corner of the
    ''' cropped image in the full frame.
    ''' </summary>
    Public Function DrawBitmap(ByVal width As Integer, ByVal height As Integer, ByVal text As String, ByVal textColor As System.Drawing.Color, ByVal boxType As Integer, ByVal xOffset3D As Single, ByVal xAlign As Integer, _
                        Optional ByRef xPos As Integer = 0, Optional ByRef yPos As Integer = 0, Optional ByVal IsItalic As Boolean = False, Optional ByVal rowNumber As Integer = 0) As Bitmap
        Dim clearView As Boolean

        Dim bW As Bitmap
        Dim Gr As Graphics
        Dim blurborder As Boolean
        Dim sY As Single
        Dim vOffset As Integer
        Dim mL As Integer
        Dim mR As Integer
        Dim mB As Integer
        Dim mC As Integer
        Dim mCentre As Integer
        Dim lSp As Integer
        Dim aA As Integer
        Dim padL As Integer
        Dim padR As Integer
        Dim padT As Integer
        Dim padB As Integer
        Dim brightnessOfHue As Integer
        Dim srcWidth As Integer
        Dim srcHeight As Integer
        Dim bmpSourceWidth As Integer
        Dim bmpSourceHeight As Integer
        Dim ascentPixel As Single
        Dim descentPixel As Single
        Dim lineSpacingPixel As Single
        Dim emHeightPixel As Single
        Dim WhiteSolidBrush As SolidBrush
        Dim SolidBrushBackground As Color
        Dim BorderColor As Color
        Dim characterSpacing As Single
        Dim shadowOffsetX As Integer
        Dim shadowOffsetY As Integer
        Dim fontSize As Integer
        Dim borderSize As Integer
        Dim lineJoin As Integer
        Dim BorderSolidBrush As SolidBrush
        Dim SolidBrushBox As SolidBrush
        Dim textStyle As FontStyle
        Dim textBounds As Rectangle

        Dim RenderScaleTransformX As Single
        Dim RenderScaleTransformY As Single

        ' new settings developed in version 1.1
        Dim hScale As Integer = 1 ' used to be a filter variable but now we want hard coded anti-aliasing. 4 = smooth, 1 = normal
        ' new render settings in 1.1
        RenderScaleTransformX = My.Settings.RenderScaleTransformX
        ' When either scale differs from 1.0, both passes set a scaling transform on Gr for every
        ' line.
        RenderScaleTransformY = My.Settings.RenderScaleTransformX

        borderSize = My.Settings.RenderBorderSize

        blurborder = (My.Settings.RenderBorderBlur <> 0) ' true = feathered border
        vOffset = 0 ' verticleoffset - nolonger used
        ' Margins are percentages of the frame turned into pixels measured from the top or left
        ' edge, e.g. a height of 576 and a baseline margin of 10 give mB = CInt(576 * 90 / 100) =
        ' 518.
        mB = CInt(height * (100 - My.Settings.RenderMarginBaseline) / 100)
        mC = CInt(height * My.Settings.RenderMarginCeiling / 100)
        mL = CInt(width * My.Settings.RenderMarginLeft / 100)
        mR = CInt(width * My.Settings.RenderMarginRight / 100)
        mCentre = CInt(My.Settings.RenderMarginCentre)
        lSp = CInt(My.Settings.RenderLineSpacing)
        aA = CInt(My.Settings.RenderAscentAdjust)
        padL = CInt(My.Settings.RenderBoxPadLeft)
        padR = CInt(My.Settings.RenderBoxPadRight)
        padT = CInt(My.Settings.RenderBoxPadTop)
        padB = CInt(My.Settings.RenderBoxPadBottom)
        shadowOffsetX = CInt(My.Settings.RenderBorderOffsetX)
        shadowOffsetY = CInt(My.Settings.RenderBorderOffsetY)
        fontSize = CInt(My.Settings.RenderFontSize)
        lineJoin = CInt(My.Settings.RenderBorderShape)
        BorderColor = My.Settings.RenderBorderColor

        clearView = True
        brightnessOfHue = 200
        characterSpacing = My.Settings.RenderCharacterSpacing

        characterSpacing *= hScale

        srcWidth = width
        srcHeight = height
        bmpSourceWidth = width
        bmpSourceHeight = height
        bmpSourceWidth *= hScale
        bmpSourceHeight *= hScale

        Dim fB As New Font(My.Settings.RenderFontName, fontSize, FontStyle.Regular, GraphicsUnit.Pixel)
        ' fB is pointed at fi or fS in the character loops, so this keeps the font to dispose.
        Dim fRegular As Font = fB
        ' this font is used to measure for bounding boxes. Italics need to be set relative to the other text
        Dim fS As New Font(My.Settings.RenderFontName, fontSize, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim fi As New Font(My.Settings.RenderFontName, fontSize, FontStyle.Italic, GraphicsUnit.Pixel)

        WhiteSolidBrush = New SolidBrush(textColor)

        ' The border brush uses alpha brightnessOfHue (200), and the same colour and level are
        ' passed to SetAlphaLevels3 at the end.
        BorderSolidBrush = New SolidBrush(Color.FromArgb(brightnessOfHue, BorderColor))

        ' Converts the opacity percentage to 0 to 255, e.g. 50 gives CInt(12750 / 100) = 128
        ' because CInt rounds 127.5 to the even value.
        SolidBrushBox = New SolidBrush(Color.FromArgb(CInt((My.Settings.RenderBoxOpacity * 255) / 100), Color.Black))
        If boxType = 130 Or boxType = 132 Then
            SolidBrushBox.Color = Color.FromArgb(255, Color.Black)
        End If

        ' The 32bpp ARGB format keeps the fully transparent clear colour, so only the boxes,
        ' borders and text end up visible.
        bW = New Bitmap(bmpSourceWidth, bmpSourceHeight, Imaging.PixelFormat.Format32bppArgb)
        Gr = Graphics.FromImage(bW)

        ' now work out Font Heights for rendering only
        emHeightPixel = GetPixelsFromDesignUnits(fB.FontFamily.GetEmHeight(fB.Style), fB, Gr.DpiY)
        ascentPixel = GetPixelsFromDesignUnits(fB.FontFamily.GetCellAscent(fB.Style), fB, Gr.DpiY)
        lineSpacingPixel = GetPixelsFromDesignUnits(fB.FontFamily.GetLineSpacing(fB.Style), fB, Gr.DpiY)
        descentPixel = GetPixelsFromDesignUnits(fB.FontFamily.GetCellDescent(fB.Style), fB, Gr.DpiY)

        ' aleading is the part of the line spacing beyond ascent plus descent, and it is added to
        ' the vertical glyph offset sY below.
        Dim aleading As Single = lineSpacingPixel - (ascentPixel + descentPixel)

        SolidBrushBackground = Color.FromArgb(0, 255, 255, 255)

        Gr.Clear(SolidBrushBackground)

        Gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' r keeps one rectangle per line; it gives the blur its start row and gives the crop its
        ' bounds.
        Dim sA() As String = Split(text, vbNewLine)
        Dim r(sA.Length - 1) As Rectangle
        For elCount As Integer = 0 To sA.Length - 1
            ' split into lines to cope with multiple lines per subtitle
            Dim c() As Char = sA(elCount).ToCharArray
            Dim size As Size = GetStringWidth(c, Gr, fB, fi, fS)
            ' Adds characterSpacing once per gap between characters, e.g. 10 characters at spacing
            ' 2 add 18 pixels.
            size.Width = CInt(size.Width + ((c.Length * characterSpacing) - characterSpacing))

            ' we want to try and fit everything into 10 lines.
            Dim newMarginCeiling As Boolean = False
            ' A block that would reach past row 10 is pulled down so it ends at row MAX_LINES and
            ' its first line is pinned to the ceiling, e.g. 3 lines at row 9 become row 8.
            ' rowNumber stays changed for later lines and for the second pass, which repeats the
            ' same test.
            If rowNumber + sA.Length > 10 Then
                rowNumber = MAX_LINES - sA.Length
                newMarginCeiling = True
            End If
            Dim lineCount As Integer = MAX_LINES - sA.Length
            If lineCount <= 0 Then lineCount = 1

            ' ALTERNATE METHOD
            Dim rowStep As Integer = (mB - mC - ((sA.Length * emHeightPixel) - lSp)) / lineCount

            Dim yPosSrc As Single = mB - ((sA.Length * emHeightPixel) - (emHeightPixel * elCount)) - ((rowNumber * rowStep)) - (lSp * ((sA.Length - 1) - elCount))

            'this should force line one at the ceiling margin if it's row Number is higher than 11/5.5
            ' this could only be an issue for existing spt files produced on version 1.0 with more than one line per subtitle. If it all, i think.
            If newMarginCeiling AndAlso elCount = 0 Then yPosSrc = mC
            ' this should stop subtitles going under the ceiling margin. This should only be an issue for SPT imports where the force align is incorrectly set in Spot.
            If yPosSrc < mC Then yPosSrc = mC

            ' sY moves the top of the line to the origin that AddString uses, so that glyphs of
            ' different sizes sit on the same baseline.
            sY = emHeightPixel - fB.Height + aleading + aA - borderSize
            Dim lineY As Integer = CInt(yPosSrc + sY)

            Dim sX As Integer
            If xAlign = 0 Then
                sX = mL ' left
            ElseIf xAlign = 2 Then
                ' Centring uses the whole bitmap width and ignores the left and right margins.
                sX = CInt((bmpSourceWidth - size.Width) / 2) ' center
            ElseIf xAlign = 1 Then
                sX = bmpSourceWidth - mR - size.Width 'right
            End If
            ' the above is default behavior overridden by the force line buttons

            Dim forceAlign As String = lstSubtitle(currentSubtitle).ForcedAlign.Substring(elCount, 1)

            If forceAlign = "1" Then
                sX = mL ' left
            ElseIf forceAlign = "2" Then
                sX = CInt((bmpSourceWidth - size.Width) / 2) ' center
            ElseIf forceAlign = "3" Then
                sX = bmpSourceWidth - mR - size.Width 'right
            End If


            sX += mCentre
            ' xOffset3D is a Single added to an Integer, so the shift is rounded to whole pixels.
            sX += xOffset3D

            ' Scales about an anchor by moving it to the origin, scaling and moving it back. The
            ' anchor is the start of the line for left alignment and the bitmap centre for right
            ' alignment, and the transform stays set for the box and border drawing that follow.
            If Not RenderScaleTransformX = 1.0 Or Not RenderScaleTransformY = 1.0 Then
                Gr.ResetTransform()
                If xAlign = 0 Then
                    Gr.TranslateTransform(-sX, -(lineY + (emHeightPixel - (0))), Drawing2D.MatrixOrder.Append)
                ElseIf xAlign = 1 Then
                    Gr.TranslateTransform(-(bmpSourceWidth / 2), -(lineY + (emHeightPixel - (0))), Drawing2D.MatrixOrder.Append)
                End If
                Gr.ScaleTransform(RenderScaleTransformX, RenderScaleTransformY, Drawing2D.MatrixOrder.Append)
                If xAlign = 0 Then
                    Gr.TranslateTransform(sX, lineY + (emHeightPixel - (0)), Drawing2D.MatrixOrder.Append)
                ElseIf xAlign = 1 Then
                    Gr.TranslateTransform((bmpSourceWidth / 2), lineY + (emHeightPixel - (0)), Drawing2D.MatrixOrder.Append)
                End If
            End If
            ' work out bounding box
            Dim textRect As New Rectangle
            ' The tight box reaches past the text by the padding and the border width on each
            ' side, plus 4 extra pixels of width; the panel variant spans the whole bitmap width.
            If boxType < 132 Then

                textRect.X = sX - padL - borderSize
                textRect.Y = CInt(yPosSrc) - padT
                textRect.Width = size.Width + (padL + padR + (borderSize * 2) + 4)
                textRect.Height = CInt(emHeightPixel) + padT + padB
            ElseIf boxType > 131 Then
                textRect.X = 0
                textRect.Y = CInt(yPosSrc) - padT
                textRect.Width = bmpSourceWidth
                textRect.Height = CInt(emHeightPixel) + padT + padB
            End If

            If xOffset3D <> 0 Then
                ' the above assumes no code that force aligns to width in any way
                textRect.X = (0)
                textRect.Width = bmpSourceWidth
            End If ' xOffset3D

            ' Any forced alignment widens the box to start at 0 and span the width minus both
            ' margins, so the box no longer follows the text width.
            If Not lstSubtitle(currentSubtitle).ForcedAlign = "00000000000" Then
                ' the above assumes code that force aligns to width
                textRect.X = (0)
                textRect.Width = bmpSourceWidth - (mL + mR)
            End If ' lstSubtitle(currentsubtitle).forcealign 
            ' finally, draw boxes or panels
            If boxType > 128 And Not blurborder Then
                If size.Width - ((c.Length * characterSpacing) - characterSpacing) > 0 Then
                    Gr.FillRectangle(SolidBrushBox, textRect)
                End If
            End If ' box

            ' The rectangle is stored even when no box is drawn, because the crop at the end still
            ' needs it.
            r(elCount) = textRect

            ' draw the border now
            Dim sub1 As Boolean = False
            Dim textElement As String = ""
            Dim textWidth As Single = 0
            Dim nextWidth As Single

            ' Each character is added as its own path, moved by the shadow offsets and stroked
            ' with a pen twice the border size; the stroke is centred on the outline, so
            ' borderSize pixels lie on each side of it.
            If borderSize > 0 Then
                For i As Integer = 0 To sA(elCount).Length - 1
                    If c(i) = "<" Then
                        sub1 = True
                        textElement = " "
                        fB = fi
                        textStyle = FontStyle.Italic
                    ElseIf c(i) = ">" Then
                        sub1 = False
                        textElement = " "
                        fB = fS
                        textStyle = FontStyle.Regular
                    Else : textElement = c(i)
                    End If

                    ' This check runs after the marker check for each character, so IsItalic
                    ' decides the font and style the glyph is drawn with.
                    If IsItalic = True Then
                        fB = fi
                        textStyle = FontStyle.Italic
                    Else : fB = fS
                        textStyle = FontStyle.Regular
                    End If

                    ' textWidth adds up each character's measured width plus characterSpacing,
                    ' giving where the next character's path starts.
                    Dim textSize As SizeF = MeasureString(textElement, Gr, fB)


                    Dim sf As StringFormat = StringFormat.GenericTypographic
                    sf.FormatFlags = StringFormatFlags.FitBlackBox
                    Dim p1 As New System.Drawing.Drawing2D.GraphicsPath
                    p1.AddString(textElement, fB.FontFamily, CInt(textStyle), fontSize, New Point(CInt(sX + textWidth + shadowOffsetX), lineY + shadowOffsetY), StringFormat.GenericTypographic) ' was yPosSrc + sY, removed for more accuracy, might need to remove for bottom alignment.
                    Dim BorderpenP1 As New Pen(BorderSolidBrush, borderSize * 2)
                    ' the above makes no sense to me. Why multiply borderSize by two? We've only ever used borderSize 1, but still...
                    BorderpenP1.LineJoin = lineJoin

                    Gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                    Gr.DrawPath(BorderpenP1, p1)
                    BorderpenP1.Dispose()
                    p1.Dispose()

                    nextWidth = textSize.Width
                    textWidth += nextWidth + characterSpacing

                Next i
                nextWidth = 0
                textWidth = 0
            End If

        Next elCount


        ' Blur runs before any text is drawn, so it softens only the borders and boxes; each pass
        ' works on the previous result, starting from the top of the first line's box.
        If blurborder Then
            ' iterative blurring allows feathering
            Dim bM As New Bitmaps.Matrix()
            bM.SetHigh()
            For iter As Integer = 1 To My.Settings.RenderBorderBlur
                bW = BlurBitmapSrc32(bW, bM, 0, r(0).Y, 0, 0)
            Next iter
        End If

        'draw text
        For elCount As Integer = 0 To sA.Length - 1
            Dim c() As Char = sA(elCount).ToCharArray
            Dim size As Size = GetStringWidth(c, Gr, fB, fi, fS)
            size.Width = CInt(size.Width + ((c.Length * characterSpacing) - characterSpacing))

            Dim newMarginCeiling As Boolean = False
            If rowNumber + sA.Length > 10 Then
                rowNumber = MAX_LINES - sA.Length
                newMarginCeiling = True
            End If
            Dim lineCount As Integer = MAX_LINES - sA.Length
            If lineCount <= 0 Then lineCount = 1
            Dim rowStep As Integer = (mB - mC - ((sA.Length * emHeightPixel) - lSp)) / lineCount

            Dim yPosSrc As Single = mB - ((sA.Length * emHeightPixel) - (emHeightPixel * elCount)) - (rowNumber * rowStep) - (lSp * ((sA.Length - 1) - elCount))
            If newMarginCeiling AndAlso elCount = 0 Then yPosSrc = mC
            If yPosSrc < mC Then yPosSrc = mC

            sY = emHeightPixel - fB.Height + aleading + aA - borderSize
            Dim lineY As Integer = CInt(yPosSrc + sY)

            Dim sXsrc As Integer
            If xAlign = 0 Then
                sXsrc = mL ' left
            ElseIf xAlign = 2 Then
                sXsrc = CInt((bmpSourceWidth - size.Width) / 2) ' center
            ElseIf xAlign = 1 Then
                sXsrc = bmpSourceWidth - mR - size.Width 'right
            End If
            ' the above is default behavior overridden by the force line buttons

            Dim forceAlign As String = lstSubtitle(currentSubtitle).ForcedAlign.Substring(elCount, 1)

            If forceAlign = "1" Then
                sXsrc = mL ' left
            ElseIf forceAlign = "2" Then
                sXsrc = CInt((bmpSourceWidth - size.Width) / 2) ' center
            ElseIf forceAlign = "3" Then
                sXsrc = bmpSourceWidth - mR - size.Width 'right
            End If


            sXsrc = sXsrc + mCentre
            sXsrc = sXsrc + xOffset3D

            If Not RenderScaleTransformX = 1.0 Or Not RenderScaleTransformY = 1.0 Then
                Gr.ResetTransform()
                If xAlign = 0 Then
                    Gr.TranslateTransform(-sXsrc, -(lineY + (emHeightPixel - (0))), Drawing2D.MatrixOrder.Append)
                ElseIf xAlign = 1 Then
                    Gr.TranslateTransform(-(bmpSourceWidth / 2), -(lineY + (emHeightPixel - (0))), Drawing2D.MatrixOrder.Append)
                End If
                Gr.ScaleTransform(RenderScaleTransformX, RenderScaleTransformY, Drawing2D.MatrixOrder.Append)
                If xAlign = 0 Then
                    Gr.TranslateTransform(sXsrc, lineY + (emHeightPixel - (0)), Drawing2D.MatrixOrder.Append)
                ElseIf xAlign = 1 Then
                    Gr.TranslateTransform((bmpSourceWidth / 2), lineY + (emHeightPixel - (0)), Drawing2D.MatrixOrder.Append)
                End If
            End If

            Dim sub1 As Boolean = False
            Dim textElement As String = ""
            Dim textWidth As Single = 0
            Dim nextWidth As Single

            For i As Integer = 0 To sA(elCount).Length - 1
                If c(i) = "<" Then
                    sub1 = True
                    textElement = " "
                    fB = fi
                    textStyle = FontStyle.Italic
                ElseIf c(i) = ">" Then
                    sub1 = False
                    textElement = " "
                    fB = fS
                    textStyle = FontStyle.Regular
                Else : textElement = c(i)
                End If

                If IsItalic = True Then
                    fB = fi
                    textStyle = FontStyle.Italic
                Else : fB = fS
                    textStyle = FontStyle.Regular
                End If

                Dim textSize As SizeF = MeasureString(textElement, Gr, fB)

                Dim sf As StringFormat = StringFormat.GenericTypographic
                sf.FormatFlags = StringFormatFlags.FitBlackBox
                Dim p1 As New System.Drawing.Drawing2D.GraphicsPath
                ' The fill has no shadow offsets, so the border sits shifted from the glyph by
                ' RenderBorderOffsetX and RenderBorderOffsetY.
                p1.AddString(textElement, fB.FontFamily, CInt(textStyle), fontSize, New Point(CInt(sXsrc + textWidth), lineY), StringFormat.GenericTypographic)

                Gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                Gr.FillPath(WhiteSolidBrush, p1)
                p1.Dispose()

                nextWidth = textSize.Width
                textWidth += nextWidth + characterSpacing

            Next i

        Next elCount

        ' The crop area is the union of the line rectangles, made taller by 1.5 times the line
        ' spacing plus 4 pixels.
        textBounds = GetTextBounds(r)
        textBounds.Height = textBounds.Height + (lSp * 1.5)
        textBounds.Height = textBounds.Height + 4 ' fixes a small bug due to positioning of source to do with the BlurBitmap routine.
        bW = CropBitmap(bW, textBounds.X, textBounds.Y, textBounds.Width, textBounds.Height)
        bW = SetAlphaLevels3(bW, BorderColor, brightnessOfHue)

        ' Tidy up
        fS.Dispose()
        fi.Dispose()
        fRegular.Dispose()
        Gr.Dispose()
        WhiteSolidBrush.Dispose()
        BorderSolidBrush.Dispose()
        SolidBrushBox.Dispose()

        ' The caller receives the crop's top-left corner in frame coordinates, so it can place the
        ' smaller bitmap where the text was laid out.
        xPos = textBounds.X
        yPos = textBounds.Y

        Return bW
    End Function

    ''' <summary>
    ''' Index into lstSubtitle that DrawBitmap reads to get the forced alignment of the subtitle
    ''' being rendered.
    ''' </summary>
    Public currentSubtitle As Integer
    Public gbTCFrameRate As Single  'default to PAL; alternatives: NTSC@29.97fps or 30fps noDrop
    Public gbDropFrame As Boolean ' used for drop frame timecode 

    ''' <summary>
    ''' Fills FramesIn and FramesOut for every subtitle in place from its TimeIn and TimeOut, using
    ''' CalculateFrames.
    ''' </summary>
    Sub ConvertTimesToFrames()
        For n As Integer = 0 To lstSubtitle.Count - 1
            lstSubtitle(n).FramesIn = CalculateFrames(lstSubtitle(n).TimeIn)
            lstSubtitle(n).FramesOut = CalculateFrames(lstSubtitle(n).TimeOut)
        Next n
    End Sub

    ''' <summary>
    ''' For example, row 0 with 2 lines gives |0 + 2 - 1 - 11| = 10, and row 9 with 2 lines gives 1.
    ''' </summary>
    Public Function GetRowCode(ByVal row As Integer, ByVal lines As Integer) As Integer
        Return Math.Abs((row + lines - 1) - MAX_LINES)

    End Function

    Public Function RowCodeReadable(ByVal rowCode As Integer, ByVal lines As Integer) As Integer

        ' For example, row code 1 with 2 lines gives |11 - 3| = 8.
        Return Math.Abs(MAX_LINES - (rowCode + (lines)))

    End Function

    Public Function Log(ByVal text As String)
        ' Opening the writer with append set to True keeps earlier entries; each line starts with
        ' the current local time and three spaces.
        Dim sw As New StreamWriter(logFileName, True)
        sw.WriteLine(Now & "   " & text)
        sw.Close()
    End Function

    Public videoSourceFileName As String
    Public videoTargetFileName As String
    Public oneFrameinSecs As Single
    Public oneFrameinMS As Single

    Public projectIsDirty As Boolean

End Module
