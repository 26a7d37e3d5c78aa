' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by CompareXLS (CCompareExcel, frmCompareMultipleXLS): an Excel instance that opens, changes
' and saves real .xls and .xlsx files through NPOI. Made visible, it shows a plain window listing
' each sheet's cells.

''' <summary>
''' One Excel instance: its open workbooks, the active one, and the window shown while Visible.
''' </summary>
Partial Public Class Application

    Private moWorkbooks As Workbooks
    Private moWorksheetFunction As WorksheetFunction
    Private mfrmView As frmWorkbookView

    Public Sub New()
        moWorkbooks = New Workbooks(Me)
        moWorksheetFunction = New WorksheetFunction
    End Sub

    Public ReadOnly Property Workbooks() As Workbooks
        Get
            Return moWorkbooks
        End Get
    End Property

    ''' <summary>
    ''' The last workbook opened or added and not yet closed; Nothing when none is open.
    ''' </summary>
    Friend ReadOnly Property ActiveWorkbook() As Workbook
        Get
            If moWorkbooks.List.Count = 0 Then
                Return Nothing
            End If
            Return moWorkbooks.List(moWorkbooks.List.Count - 1)
        End Get
    End Property

    ''' <summary>
    ''' The sheets of the active workbook.
    ''' </summary>
    Public ReadOnly Property Sheets() As Sheets
        Get
            Return ActiveWorkbook.Sheets
        End Get
    End Property

    Public ReadOnly Property ActiveSheet() As Object
        Get
            Return ActiveWorkbook.ActiveSheet
        End Get
    End Property

    ''' <summary>
    ''' All columns of the active sheet.
    ''' </summary>
    Public ReadOnly Property Columns() As Range
        Get
            Return ActiveWorkbook.ActiveSheet.Columns
        End Get
    End Property

    ''' <summary>
    ''' The stand-in asks nothing of the user, so setting it changes nothing.
    ''' </summary>
    Public WriteOnly Property DisplayAlerts() As Boolean
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public ReadOnly Property WorksheetFunction() As WorksheetFunction
        Get
            Return moWorksheetFunction
        End Get
    End Property

    ''' <summary>
    ''' True shows the window with the cells of every open workbook (built afresh each time);
    ''' False hides it.
    ''' </summary>
    Public WriteOnly Property Visible() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                If mfrmView IsNot Nothing AndAlso Not mfrmView.IsDisposed Then
                    mfrmView.Close()
                End If
                mfrmView = New frmWorkbookView(moWorkbooks.List)
                mfrmView.Show()
            ElseIf mfrmView IsNot Nothing AndAlso Not mfrmView.IsDisposed Then
                mfrmView.Hide()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Closes every workbook without saving and the window, as Excel does with alerts off.
    ''' </summary>
    Public Sub Quit()
        Do While moWorkbooks.List.Count > 0
            moWorkbooks.List(0).Close()
        Loop
        If mfrmView IsNot Nothing AndAlso Not mfrmView.IsDisposed Then
            mfrmView.Close()
        End If
        mfrmView = Nothing
    End Sub

End Class

''' <summary>
''' The class name under which callers create an instance (New Excel.ApplicationClass).
''' </summary>
Partial Public Class ApplicationClass
    Inherits Application
End Class

''' <summary>
''' The open workbooks of one instance, in the order they were opened or added.
''' </summary>
Partial Public Class Workbooks

    Private moApplication As Application
    Friend ReadOnly List As New List(Of Workbook)

    Friend Sub New(ByVal oApplication As Application)
        moApplication = oApplication
    End Sub

    ''' <summary>
    ''' Reads the .xls or .xlsx file into memory, so the file stays free until Save writes it back.
    ''' </summary>
    Public Function Open(ByVal Filename As String) As Workbook
        Dim oBook As IWorkbook
        Using oStream As New MemoryStream(File.ReadAllBytes(Filename))
            oBook = WorkbookFactory.Create(oStream)
        End Using
        Return AddToList(New Workbook(moApplication, oBook, Path.GetFullPath(Filename)))
    End Function

    ''' <summary>
    ''' A new .xls workbook with Excel's three default sheets, Sheet1 active.
    ''' </summary>
    Public Function Add() As Workbook
        Dim oBook As IWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
        oBook.CreateSheet("Sheet1")
        oBook.CreateSheet("Sheet2")
        oBook.CreateSheet("Sheet3")
        oBook.SetActiveSheet(0)
        Return AddToList(New Workbook(moApplication, oBook, ""))
    End Function

    Private Function AddToList(ByVal oWorkbook As Workbook) As Workbook
        List.Add(oWorkbook)
        Return oWorkbook
    End Function

End Class

''' <summary>
''' Worksheet functions over a range.
''' </summary>
Partial Public Class WorksheetFunction

    ''' <summary>
    ''' The number of cells in the range that are not empty.
    ''' </summary>
    Public Function CountA(ByVal Arg1 As Object) As Double
        Dim oRange As Range = CType(Arg1, Range)
        Dim dCount As Double = 0
        For Each oCell As ICell In oRange.Sheet.CellsIn(oRange)
            If oCell.CellType <> CellType.Blank Then
                dCount = dCount + 1
            End If
        Next
        Return dCount
    End Function

End Class
