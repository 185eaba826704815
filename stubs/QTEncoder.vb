' Stand-in for the QuickTime encoder DirectShow filter (eWorker.QTEncoderLib, a COM library that
' can't be had here). What it does: input pin 0 takes audio and pin 1 video; each video frame it
' receives is scaled to the frame size set through IVideoSettings and written to the file set
' through IFileSinkFilter as one JPEG image after another (a Motion-JPEG stream), and it counts
' the frames received and written. The other settings are kept as given.
' What it does not do: it writes no QuickTime movie, no audio, and uses none of the codec, rate or
' aspect settings. Its IRegistration stands in for a licence server and always refuses: no key
' is registered and none is accepted.

Namespace eWorker.QTEncoderLib

    Public Enum VideoFormat
        yuv2 = 0
        dvcp = 1
        dvc = 2
        dvpp = 3
        H261 = 4
        H263 = 5
        H264 = 6
        mp4v = 7
        none = 8
    End Enum

    Public Enum PreserveAspect
        Auto = -1
        Vertical = 0
        Horizontal = 1
        None = 2
    End Enum

    Public Enum PixelAspect
        Source = 0
        Square = 1
    End Enum

    Public Enum AudioChannels
        Mono = 1
        Stereo = 2
    End Enum

    Public Enum AudioFormat
        ALaw = 1
        LinearPCM = 2
        AppleLossless = 3
        IMAADPCM = 4
        MACE3 = 5
        MACE6 = 6
        QDesign2 = 7
        QualcommPureVoice = 8
        ULaw = 9
    End Enum

    Public Enum SampleRate
        e8000Hz = 8000
        e11025Hz = 11025
        e12000Hz = 12000
        e16000Hz = 16000
        e22050Hz = 22050
        e24000Hz = 24000
        e32000Hz = 32000
        e44100Hz = 44100
        e48000Hz = 48000
        e88200Hz = 88200
        e96000Hz = 96000
        e192000Hz = 192000
    End Enum

    Public Enum PassType
        OnePass = 0
    End Enum

    Public Interface IVideoSettings
        Sub SetObeySourceTimeStamps(ByVal bObey As Boolean)
        Sub SetCoalesceIdenticalFrameSequences(ByVal bCoalesce As Boolean)
        Sub SetVideoFormat(ByVal eFormat As VideoFormat)
        Sub SetFrameWidth(ByVal nWidth As Integer)
        Sub SetFrameHeight(ByVal nHeight As Integer)
        Sub SetDataRate(ByVal nKbps As Integer)
        Sub SetFrameRate(ByVal nNumerator As Integer, ByVal nDenominator As Integer)
        Sub SetPreserveAspect(ByVal eAspect As PreserveAspect)
        Sub SetPixelAspect(ByVal eAspect As PixelAspect)
        Sub SetKeyFrameFreq(ByVal nFrames As Integer)
        Sub SetEnableTemporalCompression(ByVal bEnable As Boolean)
        Sub SetEnableFrameReordering(ByVal bEnable As Boolean)
    End Interface

    Public Interface IAudioSettings
        Sub SetAudioFormat(ByVal eFormat As AudioFormat)
        Sub SetSampleRate(ByVal eRate As SampleRate)
        Sub SetChannels(ByVal eChannels As AudioChannels)
        Sub SetTruncateAudio(ByVal bTruncate As Boolean)
    End Interface

    Public Interface IEncodeStatus
        Sub GetCurrentPassInfo(ByRef pPassNumber As Integer, ByRef pStartTime As Double, ByRef pType As PassType, ByRef pFramesIn As Integer, ByRef pFramesOut As Integer)
        Function GetInputFrameCount(ByRef pFrames As Integer) As Integer
        Function GetOutputFrameCount(ByRef pFrames As Integer) As Integer
        Sub GetOutputFileSize(ByRef pBytes As Long)
    End Interface

    Public Interface IRegistration
        Sub GetMachineID(ByRef pbsMachineID As String)
        Sub TryKey(ByVal bsKey As String, ByRef pResult As Byte)
        Sub GetCurrentKey(ByRef pbsKey As String, ByRef pResult As Byte, ByRef pbsMessage As String)
    End Interface

    Public Class QTEncoder
        Inherits FilterBase
        Implements IFileSinkFilter, IVideoSettings, IAudioSettings, IEncodeStatus, IRegistration

        Private fileName As String
        Private output As IO.FileStream
        Private framesIn As Integer
        Private framesOut As Integer
        Private startTime As Double

        Private obeySourceTimeStamps As Boolean
        Private coalesceIdenticalFrames As Boolean
        Private format As VideoFormat
        Private frameWidth As Integer
        Private frameHeight As Integer
        Private dataRate As Integer
        Private frameRateNumerator As Integer
        Private frameRateDenominator As Integer
        Private aspect As PreserveAspect
        Private pixels As PixelAspect
        Private keyFrameFrequency As Integer
        Private temporalCompression As Boolean
        Private frameReordering As Boolean
        Private audio As AudioFormat
        Private audioRate As SampleRate
        Private channels As AudioChannels
        Private truncateAudio As Boolean

        Public Sub New()
            AddPin(PinDirection.Input, MediaKind.Audio)
            AddPin(PinDirection.Input, MediaKind.Video)
        End Sub

        Friend Overrides Sub Receive(ByVal pin As Pin, ByVal frame As Sample)
            If frame.Repaint OrElse pin.Kind <> MediaKind.Video Then Exit Sub
            SyncLock Me
                framesIn += 1
                If framesIn = 1 Then startTime = frame.Time / 10000000.0
                If fileName Is Nothing Then Exit Sub
                If output Is Nothing Then output = New IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                Dim width As Integer = If(frameWidth > 0, frameWidth, frame.Image.Width)
                Dim height As Integer = If(frameHeight > 0, frameHeight, frame.Image.Height)
                If width = frame.Image.Width AndAlso height = frame.Image.Height Then
                    frame.Image.Save(output, ImageFormat.Jpeg)
                Else
                    Using scaled As New Bitmap(frame.Image, width, height)
                        scaled.Save(output, ImageFormat.Jpeg)
                    End Using
                End If
                output.Flush()
                framesOut += 1
            End SyncLock
        End Sub

        Friend Overrides Sub Stopped()
            SyncLock Me
                If output IsNot Nothing Then
                    output.Dispose()
                    output = Nothing
                End If
            End SyncLock
        End Sub

        Public Function SetFileName(ByVal pszFileName As String, ByVal pmt As Object) As Integer Implements IFileSinkFilter.SetFileName
            If String.IsNullOrEmpty(pszFileName) Then Return HResult.E_POINTER
            SyncLock Me
                fileName = pszFileName
            End SyncLock
            Return HResult.S_OK
        End Function

#Region "IVideoSettings and IAudioSettings"
        Public Sub SetObeySourceTimeStamps(ByVal bObey As Boolean) Implements IVideoSettings.SetObeySourceTimeStamps
            obeySourceTimeStamps = bObey
        End Sub

        Public Sub SetCoalesceIdenticalFrameSequences(ByVal bCoalesce As Boolean) Implements IVideoSettings.SetCoalesceIdenticalFrameSequences
            coalesceIdenticalFrames = bCoalesce
        End Sub

        Public Sub SetVideoFormat(ByVal eFormat As VideoFormat) Implements IVideoSettings.SetVideoFormat
            format = eFormat
        End Sub

        Public Sub SetFrameWidth(ByVal nWidth As Integer) Implements IVideoSettings.SetFrameWidth
            frameWidth = nWidth
        End Sub

        Public Sub SetFrameHeight(ByVal nHeight As Integer) Implements IVideoSettings.SetFrameHeight
            frameHeight = nHeight
        End Sub

        Public Sub SetDataRate(ByVal nKbps As Integer) Implements IVideoSettings.SetDataRate
            dataRate = nKbps
        End Sub

        Public Sub SetFrameRate(ByVal nNumerator As Integer, ByVal nDenominator As Integer) Implements IVideoSettings.SetFrameRate
            frameRateNumerator = nNumerator
            frameRateDenominator = nDenominator
        End Sub

        Public Sub SetPreserveAspect(ByVal eAspect As PreserveAspect) Implements IVideoSettings.SetPreserveAspect
            aspect = eAspect
        End Sub

        Public Sub SetPixelAspect(ByVal eAspect As PixelAspect) Implements IVideoSettings.SetPixelAspect
            pixels = eAspect
        End Sub

        Public Sub SetKeyFrameFreq(ByVal nFrames As Integer) Implements IVideoSettings.SetKeyFrameFreq
            keyFrameFrequency = nFrames
        End Sub

        Public Sub SetEnableTemporalCompression(ByVal bEnable As Boolean) Implements IVideoSettings.SetEnableTemporalCompression
            temporalCompression = bEnable
        End Sub

        Public Sub SetEnableFrameReordering(ByVal bEnable As Boolean) Implements IVideoSettings.SetEnableFrameReordering
            frameReordering = bEnable
        End Sub

        Public Sub SetAudioFormat(ByVal eFormat As AudioFormat) Implements IAudioSettings.SetAudioFormat
            audio = eFormat
        End Sub

        Public Sub SetSampleRate(ByVal eRate As SampleRate) Implements IAudioSettings.SetSampleRate
            audioRate = eRate
        End Sub

        Public Sub SetChannels(ByVal eChannels As AudioChannels) Implements IAudioSettings.SetChannels
            channels = eChannels
        End Sub

        Public Sub SetTruncateAudio(ByVal bTruncate As Boolean) Implements IAudioSettings.SetTruncateAudio
            truncateAudio = bTruncate
        End Sub
#End Region

#Region "IEncodeStatus"
        ''' <summary>
        ''' One pass, started at the stream time (seconds) of its first frame.
        ''' </summary>
        Public Sub GetCurrentPassInfo(ByRef pPassNumber As Integer, ByRef pStartTime As Double, ByRef pType As PassType, ByRef pFramesIn As Integer, ByRef pFramesOut As Integer) Implements IEncodeStatus.GetCurrentPassInfo
            SyncLock Me
                pPassNumber = 1
                pStartTime = startTime
                pType = PassType.OnePass
                pFramesIn = framesIn
                pFramesOut = framesOut
            End SyncLock
        End Sub

        Public Function GetInputFrameCount(ByRef pFrames As Integer) As Integer Implements IEncodeStatus.GetInputFrameCount
            pFrames = framesIn
            Return HResult.S_OK
        End Function

        Public Function GetOutputFrameCount(ByRef pFrames As Integer) As Integer Implements IEncodeStatus.GetOutputFrameCount
            pFrames = framesOut
            Return HResult.S_OK
        End Function

        Public Sub GetOutputFileSize(ByRef pBytes As Long) Implements IEncodeStatus.GetOutputFileSize
            SyncLock Me
                If output IsNot Nothing Then
                    pBytes = output.Length
                ElseIf fileName IsNot Nothing AndAlso IO.File.Exists(fileName) Then
                    pBytes = New IO.FileInfo(fileName).Length
                Else
                    pBytes = 0
                End If
            End SyncLock
        End Sub
#End Region

#Region "IRegistration"
        ''' <summary>
        ''' An ID made from this machine's name.
        ''' </summary>
        Public Sub GetMachineID(ByRef pbsMachineID As String) Implements IRegistration.GetMachineID
            Dim hash As Byte()
            Using sha As Security.Cryptography.SHA1 = Security.Cryptography.SHA1.Create()
                hash = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Environment.MachineName.ToUpperInvariant()))
            End Using
            Dim hex As String = BitConverter.ToString(hash, 0, 8).Replace("-", "")
            pbsMachineID = hex.Substring(0, 4) & "-" & hex.Substring(4, 4) & "-" & hex.Substring(8, 4) & "-" & hex.Substring(12, 4)
        End Sub

        ''' <summary>
        ''' The licence server's answer: no key is accepted (result 0).
        ''' </summary>
        Public Sub TryKey(ByVal bsKey As String, ByRef pResult As Byte) Implements IRegistration.TryKey
            pResult = 0
        End Sub

        ''' <summary>
        ''' No key has been registered: result 0.
        ''' </summary>
        Public Sub GetCurrentKey(ByRef pbsKey As String, ByRef pResult As Byte, ByRef pbsMessage As String) Implements IRegistration.GetCurrentKey
            pbsKey = ""
            pResult = 0
            pbsMessage = "No registration key has been activated on this machine."
        End Sub
#End Region
    End Class

End Namespace
