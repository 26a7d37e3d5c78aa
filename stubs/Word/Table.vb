' Stand-in for Microsoft Word (a host program; there is no COM here), used by BradeVik's cWordPrintNet:
' tables of the plain text document. Cell texts and pictures are the content (a picture shows as its file
' name); cell fonts and alignments, style, widths, heights and borders are kept and change nothing.

''' <summary>
''' The tables of a document or of the selection, counted from 1.
''' </summary>
Public Class Tables
    Private maTables As List(Of Table)

    Friend Sub New(ByVal aTables As List(Of Table))
        maTables = aTables
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Table
        Get
            Return maTables(Index - 1)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return maTables.Count
        End Get
    End Property

    ''' <summary>
    ''' Puts an empty table at the range's place in its story; the selection goes to its first cell.
    ''' </summary>
    Public Function Add(ByVal Range As Range, ByVal NumRows As Integer, ByVal NumColumns As Integer, _
            ByVal DefaultTableBehavior As WdDefaultTableBehavior, ByVal AutoFitBehavior As WdAutoFitBehavior) As Table
        Range.moStory.MoveToCaretOf(Range)
        Return Range.moStory.InsertTable(NumRows, NumColumns)
    End Function
End Class

Public Class Table
    Private moStory As cStory
    Friend maRows As New List(Of Row)
    Private moColumns As Columns
    Private moBorders As New Borders

    Friend Sub New(ByVal oStory As cStory, ByVal iRows As Integer, ByVal iColumns As Integer)
        Dim i As Integer

        moStory = oStory
        moColumns = New Columns(iColumns)
        For i = 1 To iRows
            maRows.Add(New Row(iColumns))
        Next
    End Sub

    Public Property Style() As Object

    Public ReadOnly Property Rows() As Rows
        Get
            Return New Rows(maRows)
        End Get
    End Property

    Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
        Return maRows(Row - 1).maCells(Column - 1)
    End Function

    Public ReadOnly Property Columns() As Columns
        Get
            Return moColumns
        End Get
    End Property

    Public ReadOnly Property Borders() As Borders
        Get
            Return moBorders
        End Get
    End Property

    ''' <summary>
    ''' Puts the caret in the first cell.
    ''' </summary>
    Public Sub [Select]()
        moStory.MoveTo(moStory.maBlocks.IndexOf(Me))
    End Sub
End Class

''' <summary>
''' The rows of a table or of the selection; their height and heading settings are kept and change nothing.
''' </summary>
Public Class Rows
    Private maRows As List(Of Row)

    Friend Sub New(ByVal aRows As List(Of Row))
        maRows = aRows
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Row
        Get
            Return maRows(Index - 1)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return maRows.Count
        End Get
    End Property

    Public Property HeadingFormat() As Boolean
    Public Property HeightRule() As WdRowHeightRule
    Public Property Height() As Single
End Class

Public Class Row
    Friend maCells As New List(Of Cell)

    Friend Sub New(ByVal iColumns As Integer)
        Dim i As Integer

        For i = 1 To iColumns
            maCells.Add(New Cell)
        Next
    End Sub
End Class

Public Class Cell
    Friend msText As String = ""
    Friend maPictures As New List(Of InlineShape)
    Friend moFont As New Font
    Friend moParagraphFormat As New ParagraphFormat

    Public ReadOnly Property Range() As Range
        Get
            Return New Range(Me)
        End Get
    End Property

    ''' <summary>
    ''' The cell as saved: its pictures' file names, then its text.
    ''' </summary>
    Friend Function Text() As String
        Return String.Concat(maPictures.ConvertAll(Function(oPicture) Path.GetFileName(oPicture.msFileName))) & msText
    End Function
End Class

''' <summary>
''' The pictures of a cell, counted from 1.
''' </summary>
Public Class InlineShapes
    Private maPictures As List(Of InlineShape)

    Friend Sub New(ByVal aPictures As List(Of InlineShape))
        maPictures = aPictures
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As InlineShape
        Get
            Return maPictures(Index - 1)
        End Get
    End Property

    Public Function AddPicture(ByVal FileName As String) As InlineShape
        Dim oPicture As New InlineShape(FileName)

        maPictures.Add(oPicture)
        Return oPicture
    End Function
End Class

''' <summary>
''' A picture from a file, at first its own size in points; a file that is no picture is an error.
''' </summary>
Public Class InlineShape
    Friend msFileName As String

    Friend Sub New(ByVal sFileName As String)
        msFileName = sFileName
        Using oImage As System.Drawing.Image = System.Drawing.Image.FromFile(sFileName)
            Width = oImage.Width * 72 / oImage.HorizontalResolution
            Height = oImage.Height * 72 / oImage.VerticalResolution
        End Using
    End Sub

    Public Property Width() As Single
    Public Property Height() As Single
End Class

''' <summary>
''' Column widths of a table, counted from 1.
''' </summary>
Public Class Columns
    Private maColumns As New List(Of Column)

    Friend Sub New(ByVal iColumns As Integer)
        Dim i As Integer

        For i = 1 To iColumns
            maColumns.Add(New Column)
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Column
        Get
            Return maColumns(Index - 1)
        End Get
    End Property
End Class

Public Class Column
    Public Property Width() As Single
End Class

Public Class Borders
    Private maBorders As New Dictionary(Of WdBorderType, Border)

    Default Public ReadOnly Property Item(ByVal Index As WdBorderType) As Border
        Get
            If Not maBorders.ContainsKey(Index) Then maBorders(Index) = New Border
            Return maBorders(Index)
        End Get
    End Property

    Public Property Shadow() As Boolean
End Class

Public Class Border
    Public Property LineStyle() As WdLineStyle
End Class
