''' <summary>
''' Shows a progress window whose two labels are set by the caller through write-only properties,
''' and it signals the comparison's start and cancellation through events. Load clears a flag and
''' the first Activated after that sets it, so StartCompareEvent fires once per load even if the
''' window is re-activated. The Stop button asks the user to confirm, and StopCompareEvent is raised
''' only when the user answers Yes. Subscribers to the two events do the actual work.
''' </summary>
Public Class frmShowProgress

#Region " Declarations "


    Public Event StopCompareEvent()
    Public Event StartCompareEvent()
    Private mbStartCompare As Boolean = False

#End Region

#Region " Property "

    Public WriteOnly Property Message() As String
        Set(ByVal value As String)
            Me.lblMessage.Text = value
        End Set
    End Property

    Public WriteOnly Property MessageForRowsAndCols() As String
        Set(ByVal value As String)
            Me.lblMessageForRowsAndCols.Text = value
        End Set
    End Property

#End Region

#Region " Private Function "

    Private Sub frmShowProgress_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If mbStartCompare = False Then
            mbStartCompare = True
            RaiseEvent StartCompareEvent()
        End If
    End Sub

    Private Sub frmShowProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mbStartCompare = False
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Dim vAns As Integer
        vAns = MsgBox("Are you sure you want to cancel the comparsion", MsgBoxStyle.YesNo)
        If vAns = Windows.Forms.DialogResult.Yes Then
            RaiseEvent StopCompareEvent()
        End If
    End Sub

    Private Sub lblMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMessage.Click

    End Sub
#End Region


End Class
