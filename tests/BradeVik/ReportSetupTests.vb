Imports BradeVik

''' <summary>
''' Joins the xUnit collection for tests that write the host's configuration file, so these tests
''' never run in parallel with each other. cReportSetup keeps its settings in shared members, and
''' every test here reads and writes them.
''' </summary>
<Collection("Host settings")>
Public Class ReportSetupTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so this setup runs again before
    ''' every test.
    ''' </summary>
    Public Sub New()
        UseOwnLogFiles()
    End Sub

    <Fact>
    Public Sub ShowEditor_ReportSetup_SavesWhatTheUserAccepts()
        ' A real temporary file serves as the logo path. The Finally deletes it whatever the
        ' asserts do.
        Dim sLogo As String = Path.GetTempFileName()
        Try
            ' DriveModal runs the first lambda, which opens the editor modally. It then hands the
            ' open form to the second lambda, which ends by clicking btnClose so that the modal
            ' call can return.
            DriveModal(Of frmReportSetup)(
                Sub() Call New cReportSetup().ShowEditor_ReportSetup(),
                Sub(frm)
                    Assert.Equal("Report Setup", frm.Text)
                    Assert.Equal("Customer Logo Alignment", frm.lblCustLogoAlign.Text)
                    Assert.Equal("Right", frm.rdbRightAlign.Text)
                    Assert.Equal("Detail Font", frm.grpDetailFont.Text)
                    Assert.Equal("Display Page No.", frm.chkDisplayPageNo.Text)
                    ' Accept starts disabled. It is enabled after the edits below and disabled
                    ' again once its click has saved them.
                    Assert.False(frm.btnAccept.Enabled)
                    ' typed text, and the labels as the logo, font and colour buttons fill them
                    frm.txtUserName.Text = "Jane Roe"
                    frm.txtHeaderInfo.Text = "Quarterly figures"
                    frm.lblCustLogoFileNameDisp.Text = sLogo
                    frm.rdbRightAlign.Checked = True
                    ' The size labels take the text the font buttons would leave there.
                    ' GetReportSettings later reads back fonts of these sizes: 14 for the header
                    ' and 9 for the detail.
                    frm.lblHeaderFontSizeDisp.Text = "14"
                    frm.lblHeaderFontColorDisp.BackColor = Color.FromArgb(255, 0, 0, 128)
                    frm.lblDetailFontSizeDisp.Text = "9"
                    frm.chkDisplayPageNo.Checked = True
                    frm.chkDisplayDate.Checked = True
                    Assert.True(frm.btnAccept.Enabled)
                    frm.btnAccept.PerformClick()
                    Assert.False(frm.btnAccept.Enabled)
                    frm.btnClose.PerformClick()
                End Sub)

            ' Two values are cleared first. That way the asserts below prove that
            ' GetReportSettings reloads what Accept saved, rather than finding the editor's values
            ' still in place.
            cReportSetup.UserName = ""
            cReportSetup.HeaderFont = Nothing
            Assert.True(cReportSetup.GetReportSettings())
            Assert.Equal("Jane Roe", cReportSetup.UserName)
            Assert.Equal("Quarterly figures", cReportSetup.HeaderInfo)
            Assert.Equal(sLogo, cReportSetup.CustomerLogoFilePath)
            Assert.Equal(Alignments.RightAlign, cReportSetup.CustomerLogoAlignment)
            Assert.Equal(14, cReportSetup.HeaderFont.Size)
            ' The colours are compared through ToArgb because Color equality also compares a
            ' colour's name and kind, not only its channels.
            Assert.Equal(Color.FromArgb(255, 0, 0, 128).ToArgb, cReportSetup.HeaderFontColor.ToArgb)
            Assert.Equal(9, cReportSetup.DetailFont.Size)
            Assert.True(cReportSetup.DisplayPageNo)
            Assert.True(cReportSetup.DisplayDate)
        Finally
            ' The temporary logo file is deleted whether the asserts pass or fail.
            File.Delete(sLogo)
        End Try
    End Sub

    <Fact>
    Public Sub LogoFileDialog_AllFilesListsTheFoldersFiles()
        ' A fresh folder holds a single empty file, logo.png. The dialog must list that file once
        ' its filter is switched to all files.
        Dim sFolder As String = NewFolder()
        Dim sListed As String = Nothing
        File.WriteAllText(Path.Combine(sFolder, "logo.png"), "")
        DriveModal(Of frmReportSetup)(
            Sub() Call New cReportSetup().ShowEditor_ReportSetup(),
            Sub(frm)
                ' This counts the callbacks into the dialog and chooses the step for each one:
                ' navigate on the first, switch the filter on the second, then wait for the
                ' listing.
                Dim iTicks As Integer = 0
                ' Mono's file dialog lists a folder a moment after it is asked to
                WithDialogs(Sub(oDialog)
                                ' The report setup form is open too and reaches the callback. It
                                ' is skipped so that only the file dialog is driven.
                                If oDialog Is frm Then Return
                                ' Single throws unless the dialog holds exactly one ListView, so a
                                ' different dialog layout fails the test here.
                                Dim oList As ListView = oDialog.Controls.OfType(Of ListView)().Single()
                                iTicks += 1
                                If iTicks = 1 Then
                                    ' the folder typed into the file name box, then Open goes there
                                    oDialog.ActiveControl.Text = sFolder
                                    CType(oDialog.AcceptButton, Button).PerformClick()
                                ElseIf iTicks = 2 Then
                                    ' the second file type, All files
                                    oDialog.Controls.OfType(Of ComboBox)().First(Function(c) c.Text.StartsWith("Logo Files")).SelectedIndex = 1
                                ElseIf oList.Items.Count > 0 OrElse iTicks > 10 Then
                                    ' This branch is reached once the list shows items, or after
                                    ' ten callbacks so that a listing which never appears still
                                    ' closes the dialog. Joining the names with "|" lets one
                                    ' assert check both the count and the order.
                                    sListed = String.Join("|", oList.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                    oDialog.Close()
                                End If
                            End Sub, Function()
                                         ' Clicking the logo button opens the file dialog that the
                                         ' callback above drives.
                                         frm.btnSelectLogoFile.PerformClick()
                                         Return True
                                     End Function)
            End Sub)
        ' The folder is removed before the assert, so a failing assert leaves nothing behind.
        Directory.Delete(sFolder, True)
        ' The single name "logo.png" means the dialog listed exactly that one file.
        Assert.Equal("logo.png", sListed)
    End Sub

    <Fact>
    Public Sub SaveReportSetup_KeepsTheSettingsInTheHostConfigurationFile()
        ' The font name comes from the generic sans-serif family, so it names a font this machine
        ' resolves. The round trip compares names, so a font the system substituted would
        ' otherwise fail the test.
        Dim sFontName As String = New Font(FontFamily.GenericSansSerif, 8).Name
        cReportSetup.UserName = "John Doe"
        cReportSetup.HeaderInfo = "Yearly figures"
        cReportSetup.CustomerLogoFilePath = "/data/logo.bmp"
        cReportSetup.CustomerLogoAlignment = Alignments.CenterAlign
        cReportSetup.HeaderFont = New Font(sFontName, 11, FontStyle.Bold Or FontStyle.Italic)
        cReportSetup.HeaderFontColor = Color.FromArgb(255, 10, 20, 30)
        cReportSetup.DetailFont = New Font(sFontName, 7, FontStyle.Bold)
        cReportSetup.DetailFontColor = Color.FromArgb(255, 40, 50, 60)
        cReportSetup.DisplayPageNo = False
        cReportSetup.DisplayDate = True
        ' SaveReportSetup returns True when the write succeeds.
        Assert.True(cReportSetup.SaveReportSetup())

        ' Four values are changed away from what was saved before the reload. Each assert below
        ' therefore shows a value read back from the file, not one left in memory.
        cReportSetup.UserName = ""
        cReportSetup.CustomerLogoAlignment = Alignments.LeftAlign
        cReportSetup.HeaderFont = Nothing
        cReportSetup.DisplayPageNo = True
        Assert.True(cReportSetup.GetReportSettings())
        Assert.Equal("John Doe", cReportSetup.UserName)
        Assert.Equal("Yearly figures", cReportSetup.HeaderInfo)
        Assert.Equal("/data/logo.bmp", cReportSetup.CustomerLogoFilePath)
        Assert.Equal(Alignments.CenterAlign, cReportSetup.CustomerLogoAlignment)
        Assert.Equal(sFontName, cReportSetup.HeaderFont.Name)
        Assert.Equal(11, cReportSetup.HeaderFont.Size)
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, cReportSetup.HeaderFont.Style)
        Assert.Equal(FontStyle.Bold, cReportSetup.DetailFont.Style)
        Assert.Equal(Color.FromArgb(255, 10, 20, 30), cReportSetup.HeaderFontColor)
        Assert.Equal(Color.FromArgb(255, 40, 50, 60), cReportSetup.DetailFontColor)
        Assert.False(cReportSetup.DisplayPageNo)
        Assert.True(cReportSetup.DisplayDate)
        ' The configuration file is opened separately from cReportSetup, confirming that the
        ' values land in appSettings under keys such as "UserName".
        Dim oSettings = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
        Assert.Equal("John Doe", oSettings("UserName").Value)

        ' the first write meets a read-only file, which is writable again for the others
        Dim sFile As String = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath
        ' Marking the file read-only makes the save fail. WithDialogs then answers the message box
        ' that the failure brings up.
        File.SetAttributes(sFile, FileAttributes.ReadOnly)
        Try
            Assert.False(WithDialogs(Sub(oBox)
                                         ' Inside the callback the file becomes writable again and
                                         ' OK closes the box. SaveReportSetup still returns False,
                                         ' as the assert expects.
                                         File.SetAttributes(sFile, FileAttributes.Normal)
                                         oBox.DialogResult = DialogResult.OK
                                     End Sub, Function() cReportSetup.SaveReportSetup()))
        Finally
            ' The attribute is restored even if the assert fails, because the other tests in this
            ' collection write the same file.
            File.SetAttributes(sFile, FileAttributes.Normal)
        End Try
    End Sub

    <Fact>
    Public Sub GetReportSettings_RoundsSizesAndDropsStylesItCannotRead()
        Dim sFontName As String = New Font(FontFamily.GenericSansSerif, 8).Name
        ' Both sizes are halves, and they come back as 10 and 12, so a half rounds to the even
        ' whole number. Underline is not kept and reads back as Regular, while Italic survives.
        cReportSetup.HeaderFont = New Font(sFontName, 10.5, FontStyle.Underline)
        cReportSetup.DetailFont = New Font(sFontName, 11.5, FontStyle.Italic)
        Assert.True(cReportSetup.SaveReportSetup())
        Assert.True(cReportSetup.GetReportSettings())
        Assert.Equal(10, cReportSetup.HeaderFont.Size)
        Assert.Equal(FontStyle.Regular, cReportSetup.HeaderFont.Style)
        Assert.Equal(12, cReportSetup.DetailFont.Size)
        Assert.Equal(FontStyle.Italic, cReportSetup.DetailFont.Style)
    End Sub

    <Fact>
    Public Sub GetReportSettings_WithoutSavedFonts_GivesTheDefaultFont()
        ' All six font keys are removed: name, size and style for both header and detail. Saving
        ' then leaves a file that holds no font settings.
        Dim oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        For Each sKey As String In {"HeaderFontName", "HeaderFontSize", "HeaderFontStyle", "DetailFontName", "DetailFontSize", "DetailFontStyle"}
            oConfig.AppSettings.Settings.Remove(sKey)
        Next
        oConfig.Save()
        ' With no saved fonts, GetReportSettings still succeeds and supplies defaults: a header of
        ' size 12 and a Regular detail font of size 8. The name is compared with what the platform
        ' resolves for "Arial", since it may substitute another font.
        Assert.True(cReportSetup.GetReportSettings())
        ' message 107 names the default font
        Assert.Equal(New Font("Arial", 12).Name, cReportSetup.HeaderFont.Name)
        Assert.Equal(12, cReportSetup.HeaderFont.Size)
        Assert.Equal(8, cReportSetup.DetailFont.Size)
        Assert.Equal(FontStyle.Regular, cReportSetup.DetailFont.Style)
    End Sub
End Class
