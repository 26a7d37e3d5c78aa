Imports BradeVik

''' <summary>
''' Drives modal dialogs from a Timer: each step waits until a form of the given type is the topmost
''' form of this thread, then acts on it. After 20 seconds, or once a step has failed, whatever is
''' still open is answered No and closed, so no test hangs; Check then reports what went wrong.
''' </summary>
Friend Class ModalDriver
    ''' <summary>
    ''' A WinForms Timer ticks through the message loop of this thread, so it keeps ticking while a
    ''' modal dialog runs its own loop, every 100 ms.
    ''' </summary>
    Private WithEvents moTimer As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Steps run in the order they were added; each key is compared with the form's GetType.Name,
    ''' so a form of any other type is left alone until its own step comes up.
    ''' </summary>
    Private ReadOnly moSteps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    Private mdtGiveUp As Date
    ''' <summary>
    ''' Once it is set, no further step runs and every later tick answers No to the top form until
    ''' none is left.
    ''' </summary>
    Private moFault As Exception

    Friend Sub AddStep(ByVal sFormType As String, ByVal oAction As Action(Of Form))
        moSteps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(sFormType, oAction))
    End Sub

    Friend Sub Start()
        ' The 20 seconds count from Start, not from AddStep, so call it right before the call that
        ' opens the first dialog.
        mdtGiveUp = Now.AddSeconds(20)
        moTimer.Start()
    End Sub

    Friend Sub Check()
        ' Stopped first so no tick fires after the test; a fault is reported ahead of any steps
        ' still queued.
        moTimer.Stop()
        If moFault IsNot Nothing Then Throw New Exception("A step on the dialog failed.", moFault)
        ' A step still queued means its form never became the top form.
        Assert.Empty(moSteps)
    End Sub

    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
        Dim oTop As Form = Nothing
        ' OpenForms lists forms in the order they opened, so walking back picks the newest; forms
        ' where InvokeRequired is True belong to other threads and are skipped.
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Not Application.OpenForms(i).InvokeRequired Then oTop = Application.OpenForms(i) : Exit For
        Next
        If moFault Is Nothing AndAlso Now < mdtGiveUp Then
            ' Nothing to do on this tick: no step left, no form of this thread, or the top form is
            ' not the type the next step waits for, such as a message box not yet shown.
            If moSteps.Count = 0 OrElse oTop Is Nothing OrElse oTop.GetType.Name <> moSteps.Peek.Key Then Exit Sub
            ' Stopped while the step runs so a tick cannot re-enter it; restarted afterwards.
            moTimer.Stop()
            Try
                moSteps.Dequeue().Value.Invoke(oTop)
            Catch ex As Exception
                ' A failed Assert lands here as well; Check rethrows it as the inner exception.
                moFault = ex
            End Try
            moTimer.Start()
        Else
            ' Reaching this with no fault means time ran out while the head step was still
            ' waiting.
            If moFault Is Nothing Then moFault = New TimeoutException("No " & moSteps.Peek.Key & " came up.")
            ' Setting DialogResult closes a modal form; repeated on each tick, this works down
            ' through whatever is still open.
            If oTop IsNot Nothing Then oTop.DialogResult = DialogResult.No
        End If
    End Sub
End Class

''' <summary>
''' Tests in one xUnit collection do not run in parallel, and these all write the same host
''' configuration file.
''' </summary>
<Collection("Host settings")>
Public Class ColorSettingTests

    Public Sub New()
        ' xUnit builds a new instance for each test, so this runs before every test.
        UseOwnLogFiles()
    End Sub

    ''' <summary>
    ''' Saves a distinct colour for each of the 11 settings: setting i gets red 10 * i + 5.
    ''' </summary>
    Private Shared Function SaveKnownColors() As Color()
        Dim aColor(10) As Color
        For i As Integer = 0 To 10
            ' Setting 0 gets red 5 and setting 10 gets red 105, so each value differs and stays
            ' under 255.
            aColor(i) = Color.FromArgb(255, 10 * i + 5, 100, 200)
            cColorSetting.SetColors(i) = aColor(i).ToArgb
        Next
        Assert.True(cColorSetting.SaveColorSettings())
        ' Read back so the shared colour properties hold what was just saved.
        Assert.True(cColorSetting.GetColorSettings())
        Return aColor
    End Function

    <Fact>
    Public Sub ShowColorEditor_SavesAnAcceptedPickAndDropsAnUnacceptedReset()
        ' The four steps follow the order the editor and its message boxes come up.
        Dim oDriver As New ModalDriver
        SaveKnownColors()
        oDriver.AddStep("frmColorSettings",
            Sub(oForm)
                Dim frm = CType(oForm, frmColorSettings)
                Assert.Equal("Color Settings", frm.Text)
                Assert.Equal("Alternate Odd Row Color", frm.grdColorSettings.Rows(0).Cells(1).Value)
                Assert.Equal("Changed Value Color", frm.grdColorSettings.Rows(10).Cells(1).Value)
                Assert.Equal("Color", frm.grdColorSettings.Columns(2).HeaderText)
                Assert.False(frm.btnAccept.Enabled)
                ' a pick puts the colour in the cell and enables Accept
                frm.grdColorSettings.Rows(0).Cells(2).Style.BackColor = Color.Red
                frm.btnAccept.Enabled = True
                ' Accept saves the red in row 0 and turns itself off again; the checks after the
                ' editor closes look for that red.
                frm.btnAccept.PerformClick()
                Assert.False(frm.btnAccept.Enabled)
                ' Reset opens a modal message box; queued with BeginInvoke so it opens after this
                ' step returns and the timer is running again, not inside the step while the timer
                ' is stopped.
                frm.BeginInvoke(New Action(AddressOf frm.btnReset.PerformClick))
            End Sub)
        oDriver.AddStep("MessageBoxForm",
            Sub(oBox)
                Assert.Equal("Do you want to reset all colors to their default values?", MessageText(oBox))
                ' Yes resets the grid but does not save it, as the next step finds row 0 white
                ' with Accept on.
                oBox.DialogResult = DialogResult.Yes
            End Sub)
        oDriver.AddStep("frmColorSettings",
            Sub(oForm)
                Dim frm = CType(oForm, frmColorSettings)
                Assert.Equal(Color.White.ToArgb, frm.grdColorSettings.Rows(0).Cells(2).Style.BackColor.ToArgb)
                Assert.True(frm.btnAccept.Enabled)
                ' Cancel with unsaved changes asks whether to save; queued for the same reason as
                ' Reset.
                frm.BeginInvoke(New Action(AddressOf frm.btnCancel.PerformClick))
            End Sub)
        oDriver.AddStep("MessageBoxForm",
            Sub(oBox)
                Assert.Equal("Do you want to save the changes?", MessageText(oBox))
                ' No drops the reset, so the file keeps the accepted red.
                oBox.DialogResult = DialogResult.No
            End Sub)
        oDriver.Start()
        ' Returns only once the editor has closed; the driver answers each dialog meanwhile.
        Call New cColorSetting().ShowColorEditor()
        oDriver.Check()

        Assert.True(cColorSetting.GetColorSettings())
        Assert.Equal(Color.Red.ToArgb, cColorSetting.OddColor.ToArgb)
        ' Setting 1 was not touched by the editor, so it keeps red 10 * 1 + 5 = 15.
        Assert.Equal(Color.FromArgb(255, 15, 100, 200), cColorSetting.EvenColor)
    End Sub

    <Fact>
    Public Sub SaveColorSettings_KeepsTheColorsInTheHostConfigurationFile()
        Dim aColor() As Color = SaveKnownColors()
        ' a further read, with nothing to add, must not lose them
        Assert.True(cColorSetting.GetColorSettings())
        For i As Integer = 0 To 10
            Assert.Equal(aColor(i), cColorSetting.Colors(i))
        Next
        ' Setting 10 is the value-changed colour.
        Assert.Equal(aColor(10), cColorSetting.ValueChangedColor)
        Dim oSettings = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
        ' Stored under appSettings as the decimal text of the ARGB integer.
        Assert.Equal(CStr(aColor(0).ToArgb), oSettings("OddColor").Value)
        ' the first-run colours stay as they were
        Assert.Equal(CStr(Color.White.ToArgb), oSettings("DefaultOddColor").Value)
        Assert.Equal(Color.Red.ToArgb, cColorSetting.DefaultValueChangedColor.ToArgb)
    End Sub

    <Fact>
    Public Sub SaveColorSettings_RefusesAReadOnlyConfigurationFile()
        Dim aColor() As Color = SaveKnownColors()
        ' The configuration file of the test host, the one SaveColorSettings writes.
        Dim sFile As String = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath
        Dim oMessages As List(Of String)
        cColorSetting.SetColors(0) = Color.Black.ToArgb
        ' The Finally clears the attribute again, so later tests can still save.
        File.SetAttributes(sFile, FileAttributes.ReadOnly)
        Try
            ' The one message box is answered OK; its text is compared below.
            oMessages = AnswerMessageBoxes(DialogResult.OK, Sub() Assert.False(cColorSetting.SaveColorSettings()))
        Finally
            File.SetAttributes(sFile, FileAttributes.Normal)
        End Try
        Assert.Equal({"Color settings cannot be saved in " & sFile & " because the file is read-only." & vbCrLf &
                      "Remove the read-only attribute of the file and try again."}, oMessages)
        ' Black was never written, so a fresh read still gives setting 0.
        Assert.True(cColorSetting.GetColorSettings())
        Assert.Equal(aColor(0), cColorSetting.OddColor)
    End Sub

    <Fact>
    Public Sub ApplyColorSetting_ForGrid_ColorsRowsSelectionAndHeaders()
        ' Settings map as 0 row back, 1 alternating back, 2 selection fore, 3 selection back and 7
        ' header back.
        Dim aColor() As Color = SaveKnownColors()
        Using grd As New DataGridView
            grd.Columns.Add("colA", "A")
            grd.Columns.Add("colB", "B")
            Call New cColorSetting().ApplyColorSetting_ForGrid(grd)
            Assert.Equal(aColor(0), grd.DefaultCellStyle.BackColor)
            Assert.Equal(aColor(1), grd.AlternatingRowsDefaultCellStyle.BackColor)
            Assert.Equal(aColor(2), grd.DefaultCellStyle.SelectionForeColor)
            Assert.Equal(aColor(3), grd.DefaultCellStyle.SelectionBackColor)
            Assert.Equal(aColor(7), grd.Columns(1).HeaderCell.Style.BackColor)
            ' Header visual styles would paint over the header cell colours.
            Assert.False(grd.EnableHeadersVisualStyles)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyColorSettings_ForReadOnlyColumn_ColorsOnlyReadOnlyColumns()
        Dim aColor() As Color = SaveKnownColors()
        ' Without the new-row row the grid holds exactly the two rows added.
        Using grd As New DataGridView With {.AllowUserToAddRows = False}
            grd.Columns.Add("colA", "A")
            grd.Columns.Add("colB", "B")
            grd.Columns(1).ReadOnly = True
            grd.Rows.Add(2)
            Call New cColorSetting().ApplyColorSettings_ForReadOnlyColumn(grd)
            ' Setting 5 colours read-only cells and setting 4 the column's text; column 0 keeps
            ' Color.Empty.
            Assert.Equal(aColor(5), grd.Rows(1).Cells(1).Style.BackColor)
            Assert.Equal(aColor(4), grd.Columns(1).DefaultCellStyle.ForeColor)
            Assert.Equal(Color.Empty, grd.Rows(1).Cells(0).Style.BackColor)
            Assert.Equal(Color.Empty, grd.Columns(0).DefaultCellStyle.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyColorSettings_AfterSortingColumn_MarksTheSortedHeader()
        Dim aColor() As Color = SaveKnownColors()
        Using grd As New DataGridView
            grd.Columns.Add("colA", "A")
            grd.Columns.Add("colB", "B")
            grd.Columns.Add("colC", "C")
            ' Setting 6 marks sorted column 1; every other header gets setting 7.
            Call New cColorSetting().ApplyColorSettings_AfterSortingColumn(grd, 1)
            Assert.Equal(aColor(7), grd.Columns(0).HeaderCell.Style.BackColor)
            Assert.Equal(aColor(6), grd.Columns(1).HeaderCell.Style.BackColor)
            Assert.Equal(aColor(7), grd.Columns(2).HeaderCell.Style.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyColor_ForTextBoxes_ColorsNestedTextBoxesOnly()
        Dim aColor() As Color = SaveKnownColors()
        ' The text box sits inside a panel so a nested control is reached; the label beside it
        ' must keep its colour.
        Using oForm As New Form, oPanel As New Panel, txtInner As New TextBox, lblInner As New Label
            oPanel.Controls.Add(txtInner)
            oPanel.Controls.Add(lblInner)
            oForm.Controls.Add(oPanel)
            Dim oLabelBack As Color = lblInner.BackColor
            Call New cColorSetting().ApplyColor_ForTextBoxes(oForm)
            ' Settings 8 and 9 give the text box its fore and back colours.
            Assert.Equal(aColor(8), txtInner.ForeColor)
            Assert.Equal(aColor(9), txtInner.BackColor)
            Assert.Equal(oLabelBack, lblInner.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyColor_ForValueChange_ColorsATextBoxOnceItsTextChanges()
        Dim aColor() As Color = SaveKnownColors()
        Using oForm As New Form, oPanel As New Panel, txtInner As New TextBox, txtOther As New TextBox
            oPanel.Controls.Add(txtInner)
            oForm.Controls.Add(oPanel)
            oForm.Controls.Add(txtOther)
            Dim oFore As Color = txtOther.ForeColor
            ' Nothing changes colour until a text changes.
            Call New cColorSetting().ApplyColor_ForValueChange(oForm)
            Assert.Equal(oFore, txtInner.ForeColor)
            ' Setting Text raises TextChanged, which colours only the box whose text changed, with
            ' setting 10.
            txtInner.Text = "changed"
            Assert.Equal(aColor(10), txtInner.ForeColor)
            Assert.Equal(oFore, txtOther.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub ApplyColor_ForGridCellValueChange_ColorsTheCurrentCell()
        Dim aColor() As Color = SaveKnownColors()
        Using oForm As New Form, grd As New DataGridView With {.AllowUserToAddRows = False}
            oForm.Controls.Add(grd)
            grd.Columns.Add("colA", "A")
            Dim oColor As New cColorSetting
            ' no current cell: the error is handled, nothing is thrown
            oColor.ApplyColor_ForGridCellValueChange(grd)
            grd.Rows.Add(2)
            oForm.Show()
            grd.CurrentCell = grd.Rows(1).Cells(0)
            oColor.ApplyColor_ForGridCellValueChange(grd)
            ' Only the current cell, row 1, gets setting 10; row 0 keeps Color.Empty.
            Assert.Equal(aColor(10), grd.Rows(1).Cells(0).Style.ForeColor)
            Assert.Equal(Color.Empty, grd.Rows(0).Cells(0).Style.ForeColor)
        End Using
    End Sub
End Class
