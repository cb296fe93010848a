''' <summary>Tests that start-up finds its three folders by their marker files.</summary>
Public Class FolderTests

    <Fact>
    Public Sub FindBMSFolders_TrueWithAllMarkers_FalseAfterAskingWhenOneIsMissing()
        Ui.Run(Sub()
                   ' Builds the three markers the lookup checks: the licence file at the top, the
                   ' squad workbook in DataFolder and a sound file in MediaFiles.
                   Directory.CreateDirectory(Ui.Temp & "DataFolder")
                   Directory.CreateDirectory(Ui.Temp & "MediaFiles")
                   File.WriteAllText(Ui.Temp & "BMSLicense.enc", "")
                   File.WriteAllText(Ui.Temp & "DataFolder/Squad.xlsx", "")
                   File.WriteAllText(Ui.Temp & "MediaFiles/yes.wav", "")
                   SquadFolder = Ui.Temp & "DataFolder/"
                   MediaFolder = Ui.Temp & "MediaFiles/"
                   Assert.True(FindBMSFolders())
                   ' AppDataFolder becomes the folder that holds the licence file.
                   Assert.Equal(Ui.Temp, AppDataFolder)
                   ' Joining the texts makes a failure show every dialog that came up, where none
                   ' should.
                   Assert.Equal("", String.Join(" ## ", Ui.Dismissed))

                   File.Delete(Ui.Temp & "MediaFiles/yes.wav")
                   ' With the sound file gone, the lookup fails after a message, a file picker and
                   ' a status log entry.
                   Assert.False(FindBMSFolders())
                   Assert.Contains(Ui.Dismissed, Function(d) d.Contains("Unable to find the media files"))
                   Assert.Contains(Ui.Dismissed, Function(d) d.StartsWith("Find a media file"))      ' the file dialog
                   Assert.Contains("MediaFolder NOT found", Ui.StatusLog())
               End Sub)
    End Sub

    <Fact>
    Public Sub PathOnly_DropsTheFileName_EmptyWithoutAFolder()
        Ui.Run(Sub()
                   ' Both separators are handled and the trailing one is dropped. A bare file name
                   ' gives an empty string.
                   Assert.Equal("C:\Users\Public", PathOnly("C:\Users\Public\BMSLicense.enc"))
                   Assert.Equal("/srv/bms", PathOnly("/srv/bms/BMSLicense.enc"))
                   Assert.Equal("", PathOnly("BMSLicense.enc"))
               End Sub)
    End Sub
End Class
