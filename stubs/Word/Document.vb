' Stand-in for Microsoft Word (a host program; there is no COM here), used by BradeVik's cWordPrintNet
' and cSpellCheck: a plain text document with a body, one page header and one page footer. SaveAs
' writes its text; CheckSpelling corrects it with the Debian dictionary hunspell-en-us through
' WeCantSpell.Hunspell.

Imports System.Text.RegularExpressions
Imports WeCantSpell.Hunspell

''' <summary>
''' Close through this interface picks the method in callers that cast to it.
''' </summary>
Public Interface _Document
    Sub Close(Optional ByVal SaveChanges As Object = Nothing)
End Interface

Public Class Documents
    Private moApp As Application

    Friend Sub New(ByVal oApp As Application)
        moApp = oApp
    End Sub

    ''' <summary>
    ''' Makes a new empty document the active one.
    ''' </summary>
    Public Function Add() As Document
        Dim oDoc As New Document(moApp)

        moApp.maDocuments.Add(oDoc)
        moApp.moActiveDoc = oDoc
        Return oDoc
    End Function
End Class

Public Class Document
    Implements _Document

    Private Const DICTIONARY_FILE As String = "/usr/share/hunspell/en_US.dic"

    Private Shared moWordList As WordList

    Friend moApp As Application
    ''' <summary>
    ''' Body, page header and page footer, in the order of WdSeekView.
    ''' </summary>
    Friend maStories() As cStory = {New cStory, New cStory, New cStory}
    Friend miSeekView As WdSeekView
    Friend moWindow As Window
    Friend moSelection As Selection
    Private moPageSetup As New PageSetup
    Private moShapes As New Shapes

    Friend Sub New(ByVal oApp As Application)
        moApp = oApp
        moWindow = New Window(Me)
        moSelection = New Selection(Me)
    End Sub

    Friend ReadOnly Property CurrentStory() As cStory
        Get
            Return maStories(miSeekView)
        End Get
    End Property

    ''' <summary>
    ''' The page the body's caret is on, counting whole lines a page.
    ''' </summary>
    Friend ReadOnly Property CurrentPage() As Integer
        Get
            Return maStories(WdSeekView.wdSeekMainDocument).LineIndex \ moPageSetup.LinesPerPage + 1
        End Get
    End Property

    ''' <summary>
    ''' Header lines (if any), body lines, footer lines (if any), separated by CRLF.
    ''' </summary>
    Friend ReadOnly Property Text() As String
        Get
            Dim asLines As New List(Of String)
            Dim oStory As cStory

            For Each oStory In {maStories(WdSeekView.wdSeekCurrentPageHeader), maStories(WdSeekView.wdSeekMainDocument), _
                    maStories(WdSeekView.wdSeekCurrentPageFooter)}
                If oStory Is maStories(WdSeekView.wdSeekMainDocument) Or Not oStory.IsEmpty Then
                    asLines.AddRange(oStory.Lines)
                End If
            Next
            Return String.Join(vbCrLf, asLines)
        End Get
    End Property

    Public ReadOnly Property PageSetup() As PageSetup
        Get
            Return moPageSetup
        End Get
    End Property

    Public ReadOnly Property Tables() As Tables
        Get
            Return New Tables(maStories(WdSeekView.wdSeekMainDocument).Tables)
        End Get
    End Property

    Public ReadOnly Property Shapes() As Shapes
        Get
            Return moShapes
        End Get
    End Property

    Public ReadOnly Property Content() As Range
        Get
            Return New Range(maStories(WdSeekView.wdSeekMainDocument), True)
        End Get
    End Property

    Public Property Saved() As Boolean

    Public Sub Activate()
        moApp.moActiveDoc = Me
    End Sub

    Public Sub SaveAs(ByVal FileName As String)
        File.WriteAllText(FileName, Text)
        Saved = True
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing) Implements _Document.Close
        moApp.maDocuments.Remove(Me)
        If moApp.moActiveDoc Is Me Then
            moApp.moActiveDoc = If(moApp.maDocuments.Count > 0, moApp.maDocuments(moApp.maDocuments.Count - 1), Nothing)
        End If
    End Sub

    Public Sub PrintOut()
        moApp.ShowWindow(Me)
    End Sub

    Public Sub PrintPreview()
        moApp.ShowWindow(Me)
    End Sub

    ''' <summary>
    ''' Replaces each word of the body that the dictionary does not know with its first suggestion;
    ''' a word without suggestions stays.
    ''' </summary>
    Public Sub CheckSpelling()
        Dim oBlock As Object
        Dim oRow As Row
        Dim oCell As Cell
        Dim i As Integer

        If moWordList Is Nothing Then moWordList = WordList.CreateFromFiles(DICTIONARY_FILE)
        With maStories(WdSeekView.wdSeekMainDocument)
            For i = 0 To .maBlocks.Count - 1
                oBlock = .maBlocks(i)
                If TypeOf oBlock Is Table Then
                    For Each oRow In CType(oBlock, Table).maRows
                        For Each oCell In oRow.maCells
                            oCell.msText = CorrectWords(oCell.msText)
                        Next
                    Next
                Else
                    .maBlocks(i) = CorrectWords(CStr(oBlock))
                End If
            Next
        End With
    End Sub

    Private Shared Function CorrectWords(ByVal sText As String) As String
        Return Regex.Replace(sText, "\p{L}+(?:'\p{L}+)*", AddressOf CorrectWord)
    End Function

    Private Shared Function CorrectWord(ByVal oMatch As Match) As String
        Dim sSuggestion As String

        If moWordList.Check(oMatch.Value) Then Return oMatch.Value
        For Each sSuggestion In moWordList.Suggest(oMatch.Value)
            Return sSuggestion
        Next
        Return oMatch.Value
    End Function
End Class

''' <summary>
''' Page size and margins in points; the body's line count a page follows from them.
''' </summary>
Public Class PageSetup
    Public Property Orientation() As Integer
    Public Property PageWidth() As Single = 612
    Public Property PageHeight() As Single = 792
    Public Property LeftMargin() As Single = 72
    Public Property RightMargin() As Single = 72
    Public Property TopMargin() As Single = 72
    Public Property BottomMargin() As Single = 72

    ''' <summary>
    ''' Whole lines between the top and bottom margins, at least one.
    ''' </summary>
    Friend ReadOnly Property LinesPerPage() As Integer
        Get
            Return Math.Max(1, CInt(Int((PageHeight - TopMargin - BottomMargin) / cStory.LINE_HEIGHT)))
        End Get
    End Property
End Class

Public Class Shapes
    ''' <summary>
    ''' A line from (BeginX, BeginY) to (EndX, EndY), in points; the text does not show it.
    ''' </summary>
    Public Function AddLine(ByVal BeginX As Single, ByVal BeginY As Single, ByVal EndX As Single, ByVal EndY As Single) As Shape
        Return New Shape
    End Function
End Class

''' <summary>
''' A line shape; selecting it changes nothing the text shows.
''' </summary>
Public Class Shape
    Public Sub [Select]()
    End Sub
End Class

''' <summary>
''' The selected shape; its position setting is kept and changes nothing.
''' </summary>
Public Class ShapeRange
    Public Property RelativeVerticalPosition() As WdRelativeVerticalPosition
End Class
