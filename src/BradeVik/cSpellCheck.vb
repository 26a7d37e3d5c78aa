' Runs Word's spelling check on a string through late-bound COM automation and hands the corrected
' text back through the ByRef argument. Both functions take the same path: start a hidden Word
' instance, paste the text into a new document by way of the clipboard, run CheckSpelling, copy
' the document back to the clipboard and read it as plain text. Word is quit in Finally whenever
' it was started, and a False result means the text was empty or an error message was shown.
Imports Microsoft.Office.Interop
Imports system.Runtime.InteropServices
Imports System.Windows.Forms
Imports BradeVik.cException


Public Class cSpellCheck

    ''' <summary>
    ''' Returns True only when the whole round trip finishes; an empty string or any exception
    ''' leaves the default False, and errors are reported with a message box rather than rethrown.
    ''' </summary>
    Public Shared Function SpellCheck(ByRef sStr As String) As Boolean
        Dim oWordApp As Object = Nothing
        Try
            Dim oDoc As Object
            Dim doClipboardData As IDataObject

            If sStr = "" Then Exit Function

            oWordApp = CreateObject("Word.Application")
            oDoc = oWordApp.Documents.Add

            oWordApp.Visible = False
            oWordApp.WindowState = Word.WdWindowState.wdWindowStateNormal
            oWordApp.Top = -3000

            ' Passing the text through the clipboard replaces whatever the user had copied before.
            Clipboard.SetDataObject(sStr)
            With oDoc

                .Content.Paste()
                .Activate()

                .CheckSpelling()

                .Content.Copy()
                doClipboardData = Clipboard.GetDataObject
                ' If the clipboard holds no text after the copy, sStr keeps its input value.
                If doClipboardData.GetDataPresent(DataFormats.Text) Then
                    sStr = doClipboardData.GetData(DataFormats.Text)
                End If

                ' Marking the document saved lets Close discard it without a save prompt.
                .Saved = True
                .Close()
            End With

            SpellCheck = True

            Exit Function

        Catch NoWordException As COMException
            MessageBox.Show("Microsoft Word must be installed for Spell/Grammer Check to run.", "Spell Checker")
            Exit Function
        Catch oException As Exception
            MessageBox.Show("An error has occured.", "Spell Checker")

            Exit Function
        Finally
            ' Once Word has started it is quit on every way out, so no hidden Word stays running.
            If Not oWordApp Is Nothing Then oWordApp.Quit(False)
        End Try
    End Function

    ''' <summary>
    ''' Takes the same steps as SpellCheck and gives the same results.
    ''' </summary>
    Public Shared Function EntireSpellCheck(ByRef sStr As String) As Boolean

        Dim oWordApp As Object = Nothing
        Try
            Dim oDoc As Object
            Dim doClipboardData As IDataObject

            If sStr = "" Then Exit Function

            oWordApp = CreateObject("Word.Application")
            oDoc = oWordApp.Documents.Add

            oWordApp.Visible = False
            oWordApp.WindowState = Word.WdWindowState.wdWindowStateNormal
            oWordApp.Top = -3000

            Clipboard.SetDataObject(sStr)
            With oDoc

                .Content.Paste()
                .Activate()

                .CheckSpelling()

                .Content.Copy()
                doClipboardData = Clipboard.GetDataObject
                If doClipboardData.GetDataPresent(DataFormats.Text) Then
                    sStr = doClipboardData.GetData(DataFormats.Text)
                End If

                .Saved = True
                .Close()
            End With

            EntireSpellCheck = True

            Exit Function

        Catch NoWordException As COMException
            MessageBox.Show("Microsoft Word must be installed for Spell/Grammer Check to run.", "Spell Checker")
            Exit Function
        Catch oException As Exception
            MessageBox.Show("An error has occured.", "Spell Checker")

            Exit Function
        Finally
            ' Once Word has started it is quit on every way out, so no hidden Word stays running.
            If Not oWordApp Is Nothing Then oWordApp.Quit(False)
        End Try
    End Function
End Class
