' Stand-in for DirectShowLib, the .NET wrapper of Windows' DirectShow, which can't be had here
' (no COM, no NuGet package). It holds the types and members spotqte uses, in the forms its
' call sites need. FilterGraph.vb has the graph that makes them work; what it does and does not
' do is written at its top and in the README.

Namespace DirectShowLib

    Public Enum FilterState
        Stopped = 0
        Paused = 1
        Running = 2
    End Enum

    Public Enum GraphState
        Stopped = 0
        Paused = 1
        Running = 2
    End Enum

    Public Enum PinDirection
        Input = 0
        Output = 1
    End Enum

    ''' <summary>
    ''' Only the codes that are read by name are declared here. DirectShow defines many more, among
    ''' them EC_ERRORABORT and EC_STEP_COMPLETE.
    ''' </summary>
    Public Enum EventCode
        Complete = &H1
        StreamErrorStillPlaying = &H7
        StErrStPlaying = &H7
    End Enum

    ''' <summary>
    ''' Only two of DirectShow's AM_SEEKING flags have a name here. RelativePositioning (2),
    ''' SeekToKeyFrame, ReturnTime and the rest are not declared.
    ''' </summary>
    <Flags()> Public Enum AMSeekingSeekingFlags
        NoPositioning = 0
        AbsolutePositioning = 1
    End Enum

    <Flags()> Public Enum AMSeekingSeekingCapabilities
        CanSeekAbsolute = &H1
        CanSeekForwards = &H2
        CanSeekBackwards = &H4
        CanGetCurrentPos = &H8
        CanGetStopPos = &H10
        CanGetDuration = &H20
    End Enum

    <Flags()> Public Enum WindowStyle
        ClipChildren = &H2000000
        ClipSiblings = &H4000000
        Child = &H40000000
    End Enum

    Public Enum OABool
        [False] = 0
        [True] = -1
    End Enum

    ''' <summary>
    ''' The time formats of IMediaSeeking, as DirectShow's GUIDs.
    ''' </summary>
    Public NotInheritable Class TimeFormat
        Public Shared ReadOnly MediaTime As New Guid("7b785574-8c82-11cf-bc0c-00aa00ac74f6")
        Public Shared ReadOnly Frame As New Guid("7b785570-8c82-11cf-bc0c-00aa00ac74f6")
        Public Shared ReadOnly Sample As New Guid("7b785572-8c82-11cf-bc0c-00aa00ac74f6")
    End Class

    Public Structure FilterInfo
        Public achName As String
    End Structure

    Public Interface IBaseFilter
        Function QueryFilterInfo(ByRef pInfo As FilterInfo) As Integer
    End Interface

    Public Interface IPin
        Function ConnectedTo(ByRef ppPin As IPin) As Integer
    End Interface

    Public Interface IEnumFilters
        Function [Next](ByVal cFilters As Integer, ByVal ppFilter As IBaseFilter(), ByVal pcFetched As IntPtr) As Integer
    End Interface

    Public Interface IGraphBuilder
        Function AddFilter(ByVal pFilter As IBaseFilter, ByVal pName As String) As Integer
        Function RemoveFilter(ByVal pFilter As IBaseFilter) As Integer
        Function EnumFilters(ByRef ppEnum As IEnumFilters) As Integer
        Function FindFilterByName(ByVal pName As String, ByRef ppFilter As IBaseFilter) As Integer
        Function Connect(ByVal ppinOut As IPin, ByVal ppinIn As IPin) As Integer
        Function Disconnect(ByVal ppin As IPin) As Integer
        Function Render(ByVal ppinOut As IPin) As Integer
        Function RenderFile(ByVal lpcwstrFile As String, ByVal lpcwstrPlayList As String) As Integer
    End Interface

    ''' <summary>
    ''' Only the IGraphBuilder members are here. DirectShow's IFilterGraph2 adds
    ''' AddSourceFilterForMoniker, ReconnectEx and RenderEx, which cannot be called through this
    ''' stub.
    ''' </summary>
    Public Interface IFilterGraph2
        Inherits IGraphBuilder
    End Interface

    Public Interface IMediaControl
        Function Run() As Integer
        Function Pause() As Integer
        Function [Stop]() As Integer
        Function StopWhenReady() As Integer
        Function GetState(ByVal msTimeout As Integer, ByRef pfs As FilterState) As Integer
    End Interface

    Public Interface IMediaEventEx
        Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As Integer, ByRef lParam2 As Integer, ByVal msTimeout As Integer) As Integer
        Function FreeEventParams(ByVal lEvCode As EventCode, ByVal lParam1 As Integer, ByVal lParam2 As Integer) As Integer
        Function WaitForCompletion(ByVal msTimeout As Integer, ByRef pEvCode As EventCode) As Integer
        Function SetNotifyWindow(ByVal hwnd As IntPtr, ByVal lMsg As Integer, ByVal lInstanceData As IntPtr) As Integer
    End Interface

    Public Interface IMediaFilter
        Function SetSyncSource(ByVal pClock As Object) As Integer
    End Interface

    Public Interface IMediaPosition
        Function get_Duration(ByRef pLength As Double) As Integer
        Function get_CurrentPosition(ByRef pllTime As Double) As Integer
        Function put_CurrentPosition(ByVal llTime As Double) As Integer
        Function get_StopTime(ByRef pllTime As Double) As Integer
    End Interface

    Public Interface IMediaSeeking
        Function GetCapabilities(ByRef pCapabilities As AMSeekingSeekingCapabilities) As Integer
        Function SetTimeFormat(ByVal pFormat As Guid) As Integer
        Function GetDuration(ByRef pDuration As Long) As Integer
        Function GetCurrentPosition(ByRef pCurrent As Long) As Integer
        Function GetPositions(ByRef pCurrent As Long, ByRef pStop As Long) As Integer
        Function SetPositions(ByVal pCurrent As DsLong, ByVal dwCurrentFlags As AMSeekingSeekingFlags, ByVal pStop As DsLong, ByVal dwStopFlags As AMSeekingSeekingFlags) As Integer
        Function GetRate(ByRef pdRate As Double) As Integer
        Function SetRate(ByVal dRate As Double) As Integer
    End Interface

    Public Interface IBasicVideo2
        Function get_AvgTimePerFrame(ByRef pAvgTimePerFrame As Double) As Integer
        Function get_SourceWidth(ByRef pSourceWidth As Integer) As Integer
        Function get_SourceHeight(ByRef pSourceHeight As Integer) As Integer
        Function get_VideoWidth(ByRef pVideoWidth As Integer) As Integer
        Function get_VideoHeight(ByRef pVideoHeight As Integer) As Integer
        Function GetVideoSize(ByRef pWidth As Integer, ByRef pHeight As Integer) As Integer
        Function GetPreferredAspectRatio(ByRef plAspectX As Integer, ByRef plAspectY As Integer) As Integer
    End Interface

    Public Interface IBasicAudio
        Function put_Balance(ByVal lBalance As Integer) As Integer
    End Interface

    Public Interface IVideoWindow
        Function put_Owner(ByVal Owner As IntPtr) As Integer
        Function put_MessageDrain(ByVal Drain As IntPtr) As Integer
        Function put_WindowStyle(ByVal WindowStyle As WindowStyle) As Integer
        Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
        Function put_Visible(ByVal Visible As OABool) As Integer
    End Interface

    Public Interface IVideoFrameStep
        Function [Step](ByVal dwFrames As Integer, ByVal pStepObject As Object) As Integer
    End Interface

    Public Interface IFileSinkFilter
        Function SetFileName(ByVal pszFileName As String, ByVal pmt As Object) As Integer
    End Interface

    ''' <summary>
    ''' A 64-bit time passed to IMediaSeeking.SetPositions.
    ''' </summary>
    Public Class DsLong
        Private ReadOnly value As Long

        Public Sub New(ByVal value As Long)
            Me.value = value
        End Sub

        Public Function ToInt64() As Long
            Return value
        End Function

        Public Shared Widening Operator CType(ByVal value As Long) As DsLong
            Return New DsLong(value)
        End Operator
    End Class

    ''' <summary>
    ''' DirectShow success codes the code tests for by name.
    ''' </summary>
    Public NotInheritable Class DsResults
        Public Const S_StateIntermediate As Integer = &H40237
    End Class

    Public NotInheritable Class DsError
        ''' <summary>
        ''' Throws for a failure HRESULT (negative); success codes, S_FALSE among them, pass.
        ''' </summary>
        Public Shared Sub ThrowExceptionForHR(ByVal hr As Integer)
            If hr < 0 Then
                Throw New COMException(GetErrorText(hr), hr)
            End If
        End Sub

        ''' <summary>
        ''' Gives a fixed text for eight codes and "Error HRESULT 0x" with the hex value for any
        ''' other code. DirectShowLib, by contrast, takes the text from DirectShow's AMGetErrorText.
        ''' </summary>
        Public Shared Function GetErrorText(ByVal hr As Integer) As String
            Select Case hr
                Case HResult.E_FILE_NOT_FOUND : Return "The system cannot find the file specified."
                Case HResult.VFW_E_UNKNOWN_FILE_TYPE : Return "The file is not a RIFF AVI file."
                Case HResult.VFW_E_INVALID_FILE_FORMAT : Return "The AVI file has no valid main header."
                Case HResult.VFW_E_NOT_FOUND : Return "An object or name was not found."
                Case HResult.VFW_E_NOT_CONNECTED : Return "The operation cannot be performed because the pins are not connected."
                Case HResult.VFW_E_ALREADY_CONNECTED : Return "The operation cannot be performed because the pins are already connected."
                Case HResult.VFW_E_CANNOT_CONNECT : Return "No combination of intermediate filters could be found to make the connection."
                Case HResult.E_POINTER : Return "Invalid pointer."
                Case Else : Return "Error HRESULT 0x" & Hex(hr) & "."
            End Select
        End Function
    End Class

    ''' <summary>
    ''' There is no running object table here, so the entry registers nothing.
    ''' </summary>
    Public Class DsROTEntry
        Implements IDisposable

        Public Sub New(ByVal graph As Object)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class DsFindPin
        ''' <summary>
        ''' The iIndex-th pin (from 0) of the given direction, or Nothing.
        ''' </summary>
        Public Shared Function ByDirection(ByVal vSource As IBaseFilter, ByVal vDir As PinDirection, ByVal iIndex As Integer) As IPin
            ' Only filters built on this stub's FilterBase have pins to find, so any other
            ' IBaseFilter gives Nothing. DirectShowLib walks the pins of any filter through
            ' IEnumPins.
            Dim filter As FilterBase = TryCast(vSource, FilterBase)
            If filter Is Nothing Then Return Nothing
            Return filter.FindPin(vDir, iIndex)
        End Function
    End Class

    Friend Module HResult
        Public Const S_OK As Integer = 0
        Public Const S_FALSE As Integer = 1
        Public Const VFW_S_DUPLICATE_NAME As Integer = &H4022D
        Public Const E_NOTIMPL As Integer = &H80004001
        Public Const E_NOINTERFACE As Integer = &H80004002
        Public Const E_POINTER As Integer = &H80004003
        Public Const E_ABORT As Integer = &H80004004
        Public Const E_INVALIDARG As Integer = &H80070057
        Public Const E_FILE_NOT_FOUND As Integer = &H80070002
        Public Const VFW_E_ALREADY_CONNECTED As Integer = &H80040204
        Public Const VFW_E_NOT_CONNECTED As Integer = &H80040209
        Public Const VFW_E_NOT_FOUND As Integer = &H80040216
        Public Const VFW_E_CANNOT_CONNECT As Integer = &H80040217
        Public Const VFW_E_INVALID_FILE_FORMAT As Integer = &H8004022F
        Public Const VFW_E_UNKNOWN_FILE_TYPE As Integer = &H80040240
    End Module

End Namespace
