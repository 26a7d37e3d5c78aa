#Region "&Imports"

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data
Imports System.Configuration
Imports System.IO

Imports BradeVik.mGlobal

#End Region

''' <summary>
''' Shows a login dialog for an Access or SQL Server database and checks the user id and password
''' against a Users table. Passwords in that table are kept in the encoded form made by
''' EncryptPassword. The class also adds users, deletes them and changes their passwords. The
''' cDatabase behind DataBase must be set up (type, server, database, SQL login) before ShowLogin or
''' any user method, because they all open and close their connections through it. Remembered logins
''' are kept in the appSettings of the running program's configuration file.
''' </summary>
Public Class cLogin

#Region "&Members"

    ''' <summary>
    ''' The current application user id and password, in plain text. ShowLogin fills them from the
    ''' dialog, and a host may set them directly before SavaUser. ValidateUser, SavaUser and
    ''' DeleteUser all act on these two fields.
    ''' </summary>
    Private msUserId As String
    Private msPassword As String
    Private msUserPermissions As String
    Private msErrorMsg As String
    Private msUserTableName As String
    Private msImagePath As String
    Private msCaption As String
    Private msTableName As String

    ''' <summary>
    ''' The one connection object every method here uses. Hosts configure it through the DataBase
    ''' property. ShowLogin then overwrites its server, authentication and login fields from the
    ''' dialog.
    ''' </summary>
    Private moDatabase As New cDatabase
    Private moGlobalGen As New cGlobalGen

    'for sql server authentication
    Private msSqlUserId As String
    ''' <summary>
    ''' The SQL Server login taken from the dialog when SQL authentication is chosen. It is kept so
    ''' that a remembered login can be written to the configuration file after it succeeds.
    ''' </summary>
    Private msSqlPassword As String

    ''' <summary>
    ''' Set from the dialog's check box on each accepted attempt. It decides whether a successful
    ''' login is written to the configuration file.
    ''' </summary>
    Private mbRememberpassword As Boolean
    Private mbShowRememberPassword As Boolean                   'To display or not the remember password option

    ''' <summary>
    ''' These are the appSettings keys of a remembered SQL Server connection. ServerName and
    ''' SQLUserId are also the keys the example host reads when it builds its connection, so a
    ''' remembered login can change what the host reads on its next start.
    ''' </summary>
    Private Const msKeyServerName As String = "ServerName"
    Private Const msKeyWindowsAuth As String = "WinAuth"
    Private Const msKeySqlServerAuth As String = "SqlServerAuth"
    Private Const msKeySQLUserId As String = "SQLUserId"
    Private Const msKeySQLPassword As String = "SQLPassword"

    ''' <summary>
    ''' These keys hold the remembered application login. The password is stored encoded.
    ''' RememberPassword decides whether any of the stored values are read back.
    ''' </summary>
    Private Const msKeyAppUserId As String = "AppUserId"
    Private Const msKeyAppPassword As String = "AppPassword"
    Private Const msKeyRememberPassword As String = "RememberPassword"

    'Common Exception Object 
    Private moException As New cException

#End Region

#Region "&Properties"

    'Needed these properties for Logigng to App
    Public Property UserId() As String
        Get
            UserId = msUserId
        End Get
        Set(ByVal Value As String)
            msUserId = Value
        End Set
    End Property

    Public Property UserPassword() As String
        Get
            UserPassword = msPassword
        End Get
        Set(ByVal Value As String)
            msPassword = Value
        End Set
    End Property

    Public Property UserPermissions() As String
        Get
            UserPermissions = msUserPermissions
        End Get
        Set(ByVal Value As String)
            msUserPermissions = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last text set by ValidateForUser, ValidateUser, ModifyPassword, DeleteUser or
    ''' SavaUser. It can be a success text too, because the same field carries the confirmations
    ''' shown to the user.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Returns the field itself, so settings a host makes through it reach every later query in
    ''' this class.
    ''' </summary>
    Public ReadOnly Property DataBase() As cDatabase
        Get
            DataBase = moDatabase
        End Get
    End Property

    ''' <summary>
    ''' When set to a non-empty path, ShowLogin loads the image from that file into the logo box and
    ''' uses the wider layout. When it is left empty, the logo box is hidden.
    ''' </summary>
    Public WriteOnly Property ImagePath() As String
        Set(ByVal Value As String)
            msImagePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides the dialog title, this text is the title of the message boxes about the
    ''' configuration file.
    ''' </summary>
    Public WriteOnly Property Caption() As String
        Set(ByVal Value As String)
            msCaption = Value
        End Set
    End Property

    Public Property RememberPassword() As Boolean                   'Indicates whether the user has selected the remember password option
        Get
            RememberPassword = mbRememberpassword
        End Get
        Set(ByVal Value As Boolean)
            mbRememberpassword = Value
        End Set
    End Property

    ''' <summary>
    ''' When False, the check box is hidden and no remembered login is read. The dialog's fields are
    ''' also cleared before each showing.
    ''' </summary>
    Public Property ShowRememberPassword() As Boolean                   'Indicates whether the remember password option has to be displayed
        Get
            ShowRememberPassword = mbShowRememberPassword
        End Get
        Set(ByVal Value As Boolean)
            mbShowRememberPassword = Value
        End Set
    End Property

#End Region

#Region "&Methods"

    ''' <summary>
    ''' Shows the dialog until a login succeeds or the user cancels, and returns True only after
    ''' LoginInToSystem accepts the entered user. The layout is set once per call, by database type
    ''' and by whether ImagePath is set. Each pass of the loop then refills or clears the fields,
    ''' shows the dialog modally, copies the server and authentication choices into DataBase and
    ''' tries the login.
    ''' </summary>
    Public Function ShowLogin() As Boolean
        Dim objLogin As frmLogin = Nothing
        Dim bShowLogin As Boolean
        Dim bLogin As Boolean
        Dim iCount As Integer
        Dim sngHeight As Single
        Dim conMgr As System.Configuration.Configuration

        Dim bExists As Boolean
        Dim bValue As Boolean
        Dim sConfigFile As String
        Dim oImage As System.Drawing.Image = Nothing
        Dim sValue As String
        Dim sAppPassword As String
        Dim sSqlPassword As String
        Dim sEncAppPassword As String
        Dim sEncSqlPassword As String
        Dim sSqlLoginPassword As String
        Dim sMsg As String

        Try
            objLogin = New frmLogin
            bShowLogin = True
            bLogin = False
            iCount = 0
            With objLogin
                .Text = msCaption
                ' The Access layout has no server frame, so the tab order starts at the user id
                ' box.
                If DataBase.DatabaseType = mCommonGlobals.DataSourceType.Access Then
                    .fraSqlServer.Visible = False
                    .txtUserId.Select()
                    .txtUserId.TabIndex = 1
                    .txtPassword.TabIndex = 2
                    .chkRemPassword.TabIndex = 3
                    .cmdAccept.TabIndex = 4
                    .cmdCancel.TabIndex = 5
                    If msImagePath <> "" Then
                        oImage = System.Drawing.Image.FromFile(msImagePath)
                        sngHeight = .LogoPictureBox.Height
                        ' For a positive logo box height, the box is halved. The form is then
                        ' widened to 477 by 230, with the password frame and buttons placed to the
                        ' right of the logo.
                        If sngHeight / 2.5 > 0 Then
                            .LogoPictureBox.Height = CInt(sngHeight / 2)
                        End If
                        .LogoPictureBox.Image = oImage
                        .Width = 477
                        .Height = 230
                        .fraSystemPassword.Location = New System.Drawing.Point(185, 12)
                        .cmdAccept.Location = New System.Drawing.Point(273, 144)
                        .cmdCancel.Location = New System.Drawing.Point(373, 144)
                        If mbShowRememberPassword Then
                            .chkRemPassword.Location = New System.Drawing.Point(110, 144)
                        Else
                            .chkRemPassword.Visible = False
                        End If
                    Else
                        .LogoPictureBox.Hide()
                        .Width = 308
                        .Height = 199
                        .fraSystemPassword.Location = New System.Drawing.Point(12, 7)
                        .cmdAccept.Location = New System.Drawing.Point(110, 142)
                        .cmdCancel.Location = New System.Drawing.Point(200, 142)
                        If mbShowRememberPassword Then
                            .chkRemPassword.Location = New System.Drawing.Point(11, 142)
                        Else
                            .chkRemPassword.Visible = False
                        End If
                    End If
                ElseIf DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                    ' The SQL Server layout shows the server frame. Its tab order runs through
                    ' server, authentication choice and SQL login, then the application login and
                    ' the buttons, numbered 1 to 10.
                    moDatabase.DatabaseName = DataBase.DatabaseName
                    .fraSqlServer.Visible = True
                    .txtServerName.TabIndex = 1
                    .optWindowsAuth.TabIndex = 2
                    .optSqlAuth.TabIndex = 3
                    .txtSqlUser.TabIndex = 4
                    .txtSqlPassword.TabIndex = 5
                    .txtUserId.TabIndex = 6
                    .txtPassword.TabIndex = 7
                    .chkRemPassword.TabIndex = 8
                    .cmdAccept.TabIndex = 9
                    .cmdCancel.TabIndex = 10
                    If msImagePath <> "" Then
                        oImage = System.Drawing.Image.FromFile(msImagePath)
                        .LogoPictureBox.Image = oImage
                        .Width = 479
                        .Height = 453
                        .fraSqlServer.Location = New System.Drawing.Point(186, 7)
                        .fraSystemPassword.Location = New System.Drawing.Point(184, 222)
                        If mbShowRememberPassword Then
                            .chkRemPassword.Location = New System.Drawing.Point(188, 361)
                        Else
                            .chkRemPassword.Visible = False
                        End If
                        .cmdAccept.Location = New System.Drawing.Point(271, 388)
                        .cmdCancel.Location = New System.Drawing.Point(375, 388)
                    Else
                        .LogoPictureBox.Hide()
                        .Width = 304
                        .Height = 453
                        .fraSqlServer.Location = New System.Drawing.Point(10, 7)
                        .fraSystemPassword.Location = New System.Drawing.Point(7, 222)
                        .cmdAccept.Location = New System.Drawing.Point(92, 388)
                        .cmdCancel.Location = New System.Drawing.Point(196, 388)
                        If mbShowRememberPassword Then
                            .chkRemPassword.Location = New System.Drawing.Point(12, 362)
                        Else
                            .chkRemPassword.Visible = False
                        End If
                    End If
                End If

                Do While bShowLogin
                    If mbShowRememberPassword Then
                        ' The configuration file is checked on every pass. If it is read-only,
                        ' messages 116 and 117 are shown and nothing is prefilled. If it is
                        ' missing, the check passes silently and nothing is prefilled.
                        conMgr = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
                        If Not conMgr Is Nothing Then
                            sConfigFile = conMgr.FilePath
                            If File.Exists(sConfigFile) Then
                                If (File.GetAttributes(sConfigFile) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                                    sMsg = GetLangString(116) & " " & sConfigFile & " " & GetLangString(117)
                                    MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                                    bExists = False
                                Else
                                    bExists = True
                                End If
                            Else
                                bExists = False
                            End If
                            If bExists Then
                                sValue = ""
                                ' Only when the RememberPassword setting reads True are the stored
                                ' server, authentication, SQL login and application login put into
                                ' the dialog. The two stored passwords are decoded with
                                ' DecryptPassword before they are shown.
                                ReadFromConfigBoolean(msKeyRememberPassword, bValue)
                                If bValue Then
                                    .chkRemPassword.Checked = True
                                    sValue = ""
                                    If DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                                        ReadFromConfig(msKeyServerName, sValue)
                                        If sValue <> "" Then
                                            .txtServerName.Text = sValue
                                        End If
                                        sValue = ""
                                        ' With no WinAuth key, bValue stays False and SQL
                                        ' authentication is selected with the stored SQL login.
                                        bValue = False
                                        ReadFromConfigBoolean(msKeyWindowsAuth, bValue)
                                        If bValue Then
                                            .optWindowsAuth.Checked = True
                                        Else
                                            .optSqlAuth.Checked = True
                                            sValue = ""
                                            ReadFromConfig(msKeySQLUserId, sValue)
                                            .txtSqlUser.Text = sValue
                                            sValue = ""
                                            ReadFromConfig(msKeySQLPassword, sValue)
                                            sSqlPassword = sValue
                                            DecryptPassword(sSqlPassword)
                                            .txtSqlPassword.Text = sSqlPassword
                                            sSqlPassword = ""
                                        End If
                                    End If
                                    sValue = ""
                                    ReadFromConfig(msKeyAppUserId, sValue)
                                    .txtUserId.Text = sValue
                                    ' The form's own UserId and Password are set along with the
                                    ' text boxes, because the code after ShowDialog reads the
                                    ' login from those properties.
                                    .UserId = sValue
                                    sValue = ""
                                    ReadFromConfig(msKeyAppPassword, sValue)
                                    sAppPassword = sValue
                                    DecryptPassword(sAppPassword)
                                    .txtPassword.Text = sAppPassword
                                    .Password = sAppPassword
                                    sValue = ""
                                    sAppPassword = ""
                                End If
                            End If
                        End If
                    Else
                        .RememberPassword = False
                    End If

                    ' Unless the form's RememberPassword is set, every field is emptied before
                    ' showing. A retry after a failed login therefore starts from blank fields, as
                    ' does any login with the option hidden.
                    If .RememberPassword Then
                    Else
                        .txtServerName.Text = ""
                        .optSqlAuth.Checked = False
                        .optWindowsAuth.Checked = False
                        .txtSqlUser.Text = ""
                        .txtSqlPassword.Text = ""
                        .txtUserId.Text = ""
                        .txtPassword.Text = ""
                        .chkRemPassword.Checked = False
                        .RememberPassword = False
                    End If

                    .ShowDialog()

                    ' The server text replaces whatever DatabaseServer the host set earlier, and
                    ' this runs before the Cancel check. With Windows authentication a trusted
                    ' connection is used. Otherwise the SQL login is used, and an empty SQL user
                    ' box keeps the SQLLoginId the host set.
                    If DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                        moDatabase.DatabaseServer = .txtServerName.Text
                        If .optWindowsAuth.Checked Then
                            moDatabase.TrustedConnection = True
                        Else
                            moDatabase.TrustedConnection = False
                            If .txtSqlUser.Text <> "" Then
                                moDatabase.SQLLoginId = .txtSqlUser.Text
                            End If
                            sSqlLoginPassword = .txtSqlPassword.Text
                            moDatabase.SQLPassword = sSqlLoginPassword
                            msSqlUserId = .txtSqlUser.Text
                            msSqlPassword = sSqlLoginPassword
                        End If
                    End If

                    ' An accepted dialog with an empty user id neither tries a login nor leaves
                    ' the loop, so the dialog comes back.
                    If Not .CancelSelected Then
                        If .UserId <> "" Then
                            msUserId = .UserId
                            msPassword = .Password
                            moDatabase.LoginId = msUserId
                            moDatabase.Password = msPassword
                            If .chkRemPassword.Checked Then
                                mbRememberpassword = True
                            Else
                                mbRememberpassword = False
                            End If
                            ' The id and password were just copied to DataBase as well, so the
                            ' validation queries and any later host queries run under this login.
                            bLogin = LoginInToSystem()
                            If bLogin Then
                                ' After a remembered success, the server, the authentication
                                ' choice, the SQL login and the application login are written,
                                ' each password first encoded by EncryptPassword. For example, an
                                ' application password ab is stored as 1176#1067.
                                If mbRememberpassword Then
                                    If DataBase.DatabaseType = mCommonGlobals.DataSourceType.SQLServer Then
                                        WriteSettingToConfig(msKeyServerName, .txtServerName.Text)
                                        If .optWindowsAuth.Checked Then
                                            WriteSettingToConfig(msKeyWindowsAuth, CStr(True))
                                        Else
                                            WriteSettingToConfig(msKeyWindowsAuth, CStr(False))
                                            WriteSettingToConfig(msKeySqlServerAuth, CStr(True))
                                            WriteSettingToConfig(msKeySQLUserId, msSqlUserId)
                                            sEncSqlPassword = msSqlPassword
                                            EncryptPassword(sEncSqlPassword)
                                            WriteSettingToConfig(msKeySQLPassword, sEncSqlPassword)
                                        End If
                                    End If
                                    WriteSettingToConfig(msKeyAppUserId, msUserId)
                                    sEncAppPassword = msPassword
                                    EncryptPassword(sEncAppPassword)
                                    WriteSettingToConfig(msKeyAppPassword, sEncAppPassword)
                                    WriteSettingToConfig(msKeyRememberPassword, CStr(mbRememberpassword))
                                ElseIf mbShowRememberPassword Then
                                    WriteSettingToConfig(msKeyRememberPassword, CStr(mbRememberpassword))
                                End If
                                bShowLogin = False
                                objLogin.Close()
                            Else
                                ' msErrorMsg holds the invalid user or invalid password text set
                                ' during validation. The loop shows the dialog again.
                                DisplayErrMsg(msErrorMsg)
                                bShowLogin = True
                            End If
                        End If
                    Else
                        ' Cancel leaves the loop with bLogin still False, so ShowLogin returns
                        ' False.
                        bShowLogin = False
                        .CancelSelected = True
                    End If
                Loop
            End With
        Catch ex As Exception
            ' Any exception ends the loop. The message is shown through the shared cException.
            bShowLogin = False
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            If Not objLogin Is Nothing Then objLogin.Dispose()
            If Not oImage Is Nothing Then oImage.Dispose()
            objLogin = Nothing
            ' Setting the result in Finally makes every path, including the Catch, return bLogin
            ' after the form and logo image are disposed.
            ShowLogin = bLogin
        End Try

    End Function

    ''' <summary>
    ''' Checks msUserId and msPassword through ValidateUser. An empty user id returns False without
    ''' touching the database. After an exception the function ends without a Return, so it gives
    ''' the Boolean default, False.
    ''' </summary>
    Public Function LoginInToSystem() As Boolean
        Dim bLogin As Boolean = False

        Try
            If msUserId <> "" Then
                bLogin = ValidateUser()
            End If
            Return bLogin
        Catch e As Exception
            bLogin = False
            moException.ShowMessage = True
            moException.HandleException(e)
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored encoded password for sUserId, decodes it, and writes sNewPassword only when
    ''' the decoded text equals sOldPassword.
    ''' </summary>
    Public Function ModifyPassword(ByVal sUserId As String, ByVal sOldPassword As String, ByVal sNewPassword As String) As Boolean
        Dim bReturn As Boolean
        Try
            bReturn = False
            Dim sPass As String = GetExistingPassword(sUserId)
            DecryptPassword(sPass)
            ' The comparison is binary, so case must match exactly. A wrong old password returns
            ' False with no message and leaves msErrorMsg unchanged.
            If StrComp(sPass, sOldPassword, CompareMethod.Binary) = 0 Then
                If UpdateUserIdWithNewPassword(sUserId, sNewPassword) Then
                    bReturn = True
                    msErrorMsg = GetLangString(65)
                    DisplayErrMsg(msErrorMsg)
                End If
            End If
            Return bReturn
        Catch ex As Exception
            bReturn = False
            ModifyPassword = bReturn
            moException.ShowMessage = True
            msErrorMsg = ex.Message
            DisplayErrMsg(msErrorMsg)
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' ValidateForUser first makes sure the user id exists, on a connection of its own. The Users
    ''' table is then queried for that id. Returns True only for a matching row; otherwise
    ''' msErrorMsg holds the text for an invalid user or password.
    ''' </summary>
    Private Function ValidateUser() As Boolean
        Dim bValid As Boolean
        Dim moDs As DataSet
        Dim bDbConn As Boolean
        Try
            bValid = False
            bDbConn = False
            If ValidateForUser() Then

                Dim sEncrypt As String
                Dim sSqlQuery As String
                Dim iCount As Integer

                ' With a password, the match is made inside the query on the encoded form, which
                ' is the same string SavaUser stored. For example, ab becomes 1176#1067. Quotes in
                ' the user id are doubled so the id stays one string literal.
                If msPassword <> "" Then
                    sEncrypt = msPassword
                    EncryptPassword(sEncrypt)

                    sSqlQuery = "SELECT UserId FROM Users WHERE UserId='" & Replace(msUserId, "'", "''") & "' AND Password='" & sEncrypt & "'"

                Else
                    ' With an empty password, the stored id and password are fetched and compared
                    ' here instead. Only a user whose stored password is also empty passes, which
                    ' matches SavaUser, since EncryptPassword leaves an empty password unchanged.
                    sSqlQuery = "SELECT UserId,Password FROM Users WHERE UserId='" & Replace(msUserId, "'", "''") & "'"
                End If

                iCount = 0
                If SetConnection() Then
                    bDbConn = True
                    moDs = New DataSet
                    ' The DataSet table is named by msTableName, so the lookup on the next line
                    ' finds it.
                    moDs = moDatabase.GetDataSet(sSqlQuery, msTableName)
                    iCount = moDs.Tables(msTableName).Rows.Count

                Else
                    msErrorMsg = moDatabase.ErrorMsg
                End If

                If msPassword <> "" Then
                    If iCount > 0 Then
                        bValid = True
                    Else
                        bValid = False
                        msErrorMsg = Space(10) & GetLangString("Invalid Password.")
                    End If
                Else
                    If msPassword = "" Then
                        Dim sStoredUserId As String = msUserId
                        Dim sPass As String = msPassword
                        moGlobalGen.DataSet_GetFieldValue(sStoredUserId, moDs, 0, 0)
                        moGlobalGen.DataSet_GetFieldValue(sPass, moDs, 0, 1)
                        If (msUserId = sStoredUserId) And (msPassword = sPass) Then
                            bValid = True
                        Else
                            msErrorMsg = Space(10) & GetLangString("Invalid Password.")
                            bValid = False
                        End If
                    End If

                End If
                ' The connection opened by SetConnection is closed here, on the normal path. The
                ' Catch below closes it when an exception occurs.
                If (bDbConn = True) Then
                    moDatabase.CloseConnection()
                    bDbConn = False
                End If
                Return bValid
            Else
                Return bValid
            End If
        Catch ex As Exception
            If (bDbConn = True) Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If
            bValid = False
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ValidateUser = bValid
        End Try
    End Function

    ''' <summary>
    ''' Replaces sPassword with its characters taken from last to first. Each character becomes its
    ''' character code times ten plus its 1-based position, and the numbers are joined by #. For
    ''' example, ab: b at position 2 gives 98 times 12, 1176, then a at position 1 gives 97 times
    ''' 11, 1067, so the result is 1176#1067. A blank or whitespace-only password is left as it is.
    ''' </summary>
    Public Sub EncryptPassword(ByRef sPassword As String)
        Try

            Dim iIndex As Integer
            Dim iCount As Integer
            Dim sEncrypt As String

            sEncrypt = ""
            If Trim(sPassword) <> "" Then

                iIndex = Len(sPassword)

                For iCount = 1 To Len(sPassword)

                    ' Concatenating the product turns the number into its decimal text.
                    sEncrypt = sEncrypt & Asc(Mid(sPassword, iIndex, 1)) * (10 + iIndex)

                    If iCount < Len(sPassword) Then
                        sEncrypt = sEncrypt & "#"
                    End If
                    iIndex = iIndex - 1
                Next

                sPassword = sEncrypt
            End If
            Exit Sub
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses EncryptPassword by taking the #-separated numbers from the right. The n-th number
    ''' taken is divided by ten plus n, and the resulting character is appended, so the text comes
    ''' back in its first order. For example, with 1176#1067: 1067 divided by 11 gives 97, a; then
    ''' 1176 divided by 12 gives 98, b; the result is ab.
    ''' </summary>
    Public Sub DecryptPassword(ByRef sPassword As String)
        Try

            Dim iIndex As Integer
            Dim iCount As Integer
            Dim iOffset As Integer
            Dim sDecrypt As String
            Dim sTempPassword As String
            If Trim(sPassword) <> "" Then

                iIndex = Len(sPassword)
                iCount = 1
                sTempPassword = sPassword
                sDecrypt = ""

                For iOffset = 1 To Len(sTempPassword)

                    iIndex = Len(sTempPassword)
                    If iIndex <= 0 Then Exit For
                    ' InStrRev finds the last # in what remains. The number after it is decoded,
                    ' and the text before it becomes the new remainder.
                    Dim iPos As Integer = InStrRev(sTempPassword, "#", iIndex, CompareMethod.Text)
                    If iPos > 0 Then
                        sDecrypt = sDecrypt & Chr(Mid(sTempPassword, (iPos + 1)) / (10 + iCount))
                        iCount = iCount + 1
                        sTempPassword = Left(sPassword, iPos - 1)
                    Else
                        ' With no # left, the remainder is the first number. Emptying it makes the
                        ' next pass exit the loop.
                        sDecrypt = sDecrypt & Chr(sTempPassword / (10 + iCount))
                        sTempPassword = ""
                    End If
                Next
                sPassword = sDecrypt
            End If
            Exit Sub

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks with message 66 whether to delete msUserId. Once the user confirms, the user held in
    ''' msUserId and msPassword must still pass ValidateUser before the row is deleted.
    ''' </summary>
    Public Function DeleteUser() As Boolean
        Dim bDbConn As Boolean
        Dim bDelete As Boolean
        Dim sSqlQuery As String

        Try
            bDbConn = False
            bDelete = False
            msErrorMsg = GetLangString(66) & " " & msUserId

            If MsgBox(msErrorMsg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                If ValidateUser() Then
                    If SetConnection() Then
                        bDbConn = True
                        sSqlQuery = "DELETE FROM [USERS] WHERE [UserId]='" & Replace(msUserId, "'", "''") & "'"
                        moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
                        ' The result becomes True once the delete has been sent, whatever
                        ' ExecuteQuery returns. Messages 67 and 68 confirm it to the user.
                        bDelete = True
                        msErrorMsg = GetLangString(67) & " " & msUserId & " " & GetLangString(68)
                        DisplayErrMsg(msErrorMsg)
                    End If
                End If
                If bDbConn Then
                    moDatabase.CloseConnection()
                    bDbConn = False
                End If
            End If
        Catch ex As Exception
            If bDbConn Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If
            bDelete = False
            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try
        Return bDelete
    End Function

    ''' <summary>
    ''' Opens moDatabase and returns whether that worked. A new cDatabase is made only when the
    ''' field is Nothing.
    ''' </summary>
    Private Function SetConnection() As Boolean
        Dim bReturn As Boolean
        Try
            bReturn = False
            If (moDatabase Is Nothing) Then
                moDatabase = New cDatabase
            End If
            If (moDatabase.OpenConnection()) Then
                bReturn = True
            Else
                bReturn = False
            End If
        Catch e As Exception
            If bReturn Then
                moDatabase.CloseConnection()
            End If
            bReturn = False
            moException.ShowMessage = True
            moException.HandleException(e)

        Finally
            SetConnection = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Inserts msUserId, the encoded msPassword and msUserPermissions as one new row. The VALUES
    ''' list names no columns, so it relies on the Users table having exactly these three columns in
    ''' this order. An empty user id does nothing and returns False. The example host calls this on
    ''' its first run, after setting UserId, UserPassword and UserPermissions.
    ''' </summary>
    Public Function SavaUser() As Boolean
        Dim bDbConn As Boolean
        Dim bSave As Boolean
        Dim sSqlQuery As String
        Dim sEncPassword As String

        Try
            sEncPassword = msPassword
            EncryptPassword(sEncPassword)

            bSave = False
            bDbConn = False

            If msUserId <> "" Then
                sSqlQuery = "INSERT INTO [Users] VALUES('" & Replace(msUserId, "'", "''") & "','" & sEncPassword & "','" & Replace(msUserPermissions, "'", "''") & "')"
                If SetConnection() Then
                    bDbConn = True
                    ' Success is taken as ExecuteQuery returning something other than Nothing.
                    ' Message 69 is then stored and shown.
                    If Not moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery) Is Nothing Then
                        bSave = True
                        msErrorMsg = GetLangString(69)
                        DisplayErrMsg(msErrorMsg)
                    End If
                End If
            End If
            If bDbConn Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If
        Catch ex As Exception
            If bDbConn Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If
            bSave = False
            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try
        Return bSave
    End Function

    ''' <summary>
    ''' Returns the stored, still encoded password for sUserId, or an empty string when no
    ''' connection could be opened. ModifyPassword decodes it before comparing.
    ''' </summary>
    Public Function GetExistingPassword(ByVal sUserId As String) As String
        Dim bDbConn As Boolean
        Try
            bDbConn = False
            Dim sPassword As String = ""

            Dim sSqlQuery As String
            sSqlQuery = "SELECT Password FROM Users WHERE UserId='" & Replace(sUserId, "'", "''") & "'"

            If SetConnection() Then
                bDbConn = True
                Dim ds As New DataSet
                ds = moDatabase.GetDataSet(sSqlQuery, msTableName)
                moGlobalGen.DataSet_GetFieldValue(sPassword, ds, 0, 0)
            End If

            If (bDbConn = True) Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If

            Return sPassword

        Catch ex As Exception
            If (bDbConn = True) Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If
            Dim sPassword As String = ""
            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try
    End Function

    ''' <summary>
    ''' sNewPassword is passed ByVal, so encoding it here does not change the caller's string. The
    ''' result is True only when ExecuteQuery returns more than zero, so an unknown user id gives
    ''' False.
    ''' </summary>
    Private Function UpdateUserIdWithNewPassword(ByVal sUserId As String, ByVal sNewPassword As String) As Boolean
        Dim bDbConn As Boolean
        Dim bReturn As Boolean
        Dim sSqlQuery As String

        Try
            bReturn = False
            bDbConn = False

            EncryptPassword(sNewPassword)
            sSqlQuery = "UPDATE [Users] SET [Password]='" & sNewPassword & "' WHERE [UserId]='" & Replace(sUserId, "'", "''") & "'"

            If SetConnection() Then
                bDbConn = True
                If moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery) > 0 Then
                    bReturn = True
                End If
            End If

            If bDbConn Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If

            Return bReturn

        Catch ex As Exception
            If (bDbConn = True) Then
                moDatabase.CloseConnection()
                bDbConn = False
            End If
            bReturn = False
            UpdateUserIdWithNewPassword = bReturn
            moException.ShowMessage = True
            moException.HandleException(ex)

        End Try
    End Function

    'To write or update the config file
    Private Function WriteSettingToConfig(ByVal sKey As String, ByVal sValue As String) As Boolean
        Dim bReturn As Boolean
        Dim conMgr As System.Configuration.Configuration = Nothing
        Dim sConfigFile As String = ""
        Dim sMsg As String = ""
        Dim objException As New cException

        Try
            bReturn = False
            conMgr = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            If Not conMgr Is Nothing Then
                sConfigFile = conMgr.FilePath
                bReturn = False

                ' A read-only file shows messages 116 and 117 and leaves with False before
                ' anything changes. When the file does not exist yet, the setting is still added
                ' and saved.
                If File.Exists(sConfigFile) = True Then
                    If (File.GetAttributes(sConfigFile) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        sMsg = GetLangString(116) & " " & sConfigFile & " " & GetLangString(117)
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                        bReturn = False
                        Exit Try
                    Else
                        bReturn = True
                    End If
                End If

                ' The key is removed before Add so the setting ends up holding only the new value.
                ' Each call opens and saves the file on its own.
                conMgr.AppSettings.Settings.Remove(sKey)
                conMgr.AppSettings.Settings.Add(sKey, sValue)
                conMgr.Save()

            Else
                ' When no configuration could be opened, message 118 is shown and nothing is
                ' written.
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If
        Catch ex As System.Exception
            bReturn = False
            objException.WriteToLog = True
            objException.ShowMessage = True
            objException.HandleException(ex)
        Finally
            conMgr = Nothing
            objException = Nothing
            WriteSettingToConfig = bReturn
        End Try
    End Function

    'Read from the config file
    Private Sub ReadFromConfig(ByVal sKey As String, ByRef sValue As String)
        Dim conMgr As System.Configuration.Configuration = Nothing
        Dim sKeys() As String
        Dim sMsg As String = ""
        Dim objException As New cException

        Try
            objException.WriteToLog = True
            objException.ShowMessage = True

            ' sValue is emptied first, so a missing key, an empty appSettings section or an
            ' exception all give an empty string.
            sValue = ""
            conMgr = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            If Not conMgr Is Nothing Then
                sKeys = conMgr.AppSettings.Settings.AllKeys
                If sKeys.Length > 0 Then

                    ' The keys are sorted because BinarySearch needs a sorted array. Both calls
                    ' use the default string comparer, so the search agrees with the sort.
                    Array.Sort(sKeys)
                    If Array.BinarySearch(sKeys, sKey) >= 0 Then
                        ' Appending an empty string turns a Nothing value into an empty string.
                        sValue = conMgr.AppSettings.Settings(sKey).Value & ""
                    End If
                End If
            Else
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If

        Catch ex As System.Exception
        Finally
            conMgr = Nothing
            objException = Nothing
        End Try
    End Sub

    'Read from the config file
    Private Sub ReadFromConfigBoolean(ByVal sKey As String, ByRef bValue As Boolean)
        Dim conMgr As System.Configuration.Configuration = Nothing
        Dim sKeys() As String
        Dim sMsg As String = ""
        Dim objException As New cException

        Try

            objException.WriteToLog = True
            objException.ShowMessage = True

            conMgr = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            If Not conMgr Is Nothing Then
                sKeys = conMgr.AppSettings.Settings.AllKeys
                If sKeys.Length > 0 Then

                    Array.Sort(sKeys)
                    If Array.BinarySearch(sKeys, sKey) >= 0 Then
                        ' The stored text is converted to Boolean by Visual Basic's rules, so the
                        ' True or False written by CStr reads back. A missing key leaves bValue as
                        ' the caller set it, which is why ShowLogin resets it before reading
                        ' WinAuth. Unlike ReadFromConfig, a failure here is handed to cException.
                        bValue = conMgr.AppSettings.Settings(sKey).Value & ""
                    End If
                End If
            Else
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If
        Catch ex As System.Exception
            objException.HandleException(ex)
        Finally
            conMgr = Nothing
            objException = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Every message from this class goes through this plain MsgBox, successes included.
    ''' </summary>
    Private Sub DisplayErrMsg(ByVal sMsg As String)
        MsgBox(sMsg)
    End Sub

    ''' <summary>
    ''' Counts the Users rows for msUserId on a connection it opens and closes itself. When that
    ''' connection cannot be opened, the count stays zero and the user is reported as invalid.
    ''' msErrorMsg is cleared first, so a True result leaves no stale text behind.
    ''' </summary>
    Private Function ValidateForUser() As Boolean
        Dim bReturn As Boolean
        Dim iRowCount As Integer
        Try
            msErrorMsg = ""
            bReturn = False
            Dim sSql As String = " SELECT COUNT(UserID) FROM Users WHERE UserID = " & moGlobalGen.QuotedString(msUserId, False)

            If (moDatabase.OpenConnection()) Then
                iRowCount = moDatabase.ExecuteQuery(mCommonGlobals.CommandType.ExecuteScalar, sSql)
                moDatabase.CloseConnection()
            End If

            If iRowCount > 0 Then
                bReturn = True
            Else
                msErrorMsg = Space(5) & GetLangString("Invalid User Name.")
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ValidateForUser = bReturn
        End Try
    End Function

    'Constructor
    Public Sub New()
        MyBase.New()
        ' Names the DataSet table that ValidateUser and GetExistingPassword fill and then look up.
        msTableName = "Users"
    End Sub

#End Region

End Class
