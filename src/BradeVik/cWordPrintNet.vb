' Builds a report in a new Word document through Word automation. InitWord starts Word, applies
' the page size, margins and orientation held in inch-based fields, and saves the user's spelling
' and grammar options. OutTextToWord, SendDataToTable, InsertLine, InsertPageNo and InsertAFile
' then add content to the main text, header or footer. Tables need StartTable, one AddColumn per
' column and the Column_* setters, whose formats SendDataToTable applies. EndWord restores the
' options, then saves, prints or previews, and clears the Word references, so writing methods exit
' early until InitWord runs again.
Imports System.Runtime
Imports word = Microsoft.Office.Interop.Word
Imports System.Windows.Forms
Imports System
Imports system.drawing.color

Public Class cWordPrintNet


    ''' <summary>
    ''' Chooses where text goes: Header and Footer move the view to the current page's header or
    ''' footer for the write and back to the main document afterwards, while Detail writes into the
    ''' main text.
    ''' </summary>
    Enum ReportDataType
        Header = 1
        Detail = 2
        Footer = 3
    End Enum

    ''' <summary>
    ''' Result of GetServerStatus, decided from the type name the automation object reports.
    ''' </summary>
    Enum ServerStatus
        ServerNotCreated = 1
        ServerIsBusy = 2
        ServerIsReady = 3
    End Enum

    ''' <summary>
    ''' Compared with TypeName of the Word object in GetServerStatus; only the Application and
    ''' Object names are tested there.
    ''' </summary>
    Public Const TYPENAME_APPLICATION As String = "Application"
    Public Const TYPENAME_OBJECT As String = "Object"
    Public Const TYPENAME_WORKBOOK As String = "Workbook"
    Public Const TYPENAME_DOCUMENT As String = "Document"
    ''' <summary>
    ''' Error number that GetServerStatus treats, like no error at all, as a server that exists but
    ''' is still busy.
    ''' </summary>
    Public Const ERR_SERVER_BUSY As Integer = &H80010001

    ''' <summary>
    ''' Page size in inches, 8.5 by 11 from New; read only by InitWord, so it must be set before
    ''' that call.
    ''' </summary>
    Private mnPageWidth As Single
    Private mnPageHeight As Single


    Private moGlobalgen As New cGlobalGen
    Private moException As New cException
    Private msOutPutmode As String

#Region "PrivateDataMembers"

    ''' <summary>
    ''' One table column: its width in inches, its header caption and the text and picture format
    ''' that SendDataToTable applies to each of its cells.
    ''' </summary>
    Structure ColInfo
        Friend nWidth As Single
        Friend sCaption As String
        Friend uFormatInfo As FormatInfo
    End Structure

    ''' <summary>
    ''' Text and picture format; colours are OLE colour values as produced by ColorTranslator.ToOle,
    ''' and picture sizes are in inches, converted to points when used.
    ''' </summary>
    Structure FormatInfo
        Friend sFont As String
        Friend bBold As Boolean
        Friend lColor As Long
        Friend nSize As Single
        Friend iAlignment As Integer  '0 for left, 1 centered, 2 right
        Friend bItalic As Boolean
        Friend nPicWidth As Single
        Friend nPicHeight As Single
    End Structure


    ''' <summary>
    ''' Public, and set to Nothing by EndWord; the writing methods test mwrdApp for Nothing before
    ''' touching Word.
    ''' </summary>
    Public mwrdApp As word.Application
    Public mwrdDoc As word.Document
    ''' <summary>
    ''' Margins in inches, 0.5 each from New, applied to the document only in InitWord.
    ''' </summary>
    Private mnLeftMargin As Single
    Private mnRightMargin As Single
    Private mnTopMargin As Single
    Private mnBottomMargin As Single
    ''' <summary>
    ''' Passed straight to PageSetup.Orientation in InitWord.
    ''' </summary>
    Private miOrientation As Short
    ''' <summary>
    ''' The user's spelling and grammar-as-you-type options, saved by InitWord before it turns them
    ''' off and put back by EndWord.
    ''' </summary>
    Private mbSpellSetting As Boolean
    Private mbGrammarSetting As Boolean
    ''' <summary>
    ''' When True, SendDataToTable writes the column captions as the table's first row.
    ''' </summary>
    Private mbPrintColHeaders As Boolean
    ''' <summary>
    ''' Path given to SaveAs when EndWord runs with output mode "F".
    ''' </summary>
    Private msReportFileName As String
    ''' <summary>
    ''' Separator between cells in the text that SendDataToTable converts; an empty value becomes
    ''' ";" on the first table and stays so.
    ''' </summary>
    Private msDefaultSeparator As String
    ''' <summary>
    ''' Format used by every OutTextToWord call until changed; InitWord overwrites it with its
    ''' defaults, so the OutTextToWord_* setters only take effect when called after InitWord.
    ''' </summary>
    Private muFormatInfo As FormatInfo
    ''' <summary>
    ''' Columns live at indexes 1 to miColCt; index 0 exists after StartTable but holds no column.
    ''' </summary>
    Private muColInfo() As ColInfo
    Private miColCt As Short
    Private miColumnsPerInch As Short
    ''' <summary>
    ''' Applied to the table's rows by SendDataToTable and reset to False there and by StartTable,
    ''' so it covers one table only.
    ''' </summary>
    Private mbHeadingFormat As Boolean
#End Region

    Public WriteOnly Property PageWidth() As Single
        'set page width in inches
        Set(ByVal Value As Single)
            mnPageWidth = Value
        End Set
    End Property

    Public WriteOnly Property ReportFileName() As String
        'file name used when the report is saved
        Set(ByVal Value As String)
            msReportFileName = Value
        End Set
    End Property

    Public WriteOnly Property PageHeight() As Single
        'set page height in inches
        Set(ByVal Value As Single)
            mnPageHeight = Value
        End Set
    End Property

    Public WriteOnly Property OutTextToWord_Font() As String
        'default format for next out to text
        Set(ByVal Value As String)
            muFormatInfo.sFont = Value
        End Set
    End Property
    ''' <summary>
    ''' Being the Default property, it can also be set as obj(i) = fontName; an empty font name or
    ''' an index outside 1 to miColCt is ignored without error.
    ''' </summary>
    Default Public WriteOnly Property Column_Font(ByVal iIndex As Short) As String
        Set(ByVal Value As String)
            If VerifyIndex(iIndex) And Value <> "" Then
                muColInfo(iIndex).uFormatInfo.sFont = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every Column_* setter, this writes only to a column already created by AddColumn; an
    ''' out-of-range index is ignored.
    ''' </summary>
    Public WriteOnly Property Column_Bold(ByVal iIndex As Short) As Boolean
        Set(ByVal Value As Boolean)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.bBold = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' The Integer is stored in the Long colour field and later assigned to Font.Color of each cell
    ''' in the column.
    ''' </summary>
    Public WriteOnly Property Column_Color(ByVal iIndex As Short) As Integer
        Set(ByVal Value As Integer)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.lColor = Value
            End If
        End Set
    End Property


    Public WriteOnly Property Column_Fontsize(ByVal iIndex As Short) As Single
        Set(ByVal Value As Single)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.nSize = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Width in inches; SendDataToTable converts it with InchesToPoints, so 0.5 becomes 36 points.
    ''' </summary>
    Public WriteOnly Property Column_Width(ByVal iIndex As Short) As Single
        Set(ByVal Value As Single)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).nWidth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty caption is ignored, so once set a caption cannot be cleared back to empty.
    ''' </summary>
    Public WriteOnly Property Column_Caption(ByVal iIndex As Short) As String
        Set(ByVal Value As String)
            If VerifyIndex(iIndex) And Value <> "" Then
                muColInfo(iIndex).sCaption = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 0 left, 1 centered, 2 right, as in FormatInfo; passed to the paragraph alignment of each
    ''' cell in the column.
    ''' </summary>
    Public WriteOnly Property Column_Alignment(ByVal iIndex As Short) As Short
        Set(ByVal Value As Short)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.iAlignment = Value
            End If
        End Set
    End Property

    Public WriteOnly Property Column_Italic(ByVal iIndex As Short) As Boolean
        Set(ByVal Value As Boolean)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.bItalic = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Picture width in inches for pictures placed in this column's cells; AddColumn's default is
    ''' 1.
    ''' </summary>
    Public WriteOnly Property Column_PicWidth(ByVal iIndex As Short) As Single
        Set(ByVal Value As Single)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.nPicWidth = Value
            End If
        End Set
    End Property


    Public WriteOnly Property Column_PicHeight(ByVal iIndex As Short) As Single
        Set(ByVal Value As Single)
            If VerifyIndex(iIndex) Then
                muColInfo(iIndex).uFormatInfo.nPicHeight = Value
            End If
        End Set
    End Property


    Public WriteOnly Property LeftMargin() As Single
        'set left margin in inches
        Set(ByVal Value As Single)
            mnLeftMargin = Value
        End Set
    End Property

    ''' <summary>
    ''' Should be one character: SendDataToTable strips only the last character of the built text as
    ''' the trailing separator, and cell text containing the separator is split into extra cells.
    ''' </summary>
    Public WriteOnly Property DefaultSeparator() As String
        Set(ByVal Value As String)
            msDefaultSeparator = Value
        End Set
    End Property


    Public WriteOnly Property RightMargin() As Single
        'set right margin
        Set(ByVal Value As Single)
            mnRightMargin = Value
        End Set
    End Property


    Public WriteOnly Property Orientation() As Short
        'set orientation to 0 for portrait and 1 for landscape
        Set(ByVal Value As Short)
            miOrientation = Value
        End Set
    End Property


    Public WriteOnly Property TopMargin() As Single
        'set top margin in inches
        Set(ByVal Value As Single)
            mnTopMargin = Value
        End Set
    End Property
    Public WriteOnly Property HeadingFormat() As Boolean
        Set(ByVal Value As Boolean)
            mbHeadingFormat = Value
        End Set
    End Property
    Public WriteOnly Property BottomMargin() As Single
        'set bottom margin in inches
        Set(ByVal Value As Single)
            mnBottomMargin = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing before InitWord and after EndWord.
    ''' </summary>
    Public ReadOnly Property WrdApp() As word.Application
        Get
            WrdApp = mwrdApp
        End Get
    End Property

    Public ReadOnly Property WrdDoc() As word.Document
        Get
            WrdDoc = mwrdDoc
        End Get
    End Property
    ''' <summary>
    ''' Read by EndWord: "F" saves to ReportFileName and quits Word, "I" prints and closes the
    ''' document, and any other value, including the empty default, shows a print preview.
    ''' </summary>
    Public WriteOnly Property OutPutMode() As String
        Set(ByVal value As String)
            msOutPutmode = value
        End Set
    End Property
    Public WriteOnly Property OutTextToWord_FontSize() As Single
        'default format for next out to text
        Set(ByVal Value As Single)
            muFormatInfo.nSize = Value
        End Set
    End Property

    Public WriteOnly Property OutTextToWord_Bold() As Boolean
        'default format for next out to text
        Set(ByVal Value As Boolean)
            muFormatInfo.bBold = Value
        End Set
    End Property

    Public WriteOnly Property OutTextToWord_Italic() As Boolean
        'default format for next out to text
        Set(ByVal Value As Boolean)
            muFormatInfo.bItalic = Value
        End Set
    End Property

    Public WriteOnly Property OutTextToWord_Color() As Integer
        'default format for next out to text
        Set(ByVal Value As Integer)
            muFormatInfo.lColor = Value
        End Set
    End Property

    Public WriteOnly Property OutTextToWord_Alignment() As Short
        'default format for next out to text
        Set(ByVal Value As Short)
            muFormatInfo.iAlignment = Value
        End Set
    End Property

    Public WriteOnly Property PrintColHeaders() As Boolean
        Set(ByVal Value As Boolean)
            mbPrintColHeaders = Value
        End Set
    End Property
    ''' <summary>
    ''' Valid indexes are 1 to miColCt; with 3 columns, 0 and 4 both return False.
    ''' </summary>
    Private Function VerifyIndex(ByRef iIndex As Short) As Boolean
        'verify that index given for cols is valid
        Dim bValid As Boolean = True

        If iIndex > 0 And iIndex <= miColCt Then
            bValid = True
        Else
            bValid = False
        End If

        VerifyIndex = bValid
    End Function

    ''' <summary>
    ''' Uses TypeName rather than a type check: a live Word application reports "Application" and is
    ''' ready; a plain "Object" is probed by reading its Name, where a busy-server error or no error
    ''' means busy and any other error means not created; every other type name, including
    ''' "Nothing", means not created.
    ''' </summary>
    Public Function GetServerStatus(ByVal objApp As Object) As ServerStatus
        'get status of objApp variable
        'args: objApp object variable

        Dim sTypeName As String
        Dim sName As String
        sTypeName = TypeName(objApp)
        If sTypeName = TYPENAME_APPLICATION Then
            'no error
            GetServerStatus = ServerStatus.ServerIsReady

        ElseIf sTypeName = TYPENAME_OBJECT Then
            ' The probe may raise a COM error, so errors are captured in Err instead of ending the
            ' function.
            On Error Resume Next
            sName = objApp.Name
            If Err.Number = ERR_SERVER_BUSY Or Err.Number = 0 Then
                'coming up the creating system
                GetServerStatus = ServerStatus.ServerIsBusy
            Else
                GetServerStatus = ServerStatus.ServerNotCreated
            End If
        Else
            GetServerStatus = ServerStatus.ServerNotCreated
        End If
    End Function
    ''' <summary>
    ''' Must run before any writing method. Applies the page settings set beforehand, saves and
    ''' turns off spelling and grammar checking, and turns off screen updating, which EndWord turns
    ''' back on.
    ''' </summary>
    Public Sub InitWord()
        'create new object for word
        Dim oWordApp As New word.Application
        Dim oWordApp2 As New word.Application
        ' From here any error jumps to InitErr, which creates Word through CreateObject and
        ' resumes with the statement after the one that failed.
        On Error GoTo InitErr
        mwrdApp = oWordApp
        ' The fallback creation by ProgID runs only when the object made with New is not
        ' recognised as a ready or busy Word application.
        If GetServerStatus(mwrdApp) = ServerStatus.ServerNotCreated Then
            mwrdApp = Nothing
            mwrdApp = CreateObject("Word.Application.9")
        End If

        ' Errors after this point are no longer redirected to InitErr and propagate to the caller.
        On Error GoTo 0

        mwrdApp.Visible = True

        ' Every later write goes to this new document; the window stays minimized while the report
        ' is built.
        mwrdDoc = mwrdApp.Documents.Add()
        mwrdApp.WindowState = word.WdWindowState.wdWindowStateMinimize

        With mwrdDoc.PageSetup
            .Orientation = miOrientation
            ' InchesToPoints converts at 72 points per inch, so the default 8.5 by 11 inch page
            ' becomes 612 by 792 points.
            .PageWidth = mwrdApp.InchesToPoints(mnPageWidth)
            .PageHeight = mwrdApp.InchesToPoints(mnPageHeight)
            .LeftMargin = mwrdApp.InchesToPoints(mnLeftMargin)
            .RightMargin = mwrdApp.InchesToPoints(mnRightMargin)
            .TopMargin = mwrdApp.InchesToPoints(mnTopMargin)
            .RightMargin = mwrdApp.InchesToPoints(mnRightMargin)
            .BottomMargin = mwrdApp.InchesToPoints(mnBottomMargin)
        End With

        mwrdApp.ActiveWindow.View.TableGridlines = False  'set to true for debug only

        'Test whether the Grammar checker is turned on.
        mbSpellSetting = mwrdApp.Options.CheckSpellingAsYouType
        mbGrammarSetting = mwrdApp.Options.CheckGrammarAsYouType

        'Turn off the Grammar Checker and Spelling Checker.
        With mwrdApp.Options
            .CheckSpellingAsYouType = False
            .CheckGrammarAsYouType = False
        End With

        'turn off screen updating
        mwrdApp.ScreenUpdating = False

        'set defaults
        muFormatInfo.sFont = "Arial"
        ' Text defaults are 10-point, regular, black and left-aligned; pictures default to half an
        ' inch here but to one inch in AddColumn.
        muFormatInfo.nSize = 10
        muFormatInfo.bBold = False
        muFormatInfo.bItalic = False
        ' ToOle turns the .NET colour into the OLE colour value that Word's Font.Color takes.
        muFormatInfo.lColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)
        muFormatInfo.iAlignment = 0   'left
        muFormatInfo.nPicHeight = 0.5
        muFormatInfo.nPicWidth = 0.5
        ' Keeps the normal path from falling into the error handler below.
        Exit Sub
InitErr:
        ' Reached only from errors raised before On Error GoTo 0; Resume Next continues after the
        ' failing statement, so setup goes on with the newly created object.
        mwrdApp = CreateObject("Word.Application.9")
        Resume Next
    End Sub


    ''' <summary>
    ''' Appends sText at the end of the current line in the main text, header or footer, formatted
    ''' with muFormatInfo; with bSameLine True the next call continues the same paragraph, otherwise
    ''' a new paragraph is started. Does nothing before InitWord.
    ''' </summary>
    Public Sub OutTextToWord(ByVal sText As String, ByVal iDataType As ReportDataType, _
            ByVal bSameLine As Boolean)
        'send text to print.
        Try
            If mwrdApp Is Nothing Then Exit Sub
            If iDataType = ReportDataType.Header Then
                'select header or footer view, inactivate other panes
                mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                    word.WdSeekView.wdSeekCurrentPageHeader
            ElseIf iDataType = ReportDataType.Footer Then
                mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                    word.WdSeekView.wdSeekCurrentPageFooter
            End If

            With mwrdApp.Selection
                ' Moves the insertion point to the end of the line so the text is appended rather
                ' than inserted mid-line.
                .EndKey(Unit:=word.WdUnits.wdLine)
                ' InsertAfter extends the selection over the new text, so the font settings below
                ' apply to just that text, while the alignment applies to its whole paragraph.
                .InsertAfter(sText)
                .Font.Name = muFormatInfo.sFont
                .Font.Size = muFormatInfo.nSize
                .Font.Bold = muFormatInfo.bBold
                .Font.Italic = muFormatInfo.bItalic
                .Font.Color = muFormatInfo.lColor
                .ParagraphFormat.Alignment = muFormatInfo.iAlignment
                ' Collapses to the end so the next insert follows the formatted text.
                .EndKey()
            End With

            If bSameLine = False Then
                mwrdApp.Selection.TypeParagraph()
            End If
            ' Later writes and tables expect the main document view, so the header or footer is
            ' always left before returning.
            If iDataType = ReportDataType.Header Or iDataType = ReportDataType.Footer Then
                'make sure undeged to main view as well as header or footer
                mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                    word.WdSeekView.wdSeekMainDocument
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Begins a new column definition; AddColumn must follow once per column before the Column_*
    ''' setters and SendDataToTable, since both ignore columns that do not exist yet.
    ''' </summary>
    Public Sub StartTable()
        'initializations for new table
        Erase muColInfo
        ReDim muColInfo(0)
        miColCt = 0
        mbHeadingFormat = False
    End Sub

    ''' <summary>
    ''' Adds the next column at index miColCt + 1 with defaults: 0.5 inch wide, 10-point Arial,
    ''' black, left-aligned, with 1 by 1 inch pictures.
    ''' </summary>
    Public Sub AddColumn()
        Try

            miColCt = miColCt + 1
            ' Preserve keeps the earlier columns' settings while the array grows by one slot.
            ReDim Preserve muColInfo(miColCt)
            With muColInfo(miColCt)
                .nWidth = 0.5
                .uFormatInfo.sFont = "Arial"
                .uFormatInfo.bBold = False
                .uFormatInfo.bItalic = False
                .uFormatInfo.iAlignment = 0   'left
                .uFormatInfo.lColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)
                .uFormatInfo.nSize = 10
                .uFormatInfo.nPicHeight = 1
                .uFormatInfo.nPicWidth = 1
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a table at the end of the main text, header or footer from a zero-based
    ''' two-dimensional array. With no Word session or no columns it returns at once, and it writes
    ''' nothing when the second dimension does not hold exactly miColCt entries. The cells are
    ''' joined into one separated string that Word converts into a table; each cell is then
    ''' formatted from its column, and picture markers are replaced by pictures.
    ''' </summary>
    Public Sub SendDataToTable(ByVal vTableData As Object, ByVal iDataType As ReportDataType, ByVal bPrintTableBorder As Boolean)
        'args:	vTableData	var		two dimensional array of data to print

        Dim i As Short
        Dim j As Short
        Dim iLowestRow As Short  'lowest index of row array
        Dim iHighestRow As Short  'highest index of row array
        Dim iLowestCol As Short  'lowest index of col array
        Dim iHighestCol As Short  'highest index of col array
        Dim wrdTable As word.Table
        Dim wrdRow As word.Row
        Dim wrdCell As word.Cell
        Dim nWidth As Single  'width to set in points
        Dim nHeight As Single  'height to set in points
        Dim sCellText As String
        Dim vPasteText As Object
        Dim iDelminatorPos As Short
        Dim bTableSplit As Boolean
        Dim iEndCharPos As Short
        Dim bAborted As Boolean
        Dim sData As String
        Dim sTextToPrint As String   'text to paste into word including commas indicating col separation
        Dim bSelectionResult As Boolean  'result of undo selection command
        If mwrdApp Is Nothing Or mwrdDoc Is Nothing Or miColCt = 0 Then
            Exit Sub
        End If
        If iDataType = ReportDataType.Header Then
            'select header or footer view, inactivate other panes
            mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                word.WdSeekView.wdSeekCurrentPageHeader
        ElseIf iDataType = ReportDataType.Footer Then
            mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                word.WdSeekView.wdSeekCurrentPageFooter
        End If

        miColumnsPerInch = 10  'number of characters per inch of data
        iLowestRow = 0
        iHighestRow = UBound(vTableData, 1)
        iLowestCol = 0
        iHighestCol = UBound(vTableData, 2)
        ' Example: three columns need UBound(vTableData, 2) = 2; if it is 3 instead, nothing is
        ' written.
        If miColCt <> iHighestCol + 1 Then
            'columns don't match, not allowed
            If iDataType = ReportDataType.Header Or iDataType = ReportDataType.Footer Then
                'return to main view from header or footer if we left it
                mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                    word.WdSeekView.wdSeekMainDocument
            End If
            Exit Sub
        End If
        If msDefaultSeparator = "" Then
            msDefaultSeparator = ";"
        End If

        sTextToPrint = ""
        ' With PrintColHeaders the captions come first, so they make the table's first row.
        If mbPrintColHeaders Then
            For j = 1 To miColCt
                sTextToPrint = sTextToPrint & muColInfo(j).sCaption & msDefaultSeparator
            Next
        End If
        'put text to be printed to var string
        For i = iLowestRow To iHighestRow
            For j = iLowestCol To iHighestCol
                ' A cell containing "#picture#" anywhere is replaced by a marker holding its array
                ' position, such as "#picture#2,1#" for row 2, column 1, so the picture path never
                ' goes through the text conversion.
                If InStr(vTableData(i, j), "#picture#") = 0 Then
                    sTextToPrint = sTextToPrint & vTableData(i, j) & msDefaultSeparator
                Else
                    sTextToPrint = sTextToPrint & "#picture#" & i & "," & j & "#" & _
                            msDefaultSeparator
                End If
            Next
        Next

        'append text to doc
        mwrdApp.Selection.EndKey(Unit:=word.WdUnits.wdStory)
        ' When the document already ends inside a table, the split gives a paragraph outside it to
        ' insert into; bTableSplit records this so the extra character is deleted after
        ' conversion.
        If mwrdApp.Selection.Information(word.WdInformation.wdWithInTable) Then
            'already in table, add new row at end of table
            mwrdApp.Selection.SplitTable()
            bTableSplit = True
        Else
            mwrdApp.Selection.TypeParagraph()
        End If

        sTextToPrint = Left(sTextToPrint, Len(sTextToPrint) - 1)  'strip last trailing delimiter

        ' Line breaks inside cells become "#ENTER#", so the inserted text stays a single paragraph
        ' for the conversion; "a" & vbCrLf & "b" becomes "a#ENTER#b" and is restored per cell
        ' below.
        j = InStr(sTextToPrint, vbCrLf)
        Do While j > 0
            sTextToPrint = Left(sTextToPrint, j - 1) & "#ENTER#" & Mid(sTextToPrint, j + 2)
            j = InStr(sTextToPrint, vbCrLf)
        Loop
        mwrdApp.Selection.InsertAfter(sTextToPrint)

        'convert tabbed text into table
        mwrdApp.DefaultTableSeparator = msDefaultSeparator

        ' NumColumns fixes the row length, which is why the text needs no row markers.
        wrdTable = mwrdApp.Selection.ConvertToTable(Separator:=word.WdTableFieldSeparator.wdSeparateByDefaultListSeparator, NumColumns:=miColCt)


        ' From here to the end of the method any Word error is skipped and execution goes on with
        ' the next statement.
        On Error Resume Next
        mwrdApp.Selection.Tables(1).Select()
        ' Applies Word's built-in "Table Grid" style; borders are removed later when
        ' bPrintTableBorder is False.
        mwrdApp.Selection.Tables(1).Style = "Table Grid"

        'move to end of table
        mwrdApp.Selection.EndKey(Unit:=word.WdUnits.wdRow)

        'select last row in table
        mwrdApp.Selection.SelectRow()
        wrdRow = mwrdApp.Selection.Rows(1)

        mwrdApp.Selection.Tables(1).Select()

        'set column widths
        For j = 1 To miColCt
            ' Example: a column width of 1.25 inches becomes 90 points.
            mwrdApp.Selection.Tables(1).Columns(j).Width = mwrdApp.InchesToPoints(muColInfo(j).nWidth)
        Next

        ' Each cell gets its column's format and its "#ENTER#" markers back as line breaks; a
        ' "#picture#row,col#" cell gets the picture whose path follows "#picture#" in
        ' vTableData(row, col), at its column's picture size in inches.
        For i = 1 To wrdTable.Rows.Count
            For j = 1 To miColCt
                wrdCell = wrdTable.Cell(i, j)
                ' A cell's Range.Text ends with the two-character end-of-cell mark, so cutting two
                ' characters leaves the visible text.
                sCellText = Left(wrdCell.Range.Text, Len(wrdCell.Range.Text) - 2)  'without the end-of-cell mark
                ' Each vbCr starts a new paragraph inside the same cell.
                If InStr(sCellText, "#ENTER#") > 0 Then wrdCell.Range.Text = Replace(sCellText, "#ENTER#", vbCr)
                With muColInfo(j).uFormatInfo
                    wrdCell.Range.Font.Name = .sFont
                    wrdCell.Range.Font.Size = .nSize
                    wrdCell.Range.Font.Bold = .bBold
                    wrdCell.Range.Font.Italic = .bItalic
                    wrdCell.Range.Font.Color = .lColor
                    wrdCell.Range.ParagraphFormat.Alignment = .iAlignment
                    ' The picture size comes from the column, so all pictures in one column share
                    ' a size.
                    nWidth = mwrdApp.InchesToPoints(.nPicWidth)
                    nHeight = mwrdApp.InchesToPoints(.nPicHeight)
                End With
                If Left(sCellText, 9) = "#picture#" Then
                    ' For "#picture#2,1#", Mid from position 10 gives "2,1#" and Val stops at the
                    ' comma, giving row 2; the text after the comma gives column 1.
                    sData = vTableData(Val(Mid(sCellText, 10)), Val(Mid(sCellText, InStr(sCellText, ",") + 1)))
                    wrdCell.Range.Text = ""
                    ' The picture file is the text after "#picture#" in the original array cell;
                    ' it is added inline in place of the cleared marker, at the column's size in
                    ' points.
                    With wrdCell.Range.InlineShapes.AddPicture(Mid(sData, InStr(sData, "#picture#") + 9))
                        .Width = nWidth
                        .Height = nHeight
                    End With
                End If
            Next
        Next

        ' Applies to the rows in the current selection; the flag is then cleared, so the next
        ' table has no heading rows unless HeadingFormat is set again.
        mwrdApp.Selection.Rows.HeadingFormat = mbHeadingFormat
        mbHeadingFormat = False
        If bPrintTableBorder = False Then
            ' Removes every outer and inner border and the shadow of the last table in the
            ' selection.
            With mwrdApp.Selection.Tables(mwrdApp.Selection.Tables.Count)

                .Borders(word.WdBorderType.wdBorderLeft).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderRight).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderTop).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderBottom).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderHorizontal).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderVertical).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders.Shadow = False
            End With
        End If
        'reset columns, since by deleting row, reset
        mwrdApp.Selection.Tables(1).Select()
        ' Moves to the start of the current row and, when its vertical position on the page is not
        ' 18, one line up; this decides where the deletion below takes place.
        If mwrdApp.Selection.Information(word.WdInformation.wdWithInTable) Then
            mwrdApp.Selection.HomeKey(Unit:=word.WdUnits.wdRow)
            If mwrdApp.Selection.Information(word.WdInformation.wdVerticalPositionRelativeToPage) <> 18 Then
                mwrdApp.Selection.MoveUp(Unit:=word.WdUnits.wdLine, Count:=1, Extend:=word.WdMovementType.wdMove)
            End If

        End If
        ' Deletes one character when the cursor ended outside a table or the table was split; a
        ' cursor inside an unsplit table deletes nothing.
        If Not mwrdApp.Selection.Information(word.WdInformation.wdWithInTable) Or _
                bTableSplit Then
            mwrdApp.Selection.Delete(Unit:=word.WdUnits.wdCharacter, Count:=1)
        End If
        ' Borders are removed again after the cursor has moved, this time only if the selection
        ' still lies in a table.
        If (bPrintTableBorder = False) And mwrdApp.Selection.Tables.Count > 0 Then
            With mwrdApp.Selection.Tables(mwrdApp.Selection.Tables.Count)
                .Borders(word.WdBorderType.wdBorderLeft).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderRight).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderTop).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderBottom).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderHorizontal).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders(word.WdBorderType.wdBorderVertical).LineStyle = word.WdLineStyle.wdLineStyleNone
                .Borders.Shadow = False
            End With
        End If

        ' Leaves the insertion point at the end of the story so the next write follows the table.
        mwrdApp.Selection.EndKey()
        mwrdApp.Selection.EndKey(Unit:=word.WdUnits.wdStory)  'move to end of last row
        If iDataType = ReportDataType.Header Or iDataType = ReportDataType.Footer Then
            'return to main view from header or footer if we left it
            mwrdApp.ActiveWindow.ActivePane.View.SeekView = _
                word.WdSeekView.wdSeekMainDocument
        End If
        ' Clears bold and italic at the insertion point so text typed after the table does not
        ' take on the last cell's style.
        mwrdApp.Selection.Font.Bold = 0
        mwrdApp.Selection.Font.Italic = 0
    End Sub

    ''' <summary>
    ''' Ends the Word session started by InitWord. Puts the insertion point at the end, restores the
    ''' spelling and grammar options and screen updating, and shows Word. It then saves, prints or
    ''' previews according to OutPutMode and drops both references.
    ''' </summary>
    Public Sub EndWord()
        'turn on spell checking on the UI
        'turn on screenupdating
        ' Purpose:  Restores defaults
        Try

            If mwrdApp Is Nothing Then Exit Sub
            With mwrdApp.Selection
                If .Information(word.WdInformation.wdWithInTable) Then
                    'some status variables are changed if it ends with a table
                    'eg wordinfo(wdwithintable) keeps returning a true after inserting a table
                    'putting user at the end of the file
                    .EndKey(word.WdUnits.wdRow)
                    .MoveRight(word.WdUnits.wdCell)

                Else
                    .EndKey(Unit:=word.WdUnits.wdLine)
                End If
                ' Extends the selection to the end of the story; it is collapsed again by the
                ' EndKey after Activate.
                .EndKey(Unit:=word.WdUnits.wdStory, Extend:=word.WdMovementType.wdExtend)
            End With


            'restore settings for spelling/grammar
            With mwrdApp.Options
                .CheckSpellingAsYouType = mbSpellSetting
                .CheckGrammarAsYouType = mbGrammarSetting
            End With

            'turn on screenupdating
            mwrdApp.ScreenUpdating = True
            'show the app before handing over control to the user
            mwrdApp.Visible = True
            mwrdApp.Activate()
            mwrdApp.Selection.EndKey(Unit:=word.WdUnits.wdStory)

            ' ReportFileName must be set before EndWord for this mode, since it is the SaveAs
            ' path; Word is then quit without saving again.
            If msOutPutmode = "F" Then
                'save as file
                mwrdDoc.SaveAs(msReportFileName)
                ' The casts to _Document and _Application select the Close and Quit methods, whose
                ' names the interop types also use for events.
                CType(mwrdDoc, word._Document).Close()
                mwrdDoc = Nothing

                CType(mwrdApp, word._Application).Quit(word.WdSaveOptions.wdDoNotSaveChanges)

                mwrdApp = Nothing
            ElseIf msOutPutmode = "I" Then
                'inmediate
                mwrdDoc.PrintOut()
                ' In immediate mode the document is closed without saving after printing, while
                ' Word itself keeps running.
                CType(mwrdDoc, word._Document).Close(word.WdSaveOptions.wdDoNotSaveChanges)
                mwrdDoc = Nothing

            Else
                'preview
                mwrdApp.Application.WindowState = word.WdWindowState.wdWindowStateMaximize
                ' In preview mode the document stays open in a maximized window for the user.
                mwrdDoc.PrintPreview()
                mwrdApp.ActiveWindow.ActivePane.View.Zoom.Percentage = 100

            End If
            ' In every mode the references are cleared here, so a Word instance left open for
            ' preview or after printing is no longer controlled by this class.
            mwrdDoc = Nothing
            mwrdApp = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Draws a horizontal rule across the text width at the current position. A borderless one-cell
    ''' table with an exact row height of 0.01 inch (0.72 point) holds the position in the text
    ''' flow. A line shape then runs from the left margin to the page width minus the right margin,
    ''' at the selection's vertical position on the page.
    ''' </summary>
    Public Sub InsertLine()
        'insert a line on the report
        'PURPOSE:	insert a line on the report
        Dim nLeftLimit As Single
        Dim nRightLimit As Single
        Try
            If mwrdApp Is Nothing Then Exit Sub
            With mwrdApp.Selection
                mwrdDoc.Tables.Add(mwrdApp.Selection.Range, 1, 1, word.WdDefaultTableBehavior.wdWord9TableBehavior, word.WdAutoFitBehavior.wdAutoFitFixed)
                With mwrdApp.Selection.Tables.Item(1)
                    .Borders(word.WdBorderType.wdBorderLeft).LineStyle = word.WdLineStyle.wdLineStyleNone
                    .Borders(word.WdBorderType.wdBorderRight).LineStyle = word.WdLineStyle.wdLineStyleNone
                    .Borders(word.WdBorderType.wdBorderTop).LineStyle = word.WdLineStyle.wdLineStyleNone
                    .Borders(word.WdBorderType.wdBorderBottom).LineStyle = word.WdLineStyle.wdLineStyleNone
                    .Borders(word.WdBorderType.wdBorderDiagonalDown).LineStyle = word.WdLineStyle.wdLineStyleNone
                    .Borders(word.WdBorderType.wdBorderDiagonalUp).LineStyle = word.WdLineStyle.wdLineStyleNone
                    .Borders.Shadow = False
                End With
                'set height to minimum
                If mwrdApp.Selection.Information(word.WdInformation.wdWithInTable) = True Then
                    mwrdApp.Selection.SelectRow()
                    mwrdApp.Selection.Rows.HeightRule = word.WdRowHeightRule.wdRowHeightExactly
                    mwrdApp.Selection.Rows.Height = mwrdApp.InchesToPoints(0.01)
                End If
                nLeftLimit = mwrdDoc.PageSetup.LeftMargin
                ' With the default 8.5-inch page and 0.5-inch margins, the line runs from 36 to
                ' 576 points.
                nRightLimit = mwrdDoc.PageSetup.PageWidth - mwrdDoc.PageSetup.RightMargin

                mwrdDoc.Shapes.AddLine(nLeftLimit, mwrdApp.Selection.Information(word.WdInformation.wdVerticalPositionRelativeToPage), _
                        nRightLimit, mwrdApp.Selection.Information(word.WdInformation.wdVerticalPositionRelativeToPage)).Select()

                ' Positions are measured from the page, matching the page-relative coordinates
                ' passed to AddLine.
                mwrdApp.Selection.ShapeRange.RelativeVerticalPosition = word.WdRelativeVerticalPosition.wdRelativeVerticalPositionPage
                ' Collapsing leaves the shape and returns to a text insertion point, so the row
                ' height can be set again below.
                mwrdApp.Selection.Collapse()


                'set height to minimum
                If mwrdApp.Selection.Information(word.WdInformation.wdWithInTable) = True Then
                    mwrdApp.Selection.SelectRow()
                    mwrdApp.Selection.Rows.HeightRule = word.WdRowHeightRule.wdRowHeightExactly
                    mwrdApp.Selection.Rows.Height = mwrdApp.InchesToPoints(0.01)
                End If
                ' Later writes continue after the rule.
                mwrdApp.Selection.EndKey(Unit:=word.WdUnits.wdStory)
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Writes sText followed by a PAGE field in the current page's header or footer, or at the end
    ''' of the main text for Detail. It then aligns that paragraph with iAlignment and returns to
    ''' the main document. Screen updating is left on.
    ''' </summary>
    Public Sub InsertPageNo(ByVal sText As String, ByVal iAlignment As Short, ByVal iDataType As ReportDataType, ByVal bSameLine As Boolean)
        Try
            If mwrdApp Is Nothing Then Exit Sub
            mwrdApp.ScreenUpdating = True
            ' A split window is reduced to one pane, so the active pane used below covers the
            ' whole window.
            If mwrdApp.ActiveWindow.View.SplitSpecial <> word.WdSpecialPane.wdPaneNone Then
                mwrdApp.ActiveWindow.Panes(2).Close()
            End If

            'go to page header along with main document
            If mwrdApp.ActiveWindow.ActivePane.View.Type = word.WdViewType.wdNormalView Or _
                mwrdApp.ActiveWindow.ActivePane.View.Type = word.WdViewType.wdOutlineView Then
                ' Seeking the header or footer is done in print layout, so normal and outline
                ' views are switched first.
                mwrdApp.ActiveWindow.ActivePane.View.Type = word.WdViewType.wdPrintView
            End If

            If iDataType = ReportDataType.Header Then
                mwrdApp.ActiveWindow.ActivePane.View.SeekView = word.WdSeekView.wdSeekCurrentPageHeader
            ElseIf iDataType = ReportDataType.Footer Then
                mwrdApp.ActiveWindow.ActivePane.View.SeekView = word.WdSeekView.wdSeekCurrentPageFooter
            End If

            'finish add text
            mwrdApp.Selection.EndKey(Unit:=word.WdUnits.wdStory)
            mwrdApp.Selection.TypeText(sText)
            mwrdApp.WindowState = word.WdWindowState.wdWindowStateMaximize
            With mwrdApp.Selection.Fields

                ' The PAGE field is added at the insertion point after sText, so "Page " shows as
                ' "Page 3" on the third page.
                .Add(mwrdApp.Selection.Range, word.WdFieldType.wdFieldPage)
            End With

            ' 0 left, 1 centered, 2 right, the same values as FormatInfo.iAlignment.
            mwrdApp.Selection.Paragraphs.Alignment = iAlignment
            If bSameLine = False Then
                mwrdApp.Selection.TypeParagraph()
            End If
            'go back to main document
            mwrdApp.ActiveWindow.ActivePane.View.SeekView = word.WdSeekView.wdSeekMainDocument
            ' Word returns to minimized, as InitWord left it.
            mwrdApp.WindowState = word.WdWindowState.wdWindowStateMinimize
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the contents of sDocFile at the selection, passing no range, no conversion prompt,
    ''' no link and not as an attachment; screen updating stays on afterwards.
    ''' </summary>
    Public Sub InsertAFile(ByVal sDocFile As String)
        'insert sDocFile into the current selection
        Try
            If mwrdApp Is Nothing Then Exit Sub
            mwrdApp.ScreenUpdating = True
            mwrdApp.Selection.InsertFile(sDocFile, "", False, False, False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Defaults are an 8.5 by 11 inch page, half-inch margins and an empty output mode, which
    ''' EndWord treats as preview; orientation starts at 0.
    ''' </summary>
    Public Sub New()
        'set defaults
        msOutPutmode = ""
        mnPageWidth = 8.5
        mnPageHeight = 11
        mnLeftMargin = 0.5
        mnRightMargin = 0.5
        mnBottomMargin = 0.5
        mnTopMargin = 0.5
    End Sub

End Class
