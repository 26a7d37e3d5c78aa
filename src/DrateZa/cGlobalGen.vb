' Helper routines shared by forms and data code: they clear a form's texts and tooltips, apply a
' font through a control tree, read typed values from the first table of a DataSet, turn loose
' values into numbers, dates and booleans, and build quoted text for queries. Every Try block
' sends its failure to one cException instance, which logs by default and shows no message box.
' The DataSet readers get each cell as text first and then pass it to the tolerant converters
' CInt1, CLng1, CSng1, cDate1 and cBool1. These converters return 0, the default date or False for
' empty text, and the numeric ones also do so for non-numeric text.
Imports System.Windows.Forms

Public Class cGlobalGen

#Region "Private Variables"
    ''' <summary>
    ''' One handler for the whole instance, so changing its ShowMessage or WriteToLog settings
    ''' through the Exception property affects how every method here reports failures.
    ''' </summary>
    Private moException As New cException
#End Region

#Region "Property Set&Get"
    ''' <summary>
    ''' Read-only, so callers can change the handler's settings but cannot swap the handler itself.
    ''' </summary>
    Public ReadOnly Property Exception() As cException
        Get
            Return moException
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Adds a backslash only when the path lacks one, so "logs" and "logs\" both give "logs\a.txt"
    ''' for "a.txt".
    ''' </summary>
    Public Function GetFilename(ByVal sPath As String, ByVal sFileName As String) As String
        If Right(sPath, 1) = "\" Then
            GetFilename = sPath & sFileName
        Else
            GetFilename = sPath & "\" & sFileName
        End If
    End Function

    ''' <summary>
    ''' Empties the form caption and the text and tooltip of each direct child. An exception stops
    ''' the loop, and the controls after the failing one keep their text.
    ''' </summary>
    Public Sub ClearCaptionsAndTooltips(ByRef currform As Windows.Forms.Form)
        Dim aControl As Windows.Forms.Control
        Dim oField As Reflection.FieldInfo
        Dim oComponents As System.ComponentModel.IContainer = Nothing
        Dim oComponent As System.ComponentModel.IComponent
        Try
            currform.Text = ""
            ' The form's own tooltips are the ToolTip components that its designer code keeps in
            ' its private components container; a form without that container has none.
            oField = currform.GetType().GetField("components", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If Not oField Is Nothing Then oComponents = oField.GetValue(currform)
            ' Only the form's direct child controls are cleared; controls inside containers keep
            ' their text and tooltips.
            For Each aControl In currform.Controls
                aControl.Text = ""
                If Not oComponents Is Nothing Then
                    For Each oComponent In oComponents.Components
                        ' Every ToolTip in the container is cleared for this control, since the
                        ' tooltips that hold its text are not tracked.
                        If TypeOf oComponent Is ToolTip Then CType(oComponent, ToolTip).SetToolTip(aControl, "")
                    Next
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Only controls below the one passed in get the new font; the control itself keeps its own. A
    ''' fresh Font is built for each descendant.
    ''' </summary>
    Public Sub SetFontForAllControls(ByRef Control As Windows.Forms.Control, _
                                     ByVal sFontName As String, _
                                     ByVal nFontChar As Single, _
                                     ByVal nFontSize As Single)
        Dim myControl As Windows.Forms.Control
        Dim myFont As System.Drawing.Font

        Try
            For Each myControl In Control.Controls
                ' Only bold survives from the old font; italic, underline and strikeout are
                ' dropped because only Bold or Regular is chosen.
                If myControl.Font.Bold Then
                    ' The character set is converted to Byte, so a value outside 0 to 255 throws.
                    ' The handler then catches it and the remaining controls are left unchanged.
                    myFont = New System.Drawing.Font(sFontName, nFontSize, _
                           System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(nFontChar, Byte))
                Else
                    myFont = New System.Drawing.Font(sFontName, nFontSize, _
                            System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(nFontChar, Byte))
                End If
                myControl.Font = myFont
                ' Recursion reaches nested containers such as panels and group boxes at any depth.
                If myControl.Controls.Count > 0 Then
                    SetFontForAllControls(myControl, sFontName, nFontChar, nFontSize)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#Region "Accessing values from and Setting values of Dataset"

    ''' <summary>
    ''' Each overload reads from Tables(0) only, with a zero-based row index. A missing table, row
    ''' or column throws, and the handler reports it instead of passing it to the caller.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef sValue As String, _
                                      ByVal ds As DataSet, _
                                      ByVal iRowNumber As Integer, _
                                      ByVal iFieldNumber As Integer)
        Dim dr As DataRow
        sValue = ""
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                ' Joining with "" turns a DBNull cell into an empty string instead of throwing, so
                ' a null field yields "".
                sValue = "" & dr(iFieldNumber)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef sValue As String, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal sFieldName As String)
        Dim dr As DataRow
        sValue = ""
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                sValue = "" & dr(sFieldName)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef iValue As Integer, _
                                    ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, _
                                    ByVal iFieldNumber As Integer)
        Dim dr As DataRow
        iValue = 0
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                ' Empty or non-numeric text becomes 0 through CInt1, for example "abc" gives 0.
                iValue = CInt1("" & dr(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef iValue As Integer, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal sFieldName As String)
        Dim dr As DataRow
        iValue = 0
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                iValue = CInt1("" & dr(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the String and Integer overloads, this one and the Single, Date and Boolean overloads
    ''' do not reset the ByRef value first. When ds is Nothing or a lookup or conversion fails, the
    ''' caller's earlier value stays.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef lValue As Long, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal iFieldNumber As Integer)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                lValue = CLng1("" & dr(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef lValue As Long, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal sFieldName As String)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                lValue = CLng1("" & dr(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef nValue As Single, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal iFieldNumber As Integer)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                nValue = CSng1("" & dr(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef nValue As Single, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal sFieldName As String)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                nValue = CSng1("" & dr(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef dtValue As Date, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal iFieldNumber As Integer)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                ' A null or unparseable cell gives the default Date (1/1/0001) from cDate1.
                dtValue = cDate1("" & dr(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef dtValue As Date, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal sFieldName As String)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                dtValue = cDate1("" & dr(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef bValue As Boolean, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal iFieldNumber As Integer)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                ' Text such as "True", "False", "0" or "1" converts; other text makes CBool throw,
                ' and the handler catches it.
                bValue = cBool1("" & dr(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Public Sub DataSet_GetFieldValue(ByRef bValue As Boolean, _
                                     ByVal ds As DataSet, _
                                     ByVal iRowNumber As Integer, _
                                     ByVal sFieldName As String)
        Dim dr As DataRow
        Try
            If Not ds Is Nothing Then
                dr = ds.Tables(0).Rows(iRowNumber)
                bValue = cBool1("" & dr(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds a value for query text. Nothing, empty or blank input becomes the bare word Null, and
    ''' everything else is wrapped in single quotes.
    ''' </summary>
    Public Function QuotedString(ByVal sStr As String, _
                                 Optional ByVal bDoNotStrip As Boolean = False) As String
        Dim iCtr As Integer
        Dim sReturn As String
        Dim sStrDelimiter As String
        Dim sTmpChar As String
        Dim sCompleteString As String

        sStrDelimiter = "'"

        If Not sStr Is Nothing Then
            sTmpChar = sStr.Trim()
            If (sTmpChar = String.Empty Or _
                 sTmpChar = Nothing) Then
                ' Unquoted on purpose, so it reads as a null in the query rather than as the text
                ' "Null".
                sReturn = "Null"
            Else
                ' This branch keeps the original untrimmed text and doubles no quotes. " 42 " is
                ' numeric, so it becomes ' 42 ' with its spaces.
                If IsNumeric(sStr) Or IsDate(sStr) Then
                    sReturn = sStrDelimiter & sStr.ToString() & sStrDelimiter
                Else
                    If bDoNotStrip Then
                    Else
                        sStr = sStr.Trim()
                    End If

                    sCompleteString = ""

                    ' Each embedded quote is doubled so it cannot end the literal early. O'Brien
                    ' becomes 'O''Brien'.
                    If InStr(1, sStr, "'") > 0 Then
                        For iCtr = 1 To Len(sStr)
                            sTmpChar = Mid$(sStr, iCtr, 1)
                            If sTmpChar = "'" Then
                                sTmpChar = sTmpChar & sTmpChar
                            End If
                            sCompleteString = sCompleteString & sTmpChar
                        Next
                    Else
                        sCompleteString = sStr
                    End If
                    sReturn = sStrDelimiter & sCompleteString & sStrDelimiter
                End If
            End If
        Else
            sReturn = "Null"
        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Needs a non-Nothing argument, because ToString is called on it before any check.
    ''' </summary>
    Public Function CInt1(ByVal vTemp As Object) As Integer
        CInt1 = 0
        If vTemp.ToString = "" Then
            CInt1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CInt1 = 0
        Else
            ' CInt rounds halves to the even number, so "2.5" gives 2 and "3.5" gives 4. A numeric
            ' value outside the Integer range throws.
            CInt1 = CInt(vTemp)
        End If
    End Function

    Public Function CLng1(ByVal vTemp As Object) As Long
        CLng1 = 0
        If vTemp.ToString = "" Then
            CLng1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CLng1 = 0
        Else
            CLng1 = CLng(vTemp)
        End If
    End Function

    Public Function CDbl1(ByVal vTemp As Object) As Double
        CDbl1 = 0
        If vTemp.ToString = "" Then
            CDbl1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CDbl1 = 0
        Else
            CDbl1 = CDbl(vTemp)
        End If
    End Function

    ''' <summary>
    ''' Starts from Nothing, which for Date is 1/1/0001, so both empty and unparseable input return
    ''' that value.
    ''' </summary>
    Public Function cDate1(ByVal vTemp As Object) As Date
        cDate1 = Nothing
        If vTemp.ToString = "" Then
            'handled during initialization 
        ElseIf IsDate(vTemp) Then
            cDate1 = CDate(vTemp)
        Else
            'handled during initialization 
        End If

    End Function

    Public Function CSng1(ByVal vTemp As Object) As Single
        CSng1 = 0
        If vTemp.ToString = "" Then
            CSng1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CSng1 = 0
        Else
            CSng1 = CSng(vTemp)
        End If
    End Function

    ''' <summary>
    ''' Only empty text is mapped to False here. Any other text goes straight to CBool, which throws
    ''' on values it cannot read.
    ''' </summary>
    Public Function cBool1(ByVal vTemp As Object) As Boolean
        If vTemp.ToString = "" Then
            cBool1 = False
        Else
            cBool1 = CBool(vTemp)
        End If
    End Function

End Class
