' Gives the program a configurable exception handler, a set of general helpers, and a language
' cache shared across the process. cException reports a caught exception by message box, by
' application log entry, or both; logging is on by default. cGlobalGen owns one cException, and
' every helper that catches an error sends it there instead of rethrowing. The
' DataSet_GetFieldValue overloads read a cell from the first table and pass it as text to the
' lenient CInt1/CLng1/CSng1/cDate1/cBool1 converters. cLangInitialize keeps language and font
' settings in shared fields and creates its ClsLangMaint object only in LoadLanguage, so
' LanguageSetup and LanguageSelection need that call, or a GetLangString call, to have run first.
Imports DrateZa

#Region "global Error Handler used by Module variables"
''' <summary>
''' Two switches decide how an exception is reported. The constructor turns logging on, and the
''' message box starts off.
''' </summary>
Public Class cException

    Private mbWriteToLog As Boolean
    Private mbShowMessage As Boolean = False

    ''' <summary>
    ''' Never rethrows, so callers in this file carry on with whatever output value they had already
    ''' set.
    ''' </summary>
    Public Sub HandleException(ByVal ex As Exception)

        ' Shows only ex.Message, with the application title as caption. The stack trace goes only
        ' to the log.
        If mbShowMessage Then _
        MsgBox(ex.Message, MsgBoxStyle.Information, My.Application.Info.Title)

        If mbWriteToLog Then
            ' Loc is 1-based but Substring is 0-based, so Loc + Len(message) + 1 starts two
            ' characters past the end of the message, skipping the line break before the stack
            ' trace. Example: for "E: ab" followed by CRLF, Loc = 4, Len = 2, and the logged text
            ' starts at index 7. When nothing follows the message (no stack trace, no inner
            ' exception) the start is held at the end of the text, so nothing more is added.
            Dim Loc As Integer = InStr(ex.ToString, ex.Message)
            ' The trimmed text is passed to WriteException as its additional information, next to
            ' the exception itself.
            My.Application.Log.WriteException(ex, _
            TraceEventType.Error, _
            ex.ToString.Substring(Math.Min(Loc + Len(ex.Message) + 1, Len(ex.ToString))))
        End If

    End Sub


    Public Sub New()
        mbWriteToLog = True

    End Sub


    Public Property ShowMessage() As Boolean
        Get
            Return mbShowMessage
        End Get
        Set(ByVal value As Boolean)

            mbShowMessage = value
        End Set
    End Property


    Public Property WriteToLog() As Boolean
        Get
            Return mbWriteToLog
        End Get
        Set(ByVal value As Boolean)

            mbWriteToLog = value
        End Set
    End Property
End Class


''' <summary>
''' Every Catch in this class routes to moException. Callers change ShowMessage or WriteToLog
''' through the Exception property to control how errors are reported.
''' </summary>
Public Class cGlobalGen
    Private moException As New cException


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the same instance every time, so a setting changed here applies to all later errors
    ''' of this object.
    ''' </summary>
    Public ReadOnly Property Exception() As cException
        Get
            Return moException
        End Get
    End Property

    ''' <summary>
    ''' Adds a backslash only when the path lacks one. Example: "C:\a" and "b.txt" give
    ''' "C:\a\b.txt", and "C:\a\" gives the same. An empty path gives "\b.txt".
    ''' </summary>
    Public Function GetFilename(ByVal sPath As String, ByVal sFileName As String) As String
        If Right(sPath, 1) = "\" Then
            Return sPath & sFileName
        Else
            Return sPath & "\" & sFileName
        End If
    End Function

    ''' <summary>
    ''' Blanks the form title, then the text and every ToolTip entry of each direct child control.
    ''' An error stops the work partway, and it is passed to the handler.
    ''' </summary>
    Public Sub ClearCaptionsAndTooltips(ByRef currform As System.Windows.Forms.Form)
        Dim ctrl As System.Windows.Forms.Control
        Dim oField As System.Reflection.FieldInfo
        Dim oComponents As System.ComponentModel.IContainer = Nothing
        Dim oComponent As System.ComponentModel.IComponent
        Try
            currform.Text = ""
            ' The form's own tooltips are the ToolTip components that its designer code keeps in
            ' its private components container; a form without that container has none.
            oField = currform.GetType().GetField("components", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            ' If the field exists but holds Nothing, oComponents stays Nothing and only control
            ' text is cleared.
            If Not oField Is Nothing Then oComponents = oField.GetValue(currform)
            ' Only direct children of the form are cleared. Controls inside panels or group boxes
            ' keep their text and tooltips.
            For Each ctrl In currform.Controls
                ctrl.Text = ""
                If Not oComponents Is Nothing Then
                    ' Every ToolTip in the container is cleared for each control, so a form with
                    ' several tooltip components has all of them emptied.
                    For Each oComponent In oComponents.Components
                        If TypeOf oComponent Is System.Windows.Forms.ToolTip Then CType(oComponent, System.Windows.Forms.ToolTip).SetToolTip(ctrl, "")
                    Next
                End If
            Next
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the font of every descendant of [Control], but not of [Control] itself. Bold is
    ''' kept, while italic, underline and the old family, size and charset are dropped. An error
    ''' inside a nested call is handled within that call, so the outer loop goes on with the next
    ''' sibling.
    ''' </summary>
    Public Sub SetFontForAllControls(ByRef [Control] As Control, ByVal sFontName As String, ByVal nFontChar As Single, ByVal nFontSize As Single)
        Dim ctrl As Control
        Dim fntTemp As System.Drawing.Font
        Try
            For Each ctrl In [Control].Controls
                If (ctrl.Font.Bold) Then
                    ' The size is in points. CByte rounds a fractional charset to the nearest
                    ' whole number, with halves going to even: 1.5 becomes 2 and 2.5 becomes 2. A
                    ' value outside 0 to 255 throws and ends up in the handler.
                    fntTemp = New Drawing.Font(sFontName, nFontSize, FontStyle.Bold, GraphicsUnit.Point, CByte(nFontChar))
                Else
                    fntTemp = New Drawing.Font(sFontName, nFontSize, FontStyle.Regular, GraphicsUnit.Point, CByte(nFontChar))
                End If
                ctrl.Font = fntTemp
                ' Recursion happens only for controls that have children, so nesting of any depth
                ' is covered.
                If ctrl.Controls.Count > 0 Then SetFontForAllControls(ctrl, sFontName, nFontChar, nFontSize)
            Next
        Catch excep As Exception
            moException.HandleException(excep)
        End Try

    End Sub

    ''' <summary>
    ''' All overloads read only Tables(0), with a zero-based row index. A Nothing DataSet is skipped
    ''' silently. A missing table, row or column throws, and the exception is caught and reported.
    ''' The String and Integer overloads reset the output first, so any failure leaves "" or 0.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef sValue As String, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)
        sValue = ""
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                ' Concatenating with "" turns DBNull into an empty string, so a null cell gives
                ' "".
                sValue = "" & dr(iFieldNumber)
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef sValue As String, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal sFieldName As String)
        sValue = ""
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                sValue = "" & dr(sFieldName)
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef iValue As Integer, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)
        iValue = 0
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                ' Going through CInt1 makes empty or non-numeric text give 0 instead of an
                ' exception.
                iValue = CInt1("" & dr(iFieldNumber))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef iValue As Integer, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal sFieldName As String)
        iValue = 0
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                iValue = CInt1("" & dr(sFieldName))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    ''' <summary>
    ''' The Long, Single, Date and Boolean overloads never reset their output, so a Nothing DataSet
    ''' or a caught error leaves the caller's previous value in place.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef lValue As Long, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                lValue = CLng1("" & dr(iFieldNumber))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef lValue As Long, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal sFieldName As String)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                lValue = CLng1("" & dr(sFieldName))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef nValue As Single, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                nValue = CSng1("" & dr(iFieldNumber))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef nValue As Single, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal sFieldName As String)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                nValue = CSng1("" & dr(sFieldName))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef dtValue As Date, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                ' Text that is not a date still overwrites dtValue, because cDate1 then returns
                ' Date's default value.
                dtValue = cDate1("" & dr(iFieldNumber))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef dtValue As Date, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal sFieldName As String)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                dtValue = cDate1("" & dr(sFieldName))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef bValue As Boolean, _
       ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                ' cBool1 throws on text such as "yes". The exception is caught here, and bValue
                ' keeps its old value.
                bValue = cBool1("" & dr(iFieldNumber))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef bValue As Boolean, _
        ByVal ds As DataSet, ByVal iRowNumber As Integer, ByVal sFieldName As String)
        Try
            If Not ds Is Nothing Then
                Dim dr As DataRow = ds.Tables(0).Rows(iRowNumber)
                bValue = cBool1("" & dr(sFieldName))
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an SQL literal. Nothing, empty or all-space text gives Null. Example: " O'Neil "
    ''' gives 'O''Neil', "42" gives '42', and "   " gives Null.
    ''' </summary>
    Public Function QuotedString(ByVal sStr As String, Optional ByVal bDoNotStrip As Boolean = False) As String
        Dim sLiteral As String, sEscaped As String
        Dim i As Integer, sChar As String
        Const QUOTE As String = "'"

        If Not sStr Is Nothing Then
            If String.IsNullOrEmpty(sStr.Trim) Then
                sLiteral = "Null"
            ElseIf IsNumeric(sStr) Or IsDate(sStr) Then
                sLiteral = QUOTE & sStr & QUOTE
            Else
                ' The empty branch keeps surrounding spaces when bDoNotStrip is True.
                If bDoNotStrip Then
                Else
                    sStr = sStr.Trim
                End If

                sEscaped = ""
                ''replace each quote with 2 quotes, so that the sql runs and does not give error.
                If InStr(1, sStr, QUOTE) > 0 Then
                    ' Mid is 1-based, so the loop runs from 1 to Len inclusive.
                    For i = 1 To Len(sStr)
                        sChar = Mid(sStr, i, 1)
                        If sChar = QUOTE Then
                            sChar = sChar & sChar
                        End If
                        sEscaped = sEscaped & sChar
                    Next i
                Else
                    sEscaped = sStr
                End If

                sLiteral = QUOTE & sEscaped & QUOTE
            End If
        Else
            sLiteral = "Null"
        End If

        QuotedString = sLiteral

    End Function


    ''' <summary>
    ''' Empty or non-numeric text gives 0. Otherwise the implicit conversion rounds halves to even:
    ''' "2.5" gives 2 and "3.5" gives 4. A value beyond the Integer range throws OverflowException.
    ''' A Nothing argument fails on ToString, but callers here always pass text built with "".
    ''' </summary>
    Public Function CInt1(ByVal vTemp As Object) As Integer
        If vTemp.ToString = "" Then
            CInt1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CInt1 = 0
        Else
            CInt1 = vTemp
        End If
    End Function

    Public Function CLng1(ByVal vTemp As Object) As Long
        If vTemp.ToString = "" Then
            CLng1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CLng1 = 0
        Else
            CLng1 = vTemp
        End If
    End Function

    ''' <summary>
    ''' Same rules as CInt1, with Double as the result type.
    ''' </summary>
    Public Function CDbl1(ByVal vTemp As Object) As Double
        If vTemp.ToString = "" Then
            CDbl1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CDbl1 = 0
        Else
            CDbl1 = vTemp
        End If
    End Function


    ''' <summary>
    ''' When the text is empty or not a date, no value is assigned, so the result is Date's default
    ''' value, equal to Date.MinValue.
    ''' </summary>
    Public Function cDate1(ByVal vTemp As Object) As Date
        If vTemp.ToString <> "" Then
            If IsDate(vTemp) Then
                cDate1 = vTemp
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rules as CInt1, with Single rounding instead of integer rounding.
    ''' </summary>
    Public Function CSng1(ByVal vTemp As Object) As Single
        If vTemp.ToString = "" Then
            CSng1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CSng1 = 0
        Else
            CSng1 = vTemp
        End If
    End Function

    ''' <summary>
    ''' Only empty text maps to False. "True" and "False" convert in any case. Numeric text is True
    ''' unless it equals zero. Any other text throws InvalidCastException.
    ''' </summary>
    Public Function cBool1(ByVal vTemp As Object) As Boolean
        If vTemp.ToString = "" Then
            cBool1 = False
        Else
            cBool1 = vTemp
        End If
    End Function

End Class

#End Region

#Region "Language maintenance tables used by Module variables."
''' <summary>
''' All members are Shared, so one language state serves the whole process. LanguageLoaded gates
''' whether GetLangString loads again.
''' </summary>
Public Class cLangInitialize

    ''' <summary>
    ''' Created only by LoadLanguage. Before that call it is Nothing, so LanguageSetup and
    ''' LanguageSelection fail, and their Catch blocks return False.
    ''' </summary>
    Private Shared mobjLang As ClsLangMaint
    Private Shared msLangId As String
    Private Shared moLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize As Single
    Private Shared mnFontCharSet As Single
    Private Shared moLangDefFormIcon As System.Windows.Forms.Form

    Public Shared Property LangDefFormIcon() As System.Windows.Forms.Form

        Get
            Return moLangDefFormIcon
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            moLangDefFormIcon = value
        End Set
    End Property

    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal value As String)
            ' Only a different id clears the loaded flag, making the next GetLangString reload. VB
            ' string comparison treats Nothing as equal to "", so setting "" while the field holds
            ' Nothing keeps the flag.
            If msLangId <> value Then moLangLoaded = False
            msLangId = value
        End Set
    End Property

    Public Shared Property LanguageFilePath() As String
        Get
            Return msLanguageFilePath
        End Get
        Set(ByVal value As String)
            msLanguageFilePath = value
        End Set
    End Property

    Public Shared Property ClientConfigPath() As String
        Get
            Return msClientConfigPath
        End Get
        Set(ByVal value As String)
            msClientConfigPath = value
        End Set
    End Property

    Public Shared Property FontName() As String
        Get
            Return msFontName
        End Get
        Set(ByVal value As String)
            msFontName = value
        End Set
    End Property

    Public Shared Property FontSize() As Single
        Get
            Return mnFontSize
        End Get
        Set(ByVal value As Single)
            mnFontSize = value

        End Set
    End Property

    Public Shared Property FontCharSet() As Single
        Get
            Return mnFontCharSet
        End Get
        Set(ByVal value As Single)
            mnFontCharSet = value
        End Set
    End Property
    Public Shared Property LanguageLoaded() As Boolean
        Get
            Return moLangLoaded
        End Get
        Set(ByVal value As Boolean)
            moLangLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Fills in defaults for an empty path and id, then builds a new ClsLangMaint on every call.
    ''' Only on success does it copy the id and font settings back and set the loaded flag. On
    ''' failure it returns False and leaves those values as they were, apart from the defaults just
    ''' filled in.
    ''' </summary>
    Public Shared Function LoadLanguage() As Boolean
        If msLanguageFilePath = "" Then msLanguageFilePath = Application.StartupPath & "\LanguageFile"
        If msLangId = "" Then msLangId = "ENG"
        mobjLang = New ClsLangMaint
        mobjLang.ClientConfigPath = msClientConfigPath
        mobjLang.LoadLangDefinitions()
        mobjLang.ProgramID = "GENUT"
        ' msLangId is applied only when the object's LanguageID is still empty after
        ' LoadLangDefinitions, so a value it already holds takes precedence.
        If mobjLang.LanguageID = "" Then mobjLang.LanguageID = msLangId
        mobjLang.LanguageFilePath = msLanguageFilePath
        If mobjLang.LoadLanguageFileNewFormat() Then
            msLangId = mobjLang.LanguageID
            msFontName = mobjLang.FontName
            mnFontSize = mobjLang.FontSize
            mnFontCharSet = mobjLang.FontCharSet
            LoadLanguage = True
            moLangLoaded = True
        End If
    End Function

    ''' <summary>
    ''' Loads lazily. While loading keeps failing, each call tries again and writes a log entry. The
    ''' fallback returns "" for a numeric key such as "105" and the key itself for text such as
    ''' "Cancel".
    ''' </summary>
    Friend Shared Function GetLangString(ByVal sStr As String) As String
        If moLangLoaded = False Then LoadLanguage()

        If moLangLoaded = True Then
            Return mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            If IsNumeric(sStr) Then
                Return ""
            Else
                Return sStr
            End If
        End If
    End Function
    ''' <summary>
    ''' Pushes the cached settings into mobjLang, runs its setup, and reloads. bChanged is True when
    ''' any of the id, font name, size or charset differs, and the cache is then updated. The result
    ''' is False only when an exception occurs, because the reload's own result is not checked.
    ''' </summary>
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        ''Ensure that the flag bChanged is properly set to return back
        Try
            LanguageSetup = True
            bChanged = False
            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath
                mobjLang.ProgramID = "GENUT"
                mobjLang.LanguageID = msLangId
                ' FormIcon is set on the ClsLangMaint type, not on the instance, and only when an
                ' icon form has been assigned.
                If Not moLangDefFormIcon Is Nothing Then ClsLangMaint.FormIcon = moLangDefFormIcon
                .LanguageSetup()
                .LoadLangDefinitions()
                .LoadLanguageFileNewFormat()
                If .LanguageID <> msLangId Or .FontName <> msFontName _
                 Or .FontSize <> mnFontSize Or .FontCharSet <> mnFontCharSet Then
                    bChanged = True
                    msLangId = .LanguageID
                    msFontName = .FontName
                    mnFontSize = .FontSize
                    mnFontCharSet = .FontCharSet
                End If
            End With
        Catch
            LanguageSetup = False
        Finally
        End Try
    End Function

    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        ''Ensure that the flag bLangChanged is properly set to return back
        Try
            bLangChanged = False
            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath
                mobjLang.ProgramID = "GENUT"
                mobjLang.LanguageID = msLangId

                If Not moLangDefFormIcon Is Nothing Then ClsLangMaint.FormIcon = moLangDefFormIcon
                .LanguageSelection()

                If .LanguageID <> msLangId Then
                    bLangChanged = True
                    msLangId = .LanguageID
                    ' LoadLanguage replaces mobjLang with a fresh object, and its return value
                    ' becomes this function's result. An unchanged id returns True without
                    ' reloading.
                    LanguageSelection = LoadLanguage()
                Else
                    LanguageSelection = True
                End If
            End With

        Catch
            LanguageSelection = False
        Finally
        End Try
    End Function

End Class
#End Region
