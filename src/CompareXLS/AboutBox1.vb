''' <summary>
''' The About box: the assembly's title, version, copyright, company and description.
''' </summary>
Public NotInheritable Class AboutBox1

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The program's own assembly, also when another process hosts it.
        Dim oInfo As New ApplicationServices.AssemblyInfo(GetType(AboutBox1).Assembly)
        Dim sApplicationTitle As String

        If oInfo.Title <> "" Then
            sApplicationTitle = oInfo.Title
        Else
            sApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(oInfo.AssemblyName)
        End If
        Me.Text = "About " & sApplicationTitle
        Me.LabelProductName.Text = sApplicationTitle
        Me.LabelVersion.Text = "Version " & oInfo.Version.ToString
        Me.LabelCopyright.Text = oInfo.Copyright
        Me.LabelCompanyName.Text = oInfo.CompanyName
        Me.TextBoxDescription.Text = oInfo.Description
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
