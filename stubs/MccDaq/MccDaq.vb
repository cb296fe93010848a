' Stand-in for Measurement Computing's Universal Library for .NET (MccDaq), which drives a USB data-acquisition
' board. No board can be attached here: board 0 exists only when the environment variable MCCDAQ_BOARD names one
' with its serial number ("USB-1808X:01A2B3C4"). Its background scans then run on the clock and deliver 0.0 V
' samples (there is no signal without a device).
Imports System.Collections.Generic
Imports System.Diagnostics

Namespace MccDaq

    Public Enum Range
        Bip10Volts = 1
        Uni5Volts = 102
    End Enum

    <Flags>
    Public Enum ScanOptions
        Background = &H1
        Continuous = &H2
        ScaleData = &H200000
    End Enum

    Public Enum FunctionType
        AiFunction = 1
    End Enum

    Public Enum AInputMode
        Differential = 0
        SingleEnded = 1
    End Enum

    Public Class ErrorInfo
        Public Enum ErrorCode
            NoErrors = 0
            BadBoard = 1
            BadAdChan = 2
            BadRate = 3
            BadCount = 4
            BadMemHandle = 5
            BadArgument = 6
        End Enum

        Public ReadOnly Property Value As ErrorCode
        Public ReadOnly Property Message As String

        Public Sub New(value As ErrorCode)
            Me.Value = value
            Select Case value
                Case ErrorCode.NoErrors : Message = "No error has occurred."
                Case ErrorCode.BadBoard : Message = "Invalid board number or no board installed."
                Case ErrorCode.BadAdChan : Message = "Invalid A/D channel number."
                Case ErrorCode.BadRate : Message = "Invalid sample rate."
                Case ErrorCode.BadCount : Message = "Invalid count: too small, too large or not a multiple of the channel count."
                Case ErrorCode.BadMemHandle : Message = "Invalid memory handle."
                Case Else : Message = "Invalid argument."
            End Select
        End Sub
    End Class

    Public Class BoardConfig
        Private ReadOnly board As MccBoard

        Friend Sub New(board As MccBoard)
            Me.board = board
        End Sub

        Public Function GetDeviceSerialNum(ByRef serial As String) As ErrorInfo
            If board.BoardName = "" Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadBoard)
            serial = board.Serial
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        Public Function GetNumAdChans(ByRef n As Integer) As ErrorInfo
            If board.BoardName = "" Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadBoard)
            n = board.NumAdChans
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        ''' <summary>0 = differential (USB-1808 types), 1 = single-ended (USB-231/234).</summary>
        Public Function GetAIMode(ByRef mode As Integer) As ErrorInfo
            If board.BoardName = "" Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadBoard)
            mode = If(board.BoardName.StartsWith("USB-1808"), AInputMode.Differential, AInputMode.SingleEnded)
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        Public Function SetDacRange(chan As Integer, range As Range) As ErrorInfo
            ' Sets nothing: only the channel is checked, against the eight A/D channels of
            ' NumAdChans; the library sets the D/A output range.
            Return board.CheckChannels(chan, chan)
        End Function
    End Class

    Public Class MccBoard
        ' A running or finished background scan of one board number.
        Private Class Scan
            Public Clock As Stopwatch
            Public PointsPerSecond As Double
            Public NumPoints As Integer
            Public Continuous As Boolean
            Public Channels As Integer
        End Class

        Private Shared ReadOnly scans As New Dictionary(Of Integer, Scan)
        Private ReadOnly boardNum As Integer

        Public Sub New()
            Me.New(0)
        End Sub

        Public Sub New(boardNum As Integer)
            Me.boardNum = boardNum
            BoardConfig = New BoardConfig(Me)
            Dim named = Environment.GetEnvironmentVariable("MCCDAQ_BOARD")
            If boardNum = 0 AndAlso Not String.IsNullOrEmpty(named) Then
                Dim parts = named.Split(":"c)
                BoardName = parts(0).Trim()
                Serial = If(parts.Length > 1, parts(1).Trim(), "")
            End If
        End Sub

        Public ReadOnly Property BoardName As String = ""
        Public ReadOnly Property BoardConfig As BoardConfig
        Friend ReadOnly Property Serial As String = ""

        Friend ReadOnly Property NumAdChans As Integer
            Get
                ' Always 8 here for any named board; the library reports the channel count of the
                ' installed board.
                Return 8
            End Get
        End Property

        Friend Function CheckChannels(lowChan As Integer, highChan As Integer) As ErrorInfo
            If BoardName = "" Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadBoard)
            If lowChan < 0 OrElse highChan < lowChan OrElse highChan >= NumAdChans Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadAdChan)
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        Public Function AChanInputMode(chan As Integer, mode As AInputMode) As ErrorInfo
            ' Only checks the channel; the library also switches that channel's input mode.
            Return CheckChannels(chan, chan)
        End Function

        ''' <summary>Scans lowChan..highChan at rate samples per second per channel into the buffer memHandle.
        ''' With Background the call returns at once and GetStatus follows the scan; with Continuous it wraps
        ''' round the numPoints of the buffer until StopBackground.</summary>
        Public Function AInScan(lowChan As Integer, highChan As Integer, numPoints As Integer, ByRef rate As Integer,
                                range As Range, memHandle As IntPtr, options As ScanOptions) As ErrorInfo
            Dim check = CheckChannels(lowChan, highChan)
            If check.Value <> ErrorInfo.ErrorCode.NoErrors Then Return check
            Dim channels = highChan - lowChan + 1
            ' rate comes back unchanged, while the library writes back the rate the board actually
            ' runs at.
            If rate <= 0 Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadRate)
            If numPoints <= 0 OrElse numPoints Mod channels <> 0 Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadCount)
            ' range and ScaleData are ignored here: samples are always Doubles of 0.0 V in a
            ' buffer from ScaledWinBufAllocEx.
            Dim buffer = MccService.Buffer(memHandle)
            If buffer Is Nothing Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadMemHandle)
            If buffer.Length < numPoints Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadCount)
            Array.Clear(buffer, 0, numPoints) ' every sample is 0.0 V
            Dim s As New Scan With {.Clock = Stopwatch.StartNew(), .PointsPerSecond = CDbl(rate) * channels,
                .NumPoints = numPoints, .Continuous = (options And ScanOptions.Continuous) <> 0, .Channels = channels}
            If (options And ScanOptions.Background) = 0 Then
                Threading.Thread.Sleep(CInt(1000.0 * numPoints / s.PointsPerSecond))
                Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
            End If
            SyncLock scans
                scans(boardNum) = s
            End SyncLock
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        ''' <summary>status 1 while a background scan runs, else 0; curCount = points acquired so far;
        ''' curIndex = buffer index of the first point of the last complete channel scan (-1 before the first).</summary>
        Public Function GetStatus(ByRef status As Short, ByRef curCount As Integer, ByRef curIndex As Integer,
                                  func As FunctionType) As ErrorInfo
            If BoardName = "" Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadBoard)
            Dim s As Scan = Nothing
            SyncLock scans
                scans.TryGetValue(boardNum, s)
            End SyncLock
            status = 0 : curCount = 0 : curIndex = -1
            If s Is Nothing Then Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
            Dim count = CLng(Math.Floor(s.Clock.Elapsed.TotalSeconds * s.PointsPerSecond / s.Channels)) * s.Channels
            If Not s.Continuous AndAlso count >= s.NumPoints Then count = s.NumPoints : s.Clock.Stop()
            status = If(s.Clock.IsRunning, 1S, 0S)
            curCount = CInt(Math.Min(count, Integer.MaxValue))
            If count > 0 Then curIndex = CInt((count - s.Channels) Mod s.NumPoints)
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        Public Function StopBackground(func As FunctionType) As ErrorInfo
            If BoardName = "" Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadBoard)
            SyncLock scans
                Dim s As Scan = Nothing
                If scans.TryGetValue(boardNum, s) Then s.Clock.Stop()
            End SyncLock
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function
    End Class

    Public Class MccService
        Private Shared ReadOnly buffers As New Dictionary(Of IntPtr, Double())
        Private Shared lastHandle As Long = &H10000

        Friend Shared Function Buffer(handle As IntPtr) As Double()
            SyncLock buffers
                Dim b As Double() = Nothing
                buffers.TryGetValue(handle, b)
                Return b
            End SyncLock
        End Function

        ''' <summary>A buffer of numPoints scaled (Double) samples; IntPtr.Zero when numPoints is not positive.</summary>
        Public Shared Function ScaledWinBufAllocEx(numPoints As Integer) As IntPtr
            If numPoints <= 0 Then Return IntPtr.Zero
            SyncLock buffers
                lastHandle += 1
                ' The handle is only a key into buffers, not a memory address, so unlike the
                ' library's buffers it cannot be read with Marshal; ScaledWinBufToArray is the
                ' only way to the data.
                Dim handle As New IntPtr(lastHandle)
                buffers(handle) = New Double(numPoints - 1) {}
                Return handle
            End SyncLock
        End Function

        Public Shared Function WinBufFreeEx(handle As IntPtr) As ErrorInfo
            SyncLock buffers
                If Not buffers.Remove(handle) Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadMemHandle)
            End SyncLock
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function

        Public Shared Function ScaledWinBufToArray(handle As IntPtr, data As Double(), firstPoint As Integer,
                                                   count As Integer) As ErrorInfo
            Dim b = Buffer(handle)
            If b Is Nothing Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadMemHandle)
            If data Is Nothing OrElse firstPoint < 0 OrElse count < 0 OrElse firstPoint + count > b.Length OrElse
                    count > data.Length Then Return New ErrorInfo(ErrorInfo.ErrorCode.BadArgument)
            Array.Copy(b, firstPoint, data, 0, count)
            Return New ErrorInfo(ErrorInfo.ErrorCode.NoErrors)
        End Function
    End Class

End Namespace
