' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by CompareXLS (CCompareExcel, frmCompareMultipleXLS): a workbook held in memory by NPOI,
' written back to its file by Save and SaveAs.

Imports NPOI.HSSF.UserModel

''' <summary>
''' One open workbook. It keeps one Worksheet object per sheet and shares cell styles it derives,
''' so that marking many cells the same way adds only one style to the file.
''' </summary>
Partial Public Class Workbook

    Private moApplication As Application
    Private moBook As IWorkbook
    Private msPath As String
    Private moSheets As Sheets
    Private moWorksheets As New Dictionary(Of ISheet, Worksheet)
    Private moDerivedStyles As New Dictionary(Of String, ICellStyle)
    Private moFormatter As New DataFormatter()
    Private moEvaluator As IFormulaEvaluator
    Private miLastSheetNo As Integer

    Friend Sub New(ByVal oApplication As Application, ByVal oBook As IWorkbook, ByVal sPath As String)
        moApplication = oApplication
        moBook = oBook
        msPath = sPath
        moSheets = New Sheets(Me)
        miLastSheetNo = oBook.NumberOfSheets
        moEvaluator = oBook.GetCreationHelper().CreateFormulaEvaluator()
    End Sub

    Friend ReadOnly Property Book() As IWorkbook
        Get
            Return moBook
        End Get
    End Property

    ''' <summary>
    ''' The file name without folder, or "Book" for a workbook never saved.
    ''' </summary>
    Friend ReadOnly Property FileName() As String
        Get
            If msPath = "" Then
                Return "Book"
            End If
            Return Path.GetFileName(msPath)
        End Get
    End Property

    Public ReadOnly Property Sheets() As Sheets
        Get
            Return moSheets
        End Get
    End Property

    Friend ReadOnly Property ActiveSheet() As Worksheet
        Get
            Return WorksheetFor(moBook.GetSheetAt(moBook.ActiveSheetIndex))
        End Get
    End Property

    ''' <summary>
    ''' The one Worksheet object for an NPOI sheet.
    ''' </summary>
    Friend Function WorksheetFor(ByVal oSheet As ISheet) As Worksheet
        Dim oWorksheet As Worksheet = Nothing
        If Not moWorksheets.TryGetValue(oSheet, oWorksheet) Then
            oWorksheet = New Worksheet(Me, oSheet)
            moWorksheets.Add(oSheet, oWorksheet)
        End If
        Return oWorksheet
    End Function

    ''' <summary>
    ''' Makes the sheet at this position the active and only selected one.
    ''' </summary>
    Friend Sub Activate(ByVal iIndex As Integer)
        Dim i As Integer
        For i = 0 To moBook.NumberOfSheets - 1
            moBook.GetSheetAt(i).IsSelected = (i = iIndex)
        Next
        moBook.SetActiveSheet(iIndex)
    End Sub

    ''' <summary>
    ''' SheetN with the next number this workbook has not used, as Excel names a new sheet.
    ''' </summary>
    Friend Function NextSheetName() As String
        Do
            miLastSheetNo = miLastSheetNo + 1
        Loop Until moBook.GetSheet("Sheet" & miLastSheetNo) Is Nothing
        Return "Sheet" & miLastSheetNo
    End Function

    ''' <summary>
    ''' The cell's value as Excel displays it: number format applied, formulas showing their
    ''' result.
    ''' </summary>
    Friend Function DisplayText(ByVal oCell As ICell) As String
        If oCell Is Nothing Then
            Return ""
        End If
        Try
            Return moFormatter.FormatCellValue(oCell, moEvaluator)
        Catch ex As Exception
            ' A function NPOI cannot evaluate: show the result Excel saved with the file.
            Select Case oCell.CachedFormulaResultType
                Case CellType.Numeric
                    Return moFormatter.FormatRawCellContents(oCell.NumericCellValue, oCell.CellStyle.DataFormat, oCell.CellStyle.GetDataFormatString())
                Case CellType.Boolean
                    Return If(oCell.BooleanCellValue, "TRUE", "FALSE")
                Case CellType.Error
                    Return FormulaError.ForInt(oCell.ErrorCellValue).String
                Case Else
                    Return oCell.StringCellValue
            End Select
        End Try
    End Function

    ''' <summary>
    ''' A style like oBase with one change applied, made once per base style and change key.
    ''' </summary>
    Friend Function DerivedStyle(ByVal oBase As ICellStyle, ByVal sChangeKey As String, ByVal oApply As Action(Of ICellStyle)) As ICellStyle
        Dim sKey As String = oBase.Index & "|" & sChangeKey
        Dim oStyle As ICellStyle = Nothing
        If Not moDerivedStyles.TryGetValue(sKey, oStyle) Then
            oStyle = moBook.CreateCellStyle()
            oStyle.CloneStyleFrom(oBase)
            oApply(oStyle)
            moDerivedStyles.Add(sKey, oStyle)
            ' A derived style derived again with the same change stays itself.
            moDerivedStyles(oStyle.Index & "|" & sChangeKey) = oStyle
        End If
        Return oStyle
    End Function

    ''' <summary>
    ''' The palette index nearest to a colour given as Excel's number (R + G * 256 + B * 65536),
    ''' for an .xls workbook.
    ''' </summary>
    Friend Function PaletteIndex(ByVal iColor As Integer) As Short
        Dim oPalette As HSSFPalette = CType(moBook, HSSFWorkbook).GetCustomPalette()
        Dim bRGB() As Byte = RGBOf(iColor)
        Dim oColor As NPOI.HSSF.Util.HSSFColor = oPalette.FindColor(bRGB(0), bRGB(1), bRGB(2))
        If oColor Is Nothing Then
            oColor = oPalette.FindSimilarColor(bRGB(0), bRGB(1), bRGB(2))
        End If
        Return oColor.Indexed
    End Function

    Friend Shared Function RGBOf(ByVal iColor As Integer) As Byte()
        Return New Byte() {CByte(iColor And &HFF), CByte((iColor >> 8) And &HFF), CByte((iColor >> 16) And &HFF)}
    End Function

    ''' <summary>
    ''' Writes the workbook back to the file it was opened from or last saved as.
    ''' </summary>
    Public Sub Save()
        WriteTo(msPath)
    End Sub

    ''' <summary>
    ''' Writes the workbook to Filename, which it is saved to from then on, in the format FileFormat
    ''' or else the name's extension names (.xls or .xlsx).
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As Object, Optional ByVal FileFormat As Object = Nothing)
        msPath = Path.GetFullPath(CStr(Filename))
        If SavesAsXlsx(msPath, FileFormat) <> (TypeOf moBook Is NPOI.XSSF.UserModel.XSSFWorkbook) Then
            ChangeFormat()
        End If
        WriteTo(msPath)
    End Sub

    Private Sub WriteTo(ByVal sPath As String)
        Using oStream As New FileStream(sPath, FileMode.Create, FileAccess.Write)
            moBook.Write(oStream, True)
        End Using
    End Sub

    ''' <summary>
    ''' Closes the workbook without saving it.
    ''' </summary>
    Public Sub Close()
        moApplication.Workbooks.List.Remove(Me)
        moBook.Close()
    End Sub

End Class

''' <summary>
''' The sheets of one workbook, numbered from 1 in workbook order.
''' </summary>
Partial Public Class Sheets

    Private moWorkbook As Workbook

    Friend Sub New(ByVal oWorkbook As Workbook)
        moWorkbook = oWorkbook
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return moWorkbook.Book.NumberOfSheets
        End Get
    End Property

    ''' <summary>
    ''' The sheet at a 1-based position, or the sheet with this name (any case).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Object
        Get
            Dim oSheet As ISheet = Nothing
            If TypeOf Index Is String Then
                Dim i As Integer
                For i = 0 To moWorkbook.Book.NumberOfSheets - 1
                    If String.Compare(moWorkbook.Book.GetSheetName(i), CStr(Index), True) = 0 Then
                        oSheet = moWorkbook.Book.GetSheetAt(i)
                    End If
                Next
                If oSheet Is Nothing Then
                    Throw New ArgumentException("No sheet named " & CStr(Index) & ".")
                End If
            Else
                oSheet = moWorkbook.Book.GetSheetAt(CInt(Index) - 1)
            End If
            Return moWorkbook.WorksheetFor(oSheet)
        End Get
    End Property

    ''' <summary>
    ''' A new sheet before the active one, which then becomes active.
    ''' </summary>
    Public Function Add() As Object
        Dim iActive As Integer = moWorkbook.Book.ActiveSheetIndex
        Dim sName As String = moWorkbook.NextSheetName()
        Dim oSheet As ISheet = moWorkbook.Book.CreateSheet(sName)
        moWorkbook.Book.SetSheetOrder(sName, iActive)
        moWorkbook.Activate(iActive)
        Return moWorkbook.WorksheetFor(oSheet)
    End Function

End Class
