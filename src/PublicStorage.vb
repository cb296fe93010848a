''' <summary>
''' Holds the program's shared state as public module members, so the device code, the USB layer and
''' the rest of the program exchange commands, settings, sample buffers and error counts by reading
''' and writing the same fields rather than passing arguments. The constants give the reply texts
''' and the command strings sent to the device. Everything else can change at run time and starts at
''' its type's default unless it is initialised here. USBLayer uses two of these members directly:
''' it returns USBisOpen when a port is ready, and it sets USBDisconnection when the port is lost.
''' </summary>
Module PublicStorage
    ''' <summary>
    ''' Open_USB_Device returns exactly this text both when the port is already open at the
    ''' requested baud rate and after a fresh open. Every failure returns a different message, so
    ''' callers can test for success by comparing the result with this constant.
    ''' </summary>
    Public Const USBisOpen As String = "USB open."
    Public Const CarriageReturn As String = vbCr
    ''' Texts the device functions return and log.
    Public Const NoData As String = "No data"
    Public Const BadData As String = "Bad data"
    Public Const Undefined As String = "Undefined"
    Public Const ShowTxD As String = "TxD: "
    ''' <summary>
    ''' This is a variable, not a constant, so the heading text can be replaced at run time.
    ''' </summary>
    Public HeadingMsg As String = "XPVn Interface"
    Public SerialNumberSpecificPassword As String
    ''' Device commands: two letters ending in CarriageReturn.
    Public Const XPVnReadSystemInfo As String = "RI" & CarriageReturn
    Public Const XPVnReadCalInfo As String = "RC" & CarriageReturn
    Public Const XPVnReadADClock As String = "RK" & CarriageReturn
    Public Const XPVnTachoReset As String = "TR" & CarriageReturn
    Public Const XPVnBurnOutTest As String = "BT" & CarriageReturn
    Public Const XPVnBurnOutOn As String = "BO" & CarriageReturn
    Public Const XPVnIsItAwake As String = "AW" & CarriageReturn
    Public Const XPVnSampleLimit As String = "SL" & CarriageReturn
    Public Const XPVnEEPROMRead As String = "ER" & CarriageReturn
    Public Const XPVnEEPROMReading As String = "EN" & CarriageReturn
    ''' Prefix: XPVn(90) appends the value and CarriageReturn.
    Public Const XPVnSendDAdata As String = "DA="
    Public Const XPVnStartLong As String = "GL" & CarriageReturn
    Public Const XPVnStartShort As String = "GS" & CarriageReturn
    Public Const XPVnStop As String = "GX" & CarriageReturn

    Public SampleRate As Integer
    Public SampleCount As Integer
    Public samples As Integer
    Public CurIndex As Integer
    Public LastIndex As Integer
    Public StartRun As Long
    Public RelativeRun As Integer
    Public UpdateSampleRateDisplay As Boolean
    Public AlreadyStopped As Boolean
    Public Run_Flag As Boolean
    Public NoDataThisTime As Boolean
    Public StopOnBufferFull As Boolean
    Public ExpectingData As Boolean
    Public SysFail As Boolean
    Public ReadUpdate As Integer

    Public Device As Integer
    Public LastDevice As Integer
    Public DeviceBaudRate As Integer
    Public StartingBaudRate As Integer
    Public RestartCounter As Integer
    Public InitialisationTryCounter As Integer
    Public Read_Function As Integer
    Public ReadSystemInformation As String
    Public StartCommand As String
    Public StopCommand As String
    Public WasConnected As Boolean
    ''' <summary>
    ''' USBLayer sets this to True when a read, purge or DTR change throws, when a write throws
    ''' anything other than a timeout, or when the open port drops out of the port list. USBLayer
    ''' never sets it back to False.
    ''' </summary>
    Public USBDisconnection As Boolean
    Public XPV6Found As Boolean
    Public XPVnFound As Boolean
    Public PreProg As Boolean
    Public XPVnNotConfigured As Boolean
    Public IllegalWrite As Boolean
    Public DeviceFound As Boolean
    Public ExecutingInitialisation As Boolean
    Public ReadUpdatedSerialNumber As Boolean
    Public NewSystemInformation As Boolean
    Public NewADSettings As Boolean
    Public NewTxData As Boolean
    Public GotXPVnSystemInfo As Boolean
    Public GotXPV7CalInfo As Boolean
    Public Read_PCB_Info As Boolean
    Public Info_flag As Boolean
    Public Calibration_flag As Boolean
    Public AutoCheckOfXPV7 As Boolean
    Public UpdateADCLock As Boolean
    Public ModelNumberFlag As Boolean
    Public OptionBugFlag As Boolean
    Public SkipBadData As Boolean
    Public RESOURCETABLELOADED As Boolean
    Public UsbWriteFlag As Boolean
    Public UsbWrittenFlag As Boolean
    Public LoggingFlag As Boolean
    Public LoggingPackets As Boolean
    Public LogString As String

    Public SerialNumber As String
    Public DefaultSerialNumber As String
    Public LastSerialNumber As String
    Public NewSerialNumber As String
    Public VersionNumber As String
    Public ModelNumber As String
    Public ManufacturerName As String
    Public Copyright As String
    Public Calibration_Date As String
    Public Calibration_Status As String
    Public SystemInformationString As String
    Public ADSettingsString As String
    Public TxDataString As String
    Public InfoStatus As String
    ''' <summary>
    ''' This starts as the empty string, unlike most String fields here, which start as Nothing.
    ''' String members can therefore be called on it before its first assignment.
    ''' </summary>
    Public PCB_Options As String = ""
    Public ADClock As String
    Public Data_Write_Count_XPV7 As Integer
    Public OPMode_in_XPV7 As Integer
    Public DAMode_in_XPV7 As Integer
    Public ExtMode_in_XPV7 As Integer
    Public Sys_fault_in_XPV7 As Integer

    ''' <summary>
    ''' VB array declarations give the upper bound, not the length. Model(5) has six elements,
    ''' indices 0 to 5, and EEDATA(4095) below holds 4096 bytes.
    ''' </summary>
    Public Model(5) As String
    Public Manuf(5) As String
    Public ProductName(17) As String
    Public OptionList(31) As Boolean
    Public SystemInfoString(7) As String
    Public XPV6IdBytes(16) As Byte
    Public EEDATA(4095) As Byte
    Public EEBLOCK As Integer
    Public GainString(8) As String
    Public SampleRateXPV7String(11) As String
    Public OffsetXPV7String(16) As String
    Public SampleRateXPV8String(11) As String
    Public OffsetXPV8String(16) As String
    Public Atod_Offset(5) As Short
    Public Atod_Gain(5) As Short
    Public Atod_Sample_Rate(5) As Integer
    Public Atod_Average(5) As Short

    Public FORCECHANNELS As Integer
    Public DISPLACEMENTCHANNELS As Integer
    Public DTOACHANNELS As Integer
    Public HEARTRATEAVAILABLE As Integer
    Public SWITCHINPUTSAVAILABLE As Integer
    Public TACHOMETERAVAILABLE As Integer
    Public TIMERAVAILABLE As Integer
    Public BUZZERAVAILABLE As Integer
    Public ACCELEROMETERCHANNELS As Integer

    Public XPV6ADChannelFlags As Integer
    Public XPV6BlockLength As Integer
    Public XPVnBlockLength As Integer
    Public XPV6SampleRate As Integer
    Public XPV6LastBuzzerState As Boolean
    Public DtoAValue As Single
    Public LastDtoAValue As Single

    ''' <summary>
    ''' This is initialised to the empty string, so its length can be read or text appended before
    ''' the first read. TempReadBlock and NewBlock start as Nothing.
    ''' </summary>
    Public ReadBlock As String = ""
    Public TempReadBlock As String
    Public NewBlock As String
    Public NewBufferLength As Integer
    Public OldBufferLength As Integer
    Public RxData As String
    ''' <summary>
    ''' Each of the eight channel buffers and Tachosample has samplemax + 1 elements, indices 0 to
    ''' samplemax, so all nine arrays share the same bounds.
    ''' </summary>
    Public Channel1(samplemax) As UInteger
    Public Channel2(samplemax) As UInteger
    Public Channel3(samplemax) As UInteger
    Public Channel4(samplemax) As UInteger
    Public Channel5(samplemax) As UInteger
    Public Channel6(samplemax) As UInteger
    Public Channel7(samplemax) As UInteger
    Public Channel8(samplemax) As UInteger
    Public Tachosample(samplemax) As UInteger
    Public SavedCh1 As UInteger
    Public SavedCh2 As UInteger
    Public SavedCh3 As UInteger
    Public SavedCh4 As UInteger
    Public SavedCh5 As UInteger
    Public SavedCh6 As UInteger
    Public Checksum As UShort
    Public Rxchks As UInteger
    Public HeartCodeTemp As UShort
    Public HeartCodeData As UShort
    Public XPVStatus As UInteger
    Public BadWord As Integer
    Public BadChar As String

    ''' <summary>
    ''' BadIndex starts at 1, not 0. The twelve-element arrays below accept indices 0 to 11.
    ''' </summary>
    Public BadIndex As Integer = 1
    ''' <summary>
    ''' BadSample through BadCharArray all have the upper bound 11, so one index can address the
    ''' matching entry in each of the six arrays.
    ''' </summary>
    Public BadSample(11) As Integer
    Public BadPackets(11) As Integer
    Public RecvdChecksum(11) As UInteger
    Public CalcdChecksum(11) As UShort
    Public PacketData(11) As String
    Public BadWordNumber(11) As Integer
    Public BadCharArray(11) As String
    Public UnknownErrors As Integer
    Public BadPacketCount As Integer
    Public BadChecksumCount As Integer
    Public TotalBadPacketCount As Integer
    Public TotalBadChecksumCount As Integer
    Public MaximumBadPacketCount As Integer
    Public MaximumBadChecksumCount As Integer
    Public AutoStopOnBadPackets As Boolean
    Public AutoStopOnBadChecksums As Boolean
    Public ReplaceSampleOnBadPackets As Boolean
    Public ReplaceSampleOnBadChecksums As Boolean
End Module
