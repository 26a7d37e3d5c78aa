Imports CompareXLS

''' <summary>
''' One test a job of the program, driven through its forms.
''' </summary>
<Collection("CompareXLS")>
Public Class CompareJobsTests

    ''' <summary>
    ''' xUnit constructs the class once per test, so each test gets its own folder for its workbooks
    ''' and reports.
    ''' </summary>
    Private msFolder As String = NewFolder()
    Private msFile1 As String
    Private msFile2 As String

    ''' <summary>
    ''' First.xls: Data and Notes; Second.xls: Data with a changed quantity, and Notes2.
    ''' </summary>
    Public Sub New()
        msFile1 = MakeWorkbook(Path.Combine(msFolder, "First.xls"), _
            Sub(b)
                ' Both files share a Data sheet whose quantity differs, 10 against 12, while their
                ' second sheets differ in both name and text. Comparing sheets by position
                ' therefore finds exactly two differing cells.
                AddSheet(b, "Data", {New Object() {"Name", "Qty"}, New Object() {"Pen", 10}})
                AddSheet(b, "Notes", {New Object() {"same"}})
            End Sub)
        msFile2 = MakeWorkbook(Path.Combine(msFolder, "Second.xls"), _
            Sub(b)
                AddSheet(b, "Data", {New Object() {"Name", "Qty"}, New Object() {"Pen", 12}})
                AddSheet(b, "Notes2", {New Object() {"changed"}})
            End Sub)
    End Sub

    ''' <summary>
    ''' Both files chosen, as the file buttons leave the form.
    ''' </summary>
    Private Sub ChooseFiles(ByVal frm As frmCompareMultipleXLS)
        ' This sets the state a file pick would leave, without driving the file dialogs. Both the
        ' Start button and the all-sheets box must be enabled for the later clicks to have any
        ' effect.
        frm.lblExcel1.Text = msFile1
        frm.lblExcel2.Text = msFile2
        frm.cmdStartCompare.Enabled = True
        frm.chkCompareAllSheets.Enabled = True
    End Sub

    ''' <summary>
    ''' Clicks btnPick and picks sFile in the file dialog it opens.
    ''' </summary>
    Private Shared Sub PickFile(ByVal btnPick As Button, ByVal sFile As String)
        WithDialogs(Sub(oDialog)
                        ' Only the file dialog is driven, found by its type name, and other forms
                        ' passed to the callback are left alone. The path is typed into its
                        ' focused box and accepted.
                        If oDialog.GetType().Name = "DialogForm" Then
                            oDialog.ActiveControl.Text = sFile
                            CType(oDialog.AcceptButton, Button).PerformClick()
                        End If
                    End Sub, Function()
                                 btnPick.PerformClick()
                                 Return True
                             End Function)
    End Sub

    Private Shared Function ItemsOf(ByVal oColumn As DataGridViewComboBoxColumn) As String()
        ' The array's upper bound is Count - 1, so it holds every item, and CopyTo fills it in
        ' list order.
        Dim sItems(oColumn.Items.Count - 1) As String
        oColumn.Items.CopyTo(sItems, 0)
        Return sItems
    End Function

    <Fact>
    Public Sub CompareAllSheets_WritesEachDifference_AndShowsTheResult()
        ' SetOptions points the report folder at this test's folder, which is where ReportLines
        ' reads the result.
        SetOptions(msFolder)
        Dim frm As New frmCompareMultipleXLS
        Dim oMessages As List(Of String) = ShowAndDrive(frm, _
            Sub()
                ChooseFiles(frm)
                frm.cmdStartCompare.PerformClick()
                ' This click opens the result workbook's window, which the test closes at the end.
                frm.cmdShowCpmparison.PerformClick()
            End Sub)

        Assert.Equal({"Comparision process is completed successfully."}, oMessages)
        ' Each differing cell gives one "|"-separated line that ends with the two values and the
        ' reason. First comes the quantity, 10 against 12, then Notes against Notes2, which are
        ' paired by position although their names differ.
        Assert.Equal({"1|2|2|10|12|Values are different", "1|1|1|same|changed|Values are different"}, ReportLines(msFolder).ToArray())
        Dim oView As Form = OpenForms().Find(Function(f) f.Text = "Excel - CompareResult.xls")
        Assert.NotNull(oView)
        oView.Close()
    End Sub

    <Fact>
    Public Sub ChosenSheets_AreListedFromEachFile()
        SetOptions(msFolder)
        Dim frm As New frmCompareMultipleXLS
        ShowAndDrive(frm, _
            Sub()
                ChooseFiles(frm)
                ' Unchecking the box fills each pair column with its workbook's sheet names, in
                ' workbook order.
                frm.chkCompareAllSheets.Checked = False
            End Sub)

        Assert.Equal({"Data", "Notes"}, ItemsOf(frm.colExcel1))
        Assert.Equal({"Data", "Notes2"}, ItemsOf(frm.colExcel2))
    End Sub

    <Fact>
    Public Sub CompareChosenPairs_ComparesOnlyThose()
        SetOptions(msFolder)
        Dim frm As New frmCompareMultipleXLS
        Dim oMessages As List(Of String) = ShowAndDrive(frm, _
            Sub()
                ChooseFiles(frm)
                frm.chkCompareAllSheets.Checked = False
                ' Only the Notes and Notes2 pair is chosen, so the quantity difference on Data
                ' must not appear. The event arguments name column 0 of row 1, which is the
                ' new-row placeholder below the added pair.
                frm.grdSheets.Rows.Add("Notes", "Notes2")
                ' Focus leaves the untouched new-row placeholder for the Start button: Mono's grid
                ' raises no RowValidating, so it is raised here as .NET's grid does.
                GetType(DataGridView).GetMethod("OnRowValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.grdSheets, {New DataGridViewCellCancelEventArgs(0, 1)})
                frm.cmdStartCompare.PerformClick()
            End Sub)

        Assert.Equal({"Comparision process is completed successfully."}, oMessages)
        Assert.Equal({"1|1|1|same|changed|Values are different"}, ReportLines(msFolder).ToArray())
    End Sub

    <Fact>
    Public Sub SingleFile_PickingAWorkbook_EnablesCompare()
        Dim frm As New frmCompareSheetsinSingleXLS
        Dim bEnabled As Boolean
        ShowAndDrive(frm, _
            Sub()
                ' Unlike ChooseFiles, PickFile drives the real open dialog.
                PickFile(frm.btnSelectExcelFile, msFile1)
                bEnabled = frm.btnCompareExcelSheets.Enabled
            End Sub)

        Assert.True(bEnabled)
    End Sub

    <Fact>
    Public Sub CompareFirstSheets_LogsEachMismatch()
        ' Wide.xls gives Data an extra Price column, so each of its two rows differs from
        ' First.xls in column 3 only.
        Dim sWide As String = MakeWorkbook(Path.Combine(msFolder, "Wide.xls"), _
            Sub(b) AddSheet(b, "Data", {New Object() {"Name", "Qty", "Price"}, New Object() {"Pen", 10, 2}}))
        Dim frm As New frmCompareXLs
        ' The private field is set before the form is shown, so the comparison writes its log to
        ' this path.
        Dim sLogPath As String = Path.Combine(msFolder, "Compare.log")
        ' The log goes to the test's folder, not beside the test host.
        GetType(frmCompareXLs).GetField("msLogFilePath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, sLogPath)
        ShowAndDrive(frm, _
            Sub()
                PickFile(frm.btnSelectExcelFile1, msFile1)
                PickFile(frm.btnSelectExcelFile2, sWide)
                frm.btnStartCompare.PerformClick()
            End Sub)

        Dim sLog As String() = File.ReadAllLines(sLogPath)
        ' Only lines starting with "Mismatch" are compared, and other log lines are ignored. There
        ' is one per row, with rows and columns counted from 1.
        Assert.Equal({"Mismatch at Row 1 And Col 3", "Mismatch at Row 2 And Col 3"}, Array.FindAll(sLog, Function(s) s.StartsWith("Mismatch")))
    End Sub

    <Fact>
    Public Sub CompareOptions_AreSavedAndShownAgain()
        SetOptions(msFolder)
        ' Clearing the demo flag lets the setup form accept changes. It is set back to True once
        ' both forms have closed.
        gbIsDemoVersion = False
        Dim frm As New frmSetup
        Dim oMessages As List(Of String) = ShowAndDrive(frm, _
            Sub()
                frm.chkCompareFont.Checked = True
                ' The option button rdbOnDifferentSheetInSameExcel is saved as
                ' eReportPutNewSheetForEachLoop, as the OutPutReportOn assert shows.
                frm.rdbOnDifferentSheetInSameExcel.Checked = True
                frm.btnSaveSetup.PerformClick()
            End Sub)
        ' A second setup form reads the saved choices back when it is shown, including the folder
        ' SetOptions chose.
        Dim frmAgain As New frmSetup
        Dim bFonts As Boolean
        Dim sFolder As String = Nothing
        ShowAndDrive(frmAgain, _
            Sub()
                bFonts = frmAgain.chkCompareFont.Checked
                sFolder = frmAgain.lblFolderPath_Display.Text
            End Sub)
        gbIsDemoVersion = True

        Assert.Equal({"Settings are saved sucussfully."}, oMessages.ToArray())
        ' A new settings object reads what the save wrote.
        Dim ocSett As New CompareXLSSettings
        Assert.True(ocSett.CompareFonts)
        Assert.Equal(eReportOutputOn.eReportPutNewSheetForEachLoop, ocSett.OutPutReportOn)
        Assert.True(bFonts)
        Assert.Equal(msFolder, sFolder)
    End Sub

    <Fact>
    Public Sub DemoVersion_ForcesTheDemoOptions_AndLocksCompareOptions()
        ' The options are first set away from the demo values, so each assert below shows
        ' CheckForDemoVersion overwriting one of them.
        SetOptions(msFolder, Sub(s)
                                 s.CompareFonts = True
                                 s.HighlightChanges = True
                                 s.OutPutReportOn = eReportOutputOn.eReportPutNewSheetForEachLoop
                             End Sub)
        ' CheckForDemoVersion sets the demo flag and resets the options. Values are compared,
        ' fonts and highlighting are off, the report folder is the startup folder and the report
        ' goes on the same sheet.
        CheckForDemoVersion()
        Dim ocSett As New CompareXLSSettings
        Dim frm As New frmSetup
        Dim bEnabled As Boolean = True
        Dim sMessage As String = Nothing
        ShowAndDrive(frm, _
            Sub()
                ' Both values are read while the form is open. The group is disabled and the label
                ' carries the demo notice.
                bEnabled = frm.grpBasicSettings.Enabled
                sMessage = frm.lblMessage.Text
            End Sub)

        Assert.True(gbIsDemoVersion)
        Assert.True(ocSett.CompareValues)
        Assert.False(ocSett.CompareFonts)
        Assert.False(ocSett.HighlightChanges)
        Assert.Equal(Application.StartupPath, ocSett.ExcelReportFolder)
        Assert.Equal(eReportOutputOn.eReportPutSameSheet, ocSett.OutPutReportOn)
        Assert.False(bEnabled)
        Assert.StartsWith("Change setup is not available in demo version.", sMessage)
    End Sub

    <Fact>
    Public Sub AboutBox_ShowsTheProgramsVersion_AndClosesWithOK()
        Dim frm As New AboutBox1
        Dim sVersion As String = Nothing
        Dim bOpenAfterOK As Boolean = True
        ShowAndDrive(frm, _
            Sub()
                ' The label is read before OK is clicked, and afterwards the form is no longer
                ' visible.
                sVersion = frm.LabelVersion.Text
                frm.OKButton.PerformClick()
                bOpenAfterOK = frm.Visible
            End Sub)

        ' The label shows "Version " followed by the program assembly's full four-part version.
        Assert.Equal("Version " & GetType(AboutBox1).Assembly.GetName().Version.ToString(), sVersion)
        Assert.False(bOpenAfterOK)
    End Sub

    <Fact>
    Public Sub MainWindow_OpensAsDemo_AndRegistrationIsRefused()
        Dim frm As New frmMain
        Dim sTitle As String = Nothing
        Dim bRegisterOffered As Boolean
        Dim oMessages As List(Of String) = ShowAndDrive(frm, _
            Sub()
                sTitle = frm.Text
                ' Registration is refused. The only message shown is the license info string, the
                ' menu stays available, and the demo flag stays True.
                frm.mnuRegistration.PerformClick()
                bRegisterOffered = frm.mnuRegistration.Available
            End Sub)

        Assert.StartsWith("Excel Compare Version", sTitle)
        Assert.Equal({BrabetiaLicense.Lic.GetInfoString()}, oMessages.ToArray())
        Assert.True(bRegisterOffered)
        Assert.True(gbIsDemoVersion)
    End Sub

End Class
