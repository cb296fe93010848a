''' <summary>
''' Holds helpers shared across the application. They log status to the form's status box and to a
''' text file, split paths, pick a serial port, log calibration values, check the license and build
''' date, and grade a percentage with a traffic-light colour. Most routines read or write
''' module-level state such as AppDataFolder, USBPortName, the interface flags and the license
''' fields, or controls on MainForm. ReportStatus is the common sink: the license check and the
''' calibration-log error path report through it, and its recovery dialog uses PathOnly to reset
''' AppDataFolder.
''' </summary>
Module FunctionLibrary
    Public Sub ReportStatus(status As String)
        ' Write to status report and file 
        MainForm.RichTextBoxStatusReport.Text &= status & vbCrLf
        ' Repaints at once so the new line shows before the caller carries on with further work.
        MainForm.RichTextBoxStatusReport.Refresh()
        Try
            FileOpen(3, BMSDeclares.AppDataFolder & "BMSSystemStatus.txt", OpenMode.Append)
            PrintLine(3, status)
            FileClose(3)
        Catch ex As Exception
            ' On failure the user may pick the status file by hand, and only its folder is kept;
            ' the current status line is not written again.
            Select Case MsgBox("There is a problem opening the file: " & BMSDeclares.AppDataFolder & "BMSSystemStatus.txt" & " - Do you want to search for this file manually?", MsgBoxStyle.YesNo)
                Case MsgBoxResult.Yes
                    If MainForm.OpenFileDialogSystem.ShowDialog = DialogResult.OK Then
                        ' PathOnly drops the final separator, so it is added back here because
                        ' callers append bare file names to AppDataFolder.
                        BMSDeclares.AppDataFolder = PathOnly(MainForm.OpenFileDialogSystem.FileName) + "\"
                    End If
            End Select
        End Try
    End Sub

    Public Function FileNameOnly(ByVal fname As String) As String
        Do
            ' Strips everything up to and including the first backslash on each pass, e.g.
            ' "C:\a\b.txt" becomes "a\b.txt" and then "b.txt"; a name without a backslash comes
            ' back whole.
            fname = Right(fname, Len(fname) - InStr(fname, "\"))
        Loop While InStr(fname, "\") <> 0
        Return fname
    End Function

    Public Function PathOnly(ByVal fname As String) As String
        ' Everything before the last \ or /; "" for a name with neither.
        Dim i As Integer
        Do
            i = i + 1
        Loop While InStr(i, fname, "\") <> 0 Or InStr(i, fname, "/") <> 0
        Return Left(fname, Math.Max(i - 2, 0))
    End Function

    ''' <summary>
    ''' Sets USBLayer.USBPortName to the interface port: the open one while it is still listed,
    ''' else the first listed ("" when none). On Unix only /dev/ttyUSB* and /dev/ttyACM* count;
    ''' on Windows any COM port.
    ''' </summary>
    Public Sub GetSerialPortNames()
        Dim found As String = ""
        For Each name As String In System.IO.Ports.SerialPort.GetPortNames()
            If Not name.StartsWith("/dev/") OrElse name.StartsWith("/dev/ttyUSB") OrElse name.StartsWith("/dev/ttyACM") Then
                ' The first accepted name fills found, and after that only a match with the
                ' current port can replace it, so the open port wins wherever it appears in the
                ' list.
                If name = USBPortName Or found = "" Then found = name
            End If
        Next
        USBPortName = found
    End Sub

    Public Sub WriteCalibrationLog()
        Try
            Dim filename As String = BMSDeclares.AppDataFolder & "BMSCalibrationLog.txt"
            ' The two header lines are written only when the file is first created; each call then
            ' appends one line.
            If Not System.IO.File.Exists(filename) Then
                Using sw As System.IO.StreamWriter = System.IO.File.CreateText(filename)
                    sw.WriteLine("BMS Calibration Log File")
                    sw.WriteLine("DateAndTime DispCalFactor DispZeroOffset ForceCalFactor ForceZeroOffset")
                End Using
            End If
            ' Open calibration log file for appending
            Using swreport As System.IO.StreamWriter = System.IO.File.AppendText(filename)
                ' Writes a timestamp and the four calibration text boxes in the header's column
                ' order, separated by single spaces.
                swreport.WriteLine(DateTime.Now.ToString("yyyy/MM/dd@HH:mm:ss") + " " + MainForm.TextBoxDisplacementCalibrationFactor.Text +
                                   " " + MainForm.TextBoxDisplacementOffset.Text + " " + MainForm.TextBoxForceCalibrationFactor.Text + " " + MainForm.TextBoxVForceOffset.Text)
            End Using
        Catch ex As Exception
            ' Errors are both shown to the user and written to the status log.
            MsgBox("Error in WriteCalibrationLog" & vbCrLf & ex.Message)
            ReportStatus("Exception error in WriteCalibrationLog" & vbCrLf & ex.Message)
        End Try
    End Sub

    Public Function CheckValidLicense() As Boolean
        Dim today As Date = System.DateTime.Now
        ' Only the first set interface flag is checked, in the order XPV6+, XPV7, MCC.
        If XPV6PlusInterface Then
            licenseinfo = Encryption.GetLicenseInfo(PublicStorage.SerialNumber, AppDataFolder & "\BMSLicense.enc", "LICENSE_PASSWORD_PLACEHOLDER")
            ' When the serial number is not found, nothing is parsed, so licensenum and
            ' licenseexpire keep whatever values they already held.
            If Not (licenseinfo = "Serial number not found") Then Encryption.ParseLicenseInfo(licenseinfo)
            ' TimeSpan.Days counts only whole days, e.g. an expiry 36 hours away gives 1.
            daystoexpiry = licenseexpire.Subtract(today).Days
            If licensenum = PublicStorage.SerialNumber Then
                ReportStatus("License found for XPV6+")
                Return True
            Else
                MsgBox("License code not found for XPV6+ serial number: " & PublicStorage.SerialNumber & vbCrLf & "System will run in demonstration mode")
                ReportStatus("License not found for XPV6+")
                ' Clearing the flag makes later checks treat this hardware as absent, which leaves
                ' the program in demonstration mode.
                XPV6PlusInterface = False
                MainForm.LabelMessage.Text = "Demonstration and analysis only"
                Return False
            End If
        ElseIf XPV7Interface Then
            ' Returns False with no message and leaves the XPV7 flag set.
            If PublicStorage.SerialNumber = Nothing Then
                Return False
            End If
            licenseinfo = Encryption.GetLicenseInfo(PublicStorage.SerialNumber, AppDataFolder & "\BMSLicense.enc", "LICENSE_PASSWORD_PLACEHOLDER")
            If Not (licenseinfo = "Serial number not found") Then Encryption.ParseLicenseInfo(licenseinfo)
            daystoexpiry = licenseexpire.Subtract(today).Days
            If licensenum = PublicStorage.SerialNumber Then
                ReportStatus("License found for XPV7 Interface")
                Return True
            Else
                MsgBox("License code not found for XPV7 Interface serial number: " & PublicStorage.SerialNumber & vbCrLf & "System will run in demonstration and analysis mode")
                ReportStatus("License not found for XPV7 Interface" & PublicStorage.SerialNumber & vbCrLf)
                XPV7Interface = False
                MainForm.LabelMessage.Text = "Demonstration and analysis only"
                Return False
            End If
        ElseIf MCCInterface Then
            licenseinfo = Encryption.GetLicenseInfo(MCCBoardID, AppDataFolder & "\BMSLicense.enc", "LICENSE_PASSWORD_PLACEHOLDER")
            If Not (licenseinfo = "Serial number not found") Then Encryption.ParseLicenseInfo(licenseinfo)
            daystoexpiry = licenseexpire.Subtract(today).Days
            If licensenum = MCCBoardID Then
                ReportStatus("License found for MCC Interface")
                Return True
            Else
                MsgBox("License code not found for MCC Interface serial number: " & MCCBoardID & vbCrLf & "System will run in demonstration and analysis mode")
                ReportStatus("License not found for MCC Interface" & MCCBoardID & vbCrLf)
                MCCInterface = False
                MainForm.LabelMessage.Text = "Demonstration and analysis only"
                Return False
            End If
        Else 'If no hardware present exit
            Return False
        End If
    End Function

    Public Sub CheckDateLegal()
        ' Whole days are counted, so any time less than 24 hours after builddate gives 0 and
        ' closes the form, and so does a clock set before the build date.
        If System.DateTime.Now.Subtract(BMSDeclares.builddate).Days < 1 Then
            MsgBox("Critical error number 666. Exiting program", MsgBoxStyle.Critical, "Critical Error")
            MainForm.Close()
        End If
    End Sub

    Public Function GetColorTrafficLight(percdiff As Integer, percdelta As Integer) As Color
        Dim absdiff As Integer = Math.Abs(percdiff)
        ' With percdelta 5, a difference of -4 gives green, 7 gives orange and 11 gives red.
        If absdiff <= percdelta Then
            GetColorTrafficLight = Color.Green
        ElseIf absdiff <= percdelta * 2 Then
            GetColorTrafficLight = Color.Orange
        ElseIf absdiff > percdelta * 2 Then
            GetColorTrafficLight = Color.Red
        End If
    End Function
End Module
