''' <summary>
''' Start, registration, About, Exit and the settings they read and keep.
''' </summary>
Public Class StartTests
    Inherits UiTest

    <Fact>
    Public Sub StartReadsSettingsAndActivationRefusesKeys()
        ' These values are set before the main form is created so that it reads them at start-up.
        ' Size 3 must show as "640 x 480" and compression 5 as "H.263".
        spotqte.My.MySettings.Default.EncoderVideoSize = 3
        spotqte.My.MySettings.Default.EncoderCompression = 5
        Dim activation As spotqte.frmActivate = Nothing
        ' The key is refused, so the activation form must still be visible after Activate. Cancel
        ' then closes it, and the following OK answer dismisses the refusal message.
        Using d As New Dialogs(Dialogs.Answer(Of spotqte.frmActivate)(Sub(f)
                                                                         activation = f
                                                                         f.txtKey.Text = "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE-FFFFF"
                                                                         f.btnActivate.PerformClick()
                                                                         Assert.True(f.Visible)
                                                                         f.btnCancel.PerformClick()
                                                                     End Sub),
                               Dialogs.Press("OK"))
            ' Show is not modal, so WaitFor polls until the activation form has been shown and
            ' hidden again.
            Main().Show()
            Assert.True(WaitFor(Function() activation IsNot Nothing AndAlso Not activation.Visible))
            Assert.Equal({"The registration key was not accepted."}, d.Messages)
        End Using
        ' The activation form is inspected after it has closed, through the reference the answer
        ' kept.
        Assert.StartsWith("This version of Spot QTE has not been registered.", activation.labelMessage.Text)
        ' Four groups of four upper-case hex digits, joined by hyphens.
        Assert.Matches("^[0-9A-F]{4}(-[0-9A-F]{4}){3}$", activation.txtMachineID.Text)
        Assert.True(activation.txtMachineID.ReadOnly)
        With Main()
            Assert.True(.Visible)
            Assert.Equal("640 x 480", .cboVideoSize.Text)
            Assert.Equal("H.263", .cboEncoder.Text)
            ' No clip is open, so the frame rate reads "0 fps"; the other status values come from
            ' the settings read at start-up.
            Assert.Equal({"H.263", "640x480", "0 fps", "2000 kbps", "LPCM"}, {.statusLabelVideoFormat.Text, .statusLabelVideoSize.Text, .statusLabelFrameRate.Text, .statusLabelBitrate.Text, .statusLabelAudioFormat.Text})
        End With
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersion()
        Dim form As spotqte.frmMain = StartMain()
        Dim title As String = Nothing
        Dim version As String = Nothing
        Using New Dialogs(Dialogs.Answer(Of spotqte.About)(Sub(f)
                                                              title = f.labelTitle.Text
                                                              version = f.labelVersion.Text
                                                              f.btnOK.PerformClick()
                                                          End Sub))
            form.AboutToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal(spotqte.My.MyProject.Application.Info.Title, title)
        Assert.Equal("Version " & spotqte.My.MyProject.Application.Info.Version.ToString, version)
        ' Checks the literal assembly title as well as checking that the About form shows whatever
        ' the assembly reports.
        Assert.Equal("Spot QTE", GetType(spotqte.frmMain).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False).Cast(Of Reflection.AssemblyTitleAttribute)().Single().Title)
    End Sub

    <Fact>
    Public Sub ExitClosesAndKeepsTheVideoSize()
        Dim form As spotqte.frmMain = StartMain()
        ' Index 5 must come back as "720x576" in a newly started main form.
        form.cboVideoSize.SelectedIndex = 5
        form.mnuExit.PerformClick()
        Assert.False(form.Visible)
        ' Exit disposes the form rather than hiding it, and saves the chosen size on the way out.
        Assert.True(form.IsDisposed)
        Assert.Equal(5, spotqte.My.MySettings.Default.EncoderVideoSize)
        Assert.Equal("720x576", StartMain().statusLabelVideoSize.Text)
    End Sub

    ''' <summary>
    ''' Saved in one run and read in the next, settings left at their defaults keep their values
    ''' (Mono's provider alone writes them empty).
    ''' </summary>
    <Fact>
    Public Sub SavedSettingsReadBackWhole()
        Dim entry As String = Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location)
        ' Per-user settings folders for this executable are named after it followed by an
        ' underscore, under each folder in local application data. Deleting them makes the Save
        ' below the first one.
        For Each folder As String In Directory.GetDirectories(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
            For Each earlier As String In Directory.GetDirectories(folder, entry & "_*")
                Directory.Delete(earlier, True)
            Next
        Next
        ' Two separate MySettings instances stand for two runs. The second must read back both the
        ' value that was changed and the defaults that were left alone.
        Dim run As New spotqte.My.MySettings
        run.EncoderVideoSize = 4
        run.Save()
        Dim settings As New spotqte.My.MySettings
        Assert.Equal(4, settings.EncoderVideoSize)
        Assert.Equal(Color.White, settings.RenderFontColor)
        Assert.Equal("Arial", settings.RenderFontName)
        Assert.Equal(1.0F, settings.RenderScaleTransformX)
    End Sub
End Class
