' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass (DisplayLogo) and the hosts that put a logo on its sheet: the
' drawing objects of a sheet (pictures, comments) through NPOI, placed in points.

Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

''' <summary>
''' The drawing objects of one sheet, numbered from 1 in the order they were added.
''' </summary>
Partial Public Class Shapes

    Private moSheet As Worksheet

    Friend Sub New(ByVal oSheet As Worksheet)
        moSheet = oSheet
    End Sub

    ''' <summary>
    ''' The anchors of the sheet's shapes, in order; none when the sheet has no drawing.
    ''' </summary>
    Private Function Anchors() As List(Of IClientAnchor)
        Dim oAnchors As New List(Of IClientAnchor)
        Dim oDrawing As Object = moSheet.Sheet.DrawingPatriarch
        If TypeOf oDrawing Is HSSFPatriarch Then
            For Each oShape As HSSFShape In CType(oDrawing, HSSFPatriarch).Children
                oAnchors.Add(CType(oShape.Anchor, IClientAnchor))
            Next
        ElseIf TypeOf oDrawing Is XSSFDrawing Then
            For Each oShape As XSSFShape In CType(oDrawing, XSSFDrawing).GetShapes()
                oAnchors.Add(CType(oShape.GetAnchor(), IClientAnchor))
            Next
        End If
        Return oAnchors
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return Anchors().Count
        End Get
    End Property

    ''' <summary>
    ''' The shape at a 1-based position.
    ''' </summary>
    Public Function Item(ByVal Index As Object) As Shape
        Dim oAnchors As List(Of IClientAnchor) = Anchors()
        Dim iIndex As Integer = CInt(Index)
        If iIndex < 1 OrElse iIndex > oAnchors.Count Then
            Throw New ArgumentException("The index into the specified collection is out of bounds.")
        End If
        Return New Shape(moSheet, oAnchors(iIndex - 1))
    End Function

    ''' <summary>
    ''' Places the picture in the file (PNG, JPEG or BMP) at Left, Top with Width and Height, all in
    ''' points. The picture is kept in the workbook whatever LinkToFile and SaveWithDocument say.
    ''' </summary>
    Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As Object, ByVal SaveWithDocument As Object, _
                               ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
        Dim eType As PictureType
        Select Case Path.GetExtension(Filename).ToLowerInvariant()
            Case ".jpg", ".jpeg"
                eType = PictureType.JPEG
            Case ".bmp"
                eType = PictureType.DIB
            Case Else
                eType = PictureType.PNG
        End Select
        Return AddPictureData(File.ReadAllBytes(Filename), eType, Left, Top, Width, Height)
    End Function

    ''' <summary>
    ''' Places a picture given as its bytes, as AddPicture does.
    ''' </summary>
    Friend Function AddPictureData(ByVal bData() As Byte, ByVal eType As PictureType, _
                                   ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
        Dim iPicture As Integer = moSheet.Workbook.Book.AddPicture(bData, eType)
        Dim oDrawing As IDrawing = If(moSheet.Sheet.DrawingPatriarch, moSheet.Sheet.CreateDrawingPatriarch())
        Dim oAnchor As IClientAnchor = moSheet.Workbook.Book.GetCreationHelper().CreateClientAnchor()
        oAnchor.AnchorType = AnchorType.DontMoveAndResize
        Dim oShape As New Shape(moSheet, oAnchor)
        oShape.Place(Left, Top, Width, Height)
        oDrawing.CreatePicture(oAnchor, iPicture)
        Return oShape
    End Function

End Class

''' <summary>
''' One drawing object. Its place is its anchor (a cell and an offset for each corner); Left, Top,
''' Width and Height read and move it in points.
''' </summary>
Partial Public Class Shape

    Private moSheet As Worksheet
    Private moAnchor As IClientAnchor

    Friend Sub New(ByVal oSheet As Worksheet, ByVal oAnchor As IClientAnchor)
        moSheet = oSheet
        moAnchor = oAnchor
    End Sub

    Private ReadOnly Property IsHSSF() As Boolean
        Get
            Return TypeOf moAnchor Is HSSFClientAnchor
        End Get
    End Property

    ''' <summary>
    ''' The point on the sheet of a corner: an .xls anchor counts the offset in 1024ths of the
    ''' column width and 256ths of the row height, an .xlsx anchor in EMU (12700 a point).
    ''' </summary>
    Private Function CornerX(ByVal iCol As Integer, ByVal iDx As Integer) As Double
        Dim dWidth As Double = moSheet.ColumnWidthPoints(iCol + 1)
        Return moSheet.ColumnLeft(iCol + 1) + If(IsHSSF, iDx / 1024 * dWidth, iDx / 12700)
    End Function

    Private Function CornerY(ByVal iRow As Integer, ByVal iDy As Integer) As Double
        Dim dHeight As Double = moSheet.RowHeightPoints(iRow + 1)
        Return moSheet.RowTop(iRow + 1) + If(IsHSSF, iDy / 256 * dHeight, iDy / 12700)
    End Function

    ''' <summary>
    ''' Anchors the shape to the cells under the given rectangle, in points.
    ''' </summary>
    Friend Sub Place(ByVal dLeft As Double, ByVal dTop As Double, ByVal dWidth As Double, ByVal dHeight As Double)
        Dim iCol As Integer
        Dim iRow As Integer
        Dim dOffset As Double
        moSheet.ColumnAt(dLeft, iCol, dOffset)
        moAnchor.Col1 = iCol - 1
        moAnchor.Dx1 = OffsetUnits(dOffset, moSheet.ColumnWidthPoints(iCol), 1024)
        moSheet.ColumnAt(dLeft + dWidth, iCol, dOffset)
        moAnchor.Col2 = iCol - 1
        moAnchor.Dx2 = OffsetUnits(dOffset, moSheet.ColumnWidthPoints(iCol), 1024)
        moSheet.RowAt(dTop, iRow, dOffset)
        moAnchor.Row1 = iRow - 1
        moAnchor.Dy1 = OffsetUnits(dOffset, moSheet.RowHeightPoints(iRow), 256)
        moSheet.RowAt(dTop + dHeight, iRow, dOffset)
        moAnchor.Row2 = iRow - 1
        moAnchor.Dy2 = OffsetUnits(dOffset, moSheet.RowHeightPoints(iRow), 256)
    End Sub

    Private Function OffsetUnits(ByVal dOffset As Double, ByVal dCellSize As Double, ByVal iHSSFUnits As Integer) As Integer
        If IsHSSF Then
            Return CInt(Math.Min(iHSSFUnits - 1, Math.Round(dOffset / dCellSize * iHSSFUnits)))
        End If
        Return CInt(Math.Round(dOffset * 12700))
    End Function

    Public Property Left() As Single
        Get
            Return CSng(CornerX(moAnchor.Col1, moAnchor.Dx1))
        End Get
        Set(ByVal value As Single)
            Place(value, Top, Width, Height)
        End Set
    End Property

    Public Property Top() As Single
        Get
            Return CSng(CornerY(moAnchor.Row1, moAnchor.Dy1))
        End Get
        Set(ByVal value As Single)
            Place(Left, value, Width, Height)
        End Set
    End Property

    Public Property Width() As Single
        Get
            Return CSng(CornerX(moAnchor.Col2, moAnchor.Dx2) - CornerX(moAnchor.Col1, moAnchor.Dx1))
        End Get
        Set(ByVal value As Single)
            Place(Left, Top, value, Height)
        End Set
    End Property

    Public Property Height() As Single
        Get
            Return CSng(CornerY(moAnchor.Row2, moAnchor.Dy2) - CornerY(moAnchor.Row1, moAnchor.Dy1))
        End Get
        Set(ByVal value As Single)
            Place(Left, Top, Width, value)
        End Set
    End Property

End Class
