' Stand-in for Microsoft Word (a host program; there is no COM here), used by BradeVik's cWordPrintNet:
' the selection of a document, which works on the story the window's SeekView shows. Font and
' paragraph formatting are kept and change nothing.

Public Class Selection
    Private moDoc As Document
    Private moFont As New Font
    Private moParagraphFormat As New ParagraphFormat
    Private moParagraphs As New Paragraphs

    Friend Sub New(ByVal oDoc As Document)
        moDoc = oDoc
    End Sub

    Private ReadOnly Property Story() As cStory
        Get
            Return moDoc.CurrentStory
        End Get
    End Property

    Public ReadOnly Property Font() As Font
        Get
            Return moFont
        End Get
    End Property

    Public ReadOnly Property ParagraphFormat() As ParagraphFormat
        Get
            Return moParagraphFormat
        End Get
    End Property

    Public ReadOnly Property Paragraphs() As Paragraphs
        Get
            Return moParagraphs
        End Get
    End Property

    ''' <summary>
    ''' The table the caret is in, or none.
    ''' </summary>
    Public ReadOnly Property Tables() As Tables
        Get
            Dim aTables As New List(Of Table)

            If Story.InTable Then aTables.Add(Story.CaretTable)
            Return New Tables(aTables)
        End Get
    End Property

    ''' <summary>
    ''' The caret's table row, or none.
    ''' </summary>
    Public ReadOnly Property Rows() As Rows
        Get
            Dim aRows As New List(Of Row)

            If Story.InTable Then aRows.Add(Story.CaretTable.maRows(Story.miRow))
            Return New Rows(aRows)
        End Get
    End Property

    Public ReadOnly Property Range() As Range
        Get
            Return New Range(Story, False)
        End Get
    End Property

    Public ReadOnly Property Fields() As Fields
        Get
            Return New Fields(moDoc)
        End Get
    End Property

    Public ReadOnly Property ShapeRange() As ShapeRange
        Get
            Return New ShapeRange
        End Get
    End Property

    ''' <summary>
    ''' wdWithInTable: whether the caret is in a table; wdVerticalPositionRelativeToPage: the caret
    ''' line's distance in points from the top of its page.
    ''' </summary>
    Public Function Information(ByVal Type As WdInformation) As Object
        If Type = WdInformation.wdWithInTable Then Return Story.InTable
        With moDoc.PageSetup
            Return .TopMargin + (Story.LineIndex Mod .LinesPerPage) * cStory.LINE_HEIGHT
        End With
    End Function

    ''' <summary>
    ''' Moves the caret to the end of its line, its table row or the story; Extend moves it the same way.
    ''' </summary>
    Public Sub EndKey(Optional ByVal Unit As WdUnits = WdUnits.wdLine, Optional ByVal Extend As WdMovementType = WdMovementType.wdMove)
        Story.MoveToEdge(Unit, True)
    End Sub

    Public Sub HomeKey(Optional ByVal Unit As WdUnits = WdUnits.wdLine, Optional ByVal Extend As WdMovementType = WdMovementType.wdMove)
        Story.MoveToEdge(Unit, False)
    End Sub

    Public Sub MoveUp(Optional ByVal Unit As WdUnits = WdUnits.wdLine, Optional ByVal Count As Integer = 1, Optional ByVal Extend As WdMovementType = WdMovementType.wdMove)
        Story.MoveUp(Count)
    End Sub

    ''' <summary>
    ''' Moves by table cells (the unit cWordPrintNet uses).
    ''' </summary>
    Public Sub MoveRight(ByVal Unit As WdUnits, Optional ByVal Count As Integer = 1, Optional ByVal Extend As WdMovementType = WdMovementType.wdMove)
        Story.MoveCells(Count)
    End Sub

    Public Sub InsertAfter(ByVal Text As String)
        Story.InsertAfter(Text)
    End Sub

    Public Sub TypeText(ByVal Text As String)
        Story.Delete(0)
        Story.InsertText(Text)
    End Sub

    Public Sub TypeParagraph()
        TypeText(vbCr)
    End Sub

    Public Sub Delete(Optional ByVal Unit As WdUnits = WdUnits.wdCharacter, Optional ByVal Count As Integer = 1)
        Story.Delete(Count)
    End Sub

    Public Sub InsertFile(ByVal FileName As String, ByVal Range As Object, ByVal ConfirmConversions As Object, _
            ByVal Link As Object, ByVal Attachment As Object)
        Story.InsertText(File.ReadAllText(FileName))
    End Sub

    ''' <summary>
    ''' Splits the caret's paragraph on the application's DefaultTableSeparator into NumColumns cells a row.
    ''' </summary>
    Public Function ConvertToTable(ByVal Separator As WdTableFieldSeparator, ByVal NumColumns As Integer) As Table
        Return Story.ConvertToTable(moDoc.moApp.DefaultTableSeparator, NumColumns)
    End Function

    Public Sub SplitTable()
        Story.SplitTable()
    End Sub

    ''' <summary>
    ''' Puts the caret in the first cell of its table row.
    ''' </summary>
    Public Sub SelectRow()
        If Story.InTable Then Story.MoveToEdge(WdUnits.wdRow, False)
    End Sub

    Public Sub Collapse()
        Story.miExtent = 0
    End Sub
End Class

Public Class Font
    Public Property Name() As String
    Public Property Size() As Single
    Public Property Bold() As Integer
    Public Property Italic() As Integer
    Public Property Color() As Integer
End Class

Public Class ParagraphFormat
    Public Property Alignment() As Integer
End Class

Public Class Paragraphs
    Public Property Alignment() As Integer
End Class

''' <summary>
''' A place in a story (the caret's when it was made), with mbWhole the whole story, or a table cell.
''' </summary>
Public Class Range
    Friend moStory As cStory
    Friend mbWhole As Boolean
    Friend moCell As Cell
    Friend miBlock As Integer
    Friend miRow As Integer
    Friend miCell As Integer
    Friend miOffset As Integer

    Friend Sub New(ByVal oStory As cStory, ByVal bWhole As Boolean)
        moStory = oStory
        mbWhole = bWhole
        miBlock = oStory.miBlock
        miRow = oStory.miRow
        miCell = oStory.miCell
        miOffset = oStory.miOffset
    End Sub

    Friend Sub New(ByVal oCell As Cell)
        moCell = oCell
    End Sub

    ''' <summary>
    ''' A cell's text and Word's end-of-cell mark (CR and character 7); setting it replaces the text.
    ''' </summary>
    Public Property Text() As String
        Get
            Return moCell.msText & vbCr & Chr(7)
        End Get
        Set(ByVal Value As String)
            moCell.msText = Value
        End Set
    End Property

    Public ReadOnly Property Font() As Font
        Get
            Return moCell.moFont
        End Get
    End Property

    Public ReadOnly Property ParagraphFormat() As ParagraphFormat
        Get
            Return moCell.moParagraphFormat
        End Get
    End Property

    Public ReadOnly Property InlineShapes() As InlineShapes
        Get
            Return New InlineShapes(moCell.maPictures)
        End Get
    End Property

    ''' <summary>
    ''' Puts the clipboard's text in place of the range.
    ''' </summary>
    Public Sub Paste()
        If mbWhole Then
            moStory.Clear()
        Else
            moStory.MoveToCaretOf(Me)
        End If
        moStory.InsertText(Clipboard.GetText())
    End Sub

    ''' <summary>
    ''' Puts the range's text on the clipboard (paragraphs separated by CRLF).
    ''' </summary>
    Public Sub Copy()
        Clipboard.SetDataObject(If(mbWhole, moStory.Text, ""))
    End Sub
End Class

''' <summary>
''' Fields of the selection; a PAGE field is inserted as the number of the page the body's caret is on.
''' </summary>
Public Class Fields
    Private moDoc As Document

    Friend Sub New(ByVal oDoc As Document)
        moDoc = oDoc
    End Sub

    Public Sub Add(ByVal Range As Range, ByVal Type As WdFieldType)
        Range.moStory.MoveToCaretOf(Range)
        Range.moStory.InsertText(CStr(moDoc.CurrentPage))
    End Sub
End Class
