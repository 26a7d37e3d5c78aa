' Stand-in for Microsoft Word (a host program; there is no COM here), used by BradeVik's cWordPrintNet
' and cSpellCheck: the plain text of one story (the body, the page header or the page footer) and the
' caret in it. Every Selection and Range call ends up here.

''' <summary>
''' A story is a list of blocks, a String for each paragraph and a Table for each table, and always
''' ends with a paragraph. Each paragraph and each table row counts as one line of LINE_HEIGHT points.
''' </summary>
Friend Class cStory

    Friend Const LINE_HEIGHT As Single = 12

    Friend maBlocks As New List(Of Object)
    Friend miBlock As Integer
    Friend miRow As Integer
    Friend miCell As Integer
    Friend miOffset As Integer
    ''' <summary>
    ''' Characters after the caret that belong to the selection, as InsertAfter leaves them.
    ''' </summary>
    Friend miExtent As Integer

    Friend Sub New()
        Clear()
    End Sub

    Friend Sub Clear()
        maBlocks.Clear()
        maBlocks.Add("")
        MoveTo(0)
    End Sub

    Friend ReadOnly Property InTable() As Boolean
        Get
            Return TypeOf maBlocks(miBlock) Is Table
        End Get
    End Property

    Friend ReadOnly Property CaretTable() As Table
        Get
            Return TryCast(maBlocks(miBlock), Table)
        End Get
    End Property

    ''' <summary>
    ''' The text the caret is in: its paragraph, or its table cell.
    ''' </summary>
    Private Property CaretText() As String
        Get
            If InTable Then Return CaretTable.maRows(miRow).maCells(miCell).msText
            Return CStr(maBlocks(miBlock))
        End Get
        Set(ByVal sValue As String)
            If InTable Then
                CaretTable.maRows(miRow).maCells(miCell).msText = sValue
            Else
                maBlocks(miBlock) = sValue
            End If
        End Set
    End Property

    ''' <summary>
    ''' True while the story holds nothing but its one empty paragraph.
    ''' </summary>
    Friend ReadOnly Property IsEmpty() As Boolean
        Get
            Return maBlocks.Count = 1 AndAlso "".Equals(maBlocks(0))
        End Get
    End Property

    ''' <summary>
    ''' Puts the caret at the start of block iBlock (a table's first cell), or with bEnd at its end
    ''' (a table's last cell).
    ''' </summary>
    Friend Sub MoveTo(ByVal iBlock As Integer, Optional ByVal bEnd As Boolean = False)
        miBlock = iBlock
        miRow = 0
        miCell = 0
        miExtent = 0
        If bEnd And InTable Then
            miRow = CaretTable.maRows.Count - 1
            miCell = CaretTable.maRows(miRow).maCells.Count - 1
        End If
        miOffset = If(bEnd, CaretText.Length, 0)
    End Sub

    Friend Sub MoveToCaretOf(ByVal oRange As Range)
        MoveTo(oRange.miBlock)
        miRow = oRange.miRow
        miCell = oRange.miCell
        miOffset = oRange.miOffset
    End Sub

    ''' <summary>
    ''' Inserts at the caret and leaves the caret after the text. CR, LF or CRLF start a new paragraph;
    ''' in a table cell they stay part of the cell's text.
    ''' </summary>
    Friend Sub InsertText(ByVal sText As String)
        Dim sLeft As String = CaretText.Substring(0, miOffset)
        Dim sRight As String = CaretText.Substring(miOffset)
        Dim asParts() As String
        Dim i As Integer

        miExtent = 0
        If InTable Then
            CaretText = sLeft & sText & sRight
            miOffset += sText.Length
            Exit Sub
        End If
        asParts = sText.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(CChar(vbCr))
        maBlocks(miBlock) = sLeft & asParts(0)
        For i = 1 To asParts.Length - 1
            miBlock += 1
            maBlocks.Insert(miBlock, asParts(i))
        Next
        miOffset = CaretText.Length
        CaretText = CaretText & sRight
    End Sub

    ''' <summary>
    ''' Inserts at the end of the selection and extends the selection over the text, unless the text
    ''' holds paragraph breaks; then the caret is left after it.
    ''' </summary>
    Friend Sub InsertAfter(ByVal sText As String)
        Dim iBlock As Integer = miBlock
        Dim iStart As Integer = miOffset

        miOffset += miExtent
        InsertText(sText)
        If miBlock = iBlock Then
            miExtent = miOffset - iStart
            miOffset = iStart
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selection, or else iCount characters after the caret. At the end of a paragraph
    ''' the next paragraph is joined to it; an empty paragraph before a table is removed.
    ''' </summary>
    Friend Sub Delete(ByVal iCount As Integer)
        Dim i As Integer

        If miExtent > 0 Then
            CaretText = CaretText.Remove(miOffset, miExtent)
            miExtent = 0
            Exit Sub
        End If
        For i = 1 To iCount
            If miOffset < CaretText.Length Then
                CaretText = CaretText.Remove(miOffset, 1)
            ElseIf Not InTable And miBlock < maBlocks.Count - 1 Then
                If TypeOf maBlocks(miBlock + 1) Is String Then
                    maBlocks(miBlock) = CaretText & CStr(maBlocks(miBlock + 1))
                    maBlocks.RemoveAt(miBlock + 1)
                ElseIf CaretText = "" Then
                    maBlocks.RemoveAt(miBlock)
                    MoveTo(miBlock)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns the caret's paragraph into a table: its text split on sSeparator, iColumns cells a row
    ''' (the last row filled up with empty cells). The caret goes to the first cell.
    ''' </summary>
    Friend Function ConvertToTable(ByVal sSeparator As String, ByVal iColumns As Integer) As Table
        Dim asCells() As String = CaretText.Split(New String() {sSeparator}, StringSplitOptions.None)
        Dim oTable As New Table(Me, (asCells.Length + iColumns - 1) \ iColumns, iColumns)
        Dim i As Integer

        For i = 0 To asCells.Length - 1
            oTable.maRows(i \ iColumns).maCells(i Mod iColumns).msText = asCells(i)
        Next
        maBlocks(miBlock) = oTable
        If miBlock = maBlocks.Count - 1 Then maBlocks.Add("")
        MoveTo(miBlock)
        Return oTable
    End Function

    ''' <summary>
    ''' Splits the caret's paragraph at the caret and puts an empty table between the two parts; the
    ''' caret goes to its first cell.
    ''' </summary>
    Friend Function InsertTable(ByVal iRows As Integer, ByVal iColumns As Integer) As Table
        Dim oTable As New Table(Me, iRows, iColumns)
        Dim sText As String = CaretText

        maBlocks(miBlock) = sText.Substring(miOffset)
        If miOffset > 0 Then
            maBlocks.Insert(miBlock, sText.Substring(0, miOffset))
            miBlock += 1
        End If
        maBlocks.Insert(miBlock, oTable)
        MoveTo(miBlock)
        Return oTable
    End Function

    ''' <summary>
    ''' Puts an empty paragraph before the caret's table row, splitting the table when the row is not
    ''' its first; the caret goes to the new paragraph.
    ''' </summary>
    Friend Sub SplitTable()
        Dim oTable As Table = CaretTable
        Dim oRest As Table

        If oTable Is Nothing Then Exit Sub
        If miRow > 0 Then
            oRest = New Table(Me, 0, 0)
            oRest.maRows.AddRange(oTable.maRows.GetRange(miRow, oTable.maRows.Count - miRow))
            oTable.maRows.RemoveRange(miRow, oTable.maRows.Count - miRow)
            miBlock += 1
            maBlocks.Insert(miBlock, oRest)
        End If
        maBlocks.Insert(miBlock, "")
        MoveTo(miBlock)
    End Sub

    ''' <summary>
    ''' The start (bEnd False) or end of the caret's line, of its table row, or of the story.
    ''' </summary>
    Friend Sub MoveToEdge(ByVal iUnit As WdUnits, ByVal bEnd As Boolean)
        miExtent = 0
        If iUnit = WdUnits.wdStory Then
            MoveTo(If(bEnd, maBlocks.Count - 1, 0), bEnd)
            Exit Sub
        End If
        If iUnit = WdUnits.wdRow And InTable Then
            miCell = If(bEnd, CaretTable.maRows(miRow).maCells.Count - 1, 0)
        End If
        miOffset = If(bEnd, CaretText.Length, 0)
    End Sub

    ''' <summary>
    ''' Moves iCount lines up, to the start of each line (the same cell in a table row).
    ''' </summary>
    Friend Sub MoveUp(ByVal iCount As Integer)
        Dim i As Integer

        For i = 1 To iCount
            If InTable And miRow > 0 Then
                miRow -= 1
                miCell = Math.Min(miCell, CaretTable.maRows(miRow).maCells.Count - 1)
            ElseIf miBlock > 0 Then
                MoveTo(miBlock - 1, True)
                miCell = 0
            End If
            miOffset = 0
        Next
        miExtent = 0
    End Sub

    ''' <summary>
    ''' Moves iCount cells on; past the last cell of a table the caret leaves it for the block after.
    ''' </summary>
    Friend Sub MoveCells(ByVal iCount As Integer)
        Dim i As Integer

        For i = 1 To iCount
            If Not InTable Then Exit Sub
            miCell += 1
            miOffset = 0
            If miCell = CaretTable.maRows(miRow).maCells.Count Then
                miCell = 0
                miRow += 1
                If miRow = CaretTable.maRows.Count Then MoveTo(miBlock + 1)
            End If
        Next
        miExtent = 0
    End Sub

    ''' <summary>
    ''' Lines before the caret's line.
    ''' </summary>
    Friend Function LineIndex() As Integer
        Dim iLines As Integer = If(InTable, miRow, 0)
        Dim i As Integer

        For i = 0 To miBlock - 1
            If TypeOf maBlocks(i) Is Table Then
                iLines += CType(maBlocks(i), Table).maRows.Count
            Else
                iLines += 1
            End If
        Next
        Return iLines
    End Function

    Friend Function Tables() As List(Of Table)
        Dim aTables As New List(Of Table)
        Dim oBlock As Object

        For Each oBlock In maBlocks
            If TypeOf oBlock Is Table Then aTables.Add(CType(oBlock, Table))
        Next
        Return aTables
    End Function

    ''' <summary>
    ''' One line a paragraph and one a table row, its cells separated by tabs.
    ''' </summary>
    Friend Function Lines() As List(Of String)
        Dim asLines As New List(Of String)
        Dim oBlock As Object
        Dim oRow As Row
        Dim oCell As Cell
        Dim asCells As List(Of String)

        For Each oBlock In maBlocks
            If TypeOf oBlock Is Table Then
                For Each oRow In CType(oBlock, Table).maRows
                    asCells = New List(Of String)
                    For Each oCell In oRow.maCells
                        asCells.Add(oCell.Text)
                    Next
                    asLines.Add(String.Join(vbTab, asCells))
                Next
            Else
                asLines.Add(CStr(oBlock))
            End If
        Next
        Return asLines
    End Function

    Friend Function Text() As String
        Return String.Join(vbCrLf, Lines())
    End Function

End Class
