' Main menu window that opens the setup and comparison forms and controls the registration menu
' item. Each menu handler shows its form modally, then sets the default instance to Nothing, so
' the next click builds a new form. On load, the title gets the product version and an optional
' internal version line. The registration item is shown only while CheckForDemoVersion leaves
' gbIsDemoVersion true.
Imports CompareXLS.mCompareGlobals
Imports BrabetiaLicense

Public Class frmMain

    Private Sub CompareOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompareOptionsToolStripMenuItem.Click
        My.Forms.frmSetup.ShowDialog()
        My.Forms.frmSetup = Nothing
    End Sub

    Private Sub SheetsInSingleExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SheetsInSingleExcelToolStripMenuItem.Click
        My.Forms.frmCompareSheetsinSingleXLS.ShowDialog()
        My.Forms.frmCompareSheetsinSingleXLS = Nothing
    End Sub

    Private Sub SheetsInTwoExcelFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SheetsInTwoExcelFileToolStripMenuItem.Click
        My.Forms.frmCompareMultipleXLS.ShowDialog()
        My.Forms.frmCompareMultipleXLS = Nothing
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Excel Compare Version" & Application.ProductVersion
        SetInternalVersion()

        Call CheckForDemoVersion()

        If gbIsDemoVersion = True Then
            mnuRegistration.Visible = True
        Else
            mnuRegistration.Visible = False
        End If

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        My.Forms.AboutBox1.ShowDialog()

    End Sub
    Private Sub SetInternalVersion()

        ' Only the first line of the file is appended; without the file the title keeps just the
        ' product version.
        If IO.File.Exists(Application.StartupPath & "\InternalVersion.txt") = True Then

            Dim sr As IO.StreamReader = New IO.StreamReader(Application.StartupPath & "\InternalVersion.txt")

            Me.Text = Me.Text & "--- " & sr.ReadLine
            sr.Close()
            sr = Nothing

        End If

    End Sub

    Private Sub RegistrationToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRegistration.Click

        Lic.ShowDialog = True
        Dim LicenceInfoString As String

        If Lic.HasLicence() Then
        Else
            LicenceInfoString = Lic.GetInfoString()
        End If

        ' Demo status is checked again after the licence dialog, so a successful registration
        ' hides this menu item straight away.
        Call CheckForDemoVersion()

        If gbIsDemoVersion = False Then
            mnuRegistration.Visible = False
        End If
    End Sub
End Class
