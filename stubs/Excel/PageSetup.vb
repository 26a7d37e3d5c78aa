' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass: the print settings of a sheet and its page breaks, kept in the
' sheet through NPOI.

''' <summary>
''' Headers, footers, margins (in points) and orientation of one sheet's printed pages.
''' </summary>
Partial Public Class PageSetup

    Private moSheet As Worksheet

    Friend Sub New(ByVal oSheet As Worksheet)
        moSheet = oSheet
    End Sub

    Public WriteOnly Property LeftHeader() As String
        Set(ByVal value As String)
            moSheet.Sheet.Header.Left = value
        End Set
    End Property

    Public WriteOnly Property CenterHeader() As String
        Set(ByVal value As String)
            moSheet.Sheet.Header.Center = value
        End Set
    End Property

    Public WriteOnly Property RightHeader() As String
        Set(ByVal value As String)
            moSheet.Sheet.Header.Right = value
        End Set
    End Property

    Public WriteOnly Property LeftFooter() As String
        Set(ByVal value As String)
            moSheet.Sheet.Footer.Left = value
        End Set
    End Property

    Public WriteOnly Property CenterFooter() As String
        Set(ByVal value As String)
            moSheet.Sheet.Footer.Center = value
        End Set
    End Property

    Public WriteOnly Property RightFooter() As String
        Set(ByVal value As String)
            moSheet.Sheet.Footer.Right = value
        End Set
    End Property

    Public WriteOnly Property Orientation() As XlPageOrientation
        Set(ByVal value As XlPageOrientation)
            moSheet.Sheet.PrintSetup.Landscape = (value = XlPageOrientation.xlLandscape)
        End Set
    End Property

    Public WriteOnly Property LeftMargin() As Double
        Set(ByVal value As Double)
            moSheet.Sheet.SetMargin(MarginType.LeftMargin, value / 72)
        End Set
    End Property

    Public WriteOnly Property RightMargin() As Double
        Set(ByVal value As Double)
            moSheet.Sheet.SetMargin(MarginType.RightMargin, value / 72)
        End Set
    End Property

    Public WriteOnly Property TopMargin() As Double
        Set(ByVal value As Double)
            moSheet.Sheet.SetMargin(MarginType.TopMargin, value / 72)
        End Set
    End Property

    Public WriteOnly Property BottomMargin() As Double
        Set(ByVal value As Double)
            moSheet.Sheet.SetMargin(MarginType.BottomMargin, value / 72)
        End Set
    End Property

End Class

''' <summary>
''' The horizontal page breaks of one sheet.
''' </summary>
Partial Public Class HPageBreaks

    Private moSheet As Worksheet

    Friend Sub New(ByVal oSheet As Worksheet)
        moSheet = oSheet
    End Sub

    ''' <summary>
    ''' A break above the row of the cell Before: that row starts a new page.
    ''' </summary>
    Public Function Add(ByVal Before As Object) As HPageBreak
        Dim oBefore As Range = CType(Before, Range)
        ' NPOI breaks after the 0-based row it is given, which is the 1-based row above Before.
        moSheet.Sheet.SetRowBreak(oBefore.Row - 2)
        Return New HPageBreak()
    End Function

End Class

''' <summary>
''' One horizontal page break.
''' </summary>
Partial Public Class HPageBreak

    Friend Sub New()
    End Sub

End Class
