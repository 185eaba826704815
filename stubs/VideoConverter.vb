' Stand-in for the video converter DirectShow filter (VIDEOCONVERTERLib, a COM library that can't
' be had here). What it does: one video input and one output; SetConversionProps2 sets the output
' size, and every frame that passes through is scaled to it (bilinear, or high-quality bicubic for
' the sRGB resize mode). What it does not do: the interlace and field settings are only kept.

Namespace VIDEOCONVERTERLib

    Public Structure tagSIZE
        Public cx As Integer
        Public cy As Integer
    End Structure

    Public Enum eVCResize
        VC_RESIZE_BILINEAR = 0
        eVCResizeSRGB = 1
    End Enum

    Public Enum eVCInterlace
        VC_INTERLACE_NONE = 0
        eVCInterlaceOriginal = 1
    End Enum

    Public Enum eVCFieldProcess
        VC_FIELD_UPPER = 0
        eVCFieldProcessLace_UF1 = 1
    End Enum

    <Flags()> Public Enum eVCPropMask2
        eVCAllPropMask2 = &HFFFFF
    End Enum

    Public Structure CONVERTER_PROPS2
        Public szOutput As tagSIZE
        Public eResize As eVCResize
        Public eInterlaceOut As eVCInterlace
        Public eFieldProcess As eVCFieldProcess
    End Structure

    Public Interface IVideoConverter2
        Sub SetConversionProps2(ByRef pProps As CONVERTER_PROPS2, ByVal nMask As eVCPropMask2)
    End Interface

    Public Class CoVidConverterClass
        Inherits FilterBase
        Implements IVideoConverter2

        Private props As CONVERTER_PROPS2

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Video)
            AddPin(PinDirection.Output, MediaKind.Video)
        End Sub

        Public Sub SetConversionProps2(ByRef pProps As CONVERTER_PROPS2, ByVal nMask As eVCPropMask2) Implements IVideoConverter2.SetConversionProps2
            If pProps.szOutput.cx < 0 OrElse pProps.szOutput.cy < 0 Then Throw New ArgumentException("The output size cannot be negative.")
            props = pProps
        End Sub

        Friend Overrides Sub Receive(ByVal pin As Pin, ByVal frame As Sample)
            Dim size As tagSIZE = props.szOutput
            If size.cx <= 0 OrElse size.cy <= 0 OrElse (size.cx = frame.Image.Width AndAlso size.cy = frame.Image.Height) Then
                Deliver(frame)
                Exit Sub
            End If
            Dim scaled As New Bitmap(size.cx, size.cy, Imaging.PixelFormat.Format24bppRgb)
            Try
                Using g As Graphics = Graphics.FromImage(scaled)
                    If props.eResize = eVCResize.eVCResizeSRGB Then
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    Else
                        g.InterpolationMode = InterpolationMode.Bilinear
                    End If
                    g.DrawImage(frame.Image, New Rectangle(0, 0, size.cx, size.cy))
                End Using
                Deliver(New Sample With {.Image = scaled, .Time = frame.Time, .Repaint = frame.Repaint})
            Finally
                scaled.Dispose()
            End Try
        End Sub
    End Class

End Namespace
