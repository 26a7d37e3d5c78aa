Public Class frmLangMaint
Inherits System.Windows.Forms.Form
End Class
