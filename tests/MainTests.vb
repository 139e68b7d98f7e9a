<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The start, Exit and About jobs.</summary>
Public Class MainTests

    <Fact>
    Public Sub StartLoadsSettingsCopiesTemplatesAndExitSavesBounds()
        ' The settings file and the AppData templates are deleted so that start-up has to recreate
        ' them. Tests share these files, which is why the assembly turns off parallel test runs.
        File.Delete(AftamaINIFile)
        For Each template In Directory.GetFiles(User.AppData, "*.xsl")
            File.Delete(template)
        Next
        Dim title As String = ""
        Dim person As New User
        ' Run passes the main form to the callback. Clicking Exit ends the run, which is when the
        ' bounds get saved.
        person.Run(Sub(f)
                     Dim main = DirectCast(f, frmMain)
                     title = main.Text
                     main.mnuFileExit.PerformClick()
                 End Sub)

        Assert.Empty(person.Messages)
        Assert.Equal("CyreNex.NET Ver.1.0.0", title)
        ' Start-up copies 12 .xsl templates into AppData.
        Assert.Equal(12, Directory.GetFiles(User.AppData, "*.xsl").Length)
        Dim settings = File.ReadAllText(AftamaINIFile)
        Assert.Contains("[Settings]", settings)
        ' Exit writes the window bounds to the [Settings] section.
        Assert.Matches("MainWidth=\d+", settings)
    End Sub

    <Fact>
    Public Sub AboutShowsVersionAndCopyright()
        Dim version As String = "", copyright As String = ""
        ' The About dialog opens from the Help menu, and its OK button closes it.
        User.UseDialog(Of frmAbout)(Function(main) main.mnuHelpAbout,
                                    Sub(about)
                                        version = about.lblVersion.Text
                                        copyright = about.lblDescription.Text
                                        Assert.NotNull(about.PictureBox1.Image)
                                        about.BtnOK.PerformClick()
                                    End Sub)

        Assert.Equal("Version 1.0.0.0", version)
        Assert.Equal("Copyright © CyreNex.NET", copyright)
    End Sub
End Class
