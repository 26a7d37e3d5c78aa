' A login dialog that collects a user ID and password, or a choice between SQL and Windows
' authentication, and hands the result back through its properties. The caller shows the form and,
' once it hides, reads UserId, Password, CancelSelected and RememberPassword. Accept needs a
' non-blank user ID. Cancel, Escape and a user close all set CancelSelected. At load the captions
' come from GetLangString, and pressing Enter in any text box acts as Tab.
Option Explicit On

Public Class frmLogin
    Private msCaption As String
    Private msImagePath As String
    Private msUserId As String
    Private msPassword As String
    Private mbCancelSelected As Boolean
    Private moGlobalGen As New cGlobalGen
    Private mbRememberPassword As Boolean

#Region "Properties"
    Friend Property Caption() As String
        Get
            Return msCaption
        End Get
        Set(ByVal value As String)
            msCaption = value
        End Set
    End Property

    Friend Property ImagePath() As String
        Get
            Return msImagePath
        End Get
        Set(ByVal value As String)
            msImagePath = value
        End Set
    End Property

    Friend Property UserId() As String
        Get
            Return msUserId
        End Get
        Set(ByVal value As String)
            msUserId = value
        End Set
    End Property

    Friend Property Password() As String
        Get
            Return msPassword
        End Get
        Set(ByVal value As String)
            msPassword = value
        End Set
    End Property

    Friend Property CancelSelected() As Boolean
        Get
            Return mbCancelSelected
        End Get
        Set(ByVal value As Boolean)
            mbCancelSelected = value
        End Set
    End Property

    Public Property RememberPassword() As Boolean
        Get
            Return mbRememberPassword
        End Get
        Set(ByVal value As Boolean)
            mbRememberPassword = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Recurses into every control that has children, so text boxes inside group boxes also get the
    ''' Enter handler. Only TextBox controls are hooked. If this ran a second time it would attach
    ''' duplicate handlers, and one Enter would then send two Tabs.
    ''' </summary>
    Private Sub AddEnterKeyHandlers(ByVal oContainer As Control)
        For Each oCtrl As Control In oContainer.Controls
            If TypeOf oCtrl Is TextBox Then
                AddHandler oCtrl.KeyDown, AddressOf txt_KeyDown
            End If

            If Not (oCtrl.Controls.Count = 0) Then
                AddEnterKeyHandlers(oCtrl)
            End If
        Next
    End Sub

    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' The Tab goes to the active control, so focus moves to the next control in tab order
            ' instead of accepting the form; the key event is not marked handled.
            SendKeys.Send("{TAB}")
        End If
    End Sub

#End Region

#Region "Events"
    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ' Trim$ rejects whitespace-only input such as "   ", while the password may be empty. The
        ' stored user ID is the untrimmed text, so " bob " is kept as typed.
        If Trim$(txtUserId.Text) = "" Then
            MsgBox(GetLangString(70))
            txtUserId.Focus()
            Exit Sub
        End If

        ' Cleared explicitly so that a form instance reused after an earlier cancel reports
        ' acceptance.
        mbCancelSelected = False
        msUserId = txtUserId.Text
        msPassword = txtPassword.Text
        ' Hiding rather than disposing keeps the instance alive so the caller can still read the
        ' entered values.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        mbCancelSelected = True
        Me.Hide()
    End Sub

    Private Sub LoadFormLang()
        lblUserName.Text = GetLangString(62)
        lblPassword.Text = GetLangString(63)
        cmdAccept.Text = GetLangString(25)
        cmdCancel.Text = GetLangString(26)
        fraSystemPassword.Text = GetLangString(125)
    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user, such as the title-bar button, counts as a cancel. Closes by
        ' code or by Windows leave the flag unchanged. Mono reports the end of a modal form hidden
        ' by code (cmdAccept) as a user close too; the form is no longer visible then.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.Visible Then
            mbCancelSelected = True
        End If

        ' Released only after the cancel flag has been decided; the form keeps no other reference
        ' to it.
        moGlobalGen = Nothing
    End Sub

    Private Sub frmLogin_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Enter is left to the text-box handlers, so it neither cancels nor accepts here.
        If e.KeyCode = Keys.Enter Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Escape Then
            ' Escape behaves the same as cmdCancel: the flag is set and the form hides.
            mbCancelSelected = True
            Me.Hide()
        End If
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadFormLang()
        AddEnterKeyHandlers(Me)
    End Sub

    Private Sub optAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub fraSystemPassword_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fraSystemPassword.Enter

    End Sub

    ''' <summary>
    ''' Enables the user-info frame only while SQL authentication is checked.
    ''' optWindowsAuth_CheckedChanged disables it whenever that option's state changes, including
    ''' when SQL is picked, so the final state depends on this Click running after that change.
    ''' </summary>
    Private Sub optSqlAuth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSqlAuth.Click
        If optSqlAuth.Checked = True Then
            fraUserInfo.Enabled = True
        Else
            fraUserInfo.Enabled = False
        End If
    End Sub

    Private Sub optWindowsAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWindowsAuth.CheckedChanged
        fraUserInfo.Enabled = False
    End Sub

    Private Sub txtPassword_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Enter
        ' Copies the checkbox state each time a password box gains focus.
        ' chkRemPassword_CheckedChanged also keeps it in sync, so RememberPassword matches the box
        ' after any change and stays False until one of these handlers runs.
        If chkRemPassword.Checked = True Then
            mbRememberPassword = True
        Else
            mbRememberPassword = False
        End If
    End Sub

    Private Sub txtSqlPassword_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlPassword.Enter
        If chkRemPassword.Checked = True Then
            mbRememberPassword = True
        Else
            mbRememberPassword = False
        End If
    End Sub

    Private Sub chkRemPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemPassword.CheckedChanged
        If chkRemPassword.Checked = True Then
            mbRememberPassword = True
        Else
            mbRememberPassword = False
        End If
    End Sub

#End Region
End Class
