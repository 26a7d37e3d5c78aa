' Stand-in for Microsoft Word (a host program; there is no COM here), used by BradeVik's cWordPrintNet
' (early bound) and cSpellCheck (CreateObject("Word.Application")): the application, its options and
' its window. Made visible, and on PrintPreview or PrintOut, it shows a plain window with the active
' document's text. Window state, position, screen updating and view settings are kept and change nothing.

Imports System.Runtime.InteropServices

''' <summary>
''' Quit through this interface picks the method in callers that cast to it.
''' </summary>
Public Interface _Application
    Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
End Interface

''' <summary>
''' CreateObject("Word.Application") finds this class by its ProgId among the assemblies beside the
''' caller.
''' </summary>
<ProgId("Word.Application")> _
Public Class Application
    Implements _Application

    Friend maDocuments As New List(Of Document)
    Friend moActiveDoc As Document
    Private moDocuments As Documents
    Private moOptions As New Options
    Private mbVisible As Boolean
    Private moForm As Form

    Public Sub New()
        moDocuments = New Documents(Me)
    End Sub

    Public ReadOnly Property Application() As Application
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Documents() As Documents
        Get
            Return moDocuments
        End Get
    End Property

    Public ReadOnly Property Selection() As Selection
        Get
            Return moActiveDoc.moSelection
        End Get
    End Property

    Public ReadOnly Property ActiveWindow() As Window
        Get
            Return moActiveDoc.moWindow
        End Get
    End Property

    Public ReadOnly Property Options() As Options
        Get
            Return moOptions
        End Get
    End Property

    Public Property WindowState() As WdWindowState
    Public Property Top() As Integer
    Public Property ScreenUpdating() As Boolean = True
    Public Property DefaultTableSeparator() As String = vbTab

    Public Property Visible() As Boolean
        Get
            Return mbVisible
        End Get
        Set(ByVal Value As Boolean)
            mbVisible = Value
            If Value Then
                ShowWindow(moActiveDoc)
            ElseIf moForm IsNot Nothing Then
                moForm.Hide()
            End If
        End Set
    End Property

    Public Function InchesToPoints(ByVal Inches As Single) As Single
        Return Inches * 72
    End Function

    Public Sub Activate()
        If mbVisible Then ShowWindow(moActiveDoc)
    End Sub

    ''' <summary>
    ''' Closes every document without saving and the window.
    ''' </summary>
    Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing) Implements _Application.Quit
        Do While maDocuments.Count > 0
            maDocuments(0).Close()
        Loop
        If moForm IsNot Nothing Then moForm.Dispose()
        moForm = Nothing
        mbVisible = False
    End Sub

    ''' <summary>
    ''' Shows the plain window with oDoc's text (empty without a document).
    ''' </summary>
    Friend Sub ShowWindow(ByVal oDoc As Document)
        Dim txtText As TextBox

        If moForm Is Nothing Then
            moForm = New Form
            moForm.Text = "Word"
            txtText = New TextBox
            txtText.Multiline = True
            txtText.ReadOnly = True
            txtText.ScrollBars = ScrollBars.Both
            txtText.WordWrap = False
            txtText.Dock = DockStyle.Fill
            moForm.Controls.Add(txtText)
        End If
        moForm.Controls(0).Text = If(oDoc Is Nothing, "", oDoc.Text)
        moForm.Show()
    End Sub
End Class

Public Class Options
    Public Property CheckSpellingAsYouType() As Boolean = True
    Public Property CheckGrammarAsYouType() As Boolean = True
End Class

''' <summary>
''' A document's window with its one pane; the pane's view chooses the story the selection works on.
''' </summary>
Public Class Window
    Private moPane As Pane

    Friend Sub New(ByVal oDoc As Document)
        moPane = New Pane(New View(oDoc))
    End Sub

    Public ReadOnly Property ActivePane() As Pane
        Get
            Return moPane
        End Get
    End Property

    Public ReadOnly Property View() As View
        Get
            Return moPane.View
        End Get
    End Property

    Public ReadOnly Property Panes(ByVal Index As Integer) As Pane
        Get
            Return {moPane}(Index - 1)
        End Get
    End Property
End Class

Public Class Pane
    Private moView As View

    Friend Sub New(ByVal oView As View)
        moView = oView
    End Sub

    Public ReadOnly Property View() As View
        Get
            Return moView
        End Get
    End Property

    ''' <summary>
    ''' The one pane of a window stays.
    ''' </summary>
    Public Sub Close()
    End Sub
End Class

Public Class View
    Private moDoc As Document
    Private moZoom As New Zoom

    Friend Sub New(ByVal oDoc As Document)
        moDoc = oDoc
    End Sub

    ''' <summary>
    ''' Body, page header or page footer: the story the selection works on.
    ''' </summary>
    Public Property SeekView() As WdSeekView
        Get
            Return moDoc.miSeekView
        End Get
        Set(ByVal Value As WdSeekView)
            moDoc.miSeekView = Value
        End Set
    End Property

    Public Property Type() As WdViewType = WdViewType.wdPrintView
    Public Property TableGridlines() As Boolean = True
    Public Property SplitSpecial() As WdSpecialPane

    Public ReadOnly Property Zoom() As Zoom
        Get
            Return moZoom
        End Get
    End Property
End Class

Public Class Zoom
    Public Property Percentage() As Integer = 100
End Class
