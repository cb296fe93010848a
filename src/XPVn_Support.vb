Public Class XPVn_Support
    Private USBReadStatus As Integer
    Private USBReadFailCount As Integer

    'This function returns the ADC sampling rate.
    Public Function GetADSamplingRate() As Integer
        ' The result is -1 when the device is neither an XPV6 nor a pre-programmed XPV7 or XPV8.
        ' For the XPV7 and XPV8, option 14 gives 1000 whether or not option 12 is set, option 12
        ' alone gives 600, and neither gives 200.
        GetADSamplingRate = -1
        'Check if the device is an XPV7 or XPV8.
        If IsDeviceAnXPV7() Or IsDeviceAnXPV8() Then
            'If the device is an XPV7 or XPVn then check the option list
            'and return the correct ADC sampling rate.
            If Not OptionList(12) And Not OptionList(14) Then
                GetADSamplingRate = 200
            Else
                If OptionList(12) And Not OptionList(14) Then
                    GetADSamplingRate = 600
                Else
                    If OptionList(14) Then
                        GetADSamplingRate = 1000
                    End If
                End If
            End If
            ' Returning here keeps a pre-programmed device from ever reaching the XPV6 branch
            ' below.
            Exit Function
        End If
        'Check if the device is an XPV6.
        If IsDeviceAnXPV6() Then
            GetADSamplingRate = XPV6SampleRate
        End If
    End Function

    'This function sets the A/D sampling rate for an XPV6 device.
    Public Function SetADSamplingRate(ByVal Samples As Integer) As Boolean
        ' Byte 204 is &HCC, the same command SetSamplePeriod sends, and its value is 1000 \
        ' Samples clamped to 2..255. For example 250 sends 4, 1000 gives 1 and sends 2, 3 gives
        ' 333 and sends 255, a negative value sends 2, and 0 sends a null byte. The bytes go
        ' straight to USB_write, so unlike SetSamplePeriod they are sent even while Run_Flag is
        ' set.
        SetADSamplingRate = True

        'Check if the resource is available.
        If GetResource(DISPLACEMENTCHANNELS) < 1 Then SetADSamplingRate = False

        'Check if we currently have a XPV6 connected.
        If Not IsXPV6Function() Then SetADSamplingRate = False

        'If the connection fails then return "False".
        If Not SetADSamplingRate Then Exit Function

        'If the number of samples requested was zero...
        If Samples = 0 Then
            'Send 204 and 0 to the device.
            USB_write(Chr(XPadfreq) & vbNullChar)
        Else
            'Set the local variable to 1000 divided by the number of samples.
            Dim LocalByte As Integer = 1000 \ Samples
            'If the number of samples is less than 2 then change it to 2.
            If LocalByte < 2 Then LocalByte = 2
            'If the number of samples is greater than 255 then change it to 255.
            If LocalByte > 255 Then LocalByte = 255
            'Send 204 and the correct sample rate to the device.
            USB_write(Chr(XPadfreq) & Chr(LocalByte))
        End If
        'Set the ADC sample rate independently of the device to 500/S.
        'This is all that this function can do for the XPV6.
        XPV6SampleRate = 500
    End Function

    'This function enables and disables the A/D channels that can be used in
    'devices from the XPV7 onwards.
    Public Function SetADChannelFlags(ByVal EnableFlags As Integer) As Integer
        'Trim any extra bits from this status.
        EnableFlags = EnableFlags And &HF
        ' &HF0 is the failure value. A successful result is masked to 0..&HF, so the two can never
        ' be confused.
        SetADChannelFlags = &HF0

        'Check that an XPV6 is the connected device.
        If Not IsXPV6Function() Then Exit Function

        'Return the new XPV6 channel status.
        SetADChannelFlags = EnableFlags
        XPV6ADChannelFlags = EnableFlags
    End Function

    'This function returns the state of the XPV6 buzzer.
    Public Function GetBuzzerState() As Boolean
        ' This returns the state last set by SetBuzzerState or SetBuzzerOnAutoOff. It is not a
        ' reading taken from the device.
        GetBuzzerState = XPV6LastBuzzerState
    End Function

    'This function sets the buzzer to on or off for XPVn devices since the XPV6.
    Public Function SetBuzzerState(ByVal State As Boolean) As Boolean
        SetBuzzerState = True

        'Check if the resource is available.
        If GetResource(7) < 1 Then SetBuzzerState = False

        'Check if we currently have an XPV6 connected.
        If Not IsXPV6Function() Then SetBuzzerState = False

        'If the connection fails then return "False".
        If Not SetBuzzerState Then Exit Function

        'If the state is set to true then turn on the buzzer.
        If State Then
            ' &HC4 and &HC5 carry no data byte, so the 0 is not sent. XPVn passes them to the XPV6
            ' only while no test is running.
            XPVn(&HC4, 0)
        Else
            'Otherwise, turn it off.
            XPVn(&HC5, 0)
        End If
        'Set the XPV6 buzzer state variable to eqaul the state received by this function.
        XPV6LastBuzzerState = State
    End Function

    'This function turns the buzzer on and lets the device turn it off automatically.
    Public Function SetBuzzerOnAutoOff() As Boolean
        SetBuzzerOnAutoOff = True

        'Check if the resource is available.
        If GetResource(7) < 1 Then SetBuzzerOnAutoOff = False

        'Check if we currently have an XPV6 connected.
        If Not IsXPV6Function() Then SetBuzzerOnAutoOff = False

        'If the connection fails then return "False".
        If Not SetBuzzerOnAutoOff Then Exit Function

        XPVn(XPBuzzer, 0)
        ' The device ends this beep by itself, so the stored state is set to off straight away.
        XPV6LastBuzzerState = False
    End Function

    'This function set the buzzer duration to the amount given in the parameter
    'with a minimum of 0.1s.
    Public Function SetBuzzerDuration(ByVal Duration As Single) As Boolean
        'Check for the minimum and maximum square wave lengths.
        If Duration < 0.1 Then Duration = 0.1
        ' The duration is clamped before scaling so the scaled value always fits one data byte.
        If Duration > 25.5 Then Duration = 25.5
        SetBuzzerDuration = True

        'Check if the resource is available.
        If GetResource(7) < 1 Then SetBuzzerDuration = False

        'Check if we currently have an XPV6 connected.
        If Not IsXPV6Function() Then SetBuzzerDuration = False

        'If the connection fails then return "False".
        If Not SetBuzzerDuration Then Exit Function

        ' The wire value is in tenths of a second, so 0.1 s sends 1 and 25.5 s sends 255, the most
        ' one byte holds. CInt rounds halves to even, so 1.25 s gives 12.5 and sends 12.
        XPVn(&HC3, CInt(Duration * 10))
    End Function

    'This subroutine clears the selection of any unavailable features.
    Public Sub InitialiseDefaultData()
        ' Options 1 to 31 are cleared, and entry 0 is not touched.
        For nextIndex As Integer = 1 To 31
            OptionList(nextIndex) = False
        Next
        OptionList(16) = False

        'Create a blank product name list.
        'Code 0 indicates a withdrawn product.
        ProductName(1) = "Custom Selection"
        ' These names read Model(1), so Model must be filled before this runs.
        ProductName(2) = Model(1) + ", 500Hz"
        ProductName(3) = Model(1) + "  KMS, 500Hz"
        ProductName(4) = Model(1) + "  BMS, 500Hz"
        ' The text before the comma is the short name that GetShortDeviceName returns.
        ' GetDeviceName joins both halves with a space and keeps the leading space after the
        ' comma.
        ProductName(5) = "Force 2, 200Hz"
        ProductName(6) = "Force 3, 200Hz"
        ProductName(7) = "Curve 3, 200Hz"
        ProductName(8) = "400S, 200Hz"
        ProductName(9) = "400S, 600Hz"
        ProductName(10) = "400S+, 1000Hz"
        ProductName(11) = "Force 2, 1000Hz"
        ProductName(12) = "Force 3, 1000Hz"
        ProductName(13) = "Curve 3, 1000Hz"

        'Create a blank gain table.
        GainString(0) = "UNDEF"
        ' Entry 0 is the fallback the lookup functions return for an index above the table. The
        ' Test functions search from index 1, so "UNDEF" never validates.
        GainString(1) = "1"
        GainString(2) = "2"
        GainString(3) = "4"
        GainString(4) = "8"
        GainString(5) = "16"
        GainString(6) = "32"
        GainString(7) = "64"
        GainString(8) = "128"

        'Create a blank sample rate table.
        SampleRateXPV7String(0) = "UNDEF"
        ' Device replies are matched as exact text, so "60" validates but "060" does not.
        SampleRateXPV7String(1) = "50"
        SampleRateXPV7String(2) = "60"
        SampleRateXPV7String(3) = "100"
        SampleRateXPV7String(4) = "120"
        SampleRateXPV7String(5) = "200"
        SampleRateXPV7String(6) = "240"
        SampleRateXPV7String(7) = "300"
        SampleRateXPV7String(8) = "400"
        SampleRateXPV7String(9) = "480"
        SampleRateXPV7String(10) = "600"
        SampleRateXPV7String(11) = "1200"

        'Create a blank XPV7 offset table.
        OffsetXPV7String(0) = "UNDEF"
        OffsetXPV7String(1) = "-58"
        OffsetXPV7String(2) = "-50"
        OffsetXPV7String(3) = "-42"
        OffsetXPV7String(4) = "-33"
        OffsetXPV7String(5) = "-25"
        OffsetXPV7String(6) = "-17"
        OffsetXPV7String(7) = "-8"
        OffsetXPV7String(8) = "-1"
        OffsetXPV7String(9) = "0"
        OffsetXPV7String(10) = "8"
        OffsetXPV7String(11) = "17"
        OffsetXPV7String(12) = "25"
        OffsetXPV7String(13) = "33"
        OffsetXPV7String(14) = "42"
        OffsetXPV7String(15) = "50"
        OffsetXPV7String(16) = "58"

        'Create a blank XPV8 sample rate table.
        SampleRateXPV8String(0) = "UNDEF"

        'Create a blank XPV8 offset table.
        OffsetXPV8String(0) = "UNDEF"
    End Sub

    'This function returns the state of the status variable, XPV6Found.
    Public Function IsDeviceAnXPV6() As Boolean
        IsDeviceAnXPV6 = XPV6Found
    End Function

    'This function returns the state of the status variable, PreProg.
    Public Function IsDeviceAnXPV78() As Boolean
        IsDeviceAnXPV78 = PreProg
    End Function

    'This function returns the state of the status variable, PreProg, if the device is not a 400S Plus.
    Public Function IsDeviceAnXPV7() As Boolean
        ' Option 15 splits pre-programmed devices into XPV8 (set) and XPV7 (clear), so
        ' IsDeviceAnXPV7 and IsDeviceAnXPV8 are never both True.
        IsDeviceAnXPV7 = False

        'Check that the device is not a 400S Plus.
        If PreProg And Not OptionList(15) Then IsDeviceAnXPV7 = True
    End Function

    'This function returns the state of the status variable, PreProg, if the device is a 400S Plus.
    Public Function IsDeviceAnXPV8() As Boolean
        IsDeviceAnXPV8 = False

        'Check that the device is a 400S Plus.
        If PreProg And OptionList(15) Then IsDeviceAnXPV8 = True
    End Function

    'This function checks if the device is any of the known ones.
    Public Function IsAnyKnownDeviceConnected() As Boolean
        IsAnyKnownDeviceConnected = IsDeviceAnXPV6() Or IsDeviceAnXPV7() Or IsDeviceAnXPV8()
    End Function

    'This function checks if an XPV6 is connected.
    Public Function IsXPV6Function() As Boolean
        ' Each check calls Open_USB_Device, so a call also opens the port at DeviceBaudRate. The
        ' check fails when the returned text differs from USBisOpen.
        IsXPV6Function = True

        'Check if the device is not the XPV6.
        If Not IsDeviceAnXPV6() Then
            IsXPV6Function = False
        Else
            'Check if the USB device is open.
            If Not USBisOpen = Open_USB_Device(DeviceBaudRate) Then
                IsXPV6Function = False
            End If
        End If
    End Function

    'This function checks if an XPV7 or XPV8 is connected.
    Public Function IsXPV78Function() As Boolean
        ' This opens the port at DeviceBaudRate the same way IsXPV6Function does.
        IsXPV78Function = True

        'Check if the device is neither an XPV7 nor an XPV8.
        If Not IsDeviceAnXPV7() And Not IsDeviceAnXPV8() Then
            IsXPV78Function = False
        Else
            'Check if the USB device is open.
            If Not USBisOpen = Open_USB_Device(DeviceBaudRate) Then
                IsXPV78Function = False
            End If
        End If
    End Function

    'This function configures the commands to start and stop data flow for the XPV6.
    Public Function DeviceToStartStop(ByVal Dcode As Integer) As Boolean
        DeviceToStartStop = False

        ' Codes below 2 are not connected models, so no start or stop command is set.
        If Dcode < 2 Then Exit Function
        DeviceToStartStop = True

        'Update the option list if the device is an XPV6+1-3
        If Dcode >= 2 And Dcode <= 4 Then UpdateOptionList()

        'If we have an XPV6 then use the XPV6 start and stop
        'commands and set the XPV6 block length to 8.
        If OptionList(4) Then
            ' Eight characters hold four two-byte channels, the length ProcessXPV6PlusPacket
            ' checks against.
            XPV6BlockLength = 8

            'Chr(205) sets the XPV6 auto detect and auto start to enabled.
            'We must disable both if we want to achieve an identical behaviour to the others.
            StartCommand = Chr(XPadcontrol) & Chr(15)
            StopCommand = Chr(XPadcontrol) & vbNullChar
            DeviceToStartStop = True
        Else
            'If we have an XPV7 without switch inputs then we
            'the long start and stop commands. If we have an XPV7
            'with switch inputs then we use the short start and stop
            'commands to include the ability to read the switch state.
            If Not OptionList(7) Then
                StartCommand = XPVnStartLong
                StopCommand = XPVnStop
                DeviceToStartStop = True
            Else
                StartCommand = XPVnStartShort
                StopCommand = XPVnStop
                DeviceToStartStop = True
            End If
        End If
    End Function

    'This function sets and returns the start and stop commands for the
    'XPV6-3 when used in conjunction with the BMS.
    Public Function OnStartDataFlow(ByVal Flag As Boolean) As Boolean
        'If the device is not the XPV6 then there is no knock on effect to the start command.
        OnStartDataFlow = IsDeviceAnXPV6()

        If OnStartDataFlow Then
            If Flag Then StopCommand = Chr(200)

            If Not Flag Then StopCommand = Chr(201)
            StartCommand = Chr(200)
        End If
        Return OnStartDataFlow
    End Function

    'This function sets the stop command for the XPV6-3 when used in conjunction with the BMS.
    Public Function OnStopDataFlow(ByVal Flag As Boolean) As Boolean
        'If the device is not the XPV6 then there is no knock on effect to the stop command.
        OnStopDataFlow = IsDeviceAnXPV6()

        If OnStopDataFlow Then
            'Chr(192) turns off the buzzer unless the XPV6 buzzer is
            'used to indicate when the CrDA force has stepped.
            If Flag Then StopCommand = Chr(&HC0)

            If Not Flag Then StopCommand = Chr(202)
        End If
    End Function

    'This function starts sending data to the current device.
    Public Function StartDataFlow() As String
        'Set the default settings.
        StartDataFlow = ""

        'If we have any device connected then start the data transfer.
        If IsAnyKnownDeviceConnected() Then
            ' Streaming starts only when Open_USB_Device returns exactly "USB open.". Any other
            ' text is returned to the caller unchanged.
            StartDataFlow = Open_USB_Device(DeviceBaudRate)

            'If we have successfully connected then start sending data from the device.
            If StartDataFlow = USBisOpen Then

                'When first connecting, purge the USB buffer and the read buffer.
                Purge(2)

                'If we have an XPV6 connected then set the sample rate independent of
                'the data rate.  All other API sampling rates turn out to be 1000/S.
                If Device >= 2 And Device <= 4 Then SetADSamplingRate(1000)

                'Indicate that we have started writing data to the device.
                UsbWriteFlag = True
                'Clear the current string being used to record the data sent from the device.
                RxData = ""

                'Send the start command to the device.
                Call USB_write(StartCommand)

                'Initialise the USB failure counter to three.  This is the maximum number
                'of attempts we will make before we give up on the connection and inform
                'the user that we can no longer connect to the device.
                USBReadFailCount = 3

                ' The start command is written only after both buffers and RxData are cleared, so
                ' no earlier bytes can be parsed as the first packet. Reads then run from this
                ' timer until StopDataFlow or Disconnected turns it off.
                MainForm.USB_Read_Period.Enabled = True
                'Set "No Data" to False.
                NoDataThisTime = False
                'Indicate that we have started running a test.
                Run_Flag = True
            End If
        End If
    End Function

    'This function stops sending data to the current device.
    Public Function StopDataFlow() As String
        'Set the default settings.
        StopDataFlow = ""

        'If we have any device connected then stop the data transfer.
        If IsAnyKnownDeviceConnected() Then
            'Indicate that we have stopped writing data to the device.
            UsbWriteFlag = True
            'Send the stop command to the device.
            USB_write(StopCommand)
        End If

        ' The timer and Run_Flag are cleared even when no device is known, so a stop always ends
        ' streaming on this side.
        MainForm.USB_Read_Period.Enabled = False
        'Indicate that we have stopped running a test.
        Run_Flag = False
    End Function

    'This function restarts sending data to the current device if data is lost.
    Public Sub RecoverFromDataLoss()
        'Purge the USB buffer.
        Purge(0)

        'Indicate that we have stopped writing data to the device.
        UsbWriteFlag = True
        'Send the stop command to the device.
        USB_write(StopCommand)

        'Purge the read buffer.
        Purge(1)

        'Indicate that we have started writing data to the device.
        UsbWriteFlag = True
        'Clear the current string being used to record the data sent from the device.
        RxData = ""

        'Send the start command to the device.
        Call USB_write(StartCommand)

        'Set "No Data" to False.
        NoDataThisTime = False
    End Sub

    'This function reads from the USB port and copies what it
    'reads to the specified read buffer.
    Public Function ReadToBuffer(ByVal EnableNoDataTest As Boolean) As Integer
        'Read the information from the device.
        NewBlock = USB_read(USBReadStatus)

        ' Both lengths are taken before the append, so OldBufferLength is the buffer size before
        ' this read.
        NewBufferLength = NewBlock.Length
        OldBufferLength = ReadBlock.Length
        'Indicate if there was either a failure during the read or the device was disconnected.
        ReadToBuffer = USBReadStatus

        'Check if we want to enable the "No Data Test".
        If EnableNoDataTest Then
            'Set the "No Data Test" to True.
            NoDataThisTime = True
        Else
            'Prevent the next event resulting in the USB device indicating that the XPV7 has stopped.
            NoDataThisTime = False
        End If

        'If nothing has been received from the device then set "No Data Test" and exit the sub.
        'Set "No Data Flag" to false if we have successfully read from the device.
        NoDataThisTime = True
        ' Any data received overrides a failed status: the result becomes 0 and NoDataThisTime
        ' False. With no data the USB status is returned and NoDataThisTime is True.
        If NewBufferLength > 0 Then
            'Combine the data and the read buffer into one string.
            ReadToBuffer = 0
            ReadBlock = ReadBlock & NewBlock
            'Prevent the next event resulting in the USB device indicating that the XPV7 has stopped.
            NoDataThisTime = False
        End If
    End Function

    'This subroutine purges the buffers specified by the parameter.
    Public Sub Purge(ByVal PurgeType As Integer)
        ' Every purge type, including 5 and numbers with no case, first zeroes the bad packet and
        ' bad checksum counters.
        BadPacketCount = 0
        BadChecksumCount = 0
        TotalBadPacketCount = 0
        TotalBadChecksumCount = 0

        Select Case PurgeType
            'Purge the USB FIFOs.
            Case 0
                USB_Purge()

                'Purge the read buffer.
            Case 1
                ReadBlock = ""

                'Purge both the USB FIFOs and the read buffer.
            Case 2
                USB_Purge()
                ReadBlock = ""

                'Clear all data in the device buffer.
            Case 3
                ' Indexes 1 to 64000 are cleared, and index 0 is left as it is.
                For nextIndex As Integer = 1 To samplemax
                    ClearCurrentSample(nextIndex)
                Next

                'Purge both the USB FIFOs and the read buffer.
                'Clear all data in the device buffer.
            Case 4
                USB_Purge()
                ReadBlock = ""
                For nextIndex As Integer = 1 To samplemax
                    ClearCurrentSample(nextIndex)
                Next

                'Clear all packet failure history.
            Case 5
                For nextIndex As Integer = 1 To 11
                    BadSample(nextIndex) = 0
                    BadPackets(nextIndex) = 0
                    RecvdChecksum(nextIndex) = 0
                    CalcdChecksum(nextIndex) = 0
                    PacketData(nextIndex) = ""
                Next
                ' BadIndex restarts at slot 1, so the ring fills again from the start.
                BadIndex = 1
                UnknownErrors = 0
        End Select
    End Sub

    'This function returns the current data rate that the device has been told to
    'communicate at.
    Public Function GetBaudRate() As String
        GetBaudRate = ""
        'If we are unable to open the device then set the
        'rate to zero.
        If Device = -5 Then
            ' Device -5 means no device and is shown as Undefined through rate 0.
            GetBaudRate = USBBitRateString(0)
        Else
            'Get the data rate for the device.
            GetBaudRate = USBBitRateString(DeviceBaudRate)
        End If
    End Function

    'This function returns the state of the brake from the X-Plate Tiger and BMS devices.
    Public Function GetBrakeStatus() As Integer
        ' The result is -3 when resource 2 reports 0 and -2 until a status word with the &H5000
        ' marker arrives. After that it is 1 for on and 0 for off, and an XPV6 always gives 1.
        GetBrakeStatus = -3     'Return the default value.

        'If the resource is not available then return with a failure status.
        If GetResource(2) = 0 Then Exit Function
        GetBrakeStatus = -2     'Return the default failure status.
        If (HeartCodeData And &H5000US) = &H5000US Then
            GetBrakeStatus = 1      'Return the default value.

            'If the device is an XPV6 Then the switch is always off.
            If IsDeviceAnXPV6() Then Exit Function

            'Check if the switch has been set to on or off.
            'and set the brake accordingly.
            If (HeartCodeData And &H5800US) = &H5000US Then
                ' Bit &H800 clear means on and set means off.
                GetBrakeStatus = 1 'On
            Else
                GetBrakeStatus = 0
            End If
        End If
    End Function

    'This function returns the heart rate, if a heart rate is available,
    'or indicates that a heart rate monitor is not connected.
    Public Function GetHeartRate() As Integer
        'If we do not have a heart rate monitor connected then exit the function.
        GetHeartRate = GetHeartRateStatus()
        ' Negative statuses pass straight through. Otherwise the rate is bits 8 to 15 of channel
        ' 6, so &H4B12 gives &H4B, which is 75.
        If GetHeartRate < 0 Then Exit Function

        'Return the latest heart rate if one is available.
        GetHeartRate = CShort((Channel6(CurIndex) \ &H100L) And &HFFL)
    End Function

    'This function returns the heart rate status.
    Public Function GetHeartRateStatus() As Integer
        ' Codes are -3 for no monitor resource, -2 for no marked status word, -1 for bit &H100
        ' clear and 0 for bit &H200 clear. Otherwise the result is the low five bits, 0 to 31.
        GetHeartRateStatus = -3     'Return the default value.

        'If the device does not have a heart rate monitor then return with a failure status.
        If GetResource(3) = 0 Then Exit Function
        GetHeartRateStatus = -2     'Return the default failure status.

        If (HeartCodeData And &H5000US) = &H5000US Then
            GetHeartRateStatus = -1     'Return the default value.

            'Check the first status bit.
            If (HeartCodeData And &H100US) = 0 Then Exit Function

            'Check if the status indicates that a HRM is connected.
            GetHeartRateStatus = 0      'Reset the default failure status.
            If (HeartCodeData And &H200US) = 0 Then Exit Function

            'Return the pulse rate in BPM.
            GetHeartRateStatus = CShort(HeartCodeData And &H1F&)
        End If
    End Function

    'This function returns the tachometer status.
    Public Function GetTachoStatus() As Integer
        ' The result is -3 for no tachometer and -2 for no marked status word. Then bit &H400
        ' clear gives 1 and set gives 0.
        GetTachoStatus = -3     'Return the default value.

        'If the device does not have a tachometer then return with a failure status.
        If GetResource(5) = 0 Then Exit Function
        GetTachoStatus = -2     'Return the default failure status.

        If (HeartCodeData And &H5000US) = &H5000US Then
            'Check if the status indicates that a tachometer is connected.
            If (HeartCodeData And &H5400US) = &H5000US Then
                GetTachoStatus = 1 'On
            Else
                GetTachoStatus = 0
            End If
        End If
    End Function

    'This function returns the manufacturer of the current device.
    Public Function GetManufacturer() As String
        GetManufacturer = NoData

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Not IsAnyKnownDeviceConnected() Then Exit Function

        'Read the manufacturer from the device structure.
        GetManufacturer = ManufacturerName
    End Function

    'This function returns the model number of the current device.
    Public Function GetModelNumber() As String
        GetModelNumber = NoData

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Not IsAnyKnownDeviceConnected() Then Exit Function

        'Read the model number from the device structure.
        GetModelNumber = ModelNumber
    End Function

    'This function indicates the current status of the connected device.
    'Otherwise, the most likely type of device is returned.
    Public Function GetProduct(ByVal State As Boolean) As String
        GetProduct = Undefined

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Not IsAnyKnownDeviceConnected() Then Exit Function

        'If the device is an XPV7 or XPVn then get the relevant
        'information from the option list.
        If IsDeviceAnXPV7() Or IsDeviceAnXPV8() Then
            'If the Result is True then return the full device name.
            If State Then
                ' Only XPV7 and XPV8 devices get a name here, and an XPV6 keeps Undefined.
                GetProduct = GetDeviceName(Device)
            Else
                'Otherwise, the only the main part of the device name is returned.
                GetProduct = GetShortDeviceName(Device)
            End If
        End If
    End Function

    'This function returns the number of resources requested by "Resource"
    'available on the current device.
    Public Function GetResource(ByVal Resource As Integer) As Integer
        'The code "-2" indicates that the resource table has not been set up yet.
        GetResource = -2

        'If we have not set up the resource table yet then attempt to do so now.
        'If, consequently, the resource table is not set up then exit this sub-routine.
        If Not RESOURCETABLELOADED AndAlso Not LoadResourceTable() Then Exit Function

        'The code -1 indicates that the resource table has been set up, but the
        '"Resource" number is invalid.
        GetResource = -1

        'Check which resource has been requested.
        Select Case Resource
            'Force channels.
            Case 0
                ' Resource numbers 0 to 8 index this table. Callers that test for a result below 1
                ' treat -2 (table not loaded) and -1 (unknown number) as unavailable.
                GetResource = FORCECHANNELS
                'Displacement channels.
            Case 1
                GetResource = DISPLACEMENTCHANNELS
                'Direct to analogue output channels.
            Case 2
                GetResource = DTOACHANNELS
                'Heart rate monitor available.
            Case 3
                GetResource = HEARTRATEAVAILABLE
                'Switch inputs available.
            Case 4
                GetResource = SWITCHINPUTSAVAILABLE
                'Tachometer available.
            Case 5
                GetResource = TACHOMETERAVAILABLE
                'Timer available.
            Case 6
                GetResource = TIMERAVAILABLE
                'Buzzer available.
            Case 7
                GetResource = BUZZERAVAILABLE
                'Accelerometer channels available.
            Case 8
                GetResource = ACCELEROMETERCHANNELS

                'If an invalid parameter is passed to this function then
                'the error code -1 is passed back to the function that called it.
            Case Else
                GetResource = -1
        End Select
    End Function

    'This function checks that the serial number read from the device it valid.
    Public Function GetSerialNumber(ByVal Type As Boolean) As String
        'Indicate that we have no serial number data to parse.
        GetSerialNumber = NoData

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Not IsAnyKnownDeviceConnected() Then Exit Function

        'Indicate that we have "bad" serial number data to parse.
        GetSerialNumber = BadData

        'Test if the test serial number is valid and return the "Bad" serial number if it is not.
        If Not TestSerialNumber() Then Exit Function

        'Return the full serial number if the type is "True".
        If Type Then
            ' SerialNumber is the full text. The short form is three characters from index 4 for
            ' an XPV6 and four characters from index 6 otherwise.
            GetSerialNumber = SerialNumber

            'Otherwise, return different sections of the serial number depending on whether
            'the device currently selected is a XPV6 or XPV7'.
        Else
            If IsDeviceAnXPV6() Then
                GetSerialNumber = SerialNumber.Substring(4, 3)
            Else
                GetSerialNumber = SerialNumber.Substring(6, 4)
            End If
        End If

        ' Device -2 overrides whichever value was chosen above.
        Select Case Device
            'Check for withdrawn devices.
            Case -2
                GetSerialNumber = "Not Allocated"
        End Select
    End Function

    'This function converts the serial number into an integer.
    'If the serial number includes any non-numerical characters
    'then the value zero is returned.  It can be used as a way
    'to verify the serial number of the product is in the correct format.
    Public Function MakeValueFromSerialNumber(ByVal Serial As String, ByVal Dcode As Integer) As Integer
        'Indicate that the serial number is invalid.
        MakeValueFromSerialNumber = -1

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Dcode < 2 Then Exit Function

        'Test the validity of the string.
        If Not TestForNonDigits(Serial) Then Exit Function

        'If the device is an XPV6 or XPV7 then get the last three digits of the serial number.
        If Dcode >= 2 And Dcode <= 4 Then
            'The length of the string must be seven characters.
            If Not Serial.Length = 7 Then Exit Function
            'Sum the manufacturer code, the year of release and the device number - 0001.
            MakeValueFromSerialNumber = CShort(Serial.Substring(0, 2))
            ' Seven digits are split 2 + 2 + 3 and summed, so "1234567" gives 12 + 34 + 567 = 613.
            ' A wrong length or a non-digit leaves -1.
            MakeValueFromSerialNumber += CShort(Serial.Substring(2, 2))
            MakeValueFromSerialNumber += CShort(Serial.Substring(4, 3))
        End If

        'If the device is an XPVn device then get the last four digits of the serial number.
        If Dcode > 4 Then
            'The length of the string must be ten characters.
            If Not Serial.Length = 10 Then Exit Function
            'Sum the manufacturer code, the year of release and the device number - 0000.
            MakeValueFromSerialNumber = CShort(Serial.Substring(0, 4))
            MakeValueFromSerialNumber += CShort(Serial.Substring(4, 2))
            MakeValueFromSerialNumber += CShort(Serial.Substring(6, 4))
            ' Ten digits are split 4 + 2 + 4, summed, and reduced by 2000, so "1234567890" gives
            ' 1234 + 56 + 7890 - 2000 = 7180.
            MakeValueFromSerialNumber -= 2000
        End If
    End Function

    'This function returns the version number of the current device if the serial number is pre-programmed.
    Public Function GetVersionNumber() As String
        'Indicate that we have no version number data to parse.
        GetVersionNumber = NoData

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Not IsAnyKnownDeviceConnected() Then Exit Function

        'Indicate that we have "bad" version number data to parse.
        GetVersionNumber = BadData

        'Test if the test version number is valid and return the "Bad" version number if it is not.
        If Not TestVersionNumber() Then Exit Function

        'Return the full version number if the device does have a pre-programmed serial number.
        GetVersionNumber = VersionNumber
    End Function

    'This function converts the version string into an integer realting to the version of the software.
    Public Function GetVersion(ByVal VersStr As String) As Integer
        ' XPV6 strings are "major.minor", worth major * 100 + minor, so "3.1" gives 301. Other
        ' devices use "major.minor.revision", worth major * 1000 + minor * 100 + revision, so
        ' "2.0.4" gives 2004, the level XPVnInformation needs before it reads PCB options.
        GetVersion = 0  'Return the default value.

        'If NO device is connected then indicate that we
        'have no data to parse.
        If Not IsAnyKnownDeviceConnected() Then Exit Function

        'Check if the device is an XPV6.
        If IsDeviceAnXPV6() Then
            'Add the major version number times 100 to the Result.
            GetVersion += CInt(Val(StringToChar(Trim(VersStr), ".")) * 100)

            'Remove the major version number from the string.
            VersStr = StringAfterChar(Trim(VersStr), ".")

            'Add the minor version number to the Result.
            GetVersion += CInt(Trim(VersStr))
        Else
            'Add the major version number times 1000 to the Result.
            GetVersion = CInt(Val(StringToChar(Trim(VersStr), ".")) * 1000)

            'Remove the major version number from the string.
            VersStr = StringAfterChar(Trim(VersStr), ".")

            'Add the minor version number times 100 to the Result.
            GetVersion += CInt(Val(StringToChar(Trim(VersStr), ".")) * 100)

            'Remove the minor version number from the string.
            VersStr = StringAfterChar(Trim(VersStr), ".")

            'Add the revision number to the Result.
            GetVersion += CInt(Trim(VersStr))
        End If
    End Function

    'This function sets the settings that depend on the specific XPVn
    'device connected to the computer and returns True if the device
    'is either not a time sensitive device or a time sensitive device
    'with a full set of options.
    Public Function LoadResourceTable() As Boolean
        LoadResourceTable = False
        ' With Device below 2 the table stays marked unloaded, so the next GetResource call tries
        ' to load it again.
        If Device < 2 Then
            RESOURCETABLELOADED = LoadResourceTable
            Exit Function
        End If

        'Check to see if we have an XPV6 connected.
        If OptionList(4) Then
            'Next select the number of channels available for each force plate.
            Select Case Device
                ' Only these three codes set the force and displacement counts. The other XPV6
                ' resources below are the same for every XPV6.
                Case 2
                    FORCECHANNELS = 4
                    DISPLACEMENTCHANNELS = 0
                Case 4
                    FORCECHANNELS = 1
                    DISPLACEMENTCHANNELS = 1
                Case 3
                    FORCECHANNELS = 0
                    DISPLACEMENTCHANNELS = 1
            End Select

            DTOACHANNELS = 1
            SWITCHINPUTSAVAILABLE = 4
            TACHOMETERAVAILABLE = 0
            TIMERAVAILABLE = 1
            BUZZERAVAILABLE = 1
            HEARTRATEAVAILABLE = 0
            ACCELEROMETERCHANNELS = 0

            LoadResourceTable = True
        Else
            'Add resources available exclusively to the XPV7 onwards
            SWITCHINPUTSAVAILABLE = 0
            TIMERAVAILABLE = 0
            BUZZERAVAILABLE = 0

            'Indicate if the device has either an XPV7A-3 or XPV7-TO.
            If Not OptionList(9) Then
                ' Without option 9 the device has four force channels, and option 13 then adds the
                ' tachometer.
                FORCECHANNELS = 4
                If OptionList(13) Then
                    ACCELEROMETERCHANNELS = 0
                    TACHOMETERAVAILABLE = 1
                Else
                    TACHOMETERAVAILABLE = 0
                End If
            Else
                'If the device is an XPV7A-6 Then enable.
                If OptionList(10) Then 'XPV7A-6

                    ACCELEROMETERCHANNELS = 0
                    FORCECHANNELS = 5
                    TACHOMETERAVAILABLE = 1
                Else
                    FORCECHANNELS = 1
                    ACCELEROMETERCHANNELS = 0
                    TACHOMETERAVAILABLE = 1
                End If
            End If

            If OptionList(2) Then
                DTOACHANNELS = 1
            Else
                DTOACHANNELS = 0
            End If

            If OptionList(8) Then
                DISPLACEMENTCHANNELS = 1
            Else
                DISPLACEMENTCHANNELS = 0
            End If

            If OptionList(11) Then
                HEARTRATEAVAILABLE = 1
            Else
                HEARTRATEAVAILABLE = 0
            End If

            LoadResourceTable = True
        End If
        ' The result is cached, so GetResource reloads only after ResetDeviceFlags clears this
        ' flag.
        RESOURCETABLELOADED = LoadResourceTable
    End Function

    'This function redefines the sample period and sends it to an XPV6 device.
    Public Function SetSamplePeriod(ByVal Period As Integer) As Boolean
        'The minimum sampling period is 2ms.
        If Period < 2 Then Period = 2
        'We limit the number to a maximum of 255 so that it can be transmitted as a byte.
        If Period > 255 Then Period = 255
        ' The period is clamped to 2..255 before the device check. The byte goes through XPVn, so
        ' it is sent only while no test is running.
        SetSamplePeriod = IsXPV6Function()
        If Not SetSamplePeriod Then Exit Function
        XPVn(XPadfreq, Period)
    End Function

    'This function requests the firmware version and the switch inputs states
    'from the current device.
    Public Function RequestSwAndTime() As Boolean
        RequestSwAndTime = True

        'Exit this function if the device does not support switch inputs.
        If GetResource(4) < 1 Then RequestSwAndTime = False

        'If the connection fails then return "False".
        If Not RequestSwAndTime Then Exit Function

        'Request that the XPVn device sends both the firmware version number and the
        'switch inputs to the computer.
        XPVn(&HC1, 0)
    End Function

    'This sends the analgue output level the XPV6 at the dacrate.
    Public Function DAoutput(ByVal Dadata As Single) As Integer
        'The value -1 indicates that neither the device nor the value are at fault.
        DAoutput = -1

        'Exit this function if the device does not support direct to analogue output.
        If GetResource(2) < 1 Then Exit Function

        'Check that the value passed to the function is within the correct range.
        'If not then set the error code and the value to a range-acceptable value.
        If Dadata < 0.0F Then
            ' Return codes are -1 for no D/A resource or a device check that failed, 0 for a value
            ' equal to the last one set, 1 for a value clamped to 0..100, and 2 for a value sent
            ' unchanged.
            Dadata = 0
            DAoutput = 1
        End If
        If Dadata > 100.0F Then
            Dadata = 100
            DAoutput = 1
        End If

        'Only update the analogue output if the current value is different to the new value.
        If LastDtoAValue = Dadata Then
            ' The comparison runs after clamping, so a request of 120 followed by 150 sends once
            ' and the second call returns 0.
            DAoutput = 0
            Exit Function
        End If

        'Convert the X-Plate Tiger device value to the correct value.
        If IsXPV6Function() Then

            ' The XPV6 takes one byte. 50 % gives 127.5, which CInt rounds to 128, and 100 % gives
            ' 255.
            XPVn(&HCB, CInt(Dadata * 255 / 100))

            'If there has been no alteration due to the parameter passed being out of range
            'then the success code is set.
            If DAoutput = -1 Then DAoutput = 2
        End If

        'Convert the XPV7 device value to the correct value.
        If IsXPV78Function() Then
            ' The XPV7 and XPV8 scale runs 0 to 4095, so 50 % gives 2047.5, rounded to 2048. &H5A
            ' is 90, so XPVn sends it as decimal text through its case 90.
            XPVn(&H5A, CInt(Dadata * 4095 / 100))

            'If there has been no alteration due to the parameter passed being out of range
            'then the success code is set.
            If DAoutput = -1 Then DAoutput = 2
        End If

        'At this point we know that we have set the direct to analogue output value.
        LastDtoAValue = Dadata
    End Function

    'Use to display and provide feedback on device.
    Public Function GetUSBConnectionStatus() As Integer
        'The code zero indicates some form of failure.
        GetUSBConnectionStatus = 0

        'Check if the device has been connected.
        If Not Mid(Is_USB_Device_Connected(), 1, 3) = "!!!" Then
            'The code -4 indicates that a device has been connected.
            GetUSBConnectionStatus = -4
        Else
            'The code -5 indicates that no device has been found.
            GetUSBConnectionStatus = -5
        End If

        'The code -3 indicates that the device has been disconnected.
        If Device = -3 Then GetUSBConnectionStatus = -3
    End Function

    'This subroutine resets all the device flags and identification data.
    Public Sub ResetDeviceFlags()
        'Initialise all the ID information parameters to zero.
        For nextIndex As Integer = 0 To 16
            XPV6IdBytes(nextIndex) = 0
        Next
        InfoStatus = ""
        NewSystemInformation = False
        NewADSettings = False
        NewTxData = False
        ReadBlock = ""
        SerialNumber = ""
        VersionNumber = ""
        SystemInformationString = ""
        ADSettingsString = ""
        TxDataString = ""
        PCB_Options = ""
        InitialisationTryCounter = 0
        XPV6Found = False
        XPVnFound = False
        PreProg = False
        XPVnNotConfigured = False
        IllegalWrite = False
        DeviceFound = False
        StopOnBufferFull = True
        ExecutingInitialisation = False
        USBDisconnection = False
        Run_Flag = False
        LoggingFlag = False
        ExpectingData = False
        SysFail = False
        ' Clearing this flag makes GetResource rebuild the resource table for whichever device
        ' connects next. Device -5 below is the no-device state.
        RESOURCETABLELOADED = False
        Device = -5
        WasConnected = False
        ReadUpdatedSerialNumber = False
    End Sub

    'This subroutine resets the timer to zero and leaves it resetting.
    Public Function ResetTimer() As Boolean
        ResetTimer = True

        'Exit this function if the device does not have a valid timer attached.
        If GetResource(6) < 1 Then ResetTimer = False

        'If the connection fails then return "False".
        If Not ResetTimer Then Exit Function

        'Request that the XPVn device resets the timer.
        XPVn(&HC7, 0)
    End Function

    'This subroutine starts the timer running.  The timer resets when released.
    Public Function StartTimer() As Boolean
        StartTimer = True

        'Exit this function if the device does not have a valid timer attached.
        If GetResource(6) < 1 Then StartTimer = False

        'If the connection fails then return "False".
        If Not StartTimer Then Exit Function

        'Request that the XPVn device resets and start the timer.
        XPVn(&HC9, 0)
    End Function

    'This subroutine sets the timer to zero and stops the timer.
    Public Function StopTimer() As Boolean
        ' &HC0 is also the byte OnStopDataFlow sets as the XPV6 stop command when its flag is
        ' True.
        StopTimer = True

        'Exit this function if the device does not have a valid timer attached.
        If GetResource(6) < 1 Then StopTimer = False

        'If the connection fails then return "False".
        If Not StopTimer Then Exit Function

        'Request that the XPVn device stops the timer.
        XPVn(&HC0, 0)
    End Function

    'This subroutine is used the first time the device is read from to set up
    'the parameters in the XPV6 and XPV7 devices automatically and manually.
    Public Sub StartingDevice(ByVal TryBaudRate As Integer)
        'Indicate the connection speed and obtain the appropriate system information command.
        Select Case TryBaudRate
            'Try the Bluetooth baud rate first.
            Case 1000000
                ' Only 1000000, 500000 and 115000 are recognised. Any other value leaves
                ' DeviceBaudRate and ReadSystemInformation unchanged, and the reset below then
                ' uses the previous DeviceBaudRate.
                DeviceBaudRate = 1000000
                ReadSystemInformation = XPVnReadSystemInfo

                'Try the USB baud rate next.
            Case 500000
                DeviceBaudRate = 500000
                ReadSystemInformation = XPVnReadSystemInfo
            ' 115000 must match exactly the 115000 tests in ServiceUSBReadDelay and TryNewDevice.
            ' At this rate the system information request is the single byte &HCF.
            Case 115000
                DeviceBaudRate = 115000
                ReadSystemInformation = Chr(&HCF)
        End Select

        'Reset the device at the selected baud rate.
        XPVn(&HFF, DeviceBaudRate)
    End Sub

    'On the fly parsing routine for short packet form syntax;
    'Packet Syntax: 4hhhh,hhhh,hhhh,hhhh,hhhh,hhhh,hhhh.
    'Checksum error sets variable data to bad to be fixed by data cleaning after the test.
    'Checksum is sent after data and matches charwise from the left, right justified.
    'Timer sends a character H to synchronise the comms.
    Public Sub ParseOnFly(ByVal Dcode As Integer, ByVal EnableDisplay As Boolean, _
        ByVal AutoStop As Boolean, ByVal PacketSize As Boolean, ByRef FlowStoppedStatus As Integer)

        Dim Result As Integer

        If Dcode > 4 Then
            'Calculate the block length a pointer needs to move by to read long packets.
            If Not PacketSize Then
                ' 59 and 39 are the number of characters a long or a short packet occupies. The
                ' loop below parses nothing until at least that many characters follow the first
                ' "#" that is not at index 0.
                XPVnBlockLength = 59
            Else
                'Calculate the block length a pointer needs to move by to read short packets.
                XPVnBlockLength = 39
            End If

            ' Each pass takes one packet off the front of ReadBlock. The loop ends through an Exit
            ' Sub once the rest is shorter than a packet, and that partial text stays in ReadBlock
            ' for the next read to complete.
            While True
                'If the data block is empty then exit.
                If StringAfterChar(ReadBlock, "#") = "" Then Exit Sub
                'Exit Sub if the data block has missing data that needs collecting.
                If StringAfterChar(ReadBlock, "#").Length < XPVnBlockLength Then
                    ' A tail of exactly "---!!!" reports status 5 and any other partial packet
                    ' reports 4. Both leave ReadBlock as it is, so the waiting text is parsed on a
                    ' later call.
                    If StringAfterChar(ReadBlock, "#") = "---!!!" Then
                        FlowStoppedStatus = 5
                    Else
                        FlowStoppedStatus = 4
                    End If
                    Exit Sub
                End If

                'Get the first full packet left in the buffer and copy it for use in failure analysis.
                ReadBlock = StringAfterChar(ReadBlock, "#")
                ' PacketData(11) always holds the text around the packet being parsed. Slots 1 to
                ' 10 form the ring of logged bad packets, and Purge(5) empties all eleven.
                PacketData(11) = StringAfterChar(ReadBlock, "#")
                'Evaluate the long packet checksum and verify the data.
                If Not PacketSize Then
                    Result = ProcessLongPacket()
                Else
                    'Evaluate the short packet checksum and verify the data.
                    Result = ProcessShortPacket()
                End If

                ' The caller sees only the result of the last packet parsed in this call. That is
                ' 0 for good, 1 for a bad checksum or 3 for a bad field, or 4 or 5 from the wait
                ' test above.
                FlowStoppedStatus = Result
                Select Case Result
                    'Packet contains valid data.
                    Case 0
                        'We have received a good sample so clear the bad checksum sample count.
                        BadChecksumCount = 0
                        'Store a copy of the data block before it gets modified by the device.
                        SaveGoodSample(CurIndex)
                        'Increment the read counter.
                        ReadUpdate += 1
                        'Check if we want the data to be displayed.
                        If Not EnableDisplay Then
                            'Check if we want to increment the pointer.
                            PointerIncrement(AutoStop)
                        End If

                        'Bad Checksum or Data error detected.
                    Case 1
                        'Increment the bad checksum sample count.
                        BadChecksumCount += 1
                        'Increment the total bad checksum sample count.
                        TotalBadChecksumCount += 1
                        'Check if we are logging bad packet information.
                        If LoggingPackets Then
                            'Record the bad packet location, the calculated checksum and the
                            'received checksum at the bad checksum index.
                            BadSample(BadIndex) = CurIndex
                            CalcdChecksum(BadIndex) = Checksum
                            RecvdChecksum(BadIndex) = Rxchks
                            ' Bad checksums and bad packets share BadIndex. It runs from 1 to 10
                            ' and wraps, so only the last ten failures of either kind survive.
                            BadIndex += 1

                            'Resets the bad data block count to the beginning.
                            If BadIndex > 10 Then
                                BadIndex = 1
                            End If
                        End If

                        'Check if we want to replace the saved "good" data in place of the 'bad' sample.
                        If ReplaceSampleOnBadChecksums Then
                            'Restore the saved "good" block.
                            RestoreGoodSample(CurIndex)

                            'Check if we want the data to be displayed.
                            If Not EnableDisplay Then

                                'Check if we want to increment the pointer.
                                PointerIncrement(AutoStop)
                            End If
                        End If

                        'Data Disruption or false startup.
                    Case 2
                        Exit Sub

                        'Packet Failure.
                    Case 3
                        'Increment the bad data sample count.
                        BadPacketCount += 1
                        'Increment the total bad data sample count.
                        TotalBadPacketCount += 1
                        'Check if we are logging bad packet information.
                        If LoggingPackets Then
                            'Record the bad packet location, the location of the bad word
                            'and the received value at the bad data index.
                            BadPackets(BadIndex) = CurIndex
                            BadWordNumber(BadIndex) = BadWord
                            BadCharArray(BadIndex) = BadChar

                            'Record the data block at the bad data index.
                            PacketData(BadIndex) = StringAfterChar(ReadBlock, "#")
                            BadIndex += 1

                            'Resets the bad data block count to the beginning.
                            If BadIndex > 10 Then
                                BadIndex = 1
                            End If
                        End If
                End Select

                'If we are auto stopping then end this process if we pass the number of samples required.
                If AutoStop Then
                    ' The stop is requested here and CurIndex is pulled back to samples, so
                    ' CurIndex never ends above the test length after an automatic stop.
                    If CurIndex > samples Then
                        MainForm.StopStreaming(False)
                        CurIndex = samples
                    End If
                End If
            End While
        End If

        If Dcode >= 2 And Dcode < 5 Then
            ' XPV6 packets are framed by Chr(221) and carry no checksum. ProcessXPV6PlusPacket
            ' returns only 0 or 3, so bad-checksum counting never applies on this path.
            While True
                'If the data block is too short then exit.
                If StringAfterChar(ReadBlock, Chr(221)).Length < XPV6BlockLength Then Exit Sub

                'Get the first full packet left in the buffer.
                ReadBlock = StringAfterChar(ReadBlock, Chr(221))
                'Copy it into the bad packet record for later analysis of failures if required.
                PacketData(11) = StringAfterChar(ReadBlock, Chr(221))
                'Evaluate the packet and verify the data.
                Result = ProcessXPV6PlusPacket(XPV6BlockLength)

                FlowStoppedStatus = Result
                Select Case Result
                    'Packet contains valid data.
                    Case 0
                        'We have received a good sample so clear the bad checksum sample count.
                        BadChecksumCount = 0
                        'Store a copy of the data block before it gets modified by the device.
                        SaveGoodSample(CurIndex)
                        'Increment the read counter.
                        ReadUpdate += 1
                        'Check if we want the data to be displayed.
                        If Not EnableDisplay Then
                            'Check if we want to increment the pointer.
                            PointerIncrement(AutoStop)
                        End If

                        'Data Disruption or false startup.
                    Case 2
                        Exit Sub

                        'Packet Failure.
                    Case 3
                        'Increment the bad data sample count.
                        BadPacketCount += 1
                        'Increment the total bad data sample count.
                        TotalBadPacketCount += 1
                        'Check if we are logging bad packet information.
                        If LoggingPackets Then
                            'Record the bad packet location, the location of the bad word
                            'and the received value at the bad data index.
                            BadPackets(BadIndex) = CurIndex
                            BadWordNumber(BadIndex) = BadWord
                            BadCharArray(BadIndex) = BadChar

                            'Record the data block at the bad data index.
                            PacketData(BadIndex) = PacketData(11)
                            BadIndex += 1

                            'Resets the bad data block count to the beginning.
                            If BadIndex > 10 Then
                                BadIndex = 1
                            End If
                        End If

                        'Unsupported packet.
                    Case Else
                        'Increment the unknown error count.
                        UnknownErrors += 1
                End Select

                'If we are auto stopping then end this process if we pass the number of samples required.
                If AutoStop Then
                    If CurIndex > samples Then
                        MainForm.StopStreaming(False)
                        CurIndex = samples
                    End If
                End If
            End While
        End If
    End Sub

    'Allows pointer to read, write and display data.
    Public Sub PointerIncrement(ByVal Astop As Boolean)
        'Check if the sample index is below the end of the data.
        If CurIndex < samples Then
            'Increment the sample index to the next sample.
            CurIndex += 1

            ' This fires once every SampleRate samples, so at 1000 per second it fires every 1000
            ' samples. RelativeRun and the rate display therefore update about once a second.
            If CurIndex - LastIndex = SampleRate Then

                'This interrupt occurs every second and updates the run time.
                RelativeRun = CInt((timeGetTime() - StartRun) And &HFFFFFFFFL)
                'Update the last index at the top of the second.
                LastIndex = CurIndex
                'Indicate any change in the communications rate.
                UpdateSampleRateDisplay = True
            End If
        Else
            ' AlreadyStopped keeps StopStreaming from being called again for every packet that
            ' arrives after the buffer end.
            If Not AlreadyStopped Then
                'Stop the test if auto stop is selected.
                If Astop Then
                    MainForm.StopStreaming(False)
                End If
            End If
        End If
    End Sub

    'This function tests the data to check that it falls within the correct range.
    Public Function DataClamp(ByVal InputData As Integer, ByVal MinData As Integer, _
        ByVal MaxData As Integer) As Integer
        'Clamps data between the minimum and the maximum.
        DataClamp = InputData
        ' MinData is applied last, so if MinData exceeds MaxData the result is MinData;
        ' DataClamp(5, 10, 0) returns 10.
        If InputData > MaxData Then DataClamp = MaxData
        If InputData < MinData Then DataClamp = MinData
    End Function

    Public Sub ClearCurrentSample(ByVal LocalIndex As Integer)
        Channel1(LocalIndex) = 0
        Channel2(LocalIndex) = 0
        Channel3(LocalIndex) = 0
        Channel4(LocalIndex) = 0
        Channel5(LocalIndex) = 0
        Channel6(LocalIndex) = 0
    End Sub

    'Note that this data will be the last correct pointer value if data flow stopped
    'because of too many bad checksums.  Otherwise, the next "good" checksum data
    'will be saved when the value of the next pointer is overwritten.
    Private Sub SaveGoodSample(ByVal LocalIndex As Integer)
        ' This is called after every good packet and before PointerIncrement moves CurIndex on.
        ' The saved copy therefore always mirrors the most recent sample that passed its checksum.
        SavedCh1 = Channel1(LocalIndex)
        SavedCh2 = Channel2(LocalIndex)
        SavedCh3 = Channel3(LocalIndex)
        SavedCh4 = Channel4(LocalIndex)
        SavedCh5 = Channel5(LocalIndex)
        SavedCh6 = Channel6(LocalIndex)
    End Sub
    ''' <summary>
    ''' The packet parsers store each channel value into the arrays before the checksum is compared.
    ''' A sample that fails its checksum would keep the corrupt values, so this writes back the copy
    ''' taken after the last good packet.
    ''' </summary>
    Private Sub RestoreGoodSample(ByVal LocalIndex As Integer)
        Channel1(LocalIndex) = SavedCh1
        Channel2(LocalIndex) = SavedCh2
        Channel3(LocalIndex) = SavedCh3
        Channel4(LocalIndex) = SavedCh4
        Channel5(LocalIndex) = SavedCh5
        Channel6(LocalIndex) = SavedCh6
    End Sub
    Public Sub AutoStopOnBadChecksum(ByVal State As Boolean, ByVal Count As Integer, _
        ByVal ReplaceSample As Boolean)
        'Clears the current bad packet count.
        BadChecksumCount = 0
        ' The running and total counts both restart, so the new limit applies only to failures
        ' from this call on.
        TotalBadChecksumCount = 0
        'Stop the test on the next black packet if this condition is selected.
        'Enable or disable packet replacement.
        AutoStopOnBadChecksums = State
        ReplaceSampleOnBadChecksums = ReplaceSample
        'Set the auto stop bad packet checksum count.
        MaximumBadChecksumCount = Count
    End Sub
    Public Sub AutoStopOnBadPacket(ByVal State As Boolean, ByVal Count As Integer, _
        ByVal ReplaceSample As Boolean)
        'Clears the current bad packet count.
        BadPacketCount = 0
        TotalBadPacketCount = 0
        'Stop the test on the next black packet if this condition is selected.
        'Enable or disable packet replacement.
        AutoStopOnBadPackets = State
        ReplaceSampleOnBadPackets = ReplaceSample
        'Set the auto stop bad packet count.
        MaximumBadPacketCount = Count
    End Sub

    'Processes long packets in pre-programmed models and simply increases
    'the pointer in key fob models.
    Private Function ProcessLongPacket() As Integer
        'Long Packet;  123H1234,5678,0ABC,DEF1,2345,6789,FFFF or 41CHhhhH.
        'Packet Status Responses Available:
        '   Data flow is lost and is to be resumed.
        '   Data flow is the wrong device type or set up incorrectly.
        '   A packet information failure has occurred.
        '   The packet is correct.

        'Reset the checksum and bad data word count.
        Checksum = 0
        ' TestForNonHexChar raises BadWord on every call. After a failure BadWord holds the
        ' 1-based number of the field that failed, so 3 means the channel 3 field.
        BadWord = 0
        'Preset function as "bad data suspected" (= 3).
        ProcessLongPacket = 3

        'Remove leading data up to and including the "H" symbol.
        ReadBlock = StringAfterChar(ReadBlock, "H")
        'Check that we have not reached a comma before entering a possible data value.
        'If the data is not present or incorrect then assume a problem has occurred
        'and abort the loop.
        If StringToChar(ReadBlock, ",").Length = 4 Then
            'If data is present then convert the data from 4 digit Hex string to Hex integer.
            'Add to the checksum a 16 bit word number.
            If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                ' A field is accepted only when exactly four characters come before the next comma
                ' and all four are hex digits. The pointer then moves past the next "H"
                ' (StringAfterChars with 2 means the first match).
                Channel1(CurIndex) = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                Checksum = CUShort((Checksum + Channel1(CurIndex)) And 65535L)
                'Remove the value from the buffer to compute the next value.
                ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                'Test the value and convert.
                If StringToChar(ReadBlock, ",").Length = 4 Then
                    If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                        Channel2(CurIndex) = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                        'Add to the checksum a 16 bit word number.
                        Checksum = CUShort((Checksum + Channel2(CurIndex)) And 65535L)
                        'Remove the value from the buffer to compute the next value.
                        ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                        'Test the value and convert.
                        If StringToChar(ReadBlock, ",").Length = 4 Then
                            If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                                Channel3(CurIndex) = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                                'Add to the checksum a 16 bit word number.
                                Checksum = CUShort((Checksum + Channel3(CurIndex)) And 65535L)
                                'Remove the value from the buffer to compute the next value.
                                ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                                'Test the value and convert.
                                If StringToChar(ReadBlock, ",").Length = 4 Then
                                    If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                                        Channel4(CurIndex) = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                                        'Add to the checksum a 16 bit word number.
                                        Checksum = CUShort((Checksum + Channel4(CurIndex)) And 65535L)
                                        'Remove the value from the buffer to compute the next value.
                                        ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                                        'Test the value and convert.
                                        If StringToChar(ReadBlock, ",").Length = 4 Then
                                            If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                                                Channel5(CurIndex) = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                                                'Add to the checksum a 16 bit word number.
                                                Checksum = CUShort((Checksum + Channel5(CurIndex)) And 65535L)
                                                'Remove the value from the buffer to compute the next value.
                                                ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                                                'Test the value and convert.
                                                If StringToChar(ReadBlock, ",").Length = 4 Then
                                                    If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                                                        Channel6(CurIndex) = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                                                        'Add to the checksum a 16 bit word number.
                                                        Checksum = CUShort((Checksum + Channel6(CurIndex)) And 65535L)
                                                        'Remove the value from the buffer to compute the next value.
                                                        ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                                                        'Test the value and convert.
                                                        If StringToChar(ReadBlock, ",").Length = 4 Then
                                                            If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                                                                ' The received checksum follows channel 6. In this
                                                                ' long form the sum covers channels 1 to 6 only, and
                                                                ' the heart code word after the checksum is not
                                                                ' included.
                                                                Rxchks = Convert.ToUInt32(StringToChar(ReadBlock, ","), 16)
                                                                ReadBlock = StringAfterChars(ReadBlock, "H", 2)
                                                                'Test the value and convert.
                                                                If StringToChar(ReadBlock, ",").Length = 4 Then
                                                                    If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
                                                                        ' The heart code is taken before the checksum is
                                                                        ' compared. HeartCodeData therefore changes even
                                                                        ' when this packet then fails its checksum.
                                                                        HeartCodeTemp = Convert.ToUInt16(StringToChar(ReadBlock, ","), 16)
                                                                        'Test if we have a switch and heart rate monitor connected.
                                                                        If (HeartCodeTemp And &HF000) = &H5000 Then
                                                                            ' Only a word whose top nibble is 5 is kept. Any
                                                                            ' other word sets HeartCodeData to 0, and the brake,
                                                                            ' heart rate and tachometer getters then report -2.
                                                                            HeartCodeData = HeartCodeTemp
                                                                        Else
                                                                            'Clear the heart code input if any of the scenarios are not met.
                                                                            HeartCodeData = 0
                                                                        End If
                                                                        'Remove the value from the buffer.
                                                                        ReadBlock = StringAfterChar(ReadBlock, ",")

                                                                        'Preset function as "bad checksum" (= 1).
                                                                        ProcessLongPacket = 1

                                                                        'Test the values against the received checksum.
                                                                        If Checksum = Rxchks Then
                                                                            'Set the Tachometer data step from the channel 6 data.
                                                                            Tachosample(CurIndex) = CUInt(Channel6(CurIndex) And &HFF&)
                                                                            'Set function as "valid data" (= 0).
                                                                            ProcessLongPacket = 0
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    'Processes packets for XPV7's or 400Ss.
    Private Function ProcessShortPacket() As Integer
        'Short Packet;  1234,5678,0ABC,DEF1,2345,9876,FFFF,0000,0002,D077.
        'Packet Status Responses Available:
        '   Data flow is lost and is to be resumed.
        '   Data flow is the wrong device type or set up incorrectly.
        '   A packet information failure has occurred.
        '   The packet is correct.

        'Reset the checksum and bad data word count.
        Checksum = 0
        BadWord = 0
        'Preset function as "bad data suspected" (= 3).
        ProcessShortPacket = 3

        'Set data step from Channel 1 data and add to checksum.
        If Not TestForNonHexChar(ReadBlock.Substring(0, 4)) Then
            ' Fields sit back to back at offsets 0, 4, 8 and so on up to 32, with no separators.
            ' ParseOnFly calls this only after checking that at least 39 characters are present,
            ' so every Substring below stays in range.
            Channel1(CurIndex) = Convert.ToUInt32((ReadBlock.Substring(0, 4)), 16)
            Checksum = CUShort((Checksum + Channel1(CurIndex)) And 65535L)

            'Set data step from Channel 2 data and add to checksum.
            If Not TestForNonHexChar(ReadBlock.Substring(4, 4)) Then
                Channel2(CurIndex) = Convert.ToUInt32((ReadBlock.Substring(4, 4)), 16)
                Checksum = CUShort((Checksum + Channel2(CurIndex)) And 65535L)

                'Set data step from Channel 3 data and add to checksum.
                If Not TestForNonHexChar(ReadBlock.Substring(8, 4)) Then
                    Channel3(CurIndex) = Convert.ToUInt32((ReadBlock.Substring(8, 4)), 16)
                    Checksum = CUShort((Checksum + Channel3(CurIndex)) And 65535L)

                    'Set data step from Channel 4 data and add to checksum.
                    If Not TestForNonHexChar(ReadBlock.Substring(12, 4)) Then
                        Channel4(CurIndex) = Convert.ToUInt32((ReadBlock.Substring(12, 4)), 16)
                        Checksum = CUShort((Checksum + Channel4(CurIndex)) And 65535L)

                        'Set data step from Channel 5 data and add to checksum.
                        If Not TestForNonHexChar(ReadBlock.Substring(16, 4)) Then
                            Channel5(CurIndex) = Convert.ToUInt32((ReadBlock.Substring(16, 4)), 16)
                            Checksum = CUShort((Checksum + Channel5(CurIndex)) And 65535L)

                            'Set data step from Channel 6 data and add to checksum.
                            If Not TestForNonHexChar(ReadBlock.Substring(20, 4)) Then
                                Channel6(CurIndex) = Convert.ToUInt32((ReadBlock.Substring(20, 4)), 16)
                                Checksum = CUShort((Checksum + Channel6(CurIndex)) And 65535L)

                                'Set data step from Channel 7 data and add to checksum.
                                If Not TestForNonHexChar(ReadBlock.Substring(24, 4)) Then
                                    HeartCodeTemp = Convert.ToUInt16((ReadBlock.Substring(24, 4)), 16)
                                    Channel7(CurIndex) = CUInt(HeartCodeTemp)
                                    ' In the short form, channel 7 (the heart code) and channel 8
                                    ' (the status word) are part of the checksum, unlike the long
                                    ' form.
                                    Checksum = CUShort((Checksum + HeartCodeTemp) And 65535L)

                                    'Set data step from Channel 8 data and add to checksum.
                                    If Not TestForNonHexChar(ReadBlock.Substring(28, 4)) Then
                                        XPVStatus = Convert.ToUInt32((ReadBlock.Substring(28, 4)), 16)
                                        Channel8(CurIndex) = XPVStatus
                                        Checksum = CUShort((Checksum + XPVStatus) And 65535L)

                                        'Set data step from received checksum.
                                        If Not TestForNonHexChar(ReadBlock.Substring(32, 4)) Then
                                            ' The ninth field is the received checksum. It is read
                                            ' only after all eight data fields have parsed, and
                                            ' the sum wraps at 16 bits, so &HFFFF plus &H0002
                                            ' gives &H0001.
                                            Rxchks = Convert.ToUInt32((ReadBlock.Substring(32, 4)), 16)

                                            'Test if we have a switch or heart rate monitor connected.
                                            If (HeartCodeTemp And &HF000) = &H5000 Then
                                                HeartCodeData = HeartCodeTemp
                                            Else
                                                'Clear the heart code input if any of the scenarios are not met.
                                                HeartCodeData = 0
                                            End If
                                            'Preset function as "bad checksum" (= 1).
                                            ProcessShortPacket = 1

                                            'Test the values against the received checksum.
                                            If Checksum = Rxchks Then
                                                'Set the Tachometer data step from the channel 6 data.
                                                Tachosample(CurIndex) = CUInt(Channel6(CurIndex) And &HFF&)
                                                'Set function as "valid data" (= 0).
                                                ProcessShortPacket = 0
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    'Processes packets for XPV6's.
    Private Function ProcessXPV6PlusPacket(ByVal BlockLength As Integer) As Integer
        'Packet Status Responses Available:
        '   Data flow is lost and is to be resumed.
        '   Data flow is the wrong device type or set up incorrectly.
        '   A packet information failure has occurred.
        '   The packet is correct.

        Dim LocalTemp As Boolean = False
        'Reset the bad data word count.
        BadWord = 0
        'Preset data flow as "bad data suspected" (= 3).
        ProcessXPV6PlusPacket = 3

        'Find the data length by looking for the end character.
        'If the pointer is not at the end of the packet then assume
        'corrupted data or false startup.
        If StringToChar(ReadBlock, Chr(221)).Length = BlockLength Then
            'Convert the two characters into a 12 bit value.
            LocalTemp = False
            ' Each channel is two raw bytes, high byte first, and BlockLength 8 covers four
            ' channels. If a pair is out of range, its masked value is still stored in the channel
            ' before the function returns 3.
            Channel1(CurIndex) = ConvertXPV6Data(ReadBlock.Substring(0, 1), _
                ReadBlock.Substring(1, 1), LocalTemp)
            If LocalTemp Then Exit Function

            LocalTemp = False
            'Convert the two characters into a 12 bit value.
            Channel2(CurIndex) = ConvertXPV6Data(ReadBlock.Substring(2, 1), _
                ReadBlock.Substring(3, 1), LocalTemp)
            If LocalTemp Then Exit Function

            LocalTemp = False
            'Convert the two characters into a 12 bit value.
            Channel3(CurIndex) = ConvertXPV6Data(ReadBlock.Substring(4, 1), _
                ReadBlock.Substring(5, 1), LocalTemp)
            If LocalTemp Then Exit Function

            LocalTemp = False
            'Convert the two characters into a 12 bit value.
            Channel4(CurIndex) = ConvertXPV6Data(ReadBlock.Substring(6, 1), _
                ReadBlock.Substring(7, 1), LocalTemp)
            If LocalTemp Then Exit Function

            'Data flow is working as expected and the status is returned.
            ProcessXPV6PlusPacket = 0
        End If
    End Function

    'Converts two characters from an XPV6 packet into a 12 bit value.
    Public Function ConvertXPV6Data(ByVal HighByte As String, ByVal LowByte As String, ByRef Status As Boolean) As UInteger
        Dim LocalDatum As Long
        ' The high byte times 256 plus the low byte gives the value. Chr(15) with Chr(255) gives
        ' 4095, the largest value accepted, and Chr(16) with Chr(0) gives 4096, which sets Status.
        LocalDatum = Asc(HighByte) * 256 + Asc(LowByte)

        ' The returned value is masked to 12 bits even when Status is set, so 4096 comes back as
        ' 0.
        If (LocalDatum > 4095L) Or (LocalDatum < 0L) Then
            Status = True
        Else
            Status = False
        End If
        'Return the 12 bit value.
        ConvertXPV6Data = CUInt(LocalDatum And 4095L)
    End Function

    'This subroutine checks if there has been any bad data.
    Public Function AnyBadData() As Boolean
        'Check for any bad samples.
        AnyBadData = False
        ' Slots 1 to 11 are scanned, the same range Purge(5) clears.
        For nextIndex As Integer = 1 To 11
            If BadSample(nextIndex) <> 0 Then
                AnyBadData = True
            End If
            If BadPackets(nextIndex) <> 0 Then
                AnyBadData = True
            End If
        Next

        'Check if there has been any unknown packet errors.
        If UnknownErrors <> 0 Then
            AnyBadData = True
        End If
    End Function

    'This sub starts the USB read delay timer for the duration requested.
    Private Sub WaitFor_mS(ByVal Delay As Integer)
        ' While reconnecting, the connection timer is held off until ServiceUSBReadDelay finishes.
        ' This keeps the connection check from running while a command reply is pending.
        MainForm.USB_Read_Delay.Interval = Delay
        MainForm.USB_Read_Delay.Enabled = True

        'If reconnection is occuring then hold off telling the system
        'until the timer has been activated.
        If WasConnected Then
            MainForm.USBConnectionTimer.Enabled = False
            USBReadStatus = 0
        End If
    End Sub

    'Serves the USB Read Delay timer.
    'The USB read delay is used within this the basic structure of sending device
    'a command and then reading the response at regular intervals.
    Public Sub ServiceUSBReadDelay()
        ' Read_Function, set by the last XPVn or XPV6Command call, picks the handler below. Each
        ' handler either sends the next command, which schedules another pass, or ends at 70
        ' (&H46), which calls ConnectionComplete.
        Dim LocalIndex As Integer        'Array pointer
        Dim LocalYear As Integer        'Mirror DOS year
        Dim LocalMonth As Integer       'Mirror DOS month
        Dim LocalDay As Integer         'Mirror DOS day

        LocalYear = Date.Now.Year       'Set LocalYear to DOS year
        LocalMonth = Date.Now.Month     'Set LocalMonth to DOS month
        LocalDay = Date.Now.Day         'Set LocalDay to DOS day

        ' The delay timer is one-shot. It is turned off here, and only a later WaitFor_mS, usually
        ' through XPVn, schedules the next pass.
        MainForm.USB_Read_Delay.Enabled = False        'Disable USB_Read_Delay timer
        'Read the information from the device.
        TempReadBlock = USB_read(USBReadStatus)

        'If we have correctly read from the device then add the new block
        'of data to read buffer from the device.
        If USBReadStatus = 0 Then ReadBlock = ReadBlock & TempReadBlock

        'If the device disconnects during a sequence then ensure that it is flagged as
        'disconnected even though a failing read from the device.
        If USBDisconnection Then Read_Function = 70

        'Handle the reading functions by selecting the case code from the previous command.
        Select Case Read_Function

                'Check that when the set-up is configured to request information
                'and time, everything is running normally.
            Case 193
                If Not Run_Flag Then
                    'Do nothing because we should not get here.
                End If

            Case 12
                ' The status field is the text before the first comma. StringToChar gives "" until
                ' a comma has arrived, so an incomplete reply is skipped.
                InfoStatus = StringToChar(Trim(ReadBlock), ",")
                If Trim(InfoStatus) <> "" Then
                    Call XPVnInformation(InfoStatus, DeviceBaudRate)
                End If

            Case Is = 13
                'Prepare to receive the calibration coefficients.

            Case Is = 10
                'Only perform the initialisation sequence once each time we reconnect.
                If (DeviceBaudRate = 1000000) Or (DeviceBaudRate = 500000) Then
                    'Process and if necessary update the system information every time
                    'we connect to the device but keep the previous loading parameters.
                    InfoStatus = StringToChar(Trim(ReadBlock), ",")
                    If Trim(InfoStatus) <> "" Then
                        'Disable the USB interupts.
                        ExecutingInitialisation = True

                        'Save a copy of the initialisation sequence so that it can be searched later
                        'and speed up the production process.
                        If Not NewSystemInformation Then
                            ' The first reply after a reset is kept in SystemInformationString.
                            ' NewSystemInformation stops later replies from overwriting it until
                            ' ResetDeviceFlags clears the flag.
                            SystemInformationString = ReadBlock
                            NewSystemInformation = True
                        End If
                        If Not XPVnInformation(InfoStatus, DeviceBaudRate) Then
                            'If the Information process fails then repeat the system description
                            'command and return to this function.
                            Call XPVn(255, DeviceBaudRate)
                            'Check that the PCB options have been read.
                        ElseIf PCB_Options = "" Then
                            'If not then send the command again.
                            Call XPVn(255, DeviceBaudRate)
                        Else
                            'Read the calibration information from the device.
                            Call XPVn(20, DeviceBaudRate)
                        End If
                    End If
                End If

                'If the XPV6 is connected then read the serial number.
                If DeviceBaudRate = 115000 Then
                    'If the length of the data block is less then 5 characters, then count
                    'another initialisation attempt, otherwise extract the ID data from the XPV6.
                    If ReadBlock.Length < 5 Then
                        ' At 115000, a reply under five characters counts one attempt here and
                        ' another in XPVn case 10 below. Each failed pass at this rate therefore
                        ' adds two to the counter.
                        InitialisationTryCounter += 1
                        'Enable the USB interupts because we have not finished carrying out
                        'the electronic serial number and therefore pre-programmed settings.
                        ExecutingInitialisation = False

                        'If the first character is ASCII 223 Then the pre-programmed
                        'information will be processed.
                    Else
                        ' An XPV6 reply starts with Chr(223), the same ID byte value that
                        ' TestSerialNumber and TestVersionNumber check. At least five characters
                        ' are present at this point, as GetXPV6IdBlock requires.
                        If ReadBlock.Substring(0, 1) = Chr(223) Then
                            XPV6Found = True
                            'Disable the USB interupts because we have not finished carrying out
                            'the electronic serial number and therefore pre-programmed settings.
                            ExecutingInitialisation = True

                            'Save a copy of the ID block so that it can be searched later.
                            'This speeds up the production process.
                            If Not NewSystemInformation Then
                                Call GetXPV6IdBlock()
                                SystemInformationString = DisplayHexByte(XPV6IdBytes(1)) & DisplayHexByte(XPV6IdBytes(2)) & DisplayHexByte(XPV6IdBytes(3)) & DisplayHexByte(XPV6IdBytes(4)) & DisplayHexByte(XPV6IdBytes(5))
                                SerialNumber = GetXPV6SerialNumber(ReadBlock)
                                VersionNumber = GetXPV6VersionNumber(ReadBlock)
                                NewSystemInformation = True
                            End If
                            'Set the options list to the preset XPV6 options.
                            ManufacturerName = Manuf(1)
                            ModelNumber = Model(1)
                            Copyright = ""
                            PCB_Options = "12578ACEHIKMORSU"

                            'Complete the connection.
                            Call XPVn(70, DeviceBaudRate)
                        End If
                    End If
                End If

                'If the initialisation procedure is not complete then request
                'the system information again.
                If Not ExecutingInitialisation And Read_Function = 10 Then
                    ' The request is repeated unless an initialisation is under way or this pass
                    ' has already sent a command (a reset clears the flag). After more
                    ' than three attempts the port is closed and TryNewDevice moves to the next
                    ' rate, and its &HFF reset runs ResetDeviceFlags, which sets the counter back
                    ' to zero.
                    Call XPVn(10, DeviceBaudRate)

                    'If we try and initialise more than 3 times then we swap to another data rate.
                    If InitialisationTryCounter > 3 Then
                        'Close the USB port that was failing.
                        Call Close_USB_Port()
                        'Try the next data rate.
                        Call TryNewDevice(DeviceBaudRate)
                    End If
                End If

            Case Is = 20
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    'Check if the data needs to be updated.
                    If Not XPVn_Cal_Data() Then
                        'If the information processing fails then we re-send the command.
                        Call XPVn(255, DeviceBaudRate)
                    Else
                        'Complete the connection.
                        Call XPVn(70, DeviceBaudRate)
                    End If
                End If

                'Check if there is an awake indicator in the return data.
            Case 25
                If StringToChar(Trim(ReadBlock), ",") <> "XPV7 AWAKE" Then
                    AutoCheckOfXPV7 = False
                Else
                    AutoCheckOfXPV7 = True
                End If

            Case 43
                ADClock = Trim(ReadBlock)
                'Test the Clock value is longer than 3 bytes.
                If ADClock.Length > 3 Then
                    UpdateADCLock = False
                    'Clears the read buffer so when we check for the 10 sec update
                    'of the clock we find it only when it increments.
                    ReadBlock = ""
                    Call XPVn(43, DeviceBaudRate)

                Else
                    UpdateADCLock = True
                    Call XPVn(70, DeviceBaudRate)
                End If

            Case &HFA
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    XPVn(10, DeviceBaudRate)
                    WaitFor_mS(10)
                End If

            Case 56
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    Call XPVn(57, DeviceBaudRate)
                    WaitFor_mS(10)
                End If

            Case 57
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                End If

            Case &H5
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    Call XPVn(10, DeviceBaudRate)
                    'Wait until we are ready.
                    WaitFor_mS(10)
                End If

            Case &HFC
                Read_Function = 252
            Case &HFF
                ' This is the reset sequence. &HFF drives the reset line low and moves to &HFE,
                ' &HFE drives it high and moves to &HFD, and &HFD allows 500 ms for start-up. Each
                ' step reschedules this handler.
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    Read_Function = 254
                    'Send a low pulse to reset the device.
                    Call USB_Reset_Line(False)
                    WaitFor_mS(10)
                End If
            Case &HFE
                Read_Function = 253
                Call USB_Reset_Line(True)
                WaitFor_mS(10)

            Case &HFD
                'Allow time for the device to start up.
                Read_Function = 250
                WaitFor_mS(500)
            Case &HFB
                Open_USB_Device(DeviceBaudRate)
                Purge(2)
                Read_Function = 250
                WaitFor_mS(50)

            Case Is = 40
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    Open_USB_Device(DeviceBaudRate)
                    'Send the B instruction to the device.
                    Read_Function = 41
                    UsbWriteFlag = True
                    USB_write("B" & CarriageReturn)
                    WaitFor_mS(1000)
                End If

            Case Is = 55
                XPVn(255, DeviceBaudRate)

            Case Is = 51
                If USBDisconnection Then
                    Call XPVn(70, DeviceBaudRate)
                Else
                    'Read the next block of 256 EEPROM values.
                    For LocalIndex = 0 To 255
                        ' Each pass reads 256 comma-separated values into EEDATA starting at
                        ' EEBLOCK * 256. Val turns a missing field into 0, and CByte throws on a
                        ' value above 255.
                        EEDATA(LocalIndex + (EEBLOCK * 256)) = CByte(Val(StringToChar(ReadBlock, ",")))
                        ReadBlock = StringAfterChar(ReadBlock, ",")
                    Next
                    EEBLOCK += 1
                    Call XPVn(51, DeviceBaudRate)
                End If

            Case 52
                Read_Function = 70
                WaitFor_mS(10)

            Case Is = &H46
                'Indicate that the connection is complete.
                MainForm.ConnectionComplete()

                'Write the system information back to the device.
            Case 61
                ' This is the write-back chain: VM (61), VT (60), VY (62), VV (63), VS (64), VR
                ' (65), then case 13 reads the system information back. VN (66) is not part of the
                ' chain.
                XPVn(60, DeviceBaudRate)

            Case 60
                XPVn(62, DeviceBaudRate)

            Case 62
                XPVn(63, DeviceBaudRate)

            Case 63
                XPVn(64, DeviceBaudRate)

            Case 64
                XPVn(65, DeviceBaudRate)

            Case 65
                XPVn(13, DeviceBaudRate)

            Case 90

            Case Is = 42
            Case Is = 58
            Case Is = 66
        End Select 'Only one line to add for each new function.

        'Indicate that we are available to read from the device again.
        If WasConnected Then MainForm.USBConnectionTimer.Enabled = True
    End Sub

    'This function translates the password according to the
    'changing parity of the digits and sets the serial
    'number sum if the password calculation is complete
    Public Function TranslatePassword(ByVal strng As String, ByRef SerNumSum As Integer) As String
        'Mirror the calling string.
        Dim StringPtr As Integer = strng.Length
        'Character holder.
        Dim SingleChar As String, XlatedChar As String
        'Index of the string.
        Dim StringIndex As Integer = 0, DigitCount As Integer = 0
        'Clear string before writing.

        TranslatePassword = ""
        ' Digits are not copied; they are only counted. Each mapped letter is translated by
        ' XlateChar and lower-cased if an odd number of digits came just before it, then the count
        ' restarts. Unmapped characters are skipped and leave the count alone, so "1Cz" gives
        ' "ph".
        While StringIndex < StringPtr
            'Take the next character.
            SingleChar = strng.Substring(StringIndex, 1)
            'Check the range of the character.
            If Asc(SingleChar) >= 48 And Asc(SingleChar) <= 57 Then
                'This indicates that the character is one of the ten digits in ASCII code.
                'Process the future characters according to the new parity.
                DigitCount += 1
                'Increment the count.
                StringIndex += 1
            Else
                'Translate the character according to the previous number of digits.
                If XlateChar(SingleChar) <> "" Then
                    XlatedChar = LowerString(XlateChar(SingleChar), DigitCount)
                    'If the character exists then add it to the translated password.
                    If XlatedChar <> "" Then
                        TranslatePassword &= XlatedChar
                        DigitCount = 0
                    End If
                End If
                'Increment the count.
                StringIndex += 1
            End If

            'If the password matches then read the serial number sum from the rest of the string.
            If SerialNumberSpecificPassword = TranslatePassword Then
                ' Once the translated text equals SerialNumberSpecificPassword, everything after
                ' the current character is read as a hex Int16 into SerNumSum and the loop ends.
                ' "FFFF" reads as -1, and a tail that is not hex throws FormatException.
                If StringPtr > StringIndex Then
                    SerNumSum = Convert.ToInt16(strng.Substring(StringIndex, StringPtr - StringIndex), 16)
                End If
                StringIndex = StringPtr
            End If
        End While
    End Function

    'This function converts the string to lower case if the count is odd.
    Private Function LowerString(ByVal strng As String, ByVal Count As Integer) As String
        ' Only the lowest bit of Count matters, so counts of 1 and 3 lower-case the text while 0
        ' and 2 leave it as it is.
        LowerString = strng
        'Check if the count is odd.
        If (Count And &H1) <> 0 Then

            'Move the characters to lower case.
            LowerString = LCase(strng)
        End If
    End Function

    'This function takes a character and translates the password, if possible.
    'If the Parameter passed to the function is not one of the checked characters
    'Then a null string is returned.
    Private Function XlateChar(ByVal Scharin As String) As String

        XlateChar = ""
        ' Each output letter has four input letters, and upper case maps only to upper case. Any
        ' other character, digits included, returns "".
        Select Case Scharin
            Case "c", "q", "w", "v"
                XlateChar = "p"
            Case "z", "i", "j", "k"
                XlateChar = "h"
            Case "b", "s", "t", "u"
                XlateChar = "r"
            Case "p", "n", "m", "l"
                XlateChar = "o"
            Case "h", "f", "e", "d"
                XlateChar = "g"
            Case "o", "y", "x", "a"
                XlateChar = "z"
            Case "C", "Q", "W", "V"
                XlateChar = "P"
            Case "Z", "I", "J", "K"
                XlateChar = "H"
            Case "B", "S", "T", "U"
                XlateChar = "R"
            Case "P", "N", "M", "L"
                XlateChar = "O"
            Case "H", "F", "E", "D"
                XlateChar = "G"
            Case "O", "Y", "X", "A"
                XlateChar = "Z"
        End Select
    End Function

    'This subroutine sets up the device to run at the next baud rate.
    Private Sub TryNewDevice(ByVal TryBaudRate As Integer)
        'The command to start the outputting of the device information varies
        'depending on what data rate is used.
        Select Case TryBaudRate
            'Once we are unable to find the device at 1 Mbaud then swap to 500 kbaud.
            Case 1000000
                ' Rates cycle from 1000000 to 500000 to 115000 and back to 1000000. Any other rate
                ' leaves DeviceBaudRate and the request command as they were.
                DeviceBaudRate = 500000
                ReadSystemInformation = XPVnReadSystemInfo

                'Once we are unable to find the device at 500 kbaud then swap to 115 kbaud.
            Case 500000
                DeviceBaudRate = 115000
                ReadSystemInformation = Chr(&HCF)

                'Once we are unable to find the device at 115 kbaud then
                'start again at 1 Mbaud.
            Case 115000
                DeviceBaudRate = 1000000
                ReadSystemInformation = XPVnReadSystemInfo
        End Select

        'Reset the device at the selected baud rate.
        XPVn(255, DeviceBaudRate)
    End Sub

    'This function takes a data rate in bits per second, and returns a string showing the
    'baud rate.
    Private Function USBBitRateString(ByVal BitRate As Integer) As String
        ' Integer division truncates, so 115000 gives "115 kbps" and 1500000 gives "1 Mbps". A
        ' negative rate gives "ERROR" and zero gives Undefined.
        USBBitRateString = "ERROR"
        If BitRate < 0 Then Exit Function
        USBBitRateString = Undefined
        If BitRate = 0 Then Exit Function

        'Test if the bit rate is in Mega bits per second.
        If BitRate \ 1000000 >= 1 Then
            USBBitRateString = CStr(BitRate \ 1000000) & " Mbps"
        Else
            'Test if the bit rate is in kilo bits per second.
            If BitRate \ 1000 >= 1 Then
                USBBitRateString = CStr(BitRate \ 1000) & " kbps"
            Else
                'Otherwise, just display the bit rate in bits per second.
                USBBitRateString = CStr(BitRate) & " bps"
            End If
        End If
    End Function

    Public Sub Disconnected()
        'Indicate that a test is no longer running.
        Run_Flag = False
        'Stop any incoming USB data.
        MainForm.USB_Read_Period.Enabled = False
        ' Both read timers stop, so no read runs against a port that has gone.
        MainForm.USB_Read_Delay.Enabled = False
    End Sub

    'This function returns a product code from a product string.
    Public Function GetProductCode(ByVal ProductString As String) As Integer
        GetProductCode = 0

        'Compare the product string with a product name and then if the two are
        'found to be the same return the index of the product name.
        For nextIndex As Integer = 1 To 17
            ' Every entry is compared, so a name listed twice returns its last index, and no match
            ' returns 0.
            If ProductName(nextIndex) = ProductString Then
                GetProductCode = nextIndex
            End If
        Next
    End Function

    'This function is used to enable and disable the channel that is under test.
    Public Function SetChannelEnables(ByVal ChNum As Integer) As Boolean
        'If the device is an XPV7-5 then channel 5 is disabled.
        If OptionList(13) Then
            ' Option 13 is tested before option 10, so a device with both disables only channel 5.
            If ChNum = 5 Then
                Return False
            Else
                Return True
            End If
            'If the device is an XPV7A-6 then all channels are enabled.
        ElseIf OptionList(10) Then
            Return True
        Else
            'Otherwise, only channel 5 is enabled.
            If ChNum = 5 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    'SelectSystem(n): Select the current system available for 1-N.
    Public Sub SelectSystem(ByVal Dcode As Integer)
        ' Each case must match the pattern OptionToDevice tests for the same code, so a change
        ' here needs the same change there. After the table, a device without option 7 but with
        ' option 14 loses option 11, so code 15 ends with option 11 off although its row sets it.
        ' Codes outside 1 to 17 change only that final adjustment.
        Select Case Dcode 'Add one line to this for each new system with parameters following.
            Case 2, 3, 4
                OptionList(1) = True    'Gr/MC
                OptionList(2) = True    'D to A out
                OptionList(3) = False   'Acceleration
                OptionList(4) = True    'XPV6
                OptionList(5) = True    'ADC Clk
                OptionList(6) = False   'Burn Out
                OptionList(7) = False   'XPV7A-1/2
                OptionList(8) = False   'Displacement
                OptionList(9) = True    'Tachometer
                OptionList(10) = False  'XPV7A-6
                OptionList(11) = False  'Heart Rate
                OptionList(12) = False  '600 Hz A/D
                OptionList(13) = False  'XPV7-5
                OptionList(14) = False  '1000 Hz
                OptionList(15) = False  'XPV8
                OptionList(16) = False  '1 MHz USB
            Case 5
                OptionList(1) = False
                OptionList(2) = True
                OptionList(3) = False
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = False
                OptionList(8) = False
                OptionList(9) = True
                OptionList(10) = False
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = False
                OptionList(15) = False
                OptionList(16) = False
            Case 6
                OptionList(1) = False
                OptionList(2) = True
                OptionList(3) = False
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = False
                OptionList(8) = False
                OptionList(9) = True
                OptionList(10) = True
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = False
                OptionList(15) = False
                OptionList(16) = False
            Case 7
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = False
                OptionList(8) = False
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = True
                OptionList(14) = False
                OptionList(15) = False
                OptionList(16) = False
            Case 8
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = False
                OptionList(8) = True
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = False
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = False
                OptionList(15) = False
                OptionList(16) = False
            Case 9
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = False
                OptionList(8) = True
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = False
                OptionList(12) = True
                OptionList(13) = False
                OptionList(14) = False
                OptionList(15) = False
                OptionList(16) = False
            Case 10
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = True
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = False
                OptionList(12) = True
                OptionList(13) = False
                OptionList(14) = True
                OptionList(15) = False
                OptionList(16) = False
            Case 11
                OptionList(1) = False
                OptionList(2) = True
                OptionList(3) = False
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = False
                OptionList(9) = True
                OptionList(10) = False
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = True
                OptionList(15) = False
                OptionList(16) = False
            Case 12
                OptionList(1) = False
                OptionList(2) = True
                OptionList(3) = False
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = False
                OptionList(9) = True
                OptionList(10) = True
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = True
                OptionList(15) = False
                OptionList(16) = False
            Case 13
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = False
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = True
                OptionList(14) = True
                OptionList(15) = False
                OptionList(16) = False
            Case 14
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = True
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = False
                OptionList(12) = True
                OptionList(13) = False
                OptionList(14) = True
                OptionList(15) = True
                OptionList(16) = False
            Case 15
                OptionList(1) = False
                OptionList(2) = True
                OptionList(3) = False
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = False
                OptionList(8) = False
                OptionList(9) = True
                OptionList(10) = False
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = True
                OptionList(15) = True
                OptionList(16) = False
            Case 16
                OptionList(1) = False
                OptionList(2) = True
                OptionList(3) = False
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = False
                OptionList(9) = True
                OptionList(10) = True
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = False
                OptionList(14) = True
                OptionList(15) = True
                OptionList(16) = False
            Case 17
                OptionList(1) = True
                OptionList(2) = True
                OptionList(3) = True
                OptionList(4) = False
                OptionList(5) = True
                OptionList(6) = False
                OptionList(7) = True
                OptionList(8) = False
                OptionList(9) = False
                OptionList(10) = True
                OptionList(11) = True
                OptionList(12) = False
                OptionList(13) = True
                OptionList(14) = True
                OptionList(15) = True
                OptionList(16) = False
            Case 1
                OptionList(1) = True    'Force/MC
                OptionList(2) = True    'D to A out
                OptionList(3) = False   'Acceleration
                OptionList(4) = False   'XPV6
                OptionList(5) = True    'ADC Clk
                OptionList(6) = False   'Burn Out
                OptionList(7) = True    'XPV7A-1/2
                OptionList(8) = True    'Displacement
                OptionList(9) = False   'Tachometer
                OptionList(10) = True   'XPV7A-6
                OptionList(11) = False  'Heart Rate
                OptionList(12) = True   '600 Hz A/D
                OptionList(13) = False  'XPV7-5
                OptionList(14) = True   '1000 Hz
                OptionList(15) = True   'XPV8
                OptionList(16) = False  '1 MHz USB
        End Select

        'Adjust system options for the heart rate monitor option.
        If Not OptionList(7) And OptionList(14) Then OptionList(11) = False
    End Sub

    'This function converts between the device option number and the XPV6 option number.
    Public Function OptionToDevice(ByVal XPV6Type As Integer) As Integer
        'If we have an XPV6 then convert to Dcode 2, 3 or 4.
        'Otherwise, select the Dcode from the option list.
        OptionToDevice = -6
        ' Order matters: an XPV6 wins first, then disconnection (-3), no device (-5), an
        ' unconfigured EEPROM (-2) and an illegal write (-1). Any other combination that matches
        ' no row below returns -6.
        If XPV6Found Then
            ' XPV6Type values 3 and 4 map to themselves, and every other value gives 2.
            Select Case XPV6Type
                Case 3
                    OptionToDevice = 3
                Case 4
                    OptionToDevice = 4
                Case Else
                    OptionToDevice = 2
            End Select
        Else
            'If the USB device is disconnected then Set the ADevice code to -3.
            If USBDisconnection Then
                OptionToDevice = -3
                'If no device has been connected then Set the ADevice code to -5.
            ElseIf Not XPVnFound Then
                OptionToDevice = -5
            Else
                'If the USB device is not configured then Set the ADevice code to -2.
                If XPVnNotConfigured Then
                    OptionToDevice = -2
                Else
                    'If an illegal write has been carried out then Set the ADevice code to -1.
                    If IllegalWrite Then
                        OptionToDevice = -1
                    Else
                        ' Each row mirrors the SelectSystem case with the same code. Rows 5 and 6
                        ' differ only in option 10; 11 and 12 add option 14, and 15 and 16 add
                        ' options 14 and 15.
                        If PreProg Then
                            If OptionList(1) And Not OptionList(8) And Not OptionList(9) And OptionList(13) And Not OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 7
                                Exit Function
                            End If
                            If OptionList(1) And Not OptionList(8) And Not OptionList(9) And OptionList(13) And OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 13
                                Exit Function
                            End If
                            If OptionList(1) And Not OptionList(8) And Not OptionList(9) And OptionList(13) And OptionList(14) And OptionList(15) Then
                                OptionToDevice = 17
                                Exit Function
                            End If
                            If Not OptionList(1) And Not OptionList(8) And OptionList(9) And Not OptionList(10) And Not OptionList(13) And Not OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 5
                                Exit Function
                            End If
                            If Not OptionList(1) And Not OptionList(8) And OptionList(9) And Not OptionList(10) And Not OptionList(13) And OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 11
                                Exit Function
                            End If
                            If Not OptionList(1) And Not OptionList(8) And OptionList(9) And Not OptionList(10) And Not OptionList(13) And OptionList(14) And OptionList(15) Then
                                OptionToDevice = 15
                                Exit Function
                            End If
                            If Not OptionList(1) And Not OptionList(8) And OptionList(9) And OptionList(10) And Not OptionList(13) And Not OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 6
                                Exit Function
                            End If
                            If Not OptionList(1) And Not OptionList(8) And OptionList(9) And OptionList(10) And Not OptionList(13) And OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 12
                                Exit Function
                            End If
                            If Not OptionList(1) And Not OptionList(8) And OptionList(9) And OptionList(10) And Not OptionList(13) And OptionList(14) And OptionList(15) Then
                                OptionToDevice = 16
                                Exit Function
                            End If
                            If OptionList(1) And OptionList(8) And Not OptionList(9) And Not OptionList(12) And Not OptionList(13) And Not OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 8
                                Exit Function
                            End If
                            If OptionList(1) And OptionList(8) And Not OptionList(9) And OptionList(12) And Not OptionList(13) And Not OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 9
                                Exit Function
                            End If
                            If OptionList(1) And OptionList(8) And Not OptionList(9) And Not OptionList(13) And OptionList(14) And Not OptionList(15) Then
                                OptionToDevice = 10
                                Exit Function
                            End If
                            If OptionList(1) And OptionList(8) And Not OptionList(9) And Not OptionList(13) And OptionList(14) And OptionList(15) Then
                                OptionToDevice = 14
                                Exit Function
                            End If
                        End If
                        'If an illegal write has been carried out then set code to -1.
                        If IllegalWrite Then
                            OptionToDevice = -1
                        End If
                    End If
                End If
            End If
        End If
    End Function

    'This subroutine sends a command to the XPVn device and logs it.
    Public Sub SendDataToXPVn(ByVal OutputString As String)
        'We have started writing to the XPVn device from the computer.
        UsbWrittenFlag = True

        'If no device has been found then restart the device
        'when the restart counter has run out.
        If Device = -5 Then
            ' With no device found, every send is preceded by an &HFF reset once RestartCounter
            ' has dropped below zero. XPVn case 10 lowers that counter on each request.
            If RestartCounter < 0 Then Call XPVn(255, DeviceBaudRate)

            USB_write(OutputString)
            LogData(True, OutputString)
        Else
            'Send the requested command.
            USB_write(OutputString)
            LogData(True, OutputString)
        End If
    End Sub

    'This subroutine logs the commands and system communications.
    Public Sub LogData(ByVal Direction As Boolean, ByRef Strng As String)
        'Check if the logging flag is set.
        If LoggingFlag Then
            ' Only sent text is logged; a False direction adds nothing.
            If Direction Then
                'The Direction is True then data is being sent from the computer.
                'Character string heading the data packet.
                LogString &= ShowTxD & ShowTransmittedData(Strng)
            Else
                'The Direction is False then data is being received from the
                'device.
            End If
        End If
    End Sub

    'This function re-encodes the transmitted data so that it is recorded with
    'the control codes expanded so they make sense to non-programmers.
    Public Function ShowTransmittedData(ByVal OutputString As String) As String
        Dim StringLength As Integer

        ShowTransmittedData = ""
        ' Printable ASCII from 0x20 to 0x7E is copied as it is, 0x80 and above becomes <0x..>, and
        ' codes below 0x20 and 0x7F go through ControlCode. So "A" & Chr(13) & Chr(200) is logged
        ' as "A<cr><0xC8>".
        For StringLength = 0 To OutputString.Length - 1
            'If we are sending control codes then expand them.
            If Asc(OutputString.Substring(StringLength, 1)) >= &H20 And Asc(OutputString.Substring(StringLength, 1)) <> &H7F Then
                If Asc(OutputString.Substring(StringLength, 1)) < &H80 Then
                    ShowTransmittedData &= OutputString.Substring(StringLength, 1)
                Else
                    ShowTransmittedData &= DisplayHexByte(Asc(OutputString.Substring(StringLength, 1)))
                End If

                'Otherwise, just record the custom control codes.
            Else
                ShowTransmittedData &= ControlCode(Asc(OutputString.Substring(StringLength, 1)))
            End If
        Next
    End Function

    'Sends the commands to the device at the chosen baud rate.
    Public Sub XPVn(ByVal Function_Type As Integer, ByVal LocalBaudRate As Integer)
        'Send the XPV6 commands directly to the XPV6 when no test is running.
        If XPV6Found Then
            If Not Run_Flag Then
                ' Codes &HC0 up to &HCE reach the XPV6 only while Run_Flag is False. Their second
                ' argument is the command's data, not a rate.
                If Function_Type >= &HC0 And Function_Type < &HCF Then
                    XPV6Command(Function_Type, LocalBaudRate)
                Else
                    If Function_Type >= &HC1 And Function_Type < &HC8 Then
                        XPV6Command(Function_Type, LocalBaudRate)
                    End If
                    If Function_Type >= &HCB And Function_Type < &HCE Then
                        XPV6Command(Function_Type, LocalBaudRate)
                    End If
                End If
            End If
        End If

        ' For function 90 and the XPV6 codes &HC0 to &HCE the second argument carries the command's
        ' data rather than a data rate. That is why the port is not reopened with it and
        ' DeviceBaudRate is left alone.
        If Function_Type <> 90 And Not (Function_Type >= &HC0 And Function_Type < &HCF) Then
            'Open the USB device at the specified data rate.
            Call Open_USB_Device(LocalBaudRate)
            'Change to the baud rate that has been selected.
            DeviceBaudRate = LocalBaudRate
        End If

        'Send the process flow to the required for the relevant device.
        Read_Function = Function_Type

        'Always purge the ports and buffers at the start-up of a new command.
        Call Purge(2)
        'Always return to Case 70 when an XPVn disconnection is recorded.
        If USBDisconnection Then
            If Function_Type = 70 Then
                WaitFor_mS(10)
                Exit Sub
            End If
        End If
        'Start a new command depending on the function_type state.
        Select Case Function_Type
            Case 90
                'Send the analogue output data to the device.
                Read_Function = 90
                ' Str puts a space before a non-negative number and Trim removes it, so 2048 is
                ' sent as "2048" followed by CarriageReturn. CShort limits the value to
                ' -32768..32767.
                SendDataToXPVn(XPVnSendDAdata & Trim(Str(CShort(LocalBaudRate))) & CarriageReturn)
                If Not Run_Flag Then
                    WaitFor_mS(50)  'Suspect for bad synchronisation and crashing.
                End If

            Case 70
                WaitFor_mS(10)

            Case Is = 13
                Read_PCB_Info = True
                'Request the system information.
                GotXPVnSystemInfo = False
                SendDataToXPVn(ReadSystemInformation)
                WaitFor_mS(600)

            Case Is = 12
                Read_PCB_Info = True
                'Request the system information.
                GotXPVnSystemInfo = False
                SendDataToXPVn(ReadSystemInformation)
                WaitFor_mS(600)

            Case Is = 10
                ' Each request counts one initialisation attempt and lowers RestartCounter.
                ' ServiceUSBReadDelay changes rate once the count passes three.
                InitialisationTryCounter += 1
                Read_PCB_Info = True
                'Request the system information.
                GotXPVnSystemInfo = False
                SendDataToXPVn(ReadSystemInformation)
                RestartCounter = RestartCounter - 1
                WaitFor_mS(600)

            Case Is = 20
                'Request the calibration information.
                GotXPV7CalInfo = False
                SendDataToXPVn(XPVnReadCalInfo)
                WaitFor_mS(600)

            Case Is = 43
                'Request the A/D clock.
                UpdateADCLock = False
                SendDataToXPVn(XPVnReadADClock)
                WaitFor_mS(150)

            Case Is = 30
                'Resets the tachometer to zero.
                SendDataToXPVn(XPVnTachoReset)
                WaitFor_mS(50)

            Case Is = 27
                'Starts the burn out test.
                SendDataToXPVn(XPVnBurnOutTest)
                WaitFor_mS(500)

            Case Is = 25
                'Sends the command to check if the XPV7 is awake.
                AutoCheckOfXPV7 = False
                SendDataToXPVn(XPVnIsItAwake)
                WaitFor_mS(50)

                'Turns the burn out mode on.
            Case Is = 28
                SendDataToXPVn(XPVnBurnOutOn)
                WaitFor_mS(50)

                'Sends the sample limit command.
            Case Is = 42
                SendDataToXPVn(XPVnSampleLimit)
                WaitFor_mS(50)

            Case Is = 56
                Open_USB_Device(DeviceBaudRate)
                SendDataToXPVn("W*" & CarriageReturn)
                WaitFor_mS(20)

            Case Is = 57    ' Send cancel initiate command.
                Open_USB_Device(DeviceBaudRate)
                SendDataToXPVn(ChrW(&H57) & Chr(88) & CarriageReturn)
                WaitFor_mS(20)

            Case Is = 5 ' Sends Clock update command pattern to XPV7.
                Open_USB_Device(DeviceBaudRate)
                USB_write("XC" & CarriageReturn)
                WaitFor_mS(20)

            ' Start-up resets the flags, purges the buffers, reopens the port at LocalBaudRate and
            ' raises the reset line. ServiceUSBReadDelay case &HFF continues the sequence 200 ms
            ' later.
            Case Is = &HFF 'This is the startup (the sync pulse).
                'Reset the device flags.
                ResetDeviceFlags()
                'Clear all the data from the buffers.
                Purge(2)
                Open_USB_Device(LocalBaudRate)
                'Send a high pulse to reset the device.
                USB_Reset_Line(True)
                WaitFor_mS(200)

            ' Closing resets the flags and pulls the reset line low, then frees the port. The 200
            ' ms wait still schedules one pass, and that pass only sets Read_Function again.
            Case Is = &HFC
                Read_Function = 252
                ResetDeviceFlags()
                'Send a low pulse to reset the device.
                USB_Reset_Line(False)
                WaitFor_mS(200)

                'Free up the USB port when closing.
                Purge(0)
                Call Close_USB_Port()

            Case Is = 50
                'Start reading the EEPROM.
                EEBLOCK = 0
                Read_Function = 51
                SendDataToXPVn(XPVnEEPROMRead)
                WaitFor_mS(50)

                'Sends a read data command for every block of 256 data starting at 0000.
            Case Is = 51
                ' Blocks are requested while EEBLOCK is below 16. That is 16 blocks of 256,
                ' filling EEDATA indexes 0 to 4095.
                If EEBLOCK < 16 Then
                    SendDataToXPVn(XPVnEEPROMReading)
                Else
                    Read_Function = 52
                End If

                'Construct the system information string back into the device.
                'This includes manufacturer, model number, version number, image type and serial number.
            Case Is = 60
                ' Each write-back command takes its value from SystemInfoString, and the index
                ' used does not follow the case number.
                SendDataToXPVn("VT=" & (SystemInfoString(2)) & CarriageReturn)
                WaitFor_mS(30)

            Case Is = 61
                SendDataToXPVn("VM=" & (SystemInfoString(3)) & CarriageReturn)
                WaitFor_mS(30)

            Case Is = 62
                SendDataToXPVn("VY=" & (SystemInfoString(7)) & CarriageReturn)
                WaitFor_mS(40)

            Case Is = 63
                SendDataToXPVn("VV=" & (SystemInfoString(4)) & CarriageReturn)
                WaitFor_mS(20)

            Case Is = 64
                SendDataToXPVn("VS=" & (SystemInfoString(5)) & CarriageReturn)
                WaitFor_mS(30)

            Case Is = 65
                SendDataToXPVn("VR=" & (SystemInfoString(1)) & CarriageReturn)
                WaitFor_mS(20)

            Case Is = 66
                SendDataToXPVn("VN=" & (SystemInfoString(6)) & CarriageReturn)
                WaitFor_mS(30)

            Case Is = 58
                SendDataToXPVn("WI" & CarriageReturn)
                WaitFor_mS(2500)
        End Select
    End Sub

    'Package allowing XPV6 to send all instructions.
    'Valid for XPV6 option only; check option list data during the use of this command.
    Public Sub XPV6Command(ByVal XPCommand As Integer, ByVal XPdata As Integer)
        ' Data above 255 is split and sent high byte first, so 1000 goes out as 3 and then 232.
        ' Values from 0 to 255 go as one byte, so a 0 still sends a null data byte for the codes
        ' that carry data.
        Dim SecondData As Integer = 0

        'Split the data into two bytes if it is greater than one byte.
        If XPdata > 255 Then
            SecondData = XPdata \ 256
            XPdata = XPdata And 255
        End If

        Read_Function = XPCommand
        Purge(1)
        Purge(2)

        'Always return to Case 70 when an XPVn disconnection is recorded.
        If USBDisconnection Then
            If XPCommand = 70 Then
                WaitFor_mS(10)
                Exit Sub
            End If
        End If
        'Preventing a command being sent if device is running avoids data corruptions.
        Select Case XPCommand
            Case 70

                WaitFor_mS(10)

            ' These codes go out with no data byte. Codes 194, 195 and 203 to 205 below carry one
            ' or two data bytes, and any other code is dropped after the purge with nothing
            ' written.
            Case 192 To 193, 196 To 202
                SendDataToXPVn(Chr(CByte(XPCommand)))
                ' The wait is started only outside a test, so no delayed read is scheduled while
                ' streaming. During a test the reads come from the streaming timer.
                If Not Run_Flag Then
                    WaitFor_mS(100)  ' USB write time limited to max of 2.57 per 6 bytes.
                End If

            Case 194 To 195, 203 To 205
                If SecondData = 0 Then
                    SendDataToXPVn(Chr(CByte(XPCommand)) & Chr(CByte(XPdata)))
                Else
                    SendDataToXPVn(Chr(CByte(XPCommand)) & Chr(CByte(SecondData)) & Chr(CByte(XPdata)))
                End If
                If Not Run_Flag Then
                    WaitFor_mS(100)  ' USB write time limited to max of 2.57 per 6 bytes.
                End If
        End Select

    End Sub

    'This function returns the XPVn device based on the Dcode.
    Public Function DeviceToModelNumber(ByVal Dcode As Integer) As String
        DeviceToModelNumber = "ERROR"
        Select Case Dcode
            ' These code ranges match DeviceToManufacturer: 2 to 4 use entry 1, 5 to 13 entry 2
            ' and 14 to 17 entry 3. Other codes give "ERROR".
            Case -2 'Key XPV7 and XPVn.
                DeviceToModelNumber = ModelNumber
            Case 2 To 4 'XPV6 and XPV3.
                DeviceToModelNumber = Model(1)
            Case 5 To 13 'XPV7.
                DeviceToModelNumber = Model(2)
            Case 14 To 17 'XPV8.
                DeviceToModelNumber = Model(3)
        End Select
    End Function

    'This function gets the first part of the device name.
    Public Function GetShortDeviceName(ByVal Dcode As Integer) As String
        GetShortDeviceName = DeviceToProduct(Dcode)
        Select Case Dcode
            Case 2 To 17
                ' This takes the text before the comma, so code 9 gives "400S" and a name without
                ' a comma gives "".
                GetShortDeviceName = StringToChar(ProductName(Dcode), ",")
            Case -5
                GetShortDeviceName = "NO USB DEVICE FOUND"
            Case -4
                GetShortDeviceName = "USB DEVICE CONNECTED"
            Case -3
                GetShortDeviceName = "USB DEVICE DISCONNECTED"
        End Select
    End Function

    'This function gets the product string from the product name.
    Public Function DeviceToProduct(ByVal DCode As Integer) As String
        DeviceToProduct = BadData
        Select Case DCode
            Case -6
                DeviceToProduct = "UNEXPECTED ERROR"
            Case -5
                DeviceToProduct = "DEVICE NOT FOUND"
            Case -4
                DeviceToProduct = "DEVICE CONNECTED"
            Case -3
                DeviceToProduct = "DEVICE DISCONNECTED"
            Case -2
                'The key product has not been allocated to an XPV7.
                If Not OptionList(15) Then
                    DeviceToProduct = Model(2) & " UNCONFIGURED"
                Else
                    DeviceToProduct = Model(3) & " UNCONFIGURED"
                End If
            Case -1
                DeviceToProduct = "SETTINGS INCORRECT"
            Case 0
                DeviceToProduct = "WITHDRAWN DEVICE"
            Case 1
                DeviceToProduct = "CUSTOM SELECTION"
            Case 2 To 17
                DeviceToProduct = ProductName(DCode)
            Case Else
                'If no product is defined by the range then use the sign for an
                'undefined device type.
                DeviceToProduct = "UNDEFINED PRODUCT"
        End Select
    End Function

    'This function returns the user friendly name for the product.
    Public Function GetDeviceName(ByVal FunctionCode As Integer) As String
        GetDeviceName = "UNEXPECTED ERROR"

        Select Case FunctionCode
            Case -5
                GetDeviceName = "NO USB DEVICE FOUND"
            Case -4
                GetDeviceName = "USB DEVICE CONNECTED"
            Case -3
                GetDeviceName = "USB DEVICE DISCONNECTED"
            Case -2
                'The key product has not been allocated to an XPV7.
                If Not OptionList(15) Then
                    GetDeviceName = Model(2) & " UNCONFIGURED"
                Else
                    GetDeviceName = Model(3) & " UNCONFIGURED"
                End If
            Case -1
                'Incorrect settings are stored in the EEPROM.
                If Not OptionList(15) Then
                    GetDeviceName = Model(2) & " INVALID CONFIG"
                Else
                    GetDeviceName = Model(3) & " INVALID CONFIG"
                End If
            Case 0
                GetDeviceName = "DEVICE OUT OF SERVICE"
            Case 1
                GetDeviceName = "TEMPORARY DEVICE TYPE"
            Case 2 To 17
                GetDeviceName = ProductName(FunctionCode)
                'Expands the name from short name to the full XPV7 or XPV8.
                If FunctionCode > 4 Then
                    GetDeviceName = StringToChar(ProductName(FunctionCode), ",") & " " & _
                        StringAfterChar(ProductName(FunctionCode), ",")
                    'Add the product type to the name.
                    If FunctionCode = 8 Or FunctionCode = 9 Or FunctionCode = 10 Or FunctionCode = 14 Then
                        GetDeviceName = GetDeviceName & " PLATFORM"
                    Else
                        GetDeviceName = GetDeviceName & " TREADMILL"
                    End If
                End If
            Case Else
                'If no product is defined by the range then use the sign for an
                'undefined device type.
                GetDeviceName = "UNDEFINED PRODUCT"
        End Select
    End Function

    'This function returns the status of the XPV7A option at an index passed to the
    'function.
    Public Function GetOption(ByVal Index As Integer) As Boolean
        GetOption = False
        'Convert the character into a number and Then test if the byte
        'represents an odd or even number.  The indexes are assigned
        'to the even numbers.
        Dim TestByte As Integer
        ' Index is 1-based and must not exceed PCB_Options.Length, or Substring throws. Parity
        ' gives the state: digits keep their code, upper-case letters drop by 7, and 50 and 51
        ' swap, so "2" and "B" read as on while "3" and "A" read as off.
        TestByte = Asc(PCB_Options.Substring(Index - 1, 1))
        'Exit the sub if the byte is not a digit or a character.
        If TestByte < &H30 Then Exit Function
        'If the character is out of range then exit this subroutine.
        If (TestByte > &H39) And (TestByte < &H41) Then Exit Function
        If (TestByte > &H5A) And (TestByte < &H61) Then Exit Function
        If TestByte > &H7A Then Exit Function

        'We know that the byte must be a valid character now.
        If TestByte > 64 Then TestByte = TestByte - 7
        If TestByte > 96 Then TestByte = TestByte - 6

        'Certain letters change to different numbers.
        Select Case TestByte
            Case 50
                TestByte = 51
            Case 51
                TestByte = 50
        End Select

        'test if the request option is on or not.
        If TestByte Mod 2 <> 0 Then
            Return True
        End If
    End Function

    'This function sets the XPV7A Option at the current index and changes
    'the state flag according to the state parameter.
    Public Function ChangeOption(ByVal Options As String, ByVal Index As Integer, ByVal State As Boolean) As String
        'Strips out the chosen portion and replaces it with the resulting symbols.
        ChangeOption = Options

        'Exit the sub if the character is not within the range.
        If Options.Length < Index Then Exit Function

        ' Index is 1-based, and the character at Index is replaced with SetOption's symbol, so
        ' ("135", 2, True) gives "125". Index 0 makes Substring throw, and an Index past the end
        ' returns Options unchanged.
        ChangeOption = Options.Substring(0, Index - 1)
        ChangeOption &= SetOption(Index, State)

        'Adds the remainder of the string only if available.
        If Not Options.Length = Index Then
            ChangeOption &= Options.Substring(Index, Options.Length - Index)
        End If
    End Function

    'This function returns the character symbol for the XPV7A Option at the
    'current index depending on the flag state.
    Public Function SetOption(ByVal Index As Integer, ByVal State As Boolean) As String
        ' This is the inverse of GetOption: Index * 2 + 46 for off and + 47 for on, plus 7 from
        ' index 6 and 6 more from index 19, with 50 and 51 swapped. So option 1 gives "0" or "1",
        ' option 2 on gives "2", option 6 on gives "B", option 9 off gives "G" and option 19 off
        ' gives "a".
        Dim TestByte As Integer
        'Convert the index and Then add one for odd numbers and
        'Add two for even numbers.
        If State = False Then
            'A false state requires the even symbol.
            TestByte = Index * 2 + 46
        Else
            'A true state requires the odd symbol.
            TestByte = Index * 2 + 47
        End If

        'Converts the test byte into ASCII symbols.
        If Index > 5 Then TestByte = TestByte + 7
        If Index > 18 Then TestByte = TestByte + 6

        'Certain letters change to different numbers.
        Select Case TestByte
            Case 50
                TestByte = 51
            Case 51
                TestByte = 50
        End Select

        'Converts the asked option to the ASCII symbols.
        SetOption = Chr(TestByte)
    End Function

    'This function checks the status of the XPV6, XPV7 and XPV8 devices returning
    'the version number, model number and device name for the device connected or
    'whether there is a problem with the device depending on the USB status.
    Public Function ShowXPVnStatus(ByVal Logical As Boolean, ByVal FunctionCode As Integer, _
        ByVal ShowUSBRate As Boolean) As String
        ShowXPVnStatus = Trim(HeadingMsg)
        If Logical Then
            'If we have an XPV7 or XPV8 connected then display the full device details.
            If FunctionCode > 4 Then
                ' A ten-character full serial is shown in its short form. Anything else is shown
                ' as SerialNumber holds it, with an error mark.
                If GetSerialNumber(True).Length = 10 Then
                    ShowXPVnStatus &= " -- [Model: " & GetModelNumber() & " Version: " & _
                        GetVersionNumber() & " S/N: " & GetSerialNumber(False) & "]"
                Else
                    ShowXPVnStatus &= " -- [Model: " & GetModelNumber() & " Version: " & _
                        GetVersionNumber() & " S/N: " & SerialNumber & " <- Error]"
                End If
            End If

            'If we have an XPV6 connected then display the full device details.
            If FunctionCode >= 2 And FunctionCode < 5 Then
                ShowXPVnStatus &= " -- [Model: " & GetModelNumber() & " Version: " & _
                    GetVersionNumber() & " S/N: " & GetSerialNumber(True) & "]"
            End If
        Else
            'Indicate when no Interface Unit is plugged into the USB port.
            If FunctionCode = -5 Then ShowXPVnStatus &= " -- Interface Unit [NOT FOUND]" & _
                " -- [USB Data Rate: " & GetBaudRate() & "]"

            'Indicate when an Interface Unit is plugged into the USB port and the BAUD
            'is being decoded.
            If FunctionCode = -4 Then ShowXPVnStatus &= " -- Interface Unit [CONNECTED]" & _
                " -- [Trying USB Data Rate: " & GetBaudRate() & "]"

            'Indicate when the Interface Unit has been disconnected.
            If FunctionCode = -3 Then ShowXPVnStatus &= " -- Interface Unit [DISCONNECTED]"

            'Indicate when the device model number and serial number are not correct.
            If FunctionCode = -2 Then ShowXPVnStatus &= " -- [Model: " & _
                GetModelNumber() & " Version: " & GetVersionNumber() & " S/N: " & _
                GetSerialNumber(False) & "]"
        End If

        'Indicate the ongoing USB data rate if asked.
        If ShowUSBRate Then
            ' Code -4 already shows the rate being tried, so the rate is not added a second time.
            If FunctionCode <> -4 Then ShowXPVnStatus &= " -- [USB Data Rate: " & GetBaudRate() & "]"
        End If
    End Function

    'This function builds the option string from the option list.
    Public Function MakeOptionString() As String
        Dim EndPosition As Integer
        'Sets the default parameters.
        MakeOptionString = ""
        ' Option 16 selects the long form of 31 symbols instead of 16. Each symbol comes from
        ' SetOption, so the result is always in option order.
        If OptionList(16) Then
            'XPV7 or XPV8.
            EndPosition = 31
        Else
            'XPV6.
            EndPosition = 16
        End If

        For nextIndex As Integer = 1 To EndPosition
            MakeOptionString &= SetOption(nextIndex, OptionList(nextIndex))
        Next
    End Function

    'This subroutine adjusts the option listings to display the correct option information
    'for the device connected and ensures that these options are taken into account if either
    'the number of channels are changed. Alternatively more options come online in the XPV7A-3
    'or are brought online by the user, for example.
    Public Sub ReviewOptions()
        'Check if we have an XPV6.
        If XPV6Found Then
            'XPV6+.
            ModelNumber = Model(1)
            'Flag the model number as having been updated.
            ModelNumberFlag = True

            'Otherwise, check if we have an XPV7A-3.
        Else
            'XPV7A-3.
            If Not OptionList(9) Then
                'Platform.
                OptionList(1) = True
                'Displacement.
                OptionList(8) = True

                ModelNumber = Model(2)
                'Flag the model number as having been updated.
                ModelNumberFlag = True

                'Otherwise, we have an XPV7A-3.
            Else
                'Remove the XPV6 identification.
                OptionList(1) = False
                'Remove the displacement from the options available.
                OptionList(8) = False

                ModelNumber = Model(2)
                'Flag the model number as having been updated.
                ModelNumberFlag = True
            End If

            'Identify between and XPV7A-3 and XPV7A-6.
            If OptionList(10) Then
                'XPV7A-6.
                ModelNumber = Model(2)
                'Flag the model number as having been updated.
                ModelNumberFlag = True
            Else
                'XPV7A-3.
                ModelNumber = Model(2)
                'Flag the model number as having been updated.
                ModelNumberFlag = True
            End If
            ' Option 13 forces options 1 and 3 on and option 8 off after the branch above. Option
            ' 15 then switches the model to Model(3), so these two checks must stay last and in
            ' this order.
            If OptionList(13) Then
                OptionList(1) = True
                OptionList(3) = True

                'Remove the displacement from the options available.
                OptionList(8) = False

                'Set the model number and flag it as having been updated.
                ModelNumber = Model(2)
                'Flag the model number as having been updated.
                ModelNumberFlag = True
            End If
            If OptionList(15) Then
                'Set the model number and flag it as having been updated.
                ModelNumber = Model(3)
                'Flag the model number as having been updated.
                ModelNumberFlag = True
            End If
        End If
    End Sub

    'This function checks the read buffer for a valid XPV7 calibration
    'response and reads this data into the parameters.
    Private Function XPVn_Cal_Data() As Boolean
        Dim Channel As Integer, WriteIndex As Integer
        Dim NoOfCommas As Integer

        'Return the function status as successful.
        XPVn_Cal_Data = True
        'Note that new ADC data settings have been acquired.
        NewADSettings = True
        ' The reply holds channel offset and gain pairs, then the sample rate and the averaging
        ' value. CommaCount counts values, so 12 here means twelve fields.
        ADSettingsString = Trim(ReadBlock)
        'Count the values in the response.
        NoOfCommas = CommaCount(ADSettingsString)

        'Check the option settings for the system.
        OptionBugFlag = False
        If (Not GetOption(9)) And (Not GetOption(13)) And (Not GetOption(3)) Then _
            OptionBugFlag = True

        'Check the option list for the device to be sure tachometer
        'is absent if it is not needed.
        If Not GetOption(9) Then
            WriteIndex = 3
        Else
            'If the tachometer is present then evaluate this data as well.
            WriteIndex = 4
        End If

        If NoOfCommas = 10 And OptionBugFlag And WriteIndex = 3 Then WriteIndex = 3

        'Check if the device is an airline, but is configured as the XPV7A-3.
        SkipBadData = False
        If NoOfCommas = 12 And OptionBugFlag And WriteIndex = 3 Then
            'Suppress the tachometer information and the ADC data on the fifth channel.
            SkipBadData = True
            WriteIndex = 4
        End If

        ' Each pass steps over two fields, so WriteIndex 3 skips four pairs and 4 skips five.
        For Channel = 0 To WriteIndex
            If SkipBadData And Channel = 4 Then
                'Check the offset data from the ADC.
                If Not TestOffsetXPV7((StringToChar(Trim((ReadBlock)), ","))) Then
                    'If there is no comma or the data is incorrect then exit the loop.
                    XPVn_Cal_Data = False
                    Exit Function
                Else
                    'Save the XPV7 ADC offset data for channel 5 of the A/D.
                    Atod_Offset(Channel) = CShort(StringToChar(Trim((ReadBlock)), ","))
                End If
            End If

            'Move onto the next comma in the string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            If SkipBadData And Channel = 4 Then
                'Check the gain data from the ADC.
                If Not TestGainXPVn((StringToChar(Trim((ReadBlock)), ","))) Then
                    XPVn_Cal_Data = False
                    Exit Function
                Else
                    'Save the XPV7 ADC gain data for channel 5 of the A/D.
                    Atod_Gain(Channel) = CShort(StringToChar(Trim((ReadBlock)), ","))
                End If
            End If

            'Move onto the next comma in the string.
            ReadBlock = StringAfterChar(ReadBlock, ",")
        Next

        'Get the ADC sampling rate from the XPV7.
        If Not TestSampleRateXPV7(StringToChar(Trim((ReadBlock)), ",")) Then
            ' A sample rate that is not in the XPV7 table fails the read. GotXPV7CalInfo then
            ' stays as it was and the averaging value is left unread.
            XPVn_Cal_Data = False
        Else
            'Set the A/D sample rate.
            Atod_Sample_Rate(0) = CShort(StringToChar(Trim((ReadBlock)), ","))

            'Move onto the next comma in the string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Read the averaging setting.
            Atod_Average(0) = CShort(Val(StringToChar(Trim((ReadBlock)), ",")))

            'Move onto the next comma in the string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Indicate that the calibration information has been read.
            GotXPV7CalInfo = True
        End If
    End Function

    'This function reads the system information from the read buffer
    'according to the EEPROM status.
    Private Function XPVnInformation(ByVal EEPROMStatus As String, ByVal lBaudRate As Integer) As Boolean
        Dim Year As Integer
        Dim Month As Integer

        Year = Date.Now.Year       'Set Year to DOS year
        Month = Date.Now.Month     'Set Month to DOS month

        'Initialise variables.
        XPVnInformation = False

        'Check if the EEPROM has not been configured.
        XPVnNotConfigured = False
        ' Only "EMPTY", "FACTORY" or "TAMPERED" mark a device as found. Any other status returns
        ' False with XPVnFound cleared.
        If Trim(EEPROMStatus) = "EMPTY" Then XPVnNotConfigured = True

        'Check if the device has been pre-programmed.
        PreProg = False
        If Trim(EEPROMStatus) = "FACTORY" Then PreProg = True

        'Check if the EEPROM has been written illegally.
        IllegalWrite = False
        If Trim(EEPROMStatus) = "TAMPERED" Then IllegalWrite = True

        XPVnFound = False
        ManufacturerName = ""
        Copyright = ""
        Calibration_Date = ""
        ModelNumber = ""
        SerialNumber = ""
        VersionNumber = ""

        If XPVnNotConfigured Or PreProg Or IllegalWrite Then
            XPVnFound = True

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Save a copy of the ID block so that it can be searched later.
            'This speeds up the production process.
            SystemInformationString = Trim(ReadBlock)
            NewSystemInformation = True
            Calibration_Status = Trim(EEPROMStatus)

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the device status information from the string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the copyright string from Read_Block.  Stop reading
            'when we get to a comma.
            Copyright = StringToChar(Trim(ReadBlock), ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the copyright string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the manufacturer name from Read_Block.  Stop reading
            'when we get to a comma.
            ManufacturerName = StringToChar(Trim(ReadBlock), ",")

            'Remove the manufacturer name string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the model number from Read_Block.
            ModelNumber = StringToChar(Trim(ReadBlock), ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the model number string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the version number from Read_Block.
            VersionNumber = StringToChar(Trim(ReadBlock), ",")

            ' The version must be exactly six characters, or parsing stops here and the function
            ' returns False.
            If VersionNumber.Length <> 6 Then
                Exit Function
            End If

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the version number string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If

            'Get the serial number from Read_Block.  Stop reading
            'when we get to a comma.
            NewSerialNumber = ""
            If ReadUpdatedSerialNumber Then
                'Check ReadBlock() has content.
                If ReadBlock.Length < 1 Then
                    Exit Function
                End If

                SerialNumber = StringToChar(Trim(ReadBlock), ",")

                'This is specific to an uninitialised XPVn EEPROM.
            Else
                'Check if the EEPROM status is empty.
                If Trim(EEPROMStatus) = "EMPTY" Then
                    ' For an empty EEPROM a new serial is built. It is the current year, then the
                    ' later of the current month and the two characters at index 4 of the device's
                    ' serial, padded to two digits, then LastSerialNumber.
                    SerialNumber = Year.ToString

                    'Check if the ReadBlock does not have content.
                    If ReadBlock.Length < 1 Then
                        Exit Function
                    End If

                    If Month > CShort(StringToChar(Trim(ReadBlock), ",").Substring(4, 2)) Then
                        If Month < 10 Then
                            SerialNumber &= "0" & Month.ToString
                        Else
                            SerialNumber &= Month.ToString
                        End If
                    Else
                        'Check if the ReadBlock does not have content.
                        If ReadBlock.Length < 1 Then
                            Exit Function
                        End If
                        'Add the month from the serial number read from the device.
                        SerialNumber = Trim(SerialNumber) & StringToChar( _
                            Trim(ReadBlock), ",").Substring(4, 2)
                    End If

                    SerialNumber = Trim(SerialNumber) & LastSerialNumber
                    NewSerialNumber = SerialNumber

                Else
                    'Check if the ReadBlock does not have content.
                    If ReadBlock.Length < 1 Then
                        Exit Function
                    End If
                    SerialNumber = StringToChar(Trim(ReadBlock), ",")
                End If
            End If

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the serial number string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the calibration date from Read_Block.  Stop reading
            'when we get to a comma.
            Calibration_Date = StringToChar(Trim(ReadBlock), ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the calibration date string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the data write count.
            Data_Write_Count_XPV7 = CInt(StringToChar(Trim(ReadBlock), ","))

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the data write count string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the operating mode.
            OPMode_in_XPV7 = CInt(Val(StringToChar(Trim(ReadBlock), ",")))

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the operating mode string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the D/A mode.
            DAMode_in_XPV7 = CInt(Val(StringToChar(Trim(ReadBlock), ",")))

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the D/A mode string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the external mode.
            ExtMode_in_XPV7 = CInt(Val(StringToChar(Trim(ReadBlock), ",")))

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Remove the external mode string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If
            'Get the system fault code.
            Sys_fault_in_XPV7 = CInt(Val(StringToChar(Trim(ReadBlock), ",")))

            'Remove the system fault string.
            ReadBlock = StringAfterChar(ReadBlock, ",")

            'Check ReadBlock() has content.
            If ReadBlock.Length < 1 Then
                Exit Function
            End If

            'Get the PCB option code from Read_Block.  Stop reading
            'when we get to a comma if the version number is 2004 or greater.
            If GetVersion(VersionNumber) >= 2004 Then
                'Check ReadBlock() has content.
                If ReadBlock.Length < 1 Then
                    Exit Function
                End If

                'Assign the PCB options.
                PCB_Options = StringToChar(Trim(ReadBlock), ",")

                'Check ReadBlock() has content.
                If ReadBlock.Length < 1 Then
                    Exit Function
                End If

                'Remove the PCB option code from the string.
                ReadBlock = StringAfterChar(ReadBlock, ",")
            End If

            'Check the PCB options have enough content.
            If PCB_Options.Length < 8 Then
                ' Fewer than eight option characters returns False and leaves PCB_Options exactly
                ' as read.
                Exit Function
            End If

            'Extend a short option string.
            If PCB_Options.Length = 8 Then
                ' A short string is extended step by step. Eight characters become 10 with options
                ' 9 and 10, options 11, 12 and 13 bring it to 13, and the fixed three-character
                ' tail makes 16.
                If Not GetOption(1) Then
                    PCB_Options = Trim(PCB_Options) & Trim(SetOption(9, True))
                    If Trim(ModelNumber) = Model(2) Then
                        PCB_Options = Trim(PCB_Options) & Trim(SetOption(10, True))
                    End If

                    If Trim(ModelNumber) = Model(1) Then
                        PCB_Options = Trim(PCB_Options) & Trim(SetOption(10, False))
                    End If
                Else
                    PCB_Options = Trim(PCB_Options) & Trim(SetOption(9, False))
                    PCB_Options = Trim(PCB_Options) & Trim(SetOption(10, False))
                End If
            End If
            If PCB_Options.Length = 10 Then
                PCB_Options = Trim(PCB_Options) & Trim(SetOption(11, False))
            End If
            If PCB_Options.Length = 11 Then
                PCB_Options = Trim(PCB_Options) & Trim(SetOption(12, False))
            End If
            If PCB_Options.Length = 12 Then
                PCB_Options = Trim(PCB_Options) & Trim(SetOption(13, False))
            End If
            If PCB_Options.Length = 13 Then
                'Add the remaining options at the end.
                PCB_Options = Trim(PCB_Options) & "QSU"
                PCB_Options = PCB_Options.Substring(0, 6) & "C" & PCB_Options.Substring(7)
            End If

            If PCB_Options.Length > 16 Then
                If GetOption(16) Then
                End If
            End If

            'Indicate when the system information has been collected and processed.
            If PreProg Or IllegalWrite Then
                ' An EMPTY EEPROM still returns True below, but it does not mark the system
                ' information as collected.
                GotXPVnSystemInfo = True
            End If

            'Return the function status as successful.
            XPVnInformation = True
        End If
    End Function

    'This function updates the option list to the default device status if the
    'device is an XPV6 or the device as detected by communicating with the
    'firmware on the micro-processor of the connected device.
    Public Function UpdateOptionList() As Boolean
        ' Returns False without touching OptionList when PCB_Options is under 11 characters, or
        ' under the 16 or 31 that option 16 requires. For an XPV6 the fixed string below replaces
        ' whatever the device reported.
        Dim OptionCount As Integer
        Dim MaxNumber As Integer

        'The data cannot be processed if the PCB
        'options string is too short.
        If PCB_Options.Length < 11 Then Exit Function

        'Indicate that the option list has been updated correctly by return the Result "True".
        UpdateOptionList = True

        'Set the XPV6 options when an XPV6 is connected.
        If XPV6Found Then
            ' Option 16 is cleared first, so an XPV6 string is always read as 16 options.
            OptionList(16) = False
            'Set all the options as the same as they would be for an XPV6.
            PCB_Options = "12578BCEHIKMORSU"
        End If

        'Process the data from the string and set all the options through the list.
        If Not OptionList(16) Then
            'Test all 16 options.
            MaxNumber = 16
        Else
            'Test all 31 options.
            MaxNumber = 31
        End If

        'If the PCB options string is less than a full number then the Result
        'is shown as a failure.
        If PCB_Options.Length < MaxNumber Then
            'We have failed to read the option fully so return a failure code.
            UpdateOptionList = False
            Exit Function
        End If

        'Set the option list with the device options.
        For OptionCount = 1 To MaxNumber
            ' Each character sets the option it encodes, which need not be the option at its
            ' position.
            DeviceOptionToOptionList(OptionCount)
        Next
    End Function

    'This function calculates the expected option symbol from the number
    'and then sets the state of the Option array to the bit selected by the
    'number.
    Private Function DeviceOptionToOptionList(ByVal Index As Integer) As Boolean
        ' Unlike GetOption, the option number comes from the character itself, not its position:
        ' (code - 46) \ 2 after the shifts. So "B" (59) sets option 6 on and "3" (50) sets option
        ' 2 off. A character outside the digit and letter ranges changes nothing and returns
        ' False.
        Dim TestByte As Integer, OptionNumber As Integer
        DeviceOptionToOptionList = False

        'Convert the character into a number and Then test if the byte represents an odd or even number.
        TestByte = Asc(PCB_Options.Substring(Index - 1, 1))

        'Exit the sub if the byte is not a digit or a character.
        If TestByte < 48 Then Exit Function

        'If the character is out of range then exit this subroutine.
        If (TestByte > 57) And (TestByte < 65) Then Exit Function
        If (TestByte > 90) And (TestByte < 97) Then Exit Function
        If (TestByte > 122) Then Exit Function

        If TestByte > 64 Then TestByte -= 7
        If TestByte > 83 Then TestByte -= 6

        Select Case TestByte
            Case 50
                TestByte = 51
            Case 51
                TestByte = 50
        End Select

        'Extract the option number from the symbol.
        OptionNumber = (TestByte - 46) \ 2

        'Check the option number against the length of the PCB string.
        If OptionNumber > PCB_Options.Length Then Exit Function

        DeviceOptionToOptionList = False
        If TestByte Mod 2 <> 0 Then DeviceOptionToOptionList = True

        OptionList(OptionNumber) = DeviceOptionToOptionList

        'The data is OK so set DeviceOptionToOptionList to True.
        DeviceOptionToOptionList = True
    End Function

    'This function sets the option list from the firmware option string
    Private Function SetOptionsFromDevice(ByVal Strng As String) As Boolean
        Dim OpLimit As Integer, Position As Integer

        'Sets the option numbers.
        SetOptionsFromDevice = True

        If Not GetOption(16) Then
            OpLimit = 16
        Else
            OpLimit = 31
        End If

        'If the string is too short then return a failure.
        If Strng.Length < 31 Then
            SetOptionsFromDevice = False
            Exit Function
        End If

        For Position = 1 To OpLimit
            OptionList(Position) = GetOption(Position)
        Next
    End Function

    Public Sub XPV7ParameterInitialisation(ByVal Samples As Integer)
        Read_PCB_Info = False
        Info_flag = False
        Calibration_flag = False

        'Load the default A/D settings.
        For nextIndex As Integer = 1 To 5
            ' Entries 1 to 5 get defaults. Entry 0 is left for XPVn_Cal_Data, which stores the
            ' device's sample rate there.
            Atod_Offset(nextIndex) = 3
            Atod_Gain(nextIndex) = 7
            Atod_Sample_Rate(nextIndex) = Samples
        Next
    End Sub

    Public Sub XPV8ParameterInitialisation(ByVal Samples As Integer)
        Read_PCB_Info = False
        Info_flag = False
        Calibration_flag = False

        'Load the default A/D settings.
        For nextIndex As Integer = 1 To 5
            Atod_Offset(nextIndex) = 3
            ' This is the same as the XPV7 set-up except for the default gain value.
            Atod_Gain(nextIndex) = 6
            Atod_Sample_Rate(nextIndex) = Samples
        Next
    End Sub

    'This function returns the manufacturers name for the given device code.
    Public Function DeviceToManufacturer(ByVal Dcode As Integer) As String
        DeviceToManufacturer = ""
        If Dcode >= 2 And Dcode < 5 Then DeviceToManufacturer = Manuf(1)
        If Dcode > 4 And Dcode < 14 Then DeviceToManufacturer = Manuf(2)
        If Dcode > 13 And Dcode < 18 Then
            DeviceToManufacturer = Manuf(3)
        End If
    End Function

    'This function checks a string containing the offset.  To keep things simple we
    'can just search the offset string to find a matching string.
    Private Function TestOffsetXPV7(ByVal NumStr As String) As Boolean
        TestOffsetXPV7 = False
        For nextIndex As Integer = 1 To 16
            If NumStr = OffsetXPV7String(nextIndex) Then
                Return True
            End If
        Next
    End Function

    'This function returns the offset string at the index.
    Public Function OffsetToXPV7(ByVal Index As Integer) As String
        ' An index above 16 falls back to entry 0, "UNDEF", while a negative index throws. The
        ' gain and sample rate lookups below work the same way with limits 8 and 11.
        If Index > 16 Then Index = 0
        Return OffsetXPV7String(Index)
    End Function

    'This function checks a string containing the gain.  To keep things simple
    'we can just search the gain string to find a matching string.
    Private Function TestGainXPVn(ByVal NumStr As String) As Boolean
        TestGainXPVn = False

        For nextIndex As Integer = 1 To 8
            If NumStr = GainToXPVn(nextIndex) Then
                Return True
            End If
        Next
    End Function

    'This function returns the gain string at the index.
    Public Function GainToXPVn(ByVal Index As Integer) As String
        If Index > 8 Then Index = 0
        Return GainString(Index)
    End Function

    'This function checks a string containing the sample rate.  To keep things
    'simple we can just search the sample rate string to find a matching string.
    Private Function TestSampleRateXPV7(ByVal NumStr As String) As Boolean
        TestSampleRateXPV7 = False
        For nextIndex As Integer = 1 To 11
            If NumStr = SampleRateXPV7String(nextIndex) Then
                Return True
            End If
        Next
    End Function

    'This function returns the sample rate string at the index.
    Public Function Sample_to_XPV7(ByVal Index As Integer) As String
        If Index > 11 Then Index = 0
        Return SampleRateXPV7String(Index)
    End Function

    'This function builds the XPV6 serial number from the ID block.
    Private Function GetXPV6SerialNumber(ByVal Strng As String) As String
        ' Two ID bytes are printed in hex and one as three decimal digits, so &H12, &H34 and 5
        ' give "1234005". That is the seven-digit form MakeValueFromSerialNumber splits 2 + 2 + 3.
        GetXPV6SerialNumber = Right("0" & Hex(Asc(Strng.Substring(2, 1))), 2) & Right("0" & Hex(Asc(Strng.Substring(3, 1))), 2) & _
            Format(Val(Asc(Strng.Substring(4, 1))), "000")
    End Function

    'This function builds the XPV6 version number from the ID block.
    Private Function GetXPV6VersionNumber(ByVal Strng As String) As String
        ' The byte's two nibbles become "major.minor", so &H31 gives "3.1", which GetVersion
        ' values at 301.
        GetXPV6VersionNumber = Hex(Asc(Strng.Substring(1, 1)) \ 16) & "." & Hex(Asc(Strng.Substring(1, 1)) And 15)
    End Function

    'This function returns the number of A/D bytes from the channel flags.
    Public Function GetADbytesFromFlags(ByVal Flags As Byte) As Integer
        ' Each set bit in the low four bits adds two bytes, so &HB gives 6 and &HF gives 8. Higher
        ' bits are ignored.
        GetADbytesFromFlags = 0
        'Check switches for each of the settings.
        If (Flags And 1) = 1 Then GetADbytesFromFlags += 2
        If (Flags And 2) = 2 Then GetADbytesFromFlags += 2
        If (Flags And 4) = 4 Then GetADbytesFromFlags += 2
        If (Flags And 8) = 8 Then GetADbytesFromFlags += 2
    End Function

    'This subroutine reads the XPV6 ID bytes from the read buffer.
    Private Sub GetXPV6IdBlock()
        ' ReadBlock must hold at least five characters. IdBytes 1 to 5 take characters 0 to 4, and
        ' entry 0 is unused.
        XPV6IdBytes(1) = CByte(Asc(ReadBlock.Substring(0, 1)))
        XPV6IdBytes(2) = CByte(Asc(ReadBlock.Substring(1, 1)))
        XPV6IdBytes(3) = CByte(Asc(ReadBlock.Substring(2, 1)))
        XPV6IdBytes(4) = CByte(Asc(ReadBlock.Substring(3, 1)))
        XPV6IdBytes(5) = CByte(Asc(ReadBlock.Substring(4, 1)))
    End Sub

    'This function checks the version number from the XPV6 and tests if the
    'data contains non-digital enteries returning the value "True" if it is OK.
    Private Function TestVersionNumber() As Boolean
        TestVersionNumber = True

        'Test if the XPV6 is connected.
        If XPV6Found Then
            ' For an XPV6 ID block, both nibbles of the version byte must be 0 to 9, so
            ' GetXPV6VersionNumber produces decimal text.
            If XPV6IdBytes(1) = 223 Then
                'Test the version number of the XPV6 is in the correct format.
                If Not TestDigits(CByte(XPV6IdBytes(2) \ 16), 0, 9) Or _
                    Not TestDigits(CByte(XPV6IdBytes(2) And 15), 0, 9) Then
                    Return False
                End If
            End If
        End If

        If PreProg Then
            ' A pre-programmed device must report at least 2003 on GetVersion's scale.
            If GetVersion(VersionNumber) < 2003 Then TestVersionNumber = False
        End If
    End Function

    'This function checks the serial number read from the device to verify that
    'the string contains a valid serial number.
    Private Function TestSerialNumber() As Boolean
        TestSerialNumber = True

        'Test to see if the XPV6 is connected.
        If XPV6Found Then
            If XPV6IdBytes(1) = 223 Then
                'Check the digits of the serial number are in the correct range.
                If Not TestDigits(CByte(XPV6IdBytes(3) \ 16), 0, 9) Or _
                    Not TestDigits(CByte(XPV6IdBytes(3) And 15), 0, 9) Then
                    TestSerialNumber = False
                End If
                If XPV6IdBytes(3) < 1 Or XPV6IdBytes(3) > 82 Then TestSerialNumber = False
                If Not TestDigits(CByte(XPV6IdBytes(4) \ 16), 0, 9) Or _
                    Not TestDigits(CByte(XPV6IdBytes(4) And 15), 0, 9) Then
                    TestSerialNumber = False
                End If
            End If
        End If

        ' For a pre-programmed device SerialNumber must have at least ten characters, or Substring
        ' throws. The first four must be at least 2003, the next two 1 to 12, and the last four 0
        ' to 2000.
        If PreProg Then
            'Check the year of the serial number.
            If Val(SerialNumber.Substring(0, 4)) < 2003 Then
                TestSerialNumber = False
            End If

            'Test the month field from 1 - 12.
            If Val(SerialNumber.Substring(4, 2)) < 1 Or Val(SerialNumber.Substring(4, 2)) > 12 Then
                TestSerialNumber = False
            End If

            'Test the device number field from 0 - 2000.
            If Val(SerialNumber.Substring(6, 4)) < 0 Or Val(SerialNumber.Substring(6, 4)) > 2000 Then
                TestSerialNumber = False
            End If
        End If
    End Function

    'This subroutine tests the digits to see if they are within the correct range
    Private Function TestDigits(ByVal Digit As Byte, ByVal MinVal As Byte, _
        ByVal MaxVal As Byte) As Boolean
        TestDigits = True

        'The minimum in digit = 0.
        If Digit < MinVal Then
            Return False
        End If

        If Digit > MaxVal Then
            Return False 'The maximum in digit = 9.
        End If

        TestDigits = True 'The digit is within the correct range.
    End Function

    'This function tests that the string is made of digits only.
    Public Function TestForNonDigits(ByVal Strng As String) As Boolean
        ' Returns True only when the string is non-empty and every character is 0 to 9.
        Dim StrPos As Integer

        TestForNonDigits = False
        'Checks if the string is blank.
        If Strng.Length = 0 Then Exit Function

        'Read through the digits of the serial number.
        For StrPos = 0 To Strng.Length - 1
            'Check if the character is between a zero and a nine.
            If Asc(Strng.Substring(StrPos, 1)) < &H30 Or Asc(Strng.Substring(StrPos, 1)) > &H39 Then

                'If any of these scenarios are not met then the string is not all
                'numbers so exit the function.
                Exit Function
            End If
        Next

        TestForNonDigits = True
    End Function

    'This function converts all the characters of a string into hex bytes.
    Private Function StringOfBytes(ByVal Strng As String) As String
        StringOfBytes = ""
        'Checks if the string is blank.
        If Strng.Length = 0 Then
            StringOfBytes = ""
            Exit Function
        End If

        'Convert all the characters into hex bytes.
        For StrPos As Integer = 0 To Strng.Length - 1
            ' "AB" gives "<0x41><0x42>".
            StringOfBytes &= DisplayHexByte(Asc(Strng.Substring(StrPos, 1)))
        Next
    End Function

    'This function returns the part of the string before the first occurance
    'of the character.
    Public Function StringToChar(ByVal Strng As String, ByVal Character As String) As String
        'Define local variables for the search result and the position in the string.
        Dim Result As Integer, StringPtr As Integer
        ' Returns the text before the first match, or "" when the character is absent. For example
        ' ("AB,CD", ",") gives "AB" and ("ABCD", ",") gives "". A match at index 0 also gives "",
        ' so a last field with no comma after it reads as empty.
        Result = 0
        StringToChar = ""
        'If the string is blank then return a blank string.
        If Strng.Length = 0 Then Exit Function
        StringPtr = 0

        While Result = 0
            'See if we have run out of characters.
            If Strng.Length - 1 < StringPtr Then
                'Indicate that the whole string has been parsed without finding a match.
                Result = -1
            End If

            'Test for single character match.
            If Result <> -1 Then
                If Strng.Substring(StringPtr, 1) = Character Then
                    'Terminate the process if we have found a match.
                    Result = 1
                End If
            End If

            'Increment the pointer.
            StringPtr += 1
        End While

        'So we have a matching substring, we need to return it Then.
        If Result = 1 Then
            StringToChar = Strng.Substring(0, StringPtr - 1)
        Else
            'If no matching substring is found then return a blank string.
            StringToChar = ""
        End If
    End Function

    'This function returns the part of the string after the first occurance
    'of the character that is not the first character.
    Public Function StringAfterChar(ByVal Strng As String, ByVal Character As String) As String
        ' A match at index 0 is skipped. So ("#12#34", "#") gives "34", ("#12", "#") gives "" and
        ' a string with no match gives "".
        Dim Position As Integer

        StringAfterChar = ""
        'If the string is blank then exit the function..
        If Strng.Length = 0 Then Exit Function

        'Search for the character and return the rest of the string after it.
        For Position = 0 To Strng.Length - 1
            If Strng.Substring(Position, 1) = Character And Position <> 0 Then
                'Extract all the characters after the first match.
                StringAfterChar = Strng.Substring(Position + 1, (Strng.Length) - (Position + 1))
                'Exit the function at the first position that matches the character.
                Exit For
            End If
        Next
    End Function

    'This function returns the part of the string after the given occurance
    'of the character.
    Public Function StringAfterChars(ByVal Strng As String, ByVal Character As String, ByVal Number As Integer) As String
        ' Number counts down at each match past index 0, and the loop stops when it reaches 1.
        ' Number 2 returns the text after the first match and 3 the text after the second, so
        ' ("aHbHc", "H", 2) gives "bHc". With Number 1 or less the result is the text after the
        ' last match.
        Dim Position As Integer

        StringAfterChars = ""

        'If the string is blank then exit the function..
        If Strng.Length = 0 Then Exit Function

        'Search for the character and return the rest of the string after it.
        For Position = 0 To Strng.Length - 1
            If Strng.Substring(Position, 1) = Character And Position <> 0 Then
                StringAfterChars = Strng.Substring(Position + 1, (Strng.Length) - (Position + 1))
                Number -= 1

                'Quit the function at the first position that matches the character number.
                If Number = 1 Then Exit For
            End If
        Next
    End Function

    'This function tests that the string given is entirely composed of Hex
    'characters 0-9 and A-F, and returns True if it is not.
    Public Function TestForNonHexChar(ByVal Strng As String) As Boolean
        ' Returns True at the first character outside 0-9 and A-F and stores that character in
        ' BadChar. An empty string returns False. Every call raises BadWord, and the packet
        ' parsers reset BadWord before their first field.
        Dim Temp As String, Position As Integer

        'Count the tested words.
        BadWord += 1
        'Assume string is made of Hex characters.
        TestForNonHexChar = False

        'Check each character from the left in turn.
        For Position = 0 To Strng.Length - 1
            Temp = Strng.Substring(Position, 1)

            If Temp >= "0" And Temp <= "9" Then
            Else
                If Temp >= "A" And Temp <= "F" Then
                Else
                    'Indicate the string is not suitable and record the wrong character.
                    BadChar = Strng.Substring(Position, 1)
                    TestForNonHexChar = True
                    Return True
                End If
            End If
        Next
        TestForNonHexChar = False
    End Function

    'Displays a hex byte as a text string of form <0xWW>.
    Public Function DisplayHexByte(ByVal Data_Byte As Integer) As String
        ' 200 gives "<0xC8>". Hex adds no leading zero, so 10 gives "<0xA>".
        DisplayHexByte = "<" & "0x" & Hex(Data_Byte) & ">"
    End Function

    'Translate control codes to text.
    Public Function ControlCode(ByVal Code As Integer) As String
        'Return a blank string for any other code.
        ControlCode = ""

        'Select the code and return the text symbol associated with it.
        Select Case Code
            Case 00 ' Null word.
                ControlCode = "<nul>"
            Case 01 ' Start of header.
                ControlCode = "<soh>"
            Case 02 ' Start of text.
                ControlCode = "<stx>"
            Case 03 ' End of text.
                ControlCode = "<etx>"
            Case 04 ' End of transmission.
                ControlCode = "<eot>"
            Case 05 ' Enquiry.
                ControlCode = "<enq>"
            Case 06 ' Acknowledge.
                ControlCode = "<ack>"
            Case 07 ' Bell.
                ControlCode = "<bel>"
            Case 08 ' Backspace.
                ControlCode = "<bs>"
            Case 09 ' Tab.
                ControlCode = "<tab>"
            Case 10 ' Line feed.
                ControlCode = "<lf>"
            Case 11 ' Vertical tab.
                ControlCode = "<vt>"
            Case 12 ' Form feed.
                ControlCode = "<ff>"
            Case 13 ' Carriage return.
                ControlCode = "<cr>"
            Case 14 ' Shift Out.
                ControlCode = "<so>"
            Case 15 ' Shift In.
                ControlCode = "<si>"
            Case 16 ' Data line escape.
                ControlCode = "<dle>"
            Case 17 ' Device control 1.
                ControlCode = "<dc1>"
            Case 18 ' Device control 2.
                ControlCode = "<dc2>"
            Case 19 ' Device control 3.
                ControlCode = "<dc3>"
            Case 20 ' Device control 4.
                ControlCode = "<dc4>"
            Case 21 ' Negative acknowledgment.
                ControlCode = "<nak>"
            Case 22 ' Synchronous idle.
                ControlCode = "<syn>"
            Case 23 ' End of transmission block.
                ControlCode = "<etb>"
            Case 24 ' Cancel.
                ControlCode = "<can>"
            Case 25 ' End of medium.
                ControlCode = "<em>"
            Case 26 ' Substitute.
                ControlCode = "<sub>"
            Case 27 ' Escape.
                ControlCode = "<esc>"
            Case 28 ' File separator.
                ControlCode = "<fs>"
            Case 29 ' Group separator.
                ControlCode = "<gs>"
            Case 30 ' Record separator.
                ControlCode = "<rs>"
            Case 31 ' Unit separator.
                ControlCode = "<us>"
            Case 127 ' Delete.
                ControlCode = "<del>"
            Case Else
        End Select
    End Function

    'This function increments a serial number.
    Public Function IncrementSerialNumber(ByVal Serial As String, ByRef Allocation As Boolean) As String
        Dim SerNumValue As Integer = 0
        Allocation = True
        ' CInt throws on non-numeric text. "0042" gives "0043" and "9999" gives "10000", because
        ' the result is padded to at least four digits but never cut. Allocation is always set
        ' True.
        SerNumValue = CInt(Serial)
        'Increment the serial number.
        SerNumValue += 1
        'Return the serial number with at least four digits.
        Return SerNumValue.ToString("0000")
    End Function

    'This function counts the number of comma separated values in the string.
    Public Function CommaCount(ByVal CommaString As String) As Integer
        ' This counts values, not commas. "a,b,c" gives 3 and "" gives 1, while "a,b," gives 2
        ' because an empty tail ends the count.
        CommaCount = 1
        If CommaString.Length < 1 Then Exit Function

        'Look for the next comma portion.
        While CommaString.Length <> 0
            CommaString = StringAfterChar(CommaString, ",")

            If CommaString.Length <> 0 Then CommaCount += 1
        End While
    End Function

    'This subroutine clears the USB write flag.
    Public Sub TxDataUpdate(ByVal NewText As String)
        UsbWriteFlag = False
    End Sub

    'This subroutine re-sets or increments both the USB read and write calls.
    Public Sub CallCounter(ByVal Reset As Boolean)
        'Reset all counters to the default value.
        If Reset Then
            'Start the read and write timer without incrementing the counters.
        Else
            'Increment the read and write counters at the start of every command.
        End If
    End Sub
End Class
