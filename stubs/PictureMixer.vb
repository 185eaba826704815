' Stand-in for the picture mixer DirectShow filter (PICTUREMIXERLib, a COM library that can't be
' had here). What it does: one video input and one output; it keeps a list of overlay items, each
' with a unique non-zero cookie, a position, an alpha (0 a hole, 256 solid) and a shown flag:
' pictures loaded from a file (at once, so the caller may delete it) or a bitmap handle, and text
' drawn in the font, size and colours given. Every frame that passes through gets each shown item
' drawn on it. Calls may come from any thread.
' What it does not do: the frames stay RGB whatever colour space is asked for (the name is only
' kept), and the extra buffer is only a kept flag.

Namespace PICTUREMIXERLib

    ''' <summary>
    ''' Overlay items sit in one list, and each change to that list, and each frame drawn, takes a
    ''' lock on it. Add hands out cookies from a counter that only goes up, and each lookup by
    ''' cookie throws ArgumentException when no item matches. Receive draws every shown item onto
    ''' the frame's image in the order the items were added, so later items cover earlier ones, and
    ''' then passes the frame on. An alpha below 256 scales the picture's own alpha through a colour
    ''' matrix, and an alpha of 0 or less draws nothing. Text is drawn once into a bitmap when it is
    ''' added, and its size is that bitmap's size.
    ''' </summary>
    Public Structure tagSIZE
        Public cx As Integer
        Public cy As Integer
    End Structure

    Public Enum ITEM_TYPE
        ITEM_IMAGE = 0
        ITEM_TYPE_SIMPLETEXT = 1
        ITEM_TEXT_OUTLINED = 2
    End Enum

    ''' <summary>
    ''' Colours are ARGB; an alpha value of 256 is solid.
    ''' </summary>
    Public Structure OVERLAY_PROPS
        Public bShow As Integer
        Public bsTextString As String
        Public sAlphaValue As Integer
        Public lBackColor As Integer
        Public lForeColor As Integer
        Public lOutColor As Integer
        Public dblOutlineWidth As Double
        Public nPosX As Integer
        Public nPosY As Integer
    End Structure

    Public Interface IPictureMixer2
        Sub AddImage(ByVal bsFileName As String, ByVal nFlags As Integer, ByRef pSize As tagSIZE, ByRef pCookie As UInteger)
        Sub AddImageFromHandle(ByRef hBitmap As Integer, ByVal bsDescription As String, ByVal nPosX As Integer, ByVal nPosY As Integer, ByRef pSize As tagSIZE, ByRef pCookie As UInteger)
        Sub AddOvlText2(ByVal bsText As String, ByVal eType As ITEM_TYPE, ByVal bsFontName As String, ByVal nFontSize As Integer, ByRef pSize As tagSIZE, ByVal lForeColor As Integer, ByVal lBackColor As Integer, ByRef pCookie As UInteger)
        Sub AddOutlinedTextVB(ByVal eType As ITEM_TYPE, ByVal bsFontName As String, ByVal nFontSize As Integer, ByVal nFontStyle As Integer, ByRef pProps As OVERLAY_PROPS, ByRef pSize As tagSIZE, ByRef pCookie As UInteger)
        Sub ShowItem(ByVal nCookie As UInteger, ByVal bShow As Integer)
        Sub SetItemAlpha(ByVal nCookie As UInteger, ByVal nAlpha As Integer)
        Sub GetItemAlpha(ByVal nCookie As UInteger, ByRef pAlpha As Integer)
        Sub SetItemPos(ByVal nCookie As UInteger, ByVal nPosX As Integer, ByVal nPosY As Integer)
        Sub SetItemPos2(ByVal nCookie As UInteger, ByVal nPosX As Integer, ByVal nPosY As Integer)
        Sub GetItemPos(ByVal nCookie As UInteger, ByRef pPosX As Integer, ByRef pPosY As Integer)
        Sub GetItemSize(ByVal nCookie As UInteger, ByRef pSize As tagSIZE)
        Sub GetItemCount(ByRef pCount As Integer)
        Sub GetItemInfo(ByVal nIndex As Integer, ByRef pCookie As UInteger, ByRef pbsDescription As String, ByRef pType As ITEM_TYPE)
        Sub RemoveItem(ByVal nCookie As UInteger)
        Sub RemoveAllItems()
        Sub UseExtraBuffer(ByVal bUse As Integer)
        Sub SetColorSpace(ByVal bsColorSpace As String)
        Sub GetColorSpace(ByRef pbsColorSpace As String)
    End Interface

    Friend Class OverlayItem
        Public Cookie As UInteger
        Public Type As ITEM_TYPE
        Public Description As String
        Public Picture As Bitmap
        Public X As Integer
        Public Y As Integer
        Public Alpha As Integer = 256
        Public Shown As Boolean
    End Class

    Public Class CoPictureMixerClass
        Inherits FilterBase
        Implements IPictureMixer2

        Private ReadOnly items As New List(Of OverlayItem)
        Private nextCookie As UInteger = 1
        Private extraBuffer As Integer
        Private colorSpace As String = "RGB"

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Video)
            AddPin(PinDirection.Output, MediaKind.Video)
        End Sub

        Friend Overrides Sub Receive(ByVal pin As Pin, ByVal frame As Sample)
            SyncLock items
                Using g As Graphics = Graphics.FromImage(frame.Image)
                    For Each item As OverlayItem In items
                        If item.Shown Then DrawItem(g, item)
                    Next
                End Using
            End SyncLock
            Deliver(frame)
        End Sub

        Private Shared Sub DrawItem(ByVal g As Graphics, ByVal item As OverlayItem)
            Dim target As New Rectangle(item.X, item.Y, item.Picture.Width, item.Picture.Height)
            If item.Alpha >= 256 Then
                g.DrawImage(item.Picture, target)
            ElseIf item.Alpha > 0 Then
                Dim matrix As New ColorMatrix With {.Matrix33 = item.Alpha / 256.0F}
                Using attributes As New ImageAttributes
                    attributes.SetColorMatrix(matrix)
                    g.DrawImage(item.Picture, target, 0, 0, item.Picture.Width, item.Picture.Height, GraphicsUnit.Pixel, attributes)
                End Using
            End If
        End Sub

        Private Function Add(ByVal item As OverlayItem, ByRef pSize As tagSIZE, ByRef pCookie As UInteger) As OverlayItem
            SyncLock items
                item.Cookie = nextCookie
                nextCookie += 1UI
                items.Add(item)
            End SyncLock
            pSize.cx = item.Picture.Width
            pSize.cy = item.Picture.Height
            pCookie = item.Cookie
            Return item
        End Function

        Private Function Find(ByVal nCookie As UInteger) As OverlayItem
            SyncLock items
                Dim item As OverlayItem = items.Find(Function(i) i.Cookie = nCookie)
                If item Is Nothing Then Throw New ArgumentException("No item has the cookie " & nCookie & ".")
                Return item
            End SyncLock
        End Function

        ''' <summary>
        ''' Draws the text into a picture of its own size: a box in the back colour, an outline in
        ''' the outline colour where the width is above 0, then the text.
        ''' </summary>
        Private Shared Function DrawText(ByVal text As String, ByVal fontName As String, ByVal fontSize As Integer, ByVal style As FontStyle,
                                         ByVal fore As Color, ByVal back As Color, ByVal outline As Color, ByVal outlineWidth As Single) As Bitmap
            Using family As New FontFamily(fontName), path As New GraphicsPath
                path.AddString(If(text, ""), family, CInt(style), fontSize, New Point(0, 0), StringFormat.GenericTypographic)
                Dim pad As Integer = CInt(Math.Ceiling(outlineWidth)) + 2
                Dim bounds As RectangleF = path.GetBounds()
                Dim picture As New Bitmap(Math.Max(1, CInt(Math.Ceiling(bounds.Right)) + 2 * pad), Math.Max(1, CInt(Math.Ceiling(Math.Max(bounds.Bottom, fontSize))) + 2 * pad), PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(picture)
                    g.SmoothingMode = SmoothingMode.AntiAlias
                    g.Clear(back)
                    g.TranslateTransform(pad, pad)
                    If outlineWidth > 0 Then
                        Using pen As New Pen(outline, 2 * outlineWidth) With {.LineJoin = LineJoin.Round}
                            g.DrawPath(pen, path)
                        End Using
                    End If
                    Using brush As New SolidBrush(fore)
                        g.FillPath(brush, path)
                    End Using
                End Using
                Return picture
            End Using
        End Function

        Public Sub AddImage(ByVal bsFileName As String, ByVal nFlags As Integer, ByRef pSize As tagSIZE, ByRef pCookie As UInteger) Implements IPictureMixer2.AddImage
            Dim picture As Bitmap
            Using stream As IO.FileStream = IO.File.OpenRead(bsFileName), loaded As Image = Image.FromStream(stream)
                picture = New Bitmap(loaded)
            End Using
            Add(New OverlayItem With {.Type = ITEM_TYPE.ITEM_IMAGE, .Description = bsFileName, .Picture = picture}, pSize, pCookie)
        End Sub

        Public Sub AddImageFromHandle(ByRef hBitmap As Integer, ByVal bsDescription As String, ByVal nPosX As Integer, ByVal nPosY As Integer, ByRef pSize As tagSIZE, ByRef pCookie As UInteger) Implements IPictureMixer2.AddImageFromHandle
            Dim picture As Bitmap = Image.FromHbitmap(New IntPtr(hBitmap))
            Add(New OverlayItem With {.Type = ITEM_TYPE.ITEM_IMAGE, .Description = bsDescription, .Picture = picture, .X = nPosX, .Y = nPosY}, pSize, pCookie)
        End Sub

        ''' <summary>
        ''' The colours are RGB and solid; an outlined item is drawn in the back colour round the
        ''' text instead of a box. The item is hidden until ShowItem.
        ''' </summary>
        Public Sub AddOvlText2(ByVal bsText As String, ByVal eType As ITEM_TYPE, ByVal bsFontName As String, ByVal nFontSize As Integer, ByRef pSize As tagSIZE, ByVal lForeColor As Integer, ByVal lBackColor As Integer, ByRef pCookie As UInteger) Implements IPictureMixer2.AddOvlText2
            Dim fore As Color = Color.FromArgb(255, Color.FromArgb(lForeColor))
            Dim back As Color = Color.FromArgb(255, Color.FromArgb(lBackColor))
            Dim picture As Bitmap
            If eType = ITEM_TYPE.ITEM_TEXT_OUTLINED Then
                picture = DrawText(bsText, bsFontName, nFontSize, FontStyle.Regular, fore, Color.Transparent, back, 1)
            Else
                picture = DrawText(bsText, bsFontName, nFontSize, FontStyle.Regular, fore, back, Color.Transparent, 0)
            End If
            Add(New OverlayItem With {.Type = eType, .Description = bsText, .Picture = picture}, pSize, pCookie)
        End Sub

        ''' <summary>
        ''' Text with the colours, outline, alpha, position and shown flag of pProps; nFontStyle
        ''' takes FontStyle bits. A simple text item gets no outline.
        ''' </summary>
        Public Sub AddOutlinedTextVB(ByVal eType As ITEM_TYPE, ByVal bsFontName As String, ByVal nFontSize As Integer, ByVal nFontStyle As Integer, ByRef pProps As OVERLAY_PROPS, ByRef pSize As tagSIZE, ByRef pCookie As UInteger) Implements IPictureMixer2.AddOutlinedTextVB
            Dim outlineWidth As Single = 0
            If eType = ITEM_TYPE.ITEM_TEXT_OUTLINED Then outlineWidth = CSng(pProps.dblOutlineWidth)
            Dim picture As Bitmap = DrawText(pProps.bsTextString, bsFontName, nFontSize, CType(nFontStyle, FontStyle), Color.FromArgb(pProps.lForeColor), Color.FromArgb(pProps.lBackColor), Color.FromArgb(pProps.lOutColor), outlineWidth)
            Add(New OverlayItem With {.Type = eType, .Description = pProps.bsTextString, .Picture = picture, .X = pProps.nPosX, .Y = pProps.nPosY,
                                      .Alpha = pProps.sAlphaValue, .Shown = pProps.bShow <> 0}, pSize, pCookie)
        End Sub

        Public Sub ShowItem(ByVal nCookie As UInteger, ByVal bShow As Integer) Implements IPictureMixer2.ShowItem
            Find(nCookie).Shown = bShow <> 0
        End Sub

        Public Sub SetItemAlpha(ByVal nCookie As UInteger, ByVal nAlpha As Integer) Implements IPictureMixer2.SetItemAlpha
            Find(nCookie).Alpha = Math.Max(0, Math.Min(256, nAlpha))
        End Sub

        Public Sub GetItemAlpha(ByVal nCookie As UInteger, ByRef pAlpha As Integer) Implements IPictureMixer2.GetItemAlpha
            pAlpha = Find(nCookie).Alpha
        End Sub

        Public Sub SetItemPos(ByVal nCookie As UInteger, ByVal nPosX As Integer, ByVal nPosY As Integer) Implements IPictureMixer2.SetItemPos
            Dim item As OverlayItem = Find(nCookie)
            SyncLock items
                item.X = nPosX
                item.Y = nPosY
            End SyncLock
        End Sub

        Public Sub SetItemPos2(ByVal nCookie As UInteger, ByVal nPosX As Integer, ByVal nPosY As Integer) Implements IPictureMixer2.SetItemPos2
            SetItemPos(nCookie, nPosX, nPosY)
        End Sub

        Public Sub GetItemPos(ByVal nCookie As UInteger, ByRef pPosX As Integer, ByRef pPosY As Integer) Implements IPictureMixer2.GetItemPos
            Dim item As OverlayItem = Find(nCookie)
            pPosX = item.X
            pPosY = item.Y
        End Sub

        Public Sub GetItemSize(ByVal nCookie As UInteger, ByRef pSize As tagSIZE) Implements IPictureMixer2.GetItemSize
            Dim item As OverlayItem = Find(nCookie)
            pSize.cx = item.Picture.Width
            pSize.cy = item.Picture.Height
        End Sub

        Public Sub GetItemCount(ByRef pCount As Integer) Implements IPictureMixer2.GetItemCount
            SyncLock items
                pCount = items.Count
            End SyncLock
        End Sub

        ''' <summary>
        ''' The item at nIndex (from 0) in the order they were added.
        ''' </summary>
        Public Sub GetItemInfo(ByVal nIndex As Integer, ByRef pCookie As UInteger, ByRef pbsDescription As String, ByRef pType As ITEM_TYPE) Implements IPictureMixer2.GetItemInfo
            SyncLock items
                Dim item As OverlayItem = items(nIndex)
                pCookie = item.Cookie
                pbsDescription = item.Description
                pType = item.Type
            End SyncLock
        End Sub

        Public Sub RemoveItem(ByVal nCookie As UInteger) Implements IPictureMixer2.RemoveItem
            Dim item As OverlayItem = Find(nCookie)
            SyncLock items
                items.Remove(item)
            End SyncLock
            item.Picture.Dispose()
        End Sub

        Public Sub RemoveAllItems() Implements IPictureMixer2.RemoveAllItems
            SyncLock items
                For Each item As OverlayItem In items
                    item.Picture.Dispose()
                Next
                items.Clear()
            End SyncLock
        End Sub

        Public Sub UseExtraBuffer(ByVal bUse As Integer) Implements IPictureMixer2.UseExtraBuffer
            extraBuffer = bUse
        End Sub

        ''' <summary>
        ''' "RGB" or "YUV"; empty asks for the default, RGB.
        ''' </summary>
        Public Sub SetColorSpace(ByVal bsColorSpace As String) Implements IPictureMixer2.SetColorSpace
            Dim name As String = If(bsColorSpace, "").ToUpperInvariant()
            If name = "" Then name = "RGB"
            If name <> "RGB" AndAlso name <> "YUV" Then Throw New ArgumentException("The colour space must be RGB or YUV.")
            colorSpace = name
        End Sub

        Public Sub GetColorSpace(ByRef pbsColorSpace As String) Implements IPictureMixer2.GetColorSpace
            pbsColorSpace = colorSpace
        End Sub
    End Class

End Namespace
