''' <summary>
''' An example host of BradeVik. It logs in through cLogin against a SQL Server (the stand-in in
''' stubs/SqlServer), reads the users into a DataSet and shows it in a grid coloured by
''' cColorSetting, in cLookup and in cView, exports it through cExcelClass, and opens the colour
''' settings and report setup editors.
''' </summary>
Module mBradeVikExample

    ''' <summary>
    ''' The first user, made together with the Users table on the first run.
    ''' </summary>
    Private Const msFIRSTUSER As String = "admin"
    Private Const msFIRSTPASSWORD As String = "admin"

    Private moLogin As New cLogin
    Private moColors As New cColorSetting
    Private moDataSet As DataSet
    Private moGrid As New DataGridView

    ''' <summary>
    ''' An argument (127.0.0.1,port) replaces the ServerName setting first.
    ''' </summary>
    Sub Main(ByVal sArgs() As String)
        Dim loConfig As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

        Application.EnableVisualStyles()
        ' BradeVik's messages come from LanguageFile\GENUTENG.LANG, its language settings from this
        ' program's configuration file.
        cLangInitialize.ClientConfigPath = Application.ExecutablePath
        If sArgs.Length > 0 Then
            loConfig.AppSettings.Settings("ServerName").Value = sArgs(0)
            loConfig.Save()
        End If

        With moLogin.DataBase
            .DatabaseType = DataSourceType.SQLServer
            .DatabaseServer = loConfig.AppSettings.Settings("ServerName").Value
            .DatabaseName = loConfig.AppSettings.Settings("DatabaseName").Value
            .SQLLoginId = loConfig.AppSettings.Settings("SQLUserId").Value
            .LoginId = msFIRSTUSER
        End With
        If Not MakeUsersTable() Then Exit Sub
        moLogin.Caption = "BradeVik example"
        moLogin.ShowRememberPassword = True
        If Not moLogin.ShowLogin() Then Exit Sub

        With moLogin.DataBase
            If .OpenConnection() Then
                moDataSet = .GetDataSet("SELECT [UserId], [UserPermissions] FROM [Users]", "Users")
                .CloseConnection()
            End If
        End With
        If moDataSet Is Nothing Then Exit Sub
        Application.Run(MainForm())
    End Sub

    ''' <summary>
    ''' On the first run the catalogue has no Users table: it is made from BradeVik's Users.sql, and
    ''' the first user is saved through cLogin. False when the server cannot be reached.
    ''' </summary>
    Private Function MakeUsersTable() As Boolean
        Dim loDatabase As New cDatabase
        Dim loQuiet As New cException

        With loDatabase
            .DatabaseType = DataSourceType.SQLServer
            .DatabaseServer = moLogin.DataBase.DatabaseServer
            .DatabaseName = moLogin.DataBase.DatabaseName
            .SQLLoginId = moLogin.DataBase.SQLLoginId
            .LoginId = msFIRSTUSER
            If Not .OpenConnection() Then
                MsgBox(.ErrorMsg & " " & .DatabaseServer, MsgBoxStyle.Exclamation)
                Return False
            End If
            ' A missing table is expected here, so the failed query is not logged.
            loQuiet.WriteToLog = False
            .DatabaseException = loQuiet
            If .GetDataSet("SELECT COUNT(*) FROM [Users]", "Users") Is Nothing Then
                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, File.ReadAllText(Path.Combine(Application.StartupPath, "Users.sql")))
                moLogin.UserId = msFIRSTUSER
                moLogin.UserPassword = msFIRSTPASSWORD
                moLogin.UserPermissions = "ALL"
                moLogin.SavaUser()
            End If
            .CloseConnection()
        End With
        Return True
    End Function

    ''' <summary>
    ''' The users in a coloured grid, and a button for each library part the example shows.
    ''' </summary>
    Private Function MainForm() As Form
        Dim loForm As New Form
        Dim loButtons As New FlowLayoutPanel

        loForm.Text = "BradeVik example - " & moLogin.UserId
        loForm.ClientSize = New Size(560, 300)
        loForm.StartPosition = FormStartPosition.CenterScreen
        moGrid.Dock = DockStyle.Fill
        moGrid.ReadOnly = True
        moGrid.AllowUserToAddRows = False
        moGrid.DataSource = moDataSet.Tables(0)
        loButtons.Dock = DockStyle.Bottom
        loButtons.Height = 36
        AddButton(loButtons, "Lookup", AddressOf ShowLookup)
        AddButton(loButtons, "View", AddressOf ShowView)
        AddButton(loButtons, "Export to Excel", AddressOf ExportToExcel)
        AddButton(loButtons, "Colour settings", Sub()
                                                    moColors.ShowColorEditor()
                                                    moColors.ApplyColorSetting_ForGrid(moGrid)
                                                End Sub)
        AddButton(loButtons, "Report setup", Sub() Call New cReportSetup().ShowEditor_ReportSetup())
        loForm.Controls.Add(moGrid)
        loForm.Controls.Add(loButtons)
        AddHandler loForm.Shown, Sub() moColors.ApplyColorSetting_ForGrid(moGrid)
        Return loForm
    End Function

    Private Sub AddButton(ByVal oPanel As FlowLayoutPanel, ByVal sText As String, ByVal oClick As Action)
        Dim loButton As New Button

        loButton.Text = sText
        loButton.AutoSize = True
        AddHandler loButton.Click, Sub() oClick()
        oPanel.Controls.Add(loButton)
    End Sub

    ''' <summary>
    ''' Lets the user pick users and names the ones picked.
    ''' </summary>
    Private Sub ShowLookup()
        Dim loLookup As New cLookup
        Dim loRow As DataRow
        Dim lsPicked As String = ""

        loLookup.Caption = "Users"
        loLookup.DataSet = moDataSet
        If Not loLookup.ShowLookup() Then
            MsgBox(loLookup.ErrorMsg, MsgBoxStyle.Exclamation)
        ElseIf loLookup.SelectedDataSet IsNot Nothing Then
            For Each loRow In loLookup.SelectedDataSet.Tables(0).Rows
                lsPicked = lsPicked & " " & loRow("UserId")
            Next
            MsgBox("Picked:" & lsPicked)
        End If
    End Sub

    ''' <summary>
    ''' Shows the users read-only, with headings of its own.
    ''' </summary>
    Private Sub ShowView()
        Dim loView As New cView

        loView.Dataset = moDataSet
        loView.Caption = "Users"
        loView.GridColumnName(0) = "User"
        loView.GridColumnName(1) = "Permissions"
        loView.ExcelReportTitle = "Users"
        loView.ShowView()
    End Sub

    ''' <summary>
    ''' Shows the users in a new workbook, column names on top.
    ''' </summary>
    Private Sub ExportToExcel()
        Dim loExcel As New cExcelClass

        If Not loExcel.SendDataToExcel(moDataSet, 1, 1, cExcelClass.EnumExcelExportOptions.ShowOnly, True, True) Then
            MsgBox(loExcel.ErrorMessage, MsgBoxStyle.Exclamation)
        End If
    End Sub

End Module
