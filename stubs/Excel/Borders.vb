' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass: the borders of a range, kept as the border lines of each cell's
' style through NPOI.

''' <summary>
''' All borders of a range: setting a line style or weight sets it on the outer edges and on the
''' lines between the cells.
''' </summary>
Partial Public Class Borders

    Private moRange As Range

    Friend Sub New(ByVal oRange As Range)
        moRange = oRange
    End Sub

    Private Shared ReadOnly meAll() As XlBordersIndex = {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, _
        XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight, XlBordersIndex.xlInsideVertical, XlBordersIndex.xlInsideHorizontal}

    ''' <summary>
    ''' One edge, the inside lines or a diagonal of the range.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As XlBordersIndex) As Border
        Get
            Return New Border(moRange, Index)
        End Get
    End Property

    ''' <summary>
    ''' Setting is all this stub offers: the LineStyle and Weight of Borders here, and of each
    ''' Border below, cannot be read back, unlike Excel, where both properties can also be read.
    ''' </summary>
    Public WriteOnly Property LineStyle() As Object
        Set(ByVal value As Object)
            For Each eIndex As XlBordersIndex In meAll
                Item(eIndex).LineStyle = value
            Next
        End Set
    End Property

    Public WriteOnly Property Weight() As Object
        Set(ByVal value As Object)
            For Each eIndex As XlBordersIndex In meAll
                Item(eIndex).Weight = value
            Next
        End Set
    End Property

End Class

''' <summary>
''' One border of a range. Excel's line style and weight together make one NPOI border style of
''' each cell side the border runs along.
''' </summary>
Partial Public Class Border

    Private Enum CellSide
        Left
        Top
        Right
        Bottom
        DiagonalDown
        DiagonalUp
    End Enum

    Private moRange As Range
    Private meIndex As XlBordersIndex

    Friend Sub New(ByVal oRange As Range, ByVal eIndex As XlBordersIndex)
        moRange = oRange
        meIndex = eIndex
    End Sub

    ''' <summary>
    ''' Keeps the weight the line had; a side without a line gets a thin one.
    ''' </summary>
    Public WriteOnly Property LineStyle() As Object
        Set(ByVal value As Object)
            Dim eLine As XlLineStyle = CType(CInt(value), XlLineStyle)
            ChangeSides(Function(eCurrent) BorderStyleOf(eLine, If(eCurrent = BorderStyle.None, XlBorderWeight.xlThin, WeightOf(eCurrent))))
        End Set
    End Property

    ''' <summary>
    ''' Keeps the line style; a side without a line gets a continuous one.
    ''' </summary>
    Public WriteOnly Property Weight() As Object
        Set(ByVal value As Object)
            Dim eWeight As XlBorderWeight = CType(CInt(value), XlBorderWeight)
            If Not [Enum].IsDefined(GetType(XlBorderWeight), eWeight) Then
                Throw New ArgumentException("Unable to set the Weight property of the Border class: " & CInt(value) & " is no border weight.")
            End If
            ChangeSides(Function(eCurrent) BorderStyleOf(If(eCurrent = BorderStyle.None, XlLineStyle.xlContinuous, LineOf(eCurrent)), eWeight))
        End Set
    End Property

    ''' <summary>
    ''' The cell sides this border runs along, for the cell at (iRow, iCol) of the range.
    ''' </summary>
    Private Function SidesOf(ByVal iRow As Integer, ByVal iCol As Integer) As List(Of CellSide)
        Dim oSides As New List(Of CellSide)
        Select Case meIndex
            Case XlBordersIndex.xlEdgeLeft
                If iCol = moRange.Column Then oSides.Add(CellSide.Left)
            Case XlBordersIndex.xlEdgeRight
                If iCol = moRange.LastColumn Then oSides.Add(CellSide.Right)
            Case XlBordersIndex.xlEdgeTop
                If iRow = moRange.Row Then oSides.Add(CellSide.Top)
            Case XlBordersIndex.xlEdgeBottom
                If iRow = moRange.LastRow Then oSides.Add(CellSide.Bottom)
            Case XlBordersIndex.xlInsideVertical
                If iCol > moRange.Column Then oSides.Add(CellSide.Left)
                If iCol < moRange.LastColumn Then oSides.Add(CellSide.Right)
            Case XlBordersIndex.xlInsideHorizontal
                If iRow > moRange.Row Then oSides.Add(CellSide.Top)
                If iRow < moRange.LastRow Then oSides.Add(CellSide.Bottom)
            Case XlBordersIndex.xlDiagonalDown
                oSides.Add(CellSide.DiagonalDown)
            Case XlBordersIndex.xlDiagonalUp
                oSides.Add(CellSide.DiagonalUp)
        End Select
        Return oSides
    End Function

    Private Sub ChangeSides(ByVal oChange As Func(Of BorderStyle, BorderStyle))
        Dim iRow As Integer
        Dim iCol As Integer
        For iRow = moRange.Row To moRange.LastRow
            For iCol = moRange.Column To moRange.LastColumn
                For Each eSide As CellSide In SidesOf(iRow, iCol)
                    Dim oCell As ICell = moRange.Sheet.GetOrCreateCell(iRow, iCol)
                    Dim eNew As BorderStyle = oChange(SideStyle(oCell.CellStyle, eSide))
                    Dim eThisSide As CellSide = eSide
                    oCell.CellStyle = moRange.Sheet.Workbook.DerivedStyle(oCell.CellStyle, "border" & eSide.ToString() & "=" & eNew.ToString(), _
                        Sub(oStyle) SetSideStyle(oStyle, eThisSide, eNew))
                Next
            Next
        Next
    End Sub

    Private Shared Function SideStyle(ByVal oStyle As ICellStyle, ByVal eSide As CellSide) As BorderStyle
        Select Case eSide
            Case CellSide.Left
                Return oStyle.BorderLeft
            Case CellSide.Top
                Return oStyle.BorderTop
            Case CellSide.Right
                Return oStyle.BorderRight
            Case CellSide.Bottom
                Return oStyle.BorderBottom
            Case Else
                If (oStyle.BorderDiagonal And DiagonalOf(eSide)) = BorderDiagonal.None Then
                    Return BorderStyle.None
                End If
                Return oStyle.BorderDiagonalLineStyle
        End Select
    End Function

    ''' <summary>
    ''' A cell has one line style for both diagonals; each diagonal is drawn or not.
    ''' </summary>
    Private Shared Sub SetSideStyle(ByVal oStyle As ICellStyle, ByVal eSide As CellSide, ByVal eStyle As BorderStyle)
        Select Case eSide
            Case CellSide.Left
                oStyle.BorderLeft = eStyle
            Case CellSide.Top
                oStyle.BorderTop = eStyle
            Case CellSide.Right
                oStyle.BorderRight = eStyle
            Case CellSide.Bottom
                oStyle.BorderBottom = eStyle
            Case Else
                If eStyle = BorderStyle.None Then
                    oStyle.BorderDiagonal = oStyle.BorderDiagonal And Not DiagonalOf(eSide)
                Else
                    oStyle.BorderDiagonal = oStyle.BorderDiagonal Or DiagonalOf(eSide)
                    oStyle.BorderDiagonalLineStyle = eStyle
                End If
        End Select
    End Sub

    Private Shared Function DiagonalOf(ByVal eSide As CellSide) As BorderDiagonal
        If eSide = CellSide.DiagonalDown Then
            Return BorderDiagonal.Backward
        End If
        Return BorderDiagonal.Forward
    End Function

    ''' <summary>
    ''' The NPOI border style drawing Excel's line style at this weight.
    ''' </summary>
    Private Shared Function BorderStyleOf(ByVal eLine As XlLineStyle, ByVal eWeight As XlBorderWeight) As BorderStyle
        Dim bHeavy As Boolean = (eWeight = XlBorderWeight.xlMedium OrElse eWeight = XlBorderWeight.xlThick)
        Select Case eLine
            Case XlLineStyle.xlContinuous
                Select Case eWeight
                    Case XlBorderWeight.xlHairline
                        Return BorderStyle.Hair
                    Case XlBorderWeight.xlMedium
                        Return BorderStyle.Medium
                    Case XlBorderWeight.xlThick
                        Return BorderStyle.Thick
                    Case Else
                        Return BorderStyle.Thin
                End Select
            Case XlLineStyle.xlDash
                Return If(bHeavy, BorderStyle.MediumDashed, BorderStyle.Dashed)
            Case XlLineStyle.xlDashDot
                Return If(bHeavy, BorderStyle.MediumDashDot, BorderStyle.DashDot)
            Case XlLineStyle.xlDashDotDot
                Return If(bHeavy, BorderStyle.MediumDashDotDot, BorderStyle.DashDotDot)
            Case XlLineStyle.xlDot
                Return BorderStyle.Dotted
            Case XlLineStyle.xlDouble
                Return BorderStyle.Double
            Case XlLineStyle.xlSlantDashDot
                Return BorderStyle.SlantedDashDot
            Case XlLineStyle.xlLineStyleNone
                Return BorderStyle.None
            Case Else
                Throw New ArgumentException("Unable to set the LineStyle property of the Border class: " & CInt(eLine) & " is no line style.")
        End Select
    End Function

    Private Shared Function LineOf(ByVal eStyle As BorderStyle) As XlLineStyle
        Select Case eStyle
            Case BorderStyle.Dashed, BorderStyle.MediumDashed
                Return XlLineStyle.xlDash
            Case BorderStyle.DashDot, BorderStyle.MediumDashDot
                Return XlLineStyle.xlDashDot
            Case BorderStyle.DashDotDot, BorderStyle.MediumDashDotDot
                Return XlLineStyle.xlDashDotDot
            Case BorderStyle.Dotted
                Return XlLineStyle.xlDot
            Case BorderStyle.Double
                Return XlLineStyle.xlDouble
            Case BorderStyle.SlantedDashDot
                Return XlLineStyle.xlSlantDashDot
            Case BorderStyle.None
                Return XlLineStyle.xlLineStyleNone
            Case Else
                Return XlLineStyle.xlContinuous
        End Select
    End Function

    Private Shared Function WeightOf(ByVal eStyle As BorderStyle) As XlBorderWeight
        Select Case eStyle
            Case BorderStyle.Hair
                Return XlBorderWeight.xlHairline
            Case BorderStyle.Medium, BorderStyle.MediumDashed, BorderStyle.MediumDashDot, BorderStyle.MediumDashDotDot, BorderStyle.SlantedDashDot
                Return XlBorderWeight.xlMedium
            Case BorderStyle.Thick, BorderStyle.Double
                Return XlBorderWeight.xlThick
            Case Else
                Return XlBorderWeight.xlThin
        End Select
    End Function

End Class
