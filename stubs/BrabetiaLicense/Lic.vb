' Stand-in for the maker's licence library (which cannot be had), used by CompareXLS (frmMain,
' mCompareGlobals). It always refuses: no copy is licensed, so the program runs as the demo.

''' <summary>
''' The licence check. With ShowDialog set, as the registration sets it, HasLicence tells the user
''' about the licence before it answers.
''' </summary>
Public Module Lic

    Private mbShowDialog As Boolean

    Public Property ShowDialog() As Boolean
        Get
            Return mbShowDialog
        End Get
        Set(ByVal value As Boolean)
            mbShowDialog = value
        End Set
    End Property

    ''' <summary>
    ''' Always False. With ShowDialog set it first tells the user so.
    ''' </summary>
    Public Function HasLicence() As Boolean
        If mbShowDialog Then
            MessageBox.Show(GetInfoString(), "Licence")
        End If
        Return False
    End Function

    ''' <summary>
    ''' What is known about the licence of this copy.
    ''' </summary>
    Public Function GetInfoString() As String
        Return "No licence is registered for this copy. It runs as the demo version."
    End Function

End Module
