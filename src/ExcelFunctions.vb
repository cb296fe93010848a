Module ExcelFunctions
    Public Sub OpenSquadFile(fname As String)
        MainForm.OpenFileDialogSquad.InitialDirectory = SquadFileName

        MainForm.OpenFileDialogSquad.Filter = "Excel files (*.xl*)|*.xl*|All files (*.*)|*.*"

        ' "NA" asks the user to pick a file instead of loading the one given.
        If Not (fname = "NA") Then
            MainForm.OpenFileDialogSquad.FileName = fname
        Else
            MainForm.OpenFileDialogSquad.FileName = ""

            MainForm.OpenFileDialogSquad.ShowDialog()
        End If

        ' An empty name means the dialog was cancelled, and the loaded squad stays as it was.
        If Not (MainForm.OpenFileDialogSquad.FileName = "") Then
            SquadFileName = MainForm.OpenFileDialogSquad.FileName
            If Not OpenExcelSquadFile() Then Exit Sub
            If InStr(SquadFileName, "\") = 0 And InStr(SquadFileName, "/") = 0 Then SquadFileName = SquadFolder + "\" + SquadFileName

            LoadListBox()
            CloseExcelSquadFile()
            MainForm.LabelSquadFileName.Text = FileNameOnly(SquadFileName)
            ' Selects the first athlete so a subject is always chosen after loading.
            If MainForm.ListBoxSquad.Items.Count > 0 Then MainForm.ListBoxSquad.SelectedIndex = 0
            MainForm.LabelMessage.Text = Athlete(1).PlayerID + " " + Athlete(1).Firstname + " " + Athlete(1).Surname
            SquadLoaded = True
        End If

    End Sub

    Private Sub LoadListBox()
        Dim count As Integer, k As String

        MainForm.ListBoxSquad.Items.Clear()

        NumAthletes = CountAthletesInSquad()

        For count = 1 To NumAthletes
            ' Blank text fields show as "NA" so a partly filled row still lines up in the list.
            If Athlete(count).PlayerID = "" Then Athlete(count).PlayerID = "NA"
            If Athlete(count).Firstname = "" Then Athlete(count).Firstname = "NA"
            If Athlete(count).Surname = "" Then Athlete(count).Surname = "NA"
            If Athlete(count).Bodymass = 0.0! Then Athlete(count).Bodymass = 0.0!
            If Athlete(count).BodyHeight = 0.0! Then Athlete(count).BodyHeight = 0.0!

            ' Str puts a leading space before a positive number, e.g. "7 - Ann Lee -  72.5 -
            ' 1.8".
            k = Athlete(count).PlayerID + " - " + Athlete(count).Firstname + " " + Athlete(count).Surname +
                    " - " + Str(Athlete(count).Bodymass) + " - " + Str(Athlete(count).BodyHeight)

            MainForm.ListBoxSquad.Items.Add(k)
        Next

    End Sub

    ''' <summary>
    ''' The button caption holds the state. The first click opens the file in its associated program
    ''' and the second rereads it, so changing either caption string breaks the toggle.
    ''' </summary>
    Public Sub EditSquadFile()
        ' opens squad file in Excel

        If MainForm.ButtonEditSquadFile.Text = "Edit Squad File" Then
            If InStr(SquadFileName, "\") = 0 And InStr(SquadFileName, "/") = 0 Then SquadFileName = SquadFolder + "\" + SquadFileName

            Process.Start(SquadFileName)

            MainForm.ButtonEditSquadFile.Text = "Refresh Squad List"
        Else
            If Not OpenExcelSquadFile() Then Exit Sub
            LoadListBox()
            CloseExcelSquadFile()
            MainForm.ButtonEditSquadFile.Text = "Edit Squad File"
        End If

    End Sub

    Public Sub SquadSearchGotFocus()
        ' The placeholder is recognised only by this exact text, which must match the one set
        ' below and in SquadListLostFocus.
        If MainForm.TextBoxSearchString.Text = "Enter search text" Then
            MainForm.TextBoxSearchString.Text = ""
            MainForm.TextBoxSearchString.ForeColor = Color.Black
        Else
            If MainForm.TextBoxSearchString.Text = "" Then
                MainForm.TextBoxSearchString.ForeColor = Color.LightGray
                MainForm.TextBoxSearchString.Text = "Enter search text"
            End If
        End If
    End Sub

    Public Sub SquadListLostFocus()
        MainForm.TextBoxSearchString.ForeColor = Color.LightGray
        MainForm.TextBoxSearchString.Text = "Enter search text"
    End Sub

    Public Sub SquadSearchStringChanged()
        CurrentAthlete = FindAthlete()
    End Sub

    Public Function FindAthlete() As Integer
        Dim i As Integer

        FindAthlete = 0

        For i = 0 To MainForm.ListBoxSquad.Items.Count - 1
            ' The match is a case-insensitive substring of the whole list line, so mass and height
            ' text can match too. Empty search text matches the first line.
            If InStr(LCase(MainForm.ListBoxSquad.Items(i)), LCase(MainForm.TextBoxSearchString.Text)) <> 0 Then
                MainForm.ListBoxSquad.SetSelected(i, True)
                MainForm.LabelMessage.Text = Athlete(i + 1).PlayerID + " " + Athlete(i + 1).Firstname + " " + Athlete(i + 1).Surname

                ' Returns the 1-based athlete number of the first match, or 0 when nothing
                ' matches.
                FindAthlete = (i + 1)
                Exit Function
            End If
        Next

    End Function

    Public Sub SquadListIndexChanged()
        ' With no selection SelectedIndex is -1, which makes CurrentAthlete 0.
        CurrentAthlete = MainForm.ListBoxSquad.SelectedIndex + 1
        SubjectFirstName = Athlete(CurrentAthlete).Firstname
        SubjectLastName = Athlete(CurrentAthlete).Surname
        SubjectBodyMass = Athlete(CurrentAthlete).Bodymass
        SubjectID = Athlete(CurrentAthlete).PlayerID
        ' No separator is inserted, so MediaFolder has to end with one.
        SubjectImageFile = MediaFolder + Athlete(CurrentAthlete).PictureFile
    End Sub

    Public Sub SetupExcel()
        ' When Excel output is off, no instance is created and excelobj is left as it was.
        If Not exceloutput Then Exit Sub

        ' Each setup routine replaces excelobj, and CleanUpExcel only quits the instance it holds
        ' then.
        excelobj = CreateObject("excel.application")

        excelobj.Workbooks.Add()

        excelobj.sheets(1).name = "Balance Test"

        ReportStatus("Excel loaded and ready for data entry")

        If excelobj Is Nothing Then
            'You shouldn't really see this, because if an
            'MS Office App isn't installed, you shouldn't see - MS Office is the 
            'platform upon which Access is built, so it must be installed properly now!
            ReportStatus("There was a problem loading Microsoft Excel")

            MsgBox("Error encountered: Excel spreadsheet could not be created.")
        Else
            ReportStatus("Microsoft Excel spreadsheet has been successfully created")

            'Setting this to true makes the Excel application visible...
            'Note - you should *not* be using the Save dialog here - let the 
            'user do the saving themselves if needs be so that their experience
            'is seemless.
            excelobj.Visible = True
        End If

    End Sub

    Public Sub SetupExcelBMS()
        If Not exceloutput Then Exit Sub

        excelobj = CreateObject("excel.application")

        excelobj.Workbooks.Add()

        excelobj.sheets(1).name = "Ballistic Measurement System"

        ReportStatus("Excel loaded and ready for data entry")

        If excelobj Is Nothing Then
            'You shouldn't really see this, because if an
            'MS Office App isn't installed, you shouldn't see - MS Office is the 
            'platform upon which Access is built, so it must be installed properly now!
            ReportStatus("There was a problem loading Microsoft Excel")

            MsgBox("Error encountered: Excel spreadsheet could not be created.")
        Else
            ReportStatus("Microsoft Excel spreadsheet has been successfully created")

            'Setting this to true makes the Excel application visible...
            'Note - you should *not* be using the Save dialog here - let the 
            'user do the saving themselves if needs be so that their experience
            'is seemless.
            excelobj.Visible = True
        End If

    End Sub

    Public Sub OpenExcelBMS()
        If Not exceloutput Then Exit Sub

        excelobj = CreateObject("excel.application")

        ' Opens the fixed results workbook under datafolder rather than a new one.
        excelobj.Workbooks.Open(datafolder + "\" + "BMS Results.xlsx")

        ReportStatus("Excel loaded and ready for data entry")

        If excelobj Is Nothing Then
            'You shouldn't really see this, because if an
            'MS Office App isn't installed, you shouldn't see - MS Office is the 
            'platform upon which Access is built, so it must be installed properly now!
            ReportStatus("There was a problem loading Microsoft Excel")

            MsgBox("Error encountered: Excel spreadsheet could not be created.")
        Else
            ReportStatus("Microsoft Excel spreadsheet has been successfully created")

            'Setting this to true makes the Excel application visible...
            'Note - you should *not* be using the Save dialog here - let the 
            'user do the saving themselves if needs be so that their experience
            'is seemless.
            excelobj.Visible = True
        End If

    End Sub


    Public Sub SetupExcelKMS()
        If Not exceloutput Then Exit Sub

        excelobj = CreateObject("excel.application")

        excelobj.Workbooks.Add()

        excelobj.sheets(1).name = "Kinematic Measurement System"

        ReportStatus("Excel loaded and ready for data entry")

        If excelobj Is Nothing Then
            'You shouldn't really see this, because if an
            'MS Office App isn't installed, you shouldn't see - MS Office is the 
            'platform upon which Access is built, so it must be installed properly now!
            ReportStatus("There was a problem loading Microsoft Excel")

            MsgBox("Error encountered: Excel spreadsheet could not be created.")
        Else
            ReportStatus("Microsoft Excel spreadsheet has been successfully created")

            'Setting this to true makes the Excel application visible...
            'Note - you should *not* be using the Save dialog here - let the 
            'user do the saving themselves if needs be so that their experience
            'is seemless.
            excelobj.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Only the instance held in excelobj is closed; the hidden squad instance is closed by
    ''' CloseExcelSquadFile.
    ''' </summary>
    Public Sub CleanUpExcel()
        ' serves to properly cleanup and close Excel

        If Not exceloutput Then Exit Sub

        If excelobj Is Nothing Then
            ReportStatus("Microsoft Excel object not created")
            Exit Sub
        End If

        ReportStatus("Microsoft Excel has been loaded successfully")

        excelobj.Quit()
        excelobj = Nothing
    End Sub

    Function OpenExcelSquadFile() As Boolean
        Dim filenamesave As String = SquadFileName

        ReportStatus("Looking for squad file: " + SquadFileName)

        ' Dir$ returns an empty string when no file matches the path.
        If Dir$(SquadFileName) = "" Then
            ReportStatus("Unable to find squad file: " + SquadFileName + "Trying another location")
            filenamesave = SquadFolder + FileNameOnly(SquadFileName)

            ReportStatus("Looking for squad file: " + filenamesave)

            If Dir$(filenamesave) = "" Then
                ReportStatus("Unable to find squad file: " + filenamesave + "Trying another location")
                filenamesave = SquadFolder + FileNameOnly(SquadFileName)

                ReportStatus("Looking for squad file: " + filenamesave)

                If Dir$(filenamesave) = "" Then
                    ReportStatus("Unable to find squad file: " + filenamesave)

                    MsgBox("Please browse the folders to find the squad file (e.g. Squad.xls). They will be located in a folder called 'Ballistic Measurement System' under 'All Users' or 'Public' folder", MsgBoxStyle.Information, "Select squad file")
                    ' Cancelling this dialog leaves SquadFileName empty, so the open below fails
                    ' and False is returned.
                    MainForm.OpenFileDialogSquad.ShowDialog()
                    SquadFileName = MainForm.OpenFileDialogSquad.FileName
                Else
                    SquadFileName = filenamesave
                    ReportStatus("Squad file found: " + filenamesave)
                End If
            Else
                SquadFileName = filenamesave
                ReportStatus("Squad file found: " + filenamesave)
            End If
        Else
            ReportStatus("Squad file found: " + filenamesave)
        End If

        On Error GoTo errorhandler

        xlSquad = CreateObject("Excel.Application")

        ' If there is no path, then assume the file is in the default squad folder

        If InStr(SquadFileName, "\") = 0 And InStr(SquadFileName, "/") = 0 Then SquadFileName = SquadFolder + "\" + SquadFileName

        ' This runs in a separate hidden Excel instance, so Workbooks(1) below is always the squad
        ' file.
        xlSquadWbook = xlSquad.Workbooks.Open(SquadFileName)
        xlSquad.Visible = False

        xlSquadSheet = xlSquad.Workbooks(1).Worksheets(1)  ' There is only one worksheet in the squad file
        xlSquadSheet.Select()

        OpenExcelSquadFile = True

        Exit Function

errorhandler:  ReportStatus("Error opening squad file: " + SquadFileName)
        If xlSquad IsNot Nothing AndAlso Not TypeOf xlSquad Is String Then xlSquad.Quit()
        xlSquad = ""
        On Error GoTo 0
        OpenExcelSquadFile = False
    End Function

    Function CountAthletesInSquad() As Integer
        ' reads athlete rows until an empty one is found and returns the count

        Cursor.Current = Cursors.WaitCursor

        Dim count As Integer = 1

        Do
            ' The blank row that ends the count is also read into Athlete, so the array needs room
            ' for one entry past the last athlete.
            ReadAthleteInfo(count)

            count += 1
        Loop Until Athlete(count - 1).PlayerID = "" And Athlete(count - 1).Firstname = "" _
            And Athlete(count - 1).Surname = "" And Athlete(count - 1).Bodymass = 0.0!

        Cursor.Current = Cursors.Default

        ' The loop stops one past the blank row, so two are taken off. Example: athletes in rows 2
        ' to 4 are read at counts 1 to 3, the blank row 5 at count 4, count ends at 5 and 3 is
        ' returned.
        CountAthletesInSquad = count - 2

    End Function

    Public Sub ReadAthleteInfo(count As Integer)
        ' Athlete(n) comes from sheet row n + 1, because row 1 holds the headings; list index i
        ' shows Athlete(i + 1).
        Athlete(count).PlayerID = xlSquadSheet.Cells(count + 1, 1).value
        Athlete(count).Firstname = xlSquadSheet.Cells(count + 1, 2).value
        Athlete(count).Surname = xlSquadSheet.Cells(count + 1, 3).value
        ' Val reads the leading number and gives 0 for text that does not start with one, e.g.
        ' "72.5kg" gives 72.5.
        Athlete(count).Bodymass = Val(xlSquadSheet.Cells(count + 1, 4).value)
        Athlete(count).BodyHeight = Val(xlSquadSheet.Cells(count + 1, 5).value)
        Athlete(count).PictureFile = xlSquadSheet.Cells(count + 1, 6).value

        ' If there is no image file specified then default to this image
        If Athlete(count).PictureFile = "" Then Athlete(count).PictureFile = "Headshot-Blank.jpg"

    End Sub

    ''' <summary>
    ''' Must follow each OpenExcelSquadFile, or the hidden Excel process keeps running.
    ''' </summary>
    Public Sub CloseExcelSquadFile()

        xlSquad.Quit()

        xlSquad = Nothing
        xlSquadWbook = Nothing

    End Sub

    Public Function ReportExcelVersion() As String
        ' reports the version of Excel

        Dim xla As Object, Version As String

        ' If Excel cannot be created, Version stays Nothing and that is returned.
        On Error Resume Next
        xla = CreateObject("Excel.Application")
        Version = xla.version
        xla.Quit()
        xla = Nothing

        ReportExcelVersion = Version

    End Function
End Module
