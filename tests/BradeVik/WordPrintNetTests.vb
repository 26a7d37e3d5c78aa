Imports BradeVik
Imports ReportDataType = BradeVik.cWordPrintNet.ReportDataType

''' <summary>
''' Reports through cWordPrintNet into the Word stand-in, saved with OutPutMode "F" and read back.
''' </summary>
<Collection("Word")>
Public Class WordPrintNetTests

    ''' <summary>
    ''' The report is written to a uniquely named temporary file through OutPutMode "F" and EndWord.
    ''' The function returns the file's lines and deletes the file even if reading fails.
    ''' </summary>
    Private Shared Function SaveReport(ByVal oReport As cWordPrintNet) As String()
        ' A GUID in "N" format is 32 hex digits with no hyphens, so each call gets its own file
        ' name.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "WordReport" & Guid.NewGuid().ToString("N") & ".txt")

        oReport.ReportFileName = sFile
        oReport.OutPutMode = "F"
        ' EndWord finishes the report. In mode "F" it writes to ReportFileName, so both must be
        ' set before this call.
        oReport.EndWord()
        Try
            Return File.ReadAllLines(sFile)
        Finally
            File.Delete(sFile)
        End Try
    End Function

    <Fact>
    Public Sub ReportHoldsHeaderTextTableAndFooter()
        Dim oReport As New cWordPrintNet
        Dim sInsert As String = Path.GetTempFileName()

        ' The insert file holds two lines, each ending in CRLF.
        File.WriteAllText(sInsert, "Inserted one" & vbCrLf & "Inserted two" & vbCrLf)
        oReport.InitWord()
        oReport.OutTextToWord("Stock report", ReportDataType.Header, False)
        oReport.OutTextToWord("Opening", ReportDataType.Detail, False)
        oReport.StartTable()
        oReport.AddColumn()
        oReport.AddColumn()
        oReport.Column_Caption(1) = "Item"
        oReport.Column_Width(2) = 1.5
        oReport.Column_Bold(2) = True
        oReport.SendDataToTable(New Object(,) {{"Bolt", "12"}, {"Nut", "30"}}, ReportDataType.Detail, False)
        oReport.InsertLine()
        oReport.InsertAFile(sInsert)
        oReport.OutTextToWord("Closing", ReportDataType.Detail, False)
        oReport.InsertPageNo("Page ", 2, ReportDataType.Footer, False)
        oReport.OutTextToWord("Footer text", ReportDataType.Footer, False)
        ' The insert file is deleted before the save, yet its lines appear in the output, so
        ' InsertAFile has taken its content by this point.
        File.Delete(sInsert)

        ' Each table row comes out as one line with its cells tab-separated. The caption "Item"
        ' appears nowhere because column headers are not printed here. InsertPageNo writes its
        ' prefix "Page " followed by the number 1.
        Assert.Equal(New String() {"Stock report", "", "Opening", "Bolt" & vbTab & "12", "Nut" & vbTab & "30", "", _
            "Inserted one", "Inserted two", "Closing", "", "Page 1", "Footer text"}, SaveReport(oReport))
    End Sub

    <Fact>
    Public Sub TableOfOtherWidthIsRefusedAndViewReturnsToBody()
        Dim oReport As New cWordPrintNet

        oReport.InitWord()
        oReport.StartTable()
        oReport.AddColumn()
        oReport.AddColumn()
        ' Each row here carries three values for a two-column table, so the table is refused. None
        ' of its content reaches the output, and the following Detail text still lands in the
        ' body.
        oReport.SendDataToTable(New Object(,) {{"a", "b", "c"}}, ReportDataType.Header, False)
        oReport.OutTextToWord("Body", ReportDataType.Detail, False)

        Assert.Equal(New String() {"Body"}, SaveReport(oReport))
    End Sub

    <Fact>
    Public Sub TableKeepsSeparatorLineBreaksPicturesCaptionsAndColumnFormats()
        Dim oReport As New cWordPrintNet
        Dim sPicture As String = Path.Combine(Path.GetTempPath(), "Logo" & Guid.NewGuid().ToString("N") & ".png")

        Call New Bitmap(4, 4).Save(sPicture, Imaging.ImageFormat.Png)
        oReport.InitWord()
        ' With "|" as the separator, the semicolon in "Smith; John" stays inside one cell.
        oReport.DefaultSeparator = "|"
        oReport.PrintColHeaders = True
        oReport.StartTable()
        oReport.AddColumn()
        oReport.AddColumn()
        oReport.Column_Caption(1) = "Name"
        oReport.Column_Caption(2) = "Address"
        oReport.Column_Font(2) = "Courier New"
        oReport.Column_Fontsize(2) = 8
        oReport.Column_Bold(2) = True
        oReport.Column_Italic(2) = True
        oReport.Column_Color(2) = 255
        oReport.Column_Alignment(2) = 2
        oReport.Column_PicWidth(2) = 2
        oReport.Column_PicHeight(2) = 1.5
        ' With PrintColHeaders on, the captions form row 1, so the picture row is row 3. The CRLF
        ' inside the address becomes a second saved line. A "#picture#" prefix inserts the named
        ' file as a picture, which saves as its file name.
        oReport.SendDataToTable(New Object(,) {{"Smith; John", "1 High St" & vbCrLf & "Leeds"}, _
            {"Jones", "#picture#" & sPicture}}, ReportDataType.Detail, True)
        ' The table reference is taken while the report is still open, before SaveReport ends it.
        Dim oTable = oReport.WrdDoc.Tables(1)
        Dim asSaved() As String = SaveReport(oReport)
        File.Delete(sPicture)

        Assert.Equal(New String() {"Name" & vbTab & "Address", "Smith; John" & vbTab & "1 High St", "Leeds", _
            "Jones" & vbTab & Path.GetFileName(sPicture)}, asSaved)
        With oTable.Cell(3, 2).Range
            ' A picture width of 2 and height of 1.5 come back as 144 and 108, which is 72 per
            ' unit. The -1 values are the COM form of True for Bold and Italic, and the remaining
            ' formats come back as they were set.
            Assert.Equal(New Object() {144.0F, 108.0F, "Courier New", 8.0F, -1, -1, 255, 2}, New Object() {.InlineShapes(1).Width, _
                .InlineShapes(1).Height, .Font.Name, .Font.Size, .Font.Bold, .Font.Italic, .Font.Color, .ParagraphFormat.Alignment})
        End With
        With oTable.Cell(3, 1).Range
            ' Column 1 received no formats, so it keeps Arial, no bold and alignment 0. This shows
            ' that column formats apply to their own column only.
            Assert.Equal(New Object() {"Arial", 0, 0}, New Object() {.Font.Name, .Font.Bold, .ParagraphFormat.Alignment})
        End With
    End Sub

    <Fact>
    Public Sub EmptySeparatorFallsBackToSemicolon()
        Dim oReport As New cWordPrintNet

        oReport.InitWord()
        ' The separator is empty, yet "a" and "b" still land in separate cells.
        oReport.DefaultSeparator = ""
        oReport.StartTable()
        oReport.AddColumn()
        oReport.AddColumn()
        oReport.SendDataToTable(New Object(,) {{"a", "b"}}, ReportDataType.Detail, True)

        Assert.Equal(New String() {"a" & vbTab & "b"}, SaveReport(oReport))
    End Sub

End Class
