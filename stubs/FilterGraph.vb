' Stand-in for the DirectShow filter graph manager (part of Windows, not to be had here).
' What it does: RenderFile reads a RIFF AVI file's headers (frame size, time per frame, frame
' count, whether a stream is audio) and builds source -> filters already in the graph that have
' free pins -> "Video Renderer", and source audio -> "Default DirectSound Device". The graph runs,
' pauses, stops, seeks and steps on its own clock, passing one frame per frame time (as fast as
' it can without a sync source) through the connected filters to each renderer and file writer,
' and queues EventCode.Complete at the stop position. The video renderer paints the frames into
' the owner control given through IVideoWindow.
' What it does not do: it decodes no pictures (each frame is a blank image of the header's size),
' plays no sound, knows no other file type, and registers nothing in a running object table.

Namespace DirectShowLib

    Friend Enum MediaKind
        Video
        Audio
    End Enum

    ''' <summary>
    ''' One video frame on its way through the graph. Repaint marks a frame sent again after a
    ''' pause, seek or step so that the renderers show the picture at the new position; file
    ''' writers skip it.
    ''' </summary>
    Friend Class Sample
        Public Image As Bitmap
        Public Time As Long
        Public Repaint As Boolean
    End Class

    Friend Class Pin
        Implements IPin

        Public ReadOnly Owner As FilterBase
        Public ReadOnly Direction As PinDirection
        Public ReadOnly Kind As MediaKind
        Public Peer As Pin

        Public Sub New(ByVal owner As FilterBase, ByVal direction As PinDirection, ByVal kind As MediaKind)
            Me.Owner = owner
            Me.Direction = direction
            Me.Kind = kind
        End Sub

        Public Function ConnectedTo(ByRef ppPin As IPin) As Integer Implements IPin.ConnectedTo
            ppPin = Peer
            If Peer Is Nothing Then Return VFW_E_NOT_CONNECTED
            Return S_OK
        End Function
    End Class

    ''' <summary>
    ''' What every filter of the stand-ins shares: a name and its pins. A frame
    ''' reaching an input pin goes on through the output pins unchanged unless Receive is overridden.
    ''' </summary>
    Public MustInherit Class FilterBase
        Implements IBaseFilter

        Friend Name As String
        Friend ReadOnly Pins As New List(Of Pin)

        Friend Function AddPin(ByVal direction As PinDirection, ByVal kind As MediaKind) As Pin
            Dim p As New Pin(Me, direction, kind)
            Pins.Add(p)
            Return p
        End Function

        Friend Function FindPin(ByVal direction As PinDirection, ByVal index As Integer) As Pin
            Dim found As Pin() = Pins.FindAll(Function(p) p.Direction = direction).ToArray()
            If index < 0 OrElse index >= found.Length Then Return Nothing
            Return found(index)
        End Function

        Friend Function FreePin(ByVal direction As PinDirection, ByVal kind As MediaKind) As Pin
            Return Pins.Find(Function(p) p.Direction = direction AndAlso p.Kind = kind AndAlso p.Peer Is Nothing)
        End Function

        Public Function QueryFilterInfo(ByRef pInfo As FilterInfo) As Integer Implements IBaseFilter.QueryFilterInfo
            pInfo.achName = Name
            Return S_OK
        End Function

        Friend Overridable Sub Receive(ByVal pin As Pin, ByVal frame As Sample)
            Deliver(frame)
        End Sub

        Friend Sub Deliver(ByVal frame As Sample)
            For Each p As Pin In Pins.ToArray()
                If p.Direction = PinDirection.Output AndAlso p.Kind = MediaKind.Video AndAlso p.Peer IsNot Nothing Then
                    p.Peer.Owner.Receive(p.Peer, frame)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Called after one of its pins has been connected.
        ''' </summary>
        Friend Overridable Sub Connected(ByVal pin As Pin)
        End Sub

        ''' <summary>
        ''' Called when the graph stops.
        ''' </summary>
        Friend Overridable Sub Stopped()
        End Sub

        ''' <summary>
        ''' Called when the filter is taken out of the graph.
        ''' </summary>
        Friend Overridable Sub Removed()
        End Sub
    End Class

    ''' <summary>
    ''' Infinite pin tee: one input, and every connected output gets each frame. A further free
    ''' output appears once the existing ones are connected.
    ''' </summary>
    Public Class InfTee
        Inherits FilterBase

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Video)
            AddPin(PinDirection.Output, MediaKind.Video)
        End Sub

        Friend Overrides Sub Connected(ByVal pin As Pin)
            If FreePin(PinDirection.Output, MediaKind.Video) Is Nothing Then
                AddPin(PinDirection.Output, MediaKind.Video)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Here a Smart Tee is the growing tee above, with a new output each time the last free one is
    ''' connected. DirectShow's Smart Tee has just a Capture and a Preview output and may drop
    ''' frames on Preview.
    ''' </summary>
    Public Class SmartTee
        Inherits InfTee
    End Class

    ''' <summary>
    ''' Colour space converter: the frames here are all RGB, so it passes them on.
    ''' </summary>
    Public Class Colour
        Inherits FilterBase

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Video)
            AddPin(PinDirection.Output, MediaKind.Video)
        End Sub
    End Class

    Friend Class AudioRenderer
        Inherits FilterBase

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Audio)
        End Sub
    End Class

    ''' <summary>
    ''' Shows the frames in a child control of the owner window, placed where IVideoWindow says.
    ''' An owner holds one video window: a new one replaces the window of an earlier graph there.
    ''' </summary>
    Friend Class VideoRenderer
        Inherits FilterBase

        Private Const WindowTag As String = "DirectShowLib video window"
        Private window As PictureBox
        Private bounds As Rectangle
        Private visible As Boolean
        ''' <summary>
        ''' MessageDrain and Style are stored and never read. The picture box forwards no mouse or
        ''' key messages to the drain and takes no window style, whereas DirectShow's video window
        ''' does both.
        ''' </summary>
        Public MessageDrain As IntPtr
        Public Style As WindowStyle

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Video)
        End Sub

        ''' <summary>
        ''' Control.FromHandle finds only a Windows Forms control of this process. For any other
        ''' handle the old window is removed and no new one is made, while DirectShow's renderer can
        ''' make its window a child of any window handle.
        ''' </summary>
        Public Sub SetOwner(ByVal handle As IntPtr)
            Dim owner As Control = Control.FromHandle(handle)
            If window IsNot Nothing AndAlso owner IsNot Nothing AndAlso window.Parent Is owner Then Exit Sub
            Removed()
            If owner Is Nothing Then Exit Sub
            For Each old As Control In owner.Controls.Cast(Of Control)().Where(Function(c) WindowTag.Equals(c.Tag)).ToArray()
                owner.Controls.Remove(old)
                old.Dispose()
            Next
            window = New PictureBox With {.Tag = WindowTag, .SizeMode = PictureBoxSizeMode.StretchImage, .BackColor = Color.Black, .Bounds = bounds, .Visible = visible}
            owner.Controls.Add(window)
            window.BringToFront()
        End Sub

        Public Sub SetPosition(ByVal r As Rectangle)
            bounds = r
            If window IsNot Nothing Then window.Bounds = r
        End Sub

        Public Sub SetVisible(ByVal value As Boolean)
            visible = value
            If window IsNot Nothing Then window.Visible = value
        End Sub

        Friend Overrides Sub Receive(ByVal pin As Pin, ByVal frame As Sample)
            Dim w As PictureBox = window
            If w Is Nothing OrElse Not w.IsHandleCreated Then Exit Sub
            Dim picture As New Bitmap(frame.Image)
            Try
                w.BeginInvoke(New MethodInvoker(Sub() ShowPicture(w, picture)))
            Catch ex As InvalidOperationException
                picture.Dispose()
            End Try
        End Sub

        Private Shared Sub ShowPicture(ByVal w As PictureBox, ByVal picture As Bitmap)
            If w.IsDisposed Then
                picture.Dispose()
                Exit Sub
            End If
            Dim old As Image = w.Image
            w.Image = picture
            If old IsNot Nothing Then old.Dispose()
        End Sub

        Friend Overrides Sub Removed()
            Dim w As PictureBox = window
            window = Nothing
            If w Is Nothing OrElse w.IsDisposed Then Exit Sub
            If w.InvokeRequired Then
                w.BeginInvoke(New MethodInvoker(AddressOf w.Dispose))
            Else
                w.Dispose()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' What RenderFile reads from a RIFF AVI file's header list.
    ''' </summary>
    Friend Class AviInfo
        Public MicroSecPerFrame As Integer
        Public TotalFrames As Integer
        Public Width As Integer
        Public Height As Integer
        Public HasMainHeader As Boolean
        Public HasVideo As Boolean
        Public HasAudio As Boolean

        Public ReadOnly Property TimePerFrame() As Long
            Get
                Return CLng(MicroSecPerFrame) * 10
            End Get
        End Property

        Public Shared Function Read(ByVal fileName As String, ByRef info As AviInfo) As Integer
            If String.IsNullOrEmpty(fileName) OrElse Not IO.File.Exists(fileName) Then Return E_FILE_NOT_FOUND
            info = New AviInfo
            Using br As New IO.BinaryReader(IO.File.OpenRead(fileName))
                If br.BaseStream.Length < 12 Then Return VFW_E_UNKNOWN_FILE_TYPE
                If FourCC(br) <> "RIFF" Then Return VFW_E_UNKNOWN_FILE_TYPE
                br.ReadInt32()
                If FourCC(br) <> "AVI " Then Return VFW_E_UNKNOWN_FILE_TYPE
                info.ReadChunks(br, br.BaseStream.Length)
            End Using
            If Not info.HasMainHeader Then Return VFW_E_INVALID_FILE_FORMAT
            Return S_OK
        End Function

        Private Shared Function FourCC(ByVal br As IO.BinaryReader) As String
            Return System.Text.Encoding.ASCII.GetString(br.ReadBytes(4))
        End Function

        Private Sub ReadChunks(ByVal br As IO.BinaryReader, ByVal chunksEnd As Long)
            Dim s As IO.Stream = br.BaseStream
            Do While s.Position + 8 <= chunksEnd
                Dim id As String = FourCC(br)
                Dim size As Long = br.ReadUInt32()
                Dim dataStart As Long = s.Position
                If id = "LIST" AndAlso size >= 4 Then
                    Dim listType As String = FourCC(br)
                    If listType = "hdrl" OrElse listType = "strl" Then
                        ReadChunks(br, Math.Min(dataStart + size, chunksEnd))
                    End If
                ElseIf id = "avih" AndAlso size >= 40 Then
                    MicroSecPerFrame = br.ReadInt32()
                    br.ReadBytes(12)
                    TotalFrames = br.ReadInt32()
                    br.ReadBytes(12)
                    Width = br.ReadInt32()
                    Height = br.ReadInt32()
                    HasMainHeader = True
                ElseIf id = "strh" AndAlso size >= 4 Then
                    Select Case FourCC(br)
                        Case "vids" : HasVideo = True
                        Case "auds" : HasAudio = True
                    End Select
                End If
                ' Chunks are padded to an even size.
                s.Position = dataStart + size + (size And 1)
            Loop
        End Sub
    End Class

    Friend Class AviSource
        Inherits FilterBase

        Public ReadOnly Info As AviInfo

        Public Sub New(ByVal info As AviInfo)
            Me.Info = info
            If info.HasVideo Then AddPin(PinDirection.Output, MediaKind.Video)
            If info.HasAudio Then AddPin(PinDirection.Output, MediaKind.Audio)
        End Sub

        ''' <summary>
        ''' Sends the (blank) frame at the given time down the graph.
        ''' </summary>
        Public Sub Push(ByVal time As Long, ByVal repaint As Boolean)
            If Not Info.HasVideo OrElse Info.Width <= 0 OrElse Info.Height <= 0 Then Exit Sub
            Dim frame As New Sample With {.Image = New Bitmap(Info.Width, Info.Height, Imaging.PixelFormat.Format24bppRgb), .Time = time, .Repaint = repaint}
            Try
                Deliver(frame)
            Finally
                frame.Image.Dispose()
            End Try
        End Sub
    End Class

    Friend Class FilterEnumerator
        Implements IEnumFilters

        Private ReadOnly items As FilterBase()
        Private index As Integer

        Public Sub New(ByVal items As FilterBase())
            Me.items = items
        End Sub

        Public Function [Next](ByVal cFilters As Integer, ByVal ppFilter As IBaseFilter(), ByVal pcFetched As IntPtr) As Integer Implements IEnumFilters.Next
            Dim fetched As Integer = 0
            Do While fetched < cFilters AndAlso index < items.Length
                ppFilter(fetched) = items(index)
                fetched += 1
                index += 1
            Loop
            If pcFetched <> IntPtr.Zero Then Runtime.InteropServices.Marshal.WriteInt32(pcFetched, fetched)
            If fetched = cFilters Then Return S_OK
            Return S_FALSE
        End Function
    End Class

    ''' <summary>
    ''' The filter graph manager: one object for all the graph interfaces the code casts it to.
    ''' Times are in 100 ns units (seconds through IMediaPosition and IBasicVideo2).
    ''' </summary>
    Public Class FilterGraph
        Implements IFilterGraph2, IMediaControl, IMediaEventEx, IMediaFilter, IMediaPosition, IMediaSeeking,
            IBasicVideo2, IBasicAudio, IVideoWindow, IVideoFrameStep

        Private ReadOnly lock As New Object
        ''' <summary>
        ''' Held while a frame travels through the filters, so that one frame passes at a time.
        ''' </summary>
        Private ReadOnly delivering As New Object
        Private ReadOnly filters As New List(Of FilterBase)
        Private source As AviSource
        Private state As FilterState = FilterState.Stopped
        Private position As Long
        Private stopPosition As Long
        Private rate As Double = 1.0
        Private useClock As Boolean = True
        Private seekFormat As Guid = TimeFormat.MediaTime
        ''' <summary>
        ''' Only EventCode.Complete ever enters this queue. DirectShow's graph also reports errors,
        ''' aborts, clock changes and step completion, and a caller of this stub sees none of them.
        ''' </summary>
        Private ReadOnly events As New Queue(Of EventCode)
        Private completed As Boolean
        Private balance As Integer
        Private notifyWindow As IntPtr
        Private notifyMessage As Integer
        Private notifyData As IntPtr
        Private pump As Thread
        Private ReadOnly clock As New Stopwatch
        Private clockStartPosition As Long

#Region "Graph building"
        Public Function AddFilter(ByVal pFilter As IBaseFilter, ByVal pName As String) As Integer Implements IGraphBuilder.AddFilter
            Dim filter As FilterBase = TryCast(pFilter, FilterBase)
            If filter Is Nothing Then Return E_POINTER
            SyncLock lock
                If filters.Contains(filter) Then Return E_INVALIDARG
                Dim hr As Integer = S_OK
                Dim name As String = If(pName, "")
                If FindByName(name) IsNot Nothing Then
                    Dim n As Integer = 1
                    Do While FindByName(name & " " & n.ToString("0000")) IsNot Nothing
                        n += 1
                    Loop
                    name = name & " " & n.ToString("0000")
                    hr = VFW_S_DUPLICATE_NAME
                End If
                filter.Name = name
                filters.Add(filter)
                Return hr
            End SyncLock
        End Function

        Public Function RemoveFilter(ByVal pFilter As IBaseFilter) As Integer Implements IGraphBuilder.RemoveFilter
            Dim filter As FilterBase = TryCast(pFilter, FilterBase)
            SyncLock lock
                If filter Is Nothing OrElse Not filters.Contains(filter) Then Return VFW_E_NOT_FOUND
                For Each p As Pin In filter.Pins
                    Disconnect(p)
                Next
                filters.Remove(filter)
                If filter Is source Then source = Nothing
            End SyncLock
            filter.Removed()
            Return S_OK
        End Function

        ''' <summary>
        ''' As DirectShow does, the filters come newest first.
        ''' </summary>
        Public Function EnumFilters(ByRef ppEnum As IEnumFilters) As Integer Implements IGraphBuilder.EnumFilters
            SyncLock lock
                ppEnum = New FilterEnumerator(NewestFirst())
            End SyncLock
            Return S_OK
        End Function

        Public Function FindFilterByName(ByVal pName As String, ByRef ppFilter As IBaseFilter) As Integer Implements IGraphBuilder.FindFilterByName
            SyncLock lock
                ppFilter = FindByName(pName)
            End SyncLock
            If ppFilter Is Nothing Then Return VFW_E_NOT_FOUND
            Return S_OK
        End Function

        ''' <summary>
        ''' Joins the two pins directly, and only when both are of the same kind (video or audio).
        ''' DirectShow's Connect can insert intermediate filters to make a connection, but this one
        ''' never adds a filter, so mismatched pins give VFW_E_CANNOT_CONNECT.
        ''' </summary>
        Public Function Connect(ByVal ppinOut As IPin, ByVal ppinIn As IPin) As Integer Implements IGraphBuilder.Connect
            Dim a As Pin = TryCast(ppinOut, Pin)
            Dim b As Pin = TryCast(ppinIn, Pin)
            If a Is Nothing OrElse b Is Nothing Then Return E_POINTER
            SyncLock lock
                If a.Direction <> PinDirection.Output OrElse b.Direction <> PinDirection.Input OrElse a.Kind <> b.Kind Then Return VFW_E_CANNOT_CONNECT
                If a.Peer IsNot Nothing OrElse b.Peer IsNot Nothing Then Return VFW_E_ALREADY_CONNECTED
                a.Peer = b
                b.Peer = a
                a.Owner.Connected(a)
                b.Owner.Connected(b)
            End SyncLock
            Return S_OK
        End Function

        ''' <summary>
        ''' One call frees both ends of the connection. In DirectShow, Disconnect breaks only the
        ''' given pin's side, and the other pin must be disconnected as well. A second call here, on
        ''' either pin, gives S_FALSE.
        ''' </summary>
        Public Function Disconnect(ByVal ppin As IPin) As Integer Implements IGraphBuilder.Disconnect
            Dim p As Pin = TryCast(ppin, Pin)
            If p Is Nothing Then Return E_POINTER
            SyncLock lock
                If p.Peer Is Nothing Then Return S_FALSE
                p.Peer.Peer = Nothing
                p.Peer = Nothing
            End SyncLock
            Return S_OK
        End Function

        ''' <summary>
        ''' Ends the output pin in a new renderer.
        ''' </summary>
        Public Function Render(ByVal ppinOut As IPin) As Integer Implements IGraphBuilder.Render
            ' DirectShow's Render builds whatever decoder chain the pin's type needs. This one
            ' goes straight to a new renderer and refuses a pin that is an input or is already
            ' connected. AddFilter's VFW_S_DUPLICATE_NAME result is dropped, so a second renderer
            ' of the same kind is renamed without the caller being told.
            Dim p As Pin = TryCast(ppinOut, Pin)
            If p Is Nothing Then Return E_POINTER
            If p.Direction <> PinDirection.Output Then Return VFW_E_CANNOT_CONNECT
            If p.Peer IsNot Nothing Then Return VFW_E_ALREADY_CONNECTED
            Dim renderer As FilterBase
            Dim name As String
            If p.Kind = MediaKind.Video Then
                renderer = New VideoRenderer
                name = "Video Renderer"
            Else
                renderer = New AudioRenderer
                name = "Default DirectSound Device"
            End If
            AddFilter(renderer, name)
            Return Connect(p, renderer.FreePin(PinDirection.Input, p.Kind))
        End Function

        ''' <summary>
        ''' Adds a source for the AVI file. Its video goes through the filters already in the graph
        ''' that have a free video input and output, newest first, and ends in a video renderer; its
        ''' audio ends in an audio renderer.
        ''' </summary>
        Public Function RenderFile(ByVal lpcwstrFile As String, ByVal lpcwstrPlayList As String) As Integer Implements IGraphBuilder.RenderFile
            Dim info As AviInfo = Nothing
            Dim hr As Integer = AviInfo.Read(lpcwstrFile, info)
            If hr < 0 Then Return hr
            SyncLock lock
                Dim newSource As New AviSource(info)
                AddFilter(newSource, lpcwstrFile)
                Dim videoEnd As Pin = ChainThroughFilters(newSource)
                If videoEnd IsNot Nothing Then Render(videoEnd)
                Dim audioOut As Pin = newSource.FreePin(PinDirection.Output, MediaKind.Audio)
                If audioOut IsNot Nothing Then Render(audioOut)
                source = newSource
                position = 0
                stopPosition = Duration()
                completed = False
            End SyncLock
            Return S_OK
        End Function

        Private Function FindByName(ByVal name As String) As FilterBase
            Return filters.Find(Function(f) f.Name = name)
        End Function

        Private Function NewestFirst() As FilterBase()
            Dim items As FilterBase() = filters.ToArray()
            Array.Reverse(items)
            Return items
        End Function

        ''' <summary>
        ''' Connects the source's video through each filter with a free video input and output;
        ''' returns the free output at the end of the chain.
        ''' </summary>
        Private Function ChainThroughFilters(ByVal src As AviSource) As Pin
            Dim last As Pin = src.FreePin(PinDirection.Output, MediaKind.Video)
            If last Is Nothing Then Return Nothing
            For Each f As FilterBase In NewestFirst()
                Dim fIn As Pin = f.FreePin(PinDirection.Input, MediaKind.Video)
                Dim fOut As Pin = f.FreePin(PinDirection.Output, MediaKind.Video)
                If f Is src OrElse fIn Is Nothing OrElse fOut Is Nothing Then Continue For
                Connect(last, fIn)
                last = fOut
            Next
            Return last
        End Function
#End Region

#Region "Streaming"
        Private Function TimePerFrame() As Long
            If source Is Nothing Then Return 0
            Return source.Info.TimePerFrame
        End Function

        Private Function Duration() As Long
            If source Is Nothing Then Return 0
            Return source.Info.TotalFrames * TimePerFrame()
        End Function

        Private Function Clamp(ByVal time As Long) As Long
            Return Math.Max(0, Math.Min(time, Duration()))
        End Function

        Private Sub StartClock()
            clockStartPosition = position
            clock.Restart()
        End Sub

        ''' <summary>
        ''' Sends the frame at the current position (the last one at the end) through the graph again.
        ''' </summary>
        Private Sub Repaint()
            Dim src As AviSource
            Dim time As Long
            SyncLock lock
                src = source
                time = Math.Min(position, Duration() - TimePerFrame())
                If src Is Nothing OrElse time < 0 Then Exit Sub
            End SyncLock
            SyncLock delivering
                src.Push(time, True)
            End SyncLock
        End Sub

        ''' <summary>
        ''' The streaming thread while running: one frame per frame time on the clock (at once
        ''' without a sync source), until the stop position, where EventCode.Complete is queued.
        ''' </summary>
        Private Sub Stream()
            Do
                Dim src As AviSource
                Dim time As Long
                SyncLock lock
                    If state <> FilterState.Running OrElse pump IsNot Thread.CurrentThread Then Exit Do
                    If source Is Nothing OrElse TimePerFrame() <= 0 OrElse position >= stopPosition Then
                        If Not completed Then
                            completed = True
                            events.Enqueue(EventCode.Complete)
                            Monitor.PulseAll(lock)
                        End If
                        Monitor.Wait(lock)
                        Continue Do
                    End If
                    If useClock Then
                        Dim waitMs As Double = (position - clockStartPosition) / 10000.0 / rate - clock.Elapsed.TotalMilliseconds
                        If waitMs >= 1 Then
                            Monitor.Wait(lock, CInt(waitMs))
                            Continue Do
                        End If
                    End If
                    src = source
                    time = position
                End SyncLock
                SyncLock delivering
                    src.Push(time, False)
                End SyncLock
                SyncLock lock
                    ' A seek made while the frame was on its way wins.
                    If position = time Then position = time + TimePerFrame()
                End SyncLock
            Loop
        End Sub

        ''' <summary>
        ''' Ends the streaming thread and sets the new state.
        ''' </summary>
        Private Sub EndStreaming(ByVal newState As FilterState)
            Dim t As Thread
            SyncLock lock
                t = pump
                pump = Nothing
                state = newState
                Monitor.PulseAll(lock)
            End SyncLock
            If t IsNot Nothing AndAlso t IsNot Thread.CurrentThread Then t.Join()
        End Sub

        Private Sub StopFilters()
            Dim items As FilterBase()
            SyncLock lock
                items = filters.ToArray()
            End SyncLock
            SyncLock delivering
                For Each f As FilterBase In items
                    f.Stopped()
                Next
            End SyncLock
        End Sub
#End Region

#Region "IMediaControl"
        ''' <summary>
        ''' From Stopped this starts streaming at once. DirectShow's Run first pauses a stopped
        ''' graph so that the first frame is cued before running.
        ''' </summary>
        Public Function Run() As Integer Implements IMediaControl.Run
            SyncLock lock
                If state = FilterState.Running Then Return S_OK
                state = FilterState.Running
                StartClock()
                pump = New Thread(AddressOf Stream) With {.IsBackground = True, .Name = "FilterGraph streaming"}
                pump.Start()
            End SyncLock
            Return S_OK
        End Function

        Public Function Pause() As Integer Implements IMediaControl.Pause
            EndStreaming(FilterState.Paused)
            Repaint()
            Return S_OK
        End Function

        Public Function [Stop]() As Integer Implements IMediaControl.Stop
            EndStreaming(FilterState.Stopped)
            StopFilters()
            Return S_OK
        End Function

        ''' <summary>
        ''' Cues the frame at the current position, then stops.
        ''' </summary>
        Public Function StopWhenReady() As Integer Implements IMediaControl.StopWhenReady
            Pause()
            Return [Stop]()
        End Function

        ''' <summary>
        ''' msTimeout is ignored, and the stored state comes back at once with S_OK. So
        ''' DsResults.S_StateIntermediate, which DirectShow's GetState returns while a transition is
        ''' still under way, never occurs here.
        ''' </summary>
        Public Function GetState(ByVal msTimeout As Integer, ByRef pfs As FilterState) As Integer Implements IMediaControl.GetState
            SyncLock lock
                pfs = state
            End SyncLock
            Return S_OK
        End Function
#End Region

#Region "IMediaEventEx"
        ''' <summary>
        ''' Waits up to msTimeout (-1 for ever) for a queued event.
        ''' </summary>
        Public Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As Integer, ByRef lParam2 As Integer, ByVal msTimeout As Integer) As Integer Implements IMediaEventEx.GetEvent
            ' The wait happens only once. A pulse on the lock from SetPositions, a state change or
            ' the streaming thread ends it, and if the queue is still empty the call gives E_ABORT
            ' before msTimeout has run out. lParam1 and lParam2 are always 0.
            SyncLock lock
                If events.Count = 0 AndAlso msTimeout <> 0 Then Monitor.Wait(lock, msTimeout)
                lParam1 = 0
                lParam2 = 0
                If events.Count = 0 Then
                    lEventCode = 0
                    Return E_ABORT
                End If
                lEventCode = events.Dequeue()
            End SyncLock
            Return S_OK
        End Function

        ''' <summary>
        ''' Nothing is freed here, since GetEvent always returns 0 in both parameters.
        ''' </summary>
        Public Function FreeEventParams(ByVal lEvCode As EventCode, ByVal lParam1 As Integer, ByVal lParam2 As Integer) As Integer Implements IMediaEventEx.FreeEventParams
            Return S_OK
        End Function

        ''' <summary>
        ''' Waits up to msTimeout (-1 for ever) for the graph to reach its stop position, and takes
        ''' the Complete event from the queue.
        ''' </summary>
        Public Function WaitForCompletion(ByVal msTimeout As Integer, ByRef pEvCode As EventCode) As Integer Implements IMediaEventEx.WaitForCompletion
            SyncLock lock
                ' As in GetEvent, one pulse of any kind ends the wait. Events other than Complete
                ' stay queued in their order, and only Complete is taken.
                If Not events.Contains(EventCode.Complete) AndAlso msTimeout <> 0 Then Monitor.Wait(lock, msTimeout)
                If Not events.Contains(EventCode.Complete) Then
                    pEvCode = 0
                    Return E_ABORT
                End If
                Dim others As EventCode() = events.Where(Function(e) e <> EventCode.Complete).ToArray()
                events.Clear()
                For Each e As EventCode In others
                    events.Enqueue(e)
                Next
                pEvCode = EventCode.Complete
            End SyncLock
            Return S_OK
        End Function

        ''' <summary>
        ''' The window, message and data are kept but read nowhere. DirectShow posts lMsg to hwnd
        ''' whenever an event is queued, while this stub posts nothing, so a caller gets events only
        ''' by calling GetEvent or WaitForCompletion.
        ''' </summary>
        Public Function SetNotifyWindow(ByVal hwnd As IntPtr, ByVal lMsg As Integer, ByVal lInstanceData As IntPtr) As Integer Implements IMediaEventEx.SetNotifyWindow
            notifyWindow = hwnd
            notifyMessage = lMsg
            notifyData = lInstanceData
            Return S_OK
        End Function
#End Region

#Region "IMediaFilter"
        ''' <summary>
        ''' Nothing takes the clock away: the graph then passes frames on as fast as it can.
        ''' </summary>
        Public Function SetSyncSource(ByVal pClock As Object) As Integer Implements IMediaFilter.SetSyncSource
            ' Any object other than Nothing only switches pacing back on. The graph keeps timing
            ' frames by its own stopwatch and never reads the clock it is given, unlike
            ' DirectShow, which runs the graph on that reference clock.
            SyncLock lock
                useClock = pClock IsNot Nothing
                StartClock()
            End SyncLock
            Return S_OK
        End Function
#End Region

#Region "IMediaSeeking"
        Public Function GetCapabilities(ByRef pCapabilities As AMSeekingSeekingCapabilities) As Integer Implements IMediaSeeking.GetCapabilities
            SyncLock lock
                pCapabilities = 0
                If source IsNot Nothing Then
                    pCapabilities = AMSeekingSeekingCapabilities.CanGetCurrentPos Or AMSeekingSeekingCapabilities.CanGetStopPos
                    If TimePerFrame() > 0 Then
                        pCapabilities = pCapabilities Or AMSeekingSeekingCapabilities.CanSeekAbsolute Or AMSeekingSeekingCapabilities.CanSeekForwards Or
                            AMSeekingSeekingCapabilities.CanSeekBackwards Or AMSeekingSeekingCapabilities.CanGetDuration
                    End If
                End If
            End SyncLock
            Return S_OK
        End Function

        ''' <summary>
        ''' Media time (100 ns) and frames are supported; there is no audio to count samples of.
        ''' </summary>
        Public Function SetTimeFormat(ByVal pFormat As Guid) As Integer Implements IMediaSeeking.SetTimeFormat
            If pFormat <> TimeFormat.MediaTime AndAlso pFormat <> TimeFormat.Frame Then Return E_NOTIMPL
            SyncLock lock
                seekFormat = pFormat
            End SyncLock
            Return S_OK
        End Function

        Private Function ToFormat(ByVal time As Long) As Long
            If seekFormat = TimeFormat.Frame AndAlso TimePerFrame() > 0 Then Return time \ TimePerFrame()
            Return time
        End Function

        Private Function FromFormat(ByVal value As Long) As Long
            If seekFormat = TimeFormat.Frame Then Return value * TimePerFrame()
            Return value
        End Function

        Public Function GetDuration(ByRef pDuration As Long) As Integer Implements IMediaSeeking.GetDuration
            SyncLock lock
                pDuration = ToFormat(Duration())
            End SyncLock
            Return S_OK
        End Function

        Public Function GetCurrentPosition(ByRef pCurrent As Long) As Integer Implements IMediaSeeking.GetCurrentPosition
            SyncLock lock
                pCurrent = ToFormat(position)
            End SyncLock
            Return S_OK
        End Function

        Public Function GetPositions(ByRef pCurrent As Long, ByRef pStop As Long) As Integer Implements IMediaSeeking.GetPositions
            SyncLock lock
                pCurrent = ToFormat(position)
                pStop = ToFormat(stopPosition)
            End SyncLock
            Return S_OK
        End Function

        ''' <summary>
        ''' A new current position shows its frame when paused; a new stop position is where
        ''' running ends with EventCode.Complete.
        ''' </summary>
        Public Function SetPositions(ByVal pCurrent As DsLong, ByVal dwCurrentFlags As AMSeekingSeekingFlags, ByVal pStop As DsLong, ByVal dwStopFlags As AMSeekingSeekingFlags) As Integer Implements IMediaSeeking.SetPositions
            ' Only AbsolutePositioning is read from either flag word. Relative or incremental
            ' seeks move nothing, and ReturnTime, which in DirectShow writes the new positions
            ' back into the arguments, has no effect here.
            Dim seeked As Boolean = (dwCurrentFlags And AMSeekingSeekingFlags.AbsolutePositioning) <> 0 AndAlso pCurrent IsNot Nothing
            Dim paused As Boolean
            SyncLock lock
                If source Is Nothing Then Return E_NOTIMPL
                If seeked Then
                    position = Clamp(FromFormat(pCurrent.ToInt64()))
                    StartClock()
                End If
                If (dwStopFlags And AMSeekingSeekingFlags.AbsolutePositioning) <> 0 AndAlso pStop IsNot Nothing Then
                    stopPosition = Clamp(FromFormat(pStop.ToInt64()))
                End If
                completed = False
                paused = state = FilterState.Paused
                Monitor.PulseAll(lock)
            End SyncLock
            If seeked AndAlso paused Then Repaint()
            Return S_OK
        End Function

        Public Function GetRate(ByRef pdRate As Double) As Integer Implements IMediaSeeking.GetRate
            SyncLock lock
                pdRate = rate
            End SyncLock
            Return S_OK
        End Function

        Public Function SetRate(ByVal dRate As Double) As Integer Implements IMediaSeeking.SetRate
            If dRate <= 0 Then Return E_INVALIDARG
            SyncLock lock
                rate = dRate
                StartClock()
            End SyncLock
            Return S_OK
        End Function
#End Region

#Region "IMediaPosition"
        Public Function get_Duration(ByRef pLength As Double) As Integer Implements IMediaPosition.get_Duration
            SyncLock lock
                pLength = Duration() / 10000000.0
            End SyncLock
            Return S_OK
        End Function

        Public Function get_CurrentPosition(ByRef pllTime As Double) As Integer Implements IMediaPosition.get_CurrentPosition
            SyncLock lock
                pllTime = position / 10000000.0
            End SyncLock
            Return S_OK
        End Function

        Public Function put_CurrentPosition(ByVal llTime As Double) As Integer Implements IMediaPosition.put_CurrentPosition
            Return SetPositions(New DsLong(CLng(llTime * 10000000.0)), AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
        End Function

        Public Function get_StopTime(ByRef pllTime As Double) As Integer Implements IMediaPosition.get_StopTime
            SyncLock lock
                pllTime = stopPosition / 10000000.0
            End SyncLock
            Return S_OK
        End Function
#End Region

#Region "IVideoFrameStep"
        ''' <summary>
        ''' Moves dwFrames frames on from the position, pauses there and shows that frame.
        ''' </summary>
        Public Function [Step](ByVal dwFrames As Integer, ByVal pStepObject As Object) As Integer Implements IVideoFrameStep.Step
            ' Runs synchronously: it ends the streaming thread and shows the new frame before it
            ' returns. DirectShow steps asynchronously and signals the end with EC_STEP_COMPLETE,
            ' which never reaches this stub's event queue.
            If source Is Nothing Then Return E_NOTIMPL
            EndStreaming(FilterState.Paused)
            SyncLock lock
                position = Clamp(position + dwFrames * TimePerFrame())
            End SyncLock
            Repaint()
            Return S_OK
        End Function
#End Region

#Region "IBasicVideo2 and IBasicAudio"
        Private Function VideoInfo(ByRef info As AviInfo) As Integer
            SyncLock lock
                If source Is Nothing OrElse Not source.Info.HasVideo Then Return E_NOINTERFACE
                info = source.Info
            End SyncLock
            Return S_OK
        End Function

        Public Function get_AvgTimePerFrame(ByRef pAvgTimePerFrame As Double) As Integer Implements IBasicVideo2.get_AvgTimePerFrame
            Dim info As AviInfo = Nothing
            Dim hr As Integer = VideoInfo(info)
            If hr = S_OK Then pAvgTimePerFrame = info.TimePerFrame / 10000000.0
            Return hr
        End Function

        Public Function get_SourceWidth(ByRef pSourceWidth As Integer) As Integer Implements IBasicVideo2.get_SourceWidth
            Return get_VideoWidth(pSourceWidth)
        End Function

        Public Function get_SourceHeight(ByRef pSourceHeight As Integer) As Integer Implements IBasicVideo2.get_SourceHeight
            Return get_VideoHeight(pSourceHeight)
        End Function

        Public Function get_VideoWidth(ByRef pVideoWidth As Integer) As Integer Implements IBasicVideo2.get_VideoWidth
            Dim info As AviInfo = Nothing
            Dim hr As Integer = VideoInfo(info)
            If hr = S_OK Then pVideoWidth = info.Width
            Return hr
        End Function

        Public Function get_VideoHeight(ByRef pVideoHeight As Integer) As Integer Implements IBasicVideo2.get_VideoHeight
            Dim info As AviInfo = Nothing
            Dim hr As Integer = VideoInfo(info)
            If hr = S_OK Then pVideoHeight = info.Height
            Return hr
        End Function

        Public Function GetVideoSize(ByRef pWidth As Integer, ByRef pHeight As Integer) As Integer Implements IBasicVideo2.GetVideoSize
            Dim hr As Integer = get_VideoWidth(pWidth)
            If hr = S_OK Then hr = get_VideoHeight(pHeight)
            Return hr
        End Function

        ''' <summary>
        ''' The main header holds no aspect ratio of its own, so it is the frame's.
        ''' </summary>
        Public Function GetPreferredAspectRatio(ByRef plAspectX As Integer, ByRef plAspectY As Integer) As Integer Implements IBasicVideo2.GetPreferredAspectRatio
            Return GetVideoSize(plAspectX, plAspectY)
        End Function

        Public Function put_Balance(ByVal lBalance As Integer) As Integer Implements IBasicAudio.put_Balance
            SyncLock lock
                If source Is Nothing OrElse Not source.Info.HasAudio Then Return E_NOTIMPL
                balance = lBalance
            End SyncLock
            Return S_OK
        End Function
#End Region

#Region "IVideoWindow"
        ''' <summary>
        ''' Hands the call to the video renderer, which owns the window.
        ''' </summary>
        Private Function ToRenderer(ByVal apply As Action(Of VideoRenderer)) As Integer
            Dim r As VideoRenderer
            SyncLock lock
                r = filters.OfType(Of VideoRenderer)().FirstOrDefault()
            End SyncLock
            If r Is Nothing Then Return E_NOINTERFACE
            apply(r)
            Return S_OK
        End Function

        Public Function put_Owner(ByVal Owner As IntPtr) As Integer Implements IVideoWindow.put_Owner
            Return ToRenderer(Sub(r) r.SetOwner(Owner))
        End Function

        Public Function put_MessageDrain(ByVal Drain As IntPtr) As Integer Implements IVideoWindow.put_MessageDrain
            Return ToRenderer(Sub(r) r.MessageDrain = Drain)
        End Function

        Public Function put_WindowStyle(ByVal WindowStyle As WindowStyle) As Integer Implements IVideoWindow.put_WindowStyle
            Return ToRenderer(Sub(r) r.Style = WindowStyle)
        End Function

        Public Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer Implements IVideoWindow.SetWindowPosition
            Return ToRenderer(Sub(r) r.SetPosition(New Rectangle(Left, Top, Width, Height)))
        End Function

        Public Function put_Visible(ByVal Visible As OABool) As Integer Implements IVideoWindow.put_Visible
            Dim hr As Integer = ToRenderer(Sub(r) r.SetVisible(Visible <> OABool.False))
            If hr = S_OK Then Repaint()
            Return hr
        End Function
#End Region
    End Class

End Namespace
