' Image helpers built on GDI+ that convert pixel formats, recolour, blur, crop, resize and combine
' bitmaps. Most per-pixel methods follow one pattern: LockBits in a fixed pixel format,
' Marshal.Copy the rows into a managed byte array, edit the bytes in B, G, R(, A) order, copy the
' array back and UnlockBits. The caller's bitmap is therefore changed, and the same object is
' returned. Many of them use the colour of pixel (0, 0) as the background key. The blur methods
' apply the 3×3 weights of a Matrix, reading from a cloned copy so every output sees unmodified
' neighbours, and they never write the outermost rows and columns. Redrawing methods such as the
' resizers and format converters return a new bitmap instead and leave the source as it was.
Option Strict On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Text

Public Module Bitmaps

    Private Declare Function GetTickCount Lib "Kernel32" () As Integer

    ''' <summary>
    ''' Shared lock taken by BlurBitmapSrc, BlurBitmapSrc32 and CombineBitmapPixels around their
    ''' pixel loops and write-back; their LockBits calls, and all the other methods, run outside it.
    ''' </summary>
    Private SyncLockBitmaps As New Object()

    ''' <summary>
    ''' Redraws the whole source at its own size onto a new 24bpp canvas, which has no alpha
    ''' channel; the source is left unchanged and the Graphics is disposed before the bitmap is
    ''' returned.
    ''' </summary>
    Public Function Make24BitRGB(ByVal b As Bitmap) As Bitmap
        ' Create a 24-bit bitmap 
        Dim bmp As New Bitmap(b.Width, b.Height, PixelFormat.Format24bppRgb)

        ' Create a Graphics object that refers to the bitmap. 
        Dim gr As Graphics = Graphics.FromImage(bmp)

        ' Copy the image.

        gr.DrawImage(b, 0, 0, b.Width, b.Height)
        gr.Dispose()

        Return bmp
    End Function

    ''' <summary>
    ''' Same redraw as Make24BitRGB but into 32bpp ARGB, so the result has an alpha byte for the
    ''' methods below that read and write byte 3 of each pixel.
    ''' </summary>
    Public Function Make32BitARGB(ByVal b As Bitmap) As Bitmap
        ' Create a 32-bit bitmap 
        Dim bmp As New Bitmap(b.Width, b.Height, PixelFormat.Format32bppArgb)

        ' Create a Graphics object that refers to the bitmap. 
        Dim gr As Graphics = Graphics.FromImage(bmp)

        ' Copy the image.

        gr.DrawImage(b, 0, 0, b.Width, b.Height)
        gr.Dispose()

        Return bmp
    End Function

    ''' <summary>
    ''' Returns a new indexed bitmap; b itself is not modified.
    ''' </summary>
    Public Function Make8BitPNG(ByVal b As Bitmap) As Bitmap
        ' Create a 8-bit copy. No Graphics can be made on an indexed bitmap, so Clone converts it.
        Dim bmp As Bitmap = b.Clone(New Rectangle(0, 0, b.Width, b.Height), PixelFormat.Format8bppIndexed)

        Return bmp
    End Function

    ''' <summary>
    ''' Thresholds the bitmap in place against its top-left colour: pixels equal to it in all four
    ''' channels become opaque white, and every other pixel becomes opaque black.
    ''' </summary>
    Public Function MakeBlackAndWhite32Bit(ByVal b As Bitmap) As Bitmap
        Dim bm_data As BitmapData
        Dim index As Integer

        Dim topLeft As Color
        Dim curColor As Color

        ' Read before LockBits, while the bitmap is not yet locked; this ARGB value is the key
        ' that every pixel is compared with.
        topLeft = b.GetPixel(0, 0)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        ' A 32bpp row is 4 × width bytes with no padding, so Size covers exactly the pixels and
        ' the loop below can walk the array flat in 4-byte steps.
        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        For index = 0 To Size - 1 Step 4
            ' Bytes are stored B, G, R, A, so they are read back to front to build the ARGB
            ' colour; a pixel matches only if its alpha also equals the key's.
            curColor = Color.FromArgb(pixels(index + 3), pixels(index + 2), pixels(index + 1), pixels(index + 0))

            If curColor = topLeft Then
                pixels(index + 0) = 255
                pixels(index + 1) = 255
                pixels(index + 2) = 255
                pixels(index + 3) = 255
            Else
                pixels(index + 0) = 0
                pixels(index + 1) = 0
                pixels(index + 2) = 0
                pixels(index + 3) = 255
            End If
        Next

        ' The array is only a copy, so writing it back before UnlockBits is what commits the
        ' changes to b.
        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function

    ''' <summary>
    ''' Same white/black threshold as MakeBlackAndWhite32Bit, but through a 24bpp lock, so alpha is
    ''' neither read nor written and the rows carry padding.
    ''' </summary>
    Public Function MakeBlackAndWhite24Bit(ByVal b As Bitmap) As Bitmap
        Dim bm_data As BitmapData
        Dim index As Integer

        Dim topLeft As Color
        Dim curColor As Color

        topLeft = b.GetPixel(0, 0)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            ' If b is stored in another format, GDI+ converts it for the lock and converts the
            ' edited bytes back on UnlockBits.
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        ' Stride is width × 3 rounded up to a multiple of 4; for a width of 5 that is 15 bytes of
        ' pixels plus 1 padding byte, so stride is 16.
        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        ' Row by row, so the padding at the end of each row is skipped.
        For y As Integer = 0 To b.Height - 1
            ' For width 5, stride 16 and y = 1 the range is 16 to 30 in steps of 3, visiting the
            ' pixels that start at 16, 19, 22, 25 and 28 and leaving padding byte 31 alone.
            For index = y * stride To y * stride + b.Width * 3 - 1 Step 3
                ' The three-argument FromArgb gives alpha 255, so a match is only possible when
                ' the top-left colour reported by GetPixel is opaque.
                curColor = Color.FromArgb(pixels(index + 2), pixels(index + 1), pixels(index + 0))

                If curColor = topLeft Then
                    pixels(index + 0) = 255
                    pixels(index + 1) = 255
                    pixels(index + 2) = 255
                Else
                    pixels(index + 0) = 0
                    pixels(index + 1) = 0
                    pixels(index + 2) = 0
                End If
            Next
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function

    ''' <summary>
    ''' Convolves b with the 3×3 weights of m through a 24bpp lock and writes the result back into
    ''' b. It then returns a separate 32bpp copy, which LastPass further turns into a black alpha
    ''' mask.
    ''' </summary>
    Public Function BlurBitmap(ByVal b As Bitmap, ByVal m As Matrix, ByVal LastPass As Boolean) As Bitmap
        Dim v As Integer
        Dim bm_data As BitmapData
        Dim bm_data2 As BitmapData
        ' The clone is the read-only source of the convolution, so each output pixel is computed
        ' from original neighbours rather than from pixels already blurred in this pass.
        Dim bSrc As Bitmap = CType(b.Clone, Bitmap)
        Dim Bytes As Integer
        Dim index As Integer

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        End With

        With bSrc
            Dim rect As New Rectangle(0, 0, bSrc.Width, bSrc.Height)
            bm_data2 = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim stride2 As Integer = stride * 2 'leave top and bottom rows
        Dim Scan0 As IntPtr = bm_data.Scan0
        Dim Scan02 As IntPtr = bm_data2.Scan0

        Bytes = b.Height * bm_data.Stride
        Dim pixels(Bytes - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Bytes)

        Dim pixels2(Bytes - 1) As Byte
        Marshal.Copy(Scan02, pixels2, 0, Bytes)

        ' Row step taken after the inner loop. The inner loop advances (width − 2) × 3 bytes, and
        ' adding stride − width × 3 + 6 lands index on the start of the next row. For width 10 and
        ' stride 32 that is 24 + 8 = 32.
        Dim nOffset As Integer = stride - b.Width * 3 + 6
        ' Window origins run over width − 2 columns and height − 2 rows, so every 3×3 window stays
        ' inside the image and the outer ring of pixels keeps its value.
        Dim nWidth As Integer = b.Width - 2
        Dim nHeight As Integer = b.Height - 2

        ' index is the byte of the window's top-left pixel and starts at 0; the pixel written is
        ' the window centre, one stride down and 3 bytes across.
        For y = 0 To nHeight - 1
            For x = 0 To nWidth - 1
                ' Red channel, byte 2 of each BGR pixel: the weighted sum of the nine neighbours,
                ' divided by Factor and shifted by Offset. / yields a Double and CType rounds it
                ' to the nearest Integer, with halves going to even. With SetAll(4), Factor is 16:
                ' a flat area of 100 stays 100, and a sum of 1608 gives 100.5, which rounds to
                ' 100. Factor must be nonzero, because the infinity or NaN from a zero divisor
                ' cannot be converted to Integer.
                v = CType(((((CType(pixels2(index + 2), Integer) * m.TopLeft) + (CType(pixels2(index + 5), Integer) * m.TopMid) + _
                        (CType(pixels2(index + 8), Integer) * m.TopRight) + (CType(pixels2(index + 2 + stride), Integer) * m.MidLeft) + _
                        (CType(pixels2(index + 5 + stride), Integer) * m.Pixel) + (CType(pixels2(index + 8 + stride), Integer) * m.MidRight) + _
                        (CType(pixels2(index + 2 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(index + 5 + stride2), Integer) * m.BottomMid) + _
                        (CType(pixels2(index + 8 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                ' Clamped to the byte range, since negative weights such as those of Sharpen can
                ' push the result below 0 or above 255.
                If v < 0 Then v = 0
                If v > 255 Then v = 255
                pixels(index + 5 + stride) = CType(v, Byte)

                ' Green channel, same weights, byte 1 of each pixel.
                v = CType(((((CType(pixels2(index + 1), Integer) * m.TopLeft) + (CType(pixels2(index + 4), Integer) * m.TopMid) + _
                        (CType(pixels2(index + 7), Integer) * m.TopRight) + (CType(pixels2(index + 1 + stride), Integer) * m.MidLeft) + _
                        (CType(pixels2(index + 4 + stride), Integer) * m.Pixel) + (CType(pixels2(index + 7 + stride), Integer) * m.MidRight) + _
                        (CType(pixels2(index + 1 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(index + 4 + stride2), Integer) * m.BottomMid) + _
                        (CType(pixels2(index + 7 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                If v < 0 Then v = 0
                If v > 255 Then v = 255
                pixels(index + 4 + stride) = CType(v, Byte)

                ' Blue channel, byte 0 of each pixel.
                v = CType(((((CType(pixels2(index + 0), Integer) * m.TopLeft) + (CType(pixels2(index + 3), Integer) * m.TopMid) + _
                        (CType(pixels2(index + 6), Integer) * m.TopRight) + (CType(pixels2(index + 0 + stride), Integer) * m.MidLeft) + _
                        (CType(pixels2(index + 3 + stride), Integer) * m.Pixel) + (CType(pixels2(index + 6 + stride), Integer) * m.MidRight) + _
                        (CType(pixels2(index + 0 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(index + 3 + stride2), Integer) * m.BottomMid) + _
                        (CType(pixels2(index + 6 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                If v < 0 Then v = 0
                If v > 255 Then v = 255
                pixels(index + 3 + stride) = CType(v, Byte)

                index += 3
            Next
            index += nOffset
        Next

        ' b now holds the blurred 24-bit pixels, so the caller's bitmap changes even though a
        ' different bitmap is returned.
        Marshal.Copy(pixels, 0, Scan0, Bytes)
        b.UnlockBits(bm_data)
        ' The clone served only as the convolution source and is unlocked and disposed here.
        bSrc.UnlockBits(bm_data2)
        bSrc.Dispose()

        Dim bm As Bitmap
        ' Redrawn into 32bpp so the pass below has an alpha byte to set.
        bm = New Bitmap(b.Width, b.Height, PixelFormat.Format32bppArgb)

        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.CompositingQuality = CompositingQuality.HighQuality
        gr.InterpolationMode = InterpolationMode.HighQualityBicubic

        ' Copy the image.
        gr.DrawImage(b, 0, 0, b.Width, b.Height)
        gr.Dispose()

        ' The key is read from b after UnlockBits, so b is no longer locked when it is read. A
        ' pixel of bm equal to it in all four channels counts as background.
        Dim c As Color = b.GetPixel(0, 0)

        ' Get the image attributes.
        Dim bm_data3 As BitmapData
        With bm
            Dim rect As New Rectangle(0, 0, bm.Width, bm.Height)
            bm_data3 = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride3 As Integer = bm_data3.Stride
        Bytes = bm.Height * bm_data3.Stride
        Dim Scan03 As IntPtr = bm_data3.Scan0
        Dim pixels3(Bytes - 1) As Byte
        Marshal.Copy(bm_data3.Scan0, pixels3, 0, Bytes)
        Dim curColor As Color

        ' Without LastPass, the 32bpp copy is returned as drawn. With it, background pixels keep
        ' their colour but get alpha 0, and all others become black with alpha 255 minus their
        ' blue byte, capped at m.AlphaCeiling: blue 55 gives 200, and a ceiling of 180 lowers that
        ' to 180. None of the Matrix preset methods set AlphaCeiling, so at its default of 0 every
        ' non-background pixel gets alpha 0.
        If LastPass Then
            For index = 0 To Bytes - 1 Step 4
                curColor = Color.FromArgb(pixels3(index + 3), pixels3(index + 2), pixels3(index + 1), pixels3(index + 0))

                If curColor = c Then
                    pixels3(index + 3) = 0
                Else
                    v = 255 - pixels3(index + 0)
                    If v > m.AlphaCeiling Then
                        v = m.AlphaCeiling
                    End If
                    pixels3(index + 3) = CType(v, Byte)
                    pixels3(index + 2) = 0
                    pixels3(index + 1) = 0
                    pixels3(index + 0) = 0
                End If
            Next
        End If

        ' The array is written back before UnlockBits even when LastPass is false and no byte was
        ' changed.
        Marshal.Copy(pixels3, 0, Scan03, Bytes)

        ' Unlock the image.
        bm.UnlockBits(bm_data3)

        Return bm
    End Function

    ''' <summary>
    ''' Same convolution as the first stage of BlurBitmap, done in place on b and optionally limited
    ''' to a rectangle of window origins; it returns b itself, with no 32bpp copy and no alpha pass.
    ''' </summary>
    Public Function BlurBitmapSrc(ByVal b As Bitmap, ByVal m As Matrix, Optional ByVal xStart As Integer = 0, Optional ByVal yStart As Integer = 0, Optional ByVal xWidth As Integer = 0, Optional ByVal yHeight As Integer = 0) As Bitmap
        Dim v As Integer
        Dim bm_data, bm_data2 As BitmapData
        Dim bSrc As Bitmap = CType(b.Clone, Bitmap)
        Dim Bytes As Integer
        Dim strideBytes As Integer

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        End With

        With bSrc
            Dim rect As New Rectangle(0, 0, bSrc.Width, bSrc.Height)
            bm_data2 = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim stride2 As Integer = stride * 2 'leave top and bottom rows
        Dim Scan0 As IntPtr = bm_data.Scan0
        Dim Scan02 As IntPtr = bm_data2.Scan0

        Bytes = b.Height * bm_data.Stride
        Dim pixels(Bytes - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Bytes)

        Dim pixels2(Bytes - 1) As Byte
        Marshal.Copy(Scan02, pixels2, 0, Bytes)

        Dim nOffset As Integer
        ' Full-image bounds by default. A nonzero xWidth or yHeight below replaces them with
        ' xStart + xWidth or yStart + yHeight, an exclusive end counted in window origins.
        Dim nWidth As Integer = b.Width - 2
        Dim nHeight As Integer = b.Height - 2
        ' Byte of the first window's top-left pixel; window (x, y) writes its centre pixel (x + 1,
        ' y + 1). With xStart 4, yStart 2 and stride 32 this is 2 × 32 + 4 × 3 = 76, and the first
        ' pixel changed is (5, 3).
        strideBytes = yStart * stride + xStart * 3

        'crop the render to the changed pixels
        If xWidth > 0 Then nWidth = xStart + xWidth
        If yHeight > 0 Then nHeight = yStart + yHeight
        ' From the end of one row's windows to xStart on the next row.
        nOffset = stride - (nWidth - xStart) * 3

        ' Only the loops and the write-back are inside the shared lock; the clone and both
        ' LockBits calls above are not.
        SyncLock SyncLockBitmaps
            For y = yStart To nHeight - 1
                For x = xStart To nWidth - 1
                    ' Red, green and blue are computed as in BlurBitmap, with strideBytes in place
                    ' of index; byte 2 is red here too.
                    v = CType(((((CType(pixels2(strideBytes + 2), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 5), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 8), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 2 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 5 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 8 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 2 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 5 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 8 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 5 + stride) = CType(v, Byte)

                    v = CType(((((CType(pixels2(strideBytes + 1), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 4), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 7), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 1 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 4 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 7 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 1 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 4 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 7 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 4 + stride) = CType(v, Byte)

                    v = CType(((((CType(pixels2(strideBytes + 0), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 3), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 6), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 0 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 3 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 6 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 0 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 3 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 6 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 3 + stride) = CType(v, Byte)

                    strideBytes += 3
                Next
                strideBytes += nOffset
            Next

            ' b receives the blurred bytes before its UnlockBits, and the clone is disposed only
            ' after it has been unlocked.
            Marshal.Copy(pixels, 0, Scan0, Bytes)
            b.UnlockBits(bm_data)
            bSrc.UnlockBits(bm_data2)
            bSrc.Dispose()
        End SyncLock

        Return b
    End Function

    ''' <summary>
    ''' 32bpp form of BlurBitmapSrc: each pixel is 4 bytes, and all four channels, alpha included,
    ''' go through the same weights, so transparency is blurred as well.
    ''' </summary>
    Public Function BlurBitmapSrc32(ByVal b As Bitmap, ByVal m As Matrix, Optional ByVal xStart As Integer = 0, Optional ByVal yStart As Integer = 0, Optional ByVal xWidth As Integer = 0, Optional ByVal yHeight As Integer = 0) As Bitmap
        Dim v As Integer
        Dim bm_data, bm_data2 As BitmapData
        Dim bSrc As Bitmap = CType(b.Clone, Bitmap)
        Dim Bytes As Integer
        Dim strideBytes As Integer

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        With bSrc
            Dim rect As New Rectangle(0, 0, bSrc.Width, bSrc.Height)
            bm_data2 = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim stride2 As Integer = stride * 2 'leave top and bottom rows
        Dim Scan0 As IntPtr = bm_data.Scan0
        Dim Scan02 As IntPtr = bm_data2.Scan0

        Bytes = b.Height * bm_data.Stride
        Dim pixels(Bytes - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Bytes)

        Dim pixels2(Bytes - 1) As Byte
        Marshal.Copy(Scan02, pixels2, 0, Bytes)

        Dim nOffset As Integer
        Dim nWidth As Integer = b.Width - 2
        Dim nHeight As Integer = b.Height - 2
        ' First window's top-left byte at 4 bytes per pixel; xStart 4 and yStart 2 on a
        ' 20-pixel-wide image (stride 80) give 2 × 80 + 16 = 176.
        strideBytes = yStart * stride + xStart * 4

        'crop the render to the changed pixels
        If xWidth > 0 Then nWidth = xStart + xWidth
        If yHeight > 0 Then nHeight = yStart + yHeight
        ' 32bpp rows have no padding, so stride is 4 × width. Over the full width this step is 8
        ' bytes, the two skipped border pixels; a crop also skips the columns outside it.
        nOffset = stride - (nWidth - xStart) * 4

        SyncLock SyncLockBitmaps
            For y = yStart To nHeight - 1
                For x = xStart To nWidth - 1
                    ' Red is byte 2 of each BGRA pixel, and the window's three columns are 4 bytes
                    ' apart, hence offsets 2, 6 and 10.
                    v = CType(((((CType(pixels2(strideBytes + 2), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 6), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 10), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 2 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 6 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 10 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 2 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 6 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 10 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 6 + stride) = CType(v, Byte)

                    v = CType(((((CType(pixels2(strideBytes + 1), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 5), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 9), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 1 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 5 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 9 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 1 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 5 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 9 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 5 + stride) = CType(v, Byte)

                    v = CType(((((CType(pixels2(strideBytes + 0), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 4), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 8), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 0 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 4 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 8 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 0 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 4 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 8 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 4 + stride) = CType(v, Byte)

                    ' Alpha, byte 3: the 24-bit variants have no such byte, and BlurBitmapText
                    ' skips it.
                    v = CType(((((CType(pixels2(strideBytes + 3), Integer) * m.TopLeft) + (CType(pixels2(strideBytes + 7), Integer) * m.TopMid) + _
                            (CType(pixels2(strideBytes + 11), Integer) * m.TopRight) + (CType(pixels2(strideBytes + 3 + stride), Integer) * m.MidLeft) + _
                            (CType(pixels2(strideBytes + 7 + stride), Integer) * m.Pixel) + (CType(pixels2(strideBytes + 11 + stride), Integer) * m.MidRight) + _
                            (CType(pixels2(strideBytes + 3 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(strideBytes + 7 + stride2), Integer) * m.BottomMid) + _
                            (CType(pixels2(strideBytes + 11 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                    If v < 0 Then v = 0
                    If v > 255 Then v = 255
                    pixels(strideBytes + 7 + stride) = CType(v, Byte)

                    strideBytes += 4
                Next
                strideBytes += nOffset
            Next

            Marshal.Copy(pixels, 0, Scan0, Bytes)
            b.UnlockBits(bm_data)
            bSrc.UnlockBits(bm_data2)
            bSrc.Dispose()
        End SyncLock

        Return b
    End Function

    ''' <summary>
    ''' Builds a new 32bpp bitmap the size of bColorOne. Its B, G and R bytes are the bitwise XOR of
    ''' the two inputs, and its alpha is the larger of their alphas. Bytes are paired by offset, so
    ''' bColorTwo needs at least as many bytes as bColorOne, and equal widths keep each pair on the
    ''' same pixel.
    ''' </summary>
    Public Function CombineBitmapPixels(ByVal bColorOne As Bitmap, ByVal bColorTwo As Bitmap, ByVal colorOne As Color) As Bitmap
        Dim bColorDest As Bitmap = New Bitmap(bColorOne.Width, bColorOne.Height, PixelFormat.Format32bppArgb)
        Dim bm_dataColorOne As BitmapData
        Dim bm_dataColorTwo As BitmapData
        Dim bm_dataColorDest As BitmapData

        With bColorOne
            Dim rect As New Rectangle(0, 0, bColorOne.Width, bColorOne.Height)
            bm_dataColorOne = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With
        With bColorTwo
            Dim rect As New Rectangle(0, 0, bColorTwo.Width, bColorTwo.Height)
            bm_dataColorTwo = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With
        With bColorDest
            Dim rect As New Rectangle(0, 0, bColorDest.Width, bColorDest.Height)
            bm_dataColorDest = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim Stride As Integer = bm_dataColorOne.Stride
        Dim Scan0ColorOne As IntPtr = bm_dataColorOne.Scan0
        Dim Scan0ColorTwo As IntPtr = bm_dataColorTwo.Scan0
        Dim Scan0ColorDest As IntPtr = bm_dataColorDest.Scan0
        Dim BytesColorOne As Integer = bColorOne.Height * bm_dataColorOne.Stride
        Dim pixelcolorOne(BytesColorOne - 1) As Byte
        Marshal.Copy(Scan0ColorOne, pixelcolorOne, 0, BytesColorOne)
        Dim BytesColorTwo As Integer = bColorTwo.Height * bm_dataColorTwo.Stride
        Dim pixelcolorTwo(BytesColorTwo - 1) As Byte
        Marshal.Copy(Scan0ColorTwo, pixelcolorTwo, 0, BytesColorTwo)
        Dim BytesColorDest As Integer = bColorDest.Height * bm_dataColorDest.Stride
        Dim pixelcolorDest(BytesColorDest - 1) As Byte
        Marshal.Copy(Scan0ColorDest, pixelcolorDest, 0, BytesColorDest)
        Dim trans As Integer
        Dim R, G, B, A As Integer
        Dim i As Integer

        ' Byte offsets within a BGRA pixel.
        A = 3
        R = 2
        G = 1
        B = 0
        i = 0
        SyncLock SyncLockBitmaps
            For trans = 0 To BytesColorOne - 1 Step 4
                ' XOR per channel: 0xF0 with 0x3C gives 0xCC, equal channels give 0, and a channel
                ' XORed with 0 is unchanged.
                pixelcolorDest(trans + B) = pixelcolorOne(trans + B) Xor pixelcolorTwo(trans + B)
                pixelcolorDest(trans + G) = pixelcolorOne(trans + G) Xor pixelcolorTwo(trans + G)
                pixelcolorDest(trans + R) = pixelcolorOne(trans + R) Xor pixelcolorTwo(trans + R)
                ' Alpha 128 against 200 gives 200, so the result is at least as opaque as either
                ' input at that pixel.
                If pixelcolorTwo(trans + A) >= pixelcolorOne(trans + A) Then
                    i = pixelcolorTwo(trans + A)
                Else
                    i = pixelcolorOne(trans + A)
                End If
                pixelcolorDest(trans + A) = CType(i, Byte)
            Next

            Marshal.Copy(pixelcolorDest, 0, Scan0ColorDest, BytesColorDest)
            ' All three bitmaps are unlocked inside the shared lock, but only bColorDest has had
            ' bytes written back.
            bColorOne.UnlockBits(bm_dataColorOne)
            bColorTwo.UnlockBits(bm_dataColorTwo)
            bColorDest.UnlockBits(bm_dataColorDest)
        End SyncLock
        Return bColorDest
    End Function

    ''' <summary>
    ''' Works in place: pixels equal to the top-left colour become transparent white. Every other
    ''' pixel becomes black with alpha 255 minus its blue byte, so a light pixel is nearly clear and
    ''' a dark one nearly opaque.
    ''' </summary>
    Public Function SetAlphaLevels(ByVal b As Bitmap) As Bitmap
        Dim maxAlpha As Integer
        Dim bm_data As BitmapData
        Dim topLeft As Color
        Dim curColor As Color

        topLeft = b.GetPixel(0, 0)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        For index As Integer = 0 To Size - 1 Step 4
            curColor = Color.FromArgb(pixels(index + 3), pixels(index + 2), pixels(index + 1), pixels(index))

            If curColor = topLeft Then
                pixels(index + 3) = 0
                ' With the colour bytes at 255 under alpha 0, the background becomes transparent
                ' white.
                pixels(index) = 255
                pixels(index + 1) = 255
                pixels(index + 2) = 255
            Else
                ' Blue 55 gives alpha 200 and blue 255 gives 0; 255 minus a byte always lies
                ' between 0 and 255.
                maxAlpha = 255 - pixels(index)
                If maxAlpha > 255 Then maxAlpha = 255
                If maxAlpha < 0 Then maxAlpha = 0
                pixels(index + 3) = CType(maxAlpha, Byte)
                pixels(index) = 0
                pixels(index + 1) = 0
                pixels(index + 2) = 0
            End If
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function

    ''' <summary>
    ''' Like SetAlphaLevels, but only pixels whose red, green and blue strictly descend (R &gt; G
    ''' &gt; B) become black with alpha 255 minus red. All other non-background pixels are left as
    ''' they were.
    ''' </summary>
    Public Function SetAlphaLevels2(ByVal b As Bitmap) As Bitmap
        'r = Darkest Shade peachpuff
        'g = medium shade peachpuff
        'b = lightest shade peachpuff

        Dim maxAlpha, r, g, bl As Integer
        Dim bm_data As BitmapData
        Dim topLeft As Color
        Dim curColor As Color

        topLeft = b.GetPixel(0, 0)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        ' Byte offsets of red, green and blue within each BGRA pixel.
        r = 2
        g = 1
        bl = 0

        For index As Integer = 0 To Size - 1 Step 4
            curColor = Color.FromArgb(pixels(index + 3), pixels(index + r), pixels(index + g), pixels(index + bl))

            If curColor = topLeft Then
                pixels(index + 3) = 0
                pixels(index) = 255
                pixels(index + 1) = 255
                pixels(index + 2) = 255
            ElseIf pixels(index + r) > pixels(index + g) AndAlso pixels(index + g) > pixels(index + bl) Then
                maxAlpha = 255 - pixels(index + r)
                If maxAlpha > 255 Then maxAlpha = 255
                If maxAlpha < 0 Then maxAlpha = 0
                pixels(index + 3) = CType(maxAlpha, Byte)
                pixels(index) = 0
                pixels(index + 1) = 0
                pixels(index + 2) = 0
            End If
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function

    ''' <summary>
    ''' Recolours only pixels whose alpha byte equals alphaIn, giving each borderColor's RGB and
    ''' alpha 255 minus 64 × its saturation. Grey pixels become opaque and fully saturated ones get
    ''' 191. Pixels with any other alpha are unchanged, and no top-left key is used.
    ''' </summary>
    Public Function SetAlphaLevels3(ByVal b As Bitmap, ByVal borderColor As Color, ByVal alphaIn As Integer) As Bitmap
        'r = Darkest Shade peachpuff
        'g = medium shade peachpuff
        'b = lightest shade peachpuff

        Dim maxAlpha, r, g, bl As Integer
        Dim bm_data As BitmapData
        Dim curColor As Color

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        r = 2
        g = 1
        bl = 0

        For index As Integer = 0 To Size - 1 Step 4
            If pixels(index + 3) = alphaIn Then
                curColor = Color.FromArgb(pixels(index + 3), pixels(index + r), pixels(index + g), pixels(index + bl))
                ' Saturation is taken from the pixel's own RGB before it is overwritten.
                ' GetSaturation returns 0 to 1, so 0.5 gives 255 − 32 = 223, and CInt rounds
                ' fractional results to the nearest integer.
                maxAlpha = CInt(255 - (curColor.GetSaturation * 64))
                If maxAlpha > 255 Then maxAlpha = 255
                If maxAlpha < 0 Then maxAlpha = 0
                pixels(index + 3) = CType(maxAlpha, Byte)
                pixels(index) = borderColor.B
                pixels(index + 1) = borderColor.G
                pixels(index + 2) = borderColor.R
            End If
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        ' Prints the alpha of the last recoloured pixel, or 0 when no pixel matched, since
        ' maxAlpha then keeps its default.
        Console.WriteLine("SetAlphaLevels3: " & maxAlpha)

        Return b
    End Function

    ''' <summary>
    ''' Works in place: a pixel becomes opaque newColor only when each of its R, G and B differs
    ''' from the same channel of borderColor, textColor and the top-left colour. Sharing even one
    ''' channel value with any of them, such as the border's red, leaves the pixel as it was.
    ''' </summary>
    Public Function MakeFourColourBitmap(ByVal b As Bitmap, ByVal borderColor As Color, _
    ByVal textColor As Color, ByVal newColor As Color) As Bitmap
        Dim bm_data As BitmapData
        Dim curColor As Color
        Dim topLeft As Color

        topLeft = b.GetPixel(0, 0)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        For index As Integer = 0 To Size - 1 Step 4
            ' Three-argument FromArgb, so alpha plays no part in the test.
            curColor = Color.FromArgb(pixels(index + 2), pixels(index + 1), pixels(index + 0))

            If curColor.R <> borderColor.R AndAlso curColor.G <> borderColor.G AndAlso curColor.B <> borderColor.B AndAlso _
            curColor.R <> textColor.R AndAlso curColor.G <> textColor.G AndAlso curColor.B <> textColor.B AndAlso _
            curColor.R <> topLeft.R AndAlso curColor.G <> topLeft.G AndAlso curColor.B <> topLeft.B Then
                pixels(index + 3) = 255
                pixels(index + 0) = newColor.B
                pixels(index + 1) = newColor.G
                pixels(index + 2) = newColor.R
            End If
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function

    ''' <summary>
    ''' Scales b to w × h on a new 32bpp bitmap with high-quality bicubic interpolation; b is left
    ''' unchanged.
    ''' </summary>
    Public Function ResizeBitmapHigh(ByVal b As Bitmap, ByVal w As Integer, ByVal h As Integer) As Bitmap
        'resize high-quality bicubic old
        Dim bm As Bitmap
        bm = New Bitmap(w, h, PixelFormat.Format32bppArgb)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.SmoothingMode = SmoothingMode.HighQuality
        gr.InterpolationMode = InterpolationMode.HighQualityBicubic
        gr.DrawImage(b, 0, 0, w, h)
        gr.Dispose()
        Return bm
    End Function

    ''' <summary>
    ''' Same resize with low interpolation and high-speed smoothing, trading quality for speed.
    ''' </summary>
    Public Function ResizeBitmapFast(ByVal b As Bitmap, ByVal w As Integer, ByVal h As Integer) As Bitmap
        'resize low-quality bicubic old
        Dim bm As Bitmap
        bm = New Bitmap(w, h, PixelFormat.Format32bppArgb)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.SmoothingMode = SmoothingMode.HighSpeed
        gr.InterpolationMode = InterpolationMode.Low

        ' Copy the image.
        gr.DrawImage(b, 0, 0, w, h)
        gr.Dispose()
        Return bm
    End Function

    ''' <summary>
    ''' Works in place on a 32bpp view of b, blurring B, G and R with the fixed SetAll(4) kernel of
    ''' 1-2-1 / 2-4-2 / 1-2-1 over 16. Alpha and the outer ring of pixels are left unchanged.
    ''' </summary>
    Public Function BlurBitmapText(ByVal b As Bitmap) As Bitmap
        Dim v As Integer
        Dim bm_data, bm_data2 As BitmapData
        Dim m As New Matrix()
        Dim bSrc As Bitmap
        Dim index As Integer

        ' Factor becomes 16 and Offset stays 0, so a flat area keeps its value.
        m.SetAll(4)
        bSrc = CType(b.Clone, Bitmap)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        With bSrc
            Dim rect As New Rectangle(0, 0, bSrc.Width, bSrc.Height)
            bm_data2 = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim stride2 As Integer = stride * 2 'leave top and bottom rows
        Dim Scan0 As IntPtr = bm_data.Scan0
        Dim Scan02 As IntPtr = bm_data2.Scan0

        Dim Bytes As Integer = b.Height * bm_data.Stride
        Dim pixels(Bytes - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Bytes)

        Dim pixels2(Bytes - 1) As Byte
        Marshal.Copy(Scan02, pixels2, 0, Bytes)

        ' The 8-byte row step of BlurBitmapSrc32 over the full width.
        Dim nOffset As Integer = stride - (b.Width - 2) * 4
        Dim nWidth As Integer = b.Width - 2
        Dim nHeight As Integer = b.Height - 2

        For y = 0 To nHeight - 1
            For x = 0 To nWidth - 1
                ' Red is byte 2, and the window's columns are 4 bytes apart.
                v = CType(((((CType(pixels2(index + 2), Integer) * m.TopLeft) + (CType(pixels2(index + 6), Integer) * m.TopMid) + _
                        (CType(pixels2(index + 10), Integer) * m.TopRight) + (CType(pixels2(index + 2 + stride), Integer) * m.MidLeft) + _
                        (CType(pixels2(index + 6 + stride), Integer) * m.Pixel) + (CType(pixels2(index + 10 + stride), Integer) * m.MidRight) + _
                        (CType(pixels2(index + 2 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(index + 6 + stride2), Integer) * m.BottomMid) + _
                        (CType(pixels2(index + 10 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                If v < 0 Then v = 0
                If v > 255 Then v = 255
                pixels(index + 6 + stride) = CType(v, Byte)

                v = CType(((((CType(pixels2(index + 1), Integer) * m.TopLeft) + (CType(pixels2(index + 5), Integer) * m.TopMid) + _
                        (CType(pixels2(index + 9), Integer) * m.TopRight) + (CType(pixels2(index + 1 + stride), Integer) * m.MidLeft) + _
                        (CType(pixels2(index + 5 + stride), Integer) * m.Pixel) + (CType(pixels2(index + 9 + stride), Integer) * m.MidRight) + _
                        (CType(pixels2(index + 1 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(index + 5 + stride2), Integer) * m.BottomMid) + _
                        (CType(pixels2(index + 9 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                If v < 0 Then v = 0
                If v > 255 Then v = 255
                pixels(index + 5 + stride) = CType(v, Byte)

                v = CType(((((CType(pixels2(index + 0), Integer) * m.TopLeft) + (CType(pixels2(index + 4), Integer) * m.TopMid) + _
                        (CType(pixels2(index + 8), Integer) * m.TopRight) + (CType(pixels2(index + 0 + stride), Integer) * m.MidLeft) + _
                        (CType(pixels2(index + 4 + stride), Integer) * m.Pixel) + (CType(pixels2(index + 8 + stride), Integer) * m.MidRight) + _
                        (CType(pixels2(index + 0 + stride2), Integer) * m.BottomLeft) + (CType(pixels2(index + 4 + stride2), Integer) * m.BottomMid) + _
                        (CType(pixels2(index + 8 + stride2), Integer) * m.BottomRight)) / m.Factor) + m.Offset), Integer)

                If v < 0 Then v = 0
                If v > 255 Then v = 255
                pixels(index + 4 + stride) = CType(v, Byte)

                ' No alpha sum is computed, so the byte at offset 3 keeps the value copied from b.
                index += 4
            Next
            index += nOffset
        Next

        Marshal.Copy(pixels, 0, Scan0, Bytes)
        b.UnlockBits(bm_data)
        bSrc.UnlockBits(bm_data2)
        bSrc.Dispose()

        Return b

    End Function

    ''' <summary>
    ''' Weights of a 3×3 convolution window, named by their position around the centre Pixel, plus
    ''' the divisor Factor and the Offset added after division, as read by the blur methods.
    ''' AlphaCeiling is read only by BlurBitmap's LastPass. As a structure passed ByVal, each blur
    ''' method works on its own copy.
    ''' </summary>
    Public Structure Matrix
        Public TopLeft As Integer
        Public TopMid As Integer
        Public TopRight As Integer

        Public MidLeft As Integer
        Public Pixel As Integer
        Public MidRight As Integer

        Public BottomLeft As Integer
        Public BottomMid As Integer
        Public BottomRight As Integer

        ''' <summary>
        ''' Divisor of the weighted sum. The presets set it to the weight total so a flat area keeps
        ''' its value, and it must not be 0 when the matrix is used.
        ''' </summary>
        Public Factor As Integer
        Public Offset As Integer

        Public AlphaCeiling As Integer

        ''' <summary>
        ''' Sum of the nine weights, used by the presets as Factor.
        ''' </summary>
        Public Function GetAll() As Integer
            Return TopLeft + TopMid + TopRight + MidLeft + Pixel + MidRight + _
                    BottomLeft + BottomMid + BottomRight
        End Function

        ''' <summary>
        ''' Weights 1-2-1 / 2-MidPixel-2 / 1-2-1; MidPixel 4 gives Factor 16, and a larger MidPixel
        ''' keeps more of the centre pixel. Offset and AlphaCeiling are not touched.
        ''' </summary>
        Public Sub SetAll(ByVal MidPixel As Integer)
            BottomLeft = 1
            BottomMid = 2
            BottomRight = 1

            MidLeft = 2
            Pixel = MidPixel
            MidRight = 2

            TopLeft = 1
            TopMid = 2
            TopRight = 1

            Factor = GetAll()
        End Sub

        ''' <summary>
        ''' Box average: every weight is 1, so Factor is 9.
        ''' </summary>
        Public Sub SetAllEqual()
            BottomLeft = 1
            BottomMid = 1
            BottomRight = 1

            MidLeft = 1
            Pixel = 1
            MidRight = 1

            TopLeft = 1
            TopMid = 1
            TopRight = 1

            Factor = GetAll()
        End Sub

        ''' <summary>
        ''' Cross-shaped: edges 1, centre 2, corners 0, so Factor is 6.
        ''' </summary>
        Public Sub SetLow()
            BottomLeft = 0
            BottomMid = 1
            BottomRight = 0

            MidLeft = 1
            Pixel = 2
            MidRight = 1

            TopLeft = 0
            TopMid = 1
            TopRight = 0

            Factor = GetAll()
        End Sub

        ''' <summary>
        ''' Heavier weights of 1-4-1 / 4-8-4 / 1-4-1, so Factor is 28.
        ''' </summary>
        Public Sub SetHigh()
            BottomLeft = 1
            BottomMid = 4
            BottomRight = 1

            MidLeft = 4
            Pixel = 8
            MidRight = 4

            TopLeft = 1
            TopMid = 4
            TopRight = 1

            Factor = GetAll()
        End Sub

        ''' <summary>
        ''' Cross with every weight 1 and corners 0, so Factor is 5.
        ''' </summary>
        Public Sub SetLowFlat()
            BottomLeft = 0
            BottomMid = 1
            BottomRight = 0

            MidLeft = 1
            Pixel = 1
            MidRight = 1

            TopLeft = 0
            TopMid = 1
            TopRight = 0

            Factor = GetAll()
        End Sub

        ''' <summary>
        ''' The weights sum to 11 − 8 = 3, matching Factor 3, so a flat area is unchanged. A centre
        ''' of 200 with its four edge neighbours at 100 gives (2200 − 800) / 3 ≈ 467, clamped to
        ''' 255, which sharpens the edge.
        ''' </summary>
        Public Sub Sharpen()
            BottomLeft = 0
            BottomMid = -2
            BottomRight = 0

            MidLeft = -2
            Pixel = 11
            MidRight = -2

            TopLeft = 0
            TopMid = -2
            TopRight = 0

            Factor = 3
        End Sub
    End Structure

    ''' <summary>
    ''' Works in place: pixels equal to the top-left colour in all four channels become opaque blue
    ''' (byte 0 is blue in BGRA), and other pixels are unchanged.
    ''' </summary>
    Public Function SetBlueBackground(ByVal b As Bitmap) As Bitmap
        Dim bm_data As BitmapData
        Dim topLeft As Color
        Dim curColor As Color

        topLeft = b.GetPixel(0, 0)

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        For index As Integer = 0 To Size - 1 Step 4
            curColor = Color.FromArgb(pixels(index + 3), pixels(index + 2), pixels(index + 1), pixels(index + 0))

            If curColor = topLeft Then
                pixels(index + 0) = 255
                pixels(index + 1) = 0
                pixels(index + 2) = 0
                pixels(index + 3) = 255
            End If
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function

    ''' <summary>
    ''' Draws bSrc at its own size into the top-left corner of bDest and returns bDest, which is
    ''' modified. With SetTransparentColour, every pixel exactly equal to bSrc's top-left colour is
    ''' skipped, so bDest shows through there.
    ''' </summary>
    Public Function DrawTransparent(ByVal bDest As Bitmap, ByVal bSrc As Bitmap, Optional ByVal SetTransparentColour As Boolean = False) As Bitmap
        ' Get a graphics object.
        Dim gr As Graphics = Graphics.FromImage(bDest)

        ' Make the ImageAttributes object and
        ' set its transparent color.
        Dim image_attr As New ImageAttributes()

        If SetTransparentColour Then
            ' The low and high bounds are the same colour, so only that one colour is keyed out.
            Dim keyColor As Color = bSrc.GetPixel(0, 0)
            image_attr.SetColorKey(keyColor, keyColor)
        End If

        ' Draw the source image onto the destination.
        Dim bounds As New Rectangle(0, 0, bSrc.Width, bSrc.Height)
        Dim graphics_unit As GraphicsUnit = GraphicsUnit.Pixel
        gr.DrawImage(bSrc, bounds, 0, 0, bSrc.Width, bSrc.Height, _
                graphics_unit, image_attr)
        gr.Dispose()

        Return bDest
    End Function

    ''' <summary>
    ''' Clamps a crop rectangle into bmp and returns a copy of that region in bmp's own pixel
    ''' format; bmp is not replaced, although it is passed ByRef.
    ''' </summary>
    Public Function CropBitmap(ByRef bmp As Bitmap, ByVal cropX As Integer, ByVal cropY As Integer, ByVal cropWidth As Integer, ByVal cropHeight As Integer) As Bitmap
        If cropX < 0 Then
            cropX = 0
        End If

        ' Width and height are capped at one less than the bitmap's, so the crop is never the full
        ' size.
        If cropWidth > bmp.Width - 1 Then
            cropWidth = bmp.Width - 1
        End If

        If cropHeight > bmp.Height - 1 Then
            cropHeight = bmp.Height - 1
        End If

        If cropY < 0 Then
            cropY = 0
        End If

        'keep the crop inside the bitmap
        If cropY + cropHeight > bmp.Height - 1 Then
            cropY = bmp.Height - (cropHeight + 1)
        End If

        ' The start is moved back so that start + size ends at size − 1 of the bitmap. For a 100 ×
        ' 80 bitmap and crop (90, 10, 30, 20), 90 + 30 = 120 > 99, so x becomes 100 − 31 = 69,
        ' covering columns 69 to 98.
        If cropX + cropWidth > bmp.Width - 1 Then
            cropX = bmp.Width - (cropWidth + 1)
        End If

        Dim rec As New Rectangle(cropX, cropY, cropWidth, cropHeight)
        Dim cropped As Bitmap = bmp.Clone(rec, bmp.PixelFormat)

        'return the cropped version, 32bit or not
        Return cropped
    End Function

    ''' <summary>
    ''' Returns a new newWidth × newHeight 32bpp bitmap with the whole source scaled into destRect.
    ''' Pixels outside destRect stay as the new bitmap was created, and the source is unchanged.
    ''' </summary>
    Public Function ZoomBitmap(ByVal srcBitmap As Bitmap, ByVal newWidth As Integer, _
    ByVal newHeight As Integer, ByVal destRect As Rectangle) As Bitmap
        ' Make the new bitmap.
        Dim newBitmap As New Bitmap(newWidth, newHeight, PixelFormat.Format32bppArgb)

        ' Overlay the old image on the new one
        Dim gr As Graphics = Graphics.FromImage(newBitmap)

        gr.DrawImage(srcBitmap, destRect, _
            0, 0, srcBitmap.Width, srcBitmap.Height, _
            GraphicsUnit.Pixel)
        gr.Dispose()

        Return newBitmap
    End Function

    ''' <summary>
    ''' Works in place: every pixel whose full ARGB value matches none of col1, col2 and col3 gets
    ''' newColor's R, G and B but keeps its own alpha. ToArgb compares only the packed values, so a
    ''' known colour such as Color.White matches an equal pixel, whereas = on Color also compares
    ''' how each was created.
    ''' </summary>
    Public Function MakeFourColors(ByVal b As Bitmap, ByVal col1 As Color, ByVal col2 As Color, _
    ByVal col3 As Color, ByVal newColor As Color) As Bitmap
        Dim bm_data As BitmapData
        Dim curColor As Color

        With b
            Dim rect As New Rectangle(0, 0, b.Width, b.Height)
            bm_data = .LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        End With

        Dim stride As Integer = bm_data.Stride
        Dim Scan0 As IntPtr = bm_data.Scan0

        Dim Size As Integer = b.Height * bm_data.Stride
        Dim pixels(Size - 1) As Byte
        Marshal.Copy(Scan0, pixels, 0, Size)

        For index As Integer = 0 To Size - 1 Step 4
            curColor = Color.FromArgb(pixels(index + 3), pixels(index + 2), pixels(index + 1), pixels(index + 0))

            If curColor.ToArgb <> col1.ToArgb AndAlso curColor.ToArgb <> col2.ToArgb AndAlso _
            curColor.ToArgb <> col3.ToArgb Then
                pixels(index + 2) = newColor.R
                pixels(index + 1) = newColor.G
                pixels(index + 0) = newColor.B
            End If
        Next

        Marshal.Copy(pixels, 0, Scan0, Size)
        b.UnlockBits(bm_data)

        Return b
    End Function
End Module
