' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass (PrintPreview, PrintOut): lays a sheet's cells out on pages after
' its page setup (paper, orientation, margins, header, footer, page breaks) and draws them, into a
' preview window or onto the default printer.

Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>
''' The printed pages of some sheets. Coordinates are hundredths of an inch from the page's
''' top-left corner.
''' </summary>
Friend Class SheetPrinter

    ''' <summary>
    ''' One page: rows iFirstRow to iLastRow (1-based) of a sheet, with the sheet's used columns.
    ''' </summary>
    Private Class Page
        Friend Sheet As Worksheet
        Friend FirstRow As Integer
        Friend LastRow As Integer
    End Class

    Private moPages As New List(Of Page)

    Private Sub New(ByVal oSheets As List(Of Worksheet))
        For Each oSheet As Worksheet In oSheets
            AddPages(oSheet)
        Next
    End Sub

    Private Shared Function PageSizeOf(ByVal oSheet As Worksheet) As Size
        Dim oSize As Size
        Select Case oSheet.Sheet.PrintSetup.PaperSize
            Case CShort(XlPaperSize.xlPaperA4)
                oSize = New Size(827, 1169)
            Case CShort(XlPaperSize.xlPaperA3)
                oSize = New Size(1169, 1654)
            Case CShort(XlPaperSize.xlPaperLegal)
                oSize = New Size(850, 1400)
            ' Any paper size other than A4, A3 or Legal is laid out as Letter here, whereas Excel
            ' lays the page out on whatever paper size the sheet names.
            Case Else
                oSize = New Size(850, 1100)
        End Select
        If oSheet.Sheet.PrintSetup.Landscape Then
            oSize = New Size(oSize.Height, oSize.Width)
        End If
        Return oSize
    End Function

    Private Shared Function Margin(ByVal oSheet As Worksheet, ByVal eMargin As MarginType) As Integer
        Return CInt(oSheet.Sheet.GetMargin(eMargin) * 100)
    End Function

    ''' <summary>
    ''' Splits the used rows into pages by the room between the top and bottom margins and at
    ''' each page break.
    ''' </summary>
    Private Sub AddPages(ByVal oSheet As Worksheet)
        Dim oUsed As Range = oSheet.UsedRange
        Dim iLastRow As Integer = oUsed.Row + oUsed.Rows.Count - 1
        ' The page setup's print scaling (zoom or fit to pages) is not applied here, unlike Excel,
        ' which scales rows and columns by it before splitting them into pages.
        Dim iRoom As Integer = PageSizeOf(oSheet).Height - Margin(oSheet, MarginType.TopMargin) - Margin(oSheet, MarginType.BottomMargin)
        ' Only row breaks end a page here, while Excel also starts new pages at the sheet's column
        ' breaks.
        Dim oBreaks As New List(Of Integer)(oSheet.Sheet.RowBreaks)
        Dim oPage As Page = Nothing
        Dim dUsed As Double = 0
        Dim iRow As Integer
        For iRow = 1 To iLastRow
            Dim dHeight As Double = oSheet.RowHeightPoints(iRow) * 100 / 72
            If oPage Is Nothing OrElse (dUsed + dHeight > iRoom AndAlso iRow > oPage.FirstRow) Then
                oPage = New Page With {.Sheet = oSheet, .FirstRow = iRow}
                moPages.Add(oPage)
                dUsed = 0
            End If
            oPage.LastRow = iRow
            dUsed = dUsed + dHeight
            ' A break after 0-based row iRow - 1 ends the page with this row.
            If oBreaks.Contains(iRow - 1) Then
                oPage = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws page iPage (0-based): header, cells with their text, font, alignment and borders,
    ''' footer.
    ''' </summary>
    Private Sub DrawPage(ByVal g As Graphics, ByVal iPage As Integer)
        Dim oPage As Page = moPages(iPage)
        Dim oSheet As Worksheet = oPage.Sheet
        Dim oSize As Size = PageSizeOf(oSheet)
        Dim iLeft As Integer = Margin(oSheet, MarginType.LeftMargin)
        Dim iTop As Integer = Margin(oSheet, MarginType.TopMargin)
        Dim iRight As Integer = oSize.Width - Margin(oSheet, MarginType.RightMargin)
        Dim oUsed As Range = oSheet.UsedRange
        Dim iLastCol As Integer = oUsed.Column + oUsed.Columns.Count - 1
        Dim iRow As Integer
        Dim iCol As Integer

        g.FillRectangle(Brushes.White, 0, 0, oSize.Width, oSize.Height)
        Using oFont As New Drawing.Font("Arial", 10, GraphicsUnit.Point)
            DrawHeaderLine(g, oFont, oSheet, oSheet.Sheet.Header, iLeft, iRight, CInt(oSheet.Sheet.GetMargin(MarginType.HeaderMargin) * 100), iPage)
            DrawHeaderLine(g, oFont, oSheet, oSheet.Sheet.Footer, iLeft, iRight, oSize.Height - CInt(oSheet.Sheet.GetMargin(MarginType.FooterMargin) * 100) - oFont.Height, iPage)
        End Using

        Dim y As Double = iTop
        For iRow = oPage.FirstRow To oPage.LastRow
            Dim dHeight As Double = oSheet.RowHeightPoints(iRow) * 100 / 72
            Dim x As Double = iLeft
            For iCol = 1 To iLastCol
                Dim dWidth As Double = oSheet.ColumnWidthPoints(iCol) * 100 / 72
                Dim oCell As ICell = oSheet.GetCell(iRow, iCol)
                ' Columns that begin past the right margin are left off the page here, while Excel
                ' prints them on further pages.
                If oCell IsNot Nothing AndAlso x < iRight Then
                    DrawCell(g, oSheet, oCell, New RectangleF(CSng(x), CSng(y), CSng(dWidth), CSng(dHeight)))
                End If
                x = x + dWidth
            Next
            y = y + dHeight
        Next
    End Sub

    Private Shared Sub DrawCell(ByVal g As Graphics, ByVal oSheet As Worksheet, ByVal oCell As ICell, ByVal oRect As RectangleF)
        Dim oStyle As ICellStyle = oCell.CellStyle
        Dim oCellFont As IFont = oStyle.GetFont(oSheet.Workbook.Book)
        Dim eFontStyle As FontStyle = If(oCellFont.IsBold, FontStyle.Bold, FontStyle.Regular) Or If(oCellFont.IsItalic, FontStyle.Italic, FontStyle.Regular)
        Dim oTextRect As RectangleF = oRect
        For Each oArea As NPOI.SS.Util.CellRangeAddress In oSheet.Sheet.MergedRegions
            If oArea.FirstRow = oCell.RowIndex AndAlso oArea.FirstColumn = oCell.ColumnIndex Then
                oTextRect.Width = CSng(oSheet.ColumnLeft(oArea.LastColumn + 2) - oSheet.ColumnLeft(oArea.FirstColumn + 1)) * 100 / 72
            End If
        Next
        Using oFont As New Drawing.Font(oCellFont.FontName, CSng(Math.Max(1, oCellFont.FontHeightInPoints)), eFontStyle, GraphicsUnit.Point)
            Using oFormat As New StringFormat()
                Select Case oStyle.Alignment
                    Case NPOI.SS.UserModel.HorizontalAlignment.Center, NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
                        oFormat.Alignment = StringAlignment.Center
                    Case NPOI.SS.UserModel.HorizontalAlignment.Right
                        oFormat.Alignment = StringAlignment.Far
                    Case NPOI.SS.UserModel.HorizontalAlignment.General
                        ' General alignment puts numbers on the right, as Excel does.
                        If oCell.CellType = CellType.Numeric OrElse (oCell.CellType = CellType.Formula AndAlso oCell.CachedFormulaResultType = CellType.Numeric) Then
                            oFormat.Alignment = StringAlignment.Far
                        End If
                End Select
                ' Text always sits at the bottom of its cell here, whatever vertical alignment the
                ' style sets, unlike Excel, which follows that alignment.
                oFormat.LineAlignment = StringAlignment.Far
                If Not oStyle.WrapText Then
                    oFormat.FormatFlags = StringFormatFlags.NoWrap
                End If
                g.DrawString(oSheet.Workbook.DisplayText(oCell), oFont, Brushes.Black, oTextRect, oFormat)
            End Using
        End Using
        ' Every border is drawn as a thin black line here, whatever its line style or colour, and
        ' cell fill colours are not drawn, while Excel prints both as the style sets them.
        If oStyle.BorderLeft <> BorderStyle.None Then g.DrawLine(Pens.Black, oRect.Left, oRect.Top, oRect.Left, oRect.Bottom)
        If oStyle.BorderTop <> BorderStyle.None Then g.DrawLine(Pens.Black, oRect.Left, oRect.Top, oRect.Right, oRect.Top)
        If oStyle.BorderRight <> BorderStyle.None Then g.DrawLine(Pens.Black, oRect.Right, oRect.Top, oRect.Right, oRect.Bottom)
        If oStyle.BorderBottom <> BorderStyle.None Then g.DrawLine(Pens.Black, oRect.Left, oRect.Bottom, oRect.Right, oRect.Bottom)
    End Sub

    ''' <summary>
    ''' The left, centre and right parts of a header or footer on one line, with the page number
    ''' (&amp;P), page count (&amp;N), date (&amp;D), time (&amp;T), file (&amp;F) and sheet
    ''' (&amp;A) filled in and font codes left out.
    ''' </summary>
    Private Sub DrawHeaderLine(ByVal g As Graphics, ByVal oFont As Drawing.Font, ByVal oSheet As Worksheet, ByVal oHeader As IHeaderFooter, _
                               ByVal iLeft As Integer, ByVal iRight As Integer, ByVal iTop As Integer, ByVal iPage As Integer)
        Dim oRect As New RectangleF(iLeft, iTop, iRight - iLeft, oFont.Height)
        Dim sParts() As String = {oHeader.Left, oHeader.Center, oHeader.Right}
        Dim eAligns() As StringAlignment = {StringAlignment.Near, StringAlignment.Center, StringAlignment.Far}
        Dim i As Integer
        For i = 0 To 2
            Using oFormat As New StringFormat()
                oFormat.Alignment = eAligns(i)
                g.DrawString(HeaderText(sParts(i), oSheet, iPage), oFont, Brushes.Black, oRect, oFormat)
            End Using
        Next
    End Sub

    Private Function HeaderText(ByVal sText As String, ByVal oSheet As Worksheet, ByVal iPage As Integer) As String
        If sText Is Nothing Then
            Return ""
        End If
        Return Regex.Replace(sText, "&(""[^""]*""|\d+|.)", _
            Function(m)
                Select Case m.Value.Substring(1).ToUpperInvariant()
                    Case "P" : Return CStr(iPage + 1)
                    Case "N" : Return CStr(moPages.Count)
                    Case "D" : Return DateTime.Now.ToShortDateString()
                    Case "T" : Return DateTime.Now.ToShortTimeString()
                    Case "F" : Return oSheet.Workbook.FileName
                    Case "A" : Return oSheet.Name
                    Case "&" : Return "&"
                    Case Else : Return ""
                End Select
            End Function)
    End Function

    ''' <summary>
    ''' A modal window showing every page, one below the other, until the user closes it.
    ''' </summary>
    Friend Shared Sub Preview(ByVal oSheets As List(Of Worksheet))
        Dim oPrinter As New SheetPrinter(oSheets)
        Using frmPreview As New Form()
            Dim oPanel As New FlowLayoutPanel()
            Dim i As Integer
            frmPreview.Text = "Print Preview"
            frmPreview.Size = New Size(900, 700)
            oPanel.Dock = DockStyle.Fill
            oPanel.AutoScroll = True
            oPanel.FlowDirection = FlowDirection.TopDown
            oPanel.WrapContents = False
            oPanel.BackColor = SystemColors.AppWorkspace
            frmPreview.Controls.Add(oPanel)
            For i = 0 To oPrinter.moPages.Count - 1
                Dim oSize As Size = PageSizeOf(oPrinter.moPages(i).Sheet)
                Dim oImage As New Bitmap(oSize.Width, oSize.Height)
                oImage.SetResolution(100, 100)
                Using g As Graphics = Graphics.FromImage(oImage)
                    oPrinter.DrawPage(g, i)
                End Using
                oPanel.Controls.Add(New PictureBox With {.Image = oImage, .Size = oSize, .BorderStyle = BorderStyle.FixedSingle})
            Next
            frmPreview.ShowDialog()
            For Each oBox As Control In oPanel.Controls
                CType(oBox, PictureBox).Image.Dispose()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Prints every page on the default printer.
    ''' </summary>
    Friend Shared Sub Print(ByVal oSheets As List(Of Worksheet))
        Dim oPrinter As New SheetPrinter(oSheets)
        Dim iPage As Integer = 0
        If oPrinter.moPages.Count = 0 Then
            Return
        End If
        Using oDocument As New PrintDocument()
            ' Only the orientation reaches the printer here, and the sheet's paper size is not
            ' passed on, while Excel prints on the paper size the page setup names.
            oDocument.DefaultPageSettings.Landscape = oPrinter.moPages(0).Sheet.Sheet.PrintSetup.Landscape
            AddHandler oDocument.QueryPageSettings, _
                Sub(sender As Object, e As QueryPageSettingsEventArgs) e.PageSettings.Landscape = oPrinter.moPages(iPage).Sheet.Sheet.PrintSetup.Landscape
            AddHandler oDocument.PrintPage, _
                Sub(sender As Object, e As PrintPageEventArgs)
                    e.Graphics.PageUnit = GraphicsUnit.Display
                    oPrinter.DrawPage(e.Graphics, iPage)
                    iPage = iPage + 1
                    e.HasMorePages = iPage < oPrinter.moPages.Count
                End Sub
            oDocument.Print()
        End Using
    End Sub

End Class
