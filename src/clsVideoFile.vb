Imports System
Imports System.Windows.Forms
Imports DirectShowLib
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps one DirectShow filter graph for a single file, with a picture mixer for overlays and a
''' video converter for output scaling.
''' </summary>
Public Class clsVideoFile
    Implements IDisposable
    Event Paused() 'declares that this class causes this event

    Private VideoWindow As DirectShowLib.IVideoWindow
    Private MediaControl As DirectShowLib.IMediaControl
    Private MediaEvent As DirectShowLib.IMediaEventEx
    Private MediaFilter As DirectShowLib.IMediaFilter
    Private MediaPosition As DirectShowLib.IMediaPosition
    Private MediaSeeking As IMediaSeeking
    Private BasicAudio As DirectShowLib.IBasicAudio
    Private BasicVideo2 As DirectShowLib.IBasicVideo2
    Private VideoFrameStep As DirectShowLib.IVideoFrameStep
    Dim csc As DirectShowLib.Colour = Nothing

    Private Graph As DirectShowLib.IFilterGraph2
    Dim dummyGraph As DirectShowLib.IFilterGraph2
    Private hr As Integer
    Private FrameRate As Single
    Public Failed As Boolean
    Public FloatingWindow As Boolean
    Public sourceWidth As Integer
    Public sourceHeight As Integer

    Dim PicMixer As PICTUREMIXERLib.IPictureMixer2 = Nothing
    Dim PicMixerFlt As DirectShowLib.IBaseFilter = Nothing

    Dim videoConverter As VIDEOCONVERTERLib.IVideoConverter2
    Dim videoConverterFlt As DirectShowLib.IBaseFilter

    Private DsRot As DsROTEntry = Nothing
    Private Const WMGraphNotify As Integer = &H40D

    Public Sub New(ByVal mediaFileName As String, ByVal hWin As Control, ByVal mediaFrameRate As Single, ByVal width As Integer, ByVal height As Integer, ByRef errorMessage As String)
        MyBase.New()
        ' Renders the file in a throwaway graph only to read the native frame size into
        ' sourceWidth and sourceHeight, which replace a zero width or height below. Its result is
        ' ignored, so if rendering fails the sizes stay as they were (zero on a new instance).
        RunDummyGraph(mediaFileName)

        Try
            'Media Files frame rate /!Though need frame rate of each file
            FrameRate = mediaFrameRate

            'Create a new filter graph (GraphBuilder abstraction and GraphEdit support)
            Graph = CType(New FilterGraph, IFilterGraph2)
            ' Registers the graph in the Running Object Table so a graph editor can attach to it.
            ' The entry is disposed in ReleaseAllResources.
            Me.DsRot = New DsROTEntry(Graph)

            ' Get the interfaces
            MediaControl = CType(Graph, IMediaControl)
            MediaEvent = CType(Graph, IMediaEventEx)
            MediaPosition = CType(Graph, IMediaPosition)
            MediaSeeking = CType(Graph, IMediaSeeking)
            BasicVideo2 = CType(Graph, IBasicVideo2)
            BasicAudio = CType(Graph, IBasicAudio)
            VideoFrameStep = CType(Graph, IVideoFrameStep)

            PicMixer = New PICTUREMIXERLib.CoPictureMixerClass
            PicMixerFlt = CType(PicMixer, DirectShowLib.IBaseFilter)

            ' The mixer and converter are added before RenderFile so RenderFile can connect
            ' through filters already in the graph. Added afterwards, they would stay unconnected.
            hr = CType(Graph, DirectShowLib.IGraphBuilder).AddFilter(PicMixerFlt, "Picture Mixer")
            DsError.ThrowExceptionForHR(hr)


            videoConverter = New VIDEOCONVERTERLib.CoVidConverterClass
            videoConverterFlt = CType(videoConverter, DirectShowLib.IBaseFilter)

            hr = CType(Graph, DirectShowLib.IGraphBuilder).AddFilter(Me.videoConverterFlt, "Video Converter")
            DsError.ThrowExceptionForHR(hr)


            hr = Graph.RenderFile(mediaFileName, Nothing)
            DsError.ThrowExceptionForHR(hr)


            VideoWindow = CType(Graph, IVideoWindow)
            DsError.ThrowExceptionForHR(hr)

            ConfigureVideo(hWin, width, height)
            ConfigureVideoConverter(width, height)

        Catch er As Exception
            errorMessage = er.Message
            Failed = True
        End Try
    End Sub

    Private Function RunDummyGraph(ByVal mediaFileName As String) As Boolean
        Try
            ' Get the graphbuilder interface
            Me.dummyGraph = CType(New FilterGraph, IFilterGraph2)

            ' BasicVideo2 points at the throwaway graph only until the constructor reassigns it
            ' from the real graph, so that reassignment must stay after RunDummyGraph.
            Me.BasicVideo2 = CType(Me.dummyGraph, IBasicVideo2)

            ' Have the graph builder construct its appropriate graph automatically
            Me.hr = Me.dummyGraph.RenderFile(mediaFileName, Nothing)
            DsError.ThrowExceptionForHR(Me.hr)

            'Get two video files bounds
            Me.BasicVideo2.get_VideoWidth(Me.sourceWidth)
            Me.BasicVideo2.get_VideoHeight(Me.sourceHeight)

        Catch ex As Exception
            Return False
        Finally
            'Free whats been used in the dummy graph
            If Not Me.dummyGraph Is Nothing AndAlso Marshal.IsComObject(Me.dummyGraph) Then Marshal.ReleaseComObject(Me.dummyGraph)
            Me.dummyGraph = Nothing
        End Try

        Return True

    End Function

    ' Position the video in the client area of the owning control
    Public Sub ConfigureVideo(ByVal hWin As Control, ByVal width As Integer, ByVal height As Integer)
        Dim dWidthHeightAdjustment As Single
        Dim nNewHeight As Integer
        Dim nNewLeft As Integer
        Dim nNewTop As Integer
        Dim nNewWidth As Integer
        Dim r As System.Drawing.Rectangle

        ' Owner and child style make the renderer draw inside the control. The message drain
        ' forwards the video window's mouse and keyboard messages to the control.
        VideoWindow.put_Owner(hWin.Handle)
        VideoWindow.put_MessageDrain(hWin.Handle)
        VideoWindow.put_WindowStyle(WindowStyle.Child Or WindowStyle.ClipSiblings Or WindowStyle.ClipChildren)

        ' Get the rectangle boundaries of channel one picture box
        r = hWin.ClientRectangle

        ' Make width/height match video if null
        If (width = 0) Then
            width = Me.sourceWidth
        End If

        If (height = 0) Then
            height = Me.sourceHeight
        End If

        'Work out new aspect ratio
        dWidthHeightAdjustment = width / height

        ' Preserve the aspect ratio
        nNewWidth = r.Width
        nNewHeight = CInt(r.Width / dWidthHeightAdjustment)

        ' At full width the picture is too tall, so the height limits it instead. Example: a 400 x
        ' 200 client at 4:3 first gives 400 x 300, then 267 x 200 at left 66, since CInt rounds
        ' 66.5 to even.
        If nNewHeight > r.Height Then
            ' Discard the width, use the height
            nNewWidth = CInt(r.Height * dWidthHeightAdjustment)
            nNewHeight = r.Height
        End If

        ' center the image
        nNewTop = CInt(((r.Height - nNewHeight) / 2))
        nNewLeft = CInt(((r.Width - nNewWidth) / 2))

        VideoWindow.SetWindowPosition(nNewLeft, nNewTop, nNewWidth, nNewHeight)
        VideoWindow.put_Visible(OABool.True)
    End Sub

    Public Sub ConfigureVideoConverter(ByVal width As Integer, ByVal height As Integer)
        ' The graph is stopped while the output size changes. Afterwards Running (2) is restored,
        ' and any other earlier state, including Stopped, ends as Paused.
        Dim state As Integer = GetState() 'Get filter state
        MediaControl.Stop()
        With Me.videoConverter
            Dim props As VIDEOCONVERTERLib.CONVERTER_PROPS2
            Dim nWidth As Integer = sourceWidth

            If (width = 0) Then
                width = nWidth
            End If

            Dim nHeight As Integer = sourceHeight

            If (height = 0) Then
                height = nHeight
            End If

            'Setup output size
            props.szOutput.cx = width
            props.szOutput.cy = height
            props.eResize = VIDEOCONVERTERLib.eVCResize.VC_RESIZE_BILINEAR
            props.eInterlaceOut = VIDEOCONVERTERLib.eVCInterlace.VC_INTERLACE_NONE
            props.eFieldProcess = VIDEOCONVERTERLib.eVCFieldProcess.VC_FIELD_UPPER
            .SetConversionProps2(props, &HFFFFF)
        End With
        If state = 2 Then
            MediaControl.Run() 'VC may have been paused @ start up - so if it was running - start it
        Else
            MediaControl.Pause()
        End If
    End Sub

    Public Function GetAspectRatio() As Single
        Dim lWidth As Integer
        Dim lHeight As Integer

        Me.hr = Me.BasicVideo2.GetPreferredAspectRatio(lWidth, lHeight)
        ' A result of 0 marks the ratio as unknown, either from a failed query or a zero
        ' dimension.
        If (hr <> 0) Then
            Return 0.0
        End If

        If (lWidth = 0 Or lHeight = 0) Then
            Return 0.0
        End If

        Return CType(CType(lWidth / lHeight, Single), Single)
    End Function

    Public Function GetAverageTimePerFrame() As Double
        Dim pAvgTimePerFrame As Double
        Dim hr As Integer

        hr = Me.BasicVideo2.get_AvgTimePerFrame(pAvgTimePerFrame)
        Return pAvgTimePerFrame
    End Function

    ''' <summary>
    ''' Returns seconds per frame, the same value as GetAverageTimePerFrame, e.g. 0.04 at 25 fps. hr
    ''' is not checked, so a failed query gives 0.
    ''' </summary>
    Public Function GetFrameRateSecs() As Double
        Dim pAvgTimePerFrame As Double
        Dim hr As Integer

        hr = Me.BasicVideo2.get_AvgTimePerFrame(pAvgTimePerFrame)
        Return pAvgTimePerFrame
    End Function


    Public Function GetFrameRateFPS() As Double
        Dim pAvgTimePerFrame As Double
        Dim hr As Integer

        hr = Me.BasicVideo2.get_AvgTimePerFrame(pAvgTimePerFrame)
        If (hr = 0) Then
            If (pAvgTimePerFrame > 0) Then
                ' Example: 0.04 s per frame gives 25 fps. Returns 0 when the time is unavailable
                ' or not positive.
                Return (1 / pAvgTimePerFrame)
            Else
                Return 0
            End If
        End If
        Return 0.0
    End Function


    Public Function GetState() As Integer
        Dim pfs As FilterState
        'Return the state of the filter: unkown, stopped, running, or paused
        ' You can cast Me.mediaControl into a IMediaFilter.GetState

        hr = MediaControl.GetState(0, pfs)
        DsError.ThrowExceptionForHR(hr)
        Return pfs 'Is an enumeration so its be cast
    End Function

    Public Function GetStopTime() As Double
        Dim pTimeStop As Double

        Try
            hr = MediaPosition.get_StopTime(pTimeStop)
        Catch ex As Exception
        End Try
        Return pTimeStop
    End Function

    'Returns the maximum value that can be used as parameter to set Position
    Public Function GetDuration() As Double
        Dim pDuration As Double
        ' Returns 0 when the graph cannot report a duration. Values are in seconds.
        If (Not CanGetDuration()) Then
            Return (0)
        End If

        Try
            hr = MediaPosition.get_Duration(pDuration)
        Catch ex As Exception
        End Try
        DsError.ThrowExceptionForHR(hr)
        Return pDuration
    End Function

    Public Function GetDurationSeeking() As Double
        Dim duration As Long

        hr = MediaSeeking.GetDuration(duration)

        ' Media time counts 100 ns units, so 600,000,000 becomes 60.0 s. After
        ' SetTimeFormatToFrames or SetTimeFormatToSamples the value is frames or samples and this
        ' division no longer yields seconds.
        Return CDbl(duration / 10000000)

    End Function

    'Return the cur pos of the video play back
    Public Function GetPosition() As Double
        ' On any failure this returns 0, since the function then ends without reaching Return.
        Dim pCurrentPosition As Double
        Try
            Dim hr As Integer = MediaPosition.get_CurrentPosition(pCurrentPosition)
            DsError.ThrowExceptionForHR(hr)
            Return pCurrentPosition
        Catch ex As Exception

        End Try
    End Function

    'Returns positions after/before the timeline "marks" found withing array
    'for djing it would be the ability to return the position in the mark
    'before the current position and the position in the next mark
    'This trys to put the next pos and the current pos through
    Public Function GetPositions() As Double
        Dim position As Long
        hr = MediaSeeking.GetPositions(position, 0)
        Return CDbl(position / 10000000)
    End Function

    'Same as above but with seeking
    Public Function GetPositionSeeking() As Double
        Dim position As Long
        Try

            hr = MediaSeeking.GetCurrentPosition(position)

            Return CDbl(position / 10000000)

        Catch ex As Exception

        End Try
    End Function

    Public Sub SetPosition(ByVal NewPosition As Double)
        Try
            Dim hr As Integer = MediaPosition.put_CurrentPosition(NewPosition)
            DsError.ThrowExceptionForHR(hr)
        Catch ex As Exception

        End Try
    End Sub

    'Seeking-new style
    Public Sub SetPositionSeeking(ByVal newPosition As Double)
        'Grap the Max pos
        Dim maxPosition As Double = GetDurationSeeking()

        If newPosition > maxPosition Then
            Console.WriteLine("Max pos reached")
            ' Past the end, the target becomes three frames before the end. Example: a 60 s clip
            ' at 0.04 s per frame gives 60 - 0.12 = 59.88 s. A target exactly equal to the
            ' duration is not clamped.
            newPosition = maxPosition - (GetFrameRateSecs() * 3)
        End If
        ' Converts seconds to 100-nanosecond units, e.g. 2.5 s becomes 25,000,000. This holds only
        ' while the time format is media time.
        newPosition *= 10000000

        Try

            Dim hr As Integer = Me.MediaSeeking.SetPositions(CType(newPosition, DsLong), _
                        AMSeekingSeekingFlags.AbsolutePositioning, Nothing _
                        , AMSeekingSeekingFlags.NoPositioning)
        Catch ex As Exception
        End Try

        ' A seek on a stopped graph is followed by a pause so the frame at the new position is
        ' shown. This also raises Paused.
        If GetState() = 0 Then
            Console.WriteLine("Filter is stopped in MediaSeeking.SetPositions")
            Pause()
        End If
    End Sub


    Public Sub SetAudioBalance(ByVal balance As Integer)
        hr = BasicAudio.put_Balance(balance)
    End Sub

    'All transitions to run, and pause occur immediately,
    Public Sub Run()
        hr = MediaControl.Run()
        DsError.ThrowExceptionForHR(hr)
    End Sub

    'Based on Filter Enumeration 0=Stopped, 1=Paused 2=Running etc.
    Public Sub Halt()
        hr = MediaControl.Stop()
        DsError.ThrowExceptionForHR(hr)
    End Sub

    'Stops video play back
    Public Sub Pause()
        Dim pfs As FilterState
        hr = MediaControl.Pause()

        If hr = 1 Then
            ' S_FALSE: the pause is still in progress. GetState is polled while it reports the
            ' state as intermediate, for at most 5 seconds; a failure ends the wait and throws
            ' below.
            Dim tries As Integer
            Do
                hr = MediaControl.GetState(100, pfs)
                tries += 1
            Loop While hr = DsResults.S_StateIntermediate And tries < 50
        End If


        DsError.ThrowExceptionForHR(hr)
        ' Also raised by the pauses inside SetPositionSeeking and GetVideoSize, so handlers run
        ' for internal pauses too.
        RaiseEvent Paused()

    End Sub

    'Stop when the current media stream have played/ been completed
    Public Sub StopWhenReady()
        hr = MediaControl.StopWhenReady()
        DsError.ThrowExceptionForHR(hr)
    End Sub

    Public Sub StepForward()
        Dim currentPos As Double
        Dim duration As Double

        'Grab the pos
        currentPos = GetPosition()
        duration = GetDuration() 'Clip duration
        ' Step length comes from the timecode rate in Globals, not from the file: a rate of 25
        ' gives 0.04 s.
        Dim frameLength As Double = (1 / (Globals.gbTCFrameRate))

        'Check if the next step is within the legal duration
        If currentPos + frameLength > duration Then
            hr = MediaPosition.put_CurrentPosition(duration - frameLength)
        Else
            hr = MediaPosition.put_CurrentPosition(currentPos + frameLength)
        End If

        DsError.ThrowExceptionForHR(hr)
    End Sub

    Public Sub StepForwardSeeking()
        Dim currentPos As Double
        Dim duration As Double

        'Grab the pos
        currentPos = GetPositionSeeking()
        duration = GetDurationSeeking()
        Dim frameLength As Double = (1 / (Globals.gbTCFrameRate))

        'Check if the next step is within the legal duration
        If currentPos + frameLength < duration Then
            SetPositionSeeking(currentPos + (frameLength))
        Else
            SetPositionSeeking(duration)
            MediaControl.Stop()
            Dim state As Integer
            state = GetState
            Console.WriteLine(state)
        End If
    End Sub

    Public Sub StepForwardWithAudio()
        Dim hr As Integer = VideoFrameStep.Step(1, Nothing)
        Console.WriteLine("Step returned " & CStr(hr))

    End Sub

    Public Sub StepBack()

        Dim currentPos As Double

        'Grab the pos
        currentPos = GetPosition()

        Dim frameLength As Double = (1 / (Globals.gbTCFrameRate))
        'Check if the next step is within the legal duration
        If currentPos - frameLength < 0 Then
            SetPositionSeeking(0)
        Else
            SetPositionSeeking(currentPos - (frameLength))
        End If
        DsError.ThrowExceptionForHR(hr)
    End Sub

    Public Sub StepBackSeeking()

        Dim currentPos As Double
        Dim frameLength As Double

        'Grab the pos
        currentPos = GetPositionSeeking()

        frameLength = (1 / Globals.gbTCFrameRate)

        'Check if the next step is within the legal duration
        If currentPos - frameLength >= 0 Then
            SetPositionSeeking(currentPos - (frameLength))
        End If
    End Sub

    Public Sub StepBackWithAudio()

    End Sub

    'Returns faster, lower, higher pic with sound, probably just a variance on the current pos
    Public Sub Rewind()
        Dim currentPos As Double

        'Grab the pos
        currentPos = GetPosition()
        ' Jumps back one second, clamped at 0. Forward jumps one second, clamped at the duration.
        If currentPos - 1 < 0 Then
            hr = MediaPosition.put_CurrentPosition(0)
        Else
            hr = MediaPosition.put_CurrentPosition(currentPos - 1)
        End If

        DsError.ThrowExceptionForHR(hr)
    End Sub

    Public Sub Forward()
        Dim currentPos As Double

        'Grab the pos
        currentPos = GetPosition()
        If currentPos + 1 <= GetDuration() Then
            hr = MediaPosition.put_CurrentPosition(currentPos + 1)
            DsError.ThrowExceptionForHR(hr)
        Else
            hr = MediaPosition.put_CurrentPosition(GetDuration())
            DsError.ThrowExceptionForHR(hr)
        End If
    End Sub

    Public Sub RewindSeeking()
        Dim currentPos As Double

        'Grab the pos
        currentPos = GetPositionSeeking()

        If currentPos - 1 > 0 Then
            SetPositionSeeking(currentPos - 1)
        Else
            SetPositionSeeking(0)
        End If
    End Sub

    Public Sub ForwardSeeking()
        Dim currentPos As Double
        Dim duration As Double

        'Grab the pos
        duration = GetDurationSeeking()
        currentPos = GetPositionSeeking()

        ' Within one second of the end nothing moves, unlike Forward, which lands on the duration.
        If currentPos + 1 < duration Then
            SetPositionSeeking(currentPos + 1)
        End If
    End Sub

    ''' <summary>
    ''' The chosen format applies to every later IMediaSeeking call, including the conversions to
    ''' seconds in the Seeking methods. Any result other than zero returns False, even a non-zero
    ''' success code.
    ''' </summary>
    Public Function SetTimeFormatToFrames() As Boolean
        Dim hr As Integer = MediaSeeking.SetTimeFormat(TimeFormat.Frame)
        If hr = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetTimeFormatToMediaTime() As Boolean
        Dim hr As Integer = MediaSeeking.SetTimeFormat(TimeFormat.MediaTime)
        If hr = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetTimeFormatToSamples() As Boolean
        Dim hr As Integer = MediaSeeking.SetTimeFormat(TimeFormat.Sample)
        If hr = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub StopGraph()
        MediaControl.Stop()
    End Sub

    'Not required but should be good practice
    Public Sub Dispose() Implements IDisposable.Dispose
        ReleaseAllResources()
    End Sub

    ' Release all the COM object and prevents memory leaks
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> _
    Public Sub RemoveAllFilters(ByVal graphBuilder As DirectShowLib.IGraphBuilder)
        Dim enumFilters As DirectShowLib.IEnumFilters
        Dim hr As Integer = 0
        Dim baseFilterArray As New ArrayList()

        If (graphBuilder Is Nothing) Then
            Throw New ArgumentNullException("graphBuilder")
        End If

        ' Grab an enumerator
        hr = graphBuilder.EnumFilters(enumFilters)
        DsError.ThrowExceptionForHR(hr)

        ' Loop through the enumerator, making call if all filter pointers to an array
        Try
            ' With a one-element array, each Next call yields one filter, and the loop ends on any
            ' non-zero result.
            Dim filters(0) As DirectShowLib.IBaseFilter

            'Loop while filter left in the enumerator
            While (enumFilters.Next(filters.Length, filters, _
                   IntPtr.Zero) = 0)
                baseFilterArray.Add(filters(0)) 'Add to array
            End While
        Finally
            'De allocate the unmanaged memory / com objs
            Marshal.ReleaseComObject(enumFilters)
        End Try

        ' Loop through the base Filter, making calls to remove this base Filter from the graph.
        Try
            Dim baseFlt As DirectShowLib.IBaseFilter
            ' Filters are collected first and removed afterwards, because removing them during
            ' enumeration would change the graph under the enumerator.
            For Each baseFlt In baseFilterArray
                hr = graphBuilder.RemoveFilter(baseFlt)
                'freeboth at the same time
                Marshal.ReleaseComObject(baseFlt)
            Next baseFlt

            If (Not DsRot Is Nothing) Then
                DsRot.Dispose()
                DsRot = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub

    ' Release everything.
    Public Sub ReleaseAllResources()
        If (Not Me.MediaControl Is Nothing) Then
            Me.MediaControl.Stop()
            Me.MediaControl = Nothing
        End If
        If (Not Me.VideoWindow Is Nothing) Then
            Me.VideoWindow = Nothing
        End If
        If (Not Me.MediaEvent Is Nothing) Then
            ' Clears the notification target so the graph posts no more event messages to a window
            ' after release.
            hr = MediaEvent.SetNotifyWindow(IntPtr.Zero, 0, IntPtr.Zero)
        End If
        If (Not Me.MediaEvent Is Nothing) Then
            Me.MediaEvent = Nothing
        End If
        If (Not Me.MediaPosition Is Nothing) Then
            Me.MediaPosition = Nothing
        End If
        If (Not Me.MediaSeeking Is Nothing) Then
            Me.MediaSeeking = Nothing
        End If
        If (Not Me.DsRot Is Nothing) Then
            Try
                Me.DsRot.Dispose()
            Catch ex As Exception

            Finally
                Me.DsRot = Nothing
            End Try
        End If

        ' The mixer and converter were created on their own, so releasing Graph does not release
        ' them.
        If (Not Me.PicMixer Is Nothing) Then
            If Marshal.IsComObject(Me.PicMixer) Then Marshal.ReleaseComObject(Me.PicMixer)
            Me.PicMixer = Nothing
        End If
        If (Not Me.videoConverter Is Nothing) Then
            If Marshal.IsComObject(Me.videoConverter) Then Marshal.ReleaseComObject(Me.videoConverter)
            Me.videoConverter = Nothing
        End If
        If (Not Me.Graph Is Nothing) Then
            ' Every interface field is a cast of this one runtime callable wrapper, so releasing
            ' Graph drops the wrapper they all share. The other fields are only set to Nothing.
            If Marshal.IsComObject(Me.Graph) Then Marshal.ReleaseComObject(Me.Graph)
            Me.Graph = Nothing
        End If
    End Sub

    'May be used to render the video on grapheditplus "http://www.compu-phase.com/programming.htm"
    ' Returns the height of the source video
    Public Function GetHeight() As Integer
        Dim Height As Integer

        ' Reads the source rectangle height, while GetHeight2 reads the native video height.
        Me.BasicVideo2.get_SourceHeight(Height)
        Return Height
    End Function

    'May be used to render the video on grapheditplus "http://www.compu-phase.com/programming.htm"
    Public Function GetWidth() As Integer
        Dim Width As Integer

        Me.BasicVideo2.get_SourceWidth(Width)
        Return Width
    End Function

    'Unsafe - but occasionally - required
    'Forces the size to be returned for active/current file
    Public Function GetHeight2() As Integer
        Dim Height As Integer

        Me.BasicVideo2.get_VideoHeight(Height)
        Return Height
    End Function

    Public Function GetWidth2() As Integer
        Dim Width As Integer

        Me.BasicVideo2.get_VideoWidth(Width)
        Return Width
    End Function

    Public Function GetVideoSize(ByRef width As Integer, ByRef height As Integer) As Integer
        ' Pauses first, raising Paused. The size comes back through width and height.
        Pause()
        'Throughs exception if no video frame ready, i.e. not paused. 
        BasicVideo2.GetVideoSize(width, height)
    End Function

    ' This function returns the rate of playing 1.0 = normal, 2.0 = double speed, etc...
    Public Function GetRate() As Double
        ' Falls back to 1.0 (normal speed) when the rate cannot be read.
        Try
            Dim Rate As Double
            Dim hr As Integer
            hr = MediaSeeking.GetRate(Rate)
            DsError.ThrowExceptionForHR(hr)
            Return Rate
        Catch
            Return 1.0
        End Try
    End Function

    'http://www.mvps.org/directx/articles/setrate.htm
    Public Sub SetRate(ByVal dRate As Double)
        Try
            Dim hr As Integer
            ' The graph is paused before the rate changes and is left paused. Failures are
            ' ignored.
            hr = MediaControl.Pause()
            hr = MediaSeeking.SetRate(dRate)
            DsError.ThrowExceptionForHR(hr)
        Catch
        End Try
    End Sub

    'Read more on the GraphEvents, works well but is not really required in most situations
    Public Sub HandleGraphEvent()
        Dim hr As Integer = 0

        Dim pEvent As EventCode
        Dim evParam1 As Integer
        Dim evParam2 As Integer

        ' Make sure that we don't access the media event interface
        ' after it has already been released.
        If (Not Me.MediaEvent Is Nothing) Then
            ' Process all queued events
            While (Me.MediaEvent.GetEvent(pEvent, evParam1, evParam2, 0) = 0)
                Console.WriteLine(pEvent.ToString())

                ' Free memory associated with callback, since we're not using it
                hr = Me.MediaEvent.FreeEventParams(pEvent, evParam1, evParam2)

                ' If this is the end of the clip, reset to beginning

                If (pEvent = EventCode.Complete) Then
                    ' At the end of the clip, seeks back to the start and stops once that frame is
                    ' ready.
                    Dim pos As DsLong = New DsLong(0)
                    hr = MediaSeeking.SetPositions(pos, AMSeekingSeekingFlags.AbsolutePositioning, Nothing _
                                            , AMSeekingSeekingFlags.NoPositioning)
                    Me.MediaControl.StopWhenReady()

                ElseIf (pEvent = EventCode.StreamErrorStillPlaying) Then
                    Me.MediaControl.Stop()
                End If
            End While
        End If
    End Sub

    'TimeTopos converts the frame number into the frame value on the mediafile
    Public Function TimeToMediaPosition(ByVal Time As String) As Double
        'Currently 1 second equals the pos on media file
        Dim framelength As Single
        ' Expects "HH:MM:SS:FF": hours in characters 1-2, minutes in 4-5, seconds in 7-8, frames
        ' in the last two. A non-numeric field throws InvalidCastException.
        Dim Hour As Integer = CInt(Left(Time, 2))
        Dim Min As Integer = CInt(Mid(Time, 4, 2))
        Dim sec As Single = CSng(Mid(Time, 7, 2))
        Dim Frame As Single = CSng(Right(Time, 2))
        ' From here on, Hour and Min hold seconds.
        Hour *= 3600
        Min *= 60


        framelength = Me.GetFrameRateSecs()
        'Try the default framerate 1 second/framerate(24) = frame time 
        If framelength = 0 Then
            framelength = 1 / My.Settings.DefaultFrameRate
        End If

        'Avg time per frame forced to an int, need to land on a specific fraction of a second.

        Frame = CSng(Frame * framelength)

        sec += (Hour + Min + Frame)

        Return sec
    End Function

    Public Function CanSeekForwards() As Boolean
        ' Find out if the media can see forwards in case this is a web cam, etc.
        Dim pCaps As AMSeekingSeekingCapabilities = New AMSeekingSeekingCapabilities
        ' hr is ignored here and in the other Can functions, so the result reflects only the
        ' capability bit.
        Dim hr As Integer = Me.MediaSeeking.GetCapabilities(pCaps)
        If ((pCaps And AMSeekingSeekingCapabilities.CanSeekForwards) <> 0) Then Return True
        Return False
    End Function

    Public Function CanSeekBackwards() As Boolean
        ' Find out if the media can seek backwards in case this is a web cam, etc.
        Dim pCaps As AMSeekingSeekingCapabilities = New AMSeekingSeekingCapabilities
        Dim hr As Integer = Me.MediaSeeking.GetCapabilities(pCaps)
        If ((pCaps And AMSeekingSeekingCapabilities.CanSeekBackwards) <> 0) Then Return True
        Return False
    End Function

    Public Function CanGetCurrentPos() As Boolean
        ' Ask the filter system whether we can get the current position
        Dim pCaps As AMSeekingSeekingCapabilities = New AMSeekingSeekingCapabilities
        Dim hr As Integer = Me.MediaSeeking.GetCapabilities(pCaps)
        If ((pCaps And AMSeekingSeekingCapabilities.CanGetCurrentPos) <> 0) Then Return True
        Return False
    End Function
    Public Function CanGetDuration() As Boolean
        ' Ask the filter system whether we can call GetDuration()?
        Dim pCaps As AMSeekingSeekingCapabilities = New AMSeekingSeekingCapabilities
        Dim hr As Integer = Me.MediaSeeking.GetCapabilities(pCaps)
        If ((pCaps And AMSeekingSeekingCapabilities.CanGetDuration) <> 0) Then Return True
        Return False
    End Function


    Public Function CanSeekAbsolute() As Boolean
        Dim pCaps As AMSeekingSeekingCapabilities = New AMSeekingSeekingCapabilities
        Dim hr As Integer = Me.MediaSeeking.GetCapabilities(pCaps)
        If ((pCaps And AMSeekingSeekingCapabilities.CanSeekAbsolute) <> 0) Then Return True
        Return False
    End Function

    Public Function CanGetStopPos() As Boolean
        Dim pCaps As AMSeekingSeekingCapabilities = New AMSeekingSeekingCapabilities
        Dim hr As Integer = Me.MediaSeeking.GetCapabilities(pCaps)
        If ((pCaps And AMSeekingSeekingCapabilities.CanGetStopPos) <> 0) Then Return True
        Return False
    End Function

    Public Function AddImage(ByVal FileName As String, ByRef Cookie As UInteger) As Boolean
        Dim nImageHeight As PICTUREMIXERLib.tagSIZE
        Try

            Me.PicMixer.AddImage(FileName, 0, nImageHeight, Cookie)
            ' A zero cookie is only logged. The call still returns True.
            If Cookie = 0 Then
                Console.WriteLine("Cookie is zero")
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function AddImageFromHandle(ByRef hBitmap As Integer, ByRef Cookie As UInteger) As Boolean
        Dim nImageHeight As PICTUREMIXERLib.tagSIZE

        Try
            Me.PicMixer.AddImageFromHandle(hBitmap, "Logo", -1, -1, nImageHeight, Cookie)
            If Cookie = 0 Then
                Console.WriteLine("Cookie is zero")
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Sub ShowHideImage(ByVal Cookie As UInteger, ByVal bShow As Integer)
        ' CookiesExist only checks that the mixer holds some item, not that this cookie is one of
        ' them.
        If CookiesExist() Then
            Me.PicMixer.ShowItem(Cookie, bShow)
        End If
    End Sub

    Public Sub SetBitmapAlpha(ByVal Cookie As UInteger, ByVal Alpha As Byte)
        If CookiesExist() Then
            Me.PicMixer.SetItemAlpha(Cookie, Alpha)
        End If
    End Sub

    Public Sub SetItemPos(ByVal Cookie As UInteger, ByVal Xpos As Integer, ByVal Ypos As Integer)
        If CookiesExist() Then
            Me.PicMixer.SetItemPos(Cookie, Xpos, Ypos)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when the mixer holds no items. GetItemYPos behaves the same.
    ''' </summary>
    Public Function GetItemXPos(ByVal Cookie As UInteger) As Integer
        If CookiesExist() Then
            Dim Xpos, Ypos As Integer
            Me.PicMixer.GetItemPos(Cookie, Xpos, Ypos)
            Return Xpos
        End If
    End Function
    Public Function GetItemYPos(ByVal Cookie As UInteger) As Integer
        If CookiesExist() Then
            Dim Ypos, Xpos As Integer
            Me.PicMixer.GetItemPos(Cookie, Xpos, Ypos)
            Return Ypos
        End If
    End Function

    Public Function GetItemCount() As Integer
        Try
            Dim ItemCount As Integer
            Me.PicMixer.GetItemCount(ItemCount)
            Return ItemCount
        Catch ex As Exception

        End Try
    End Function

    Public Function GetBitmapAlpha(ByVal Cookie As UInteger, ByVal Alpha As Byte) As Integer
        If CookiesExist() Then
            Me.PicMixer.GetItemAlpha(Cookie, Alpha)
        End If
        ' With no items, the Alpha argument comes back unchanged.
        Return Alpha
    End Function

    Public Sub RemoveImage(ByVal Cookie As UInteger)
        Try
            If CookiesExist() Then
                Me.PicMixer.RemoveItem(Cookie)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub RemoveAll()
        Try
            Me.PicMixer.RemoveAllItems()

        Catch ex As Exception

        End Try
    End Sub

    Public Function AddText(ByVal sz As String) As UInteger
        Dim Cookie As UInteger
        Dim sizeUnused As New PICTUREMIXERLib.tagSIZE
        Me.PicMixer.AddOvlText2(sz, PICTUREMIXERLib.ITEM_TYPE.ITEM_TYPE_SIMPLETEXT, _
            "Arial", 36, sizeUnused, &HFFFFFF, &H0, Cookie)
        Return Cookie
    End Function

    Public Sub ShowItem(ByVal nCookie As UInteger)
        Me.PicMixer.ShowItem(nCookie, 1)

    End Sub


    Public Sub RemoveItem(ByVal ncookie As UInteger)
        Me.PicMixer.RemoveItem(ncookie)
    End Sub

    'Get the cookie of the item that was added
    Public Function GetItemInfo(ByVal nIndex As Integer) As UInteger
        Dim pType As PICTUREMIXERLib.ITEM_TYPE
        Dim pbsDescription As String = Nothing
        Dim ncookie As UInteger
        Me.PicMixer.GetItemInfo(nIndex, ncookie, pbsDescription, pType)
        Return ncookie
    End Function

    Public Sub UseBuffer(ByVal bUse As Integer)
        Try
            ' Restarts the graph after the buffer change, so it ends Running whatever its earlier
            ' state.
            Me.MediaControl.Stop()
            Me.PicMixer.UseExtraBuffer(bUse)
            Me.MediaControl.Run()
        Catch ex As Exception

        End Try
    End Sub

    ' Ask for specific color space. Empty - desktop default
    Public Sub SetColorSpace(ByVal ColorIn As String)
        Me.PicMixer.SetColorSpace(ColorIn)
    End Sub

    Public Sub GetColorSpace(ByRef ColorOut As String)
        Me.PicMixer.GetColorSpace(ColorOut)
    End Sub

    'Create our wrapper for our textoverlay
    'Once the text cookie has been created -it can be modified, move, resize etc
    'Text has a string, sub string and font
    Private Function CookiesExist() As Boolean
        Dim lret As Integer = 0
        PicMixer.GetItemCount(lret)

        If lret > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub AddOutlineText(ByVal szText As String, ByVal nFontsize As Long, ByRef nCookie As UInteger)
        Dim pszText As New PICTUREMIXERLib.tagSIZE
        Dim pOverlayProps As PICTUREMIXERLib.OVERLAY_PROPS
        pOverlayProps.bShow = True
        pOverlayProps.bsTextString = (szText)
        pOverlayProps.sAlphaValue = &H100
        pOverlayProps.lBackColor = &H90000000
        pOverlayProps.lForeColor = &HFF0000FF
        pOverlayProps.lOutColor = &HFF000000
        pOverlayProps.dblOutlineWidth = 1.0
        pszText.cx = 0
        pszText.cy = 0
        pOverlayProps.nPosX = 10 ' Left pos
        pOverlayProps.nPosY = 10 ' top pos
        ' CInt narrows nFontsize and throws OverflowException beyond the Integer range.
        Me.PicMixer.AddOutlinedTextVB(PICTUREMIXERLib.ITEM_TYPE.ITEM_TYPE_SIMPLETEXT, _
       "Courier New", CInt(nFontsize), 0, pOverlayProps, pszText, nCookie)
    End Sub

End Class
