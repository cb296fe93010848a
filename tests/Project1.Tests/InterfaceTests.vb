Imports System.Security.Cryptography
Imports System.Text

''' <summary>Tests of the interfaces, the brake and the licence check (its refusal paths only).</summary>
Public Class InterfaceTests

    ''' <summary>A file in the format Encryption.vb reads, under a password of this test's own.</summary>
    Private Shared Sub WriteTestLicenceFile(path As String, text As String, password As String)
        ' The file holds a 16-byte salt, a 16-byte IV, then the ciphertext. A fresh random salt
        ' and IV make each file differ even for the same text.
        Dim salt(15) As Byte, iv(15) As Byte
        Using rng = RandomNumberGenerator.Create()
            rng.GetBytes(salt) : rng.GetBytes(iv)
        End Using
        ' PBKDF2 with 10000 iterations gives a 32-byte key, so this is AES-256 with the Aes
        ' defaults of CBC mode and PKCS7 padding. The first lookup in the test below checks that
        ' the reader accepts this layout.
        Using kdf As New Rfc2898DeriveBytes(password, salt, 10000), aes As Aes = Aes.Create()
            aes.Key = kdf.GetBytes(32) : aes.IV = iv
            Dim plain = Encoding.UTF8.GetBytes(text)
            Dim cipher = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
            File.WriteAllBytes(path, salt.Concat(iv).Concat(cipher).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GetLicenseInfo_MissingFileOtherSerialsOrWrongPassword_NotFound()
        Ui.Run(Sub()
                   Const testpw = "test-only password"
                   Dim lic = Ui.Temp & "test.enc"
                   ' Two records, one per line: a full record and one with only two fields.
                   WriteTestLicenceFile(lic, "TEST-0000,Test only,2000-01-01,2000-01-02" & vbCrLf & "TEST-0001,short record" & vbCrLf, testpw)
                   Assert.StartsWith("TEST-0000,", Encryption.GetLicenseInfo("TEST-0000", lic, testpw))   ' the file is read as built
                   ' A missing file, an unknown serial, a record that is too short and a wrong
                   ' password all yield the same not-found text.
                   Assert.Equal("Serial number not found", Encryption.GetLicenseInfo("TEST-0000", Ui.Temp & "none.enc", testpw))
                   Assert.Equal("Serial number not found", Encryption.GetLicenseInfo("TEST-9999", lic, testpw))
                   Assert.Equal("Serial number not found", Encryption.GetLicenseInfo("TEST-0001", lic, testpw))
                   Assert.Equal("Serial number not found", Encryption.GetLicenseInfo("TEST-0000", lic, "wrong password"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SetBrake_WithoutInterface_ReportsOffOrError_AFailedLevelIsSentAgain()
        Ui.Run(Sub()
                   ' With neither interface flagged, any non-zero level fails.
                   XPV6PlusInterface = False : XPV7Interface = False
                   Dim label = App.Forms.BrakeControl.LabelBrakeStatus
                   Assert.Equal(0, SetBrake(37.5))
                   Assert.Equal("Brake Error", label.Text)
                   Assert.Equal(Color.Red, label.ForeColor)
                   ' Clearing the label shows whether the same level is sent again. The error must
                   ' reappear rather than the call being skipped as unchanged.
                   label.Text = ""
                   Assert.Equal(0, SetBrake(37.5))
                   Assert.Equal("Brake Error", label.Text)
                   ' Level 0 reports the brake as off even without an interface, and no dialog
                   ' appears at any step.
                   Assert.Equal(0, SetBrake(0))
                   Assert.Equal("Brake OFF", label.Text)
                   Assert.Empty(Ui.Dismissed)
               End Sub)
    End Sub

    <Fact>
    Public Sub SetupMCCBoard_FindsOnlyANamedBoard_ItsLicenceCheckRefuses()
        Ui.Run(Sub()
                   Try
                       ' With this variable unset, no board is found and the main form says so.
                       Environment.SetEnvironmentVariable("MCCDAQ_BOARD", Nothing)
                       Assert.False(SetupMCCBoard())
                       Assert.False(MCCInterface)
                       Assert.Equal("MCC Interface not detected", App.Forms.MainForm.LabelMessage.Text)

                       ' The value is split at the colon into board name and ID.
                       Environment.SetEnvironmentVariable("MCCDAQ_BOARD", "USB-1808X:01A2B3C4")
                       Assert.True(SetupMCCBoard())
                       Assert.True(MCCInterface)
                       Assert.Equal("USB-1808X", MCCBoardName)
                       Assert.Equal("01A2B3C4", MCCBoardID)

                       File.WriteAllText(AppDataFolder & "BMSLicense.enc", "")      ' holds no licence
                       ' A failed licence check also clears MCCInterface and drops the program to
                       ' demonstration mode.
                       Assert.False(CheckValidLicense())
                       Assert.False(MCCInterface)
                       Assert.Equal("Demonstration and analysis only", App.Forms.MainForm.LabelMessage.Text)
                   Finally
                       ' Clears the variable and the flag so that later tests see no board.
                       Environment.SetEnvironmentVariable("MCCDAQ_BOARD", Nothing)
                       MCCInterface = False
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ZeroButtons_TakeTheLatestReadingAsOffset_ShowAndLogIt()
        Ui.Run(Sub()
                   Dim main = App.Forms.MainForm
                   TrialTests.OpenExport(70, 1000)                                    ' ends standing at body weight
                   ' The offsets are cleared first so the new ones come from the readings alone.
                   forceoffset = 0 : displacementoffset = 0
                   For i = 0 To SampleCount - 1
                       displacementraw(i) = 0.25F
                   Next
                   ' Button.PerformClick does nothing on a control that cannot be selected, which
                   ' a button on a hidden form is. So the protected OnClick is invoked through
                   ' reflection instead.
                   Dim click = GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                   click.Invoke(main.ButtonZeroVForce, {EventArgs.Empty})            ' the main window is not shown here
                   click.Invoke(main.ButtonZeroDisp, {EventArgs.Empty})
                   ' The trial ends at 70 kg body weight, 70 × 9.807 ≈ 686.5 N, which becomes the
                   ' force offset. The displacement offset takes the 0.25 reading.
                   Assert.InRange(forceoffset, 70 * 9.807 - 1, 70 * 9.807 + 1)
                   Assert.Equal(0.25F, displacementoffset)
                   Assert.Equal(datacollect, calmode)
                   Assert.Equal(CStr(forceoffset), main.TextBoxVForceOffset.Text)
                   ' The newest log line ends with the displacement offset, the calibration factor
                   ' and the force offset, separated by spaces.
                   Assert.EndsWith(" 0.25 " & main.TextBoxForceCalibrationFactor.Text & " " & CStr(forceoffset),
                                   File.ReadAllLines(AppDataFolder & "BMSCalibrationLog.txt").Last())
               End Sub)
    End Sub

    ''' <summary>'#', a prefix up to 'H', then channels 1-6, their 16-bit sum and the heart code, each 4 hex digits followed by ",H" (the last by ",").</summary>
    Private Shared Function LongPacket(ch As Integer(), Optional sumError As Integer = 0) As String
        ' The sum is masked to 16 bits to fit four hex digits, and sumError shifts it so the
        ' packet fails its check. For b, 10 + … + 60 = 210 gives 00D2, or 00D3 with sumError 1.
        Dim sum = (ch.Sum() + sumError) And &HFFFF
        ' The heart code is written as zero.
        Return "#001H" & String.Join(",H", ch.Concat({sum, 0}).Select(Function(v) v.ToString("X4"))) & "," & vbCrLf
    End Function

    <Fact>
    Public Sub ParseOnFly_LongPackets_StoresGoodSamples_CountsBadChecksums()
        Ui.Run(Sub()
                   Dim xpv As New XPVn_Support
                   xpv.Purge(1)
                   ' Starts from an empty store with room for 100 samples.
                   CurIndex = 0 : LastIndex = 0 : samples = 100
                   Dim a = {&H123, &H4567, &H89AB, &HCDEF, &HFFF, 1}, b = {10, 20, 30, 40, 50, 60}
                   ' The block is a stray H before the first '#', then a good a, a bad b and a
                   ' good b.
                   ReadBlock = "H" & LongPacket(a) & LongPacket(b, 1) & LongPacket(b)
                   Dim status As Integer
                   xpv.ParseOnFly(8, False, False, False, status)
                   Assert.Equal(a, {Channel1(0), Channel2(0), Channel3(0), Channel4(0), Channel5(0), Channel6(0)}.Select(Function(v) CInt(v)))
                   ' Only a is stored at this point. The bad b is counted rather than stored, and
                   ' the last b is held because nothing follows it yet.
                   Assert.Equal(1, CurIndex)
                   Assert.Equal(1, TotalBadChecksumCount)
                   Assert.Equal(4, status)                                  ' the last packet waits for more data

                   ' Appending a completes the held b, which lands at index 1. The new a is then
                   ' held the same way.
                   ReadBlock &= LongPacket(a)
                   xpv.ParseOnFly(8, False, False, False, status)
                   Assert.Equal(b, {Channel1(1), Channel2(1), Channel3(1), Channel4(1), Channel5(1), Channel6(1)}.Select(Function(v) CInt(v)))
                   Assert.Equal(2, CurIndex)
                   Assert.Equal(1, TotalBadChecksumCount)

                   ' AnyBadData is checked after Purge(5), so the earlier bad checksum must not
                   ' count toward it.
                   xpv.Purge(5)
                   ReadBlock = "H" & LongPacket(a) & LongPacket(b)
                   xpv.ParseOnFly(8, False, False, False, status)
                   Assert.False(xpv.AnyBadData())                           ' good packets only
               End Sub)
    End Sub

    <Fact>
    Public Sub DeviceCommands_NoDeviceIsNoKnownDevice_DataIsNoRate_XPV7KeepsItsStart()
        Ui.Run(Sub()
                   Dim xpv As New XPVn_Support
                   Try
                       xpv.ResetDeviceFlags()
                       ' After a reset no device counts as known, and starting the data flow
                       ' returns an empty command.
                       Assert.False(xpv.IsAnyKnownDeviceConnected())
                       Assert.Equal("", xpv.StartDataFlow())

                       DeviceBaudRate = 115000
                       xpv.XPVn(&HC3, 25)                                   ' an XPV6 buzzer time, not a rate
                       Assert.Equal(115000, DeviceBaudRate)

                       PreProg = True : StartCommand = "start7"               ' an XPV7
                       ' With a preprogrammed start command, OnStartDataFlow(True) returns False
                       ' and leaves StartCommand as it was set.
                       Assert.False(xpv.OnStartDataFlow(True))
                       Assert.Equal("start7", StartCommand)
                   Finally
                       xpv.ResetDeviceFlags()
                       ' Turns off USB_Read_Delay so that it does not fire during later tests.
                       App.Forms.MainForm.USB_Read_Delay.Enabled = False
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ServiceUSBReadDelay_BadSystemInfoResets_XPV6SerialKeepsTwoDigitsAByte()
        Ui.Run(Sub()
                   Dim xpv As New XPVn_Support
                   Try
                       xpv.ResetDeviceFlags()
                       DeviceBaudRate = 1000000 : Read_Function = 10               ' a system information request
                       ' A reply that does not parse as system information sets up the reset as
                       ' the next step.
                       ReadBlock = "GARBLED,reply"
                       xpv.ServiceUSBReadDelay()
                       Assert.Equal(&HFF, Read_Function)                     ' the reset is what runs next

                       xpv.ResetDeviceFlags()
                       ' At 115000 baud the reply's bytes go into SerialNumber, with each byte
                       ' value written as two digits.
                       DeviceBaudRate = 115000 : Read_Function = 10
                       ReadBlock = Chr(223) & Chr(&H31) & Chr(5) & Chr(&H34) & Chr(7)
                       xpv.ServiceUSBReadDelay()
                       Assert.Equal("0534007", SerialNumber)
                   Finally
                       xpv.ResetDeviceFlags()
                       App.Forms.MainForm.USB_Read_Delay.Enabled = False
                   End Try
               End Sub)
    End Sub
End Class
