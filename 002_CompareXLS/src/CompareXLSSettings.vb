''' <summary>
''' Where the comparison report goes, as frmSetup stores it: 1 the same sheet for every pair, 2 a
''' new sheet for each pair, 3 another workbook.
''' </summary>
Public Enum eReportOutputOn
    eReportPutSameSheet = 1
    eReportPutNewSheetForEachLoop = 2
    eReportPutNewExcel = 3
End Enum

''' <summary>
''' The user's compare options. Each instance starts from what was last saved; Save stores its
''' values in the user settings, for every later instance and the next run.
''' </summary>
Public Class CompareXLSSettings

    Private mbCompareValues As Boolean
    Private mbCompareFormulas As Boolean
    Private mbCompareFonts As Boolean
    Private mbCompareDecimals As Boolean
    Private mbCompareAlignment As Boolean
    Private mbCompareComments As Boolean
    Private mbCompareRowWise As Boolean
    Private mbHighlightChanges As Boolean
    Private mbHideMatchingRowCol As Boolean
    Private moChangeColor As Color
    Private msExcelReportFolder As String
    Private meOutPutReportOn As eReportOutputOn

    Public Sub New()
        With My.Settings
            mbCompareValues = .CompareValues
            mbCompareFormulas = .CompareFormulas
            mbCompareFonts = .CompareFonts
            mbCompareDecimals = .CompareDecimals
            mbCompareAlignment = .CompareAlignment
            mbCompareComments = .CompareComments
            mbCompareRowWise = .CompareRowWise
            mbHighlightChanges = .HighlightChanges
            mbHideMatchingRowCol = .HideMatchingRowCol
            moChangeColor = .ChangeColor
            msExcelReportFolder = .ExcelReportFolder
            meOutPutReportOn = CType(.OutPutReportOn, eReportOutputOn)
        End With
    End Sub

    Public Sub Save()
        With My.Settings
            .CompareValues = mbCompareValues
            .CompareFormulas = mbCompareFormulas
            .CompareFonts = mbCompareFonts
            .CompareDecimals = mbCompareDecimals
            .CompareAlignment = mbCompareAlignment
            .CompareComments = mbCompareComments
            .CompareRowWise = mbCompareRowWise
            .HighlightChanges = mbHighlightChanges
            .HideMatchingRowCol = mbHideMatchingRowCol
            .ChangeColor = moChangeColor
            .ExcelReportFolder = msExcelReportFolder
            .OutPutReportOn = meOutPutReportOn
            .Save()
        End With
    End Sub

    Public Property CompareValues() As Boolean
        Get
            Return mbCompareValues
        End Get
        Set(ByVal value As Boolean)
            mbCompareValues = value
        End Set
    End Property

    Public Property CompareFormulas() As Boolean
        Get
            Return mbCompareFormulas
        End Get
        Set(ByVal value As Boolean)
            mbCompareFormulas = value
        End Set
    End Property

    Public Property CompareFonts() As Boolean
        Get
            Return mbCompareFonts
        End Get
        Set(ByVal value As Boolean)
            mbCompareFonts = value
        End Set
    End Property

    ''' <summary>
    ''' Compares the number formats of the cells.
    ''' </summary>
    Public Property CompareDecimals() As Boolean
        Get
            Return mbCompareDecimals
        End Get
        Set(ByVal value As Boolean)
            mbCompareDecimals = value
        End Set
    End Property

    Public Property CompareAlignment() As Boolean
        Get
            Return mbCompareAlignment
        End Get
        Set(ByVal value As Boolean)
            mbCompareAlignment = value
        End Set
    End Property

    Public Property CompareComments() As Boolean
        Get
            Return mbCompareComments
        End Get
        Set(ByVal value As Boolean)
            mbCompareComments = value
        End Set
    End Property

    ''' <summary>
    ''' True walks the sheets row by row, False column by column.
    ''' </summary>
    Public Property CompareRowWise() As Boolean
        Get
            Return mbCompareRowWise
        End Get
        Set(ByVal value As Boolean)
            mbCompareRowWise = value
        End Set
    End Property

    ''' <summary>
    ''' Colours differing cells in the compared files with ChangeColor, which saves them.
    ''' </summary>
    Public Property HighlightChanges() As Boolean
        Get
            Return mbHighlightChanges
        End Get
        Set(ByVal value As Boolean)
            mbHighlightChanges = value
        End Set
    End Property

    ''' <summary>
    ''' Hides matching rows (or columns) in the compared files, which saves them.
    ''' </summary>
    Public Property HideMatchingRowCol() As Boolean
        Get
            Return mbHideMatchingRowCol
        End Get
        Set(ByVal value As Boolean)
            mbHideMatchingRowCol = value
        End Set
    End Property

    Public Property ChangeColor() As Color
        Get
            Return moChangeColor
        End Get
        Set(ByVal value As Color)
            moChangeColor = value
        End Set
    End Property

    ''' <summary>
    ''' The folder CompareResult.xls is written to; empty means the application folder.
    ''' </summary>
    Public Property ExcelReportFolder() As String
        Get
            Return msExcelReportFolder
        End Get
        Set(ByVal value As String)
            msExcelReportFolder = value
        End Set
    End Property

    Public Property OutPutReportOn() As eReportOutputOn
        Get
            Return meOutPutReportOn
        End Get
        Set(ByVal value As eReportOutputOn)
            meOutPutReportOn = value
        End Set
    End Property

End Class
