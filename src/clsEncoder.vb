' Builds a DirectShow filter graph that decodes an input file, sends its video through an optional
' video converter and a picture mixer into an encoder filter that writes a temporary file, and
' connects the decoded audio directly to the same encoder. The preview constructor also splits the
' mixed video with an infinite tee, so a second copy is rendered into a window owned by a form
' control. Callers construct the object, check Failed, configure the encoder's video and audio
' settings, call Run, and poll with WaitUntilDone. They then call MoveTargetFile to move the
' temporary output to the requested path. The other methods seek, step, change rate and change
' state on interfaces cast from the one graph object, and manage overlay items in the picture
' mixer by cookie. ReleaseAllResources, reached through Dispose or StopGraph, stops the graph and
' releases the COM objects it created.
Imports DirectShowLib
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.IO
Imports PICTUREMIXERLib
Imports VIDEOCONVERTERLib
Imports eWorker.QTEncoderLib

''' <summary>
''' Dispose and StopGraph both run ReleaseAllResources, so a Using block or an explicit StopGraph
''' releases the graph. Most fields are declared at the end of the class.
''' </summary>
Public Class clsEncoder : Implements IDisposable
    ''' <summary>
    ''' WaitUntilDone checks this flag on every pass of its polling loop. Setting it to True ends
    ''' the loop and also stops the Finished event from being raised.
    ''' </summary>
    Public cancel As Boolean
    ''' <summary>
    ''' WaitUntilDone raises this once the graph reports a completion event and cancel is still
    ''' False. clsEncoder_Finished handles it inside the class.
    ''' </summary>
    Public Event Finished()
    Public Sub New(ByVal fileIn As String, ByVal fileOut As String, ByVal hWin As Control)
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Builds the preview graph: source video goes to the optional converter, then the mixer, then
    ''' the infinite tee. Tee output 0 feeds encoder input pin 1, tee output 1 is rendered for
    ''' preview, and source audio feeds encoder input pin 0. Every step inside the Try throws on a
    ''' failed HRESULT, so the first failure skips the rest, sets Failed and keeps the message in
    ''' errorMessage instead of propagating.
    ''' </summary>
    Public Sub New(ByVal fileIn As String, ByVal fileOut As String, ByVal hWin As Control, ByVal useInfTee As Boolean, ByVal targetWidth As Integer, ByVal targetHeight As Integer, ByVal useUpsample As Boolean, ByVal useColorSpace As Boolean)
        MyBase.New()
        ' The target size is stored before anything else because both the converter settings and
        ' ConfigureVideoWindow's letterboxing read it.
        m_targetWidth = targetWidth
        m_targetHeight = targetHeight

        Log("New clsEncoder")

        Try
            ' One FilterGraph object supplies every control interface cast below, so all of those
            ' fields refer to the same graph.
            Me.Graph = DirectCast(New FilterGraph(), IFilterGraph2)
            ' Registers the graph in the running object table so external graph tools can inspect
            ' it. ReleaseAllResources and RemoveAllFilters dispose this entry.
            Me.DsRot = New DsROTEntry(Me.Graph)
            ' Get references to objects from the filter graph we just created
            MediaControl = DirectCast(Graph, IMediaControl)
            Me.MediaEvent = DirectCast(Graph, IMediaEventEx)
            Me.MediaFilter = DirectCast(Graph, IMediaFilter)
            Me.MediaPosition = DirectCast(Graph, IMediaPosition)
            Me.MediaSeeking = DirectCast(Graph, IMediaSeeking)
            Me.BasicVideo2 = DirectCast(Graph, IBasicVideo2)
            Me.BasicAudio = DirectCast(Graph, IBasicAudio)
            Me.VideoFrameStep = DirectCast(Graph, IVideoFrameStep)

            ' Render the input clip into the filter graph
            hr = Graph.RenderFile(fileIn, vbNullString)
            ' RenderFile builds the complete default playback chain for the file. The later steps
            ' find its renderers by the names "Video Renderer" and "Default DirectSound Device"
            ' and splice the encoder in where they were connected.
            DsError.ThrowExceptionForHR(hr)

            Log("Encoder graph rendered")

            ' Add the picture mixer
            Me.picMixer = New CoPictureMixerClass()
            ' The same COM object is used two ways: through picMixer for overlay calls, and
            ' through picMixerFlt as a graph filter.
            picMixerFlt = DirectCast(Me.picMixer, IBaseFilter)
            hr = Graph.AddFilter(picMixerFlt, "Picture Mixer")
            DsError.ThrowExceptionForHR(hr)

            Log("Added picture mixer")

            ' Add the InfTee
            infTeeFlt = DirectCast(New InfTee(), IBaseFilter)
            hr = Graph.AddFilter(DirectCast(infTeeFlt, IBaseFilter), "Spot InfTee")
            DsError.ThrowExceptionForHR(hr)

            Log("Added SmartTee")

            ' The color space converter is only added to the graph here. Graph.Connect and
            ' Graph.Render may insert filters already in the graph when they look for a path
            ' between pins.
            If useColorSpace Then
                ' Add the color space converter
                Dim Color As IBaseFilter = New Colour
                hr = Graph.AddFilter(Color, "Color Space Converter")
                DsError.ThrowExceptionForHR(hr)
            End If

            Log("Added color space converter")

            ' Add the encoder
            ' Set up the encoder
            qt = New QTEncoder()
            ' The encoder filter also exposes IFileSinkFilter, IEncodeStatus, IVideoSettings and
            ' IAudioSettings, all cast from qtFilter.
            qtFilter = DirectCast(qt, IBaseFilter)
            hr = Graph.AddFilter(qtFilter, "QuickTime Encoder")
            DsError.ThrowExceptionForHR(hr)
            ' After this line the encoder is reached only through qtFilter and the interfaces cast
            ' from it.
            qt = Nothing

            Log("Added encoder")

            ' This is the destination file.
            Dim fsFilter As IFileSinkFilter = DirectCast(qtFilter, IFileSinkFilter)

            ' The requested destination is only stored here. The encoder writes to a fresh
            ' temporary file, and MoveTargetFile moves that file here later.
            moveOutputFile = fileOut
            outputFile = My.Computer.FileSystem.GetTempFileName

            hr = fsFilter.SetFileName(outputFile, Nothing)
            DsError.ThrowExceptionForHR(hr)
            fsFilter = Nothing

            Log("Added file sink")

            ' WaitUntilDone, the frame-count getters and GetOutputFileSize all read progress
            ' through this interface.
            encodeStatus = DirectCast(qtFilter, IEncodeStatus)

            ' Disconnect the clip's output pin from the video renderer
            Dim vr As IBaseFilter = Nothing
            ' The renderer's input pin is used only to find the upstream pin p that RenderFile
            ' connected to it. From here on, p is the source of decoded video.
            hr = Graph.FindFilterByName("Video Renderer", vr)
            Dim qtIn As IPin = DsFindPin.ByDirection(vr, PinDirection.Input, 0)

            Dim p As IPin = Nothing
            hr = qtIn.ConnectedTo(p)
            DsError.ThrowExceptionForHR(hr)
            ' Disconnect breaks only the upstream side of the connection. Removing the renderer
            ' next frees its input pin as well.
            hr = Graph.Disconnect(p)
            DsError.ThrowExceptionForHR(hr)

            ' Remove the video renderer from the graph
            hr = Graph.RemoveFilter(vr)
            DsError.ThrowExceptionForHR(hr)
            vr = Nothing

            Log("Disconnected video renderer")

            ' Without upsampling, the decoded video goes straight into the mixer at its native
            ' size. With upsampling, the converter resizes it to m_targetWidth x m_targetHeight
            ' first.
            If useUpsample = False Then
                Log("Upsample disabled")

                ' Connect the clip directly to the picture mixer
                Dim picMixerIn As IPin = DsFindPin.ByDirection(picMixerFlt, PinDirection.Input, 0)
                hr = Graph.Connect(p, picMixerIn)
                DsError.ThrowExceptionForHR(hr)
            Else
                Log("Upsample enabled")

                ' Add the video converter
                videoConverter = New CoVidConverterClass
                videoConverterFlt = DirectCast(Me.videoConverter, IBaseFilter)
                hr = Graph.AddFilter(Me.videoConverterFlt, "Video Converter")
                DsError.ThrowExceptionForHR(hr)

                Log("Added video converter")

                ' Connect the clip to the video converter
                Dim vcIn As IPin = DsFindPin.ByDirection(Me.videoConverterFlt, PinDirection.Input, 0)
                hr = Graph.Connect(p, vcIn)
                DsError.ThrowExceptionForHR(hr)

                ' Configure the converter
                Dim conv As CONVERTER_PROPS2

                ' The converter's output size is the target size, for example 1280 x 720. The
                ' resize, interlace and field-processing choices are fixed and are not taken from
                ' any parameter.
                conv.szOutput.cx = Me.m_targetWidth
                conv.szOutput.cy = Me.m_targetHeight
                conv.eResize = VIDEOCONVERTERLib.eVCResize.eVCResizeSRGB
                conv.eInterlaceOut = VIDEOCONVERTERLib.eVCInterlace.eVCInterlaceOriginal
                conv.eFieldProcess = VIDEOCONVERTERLib.eVCFieldProcess.eVCFieldProcessLace_UF1

                ' The all-properties mask makes the converter apply every field of conv, not just
                ' the ones set above.
                videoConverter.SetConversionProps2(conv, eVCPropMask2.eVCAllPropMask2)

                Log("Configured video converter: " & Me.m_targetWidth & " x " & Me.m_targetHeight)

                ' Connect converter->mixer
                Dim vcOut As IPin = DsFindPin.ByDirection(videoConverterFlt, PinDirection.Output, 0)
                Dim pmIn As IPin = DsFindPin.ByDirection(picMixerFlt, PinDirection.Input, 0)
                hr = Graph.Connect(vcOut, pmIn)
                DsError.ThrowExceptionForHR(hr)

                Log("Connected converter to picture mixer")
            End If

            ' Connect the output from the clip (via the video converter and
            ' picture mixer) into the infinite tee
            Dim picMixerOut As IPin = DsFindPin.ByDirection(picMixerFlt, PinDirection.Output, 0)

            ' The mixer output goes to the tee input here. Tee output 0 then goes to encoder input
            ' pin 1, the video input; pin 0 is used for audio further down.
            Dim mcIn As IPin = DsFindPin.ByDirection(infTeeFlt, PinDirection.Input, 0)
            hr = Graph.Connect(picMixerOut, mcIn)
            DsError.ThrowExceptionForHR(hr)

            Log("Connected picture mixer to infinite tee")

            ' Connect the Infinite Tee to the encoder input
            Dim mcOut As IPin = DsFindPin.ByDirection(qtFilter, PinDirection.Input, 1)
            Dim teeOut0 As IPin = DsFindPin.ByDirection(infTeeFlt, PinDirection.Output, 0)
            hr = Graph.Connect(teeOut0, mcOut)
            DsError.ThrowExceptionForHR(hr)

            Log("Connected infinite tee to encoder")

            ' Render the preview output from the Infinite Tee
            Dim teeOut1 As IPin = DsFindPin.ByDirection(infTeeFlt, PinDirection.Output, 1)
            ' An infinite tee keeps one output pin unconnected after each connection, so output 1
            ' exists once output 0 is connected. Render builds a default renderer chain on it, and
            ' that renderer becomes the preview window.
            hr = Graph.Render(teeOut1)
            DsError.ThrowExceptionForHR(hr)

            ' Get the clip's audio output
            Dim ad As IBaseFilter = Nothing
            ' Same splice as for video: find the audio renderer, take the pin upstream of it,
            ' disconnect it and remove the renderer. That upstream pin then becomes the encoder's
            ' audio source.
            hr = Graph.FindFilterByName("Default DirectSound Device", ad)
            Dim adIn As IPin = DsFindPin.ByDirection(ad, PinDirection.Input, 0)

            Dim audioOut As IPin = Nothing
            hr = adIn.ConnectedTo(audioOut)
            DsError.ThrowExceptionForHR(hr)
            hr = Graph.Disconnect(audioOut)
            DsError.ThrowExceptionForHR(hr)
            hr = Graph.RemoveFilter(ad)
            DsError.ThrowExceptionForHR(hr)
            ad = Nothing

            Log("Removed audio renderer")

            ' Connect the audio decoder directly to the encoder
            Dim qtIn0 As IPin = DsFindPin.ByDirection(qtFilter, PinDirection.Input, 0)

            hr = Graph.Connect(audioOut, qtIn0)
            DsError.ThrowExceptionForHR(hr)

            Log("Connected audio decoder to audio encoder")

            ' The cast is done only after Render has added a video renderer for the preview
            ' branch, so IVideoWindow controls that preview window.
            Me.VideoWindow = DirectCast(Me.Graph, IVideoWindow)
            DsError.ThrowExceptionForHR(hr)

            ' Sizing uses the target size stored at the start, not the source size.
            ConfigureVideoWindow(hWin)

            Log("Configured video window")

        Catch ex As Exception
            Me.errorMessage = ex.Message
            Log("FAILED TO BUILD ENCODER GRAPH")
            Log("Stack trace: " & ex.StackTrace)
            Me.Failed = True
        End Try

        ' LogFilters runs whether or not the build succeeded, so the log shows how far the graph
        ' got.
        LogFilters(Graph)

    End Sub
    ''' <summary>
    ''' Builds the graph without preview: no tee and no video window. The mixer output goes straight
    ''' into encoder input pin 1. VideoWindow is never set by this constructor, so
    ''' ConfigureVideoWindow is meant only for instances built with a window control.
    ''' </summary>
    Public Sub New(ByVal fileIn As String, ByVal fileOut As String, ByVal targetWidth As Integer, ByVal targetHeight As Integer, ByVal useUpsample As Boolean)
        MyBase.New()

        m_targetWidth = targetWidth
        m_targetHeight = targetHeight

        Log("New clsEncoder")

        Try

            ' Start a new filter graph
            ' This graph will have:
            ' input: source file
            ' processing: [optional] picture mixing
            ' output: filewriter (various sub-filters)
            Me.Graph = DirectCast(New FilterGraph(), IFilterGraph2)
            Me.DsRot = New DsROTEntry(Me.Graph)
            ' Get references to objects from the filter graph we just created
            MediaControl = DirectCast(Graph, IMediaControl)
            Me.MediaEvent = DirectCast(Graph, IMediaEventEx)
            Me.MediaFilter = DirectCast(Graph, IMediaFilter)
            Me.MediaPosition = DirectCast(Graph, IMediaPosition)
            Me.MediaSeeking = DirectCast(Graph, IMediaSeeking)
            Me.BasicVideo2 = DirectCast(Graph, IBasicVideo2)
            Me.BasicAudio = DirectCast(Graph, IBasicAudio)
            Me.VideoFrameStep = DirectCast(Graph, IVideoFrameStep)

            ' Render the input clip into the filter graph
            hr = Graph.RenderFile(fileIn, vbNullString)
            DsError.ThrowExceptionForHR(hr)

            Log("Encoder graph rendered")

            ' Add the picture mixer
            Me.picMixer = New CoPictureMixerClass()
            picMixerFlt = DirectCast(Me.picMixer, IBaseFilter)
            hr = Graph.AddFilter(picMixerFlt, "Picture Mixer")
            DsError.ThrowExceptionForHR(hr)

            Log("Added picture mixer")

            ' Add the encoder
            ' Set up the encoder
            qt = New QTEncoder()
            qtFilter = DirectCast(qt, IBaseFilter)
            hr = Graph.AddFilter(qtFilter, "QuickTime Encoder")
            DsError.ThrowExceptionForHR(hr)
            qt = Nothing

            Log("Added encoder")

            ' This is the destination file.
            Dim fsFilter As IFileSinkFilter = DirectCast(qtFilter, IFileSinkFilter)

            moveOutputFile = fileOut
            outputFile = My.Computer.FileSystem.GetTempFileName


            hr = fsFilter.SetFileName(outputFile, Nothing)
            DsError.ThrowExceptionForHR(hr)
            fsFilter = Nothing

            Log("Added file sink")

            encodeStatus = DirectCast(qtFilter, IEncodeStatus)

            ' Disconnect the clip's output pin from the video renderer
            Dim vr As IBaseFilter = Nothing
            hr = Graph.FindFilterByName("Video Renderer", vr)
            Dim qtIn As IPin = DsFindPin.ByDirection(vr, PinDirection.Input, 0)

            Dim p As IPin = Nothing
            hr = qtIn.ConnectedTo(p)
            DsError.ThrowExceptionForHR(hr)
            hr = Graph.Disconnect(p)
            DsError.ThrowExceptionForHR(hr)

            ' Remove the video renderer from the graph
            hr = Graph.RemoveFilter(vr)
            DsError.ThrowExceptionForHR(hr)
            vr = Nothing

            Log("Disconnected video renderer")

            If useUpsample = False Then
                Log("Upsample disabled")

                ' Connect the clip directly to the picture mixer
                Dim picMixerIn As IPin = DsFindPin.ByDirection(picMixerFlt, PinDirection.Input, 0)
                hr = Graph.Connect(p, picMixerIn)
                DsError.ThrowExceptionForHR(hr)
            Else
                Log("Upsample enabled")

                ' Add the video converter
                videoConverter = New CoVidConverterClass
                videoConverterFlt = DirectCast(Me.videoConverter, IBaseFilter)
                hr = Graph.AddFilter(Me.videoConverterFlt, "Video Converter")
                DsError.ThrowExceptionForHR(hr)

                Log("Added video converter")

                ' Connect the clip to the video converter
                Dim vcIn As IPin = DsFindPin.ByDirection(Me.videoConverterFlt, PinDirection.Input, 0)
                hr = Graph.Connect(p, vcIn)
                DsError.ThrowExceptionForHR(hr)

                ' Configure the converter
                Dim conv As CONVERTER_PROPS2

                conv.szOutput.cx = Me.m_targetWidth
                conv.szOutput.cy = Me.m_targetHeight
                conv.eResize = VIDEOCONVERTERLib.eVCResize.eVCResizeSRGB
                conv.eInterlaceOut = VIDEOCONVERTERLib.eVCInterlace.eVCInterlaceOriginal
                conv.eFieldProcess = VIDEOCONVERTERLib.eVCFieldProcess.eVCFieldProcessLace_UF1

                videoConverter.SetConversionProps2(conv, eVCPropMask2.eVCAllPropMask2)

                Log("Configured video converter: " & Me.m_targetWidth & " x " & Me.m_targetHeight)

                ' Connect converter->mixer
                Dim vcOut As IPin = DsFindPin.ByDirection(videoConverterFlt, PinDirection.Output, 0)
                Dim pmIn As IPin = DsFindPin.ByDirection(picMixerFlt, PinDirection.Input, 0)
                hr = Graph.Connect(vcOut, pmIn)
                DsError.ThrowExceptionForHR(hr)

                Log("Connected converter to picture mixer")
            End If

            ' Connect the output from the clip (via the video converter and
            ' picture mixer) into the encoder
            Dim picMixerOut As IPin = DsFindPin.ByDirection(picMixerFlt, PinDirection.Output, 0)

            ' Pin 1 of the encoder takes video and pin 0 takes audio, the same assignment the
            ' preview constructor uses.
            Dim mcIn As IPin = DsFindPin.ByDirection(qtFilter, PinDirection.Input, 1)
            hr = Graph.Connect(picMixerOut, mcIn)
            DsError.ThrowExceptionForHR(hr)

            Log("Connected picture mixer to encoder")

            ' Get the clip's audio output
            Dim ad As IBaseFilter = Nothing
            ' This relies on RenderFile having placed a filter with this name on the audio path.
            ' If it did not, the following pin calls fail and the catch marks Failed.
            hr = Graph.FindFilterByName("Default DirectSound Device", ad)
            Dim adIn As IPin = DsFindPin.ByDirection(ad, PinDirection.Input, 0)

            Dim audioOut As IPin = Nothing
            hr = adIn.ConnectedTo(audioOut)
            DsError.ThrowExceptionForHR(hr)
            hr = Graph.Disconnect(audioOut)
            DsError.ThrowExceptionForHR(hr)
            hr = Graph.RemoveFilter(ad)
            DsError.ThrowExceptionForHR(hr)
            ad = Nothing

            Log("Removed audio renderer")

            ' Connect the audio decoder directly to the encoder
            Dim qtIn0 As IPin = DsFindPin.ByDirection(qtFilter, PinDirection.Input, 0)

            hr = Graph.Connect(audioOut, qtIn0)
            DsError.ThrowExceptionForHR(hr)

            Log("Connected audio decoder to audio encoder")

        Catch ex As Exception
            Me.errorMessage = ex.Message
            Log("FAILED TO BUILD ENCODER GRAPH")
            Log("Stack trace: " & ex.StackTrace)
            Me.Failed = True
        End Try

        LogFilters(Graph)

    End Sub
    ''' <summary>
    ''' Polls instead of blocking. Each pass pumps the message queue, refreshes the pass info fields
    ''' from the encoder, and checks for a completion event without waiting. On Error Resume Next
    ''' means an error inside the loop does not end it. The loop stops only when the event code is
    ''' nonzero or cancel is set.
    ''' </summary>
    Public Sub WaitUntilDone()
        On Error Resume Next
        Dim ec As EventCode
        Dim hr As Integer
        Do
            ' Force form to refresh
            System.Windows.Forms.Application.DoEvents()
            encodeStatus.GetCurrentPassInfo(pNumber, pStartTime, pType, frameCountIn, frameCountOut)
            ' A timeout of 0 returns at once, and ec stays 0 until the graph has signalled
            ' completion. ec is a fresh local, so every call starts from 0.
            hr = MediaEvent.WaitForCompletion(0, ec)
        Loop While ec = 0 AndAlso Not cancel
        ' Finished is raised on the caller's thread, so its handler runs before WaitUntilDone
        ' returns.
        If Not cancel Then
            RaiseEvent Finished()
        End If

    End Sub
    ''' <summary>
    ''' The HRESULT is not checked. The result is whatever the encoder wrote into the
    ''' zero-initialised local.
    ''' </summary>
    Public Function GetFrameCountIn() As Integer
        Dim inFrames As Integer
        Dim hr As Integer = encodeStatus.GetInputFrameCount(inFrames)
        Return inFrames
    End Function
    Public Function GetFrameCountOut() As Integer
        Dim outFrames As Integer
        Dim hr As Integer = encodeStatus.GetOutputFrameCount(outFrames)
        Return outFrames
    End Function
    ''' <summary>
    ''' The encoder reports the size as a Long, which is returned whole.
    ''' </summary>
    Public Function GetOutputFileSize() As Long
        Dim fs As Long
        encodeStatus.GetOutputFileSize(fs)
        Return fs
    End Function
    ''' <summary>
    ''' Applies encoder video options. It needs a successfully built graph, because qtFilter must
    ''' exist, and is normally called before Run. The frame rate is passed as a fraction over 10000
    ''' to keep fractional rates: 29.97 becomes 299700/10000 and 23.976 becomes 239760/10000. Source
    ''' timestamps are ignored, identical frames are not coalesced, and temporal compression and
    ''' frame reordering are always enabled.
    ''' </summary>
    Public Sub ConfigureVideoSettings(ByVal width As Integer, ByVal height As Integer, ByVal videoFormat As VideoFormat, ByVal bitRate As Integer, ByVal frameRate As Single, ByVal aspectPreserve As PreserveAspect, ByVal pixelAspect As PixelAspect, ByVal keyFrameInterval As Integer)
        ' Configure the Video Settings.
        Dim pSettings As IVideoSettings = DirectCast(qtFilter, IVideoSettings)
        pSettings.SetObeySourceTimeStamps(False)
        pSettings.SetCoalesceIdenticalFrameSequences(False)
        pSettings.SetVideoFormat(videoFormat)
        pSettings.SetFrameWidth(width)
        pSettings.SetFrameHeight(height)
        pSettings.SetDataRate(bitRate)
        pSettings.SetFrameRate(CInt(frameRate * 10000), 10000)
        pSettings.SetPreserveAspect(aspectPreserve)
        pSettings.SetPixelAspect(pixelAspect)
        pSettings.SetKeyFrameFreq(keyFrameInterval)
        pSettings.SetEnableTemporalCompression(True)
        pSettings.SetEnableFrameReordering(True)
        pSettings = Nothing
    End Sub
    ''' <summary>
    ''' Maps UI list indexes to encoder enums. For example, audioFormat 1 gives LinearPCM and
    ''' sampleRate 7 gives 44100 Hz. An index outside 0-8 for the format or 0-11 for the rate leaves
    ''' that variable at its default enum value with no error. Audio truncation is always turned on.
    ''' </summary>
    Public Sub ConfigureAudioSettings(ByVal audioFormat As Integer, ByVal channels As AudioChannels, ByVal sampleRate As Integer)
        ' Set the Audio format, samplerate, and channels.
        Dim audioformatF As eWorker.QTEncoderLib.AudioFormat
        Select Case audioFormat
            Case 0
                audioformatF = eWorker.QTEncoderLib.AudioFormat.ALaw
            Case 1
                audioformatF = eWorker.QTEncoderLib.AudioFormat.LinearPCM
            Case 2
                audioformatF = eWorker.QTEncoderLib.AudioFormat.AppleLossless
            Case 3
                audioformatF = eWorker.QTEncoderLib.AudioFormat.IMAADPCM
            Case 4
                audioformatF = eWorker.QTEncoderLib.AudioFormat.MACE3
            Case 5
                audioformatF = eWorker.QTEncoderLib.AudioFormat.MACE6
            Case 6
                audioformatF = eWorker.QTEncoderLib.AudioFormat.QDesign2
            Case 7
                audioformatF = eWorker.QTEncoderLib.AudioFormat.QualcommPureVoice
            Case 8
                audioformatF = eWorker.QTEncoderLib.AudioFormat.ULaw
        End Select
        Dim sampleRateF As eWorker.QTEncoderLib.SampleRate
        Select Case sampleRate
            Case 0
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e8000Hz
            Case 1
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e11025Hz
            Case 2
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e12000Hz
            Case 3
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e16000Hz
            Case 4
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e22050Hz
            Case 5
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e24000Hz
            Case 6
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e32000Hz
            Case 7
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e44100Hz
            Case 8
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e48000Hz
            Case 9
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e88200Hz
            Case 10
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e96000Hz
            Case 11
                sampleRateF = eWorker.QTEncoderLib.SampleRate.e192000Hz
        End Select

        Dim pSettings As IAudioSettings = DirectCast(qtFilter, IAudioSettings)
        pSettings.SetAudioFormat(audioformatF)
        pSettings.SetSampleRate(sampleRateF)
        pSettings.SetChannels(channels)
        pSettings.SetTruncateAudio(True)
        pSettings = Nothing
    End Sub
    ''' <summary>
    ''' Makes the renderer a child of the control's window, sends its mouse and keyboard messages to
    ''' the control, and fits the picture inside the control's client area at the target aspect
    ''' ratio. For example, a 720x480 target (ratio 1.5) in a 640x480 control gives 640x427 at top
    ''' 26, a letterbox. In an 800x400 control, the computed height of 533 is too tall, so the size
    ''' becomes 600x400 at left 100, a pillarbox.
    ''' </summary>
    Public Sub ConfigureVideoWindow(ByVal hWin As System.Windows.Forms.Control)
        ' Set the video window
        VideoWindow.put_Owner(hWin.Handle)
        VideoWindow.put_MessageDrain(hWin.Handle)
        VideoWindow.put_WindowStyle(WindowStyle.Child Or WindowStyle.ClipSiblings Or WindowStyle.ClipChildren)

        ' Need to get the controls left, top, width and height
        Dim rect As Rectangle = hWin.ClientRectangle

        ' Get the aspect ratio of the movie, and letterbox/pillarbox as needed
        Dim AspectRatio As Single = m_targetWidth / m_targetHeight
        ' Get the new width and height
        Dim NewWidth As Integer = rect.Width
        ' Assigning the Double results to Integer rounds them with banker's rounding, so 426.67
        ' becomes 427 and a top offset of 26.5 becomes 26.
        Dim NewHeight As Integer = rect.Width / AspectRatio
        ' If the new height is larger than the control, then rescale
        If NewHeight > rect.Height Then
            NewWidth = rect.Height * AspectRatio
            NewHeight = rect.Height
        End If
        ' Get the centers of the rectangles
        Dim NewTop As Integer = (rect.Height - NewHeight) / 2
        Dim NewLeft As Integer = (rect.Width - NewWidth) / 2

        ' Position the window
        VideoWindow.SetWindowPosition(NewLeft, NewTop, NewWidth, NewHeight)

        VideoWindow.put_Visible(OABool.True)
    End Sub
    Public Function GetHeight() As Integer
        Return m_targetHeight
    End Function
    Public Function GetWidth() As Integer
        Return m_targetWidth
    End Function
    ''' <summary>
    ''' Returns the renderer's preferred width-to-height ratio, for example 16 and 9 giving about
    ''' 1.778. It returns 0.0 when the call fails or either part is zero.
    ''' </summary>
    Public Function GetAspectRatio() As Single
        Dim arX As Integer, arY As Integer
        hr = Me.BasicVideo2.GetPreferredAspectRatio(arX, arY)
        If hr <> 0 Then Return 0.0
        If arX = 0 Or arY = 0 Then Return 0.0
        Return arX / arY
    End Function
    ''' <summary>
    ''' The renderer reports the average frame duration in seconds, for example 0.04 for 25 fps. The
    ''' HRESULT is ignored.
    ''' </summary>
    Public Function GetAverageTimePerFrame() As Double
        Dim dVal As Double
        Dim hr As Integer = Me.BasicVideo2.get_AvgTimePerFrame(dVal)
        Return dVal
    End Function
    ''' <summary>
    ''' Returns the same seconds-per-frame value as GetAverageTimePerFrame. TimeToMediaPosition uses
    ''' it as the length of one frame.
    ''' </summary>
    Public Function GetFrameRateSecs() As Double
        Dim dVal As Double
        Dim hr As Integer = Me.BasicVideo2.get_AvgTimePerFrame(dVal)
        Return dVal
    End Function
    ''' <summary>
    ''' Converts seconds per frame to frames per second, so 0.04 gives 25.0. It returns 0.0 when the
    ''' call fails or the duration is not positive.
    ''' </summary>
    Public Function GetFrameRateFPS() As Double
        Dim dVal As Double
        Dim hr As Integer = Me.BasicVideo2.get_AvgTimePerFrame(dVal)
        If hr = 0 Then
            If dVal > 0 Then
                Return (1 / dVal)
            End If
            Return 0.0
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' A timeout of 0 means the state is read without waiting. While a transition is still pending,
    ''' the returned code is a success code and does not throw, so the intermediate state is
    ''' returned as it is.
    ''' </summary>
    Public Function GetState() As Integer
        Dim curState As FilterState
        hr = MediaControl.GetState(0, curState)
        DsError.ThrowExceptionForHR(hr)
        Return curState
    End Function
    ''' <summary>
    ''' Any exception is swallowed, so the default of 0.0 comes back when the stop time cannot be
    ''' read.
    ''' </summary>
    Public Function GetStopTime() As Double
        Dim dStopVal As Double
        Try
            hr = MediaPosition.get_StopTime(dStopVal)
        Catch ex As Exception

        End Try
        Return dStopVal
    End Function
    ''' <summary>
    ''' Returns 0.0 when the seeking capabilities lack duration support. Otherwise it returns the
    ''' IMediaPosition duration in seconds, and a failed HRESULT throws.
    ''' </summary>
    Public Function GetDuration() As Double
        If Not Me.CanGetDuration() = True Then
            Return 0.0
        End If
        Dim dLengthVal As Double
        Try
            hr = MediaPosition.get_Duration(dLengthVal)
        Catch ex As Exception

        End Try
        DsError.ThrowExceptionForHR(hr)
        Return CDbl(dLengthVal)
    End Function
    ''' <summary>
    ''' IMediaSeeking reports in 100-nanosecond units under the media-time format, so 300,000,000
    ''' becomes 30.0 seconds. The division is only meaningful while that time format is selected,
    ''' since SetTimeFormatToFrames or SetTimeFormatToSamples change the units.
    ''' </summary>
    Public Function GetDurationSeeking() As Double
        Dim dLengthVal As Long
        Dim hr As Integer = MediaSeeking.GetDuration(dLengthVal)
        Return CDbl(dLengthVal / 10000000.0)
    End Function
    ''' <summary>
    ''' If the call throws, the function falls off the end and returns its default of 0.0.
    ''' </summary>
    Public Function GetPosition() As Double
        ' Get the current position
        Dim dblPos As Double
        Try
            Dim hr As Integer = MediaPosition.get_CurrentPosition(dblPos)
            DsError.ThrowExceptionForHR(hr)
            Return dblPos
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Reads the current position through GetPositions and converts 100-nanosecond units to
    ''' seconds. The stop position is discarded.
    ''' </summary>
    Public Function GetPositions() As Double
        Dim curPos As Long
        hr = MediaSeeking.GetPositions(curPos, 0)
        Return curPos / 10000000.0
    End Function
    ''' <summary>
    ''' Same unit conversion as GetDurationSeeking. It returns 0.0 if the call throws.
    ''' </summary>
    Public Function GetPositionSeeking() As Double
        Dim hr As Integer
        Dim dblPos As Long
        Try
            hr = MediaSeeking.GetCurrentPosition(dblPos)
            Return CDbl(dblPos / 10000000.0)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The position is in seconds. Any failure is swallowed, so the caller gets no signal that the
    ''' seek did not happen.
    ''' </summary>
    Public Sub SetPosition(ByVal NewPosition As Double)
        Try
            Dim hr As Integer = MediaPosition.put_CurrentPosition(NewPosition)
            DsError.ThrowExceptionForHR(hr)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Takes seconds, clamps them to the duration, and converts to 100-nanosecond units, so 2.5
    ''' becomes 25,000,000. Only the start position changes; the stop position is left alone. A
    ''' stopped graph is paused after the seek. The HRESULT is checked only after that, so a failed
    ''' seek still pauses the graph before throwing.
    ''' </summary>
    Public Sub SetPositionSeeking(ByVal newPosition As Double)
        If newPosition > Me.GetDurationSeeking() Then
            System.Console.WriteLine("Max pos reached")
            newPosition = Me.GetDurationSeeking()
        End If
        newPosition = newPosition * 10000000.0
        Dim hr As Integer = Me.MediaSeeking.SetPositions(New DsLong(CLng(newPosition)), AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
        If Me.GetState = FilterState.Stopped Then
            System.Console.WriteLine("Filter is stopped in MediaSeeking.SetPositions")
            Me.Pause()

        End If
        DsError.ThrowExceptionForHR(hr)
    End Sub
    ''' <summary>
    ''' Both times are in seconds and become absolute 100-nanosecond positions, so 10 and 20 become
    ''' 100,000,000 and 200,000,000. The HRESULT is not checked.
    ''' </summary>
    Public Sub SetStartStopTimes(ByVal StartTime As Double, ByVal StopTime As Double)
        StartTime = StartTime * 10000000.0
        StopTime = StopTime * 10000000.0
        Dim hr As Integer = Me.MediaSeeking.SetPositions(New DsLong(CLng(StartTime)), AMSeekingSeekingFlags.AbsolutePositioning, New DsLong(CLng(StopTime)), AMSeekingSeekingFlags.AbsolutePositioning)
    End Sub
    ''' <summary>
    ''' IBasicAudio balance runs from -10000 (left) to 10000 (right), with 0 centred. The result is
    ''' stored but not checked.
    ''' </summary>
    Public Sub SetAudioBalance(ByVal balance As Integer)
        ' Adjust the audio balance
        hr = BasicAudio.put_Balance(balance)
    End Sub
    ''' <summary>
    ''' Removing the sync source leaves the graph with no reference clock, so samples are processed
    ''' as fast as the filters allow, which suits encoding rather than real-time preview. The Run
    ''' HRESULT is not checked.
    ''' </summary>
    Public Sub Run(ByVal turnOffClock As Boolean)
        ' Set the sync source
        If turnOffClock Then
            MediaFilter.SetSyncSource(Nothing)
        End If

        hr = MediaControl.Run()

    End Sub
    Public Sub Halt()
        hr = MediaControl.Stop()
        DsError.ThrowExceptionForHR(hr)
    End Sub
    Public Sub Pause()
        ' Pause returns S_FALSE (1) while the transition is still in progress. The loop then waits
        ' on GetState while it reports the state as intermediate, for at most 5 seconds. A failure
        ' from either call ends the wait and throws below.
        hr = MediaControl.Pause()
        If hr = 1 Then
            Dim curState As FilterState
            Dim tries As Integer
            Do
                hr = MediaControl.GetState(100, curState)
                tries += 1
            Loop While hr = DsResults.S_StateIntermediate AndAlso tries < 50

        End If
        ' If 50 polls pass and the state is still intermediate, hr holds a success code, so Pause
        ' returns without throwing even though the transition has not finished.
        DsError.ThrowExceptionForHR(hr)
    End Sub
    ''' <summary>
    ''' StopWhenReady lets the graph cue data in a paused state before it stops, so a frame can be
    ''' shown at the current position.
    ''' </summary>
    Public Sub StopWhenReady()
        hr = MediaControl.StopWhenReady()
        DsError.ThrowExceptionForHR(hr)
    End Sub
    ''' <summary>
    ''' Steps one frame in seconds, using 1 divided by gbTCFrameRate. At 25 fps the step is 0.04 s.
    ''' At position 9.98 with a 10.00 s duration, position plus step passes the end, so the position
    ''' is set to 9.96, one step before the end, rather than to the end.
    ''' </summary>
    Public Sub StepForward()
        Dim position As Double = Me.GetPosition()
        Dim duration As Double = Me.GetDuration()
        Dim stepVal As Double = 1 / gbTCFrameRate
        If position + stepVal > duration Then
            hr = MediaPosition.put_CurrentPosition(duration - stepVal)
        Else
            hr = MediaPosition.put_CurrentPosition(position + stepVal)
        End If
        DsError.ThrowExceptionForHR(hr)
    End Sub
    ''' <summary>
    ''' Moves by one frame through IMediaSeeking. If the step would reach or pass the end, it seeks
    ''' to the duration and stops the graph, printing the resulting state to the console.
    ''' </summary>
    Public Sub StepForwardSeeking()
        Dim position As Double = Me.GetPositionSeeking()
        Dim duration As Double = Me.GetDurationSeeking()
        Dim stepVal As Double = 1 / gbTCFrameRate
        If position + stepVal < duration Then
            Me.SetPositionSeeking(position + stepVal)
        Else
            Me.SetPositionSeeking(duration)
            Me.MediaControl.Stop()
            Dim state As Integer = Me.GetState
            System.Console.WriteLine(state)
        End If

    End Sub
    ''' <summary>
    ''' Asks the graph to step exactly one frame through its own frame-step support instead of
    ''' seeking. The HRESULT is only printed.
    ''' </summary>
    Public Sub StepForwardWithAudio()
        Dim hr As Integer = Me.VideoFrameStep.Step(1, Nothing)
        System.Console.WriteLine("Step returned " & CStr(hr))
    End Sub
    ''' <summary>
    ''' Reads the position through IMediaPosition but seeks through SetPositionSeeking. A step that
    ''' would go below zero clamps to 0.0. The final check uses the shared hr field, which this
    ''' method does not set.
    ''' </summary>
    Public Sub StepBack()
        Dim position As Double = Me.GetPosition()
        Dim stepVal As Double = 1 / gbTCFrameRate
        If position - stepVal < 0.0 Then
            Me.SetPositionSeeking(0.0)
        Else
            Me.SetPositionSeeking(position - stepVal)
        End If
        DsError.ThrowExceptionForHR(hr)

    End Sub
    ''' <summary>
    ''' Unlike StepBack, this does nothing when less than one frame remains before zero, instead of
    ''' clamping.
    ''' </summary>
    Public Sub StepBackSeeking()
        Dim position As Double = Me.GetPositionSeeking()
        Dim stepVal As Double = 1 / gbTCFrameRate
        If position - stepVal >= 0.0 Then
            Me.SetPositionSeeking(position - stepVal)
        End If

    End Sub
    Public Sub StepBackWithAudio()

    End Sub
    Public Sub Rewind()
        '** THIS is drop and go, not accurate but speedy
        ' Rewind the graph (one second)
        Dim position As Double = Me.GetPosition()
        ' A position of 0.4 would go to -0.6, so it clamps to 0.0.
        If position - 1.0 < 0.0 Then
            hr = MediaPosition.put_CurrentPosition(0.0)
        Else
            hr = MediaPosition.put_CurrentPosition(position - 1.0)
        End If
        DsError.ThrowExceptionForHR(hr)
    End Sub
    Public Sub Forward()
        '** THIS is drop and go, not accurate but speedy
        ' Forward the graph (one second)
        Dim position As Double = Me.GetPosition
        ' GetDuration returns 0.0 when the duration cannot be read. Then any position fails this
        ' test and the seek goes to 0.0.
        If position + 1.0 <= Me.GetDuration Then
            hr = MediaPosition.put_CurrentPosition(position + 1.0)
            DsError.ThrowExceptionForHR(hr)
        Else
            hr = MediaPosition.put_CurrentPosition(Me.GetDuration)
            DsError.ThrowExceptionForHR(hr)
        End If
    End Sub
    ''' <summary>
    ''' Moves back one second, clamping at 0.0. A position of exactly 1.0 also takes the clamp
    ''' branch, which still ends at 0.0.
    ''' </summary>
    Public Sub RewindSeeking()
        Dim position As Double = Me.GetPositionSeeking()
        If position - 1.0 > 0.0 Then
            Me.SetPositionSeeking(position - 1.0)
        Else
            Me.SetPositionSeeking(0.0)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing in the last second. With duration 10 and position 9.5, the position stays where
    ''' it is, unlike Forward, which clamps to the end.
    ''' </summary>
    Public Sub ForwardSeeking()
        Dim duration As Double = Me.GetDurationSeeking
        Dim position As Double = Me.GetPositionSeeking
        If position + 1.0 < duration Then
            Me.SetPositionSeeking(position + 1.0)
        End If
    End Sub
    ''' <summary>
    ''' These three return True only for S_OK. Changing the format also changes the units that every
    ''' Seeking method divides by 10,000,000.
    ''' </summary>
    Public Function SetTimeFormatToFrames() As Boolean
        Dim hr As Integer = Me.MediaSeeking.SetTimeFormat(TimeFormat.Frame)
        If hr = 0 Then Return True

        Return False
    End Function
    Public Function SetTimeFormatToMediaTime() As Boolean
        Dim hr As Integer = Me.MediaSeeking.SetTimeFormat(TimeFormat.MediaTime)
        If hr = 0 Then Return True
        Return False
    End Function
    Public Function SetTimeFormatToSamples() As Boolean
        Dim hr As Integer = Me.MediaSeeking.SetTimeFormat(TimeFormat.Sample)
        If hr = 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Pos is in 100-nanosecond ticks, the same unit as IMediaSeeking media time. For example,
    ''' 12,345,670,000 ticks formats as 00:20:34.567.
    ''' </summary>
    Private Function MediaPositionToTime(ByVal Pos As Long) As String
        ' you can change the time string for more precision

        Dim ElapsedTime As New TimeSpan(Pos)
        Return String.Format("{0:00}:{1:00}:{2:00}.{3:000}", _
        ElapsedTime.Hours, ElapsedTime.Minutes, _
        ElapsedTime.Seconds, ElapsedTime.Milliseconds)
    End Function
    ''' <summary>
    ''' Expects fixed positions "HH:MM:SS:FF": characters 1-2 are hours, 4-5 minutes, 7-8 seconds,
    ''' and the last two characters are multiplied by the frame duration, so they count frames. With
    ''' a frame duration of 0.04, "01:02:03:12" gives 3600 + 120 + 3 + 0.48 = 3723.48 seconds. A
    ''' frame duration of 0 falls back to 1 divided by the DefaultFrameRate setting. Non-numeric
    ''' fields make the CInt and CSng conversions throw.
    ''' </summary>
    Public Function TimeToMediaPosition(ByVal Time As String) As Double
        Dim Hours As Integer = CInt(Left(Time, 2))
        Dim Minutes As Integer = CInt(Mid(Time, 4, 2))
        Dim Seconds As Single = CSng(Mid(Time, 7, 2))
        Dim mSec As Single = CSng(Right(Time, 2))
        Dim maconframeincrement As Single
        Hours = Hours * 3600
        Minutes = Minutes * 60
        maconframeincrement = Me.GetFrameRateSecs
        If maconframeincrement = 0 Then
            maconframeincrement = 1 / My.Settings.DefaultFrameRate
        End If
        mSec = mSec * maconframeincrement
        Seconds += Hours + Minutes + mSec
        Return Seconds
    End Function
    Public Sub StopGraph()
        ReleaseAllResources()
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ReleaseAllResources()
    End Sub
    ''' <summary>
    ''' Collects every filter first and then logs each name. An EnumFilters failure throws, but an
    ''' exception during collection or logging is swallowed, so the log may be cut short.
    ''' </summary>
    Private Sub LogFilters(ByVal graphBuilder As IGraphBuilder)
        Dim filtArray As ArrayList = New ArrayList
        Dim enumerator As IEnumFilters
        Dim filtInfo As FilterInfo

        ' Get an enumerator for the filter graph.
        hr = graphBuilder.EnumFilters(enumerator)
        DsError.ThrowExceptionForHR(hr)

        Dim filterArray(0) As IBaseFilter

        Try
            ' Create an array of filters and get the first filter
            While (enumerator.Next(filterArray.Length, filterArray, IntPtr.Zero) = 0)
                filtArray.Add(filterArray(0))
            End While


            'Log each filter
            Log("Filters in graph:")
            For Each filter As IBaseFilter In filtArray
                filter.QueryFilterInfo(filtInfo)
                Log("  ---> " & filtInfo.achName)
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Collects all filters before removing any, because changing the graph while an enumerator is
    ''' open puts that enumerator out of sync. Each removed filter is released. The ROT entry is
    ''' then disposed. Errors from the removal phase are swallowed, while a Nothing argument or a
    ''' failed EnumFilters throws.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, _
     UnmanagedCode:=True)> _
   Public Sub RemoveAllFilters(ByVal graphBuilder As IGraphBuilder)
        Dim enumerator As IEnumFilters
        Dim hr As Integer = 0
        Dim filtArray As New ArrayList
        If (graphBuilder Is Nothing) Then
            Throw New ArgumentNullException("graphBuilder")
        End If

        hr = graphBuilder.EnumFilters(enumerator)
        DsError.ThrowExceptionForHR(hr)
        Try
            Dim fs(0) As IBaseFilter
            ' Loop through each filter adding it to a list
            While ((enumerator.Next(fs.Length, fs, IntPtr.Zero)) = 0)
                filtArray.Add(fs(0))
            End While

        Finally
            Marshal.ReleaseComObject(enumerator)
        End Try

        ' Now remove each filter from the graph
        Try

            For Each filt As IBaseFilter In filtArray

                hr = graphBuilder.RemoveFilter(filt)
                Marshal.ReleaseComObject(filt)
            Next
            If Not DsRot Is Nothing Then
                DsRot.Dispose()
                DsRot = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Every step checks for Nothing first and clears the field, so calling this a second time does
    ''' nothing further. The graph is stopped first, then the filters created separately are
    ''' released. The notification window is cleared, the ROT entry disposed, and the graph released
    ''' last.
    ''' </summary>
    Public Sub ReleaseAllResources()

        If Not Me.MediaControl Is Nothing Then
            Me.MediaControl.Stop()
            Me.MediaControl = Nothing
        End If

        ' The mixer, converter, tee and encoder were each created on their own, so releasing the
        ' graph does not release them. The encoder holds the output file until it is released.
        If Not Me.picMixer Is Nothing Then
            If Marshal.IsComObject(Me.picMixer) Then Marshal.ReleaseComObject(Me.picMixer)
            Me.picMixer = Nothing
        End If

        If Not Me.videoConverter Is Nothing Then
            If Marshal.IsComObject(Me.videoConverter) Then Marshal.ReleaseComObject(Me.videoConverter)
            Me.videoConverter = Nothing
        End If

        If Not Me.infTeeFlt Is Nothing Then
            If Marshal.IsComObject(Me.infTeeFlt) Then Marshal.ReleaseComObject(Me.infTeeFlt)
            Me.infTeeFlt = Nothing
        End If

        If Not Me.qt Is Nothing Then
            If Marshal.IsComObject(Me.qt) Then Marshal.ReleaseComObject(Me.qt)
            Me.qt = Nothing
        End If

        ' Free video window
        If Not Me.VideoWindow Is Nothing Then
            Me.VideoWindow = Nothing
        End If


        ' Clearing the notification window stops the graph from posting event messages to a window
        ' after release.
        If Not MediaEvent Is Nothing Then
            hr = MediaEvent.SetNotifyWindow(IntPtr.Zero, 0, IntPtr.Zero)
        End If
        If Not MediaEvent Is Nothing Then
            Me.MediaEvent = Nothing
        End If
        If Not MediaPosition Is Nothing Then
            Me.MediaPosition = Nothing
        End If
        If Not MediaSeeking Is Nothing Then
            Me.MediaSeeking = Nothing
        End If
        ' A failure while disposing the ROT entry is ignored, and the field is cleared either way.
        If Not Me.DsRot Is Nothing Then
            Try
                DsRot.Dispose()
            Catch ex As Exception

            Finally
                Me.DsRot = Nothing
            End Try

        End If
        'release the graph
        If Not Graph Is Nothing Then
            If Marshal.IsComObject(Me.Graph) Then Marshal.ReleaseComObject(Me.Graph)
            Me.Graph = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Falls back to 1.0, normal speed, when the rate cannot be read.
    ''' </summary>
    Public Function GetRate() As Double
        Dim hrGetRate As Integer
        Dim dRate As Double
        Try
            hrGetRate = MediaSeeking.GetRate(dRate)
            DsError.ThrowExceptionForHR(hrGetRate)

        Catch ex As Exception
            Return 1.0
        End Try

        Return dRate
    End Function

    ''' <summary>
    ''' The graph is paused before the rate change and stays paused afterwards, so the caller has to
    ''' Run again. Failures, including rejected rates, are swallowed.
    ''' </summary>
    Public Sub SetRate(ByVal dRate As Double)
        Dim hr As Integer
        Try
            hr = MediaControl.Pause()
            hr = MediaSeeking.SetRate(dRate)
            DsError.ThrowExceptionForHR(hr)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Drains every queued graph event without waiting and frees each event's parameters. A
    ''' completion event rewinds to 0 and stops once data is cued. A playback error stops the graph
    ''' outright. It returns at once if the event interface has already been released.
    ''' </summary>
    Public Sub HandleGraphEvent()
        Dim hr As Integer = 0
        Dim evCode As EventCode
        Dim p1 As Integer, p2 As Integer
        If Me.MediaEvent Is Nothing Then Return
        While Me.MediaEvent.GetEvent(evCode, p1, p2, 0) = 0
            ' Spoof the event to the console for debugging
            Console.WriteLine(evCode.ToString)
            hr = Me.MediaEvent.FreeEventParams(evCode, p1, p2)
            If evCode = EventCode.Complete Then
                Dim pos As New DsLong(0)
                hr = Me.MediaSeeking.SetPositions(pos, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
                Me.MediaControl.StopWhenReady()
            ElseIf evCode = EventCode.StErrStPlaying Then
                Me.MediaControl.Stop()
            End If
        End While

    End Sub
    ''' <summary>
    ''' Each capability test starts from zero flags. A failed GetCapabilities therefore reports
    ''' False rather than reading stale bits.
    ''' </summary>
    Public Function CanSeekForwards() As Boolean
        Dim caps As AMSeekingSeekingCapabilities
        caps = 0
        Dim hr As Integer = MediaSeeking.GetCapabilities(caps)
        If (caps And AMSeekingSeekingCapabilities.CanSeekForwards) <> 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same pattern as CanSeekForwards, testing the backwards flag.
    ''' </summary>
    Public Function CanSeekBackwards() As Boolean
        Dim caps As AMSeekingSeekingCapabilities
        caps = 0
        Dim hr As Integer = MediaSeeking.GetCapabilities(caps)
        If (caps And AMSeekingSeekingCapabilities.CanSeekBackwards) <> 0 Then
            Return True
        End If
        Return False
    End Function
    Public Function CanGetCurrentPos() As Boolean
        Dim caps As AMSeekingSeekingCapabilities
        caps = 0
        Dim hr As Integer = MediaSeeking.GetCapabilities(caps)
        If (caps And AMSeekingSeekingCapabilities.CanGetCurrentPos) <> 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' GetDuration relies on this check before asking IMediaPosition for the duration.
    ''' </summary>
    Public Function CanGetDuration() As Boolean
        Dim caps As AMSeekingSeekingCapabilities
        caps = 0
        Dim hr As Integer = MediaSeeking.GetCapabilities(caps)
        If (caps And AMSeekingSeekingCapabilities.CanGetDuration) <> 0 Then
            Return True
        End If
        Return False
    End Function
    Public Function CanSeekAbsolute() As Boolean
        Dim caps As AMSeekingSeekingCapabilities
        caps = 0
        Dim hr As Integer = MediaSeeking.GetCapabilities(caps)
        If (caps And AMSeekingSeekingCapabilities.CanSeekAbsolute) <> 0 Then
            Return True
        End If
        Return False
    End Function
    Public Function CanGetStopPos() As Boolean
        Dim caps As AMSeekingSeekingCapabilities
        caps = 0
        Dim hr As Integer = MediaSeeking.GetCapabilities(caps)
        If (caps And AMSeekingSeekingCapabilities.CanGetStopPos) <> 0 Then
            Return True
        End If
        Return False
    End Function
#Region "bitmap_controls"
    ''' <summary>
    ''' Returns False only when the mixer call throws. A returned cookie of 0 is printed to the
    ''' console, but the function still returns True.
    ''' </summary>
    Public Function AddImage(ByVal FileName As String, ByRef Cookie As UInteger) As Boolean
        '*********************************************************
        ' Add an image to the picture mixer.  FileName is the path
        ' of the .bmp or .ico file.  Cookie is the target variable
        ' where the image's unique ID will be stored.
        '*********************************************************
        Try
            Dim tsBogus As New PICTUREMIXERLib.tagSIZE
            Me.picMixer.AddImage(FileName, 0, tsBogus, Cookie)
            If Cookie = 0 Then
                Console.WriteLine("Cookie is zero")
            End If
        Catch
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same result rule as AddImage. The bitmap is added under the item name "Logo". hBitmap is
    ''' passed ByRef, so the mixer may write back to the caller's variable.
    ''' </summary>
    Public Function AddImageFromHandle(ByRef hBitmap As Integer, ByRef Cookie As UInteger) As Boolean
        Try
            Dim dsBogus As New PICTUREMIXERLib.tagSIZE
            Me.picMixer.AddImageFromHandle(hBitmap, _
                                           "Logo", _
                                           -1, _
                                           -1, _
                                           dsBogus, _
                                           Cookie)
            If Cookie = 0 Then
                Console.WriteLine("Cookie is zero")
            End If
        Catch
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' When the mixer holds no items, the call is skipped, so hiding or showing on an empty mixer
    ''' does nothing.
    ''' </summary>
    Public Sub ShowHideImage(ByVal Cookie As UInteger, ByVal bShow As Integer)
        ' **********************************************************************
        ' Show or Hide the indicated image.  bShow needs to be .TRUE. or .FALSE.
        ' **********************************************************************

        If CookiesExist() Then
            Me.picMixer.ShowItem(Cookie, bShow)
        End If


    End Sub
    Public Sub SetBitmapAlpha(ByVal Cookie As UInteger, ByVal Alpha As Byte)
        ' *************************************************************************************
        ' Set the Alpha value.  The values go from 0 - 256.  0 is a hole, 256 is solid opacity
        ' *************************************************************************************

        If CookiesExist() Then
            Me.picMixer.SetItemAlpha(Cookie, Alpha)
        End If
    End Sub
    ''' <summary>
    ''' Skipped when the mixer is empty. CookiesExist checks only that some item exists, not that
    ''' this cookie is one of them.
    ''' </summary>
    Public Sub SetItemPos(ByVal Cookie As UInteger, _
                               ByVal Xpos As Integer, _
                               ByVal Ypos As Integer)
        If Me.CookiesExist Then
            Me.picMixer.SetItemPos(Cookie, Xpos, Ypos)
        End If

    End Sub
    ''' <summary>
    ''' When the mixer is empty, the function ends without Return and yields 0.
    ''' </summary>
    Public Function GetItemXPos(ByVal Cookie As UInteger) As Integer
        If Me.CookiesExist Then
            Dim Xpos As Integer
            Dim Ypos As Integer
            Me.picMixer.GetItemPos(Cookie, Xpos, Ypos)
            Return Xpos
        End If
    End Function
    ''' <summary>
    ''' When the mixer is empty, the function returns 0, as GetItemXPos does.
    ''' </summary>
    Public Function GetItemYPos(ByVal Cookie As UInteger) As Integer
        If Me.CookiesExist Then
            Dim Xpos As Integer
            Dim Ypos As Integer
            Me.picMixer.GetItemPos(Cookie, Xpos, Ypos)
            Return Ypos
        End If
    End Function
    ''' <summary>
    ''' Returns 0 if the mixer call throws.
    ''' </summary>
    Public Function GetItemCount() As Integer
        Try
            Dim iCount As Integer
            Me.picMixer.GetItemCount(iCount)
            Return iCount
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Alpha is a ByVal copy that the mixer call overwrites and that is then returned. When the
    ''' mixer is empty, the caller's own value comes back unchanged.
    ''' </summary>
    Public Function GetBitmapAlpha(ByVal Cookie As UInteger, ByVal Alpha As Byte) As Integer
        ' *************************************************************************************
        ' Get the Alpha value.  The values go from 0 - 256.  0 is a hole, 256 is solid opacity
        ' *************************************************************************************

        If CookiesExist() Then
            Me.picMixer.GetItemAlpha(Cookie, Alpha)
        End If
        Return Alpha
    End Function
    ''' <summary>
    ''' Failures are swallowed, as they are in RemoveAll.
    ''' </summary>
    Public Sub RemoveImage(ByVal Cookie As UInteger)
        ' ******************************************
        ' Remove the image from the picture mixer.
        ' ******************************************

        Try
            If CookiesExist() Then
                Me.picMixer.RemoveItem(Cookie)
            End If
        Catch ex As Exception

        End Try

    End Sub
    Public Sub RemoveAll()
        ' ********************************************
        ' Remove all images from the picture mixer.
        ' ********************************************
        Try
            Me.picMixer.RemoveAllItems()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds a fixed outlined text item and positions it using its measured size. The x position is
    ''' the item width divided by 20, so a 300-pixel-wide item is placed at x 15, y 10. textupdate
    ''' receives the new item's cookie.
    ''' </summary>
    Public Sub AddSpoiler()
        Dim textSize As Integer
        Dim itemType As ITEM_TYPE = ITEM_TYPE.ITEM_TEXT_OUTLINED
        Dim textProps As OVERLAY_PROPS
        textProps.bShow = -1
        textProps.sAlphaValue = 256
        textProps.lBackColor = 805306368
        textProps.lForeColor = -1
        textProps.bsTextString = "Spot QTE trial version"
        textSize = 16

        Dim textupdate As Long
        Dim size As PICTUREMIXERLib.tagSIZE
        Me.picMixer.AddOutlinedTextVB(itemType, "Arial", textSize, 0, textProps, size, textupdate)

        Me.picMixer.GetItemSize(textupdate, size)
        Me.picMixer.SetItemPos2(textupdate, CInt(size.cx / 10 / 2), 10)
    End Sub
    ''' <summary>
    ''' Adds outlined Arial text at size 36 and returns the cookie the mixer assigns. The zero-size
    ''' tagSIZE is passed, and the mixer fills in the size.
    ''' </summary>
    Public Function AddText(ByVal sz As String) As UInteger
        ' ****************************************************
        '  Given a string, add some text to the picture mixer.
        ' ****************************************************
        '     New.  Converted to the new PictureMixer2 interface.

        Dim nCookie As UInteger
        ' Create this size that we cause it to go to the 
        ' preferred size automagically.
        Dim ts As New PICTUREMIXERLib.tagSIZE
        Me.picMixer.AddOvlText2(sz, _
                                PICTUREMIXERLib.ITEM_TYPE.ITEM_TEXT_OUTLINED, _
                                "Arial", _
                                36, _
                                ts, _
                                &HFFFFFF, _
                                0, _
                                nCookie)
        Return nCookie
    End Function
    ''' <summary>
    ''' Unlike ShowHideImage, this has no empty-mixer guard and always passes 1 as the show flag.
    ''' </summary>
    Public Sub ShowItem(ByVal nCookie As UInteger)
        Me.picMixer.ShowItem(nCookie, 1)
    End Sub
    Public Sub RemoveItem(ByVal ncookie As UInteger)
        Me.picMixer.RemoveItem(ncookie)
    End Sub
    ''' <summary>
    ''' Maps an item index to its cookie. The item's text and type are read but discarded.
    ''' </summary>
    Public Function GetItemInfo(ByVal nIndex As Integer) As UInteger
        Dim nCookie As UInteger
        Dim itType As PICTUREMIXERLib.ITEM_TYPE

        Dim szText As String = Nothing

        Me.picMixer.GetItemInfo(nIndex, _
                                nCookie, _
                                szText, _
                                itType)
        Return nCookie
    End Function
    ''' <summary>
    ''' Stops the graph, changes the buffer setting and runs again. A graph that was paused is
    ''' therefore left running. Failures are swallowed.
    ''' </summary>
    Public Sub UseBuffer(ByVal bUse As Integer)
        ' ***************************************************************
        ' Use an extra buffer, to get rid of the shimmering text/bitmaps
        ' ***************************************************************
        '** NOTE that we want to make sure that we don't kill the
        '**   frame rate, so try to show/hide only during rewind/fast forward
        '** Also the original code completely suspended the running of the app
        '**   during these calls, this is no longer the case, at least in testing.
        '**   Additional testing is necessary.
        Try
            Me.MediaControl.Stop()
            Me.picMixer.UseExtraBuffer(bUse)
            Me.MediaControl.Run()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The string goes unchanged to the mixer, and GetColorSpace reads it back through ColorOut.
    ''' </summary>
    Public Sub SetColorSpace(ByVal ColorIn As String)
        ' **************************************************
        '  Set the internal color space to RGB or YUV
        ' **************************************************

        Me.picMixer.SetColorSpace(ColorIn)
    End Sub
    Public Sub GetColorSpace(ByRef ColorOut As String)
        'Returns "YUV" or "RGB"
        Me.picMixer.GetColorSpace(ColorOut)
    End Sub
    ''' <summary>
    ''' True when the mixer holds at least one item of any kind. The overlay methods use it as a
    ''' guard before touching a cookie.
    ''' </summary>
    Private Function CookiesExist() As Boolean
        Dim iCount As Integer = 0
        Me.picMixer.GetItemCount(iCount)
        If iCount > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Adds outlined Courier New text at the caller's font size. The item's own properties position
    ''' it at 10,10. The new cookie is written to nCookie.
    ''' </summary>
    Public Sub AddOutlineText(ByVal szText As String, _
    ByVal nFontsize As Long, ByRef nCookie As UInteger)
        Dim ts As PICTUREMIXERLib.tagSIZE
        Dim oProperties As PICTUREMIXERLib.OVERLAY_PROPS
        oProperties.bShow = -1
        oProperties.bsTextString = szText
        oProperties.sAlphaValue = 256
        oProperties.lBackColor = -1879048192
        oProperties.lForeColor = -16776961
        oProperties.lOutColor = -16777216
        oProperties.dblOutlineWidth = 1.0
        ts.cx = 0
        ts.cy = 0
        oProperties.nPosX = 10
        oProperties.nPosY = 10

        Me.picMixer.AddOutlinedTextVB(ITEM_TYPE.ITEM_TEXT_OUTLINED, "Courier New", nFontsize, 0, oProperties, ts, nCookie)
    End Sub
#End Region
    ''' <summary>
    ''' Moves the temporary output to the requested path, overwriting any existing file there. If
    ''' the temporary file is missing, it does nothing. A failed move is reported on the console and
    ''' in a message box, not thrown. The encoder keeps the file until it is released, so this is
    ''' meant to run after ReleaseAllResources.
    ''' </summary>
    Public Sub MoveTargetFile()
        Try
            If My.Computer.FileSystem.FileExists(outputFile) = True Then
                My.Computer.FileSystem.MoveFile(outputFile, moveOutputFile, True)
            End If

        Catch ex As Exception
            Console.WriteLine("MoveFile in clsEncoder failed: " & ex.Message)
            MsgBox("MoveFile in clsEncoder failed: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Runs inside RaiseEvent in WaitUntilDone, so the blocking message box holds up
    ''' WaitUntilDone's return. Stopping the graph afterwards ignores any error.
    ''' </summary>
    Private Sub clsEncoder_Finished() Handles Me.Finished
        MsgBox("Encoding complete", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
        Try
            Me.MediaControl.Stop()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' These interfaces are all cast from the single Graph object in the constructors and share its
    ''' lifetime.
    ''' </summary>
    Dim VideoWindow As IVideoWindow
    Dim MediaControl As IMediaControl
    Dim MediaEvent As IMediaEventEx
    Dim MediaFilter As IMediaFilter
    Dim MediaPosition As IMediaPosition
    Dim MediaSeeking As IMediaSeeking
    Dim BasicAudio As IBasicAudio
    Dim BasicVideo2 As IBasicVideo2
    Dim VideoFrameStep As IVideoFrameStep
    Dim csc As Colour = Nothing
    Dim Graph As IFilterGraph2
    ''' <summary>
    ''' A scratch HRESULT shared by many methods. Methods that declare their own local hr do not
    ''' touch it.
    ''' </summary>
    Dim hr As Integer
    Dim FrameRate As Single
    Public Failed As Boolean
    Public errorMessage As String
    ''' <summary>
    ''' The temporary file the encoder writes to. moveOutputFile is the destination that
    ''' MoveTargetFile moves it to.
    ''' </summary>
    Dim outputFile As String
    Dim moveOutputFile As String
    Public FloatingWindow As Boolean

    ''' <summary>
    ''' Set only by the constructors. The overlay methods use this reference, and
    ''' ReleaseAllResources releases it.
    ''' </summary>
    Dim picMixer As PICTUREMIXERLib.IPictureMixer2 = Nothing
    Dim picMixerFlt As IBaseFilter = Nothing
    Dim videoConverter As VIDEOCONVERTERLib.IVideoConverter2
    Dim videoConverterFlt As IBaseFilter
    Dim DsRot As DirectShowLib.DsROTEntry = Nothing

    ''' <summary>
    ''' The initializer creates an encoder before any constructor body runs. The building
    ''' constructors replace it and then clear the field.
    ''' </summary>
    Dim qt As QTEncoder = New QTEncoder
    Dim qtFilter As IBaseFilter = Nothing
    Dim encodeStatus As IEncodeStatus
    ''' <summary>
    ''' Updated on every pass of WaitUntilDone through GetCurrentPassInfo, together with the pass
    ''' number, start time and type fields below.
    ''' </summary>
    Public frameCountIn As Integer
    Public frameCountOut As Integer
    Dim pNumber As Integer
    Dim pStartTime As Double
    Dim pType As PassType

    ''' <summary>
    ''' The target frame size given to the constructors. It drives the converter's output size, the
    ''' preview letterboxing, GetWidth and GetHeight.
    ''' </summary>
    Dim m_targetWidth As Integer
    Dim m_targetHeight As Integer


    Dim smartTeeFlt As SmartTee = Nothing
    Private infTeeFlt As InfTee
    Const WMGraphNotify As Integer = &H400 + 13
End Class
