' Holds the application entry point, an Excel file picker with validation, and the licence check
' that picks demo mode. OpenFileDialogAndValidate reports its outcome through its return value,
' the ByRef path and the private msErrMessage. CheckForDemoVersion sets the shared gbIsDemoVersion
' flag and, when there is no licence, saves fixed default settings.
Imports System.Windows.Forms.MessageBoxButtons
Imports BradeVik
Imports BrabetiaLicense
Imports Microsoft.Win32

Public Module mCompareGlobals

#Region " Declarations "

    Public Const gsAppName As String = "Compare XLS"
    Private msErrMessage As String
    Private mocException As New cException
    Public gbIsDemoVersion As Boolean

    Private msLogFilePath As String
    Private mocGlobalGen As cGlobalGen
    Private mbLogHeaderWritten As Boolean


#End Region

#Region " Main "
    ''' <summary>
    ''' Windows Forms dialogs need a single-threaded apartment. ShowDialog blocks, so main returns
    ''' only when the main form closes.
    ''' </summary>
    <STAThread()> _
    Public Sub main()
        Dim frmMainX As frmMain
        frmMainX = New frmMain
        frmMainX.ShowDialog()
    End Sub
#End Region

#Region " Private Function "

    ''' <summary>
    ''' Returns True only for an existing file whose extension, in any case, is .xls or .xlsx; for
    ''' example "Book.XLSX" passes because LCase gives ".xlsx". If the dialog is cancelled or the
    ''' name is blank, it returns False and leaves sPath unchanged. A failed check clears sPath and
    ''' sets msErrMessage.
    ''' </summary>
    Public Function OpenFileDialogAndValidate(ByRef sPath As String) As Boolean
        Dim sExt As String
        Dim ocOpenFD As OpenFileDialog = Nothing

        OpenFileDialogAndValidate = False

        ocOpenFD = New OpenFileDialog()

        msErrMessage = ""

        Try
            With ocOpenFD
                .Filter = "Excel Files (*.xls;*.xlsx)|*.xls;*.xlsx"
                .FileName = ""
                ' With this off, the dialog accepts a typed name that does not exist, so the
                ' File.Exists test below does the existence check.
                .CheckFileExists = False

                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    sPath = .FileName

                    If Trim(sPath) <> "" Then
                        If System.IO.File.Exists(sPath) = True Then
                            sExt = System.IO.Path.GetExtension(sPath)

                            If String.Compare(LCase(sExt), ".xls") = 0 Or _
                                                                    String.Compare(LCase(sExt), ".xlsx") = 0 Then
                                OpenFileDialogAndValidate = True
                            Else
                                msErrMessage = "Please select excel file to import."
                                sPath = ""
                            End If
                        Else
                            msErrMessage = "File not found."
                            sPath = ""
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ' Any exception is handed to the handler and the function still returns False.
            mocException.HandleException(ex)
        Finally
            ' Finally disposes the dialog on every path, including the failure paths.
            ocOpenFD.Dispose()
            ocOpenFD = Nothing
        End Try
    End Function

    Public Sub CheckForDemoVersion()

        ' The flag starts as demo and only a found licence clears it.
        gbIsDemoVersion = True
        Lic.ShowDialog = False
        If Lic.HasLicence = True Then
            gbIsDemoVersion = False
        Else
            gbIsDemoVersion = True
            ' With no licence, these defaults are written and saved on every call, leaving only
            ' value comparison on and sending output to the same sheet.
            Dim ocSett As CompareXLSSettings = New CompareXLSSettings

            With ocSett
                .CompareDecimals = False
                .ChangeColor = Color.Black
                .CompareAlignment = False
                .CompareComments = False
                .CompareFonts = False
                .CompareFormulas = False
                .CompareValues = True
                .HideMatchingRowCol = False
                .HighlightChanges = False
                .ExcelReportFolder = System.Windows.Forms.Application.StartupPath
                .OutPutReportOn = eReportOutputOn.eReportPutSameSheet
                .Save()
            End With
        End If
    End Sub

#End Region

    

   
End Module
