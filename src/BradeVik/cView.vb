' Collects the settings for a read-only lookup view of a data set and shows them in frmLookup:
' form size, icon, report title, company name, and a name and width for each column. The column
' settings live in an array sized from the first table when Dataset is assigned, so Dataset has to
' be set before any GridColumnName or GridColumnWidth, and every indexed access goes through
' ValidateColumnIndex. ShowView then copies each setting onto a new frmLookup, shows it modally
' and disposes it.
Imports System.Data 
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms

Imports DrateZa.DrateZa.FileConnectionProperties

Public Class cView
    Inherits cLookup
    Private moException As cException
    Private mbShowSelection As Boolean
    Private mnFormHeight As Single
    Private mnFormWidth As Single
    Private moFormIcon As Form

    Public Property FormHeight() As Single
        Get
            Return mnFormHeight
        End Get
        Set(ByVal Value As Single)
            mnFormHeight = Value
        End Set
    End Property

    Public Property FormWidth() As Single
        Get
            Return mnFormWidth
        End Get
        Set(ByVal Value As Single)
            mnFormWidth = Value
        End Set
    End Property

    Public Property FormIcon() As Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal Value As Form)
            moFormIcon = Value
        End Set
    End Property

    Public Property ShowSelection() As Boolean
        Get
            Return mbShowSelection
        End Get
        Set(ByVal Value As Boolean)
            mbShowSelection = Value
        End Set
    End Property

    ''' <summary>
    ''' One entry per data column, holding the header text and width passed to frmLookup.
    ''' </summary>
    Private Structure ColumnDetails
        Friend nColumnWidth As Single
        Friend sColumnName As String
    End Structure

    Private muaColumnsInfo() As ColumnDetails

    ''' <summary>
    ''' Default indexer, so view(2) reads or sets the width of column 2. An invalid index makes Get
    ''' return 0 and Set do nothing.
    ''' </summary>
    Default Public Overloads Property GridColumnWidth(ByVal iColumnIndex As Int32) As Single
        Get
            If ValidateColumnIndex(iColumnIndex) = True Then
                Return muaColumnsInfo(iColumnIndex).nColumnWidth
            End If
        End Get
        Set(ByVal Value As Single)
            If ValidateColumnIndex(iColumnIndex) = True Then
                muaColumnsInfo(iColumnIndex).nColumnWidth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' An invalid index returns Nothing and ignores the assignment.
    ''' </summary>
    Public Overloads Property GridColumnName(ByVal iColumnIndex As Int32) As String
        Get
            If ValidateColumnIndex(iColumnIndex) = True Then
                Return muaColumnsInfo(iColumnIndex).sColumnName
            End If
        End Get
        Set(ByVal Value As String)
            If ValidateColumnIndex(iColumnIndex) = True Then
                muaColumnsInfo(iColumnIndex).sColumnName = Value
            End If
        End Set
    End Property

    Public Overloads Property Dataset() As DataSet
        Get
            Return moDataSet
        End Get

        Set(ByVal oDataSet As DataSet)
            moDataSet = oDataSet
            If Not (moDataSet Is Nothing) Then
                ' ReDim without Preserve clears any names and widths set earlier, and a table with
                ' no columns gives an empty array. Assigning Nothing keeps the old array.
                ReDim muaColumnsInfo(moDataSet.Tables(0).Columns.Count - 1)
            End If
        End Set
    End Property

    Dim moDataSet As DataSet
    Dim msReportTitle As String
    Dim msComapnyName As String

    Public WriteOnly Property ExcelReportTitle() As String
        Set(ByVal Value As String)
            msReportTitle = Value
        End Set
    End Property

    Public WriteOnly Property CompanayName() As String
        Set(ByVal Value As String)
            msComapnyName = Value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing and returns False when no data set is set. Otherwise it passes every setting to
    ''' frmLookup, shows it modally and returns True once it is closed.
    ''' </summary>
    Public Overloads Function ShowView() As Boolean

        Dim iCounter As Int32
        Dim frmLookup As frmLookup


        Try
            If Not moDataSet Is Nothing Then

                frmLookup = New frmLookup
                With frmLookup
                    .ShowAsView = True
                    .DataSet = moDataSet
                    .ShowSearchMenu = True
                    .AllowMultiSelect = AllowMultiSelect
                    .ShowSelection = mbShowSelection
                    .Caption = Caption
                    .FormHeight = mnFormHeight
                    .FormWidth = mnFormWidth

                    ' Only a set icon is passed on, so otherwise frmLookup keeps its own.
                    If moFormIcon IsNot Nothing Then
                        .FormIcon = moFormIcon
                    End If

                    .CompanayName = msComapnyName
                    .ExcelReportTitle = msReportTitle
                    ' Entries never set pass Nothing and 0 through.
                    For iCounter = 0 To muaColumnsInfo.Length - 1
                        .GridColumnName(iCounter) = muaColumnsInfo(iCounter).sColumnName
                        .GridColumnWidth(iCounter) = muaColumnsInfo(iCounter).nColumnWidth
                    Next

                    .StartPosition = FormStartPosition.CenterScreen
                    .ShowDialog()
                    ' A form shown with ShowDialog is only hidden when it closes, so it is
                    ' disposed here once the dialog returns.
                    .Dispose()
                    ShowView = True
                End With
            End If
        Catch oException As Exception
            ' An exception at any step returns False after the handler runs.
            ShowView = False
            moException.HandleException(oException)
        Finally
            frmLookup = Nothing
        End Try
    End Function

    Private Function ValidateColumnIndex(ByVal iColIndex As Int32) As Boolean

        Try
            ValidateColumnIndex = True
            ' Valid indexes run from 0 to Count - 1: with three columns, 0 to 2 pass and 3 fails.
            ' With no data set the Tables access throws, which is caught and also gives False.
            If iColIndex < 0 Or iColIndex >= (moDataSet.Tables(0).Columns.Count) Then
                ValidateColumnIndex = False
            End If
        Catch oException As Exception
            ValidateColumnIndex = False
            moException.HandleException(oException)
        End Try
    End Function

    ''' <summary>
    ''' The handler is created here because ValidateColumnIndex and ShowView call it from their
    ''' Catch blocks.
    ''' </summary>
    Sub New()
        moException = New cException
    End Sub
End Class
