Imports System.Configuration

''' <summary>
''' cLogin with its users in a SQL Server catalogue (the stand-in), made from BradeVik's Users.sql.
''' </summary>
<Collection("SqlServer")>
Public Class LoginTests
    ''' <summary>
    ''' "secret" as EncryptPassword writes it.
    ''' </summary>
    Private Const msSecretEncoded As String = "1856#1515#1596#1287#1212#1265"

    ''' <summary>
    ''' The SqlServer collection fixture supplies the server name, runs SQL in a named catalogue and
    ''' runs a test body through OnTestThread.
    ''' </summary>
    Private moServer As DatabaseServerFixture

    ''' <summary>
    ''' xUnit passes in the fixture of the collection named on the class.
    ''' </summary>
    Public Sub New(ByVal oServer As DatabaseServerFixture)
        moServer = oServer
    End Sub

    ''' <summary>
    ''' A new catalogue with the Users table holding user admin (password secret), and a cLogin
    ''' whose database points at it.
    ''' </summary>
    Private Function NewLogin(ByVal sCatalog As String) As BradeVik.cLogin
        Dim oLogin As New BradeVik.cLogin

        ' Users.sql, copied beside the test assembly, creates the Users table; each test passes
        ' its own catalogue name, so no test sees another's users.
        moServer.Run(sCatalog, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Users.sql")))
        ' The password goes in already encoded, as EncryptPassword writes it, because the stored
        ' text is what the login checks compare against.
        moServer.Run(sCatalog, "INSERT INTO [Users] VALUES (@p0, @p1, @p2)", "admin", msSecretEncoded, "ALL")
        ' cLogin is pointed at that catalogue with SQL authentication, so the checks query the
        ' table made above.
        With oLogin.DataBase
            .DatabaseType = BradeVik.DataSourceType.SQLServer
            .DatabaseServer = moServer.Server
            .DatabaseName = sCatalog
            .SQLLoginId = "sa"
            .SQLPassword = "sa"
            .LoginId = "admin"
        End With
        Return oLogin
    End Function

    ''' <summary>
    ''' Fills in frmLogin's SQL Server layout and presses Accept.
    ''' </summary>
    Private Sub AcceptLogin(ByVal oForm As Form, ByVal sPassword As String, ByVal bRemember As Boolean)
        ' Ctl looks up frmLogin's controls by name, so renaming any of them in the form breaks
        ' these tests.
        Ctl(Of TextBox)(oForm, "txtServerName").Text = moServer.Server
        ' SQL authentication must be chosen, or the SQL user and password boxes would not be used.
        Ctl(Of RadioButton)(oForm, "optSqlAuth").Checked = True
        Ctl(Of TextBox)(oForm, "txtSqlUser").Text = "sa"
        Ctl(Of TextBox)(oForm, "txtSqlPassword").Text = "sa"
        Ctl(Of TextBox)(oForm, "txtUserId").Text = "admin"
        Ctl(Of TextBox)(oForm, "txtPassword").Text = sPassword
        ' Ticking this box makes a successful login write its settings to the configuration file,
        ' as the next test checks.
        Ctl(Of CheckBox)(oForm, "chkRemPassword").Checked = bRemember
        Ctl(Of Button)(oForm, "cmdAccept").PerformClick()
    End Sub

    <Fact>
    Public Sub ShowLoginRefusesWrongPasswordAndAsksAgain()
        moServer.OnTestThread(
            Sub()
                Dim oLogin As BradeVik.cLogin = NewLogin("ShowLogin")
                Dim iShown As Integer = 0
                Dim iMessages As Integer = 0
                Dim bSqlLayout As Boolean = False

                ' only what the dialog gets can reach the server
                oLogin.DataBase.DatabaseServer = ""
                ' With the server and SQL login cleared, the connection can work only if the
                ' values typed into the dialog are used.
                oLogin.DataBase.SQLLoginId = ""
                ' WithDialogs calls the handler for every form shown during ShowLogin: frmLogin is
                ' filled in and accepted, and any other form, the refusal message, is counted and
                ' closed with OK.
                Assert.True(WithDialogs(Sub(oForm)
                                            If oForm.Name = "frmLogin" Then
                                                iShown += 1
                                                ' A visible fraSqlServer shows the dialog chose its
                                                ' SQL Server layout from the DatabaseType set in
                                                ' NewLogin.
                                                bSqlLayout = Ctl(Of GroupBox)(oForm, "fraSqlServer").Visible
                                                ' A wrong password first and the right one next, so
                                                ' exactly two showings with one message between them
                                                ' are expected.
                                                AcceptLogin(oForm, If(iShown = 1, "wrong", "secret"), False)
                                            Else
                                                iMessages += 1
                                                oForm.DialogResult = DialogResult.OK
                                            End If
                                        End Sub, Function() oLogin.ShowLogin()))
                Assert.Equal(2, iShown)
                Assert.Equal(1, iMessages)
                Assert.True(bSqlLayout)
                Assert.Equal("admin", oLogin.UserId)
                ' The server typed into the dialog is written back into the DataBase settings.
                Assert.Equal(moServer.Server, oLogin.DataBase.DatabaseServer)
                ' The successful login leaves its connection open, so it is closed here.
                oLogin.DataBase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowLoginRemembersPasswordInConfigurationFile()
        moServer.OnTestThread(
            Sub()
                ' Remembering the password writes to the configuration file, so its text is kept
                ' here and written back in Finally.
                Dim sConfigFile As String = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath
                Dim sKept As String = File.ReadAllText(sConfigFile)
                Try
                    Dim oLogin As BradeVik.cLogin = NewLogin("RememberPassword")
                    Dim iShown As Integer = 0
                    Dim sRetried As String = Nothing
                    oLogin.ShowRememberPassword = True
                    ' first the box is ticked, unticked again and a wrong password accepted: the
                    ' declined password is not kept for the next try
                    Assert.True(WithDialogs(Sub(oForm)
                                                If oForm.Name <> "frmLogin" Then
                                                    oForm.DialogResult = DialogResult.OK
                                                    Return
                                                End If
                                                iShown += 1
                                                ' On the first showing the box is ticked, then
                                                ' AcceptLogin unticks it and sends the wrong
                                                ' password; on the second, the password box is read
                                                ' before anything is typed into it.
                                                If iShown = 1 Then Ctl(Of CheckBox)(oForm, "chkRemPassword").Checked = True Else sRetried = Ctl(Of TextBox)(oForm, "txtPassword").Text
                                                AcceptLogin(oForm, If(iShown = 1, "wrong", "secret"), iShown > 1)
                                            End Sub, Function() oLogin.ShowLogin()))
                    ' Empty means the declined password was not carried over into the retry.
                    Assert.Equal("", sRetried)
                    oLogin.DataBase.CloseConnection()

                    ' The configuration is opened anew to read what ShowLogin saved.
                    Dim oSettings As KeyValueConfigurationCollection = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
                    Assert.Equal(moServer.Server, oSettings("ServerName").Value)
                    Assert.Equal("admin", oSettings("AppUserId").Value)
                    ' The password is saved in its encoded form, the same text as in the Users
                    ' table.
                    Assert.Equal(msSecretEncoded, oSettings("AppPassword").Value)
                    Assert.Equal("True", oSettings("RememberPassword").Value)

                    ' the next login dialog comes filled in from the configuration file
                    Dim oNext As New BradeVik.cLogin
                    Dim sShown As String = ""
                    ' Only the database type and catalogue are set, so every value the dialog
                    ' shows must come from the configuration file.
                    oNext.DataBase.DatabaseType = BradeVik.DataSourceType.SQLServer
                    oNext.DataBase.DatabaseName = "RememberPassword"
                    oNext.ShowRememberPassword = True
                    Assert.True(WithDialogs(Sub(oForm)
                                                ' Every box's text is joined with "|" so the whole
                                                ' prefill can be checked in one comparison.
                                                For Each sName As String In {"txtServerName", "txtSqlUser", "txtSqlPassword", "txtUserId", "txtPassword"}
                                                    sShown &= Ctl(Of TextBox)(oForm, sName).Text & "|"
                                                Next
                                                Ctl(Of Button)(oForm, "cmdAccept").PerformClick()
                                            End Sub, Function() oNext.ShowLogin()))
                    ' The saved password comes back decoded as secret.
                    Assert.Equal(moServer.Server & "|sa|sa|admin|secret|", sShown)
                    oNext.DataBase.CloseConnection()
                Finally
                    ' The configuration file is restored whether or not the asserts passed.
                    File.WriteAllText(sConfigFile, sKept)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub LoginInToSystemChecksUserAndPassword()
        moServer.OnTestThread(
            Sub()
                Dim oLogin As BradeVik.cLogin = NewLogin("LoginInToSystem")

                oLogin.UserId = "admin"
                oLogin.UserPassword = "secret"
                ' The right user and password give True.
                Assert.True(oLogin.LoginInToSystem())
                ' the check closes the connection it opened
                Assert.Null(oLogin.DataBase.SqlConnection)

                ' Differing only in case is enough to be refused.
                oLogin.UserPassword = "Secret"
                Assert.False(oLogin.LoginInToSystem())
                ' ErrorMessage is trimmed before comparing, so only its words are checked.
                Assert.Equal("Invalid Password.", oLogin.ErrorMessage.Trim())
                Assert.Null(oLogin.DataBase.SqlConnection)

                oLogin.UserId = "nobody"
                Assert.False(oLogin.LoginInToSystem())
                ' An unknown user gets a message different from a wrong password.
                Assert.Equal("Invalid User Name.", oLogin.ErrorMessage.Trim())
            End Sub)
    End Sub

    <Fact>
    Public Sub SavaUserInsertsUserWithEncodedPassword()
        moServer.OnTestThread(
            Sub()
                Dim oLogin As BradeVik.cLogin = NewLogin("SavaUser")
                Dim iMessages As Integer = 0
                ' SavaUser runs inside WithDialogs so each message it shows is counted and closed
                ' with OK.
                Dim fnSave As Func(Of Boolean) = Function() WithDialogs(Sub(oForm)
                                                                            iMessages += 1
                                                                            oForm.DialogResult = DialogResult.OK
                                                                        End Sub, Function() oLogin.SavaUser())

                oLogin.UserId = "clerk"
                oLogin.UserPassword = "pw1"
                oLogin.UserPermissions = "READ"
                ' The first save succeeds.
                Assert.True(fnSave())
                ' the user exists now: a second save fails and reports nothing
                Assert.False(fnSave())
                Assert.Equal(1, iMessages)
                ' The stored password is the encoded text, not "pw1".
                Assert.Equal("637#1428#1232", moServer.Run("SavaUser", "SELECT [Password] FROM [Users] WHERE [UserId] = 'clerk'"))
                Assert.Equal("READ", moServer.Run("SavaUser", "SELECT [UserPermissions] FROM [Users] WHERE [UserId] = 'clerk'"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ModifyPasswordNeedsTheOldPassword()
        moServer.OnTestThread(
            Sub()
                Dim oLogin As BradeVik.cLogin = NewLogin("ModifyPassword")
                Dim iMessages As Integer = 0
                ' Each call tries to change the given user's password to new1 and counts the
                ' messages shown.
                Dim fnModify As Func(Of String, String, Boolean) = Function(sUserId, sOld) WithDialogs(Sub(oForm)
                                                                                                          iMessages += 1
                                                                                                          oForm.DialogResult = DialogResult.OK
                                                                                                      End Sub, Function() oLogin.ModifyPassword(sUserId, sOld, "new1"))

                Assert.False(fnModify("admin", "wrong"))
                ' the old password counts with its case, and only a stored user is changed
                Assert.False(fnModify("admin", "SECRET"))
                Assert.False(fnModify("nobody", ""))
                Assert.True(fnModify("admin", "secret"))
                ' Only the successful change shows a message; the refusals return False without
                ' one.
                Assert.Equal(1, iMessages)
                ' The stored text is read back and decoded in place to confirm the new password.
                Dim sStored As String = oLogin.GetExistingPassword("admin")
                oLogin.DecryptPassword(sStored)
                Assert.Equal("new1", sStored)
            End Sub)
    End Sub

    <Fact>
    Public Sub DeleteUserDeletesOnlyWhenConfirmed()
        moServer.OnTestThread(
            Sub()
                Dim oLogin As BradeVik.cLogin = NewLogin("DeleteUser")
                ' The handler reads uAnswer at each call, so changing it between calls changes the
                ' answer given.
                Dim uAnswer As DialogResult = DialogResult.No
                Dim iMessages As Integer = 0

                oLogin.UserId = "admin"
                oLogin.UserPassword = "secret"
                Dim fnDelete As Func(Of Boolean) = Function() WithDialogs(Sub(oForm)
                                                                              iMessages += 1
                                                                              oForm.DialogResult = uAnswer
                                                                          End Sub, Function() oLogin.DeleteUser())
                ' Answering No returns False and leaves the one user in place.
                Assert.False(fnDelete())
                Assert.Equal(1, CInt(moServer.Run("DeleteUser", "SELECT COUNT(*) FROM [Users]")))
                uAnswer = DialogResult.Yes
                Assert.True(fnDelete())
                ' the question, then the report for each call
                Assert.Equal(3, iMessages)
                Assert.Equal(0, CInt(moServer.Run("DeleteUser", "SELECT COUNT(*) FROM [Users]")))
            End Sub)
    End Sub

    <Fact>
    Public Sub GetExistingPasswordReadsStoredText()
        moServer.OnTestThread(
            Sub()
                Dim oLogin As BradeVik.cLogin = NewLogin("ExistingPassword")

                ' The stored text comes back as is, still encoded, and an unknown user gives "".
                Assert.Equal(msSecretEncoded, oLogin.GetExistingPassword("admin"))
                Assert.Equal("", oLogin.GetExistingPassword("nobody"))
            End Sub)
    End Sub

    <Fact>
    Public Sub PasswordEncodingRoundTrips()
        Dim oLogin As New BradeVik.cLogin
        Dim sPassword As String = "secret"

        ' Both methods change the string passed ByRef rather than returning a new one.
        oLogin.EncryptPassword(sPassword)
        Assert.Equal(msSecretEncoded, sPassword)
        oLogin.DecryptPassword(sPassword)
        Assert.Equal("secret", sPassword)

        ' A password holding # and a space, and the empty string, must round-trip as well.
        For Each sPlain As String In {"pass#word 12", ""}
            sPassword = sPlain
            oLogin.EncryptPassword(sPassword)
            oLogin.DecryptPassword(sPassword)
            Assert.Equal(sPlain, sPassword)
        Next
    End Sub
End Class
