' Shared routines for a force and displacement measurement program: INI settings through the
' Windows profile-string API, finding the license, squad and media folders, turning sampled force
' and displacement into velocity, acceleration, force and power, detecting the acquisition
' interface, driving the brake, interface language and spreadsheet import. They work on shared
' arrays and counters such as forceraw, force, velocity, SampleCount, SampleRate and weight, with
' a parallel comp set for a comparison trial. Raw arrays, such as those ImportExcelData fills, are
' copied to working arrays by CopyRawDataToArrays, filtered by SmoothDataSets and turned into
' kinematics by a Calc routine, whose results CalculateTrainingVariables then reads.
Imports System.IO
Imports System.Math
Imports MccDaq

Module BMSFunctions

    ''' <summary>
    ''' Tick count from timeGetTime taken at the start of each delay call; every call overwrites it.
    ''' </summary>
    Public lngStartTime As Long

    ''' <summary>
    ''' GetFromINI passes a space-filled String as lpReturnedString and reads the text the API
    ''' writes into it. The return value is the count of characters copied, without the terminating
    ''' null. The W alias with Unicode marshalling keeps non-ASCII section, key and path text
    ''' intact.
    ''' </summary>
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String,
                                            ByVal lpKeyName As String, ByVal lpDefault As String,
                                            ByVal lpReturnedString As String, ByVal nSize As Integer,
                                            ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Returns nonzero on success. The API creates the file, section and key as needed, so AddToINI
    ''' needs no prior setup.
    ''' </summary>
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String,
                                               ByVal lpKeyName As String, ByVal lpString As String,
                                               ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Milliseconds since Windows started, as an unsigned 32-bit value that wraps to zero after
    ''' about 49.7 days; delay allows for that wrap.
    ''' </summary>
    Public Declare Function timeGetTime Lib "winmm.dll" () As UInteger

    ''' <summary>
    ''' Sets the in-memory start values before any settings are read. It must run before
    ''' LoadSettings and SaveSettings, since both use the configfile path set here. It must also run
    ''' before FindInterface, whose serial path copies DefaultSerialNumber. Manuf is filled from
    ''' index 1, so slot 0 is left as it was.
    ''' </summary>
    Public Sub InitialiseSettings()
        ' The INI file lives beside the program; the start values below are set nowhere else.
        configfile = Application.StartupPath & "\BMS.ini"
        exceloutput = False
        calmode = datacollect
        DefaultSerialNumber = My.Settings.DefaultSerialNumber
        LastSerialNumber = My.Settings.LastSerialNumber
        Manuf(1) = My.Settings.Manufact1
        Manuf(2) = My.Settings.Manufact2
        Manuf(3) = My.Settings.Manufact3
        Manuf(4) = My.Settings.Manufact4
        Manuf(5) = My.Settings.Manufact5
        LoggingPackets = False
        samples = samplemax
        ' 1000 Hz start rate. FindInterface sets the same value for a detected board, and
        ' MCCRunADC uses it when SampleRate is zero.
        SampleRate = 1000
        ' A user setting still at its default is saved as empty text under Mono; giving each
        ' its own value makes My.Settings.Save write it.
        For Each setting As System.Configuration.SettingsProperty In My.Settings.Properties
            ' Only user-scoped settings are reassigned: application-scoped ones are read-only
            ' through My.Settings, and assigning them would throw.
            If setting.Attributes.Contains(GetType(System.Configuration.UserScopedSettingAttribute)) Then My.Settings(setting.Name) = My.Settings(setting.Name)
        Next
    End Sub

    ''' <summary>
    ''' Locates three folders, each proven by a marker file: BMSLicense.enc for AppDataFolder,
    ''' Squad.xlsx for SquadFolder and yes.wav for MediaFolder. An empty value takes the default
    ''' under the shared documents folder. If the marker is missing, the default is tried; if it is
    ''' still missing, the user picks a file and its folder is taken. The marker name is appended
    ''' directly, so each folder value must end with a backslash for the test to succeed. One failed
    ''' folder does not stop the others, so up to three dialogs can appear in one call.
    ''' </summary>
    Public Function FindBMSFolders() As Boolean
        Dim AppDataFolderOK As Boolean
        Dim DataFolderOK As Boolean
        Dim MediaFolderOK As Boolean

        'AppDataFolder
        If AppDataFolder = "" Then
            ' An empty value means nothing was loaded, so the default is filled in before the
            ' marker test.
            AppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\"
            ReportStatus("CommonDataFolder NULL - Searching now.")
        End If

        ' A folder from the INI file that no longer holds the license falls through to the default
        ' and then to the dialog.
        If Not (File.Exists(AppDataFolder & "BMSLicense.enc")) Then
            ReportStatus("CommonDataFolder not found - Searching now.")
            AppDataFolderOK = False
            AppDataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\"
            If File.Exists(AppDataFolder & "BMSLicense.enc") Then
                AppDataFolderOK = True
                ReportStatus("CommonDataFolder found:" & AppDataFolder)
            Else
                ReportStatus("Unable to find the license file BMSLicense.enc in folder " & AppDataFolder)
                MsgBox("Unable to find the license file BMSLicense.enc in folder " & AppDataFolder & vbCrLf & "This file is normally in the folder C:\Users\Public\Documents\Privalia\Ballistic Measurement System. Please locate and open file BMSLicense.enc")
                ' The same dialog serves all three prompts. Only the directory, title and file
                ' name are set for the license prompt, so its filter is whatever the dialog last
                ' held, which may be the media filter from an earlier call.
                With MainForm.OpenFileDialogSystem
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\"
                    .Title = "Find license file BMSLicense.enc"
                    .FileName = "BMSLicense.enc"
                End With
                If MainForm.OpenFileDialogSystem.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The backslash is appended to PathOnly's result so the chosen folder matches
                    ' the trailing-backslash form the marker tests use. A cancelled dialog leaves
                    ' the default in the variable and marks the folder as not found.
                    AppDataFolder = PathOnly(MainForm.OpenFileDialogSystem.FileName) + "\"
                    AppDataFolderOK = True
                    ReportStatus("CommonDataFolder found:" & AppDataFolder)
                Else
                    AppDataFolderOK = False
                    ReportStatus("CommonDataFolder NOT found:" & AppDataFolder)
                End If
            End If
        Else
            AppDataFolderOK = True
            ReportStatus("CommonDataFolder found:" & AppDataFolder)
        End If
        'datafolder
        If datafolder = "" Then
            ' datafolder has no marker test; when empty it simply follows the license folder.
            datafolder = AppDataFolder
        End If

        'SquadFolder
        If SquadFolder = "" Then
            SquadFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\DataFolder\"
        End If

        ' DataFolderOK tracks the squad folder. The automatic test needs Squad.xlsx itself, but a
        ' folder picked in the dialog is accepted from any file chosen there.
        If Not (File.Exists(SquadFolder & "Squad.xlsx")) Then
            DataFolderOK = False
            SquadFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\DataFolder\"
            If File.Exists(SquadFolder & "Squad.xlsx") Then
                DataFolderOK = True
                ReportStatus("SquadFolder found:" & SquadFolder)
            Else
                DataFolderOK = False
                MsgBox("Unable to find the squad files which are normally in the folder C:\Users\Public\Documents\Privalia\Ballistic Measurement System\DataFolder. Please locate and open a squad file")
                With MainForm.OpenFileDialogSystem
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\DataFolder\"
                    .Title = "Find a squad file e.g. Squad.xlsx"
                    .FileName = "Squad.xlsx"
                    ' Setting Filter here changes the shared dialog for later prompts too, until
                    ' another prompt sets its own.
                    .Filter = "Excel files (*.xls;*.xlsx)|*.xls;*.xlsx|All files (*.*)|*.*"
                End With
                If MainForm.OpenFileDialogSystem.ShowDialog = Windows.Forms.DialogResult.OK Then
                    SquadFolder = PathOnly(MainForm.OpenFileDialogSystem.FileName) + "\"
                    DataFolderOK = True
                    ReportStatus("SquadFolder found:" & SquadFolder)
                Else
                    DataFolderOK = False
                    ReportStatus("SquadFolder NOT found:" & SquadFolder)
                End If
            End If
        Else
            DataFolderOK = True
            ReportStatus("SquadFolder found:" & SquadFolder)
        End If

        'MediaFolder
        If MediaFolder = "" Then
            MediaFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\MediaFiles\"
        End If

        ' MediaFolder is proven by yes.wav alone; over.wav and under.wav, the default sound names,
        ' are not checked.
        If Not (File.Exists(MediaFolder & "yes.wav")) Then
            MediaFolderOK = False
            MediaFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\MediaFiles\"
            If File.Exists(MediaFolder & "yes.wav") Then
                MediaFolderOK = True
                ReportStatus("MediaFolder found:" & MediaFolder)
            Else
                MediaFolderOK = False
                MsgBox("Unable to find the media files which are normally in the folder C:\Users\Public\Documents\Privalia\Ballistic Measurement System\MediaFiles. Please locate and open a media file")
                With MainForm.OpenFileDialogSystem
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\MediaFiles\"
                    .Title = "Find a media file e.g. yes.wav"
                    .FileName = "yes.wav"
                    .Filter = "Media files (*.wav;*.jpg)|*.wav;*.jpg|All files (*.*)|*.*"

                End With
                If MainForm.OpenFileDialogSystem.ShowDialog = Windows.Forms.DialogResult.OK Then
                    MediaFolder = PathOnly(MainForm.OpenFileDialogSystem.FileName) + "\"
                    MediaFolderOK = True
                    ReportStatus("MediaFolder found:" & MediaFolder)
                Else
                    MediaFolderOK = False
                    ReportStatus("MediaFolder NOT found:" & MediaFolder)
                End If
            End If
        Else
            MediaFolderOK = True
            ReportStatus("MediaFolder found:" & MediaFolder)
        End If

        ' True only when all three folders were found or picked.
        If Not AppDataFolderOK Or Not DataFolderOK Or Not MediaFolderOK Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes every setting to configfile. Nothing is written while loading or BMSclosing is set.
    ''' No AddToINI result is checked.
    ''' </summary>
    Public Sub SaveSettings()
        If loading Or BMSclosing Then
            Exit Sub
        End If

        ReportStatus("Saving App Configuration: " & configfile)

        ' Sections and keys written here must match the ones LoadSettings reads, or a saved value
        ' is never read back.
        AddToINI("Sampling and Calibration", "samplerate", CStr(PublicStorage.SampleRate), configfile)
        ' CStr uses the current culture, so under a comma-decimal locale 0.01 is written as 0,01.
        ' GetFromINI turns the comma back into a point, so Val reads 0.01.
        AddToINI("Sampling and Calibration", "forcecalfactor", CStr(forcecalfactor), configfile)
        AddToINI("Sampling and Calibration", "dispcalfactor", CStr(dispcalfactor), configfile)
        AddToINI("Sampling and Calibration", "loadcell1", CStr(loadcell1), configfile)
        AddToINI("Sampling and Calibration", "loadcell2", CStr(loadcell2), configfile)
        AddToINI("Sampling and Calibration", "loadcell3", CStr(loadcell3), configfile)
        AddToINI("Sampling and Calibration", "loadcell4", CStr(loadcell4), configfile)
        AddToINI("Sampling and Calibration", "forceoffset", CStr(forceoffset), configfile)
        AddToINI("Sampling and Calibration", "forceoffset1", CStr(forceoffset1), configfile)
        AddToINI("Sampling and Calibration", "forceoffset2", CStr(forceoffset2), configfile)
        AddToINI("Sampling and Calibration", "forceoffset3", CStr(forceoffset3), configfile)
        AddToINI("Sampling and Calibration", "forceoffset4", CStr(forceoffset4), configfile)
        AddToINI("Sampling and Calibration", "displacementoffset", CStr(displacementoffset), configfile)

        AddToINI("Files and Folders", "datafolder", datafolder, configfile)
        AddToINI("Files and Folders", "AppDataFolder", AppDataFolder, configfile)
        AddToINI("Files and Folders", "SquadFolder", SquadFolder, configfile)
        AddToINI("Files and Folders", "MediaFolder", MediaFolder, configfile)
        AddToINI("Files and Folders", "squadfilename", SquadFileName, configfile)
        AddToINI("Files and Folders", "lastdatafile", lastdatafile, configfile)

        AddToINI("Data Analysis", "forcefiltercutoff", CStr(forcefiltercutoff), configfile)
        AddToINI("Data Analysis", "dispfiltercutoff", CStr(dispfiltercutoff), configfile)
        AddToINI("Data Analysis", "velocityfiltercutoff", CStr(velocityfiltercutoff), configfile)
        AddToINI("Data Analysis", "accelfiltercutoff", CStr(accelfiltercutoff), configfile)
        AddToINI("Data Analysis", "forcethreshold", CStr(forcethreshold), configfile)

        AddToINI("Options", "distanceunits", distanceunits, configfile)
        AddToINI("Options", "speedunits", speedunits, configfile)
        AddToINI("Options", "forceunits", forceunits, configfile)
        AddToINI("Options", "targetsampletime", CStr(targetsampletime), configfile)
        ' Booleans are written as lower-case true or false through TextFromTrueFalse, the form
        ' TrueFalseFromText reads back.
        AddToINI("Options", "showfeedback", TextFromTrueFalse(showfeedback), configfile)
        AddToINI("Options", "showbrakecontrol", TextFromTrueFalse(showbrakecontrol), configfile)
        AddToINI("Options", "oversoundfile", oversoundfile, configfile)
        AddToINI("Options", "undersoundfile", undersoundfile, configfile)
        ' playsound comes from the audio checkbox on BMSCoach, not from audiotrue, which is what
        ' LoadSettings fills from this key.
        AddToINI("Options", "playsound", TextFromTrueFalse(BMSCoach.CheckBoxAudioFeedback.Checked), configfile)
        AddToINI("Options", "targetscore", CStr(targetscore), configfile)
        AddToINI("Options", "feedbackvariable", feedbackvariable, configfile)
        AddToINI("Options", "intertrialdelay", CStr(intertrialdelay), configfile)
        AddToINI("Options", "countindelay", CStr(countindelay), configfile)
        AddToINI("Options", "language", language, configfile)

    End Sub

    ''' <summary>
    ''' Reads every setting from configfile into the shared variables. Each key has a default; when
    ''' the key is absent, GetFromINI returns that default and writes it into the file, so a first
    ''' run fills the INI. Numbers go through Val, which reads up to the first character it cannot
    ''' use, so 12abc gives 12 and text with no leading number gives 0. An exception stops the
    ''' remaining reads and shows its details, while variables already set keep their new values.
    ''' </summary>
    Public Sub LoadSettings()
        Try
            ReportStatus("BMS CONFIGURATION")
            ReportStatus("Loading App Configuration: " & configfile)

            'Load stored object positions and settings and other app properties
            forcecalfactor = Val(GetFromINI("Sampling and Calibration", "forcecalfactor", "0.01", configfile))
            dispcalfactor = Val(GetFromINI("Sampling and Calibration", "dispcalfactor", "0.06", configfile))
            loadcell1 = Val(GetFromINI("Sampling and Calibration", "loadcell1", "1.00", configfile))
            loadcell2 = Val(GetFromINI("Sampling and Calibration", "loadcell2", "1.00", configfile))
            loadcell3 = Val(GetFromINI("Sampling and Calibration", "loadcell3", "1.00", configfile))
            loadcell4 = Val(GetFromINI("Sampling and Calibration", "loadcell4", "1.00", configfile))
            forceoffset = Val(GetFromINI("Sampling and Calibration", "forceoffset", "0.00", configfile))
            forceoffset1 = Val(GetFromINI("Sampling and Calibration", "forceoffset1", "0.00", configfile))
            forceoffset2 = Val(GetFromINI("Sampling and Calibration", "forceoffset2", "0.00", configfile))
            forceoffset3 = Val(GetFromINI("Sampling and Calibration", "forceoffset3", "0.00", configfile))
            forceoffset4 = Val(GetFromINI("Sampling and Calibration", "forceoffset4", "0.00", configfile))
            displacementoffset = Val(GetFromINI("Sampling and Calibration", "displacementoffset", "0.00", configfile))

            ' Folder defaults here have no trailing backslash, except AppDataFolder's.
            ' FindBMSFolders later tests each folder with its marker file and replaces any folder
            ' whose marker it cannot find.
            datafolder = GetFromINI("Files and Folders", "datafolder", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\DataFolder", configfile)
            AppDataFolder = GetFromINI("Files and Folders", "AppDataFolder", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\", configfile)
            SquadFolder = GetFromINI("Files and Folders", "SquadFolder", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\DataFolder", configfile)
            MediaFolder = GetFromINI("Files and Folders", "MediaFolder", Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) + "\Privalia\Ballistic Measurement System\MediaFolder", configfile)
            SquadFileName = GetFromINI("Files and Folders", "squadfilename", "squad.xls", configfile)
            lastdatafile = GetFromINI("Files and Folders", "lastdatafile", "", configfile)

            forcefiltercutoff = Val(GetFromINI("Data Analysis", "forcefiltercutoff", "50", configfile))
            dispfiltercutoff = Val(GetFromINI("Data Analysis", "dispfiltercutoff", "15", configfile))
            velocityfiltercutoff = Val(GetFromINI("Data Analysis", "velocityfiltercutoff", "15", configfile))
            accelfiltercutoff = Val(GetFromINI("Data Analysis", "accelfiltercutoff", "15", configfile))
            forcethreshold = Val(GetFromINI("Data Analysis", "forcethreshold", "50", configfile))

            distanceunits = GetFromINI("Options", "distanceunits", "metres", configfile)
            speedunits = GetFromINI("Options", "speedunits", "metres/second", configfile)
            forceunits = GetFromINI("Options", "forceunits", "Newtons", configfile)
            targetsampletime = Val(GetFromINI("Options", "targetsampletime", "10", configfile))

            showfeedback = GetFromINI("Options", "showfeedback", "False", configfile)
            showbrakecontrol = GetFromINI("Options", "showbrakecontrol", "False", configfile)
            oversoundfile = GetFromINI("Options", "oversoundfile", "over.wav", configfile)
            undersoundfile = GetFromINI("Options", "undersoundfile", "under.wav", configfile)

            ' Any text other than true in any letter case, including a damaged entry, gives False.
            audiotrue = TrueFalseFromText(GetFromINI("Options", "playsound", "False", configfile))
            targetscore = Val(GetFromINI("Options", "targetscore", "2.0", configfile))
            feedbackvariable = GetFromINI("Options", "feedbackvariable", "Peak Velocity", configfile)
            intertrialdelay = Val(GetFromINI("Options", "intertrialdelay", "5.0", configfile))
            countindelay = Val(GetFromINI("Options", "countindelay", "3.0", configfile))
            language = GetFromINI("Options", "language", "English", configfile)

        Catch ex As Exception
            MsgBox("Error loading settings from Configuration file." & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the stored value for a section and key, or sDefault when the key is absent or its
    ''' value is empty. The empty text passed as the API default makes both cases return zero
    ''' characters. A key stored with an empty value is therefore replaced by sDefault in the file,
    ''' unless sDefault is itself empty. Every value found has each comma replaced by a point,
    ''' folder and file names included.
    ''' </summary>
    Public Function GetFromINI(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String, ByVal sIniFile As String) As String
        'This function only returns strings. Specific numeric val function must be called to convert if necessary.
        Dim sTemp As String = " "
        Dim x As Integer
        Dim sLen As Long
        ' Adds 254 spaces to the single starting space, giving a 255-character buffer; the API
        ' truncates a longer value to fit and null-terminates it.
        For x = 1 To 254
            sTemp = sTemp & " "
        Next
        Dim sVal As String
        Dim sText As String = ""
        sLen = GetPrivateProfileString(sSection, sKey, sText, sTemp, Len(sTemp), sIniFile)
        If sLen = 0 Then
            If Not sDefault = "" Then
                AddToINI(sSection, sKey, sDefault, sIniFile)
            End If
            Return sDefault
        Else
            ' Keeps only the text before the null the API writes after the value, dropping the
            ' padding spaces beyond it.
            sVal = Left(sTemp, InStr(sTemp, vbNullChar) - 1)
            ' Example: a value stored as 0,5 under a comma-decimal locale is returned as 0.5,
            ' which Val reads as one half; a folder named Data,2 comes back as Data.2.
            sVal = Replace(sVal, ",", ".")
            Return sVal
        End If
    End Function

    ''' <summary>
    ''' True when the API reports success; no caller in this module checks it.
    ''' </summary>
    Public Function AddToINI(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, ByVal sIniFile As String) As Boolean
        Return WritePrivateProfileString(sSection, sKey, sValue, sIniFile) <> 0
    End Function

    ''' <summary>
    ''' Case-insensitive: True, TRUE and true give True. Anything else, including empty text, gives
    ''' False.
    ''' </summary>
    Public Function TrueFalseFromText(ByVal trueorfalse As String) As Boolean
        If LCase(trueorfalse) = "true" Then
            Return True
        ElseIf LCase(trueorfalse) = "false" Then
            Return False
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes lower-case true or false, the form SaveSettings stores and TrueFalseFromText accepts.
    ''' </summary>
    Public Function TextFromTrueFalse(ByVal trueorfalse As Boolean) As String
        If trueorfalse = True Then
            Return "true"
        ElseIf trueorfalse = False Then
            Return "false"
        Else
            Return "unknown"
        End If
    End Function

    ''' <summary>
    ''' Copies the raw arrays into the working arrays, which smoothing and the Calc routines change
    ''' in place, so the raw data stays untouched and can be processed again. Right force is the sum
    ''' of channels 1 and 2 and left force of channels 3 and 4; for example, force1raw 200 N and
    ''' force2raw 210 N give forceright 410 N. Only indices below SampleCount are copied, so a count
    ''' of zero copies nothing.
    ''' </summary>
    Public Sub CopyRawDataToArrays()
        Try
            Dim count As Long
            For count = 0 To (SampleCount - 1)
                displacement(count) = displacementraw(count)
                force(count) = forceraw(count)
                forceright(count) = force1raw(count) + force2raw(count)
                forceleft(count) = force3raw(count) + force4raw(count)
            Next

            ' The comparison set is copied only when Comparison is set, using its own sample
            ' count.
            If Comparison = True Then
                For count = 0 To (compsamplecount - 1)
                    compdisplacement(count) = compdisplacementraw(count)
                    compforce(count) = compforceraw(count)
                    compforceright(count) = compforce1raw(count) + compforce2raw(count)
                    compforceleft(count) = compforce3raw(count) + compforce4raw(count)
                Next
            End If
        Catch ex As Exception
            MsgBox("Error in CopyRawDataToArrays" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Zero-lag low-pass filter: a second-order Butterworth section run forward and then backward
    ''' over dat1, with Fs the sample rate and Fc the cutoff in Hz. The array is changed in place;
    ''' ByVal passes the array reference, so the caller sees the filtered values. The data is padded
    ''' on both sides with a point-reflected copy, so the filter's start-up transient falls in the
    ''' padding. The Static buffer is shared by all calls but reseeded before each pass, so no state
    ''' carries between calls.
    ''' </summary>
    Sub Smooth(ByVal Num As Long, ByVal dat1() As Single, ByVal Fs As Single, ByVal Fc As Single)

        Dim i As Long
        Static buffer(3) As Single
        Dim K, Root, KSquared, Ratio, a, b, c, d, e, g As Single
        Dim leftBuffer() As Single
        Dim tmpBuffer() As Single
        Dim rightBuffer() As Single
        Dim m1, m2 As Single
        Dim work() As Single

        ' work holds three blocks of Num samples: left padding, the data, right padding.
        ReDim work(Num * 3)
        ReDim tmpBuffer(Num)
        ReDim leftBuffer(Num)
        ReDim rightBuffer(Num)

        Try

            ' With no samples the routine returns before touching dat1.
            If Num < 1 Then
                Exit Sub
            End If

            ' Each padding block is the data reversed and mirrored through an end point: left(i) =
            ' 2*dat1(0) - dat1(Num-1-i). Example: data 1, 2, 4 gives left padding -2, 0, 1 and
            ' right padding 4, 6, 7, so the joined sequence keeps rising across both ends.
            m1 = 2 * dat1(0)
            m2 = 2 * dat1(Num - 1) 'ensure end point continuity

            For i = 0 To Num - 1
                leftBuffer(i) = -dat1(Num - 1 - i) + m1
            Next
            For i = 0 To Num - 1
                tmpBuffer(i) = dat1(i)
            Next
            For i = 0 To Num - 1
                rightBuffer(i) = -dat1(Num - 1 - i) + m2
            Next

            For i = 0 To Num - 1
                work(i) = leftBuffer(i)
            Next
            For i = 0 To Num - 1
                work(Num + i) = tmpBuffer(i)
            Next
            For i = 0 To Num - 1
                work(2 * Num + i) = rightBuffer(i)
            Next

            ' Two passes of the filter lower its cutoff, so the per-pass cutoff is raised by
            ' dividing by 0.802 to bring the combined cutoff near the requested one. Example: a
            ' requested 15 Hz becomes about 18.7 Hz per pass.
            Fc = Fc / 0.802   'correct for cut off frequency

            ' K is the prewarped frequency of the bilinear transform. Example at Fs 1000 and Fc
            ' 18.7: K is about 0.0588 and a about 0.0032. a, b and c weight the current and two
            ' previous inputs; d and e weight the two previous outputs. Since a+b+c is 4a and d+e
            ' is 1-4a, g comes to 1 up to rounding, so a constant signal passes unchanged.
            K = Tan(PI * Fc / Fs)
            Root = Sqrt(2) * K
            KSquared = K * K
            a = KSquared / (1 + Root + KSquared)
            b = a * 2
            c = a
            Ratio = 2 * a / KSquared
            d = -2 * a + Ratio
            e = 1 - 2 * a - Ratio
            g = a + b + c + d + e

            'forward filter
            buffer(1) = work(1)
            ' The pass starts at index 10 and stops 10 before the end, so the edge samples it
            ' skips lie inside the padding. Outputs are written to work(i-2) only after that slot
            ' has been read as an input for this step, so every input read is still unfiltered.
            ' Each output lands at its own index two steps after it is computed, and buffer(0) and
            ' buffer(1) carry the two previous outputs.
            buffer(0) = work(0)
            For i = 10 To Num * 3 - 10
                buffer(2) = (a * work(i) + b * work(i - 1) + c * work(i - 2)) + d * buffer(1) + e * buffer(0)
                work(i - 2) = buffer(0)
                buffer(0) = buffer(1)
                buffer(1) = buffer(2)
            Next

            ' The backward pass is seeded from the last two work points and runs toward the start,
            ' writing outputs two places ahead. Running in reverse cancels the phase shift of the
            ' forward pass, so peaks keep their timing.
            buffer(1) = work(Num * 3 - 2)
            buffer(0) = work(Num * 3 - 1)

            'reverse filter
            For i = Num * 3 - 3 To 1 Step -1
                buffer(2) = (a * work(i) + b * work(i + 1) + c * work(i + 2)) + d * buffer(1) + e * buffer(0)
                work(i + 2) = buffer(0)
                buffer(0) = buffer(1)
                buffer(1) = buffer(2)
            Next

            ' The middle block, now filtered both ways, is copied back over dat1 and the padding
            ' is discarded.
            For i = 0 To Num
                dat1(i) = work(Num + i)
            Next
        Catch ex As Exception
            MsgBox("Error in Smooth" & vbCrLf & ex.Message)
            ReportStatus("Exception error in Smooth" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Derives velocity and acceleration from displacementraw by finite differences, each from its
    ''' own smoothed copy. The first pass smooths at accelfiltercutoff and fills acceleration. The
    ''' second reloads the raw data, smooths at velocityfiltercutoff and overwrites velocity, so the
    ''' two can use different cutoffs. Fewer than 50 samples leaves both arrays unchanged, and the
    ''' displacement array is never written here.
    ''' </summary>
    Sub Differentiate()
        Dim legs, legc, lege As Single
        Dim acceli As Single
        Dim k As Long
        Dim timem1 As Single
        Dim work() As Single

        ReDim work(SampleCount + 1)

        Try

            If SampleCount < 50 Then Exit Sub

            For k = 0 To SampleCount - 1
                work(k) = displacementraw(k)
            Next

            ' A cutoff below 1 Hz skips smoothing, and the raw data is differentiated as it is.
            If accelfiltercutoff >= 1 Then Smooth(SampleCount, work, SampleRate, accelfiltercutoff)

            ' Sample period in seconds: 0.001 at 1000 Hz.
            timem1 = 1 / SampleRate

            For k = 0 To SampleCount - 1
                ' Interior points: legs, legc and lege are central-difference velocities centred
                ' at k-1, k and k+1. Acceleration is the change from legs to lege over two
                ' periods, equal to (x(k+2) - 2x(k) + x(k-2)) / (4 dt²). Example at dt 0.001 with
                ' x = t², sampled as 0, 1e-6, 4e-6, 9e-6, 16e-6 m: at k 2, legs is 0.002, lege
                ' 0.006 and acceleration 2 m/s².
                If k >= 2 And k <= SampleCount - 3 Then
                    legs = (work(k) - work(k - 2)) / (2 * timem1)
                    legc = (work(k + 1) - work(k - 1)) / (2 * timem1)
                    lege = (work(k + 2) - work(k)) / (2 * timem1)
                    acceli = (lege - legs) / (2 * timem1)
                End If
                ' The first two and last two points lack neighbours on one side, so they use
                ' one-sided differences over a single period.
                If k = 1 Then
                    legs = (work(k) - work(k - 1)) / timem1
                    legc = (work(k + 1) - work(k - 1)) / (2 * timem1)
                    lege = (work(k + 2) - work(k)) / (2 * timem1)
                    acceli = (lege - legs) / (2 * timem1)
                End If
                If k = 0 Then
                    legs = (work(k + 1) - work(k)) / timem1
                    legc = (work(k + 1) - work(k)) / timem1
                    lege = (work(k + 2) - work(k + 1)) / timem1
                    acceli = (lege - legs) / timem1
                End If
                If k = SampleCount - 1 Then
                    legs = (work(k - 1) - work(k - 2)) / timem1
                    legc = (work(k) - work(k - 1)) / timem1
                    lege = (work(k) - work(k - 1)) / timem1
                    acceli = (lege - legs) / timem1
                End If
                If k = SampleCount - 2 Then
                    legs = (work(k) - work(k - 1)) / timem1
                    legc = (work(k + 1) - work(k - 1)) / (2 * timem1)
                    lege = (work(k + 1) - work(k)) / timem1
                    acceli = (lege - legs) / timem1
                End If
                velocity(k) = legc
                acceleration(k) = acceli
            Next

            ' The first pass filtered work in place, so it is reloaded from the raw data before
            ' the velocity pass.
            For k = 0 To SampleCount - 1
                work(k) = displacementraw(k)
            Next

            ' Acceleration keeps its first-pass values; only velocity is replaced below.
            If velocityfiltercutoff >= 1 Then Smooth(SampleCount, work, SampleRate, velocityfiltercutoff)

            timem1 = 1 / SampleRate

            For k = 0 To SampleCount - 1
                If k >= 2 And k <= SampleCount - 3 Then
                    legs = (work(k) - work(k - 2)) / (2 * timem1)
                    legc = (work(k + 1) - work(k - 1)) / (2 * timem1)
                    lege = (work(k + 2) - work(k)) / (2 * timem1)
                End If
                If k = 1 Then
                    legs = (work(k) - work(k - 1)) / timem1
                    legc = (work(k + 1) - work(k - 1)) / (2 * timem1)
                    lege = (work(k + 2) - work(k)) / (2 * timem1)
                End If
                If k = 0 Then
                    legs = (work(k + 1) - work(k)) / timem1
                    legc = (work(k + 1) - work(k)) / timem1
                    lege = (work(k + 2) - work(k + 1)) / timem1
                End If
                If k = SampleCount - 1 Then
                    legs = (work(k - 1) - work(k - 2)) / timem1
                    legc = (work(k) - work(k - 1)) / timem1
                    lege = (work(k) - work(k - 1)) / timem1
                End If
                If k = SampleCount - 2 Then
                    legs = (work(k) - work(k - 1)) / timem1
                    legc = (work(k + 1) - work(k - 1)) / (2 * timem1)
                    lege = (work(k + 1) - work(k)) / timem1
                End If
                velocity(k) = legc
            Next
        Catch ex As Exception
            MsgBox("Error in Differentiate" & vbCrLf & ex.Message)
            ReportStatus("Error in Differentiate" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Integrates force forward in time to velocity and displacement, starting at rest at zero.
    ''' weight serves as mass in kg: net force is force minus weight times 9.807, and dividing it by
    ''' weight gives acceleration; each step uses the trapezoid rule. Power is force times velocity,
    ''' and acceleration is stored as force divided by mass minus g. The comparison set is done the
    ''' same way with compweight and compsamplerate.
    ''' </summary>
    Public Sub CalcFromForce()
        Dim dispzero As Single
        Dim velzero As Single
        Dim i As Integer
        Dim prevforce As Single
        Dim nextforce As Single

        Try
            dispzero = 0.0
            velzero = 0.0
            velocity(0) = velzero
            displacement(0) = dispzero + velocity(0) / SampleRate
            power(0) = force(0) * velocity(0)
            acceleration(0) = force(0) / weight - 9.807

            For i = 1 To SampleCount - 1
                prevforce = force(i - 1)
                nextforce = force(i)
                prevforce = prevforce - weight * 9.807
                nextforce = nextforce - weight * 9.807
                ' Both branches add the smaller value plus half the difference, which is the mean
                ' of the two, so each step is a trapezoid area. Example: net forces 100 N then 200
                ' N, mass 80 kg, 1000 Hz: velocity rises by (100 + 50) / 1000 / 80 = 0.001875 m/s.
                If nextforce > prevforce Then
                    velocity(i) = velocity(i - 1) + prevforce / SampleRate / weight + (nextforce - prevforce) / SampleRate / weight / 2
                Else
                    velocity(i) = velocity(i - 1) + nextforce / SampleRate / weight + (prevforce - nextforce) / SampleRate / weight / 2
                End If
                ' With no net force at either end, velocity is carried over exactly.
                If prevforce = 0 And nextforce = 0 Then
                    velocity(i) = velocity(i - 1)
                End If
                ' Displacement uses the same trapezoid rule on velocity: the mean of the two
                ' velocities divided by the sample rate.
                If velocity(i) > velocity(i - 1) Then
                    displacement(i) = displacement(i - 1) + velocity(i - 1) / SampleRate + (velocity(i) - velocity(i - 1)) / SampleRate / 2
                Else
                    displacement(i) = displacement(i - 1) + velocity(i) / SampleRate + (velocity(i - 1) - velocity(i)) / SampleRate / 2

                End If
                If velocity(i) = velocity(i - 1) Then
                    displacement(i) = displacement(i - 1)
                End If
                power(i) = force(i) * velocity(i)
                acceleration(i) = force(i) / weight - 9.807
            Next

            ' The comparison trial is processed only when Comparison is set, and it starts at rest
            ' at zero like the main one.
            If Comparison = True Then
                dispzero = 0.0
                velzero = 0.0
                compvelocity(0) = velzero
                compdisplacement(0) = dispzero + velocity(0) / compsamplerate
                comppower(0) = compforce(0) * compvelocity(0)
                compacceleration(0) = compforce(0) / compweight - 9.807
                For i = 1 To compsamplecount - 1
                    prevforce = compforce(i - 1)
                    nextforce = compforce(i)
                    prevforce = prevforce - compweight * 9.807
                    nextforce = nextforce - compweight * 9.807
                    If nextforce > prevforce Then
                        compvelocity(i) = compvelocity(i - 1) + prevforce / compsamplerate / compweight + (nextforce - prevforce) / compsamplerate / compweight / 2
                    Else
                        compvelocity(i) = compvelocity(i - 1) + nextforce / compsamplerate / compweight + (prevforce - nextforce) / compsamplerate / compweight / 2
                    End If
                    If prevforce = 0 And nextforce = 0 Then
                        compvelocity(i) = compvelocity(i - 1)
                    End If
                    If compvelocity(i) > compvelocity(i - 1) Then
                        compdisplacement(i) = compdisplacement(i - 1) + compvelocity(i - 1) / compsamplerate + (compvelocity(i) - compvelocity(i - 1)) / compsamplerate / 2
                    Else
                        compdisplacement(i) = compdisplacement(i - 1) + compvelocity(i) / compsamplerate + (compvelocity(i - 1) - compvelocity(i)) / compsamplerate / 2
                    End If
                    If compvelocity(i) = compvelocity(i - 1) Then
                        compdisplacement(i) = compdisplacement(i - 1)
                    End If
                    comppower(i) = compforce(i) * compvelocity(i)
                    compacceleration(i) = compforce(i) / compweight - 9.807
                Next
            End If
        Catch ex As Exception
            MsgBox("Error in CalcFromForce" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Integrates backward from the last sample, taking the end of the trial as rest at zero.
    ''' Velocity and displacement at earlier samples are found by subtracting each trapezoid step.
    ''' Power and acceleration are computed as in CalcFromForce. Empty data returns at once.
    ''' </summary>
    Public Sub ReverseCalcFromForce()

        Dim i As Integer
        Dim prevforce, nextforce As Single

        Try

            If SampleCount = 0 Then
                Exit Sub
            End If

            ' The last sample is fixed at zero velocity and displacement, and every earlier value
            ' is built from it.
            velocity(SampleCount - 1) = 0.0
            displacement(SampleCount - 1) = 0.0
            power(SampleCount - 1) = force(SampleCount - 1) * velocity(SampleCount - 1)
            acceleration(SampleCount - 1) = force(SampleCount - 1) / weight - 9.807

            'reverse integration
            For i = SampleCount - 2 To 0 Step -1

                prevforce = force(i)
                nextforce = force(i + 1)

                prevforce = prevforce - weight * 9.807
                nextforce = nextforce - weight * 9.807

                ' The mean of the two net forces over one period is subtracted, because the loop
                ' steps back in time. Example: net 200 N at i+1 and 100 N at i, mass 80 kg, 1000
                ' Hz: velocity(i) is velocity(i+1) minus 0.001875 m/s.
                If nextforce > prevforce Then
                    velocity(i) = velocity(i + 1) - prevforce / SampleRate / weight - (nextforce - prevforce) / SampleRate / weight / 2
                Else
                    velocity(i) = velocity(i + 1) - nextforce / SampleRate / weight - (prevforce - nextforce) / SampleRate / weight / 2
                End If
                If prevforce = 0 And nextforce = 0 Then
                    velocity(i) = velocity(i + 1)
                End If

                If velocity(i) > velocity(i + 1) Then
                    displacement(i) = displacement(i + 1) - velocity(i + 1) / SampleRate - (velocity(i) - velocity(i + 1)) / SampleRate / 2
                Else
                    displacement(i) = displacement(i + 1) - velocity(i) / SampleRate - (velocity(i + 1) - velocity(i)) / SampleRate / 2
                End If
                If velocity(i) = velocity(i + 1) Then
                    displacement(i) = displacement(i + 1)
                End If

                power(i) = force(i) * velocity(i)
                acceleration(i) = force(i) / weight - 9.807
            Next

            ' The comparison set uses compsamplecount, compweight and compsamplerate, with its own
            ' last sample at rest.
            If Comparison = True Then
                compvelocity(compsamplecount - 1) = 0.0
                compdisplacement(compsamplecount - 1) = 0.0
                comppower(compsamplecount - 1) = compforce(compsamplecount - 1) * compvelocity(compsamplecount - 1)
                compacceleration(compsamplecount - 1) = compforce(compsamplecount - 1) / compweight - 9.807

                'reverse integration
                For i = compsamplecount - 2 To 0 Step -1

                    prevforce = compforce(i)
                    nextforce = compforce(i + 1)

                    prevforce = prevforce - compweight * 9.807
                    nextforce = nextforce - compweight * 9.807

                    If nextforce > prevforce Then
                        compvelocity(i) = compvelocity(i + 1) - prevforce / compsamplerate / compweight - (nextforce - prevforce) / compsamplerate / compweight / 2
                    Else
                        compvelocity(i) = compvelocity(i + 1) - nextforce / compsamplerate / compweight - (prevforce - nextforce) / compsamplerate / compweight / 2
                    End If
                    If prevforce = 0 And nextforce = 0 Then
                        compvelocity(i) = compvelocity(i + 1)
                    End If

                    If compvelocity(i) > compvelocity(i + 1) Then
                        compdisplacement(i) = compdisplacement(i + 1) - compvelocity(i + 1) / compsamplerate - (compvelocity(i) - compvelocity(i + 1)) / compsamplerate / 2
                    Else
                        compdisplacement(i) = compdisplacement(i + 1) - compvelocity(i) / compsamplerate - (compvelocity(i + 1) - compvelocity(i)) / compsamplerate / 2
                    End If
                    If compvelocity(i) = compvelocity(i + 1) Then
                        compdisplacement(i) = compdisplacement(i + 1)
                    End If

                    comppower(i) = compforce(i) * compvelocity(i)
                    compacceleration(i) = compforce(i) / compweight - 9.807
                Next
            End If
        Catch ex As Exception
            MsgBox("Error in ReverseCalcFromForce" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes velocity and acceleration from displacement through Differentiate, then sets force to
    ''' mass times acceleration plus g and power to force times velocity. Example: 80 kg at 2 m/s²
    ''' gives 80 × 11.807 = 944.56 N. The loop starts at 1, so force(0) and power(0) keep their
    ''' earlier values.
    ''' </summary>
    Public Sub CalcFromDistOnly()
        Dim j As Integer
        Try
            Differentiate()
            For j = 1 To SampleCount - 1
                force(j) = weight * (acceleration(j) + 9.807)
                power(j) = force(j) * velocity(j)
            Next j
        Catch ex As Exception
            MsgBox("Error in CalcFromDistOnly" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the measured force, takes velocity from displacement through Differentiate, and fills
    ''' power for every sample from index 0.
    ''' </summary>
    Public Sub CalcFromDistAndForce()
        Dim j As Integer
        Try
            Differentiate()
            For j = 0 To SampleCount - 1
                power(j) = force(j) * velocity(j)
            Next j
        Catch ex As Exception
            MsgBox("Error in CalcFromDistAndForce" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Integrates the acceleration array to velocity and displacement with the trapezoid rule,
    ''' starting at rest at zero. Unlike CalcFromForce it subtracts no gravity, so the acceleration
    ''' array must already hold net acceleration. It has no exception handler, so an error reaches
    ''' the caller.
    ''' </summary>
    Public Sub CalcVelDispFromacceleration()
        Dim i As Long
        Dim dispzero As Single
        Dim velzero As Single
        Dim preacceleration As Single
        Dim nextacceleration As Single

        dispzero = 0.0
        velzero = 0.0
        velocity(0) = velzero
        displacement(0) = dispzero + velocity(0) / SampleRate
        power(0) = force(0) * velocity(0)

        For i = 1 To SampleCount - 1
            preacceleration = acceleration(i - 1)
            nextacceleration = acceleration(i)

            If nextacceleration >= preacceleration Then
                velocity(i) = velocity(i - 1) + preacceleration / SampleRate + (nextacceleration - preacceleration) / SampleRate / 2
            Else
                velocity(i) = velocity(i - 1) + nextacceleration / SampleRate + (preacceleration - nextacceleration) / SampleRate / 2
            End If
            If velocity(i) >= velocity(i - 1) Then
                displacement(i) = displacement(i - 1) + velocity(i - 1) / SampleRate + (velocity(i) - velocity(i - 1)) / SampleRate / 2
            Else
                displacement(i) = displacement(i - 1) + velocity(i) / SampleRate + (velocity(i - 1) - velocity(i)) / SampleRate / 2
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Force from mass and acceleration, for indices 1 onward; g here is 9.80665, while the other
    ''' routines use 9.807.
    ''' </summary>
    Public Sub CalcForceFromacceleration()
        Dim j As Integer
        For j = 1 To SampleCount - 1
            force(j) = weight * (acceleration(j) + 9.80665)
        Next j
    End Sub

    ''' <summary>
    ''' Power for indices 1 onward; power(0) keeps its earlier value.
    ''' </summary>
    Public Sub CalcPowerFromForceVelocity()
        Dim j As Integer
        For j = 1 To SampleCount - 1
            power(j) = force(j) * velocity(j)
        Next j
    End Sub

    ''' <summary>
    ''' Low-pass filters the working force and displacement arrays in place with Smooth. A cutoff of
    ''' zero or below skips that group. compforce is smoothed with SampleRate, the main trial's
    ''' rate. Differentiate reads displacementraw, not displacement, so the displacement smoothing
    ''' here does not feed the velocity or acceleration it computes.
    ''' </summary>
    Public Sub SmoothDataSets()
        'SampleRate and SampleCount must be set at instance of call
        Try
            'Smooth acquired data
            If forcefiltercutoff > 0 Then
                Smooth(SampleCount, force, SampleRate, forcefiltercutoff)
                Smooth(SampleCount, forceleft, SampleRate, forcefiltercutoff)
                Smooth(SampleCount, forceright, SampleRate, forcefiltercutoff)
                If compsamplecount > 0 Then
                    Smooth(compsamplecount, compforce, SampleRate, forcefiltercutoff)
                End If
            End If
            If dispfiltercutoff > 0 Then
                Smooth(SampleCount, displacement, SampleRate, dispfiltercutoff)
            End If
        Catch ex As Exception
            MsgBox("Error in SmoothDatasets" & vbCrLf & ex.Message)
            ReportStatus("Exception error in SmoothDataSets" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies indices 0 through numsamples inclusive, so data needs at least numsamples + 1
    ''' elements. CLng rounds numsamples to the nearest whole number, sending halves to the even
    ''' one, so 2.5 becomes 2.
    ''' </summary>
    Public Sub BMSScaleData(ByRef data() As Single, ByVal factor As Single, ByVal numsamples As Single)
        Dim count As Long
        For count = 0 To CLng(numsamples)
            data(count) = data(count) * factor
        Next
    End Sub

    ''' <summary>
    ''' Adds offset to indices 0 through numsamples inclusive, with the same element count and
    ''' rounding rules as BMSScaleData.
    ''' </summary>
    Public Sub OffsetData(ByRef data() As Single, ByVal offset As Single, ByVal numsamples As Single)
        Dim count As Long
        For count = 0 To CLng(numsamples)
            data(count) = data(count) + offset
        Next
    End Sub

    ''' <summary>
    ''' Two-digit text for whole numbers: 5 gives 05 and 12 gives 12. Format rounds, so 9.4 gives
    ''' 09, while 9.6, being above 9, gives 10.
    ''' </summary>
    Public Function NumberToStringLeadZero(ByVal num As Single) As String
        If num <= 9 Then
            Return "0" & Format(num, "0")
        Else
            Return (Format(num, "0"))
        End If

    End Function

    ''' <summary>
    ''' Zeroes indices 0 to 63999 of the main raw and working arrays, which must hold at least 64000
    ''' elements. The four channel arrays, forceleft and forceright are not cleared.
    ''' </summary>
    Public Sub ClearArrays()
        Try
            Dim count As Long
            For count = 0 To 63999
                displacementraw(count) = 0.0
                displacement(count) = 0.0
                velocity(count) = 0.0
                forceraw(count) = 0.0
                force(count) = 0.0
                acceleration(count) = 0.0
                power(count) = 0.0
            Next
        Catch ex As Exception
            MsgBox("Error in ClearArrays" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ClearArrays for the comparison set; compforce1raw to compforce4raw, compforceleft
    ''' and compforceright are not cleared.
    ''' </summary>
    Public Sub ClearComparisonArrays()
        Try

            Dim count As Long
            For count = 0 To 63999
                compdisplacementraw(count) = 0.0
                compdisplacement(count) = 0.0
                compvelocity(count) = 0.0
                compforceraw(count) = 0.0
                compforce(count) = 0.0
                compacceleration(count) = 0.0
                comppower(count) = 0.0
            Next
        Catch ex As Exception
            MsgBox("Error in ClearComparisonArrays" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every line series and phase area on MainForm, so a new trial is drawn from scratch.
    ''' </summary>
    Public Sub ResetGraphs()
        Try
            MainForm.FastLineForce.Clear()
            MainForm.FastLineDisplacement.Clear()
            MainForm.FastLineVelocity.Clear()
            MainForm.FastLineAcceleration.Clear()
            MainForm.FastLinePower.Clear()
            MainForm.FastLineLeftForce.Clear()
            MainForm.FastLineRightForce.Clear()
            MainForm.FastLineCompLeftForce.Clear()
            MainForm.FastLineCompRightForce.Clear()
            MainForm.AreaConcentric.Clear()
            MainForm.AreaEccentric.Clear()
            MainForm.AreaFlight.Clear()
            MainForm.AreaUnloading.Clear()
            MainForm.AreaYielding.Clear()
            MainForm.AreaBraking.Clear()

        Catch ex As Exception
            MsgBox("Error in ResetGraphs" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Resets the live readouts to zero, keeping their usual number of decimals.
    ''' </summary>
    Public Sub ResetReadings()
        MainForm.LabelTime.Text = "0.000"
        MainForm.LabelDistance.Text = "0.00"
        MainForm.LabelVelocity.Text = "0.00"
        MainForm.LabelAcceleration.Text = "0.00"
        MainForm.LabelForce.Text = "0"
        MainForm.LabelPower.Text = "0"
    End Sub

    ''' <summary>
    ''' Moves samples count1 to count2 of the raw channel arrays down to start at index 0, in place.
    ''' Copying in increasing order means each source index is read before anything writes to it,
    ''' because the target is never above the source. SampleCount becomes count2 - count1: for
    ''' example, count1 100 and count2 600 move 501 samples to 0..500 and set SampleCount to 500.
    ''' Working arrays are not touched, so CopyRawDataToArrays must run before they reflect the
    ''' crop.
    ''' </summary>
    Public Sub CropTrial(ByVal count1 As Integer, ByVal count2 As Integer)
        Dim count As Integer
        For count = count1 To count2
            force1raw(count - count1) = force1raw(count)
            force2raw(count - count1) = force2raw(count)
            force3raw(count - count1) = force3raw(count)
            force4raw(count - count1) = force4raw(count)
            forceraw(count - count1) = forceraw(count)
            displacementraw(count - count1) = displacementraw(count)
        Next
        SampleCount = (count2 - count1)
    End Sub

    ''' <summary>
    ''' Probes board numbers 0 and 1 through the MccDaq library; if the library cannot create a
    ''' board, the function returns False at once. The first board whose name contains one of the
    ''' listed models gets a test scan through MCCRunADC. If the scan starts, it is stopped, the
    ''' channels are configured for that model and True is returned. If it does not start, False is
    ''' returned without checking the next board. Boards with other names are skipped.
    ''' </summary>
    Public Function SetupMCCBoard() As Boolean
        Dim BoardNum As Integer
        Dim MaxBoards As Integer = 2
        Dim ChannelNum As Integer
        Dim NumChannels As Integer
        Dim Board1 As Boolean
        Dim ulStat As MccDaq.ErrorInfo
        Dim UserAIMode As Integer

        Board1 = False
        MCCInterface = False
        Try
            For BoardNum = 0 To MaxBoards - 1
                'Create a new device for the next possible device location
                Try
                    Daqboard = New MccDaq.MccBoard(BoardNum)
                Catch ex As Exception
                    ReportStatus("Measurement Computing InstaCal Not installed - Note not required for XPV7 interface")
                    MCCInterface = False
                    SetupMCCBoard = False
                    GoTo MCCexit
                End Try

                MCCInterface = True
                'Create a new device for the next possible device location
                Daqboard = New MccDaq.MccBoard(BoardNum)
                ' Contains matches name fragments, so USB-1808X also passes the USB-1808 test. The
                ' set-up blocks below need the exact name, so a board whose name only contains a
                ' model gets no channel set-up.
                If Daqboard.BoardName.Contains("USB-231") Or Daqboard.BoardName.Contains("USB-234") Or Daqboard.BoardName.Contains("USB-1808") Or Daqboard.BoardName.Contains("USB-1808X") Then
                    ' The serial number comes back through the ByRef argument into MCCBoardID.
                    Daqboard.BoardConfig.GetDeviceSerialNum(MCCBoardID)
                    MCCBoardName = Daqboard.BoardName
                    MainForm.LabelMessage.Text = "Detecting Interface: " & MCCBoardName & " Serial Number: " & MCCBoardID
                    ReportStatus("Looking for Interface: " & MCCBoardName & " Serial Number: " & MCCBoardID)
                    ' Lets the label repaint before the test scan.
                    Application.DoEvents()
                    ' Starts a background scan to prove the board works; MCCStatus reports whether
                    ' it started.
                    MCCRunADC()

                    If MCCStatus = True Then
                        ' The test scan is stopped and its buffer freed before configuration.
                        MCCStopADC()
                        MCCInterface = True
                        Board1 = True
                        SetupMCCBoard = True
                        MainForm.LabelMessage.Text = "Interface: " & MCCBoardName & " Serial Number: " & MCCBoardID & " detected"
                        ReportStatus("Interface: " & MCCBoardName & " Serial Number: " & MCCBoardID & " detected")
                        Daqboard.BoardConfig.GetNumAdChans(NumChannels)

                        ' UserAIMode 1 is reported as single-ended and 0 as differential. The
                        ' USB-231 needs single-ended and warns otherwise, while the USB-1808
                        ' models only report the mode.
                        Daqboard.BoardConfig.GetAIMode(UserAIMode)

                        If MCCBoardName = "USB-231" Then

                            If UserAIMode = 1 Then
                                ReportStatus("USB-231 Analog Input is SingleEnded")
                            End If
                            If UserAIMode = 0 Then
                                ReportStatus("USB-231 analog input is set to differential")
                                MsgBox("A setup problem has been detected. The USB-231 data acquisition hardware is not in single ended mode. Run Instacal and change mode.", MsgBoxStyle.Critical, "Switch USB-231 mode to SingleEnded")
                            End If

                            ' Each channel gets the model's input mode and range; ulStat is
                            ' overwritten by each call and not checked.
                            For ChannelNum = 0 To NumChannels - 1 'Configure the Range for each channel
                                ulStat = Daqboard.AChanInputMode(ChannelNum, AInputMode.SingleEnded)
                                ulStat = Daqboard.BoardConfig.SetDacRange(ChannelNum, Range.Bip10Volts)
                            Next
                        End If
                        If MCCBoardName = "USB-1808" Then

                            If UserAIMode = 1 Then
                                ReportStatus("USB-1808 Analog Input is SingleEnded")
                            End If
                            If UserAIMode = 0 Then
                                ReportStatus("USB-1808 Analog Input is Differential")
                            End If

                            For ChannelNum = 0 To NumChannels - 1 'Configure the Range for each channel
                                ulStat = Daqboard.AChanInputMode(ChannelNum, AInputMode.Differential)
                                ulStat = Daqboard.BoardConfig.SetDacRange(ChannelNum, Range.Uni5Volts)
                            Next
                        End If
                        If MCCBoardName = "USB-1808X" Then

                            If UserAIMode = 1 Then
                                ReportStatus("USB-1808X Analog Input is SingleEnded")
                            End If
                            If UserAIMode = 0 Then
                                ReportStatus("USB-1808X Analog Input is Differential")
                            End If

                            For ChannelNum = 0 To NumChannels - 1 'Configure the Range for each channel
                                ulStat = Daqboard.AChanInputMode(ChannelNum, AInputMode.Differential)
                                ulStat = Daqboard.BoardConfig.SetDacRange(ChannelNum, Range.Uni5Volts)
                            Next
                        End If
                        SetupMCCBoard = True
                        Exit Function
                    Else
                        SetupMCCBoard = False
                        Exit Function
                    End If

                End If
            Next
            ' Reached only when no board name matched.
            If Not Board1 Then
                MainForm.LabelMessage.Text = "MCC Interface not detected"
                ReportStatus("MCC Interface not detected")
                MCCInterface = False
                SetupMCCBoard = False
                Exit Function
            End If
            SetupMCCBoard = False

        Catch ex As Exception
            SetupMCCBoard = False
        End Try
MCCexit:

    End Function

    ''' <summary>
    ''' Stops the background scan and frees its buffer. If either call fails, Stop runs, which
    ''' breaks into a debugger.
    ''' </summary>
    Public Sub MCCStopADC()
        MCCStatus = False
        ulstat = Daqboard.StopBackground(FunctionType.AiFunction)
        If ulstat.Value <> 0 Then
            MsgBox("Measurement Computing Interface Problem")
            Stop
        End If
        ulstat = MccService.WinBufFreeEx(AIMhandle)
        If ulstat.Value <> 0 Then
            Stop
        End If

    End Sub

    ''' <summary>
    ''' Starts a continuous background scan with scaled readings. Channel span and range follow the
    ''' board name: five channels at 0 to 5 V for the USB-1808 models, two at ±10 V for the USB-231.
    ''' The buffer holds one second of all channels, for example 1000 Hz × 5 = 5000 points, and
    ''' Continuous refills it as a ring. On failure errhandler stops the scan and frees the buffer,
    ''' and MCCStatus stays False.
    ''' </summary>
    Public Sub MCCRunADC()
        '**** Things required for acquisition

        Dim options As ScanOptions
        Dim lowchan As Integer
        Dim highchan As Integer

        Try
            If MCCBoardName = "USB-1808X" Then
                AInScanRange = Range.Uni5Volts
                ChannelCount = 5
                lowchan = 0
                highchan = 4
            End If
            If MCCBoardName = "USB-1808" Then
                AInScanRange = Range.Uni5Volts
                ChannelCount = 5
                lowchan = 0
                highchan = 4
            End If
            If MCCBoardName = "USB-231" Then
                AInScanRange = Range.Bip10Volts
                ChannelCount = 2
                lowchan = 0
                highchan = 1
            End If
            ' A zero rate would give an empty buffer, so 1000 Hz is used instead.
            If SampleRate = 0 Then
                SampleRate = 1000
            End If
            AINumPoints = SampleRate * ChannelCount
            ReDim ADData(AINumPoints)
            ' The library allocates this buffer for scaled values, and AIMhandle must later be
            ' freed with WinBufFreeEx, as MCCStopADC, errhandler and MCCExit do.
            AIMhandle = MccService.ScaledWinBufAllocEx(AINumPoints)
            'Fire off a background analog input
            options = MccDaq.ScanOptions.Background + MccDaq.ScanOptions.Continuous + MccDaq.ScanOptions.ScaleData

            ulstat = Daqboard.AInScan(lowchan, highchan, AINumPoints, SampleRate, AInScanRange, AIMhandle, options)

            If Not ulstat.Value = 0 Then
                MCCStatus = False
                errhandler(ulstat)
                Exit Sub
            End If
            MCCStatus = True
        Catch ex As Exception
            MsgBox("Error in MCCRunADC" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the library's message, then stops any background scan and frees the buffer; the
    ''' results of those two calls are not checked.
    ''' </summary>
    Public Sub errhandler(ByVal ulstat As MccDaq.ErrorInfo)
        ReportStatus(ulstat.Message)
        ulstat = Daqboard.StopBackground(FunctionType.AiFunction)
        ulstat = MccService.WinBufFreeEx(AIMhandle)
    End Sub

    ''' <summary>
    ''' Stops acquisition and frees the buffer without checking either result.
    ''' </summary>
    Public Sub MCCExit()
        MCCStatus = False         'Stop background data acquisition
        ulstat = Daqboard.StopBackground(FunctionType.AiFunction)   'tell the universal library to stop the background data acquisition process
        'Free up the buffer used for the ring buffer
        MccDaq.MccService.WinBufFreeEx(AIMhandle)
    End Sub

    ''' <summary>
    ''' Chooses the acquisition interface, trying an MccDaq board first. If a board is found, the
    ''' serial polling timers are disabled, the rate is set to 1000 Hz and the display is set for
    ''' force-based calculation. Otherwise the serial search is set up with 12 retries and the baud
    ''' rate and channel flags from My.Settings. Device -5 marks no device: if it is still -5 after
    ''' InitialiseDefaultData, the program enters analysis mode with demo set and returns False.
    ''' </summary>
    Public Function FindInterface() As Boolean
        XPV7Interface = False
        MCCInterface = False
        XPV6PlusInterface = False

        MainForm.LabelMessage.Text = "Detecting MCC Interface"

        If SetupMCCBoard() Then
            MainForm.LabelMessage.Text = "Interface Unit: " & MCCBoardName & " SN " & MCCBoardID
            ReportStatus("MCC interface unit has been found")
            ReportStatus(vbCrLf & "Model: " & MCCBoardName)
            ReportStatus(vbCrLf & "MCC interface serial number is: " & MCCBoardID)

            MainForm.USBConnectionTimer.Enabled = False
            MainForm.USB_Read_Delay.Enabled = False
            MainForm.USB_Read_Period.Enabled = False

            Device = -5

            SampleRate = 1000

            MainForm.LabelInterface.Text = MCCBoardName
            MainForm.CheckBoxPlotForce.Checked = True
            MainForm.CheckBoxPlotLeftForce.Checked = True
            MainForm.CheckBoxPlotRightForce.Checked = True
            MainForm.CheckCalculateFromForce.Checked = True
            MainForm.CheckCalculateFromDisplacement.Checked = False

            MainForm.CheckBoxShowPhases.Checked = True
            MainForm.CheckBoxAutoPhaseFind.Checked = True

            demo = False
            Return True

        Else
            MCCInterface = False

            MainForm.LabelMessage.Text = "Detecting XPVn Interface"

            ' XPV is declared As Object, so its members are bound at run time.
            Dim XPV As Object = New XPVn_Support
            RestartCounter = 12  'number of retries for serial connections
            Device = -5
            LastDevice = -6

            Model(1) = "XPV6+"
            Model(2) = "XPV7"
            Model(3) = "XPV8"
            Model(4) = ""
            Model(5) = ""

            MainForm.USBConnectionTimer.Enabled = True

            StartingBaudRate = Convert.ToInt32(My.Settings.BaudRate)
            DeviceBaudRate = StartingBaudRate

            XPV6ADChannelFlags = My.Settings.XPV6Channels
            XPV.InitialiseDefaultData()

            ReadSystemInformation = XPVnReadSystemInfo

            ModelNumber = XPV.DeviceToModelNumber(Device)
            SerialNumber = DefaultSerialNumber

            If Device = -5 Then
                'No interface found
                MainForm.LabelMessage.Text = "Analysis Mode"
                demo = True
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies per-device set-up for a device code. Codes 2, 3 and 4 set XPV6ADChannelFlags to 15,
    ''' 1 and 3 and save My.Settings. The nested tests store the flags only when bits 1, 2, 4 and 8
    ''' are all set, which only 15 satisfies; 3 is bits 1 and 2, so (3 And 4) is 0 and nothing is
    ''' stored. Code 8 reports the serial, model and version and caps SampleRate at 200 Hz, so 1000
    ''' becomes 200. The other listed codes do nothing further.
    ''' </summary>
    Public Sub DeviceType(ByVal Device As Integer)
        Dim XPV As Object = New XPVn_Support
        Dim v1 As Integer = XPV.GetResource(0)
        Dim v2 As Integer = XPV.GetResource(1)
        Dim v3 As Integer = XPV.GetResource(2)

        Select Case Device
            Case -5
            Case 2
                XPV6ADChannelFlags = 15
                If (XPV6ADChannelFlags And 1) = 1 Then
                    If (XPV6ADChannelFlags And 2) = 2 Then
                        If (XPV6ADChannelFlags And 4) = 4 Then
                            If (XPV6ADChannelFlags And 8) = 8 Then
                                My.Settings.XPV6Channels = CStr(XPV6ADChannelFlags)
                            End If
                        End If
                    End If
                End If
                My.Settings.Save()

            Case 3
                XPV6ADChannelFlags = 1
                If (XPV6ADChannelFlags And 1) = 1 Then
                    If (XPV6ADChannelFlags And 2) = 2 Then
                        If (XPV6ADChannelFlags And 4) = 4 Then
                            If (XPV6ADChannelFlags And 8) = 8 Then
                                My.Settings.XPV6Channels = CStr(XPV6ADChannelFlags)
                            End If
                        End If
                    End If
                End If
                My.Settings.Save()
            Case 4
                XPV6ADChannelFlags = 3
                If (XPV6ADChannelFlags And 1) = 1 Then
                    If (XPV6ADChannelFlags And 2) = 2 Then
                        If (XPV6ADChannelFlags And 4) = 4 Then
                            If (XPV6ADChannelFlags And 8) = 8 Then
                                My.Settings.XPV6Channels = CStr(XPV6ADChannelFlags)
                            End If
                        End If
                    End If
                End If
                My.Settings.Save()
            Case 5

            Case 11

            Case 15

            Case 6

            Case 12

            Case 16

            Case 7

            Case 13

            Case 17

            Case 8
                ' Trailing spaces are cut from the serial number before it is kept and reported.
                XPV7SerialNumber = SerialNumber.TrimEnd(" "c)
                ReportStatus(vbCrLf & "XPV7 200 Hz interface serial number is: " & XPV7SerialNumber)
                ReportStatus(vbCrLf & "Model: " & Trim(ModelNumber))
                ReportStatus(vbCrLf & "Version: " & Trim(VersionNumber))

                XPV7MaxSampleRate = 200

                If SampleRate > XPV7MaxSampleRate Then
                    SampleRate = XPV7MaxSampleRate
                End If

            Case 9

            Case 10

            Case 14

        End Select

    End Sub

    ''' <summary>
    ''' Finds the phase points (in seconds) of a jump and the trial's results, taken over the contact
    ''' before take-off (jump height over the flight). Flight is where the unsmoothed force is below
    ''' forcethreshold; the movement starts where force first falls forcethreshold below body
    ''' weight; the concentric phase starts at the lowest point (velocity back to zero). The rep
    ''' values go to index reps + 1, the slot CalculateTrainingData fills next.
    ''' </summary>
    Public Sub CalculateTrainingVariables()
        Dim i As Integer
        Dim bodyweight As Single = weight * 9.807
        Dim ecc As Integer = 0
        Dim con As Integer = 0
        ' If no sample falls below forcethreshold, take-off and landing both stay at the last
        ' sample.
        Dim toff As Integer = SampleCount - 1
        Dim landindex As Integer = SampleCount - 1
        Dim minforceindex As Integer = 0

        If SampleCount < 2 Then Exit Sub
        ' Take-off is the first sample from index 1 whose unsmoothed force is under the threshold.
        ' Landing is the first sample from there that is back at or above it.
        For i = 1 To SampleCount - 1
            If forceraw(i) < forcethreshold Then
                toff = i
                Exit For
            End If
        Next
        For i = toff To SampleCount - 1
            If forceraw(i) >= forcethreshold Then
                landindex = i
                Exit For
            End If
        Next
        ' ecc stays 0 if force never drops that far before take-off.
        For i = 0 To toff
            If force(i) < bodyweight - forcethreshold Then
                ecc = i
                Exit For
            End If
        Next
        ' con first moves to the lowest velocity between ecc and take-off, then forward to the
        ' first sample whose velocity is zero or above. If none is found, the For loop leaves i at
        ' toff + 1, which Min clamps to toff. Example: velocity lowest at 420 and back to zero at
        ' 455 gives con 455.
        con = ecc
        For i = ecc To toff
            If velocity(i) < velocity(con) Then con = i
        Next
        For i = con To toff
            If velocity(i) >= 0 Then Exit For
        Next
        con = Min(i, toff)
        ' minforceindex is the lowest force from ecc to con, the start point for the eccentric
        ' rate of force development.
        minforceindex = ecc
        For i = ecc To con
            If force(i) < force(minforceindex) Then minforceindex = i
        Next

        ' Indices become seconds: at 1000 Hz, index 455 is 0.455 s.
        starteccentric = ecc / SampleRate
        startconcentric = con / SampleRate
        takeoff = toff / SampleRate
        landing = landindex / SampleRate

        ' Skip and Take are LINQ over the arrays. maxdis covers take-off to landing inclusive. The
        ' other peaks and minimums cover samples 0 to take-off, or ecc to take-off for the side
        ' minimums.
        maxdis = displacement.Skip(toff).Take(landindex - toff + 1).Max()
        mindis = displacement.Take(toff + 1).Min()
        peakvel = velocity.Take(toff + 1).Max()
        minvel = velocity.Take(toff + 1).Min()
        peakforce = force.Take(toff + 1).Max()
        peakpow = power.Take(toff + 1).Max()
        peakforceleft = forceleft.Take(toff + 1).Max()
        peakforceright = forceright.Take(toff + 1).Max()
        minforceleft = forceleft.Skip(ecc).Take(toff - ecc + 1).Min()
        minforceright = forceright.Skip(ecc).Take(toff - ecc + 1).Min()
        ' Mean slope in N/s from the lowest force to the force at con. Example: 600 N at index 300
        ' and 1800 N at 450, at 1000 Hz, give 1200 × 1000 / 150 = 8000 N/s. A zero-length span
        ' gives 0 instead of dividing by zero.
        avgeccRFD = If(con > minforceindex, (force(con) - force(minforceindex)) * SampleRate / (con - minforceindex), 0)
        Dim peakconindex As Integer = con
        For i = con To toff
            If force(i) > force(peakconindex) Then peakconindex = i
        Next
        ' The same slope, taken from con to the highest force before take-off.
        avgconRFD = If(peakconindex > con, (force(peakconindex) - force(con)) * SampleRate / (peakconindex - con), 0)
        ' Flight samples over contact samples. Example: landing 1300, take-off 1000 and ecc 400
        ' give 300 / 600 = 0.5; VB's / divides as floating point, so the ratio is not truncated.
        fltconratio = If(toff > ecc, (landindex - toff) / (toff - ecc), 0)

        ' Contact time from ecc to take-off, in seconds. WorkDone sums power from con up to the
        ' sample before take-off and divides by the rate, a rectangle-rule integral: 500 samples
        ' averaging 2000 W at 1000 Hz give 1000 J. MnPow is guarded because LINQ Average throws on
        ' an empty sequence.
        ConTm(reps + 1) = (toff - ecc) / SampleRate
        WorkDone(reps + 1) = power.Skip(con).Take(toff - con).Sum() / SampleRate
        MnPow(reps + 1) = If(toff > con, power.Skip(con).Take(toff - con).Average(), 0)
    End Sub

    ''' <summary>
    ''' Sends a brake level in percent to the XPV6+ or XPV7 and updates the status label. Returns 2
    ''' on success, which is the value every caller tests for. A level equal to the last one the
    ''' device took returns 2 without sending anything. olddty starts at 0, so a first call with 0
    ''' sends nothing.
    ''' </summary>
    Public Function SetBrake(ByVal brakeperc As Single) As Integer
        ' Static, so the last level the device accepted is kept between calls.
        Static olddty As Single
        Dim err As Integer = 0
        Dim XPV As Object = New XPVn_Support

        ' DtoAValue records the request even when nothing is sent.
        DtoAValue = brakeperc
        If brakeperc = olddty Then
            Return 2
        End If

        ' If both interface flags are set, DAoutput runs twice; with neither, err stays 0 and the
        ' label shows a failure.
        If XPV6PlusInterface Then
            err = XPV.DAoutput(brakeperc)
        End If
        If XPV7Interface Then
            err = XPV.DAoutput(brakeperc)
        End If

        ' In demo mode err is forced to 0, so the label shows a failure and olddty is reset.
        If demo Then
            MsgBox("Setting brake in Demonstration mode has no effect")
            err = 0
        End If

        If err = 2 Then
            BrakeControl.LabelBrakeStatus.ForeColor = Color.Green
            ' The 0% format multiplies by 100, hence the division: 35 becomes 0.35, shown as 35%.
            BrakeControl.LabelBrakeStatus.Text = "Brake = " & Format(brakeperc / 100, "0%")
        Else
            BrakeControl.LabelBrakeStatus.ForeColor = Color.Red
            ' A failed request for 0 reads Brake OFF, in red.
            If brakeperc = 0 Then
                BrakeControl.LabelBrakeStatus.Text = "Brake OFF"
            Else
                BrakeControl.LabelBrakeStatus.Text = "Brake Error"
            End If
        End If

        ' After a failure the level is unknown (-1), so the next request is always sent.
        olddty = If(err = 2, brakeperc, -1)

        Return err
    End Function

    ''' <summary>
    ''' Switches the brake when displacementraw crosses zero between the samples at SampleCount - 1
    ''' and SampleCount. Falling to zero or below releases the brake; rising above zero applies
    ''' BrakePercentage. It acts only when BrakeAboveZero is set and at least 100 samples exist.
    ''' </summary>
    Public Sub BrakeController()
        Dim err As Integer
        If SampleCount < 100 Then Exit Sub                 'Dont continue if Displacement not yet calculated

        If BrakeAboveZero Then                                          'If true apply brake when displacement > 0
            If displacementraw(SampleCount) <= 0 And displacementraw(SampleCount - 1) > 0 Then
                If XPV6PlusInterface Then
                    err = SetBrake(0)
                End If
                If XPV7Interface Then
                    err = SetBrake(0)
                End If
                If err <> 2 Then
                    MsgBox("Error setting brake level: " & Str(err), MsgBoxStyle.Exclamation)
                End If
            ElseIf displacementraw(SampleCount) > 0 And displacementraw(SampleCount - 1) <= 0 Then
                If XPV6PlusInterface Then
                    err = SetBrake(BrakePercentage)
                End If
                If XPV7Interface Then
                    err = SetBrake(BrakePercentage)
                End If
                If err <> 2 Then
                    MsgBox("Error setting brake level: " & Str(err), MsgBoxStyle.Exclamation)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends a short marker pulse: brake to 50 percent, a busy wait of just over 10 ms, then back
    ''' to 0. It is skipped while the brake display checkbox is ticked. SetBrake skips an unchanged
    ''' level, so a brake already at 50 would send no rising edge.
    ''' </summary>
    Public Sub SynchPulse()
        Dim err As Integer
        If MainForm.CheckBoxShowBrake.Checked = True Then
            Exit Sub
        End If
        Try
            If XPV6PlusInterface Then
                err = SetBrake(50)
            End If
            If XPV7Interface Then
                err = SetBrake(50)
            End If
            If err <> 2 Then
                MsgBox("Error setting synch pulse: " & Str(err), MsgBoxStyle.Exclamation)
            End If

            ' delay busy-waits, so nothing else runs on this thread for those 10 ms.
            delay(10)
            If XPV6PlusInterface Then
                err = SetBrake(0)
            End If
            If XPV7Interface Then
                err = SetBrake(0)
            End If
            If err <> 2 Then
                MsgBox("Error setting synch pulse: " & Str(err), MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            MsgBox("Exception error in SynchPulse" & vbCrLf & ex.Message)
            ReportStatus("Exception error in SynchPulse" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Busy-waits on timeGetTime (milliseconds), blocking the calling thread. It returns only once
    ''' more than msdelay ms have passed. The difference is taken modulo 2^32, as the counter wraps
    ''' there.
    ''' </summary>
    Public Sub delay(ByVal msdelay As Long)
        lngStartTime = timeGetTime()
        ' Example: a start of 4294967290 and a later reading of 5 give 5 - 4294967290 =
        ' -4294967285 as a Long, which the mask turns into 11 ms.
        Do
        Loop Until ((timeGetTime() - lngStartTime) And &HFFFFFFFFL) > msdelay
    End Sub

    ''' <summary>
    ''' Sets button, label and tab captions for the language setting; an unlisted value changes
    ''' nothing. The tab captions need at least five tab pages. English and Thai also set the Close
    ''' and Save Results captions, which Japanese and Chinese leave as they were.
    ''' </summary>
    Public Sub ChangeLanguage()

        Select Case language
            Case "English"
                MainForm.ButtonStartStop.Text = "Start"
                MainForm.ButtonSaveData.Text = "Save"
                MainForm.ButtonOpenData.Text = "Open"
                MainForm.ButtonZeroDisp.Text = "zero disp"
                MainForm.ButtonZeroVForce.Text = "zero force"
                MainForm.ButtonExit.Text = "Exit"
                MainForm.ButtonCloseData.Text = "Close"
                MainForm.ButtonSaveResults.Text = "Save Results"
                MainForm.LabelTime2.Text = "time"
                MainForm.LabelDistance2.Text = "distance"
                MainForm.LabelVelocity2.Text = "velocity"
                MainForm.LabelForce2.Text = "force"
                MainForm.LabelPower2.Text = "power"
                MainForm.LabelAccel2.Text = "accel"
                MainForm.TabControl.TabPages(0).Text = "Dashboard"
                MainForm.TabControl.TabPages(1).Text = "Results"
                MainForm.TabControl.TabPages(2).Text = "Squad"
                MainForm.TabControl.TabPages(3).Text = "Options"
                MainForm.TabControl.TabPages(4).Text = "Help"

            Case "Japanese"
                MainForm.ButtonStartStop.Text = "スタート"
                MainForm.ButtonSaveData.Text = "データ保存"
                MainForm.ButtonOpenData.Text = "開く"
                MainForm.ButtonZeroDisp.Text = "変位ゼロ"
                MainForm.ButtonZeroVForce.Text = "力ゼロ"
                MainForm.ButtonExit.Text = "終了"
                MainForm.LabelTime2.Text = "時間"
                MainForm.LabelDistance2.Text = "距離"
                MainForm.LabelVelocity2.Text = "速度"
                MainForm.LabelForce2.Text = "力"
                MainForm.LabelPower2.Text = "パワー"
                MainForm.LabelAccel2.Text = "加速"
                MainForm.TabControl.TabPages(0).Text = "ダッシュボード"
                MainForm.TabControl.TabPages(1).Text = "結果"
                MainForm.TabControl.TabPages(2).Text = "チーム"
                MainForm.TabControl.TabPages(3).Text = "オプション"
                MainForm.TabControl.TabPages(4).Text = "ヘルプ"
            Case "Chinese"
                MainForm.ButtonStartStop.Text = "开始"
                MainForm.ButtonSaveData.Text = "保存"
                MainForm.ButtonOpenData.Text = "打开"
                MainForm.ButtonZeroDisp.Text = "零距离"
                MainForm.ButtonZeroVForce.Text = "零力"
                MainForm.ButtonExit.Text = "出口"
                MainForm.LabelTime2.Text = "时间"
                MainForm.LabelDistance2.Text = "距离"
                MainForm.LabelVelocity2.Text = "速度"
                MainForm.LabelForce2.Text = "力"
                MainForm.LabelPower2.Text = "功率"
                MainForm.LabelAccel2.Text = "加速度"

                MainForm.TabControl.TabPages(0).Text = "仪表板"
                MainForm.TabControl.TabPages(1).Text = "结果"
                MainForm.TabControl.TabPages(2).Text = "队"
                MainForm.TabControl.TabPages(3).Text = "选件"
                MainForm.TabControl.TabPages(4).Text = "救命"

            Case "Thai"
                MainForm.ButtonStartStop.Text = "เริ่ม"
                MainForm.ButtonSaveData.Text = "บันทึกข้อมูล"
                MainForm.ButtonOpenData.Text = "เปิด"
                MainForm.ButtonZeroDisp.Text = "ระยะทางเป็นศูนย์"
                MainForm.ButtonZeroVForce.Text = "แรงเป็นศูนย์"
                MainForm.ButtonExit.Text = "ออก"
                MainForm.ButtonCloseData.Text = "ปิด"
                MainForm.ButtonSaveResults.Text = "บันทึกผล"

                MainForm.LabelTime2.Text = "เวลา"
                MainForm.LabelDistance2.Text = "ระยะทาง"
                MainForm.LabelVelocity2.Text = "ความเร็ว"
                MainForm.LabelForce2.Text = "แรง"
                MainForm.LabelPower2.Text = "พลัง"
                MainForm.LabelAccel2.Text = "ความเร่ง"

                MainForm.TabControl.TabPages(0).Text = "แผงควบคุม"
                MainForm.TabControl.TabPages(1).Text = "รายงานผล"
                MainForm.TabControl.TabPages(2).Text = "ทีม"
                MainForm.TabControl.TabPages(3).Text = "ตัวเลือก"
                MainForm.TabControl.TabPages(4).Text = "ช่วยเหลือ"
        End Select

    End Sub
    ''' <summary>
    ''' Only the exact lower-case text start selects the start caption; any other value, including
    ''' Start, shows the stop caption. An unlisted language leaves the button unchanged.
    ''' </summary>
    Public Sub StartStopButtonLanguage(startorstop As String)

        Select Case language
            Case "English"
                If startorstop = "start" Then
                    MainForm.ButtonStartStop.Text = "Start"

                Else
                    MainForm.ButtonStartStop.Text = "Stop"

                End If

            Case "Japanese"
                If startorstop = "start" Then
                    MainForm.ButtonStartStop.Text = "スタート"
                Else
                    MainForm.ButtonStartStop.Text = "やめる"
                End If



            Case "Chinese"
                If startorstop = "start" Then
                    MainForm.ButtonStartStop.Text = "开始"
                Else
                    MainForm.ButtonStartStop.Text = "停"
                End If

            Case "Thai"
                If startorstop = "start" Then
                    MainForm.ButtonStartStop.Text = "เริ่ม"
                Else
                    MainForm.ButtonStartStop.Text = "หยุด"
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Reads a force-plate export workbook through Excel automation. Cell A1 must contain the
    ''' export's marker text; B2 gives body mass and B3 the sample rate. Samples start at row 9,
    ''' with left force in column B and right in column C, and reading stops at the first row whose
    ''' column B is empty. The first row is read before that test, so at least one sample is always
    ''' taken. With comparison set, the comp arrays are filled; otherwise the main ones are.
    ''' </summary>
    Public Sub ImportExcelData(ByVal filename As String, comparison As Boolean)
        MainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Cursor.Show()
        MainForm.Refresh()

        ReportStatus("Attempting to Open ForceDecks Excel file: " & filename)

        Dim xlApp As Object
        Dim xlBook As Object
        Dim xlSheet As Object

        ' Late-bound COM: xlApp and the objects taken from it are declared As Object, so their
        ' members are resolved at run time.
        xlApp = CreateObject("Excel.Application")
        Try
            xlBook = xlApp.Workbooks.Open(filename)
            xlApp.Visible = False
            xlSheet = xlApp.Workbooks(1).Worksheets(1)
            xlSheet.Select()

            ' Files without the marker are only reported; no arrays or counts change.
            If xlSheet.Cells(1, 1).value.Contains("ForceDecks") Then
                ReportStatus("Confirm that " & filename & " is a ForceDecks raw data export file")

                ' SubjectBodyMass is set from the file, but weight, which the Calc routines use as
                ' mass, is not.
                SubjectBodyMass = xlSheet.Cells(2, 2).value
                ' The file's rate replaces SampleRate, which the later calculations use.
                SampleRate = xlSheet.Cells(3, 2).value

                Dim dataptr As Integer = 0
                If comparison Then
                    Do
                        ' Each sample's time comes from its index: at 1000 Hz, index 250 is 0.25
                        ' s.
                        comptimepoint(dataptr) = dataptr / SampleRate
                        ' Each side is split equally over two channels so that CopyRawDataToArrays
                        ' rebuilds it. Example: left 400 N and right 420 N give a total of 820 N,
                        ' with channels 1 and 2 at 210 N each and channels 3 and 4 at 200 N each.
                        compforceleft(dataptr) = xlSheet.Cells(dataptr + 9, 2).value
                        compforceright(dataptr) = xlSheet.Cells(dataptr + 9, 3).value
                        compforceraw(dataptr) = compforceleft(dataptr) + compforceright(dataptr)
                        compforce1raw(dataptr) = compforceright(dataptr) / 2
                        compforce2raw(dataptr) = compforceright(dataptr) / 2
                        compforce3raw(dataptr) = compforceleft(dataptr) / 2
                        compforce4raw(dataptr) = compforceleft(dataptr) / 2

                        ' forcemax and forcemin are not reset here, so they only widen from
                        ' whatever range they already held.
                        If compforceraw(dataptr) > forcemax Then
                            forcemax = compforceraw(dataptr)
                        End If
                        If compforceraw(dataptr) < forcemin Then
                            forcemin = compforceraw(dataptr)
                        End If
                        dataptr = dataptr + 1
                    Loop Until xlSheet.Cells(dataptr + 9, 2).text = "" 'data ends when column 2 is empty
                Else
                    Do
                        timepoint(dataptr) = dataptr / SampleRate
                        forceleft(dataptr) = xlSheet.Cells(dataptr + 9, 2).value
                        forceright(dataptr) = xlSheet.Cells(dataptr + 9, 3).value
                        forceraw(dataptr) = forceleft(dataptr) + forceright(dataptr)
                        force1raw(dataptr) = forceright(dataptr) / 2
                        force2raw(dataptr) = forceright(dataptr) / 2
                        force3raw(dataptr) = forceleft(dataptr) / 2
                        force4raw(dataptr) = forceleft(dataptr) / 2

                        If forceraw(dataptr) > forcemax Then
                            forcemax = forceraw(dataptr)
                        End If
                        If forceraw(dataptr) < forcemin Then
                            forcemin = forceraw(dataptr)
                        End If
                        dataptr = dataptr + 1
                    Loop Until xlSheet.Cells(dataptr + 9, 2).text = "" 'data ends when column 2 is empty
                End If

                ' Both counts get the row count on either path, and demosamplecount follows.
                SampleCount = dataptr
                compsamplecount = dataptr
                demosamplecount = SampleCount

            Else
                ReportStatus(filename & " is NOT a ForceDecks raw data export file")
            End If
        Finally
            ' The workbook is closed and Excel quit on both the match and no-match paths, and when
            ' reading fails, so no hidden instance is left.
            If xlBook IsNot Nothing Then xlBook.Close()
            xlApp.usercontrol = True
            xlApp.quit()
            MainForm.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub
End Module
