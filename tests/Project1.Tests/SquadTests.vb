''' <summary>Tests of the squad list, search and selection.</summary>
Public Class SquadTests

    ''' <summary>
    ''' Ui.Temp ends in "/", so the returned path uses a forward slash. Bob's row has five cells and
    ''' no picture, which tests the blank-headshot fallback.
    ''' </summary>
    Private Shared Function MakeSquad() As String
        Dim squad = Ui.Temp & "Squad.xlsx"
        Xlsx.Write(squad, {New Object() {"ID", "First name", "Surname", "Body mass", "Height", "Picture"},
                           New Object() {"A01", "Ann", "Lee", 62.5, 1.68, "ann.jpg"},
                           New Object() {"B02", "Bob", "Stone", 80, 1.82},
                           New Object() {"C03", "Cara", "Moss", 71.2, 1.75, "cara.jpg"}})
        Return squad
    End Function

    <Fact>
    Public Sub OpenSquadFile_ListsAthletes_SearchAndSelectionSetTheSubject()
        Ui.Run(Sub()
                   ' The returned path is ignored here. The next line rebuilds it with a
                   ' backslash.
                   MakeSquad()
                   Dim main = App.Forms.MainForm
                   OpenSquadFile(Ui.Temp.TrimEnd("/"c) & "\Squad.xlsx")     ' joined as the start-up INI names it
                   Assert.Equal(3, main.ListBoxSquad.Items.Count)
                   ' Each list item joins ID, first name and surname with spaces, then mass and
                   ' height, each after " -  ". The mass of 80 shows as "80", not "80.0".
                   Assert.Equal("B02 - Bob Stone -  80 -  1.82", main.ListBoxSquad.Items(1))
                   ' Opening the file selects the first athlete and takes the subject's label and
                   ' body mass from that row.
                   Assert.Equal(0, main.ListBoxSquad.SelectedIndex)
                   Assert.Equal("A01 Ann Lee", main.LabelMessage.Text)
                   Assert.Equal(62.5F, SubjectBodyMass)

                   ' Setting Text fires the search. "STONE" matches "Stone", so the match ignores
                   ' case. CurrentAthlete counts from 1 while SelectedIndex counts from 0, hence 2
                   ' against 1.
                   main.TextBoxSearchString.Text = "STONE"
                   Assert.Equal(2, CurrentAthlete)
                   Assert.Equal(1, main.ListBoxSquad.SelectedIndex)
                   Assert.Equal("B02 Bob Stone", main.LabelMessage.Text)
                   Assert.Equal(80.0F, SubjectBodyMass)
                   Assert.Equal(MediaFolder & "Headshot-Blank.jpg", SubjectImageFile)    ' no picture given

                   main.TextBoxSearchString.Text = "nobody"
                   ' With no match CurrentAthlete becomes 0, yet the label still names the last
                   ' athlete found.
                   Assert.Equal(0, CurrentAthlete)
                   Assert.Equal("B02 Bob Stone", main.LabelMessage.Text)

                   main.TextBoxSearchString.Text = ""
                   ' Clearing the search text goes back to the first athlete.
                   Assert.Equal(1, CurrentAthlete)
                   Assert.Equal(0, main.ListBoxSquad.SelectedIndex)

                   ' Selecting in the list directly, without a search, also updates the subject.
                   ' The picture name is joined to MediaFolder.
                   main.ListBoxSquad.SelectedIndex = 2
                   Assert.Equal(71.2F, SubjectBodyMass)
                   Assert.Equal("C03", SubjectID)
                   Assert.Equal(MediaFolder & "cara.jpg", SubjectImageFile)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenSquadFile_PathWithForwardSlashesOnly_Loads()
        Ui.Run(Sub()
                   Dim squad = MakeSquad()
                   App.Forms.MainForm.ListBoxSquad.Items.Clear()
                   OpenSquadFile(squad)                                   ' as this system's file dialog gives it
                   Assert.Equal(3, App.Forms.MainForm.ListBoxSquad.Items.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenSquadFile_HeadingsOnlyListsNobody_NoSpreadsheetKeepsTheList()
        Ui.Run(Sub()
                   Dim list = App.Forms.MainForm.ListBoxSquad
                   ' A sheet holding only the heading row leaves the list empty.
                   Xlsx.Write(Ui.Temp & "Empty.xlsx", {New Object() {"ID", "First name", "Surname", "Body mass", "Height", "Picture"}})
                   OpenSquadFile(Ui.Temp & "Empty.xlsx")
                   Assert.Equal(0, list.Items.Count)

                   OpenSquadFile(MakeSquad())
                   File.WriteAllText(Ui.Temp & "Notes.xlsx", "not a spreadsheet")
                   ' A file with the .xlsx name that is not a zip workbook fails to open. The
                   ' three athletes already listed stay, and an error line goes to the status file
                   ' in AppDataFolder.
                   OpenSquadFile(Ui.Temp & "Notes.xlsx")
                   Assert.Equal(3, list.Items.Count)
                   Assert.Contains("Error opening squad file: " & Ui.Temp & "Notes.xlsx", Ui.StatusLog())
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchPlaceholder_DoesNotSearch()
        Ui.Run(Sub()
                   MakeSquad()
                   OpenSquadFile(Ui.Temp.TrimEnd("/"c) & "\Squad.xlsx")
                   App.Forms.MainForm.ListBoxSquad.SelectedIndex = 1
                   ' The placeholder text put in the search box must not be taken as a search, so
                   ' the selection at index 1 still gives CurrentAthlete 2.
                   SquadListLostFocus()                                   ' shows "Enter search text"
                   Assert.Equal(2, CurrentAthlete)
               End Sub)
    End Sub
End Class
