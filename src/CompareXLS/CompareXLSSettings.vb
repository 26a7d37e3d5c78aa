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
    Inherits System.Configuration.ApplicationSettingsBase

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("True")> _
    Public Property CompareValues() As Boolean
        Get
            Return CType(Me("CompareValues"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareValues") = value
        End Set
    End Property

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property CompareFormulas() As Boolean
        Get
            Return CType(Me("CompareFormulas"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareFormulas") = value
        End Set
    End Property

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property CompareFonts() As Boolean
        Get
            Return CType(Me("CompareFonts"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareFonts") = value
        End Set
    End Property

    ''' <summary>
    ''' Compares the number formats of the cells.
    ''' </summary>
    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property CompareDecimals() As Boolean
        Get
            Return CType(Me("CompareDecimals"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareDecimals") = value
        End Set
    End Property

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property CompareAlignment() As Boolean
        Get
            Return CType(Me("CompareAlignment"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareAlignment") = value
        End Set
    End Property

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property CompareComments() As Boolean
        Get
            Return CType(Me("CompareComments"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareComments") = value
        End Set
    End Property

    ''' <summary>
    ''' True walks the sheets row by row, False column by column.
    ''' </summary>
    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("True")> _
    Public Property CompareRowWise() As Boolean
        Get
            Return CType(Me("CompareRowWise"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CompareRowWise") = value
        End Set
    End Property

    ''' <summary>
    ''' Colours differing cells in the compared files with ChangeColor, which saves them.
    ''' </summary>
    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property HighlightChanges() As Boolean
        Get
            Return CType(Me("HighlightChanges"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("HighlightChanges") = value
        End Set
    End Property

    ''' <summary>
    ''' Hides matching rows (or columns) in the compared files, which saves them.
    ''' </summary>
    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("False")> _
    Public Property HideMatchingRowCol() As Boolean
        Get
            Return CType(Me("HideMatchingRowCol"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("HideMatchingRowCol") = value
        End Set
    End Property

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("Yellow")> _
    Public Property ChangeColor() As Color
        Get
            Return CType(Me("ChangeColor"), Color)
        End Get
        Set(ByVal value As Color)
            Me("ChangeColor") = value
        End Set
    End Property

    ''' <summary>
    ''' The folder CompareResult.xls is written to; empty means the application folder.
    ''' </summary>
    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("")> _
    Public Property ExcelReportFolder() As String
        Get
            Return CType(Me("ExcelReportFolder"), String)
        End Get
        Set(ByVal value As String)
            Me("ExcelReportFolder") = value
        End Set
    End Property

    <System.Configuration.UserScopedSetting(), System.Configuration.DefaultSettingValue("eReportPutSameSheet")> _
    Public Property OutPutReportOn() As eReportOutputOn
        Get
            Return CType(Me("OutPutReportOn"), eReportOutputOn)
        End Get
        Set(ByVal value As eReportOutputOn)
            Me("OutPutReportOn") = value
        End Set
    End Property

End Class
