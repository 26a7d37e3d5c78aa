''' <summary>
''' The lookup and view dialog behind cLookup.ShowLookup and cView.ShowView. It shows the first
''' table of DataSet in a grid. In lookup mode OK returns the chosen rows in SelectedDataSet; in
''' view mode (ShowAsView) the rows are shown and can be exported to Excel. The properties may also
''' be set while the dialog is open, as cLookup does from its IndexChanged handler.
''' </summary>
Public Class frmLookup

#Region "Declarations"

    ''' <summary>
    ''' Raised when another item of the combo box is chosen, with its index and text.
    ''' </summary>
    Friend Event IndexChanged(ByVal iSelectedIndex As Integer, ByVal sSelectedText As String)

    Private msMessageTitle As String = Application.ProductName
    Private moFormIcon As Form
    Private moDataSet As DataSet
    ''' <summary>
    ''' Stays without tables unless OK is pressed with rows chosen.
    ''' </summary>
    Private moSelectedDataSet As New DataSet
    Private mbAllowMultiSelect As Boolean
    Private mbShowSelection As Boolean
    Private mbShowSearchMenu As Boolean
    Private mbSaveMenu As Boolean
    Private mbFilterMenu As Boolean
    Private mbArchiveMenu As Boolean
    Private mbHelpMenu As Boolean
    Private mbShowComboBox As Boolean
    Private moLookupComboBox As ComboBox
    Private mbComboBox_SetDefaultLookup As Boolean
    Private miComboBox_SetDefaultLookupIndex As Integer
    ''' <summary>
    ''' Indexed like the callers' indexes; a slot never written stays Nothing and is skipped.
    ''' </summary>
    Private msHiddenColumnName() As String = New String() {}
    Private msGridColumnName() As String = New String() {}
    Private mnGridColumnWidth() As Single = New Single() {}
    Private mnFormHeight As Single
    Private mnFormWidth As Single
    Private mbShowAsView As Boolean
    Private msCompanyName As String
    Private msExcelReportTitle As String

    Private moSearch As cSearch
    Private moGridNavigate As New cGridNavigate
    Private moException As New cException

#End Region

#Region "Properties"

    Friend Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Friend Property MessageTitle() As String
        Get
            Return msMessageTitle
        End Get
        Set(ByVal Value As String)
            msMessageTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' The dialog takes this form's icon. Nothing keeps the icon it has.
    ''' </summary>
    Friend Property FormIcon() As Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal Value As Form)
            moFormIcon = Value
            If Not moFormIcon Is Nothing Then
                Me.Icon = moFormIcon.Icon
            End If
        End Set
    End Property

    ''' <summary>
    ''' Once the dialog has loaded, a new data set is shown at once.
    ''' </summary>
    Friend Property DataSet() As DataSet
        Get
            Return moDataSet
        End Get
        Set(ByVal Value As DataSet)
            moDataSet = Value
            If Me.IsHandleCreated Then
                SetGrid()
            End If
        End Set
    End Property

    Friend Property AllowMultiSelect() As Boolean
        Get
            Return mbAllowMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            mbAllowMultiSelect = Value
            grdLookup.MultiSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' View mode only: False keeps every row unselected.
    ''' </summary>
    Friend Property ShowSelection() As Boolean
        Get
            Return mbShowSelection
        End Get
        Set(ByVal Value As Boolean)
            mbShowSelection = Value
        End Set
    End Property

    Friend Property ShowSearchMenu() As Boolean
        Get
            Return mbShowSearchMenu
        End Get
        Set(ByVal Value As Boolean)
            mbShowSearchMenu = Value
            tlsSepSearch.Visible = Value
            tlsTxtSearch.Visible = Value
            tlsBtnFind.Visible = Value
            tlsBtnFindNext.Visible = Value
        End Set
    End Property

    Friend Property SaveMenu() As Boolean
        Get
            Return mbSaveMenu
        End Get
        Set(ByVal Value As Boolean)
            mbSaveMenu = Value
        End Set
    End Property

    Friend Property FilterMenu() As Boolean
        Get
            Return mbFilterMenu
        End Get
        Set(ByVal Value As Boolean)
            mbFilterMenu = Value
        End Set
    End Property

    Friend Property ArchiveMenu() As Boolean
        Get
            Return mbArchiveMenu
        End Get
        Set(ByVal Value As Boolean)
            mbArchiveMenu = Value
        End Set
    End Property

    Friend Property HelpMenu() As Boolean
        Get
            Return mbHelpMenu
        End Get
        Set(ByVal Value As Boolean)
            mbHelpMenu = Value
        End Set
    End Property

    Friend Property ShowComboBox() As Boolean
        Get
            Return mbShowComboBox
        End Get
        Set(ByVal Value As Boolean)
            mbShowComboBox = Value
            cboLookup.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Its items are copied into the dialog's own combo box when the dialog loads.
    ''' </summary>
    Friend Property LookupComboBox() As ComboBox
        Get
            Return moLookupComboBox
        End Get
        Set(ByVal Value As ComboBox)
            moLookupComboBox = Value
        End Set
    End Property

    Friend Property ComboBox_SetDefaultLookup() As Boolean
        Get
            Return mbComboBox_SetDefaultLookup
        End Get
        Set(ByVal Value As Boolean)
            mbComboBox_SetDefaultLookup = Value
        End Set
    End Property

    Friend Property ComboBox_SetDefaultLookupIndex() As Integer
        Get
            Return miComboBox_SetDefaultLookupIndex
        End Get
        Set(ByVal Value As Integer)
            miComboBox_SetDefaultLookupIndex = Value
        End Set
    End Property

    Friend WriteOnly Property HiddenColumnName(ByVal iIndex As Integer) As String
        Set(ByVal Value As String)
            If iIndex > msHiddenColumnName.GetUpperBound(0) Then
                ReDim Preserve msHiddenColumnName(iIndex)
            End If
            msHiddenColumnName(iIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' View mode only: the header of column iColumnIndex. Nothing or "" keeps the column name.
    ''' </summary>
    Friend WriteOnly Property GridColumnName(ByVal iColumnIndex As Integer) As String
        Set(ByVal Value As String)
            If iColumnIndex > msGridColumnName.GetUpperBound(0) Then
                ReDim Preserve msGridColumnName(iColumnIndex)
            End If
            msGridColumnName(iColumnIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' View mode only: the width of column iColumnIndex in pixels. 0 keeps the grid's width.
    ''' </summary>
    Friend WriteOnly Property GridColumnWidth(ByVal iColumnIndex As Integer) As Single
        Set(ByVal Value As Single)
            If iColumnIndex > mnGridColumnWidth.GetUpperBound(0) Then
                ReDim Preserve mnGridColumnWidth(iColumnIndex)
            End If
            mnGridColumnWidth(iColumnIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' View mode only; 0 keeps the designed height.
    ''' </summary>
    Friend Property FormHeight() As Single
        Get
            Return mnFormHeight
        End Get
        Set(ByVal Value As Single)
            mnFormHeight = Value
        End Set
    End Property

    Friend Property FormWidth() As Single
        Get
            Return mnFormWidth
        End Get
        Set(ByVal Value As Single)
            mnFormWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' True shows the rows only: Close and the Excel export replace OK and Cancel.
    ''' </summary>
    Friend Property ShowAsView() As Boolean
        Get
            Return mbShowAsView
        End Get
        Set(ByVal Value As Boolean)
            mbShowAsView = Value
            btnOK.Visible = Not Value
            btnCancel.Visible = Not Value
            btnClose.Visible = Value
            btnExport.Visible = Value
            If Value Then
                Me.CancelButton = btnClose
            Else
                Me.CancelButton = btnCancel
            End If
        End Set
    End Property

    Friend WriteOnly Property CompanayName() As String
        Set(ByVal Value As String)
            msCompanyName = Value
        End Set
    End Property

    Friend WriteOnly Property ExcelReportTitle() As String
        Set(ByVal Value As String)
            msExcelReportTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' After OK: a data set holding one table, a copy of the chosen rows. Otherwise it has no
    ''' tables.
    ''' </summary>
    Friend ReadOnly Property SelectedDataSet() As DataSet
        Get
            Return moSelectedDataSet
        End Get
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Binds the grid to the first table, hides the hidden columns, in view mode sets the given
    ''' headers and widths, and applies the colour settings.
    ''' </summary>
    Private Sub SetGrid()
        Dim iIndex As Integer
        Dim oTable As DataTable

        Try
            grdLookup.DataSource = Nothing
            If moDataSet Is Nothing OrElse moDataSet.Tables.Count = 0 Then
                Exit Sub
            End If

            oTable = moDataSet.Tables(0)
            grdLookup.DataSource = oTable

            For iIndex = 0 To msHiddenColumnName.Length - 1
                If msHiddenColumnName(iIndex) <> "" AndAlso grdLookup.Columns.Contains(msHiddenColumnName(iIndex)) Then
                    grdLookup.Columns(msHiddenColumnName(iIndex)).Visible = False
                End If
            Next

            If mbShowAsView Then
                For iIndex = 0 To oTable.Columns.Count - 1
                    With grdLookup.Columns(oTable.Columns(iIndex).ColumnName)
                        If iIndex < msGridColumnName.Length AndAlso msGridColumnName(iIndex) <> "" Then
                            .HeaderText = msGridColumnName(iIndex)
                        End If
                        If iIndex < mnGridColumnWidth.Length AndAlso mnGridColumnWidth(iIndex) > 0 Then
                            .Width = CInt(mnGridColumnWidth(iIndex))
                        End If
                    End With
                Next
            End If

            Dim oColorSetting As New cColorSetting
            oColorSetting.ApplyColorSetting_ForGrid(grdLookup)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the dialog's combo box from LookupComboBox. Choosing the default item raises
    ''' IndexChanged, so the caller can supply its data set.
    ''' </summary>
    Private Sub SetComboBox()
        Dim oItem As Object

        Try
            cboLookup.Items.Clear()
            If Not moLookupComboBox Is Nothing Then
                cboLookup.DisplayMember = moLookupComboBox.DisplayMember
                For Each oItem In moLookupComboBox.Items
                    cboLookup.Items.Add(oItem)
                Next
            End If
            If mbComboBox_SetDefaultLookup Then
                cboLookup.SelectedIndex = miComboBox_SetDefaultLookupIndex
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Events"

    Private Sub frmLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If mbShowAsView Then
                If mnFormWidth > 0 Then
                    Me.Width = CInt(mnFormWidth)
                End If
                If mnFormHeight > 0 Then
                    Me.Height = CInt(mnFormHeight)
                End If
            End If

            SetGrid()

            If mbShowComboBox Then
                SetComboBox()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub cboLookup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLookup.SelectedIndexChanged
        Try
            RaiseEvent IndexChanged(cboLookup.SelectedIndex, cboLookup.GetItemText(cboLookup.SelectedItem))
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub grdLookup_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdLookup.SelectionChanged
        Try
            If mbShowAsView AndAlso Not mbShowSelection Then
                grdLookup.ClearSelection()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub tlsBtnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnFirst.Click
        moGridNavigate.MoveFirst(grdLookup)
    End Sub

    Private Sub tlsBtnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnPrevious.Click
        moGridNavigate.MovePrevious(grdLookup)
    End Sub

    Private Sub tlsBtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnNext.Click
        moGridNavigate.MoveNext(grdLookup)
    End Sub

    Private Sub tlsBtnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnLast.Click
        moGridNavigate.MoveLast(grdLookup)
    End Sub

    ''' <summary>
    ''' Searches the column the grid is sorted by, or the first shown column while it is unsorted.
    ''' Find Next stays enabled while cSearch has further matches.
    ''' </summary>
    Private Sub tlsBtnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnFind.Click
        Dim oColumn As DataGridViewColumn

        Try
            oColumn = grdLookup.SortedColumn
            If oColumn Is Nothing Then
                For Each oColumn In grdLookup.Columns
                    If oColumn.Visible Then
                        Exit For
                    End If
                Next
            End If

            moSearch = New cSearch
            With moSearch
                .SourceForm = Me
                .SourceDataSet = moDataSet
                .SourceGrid = grdLookup
                .SourceSortedColumn = oColumn.DataPropertyName
                .SourceSortedColumnIndex = moDataSet.Tables(0).Columns.IndexOf(oColumn.DataPropertyName)
                .GetFirstRow(tlsTxtSearch.Text)
            End With
            tlsBtnFindNext.Enabled = moSearch.SearchNext
        Catch ex As Exception
            tlsBtnFindNext.Enabled = False
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub tlsBtnFindNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsBtnFindNext.Click
        Try
            moSearch.GetNextRow()
            tlsBtnFindNext.Enabled = moSearch.SearchNext
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A row counts as chosen when it or any of its cells is selected. The chosen rows are
    ''' copied in grid order into one table, which becomes SelectedDataSet's only table.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oTable As DataTable
        Dim oRow As DataGridViewRow
        Dim oCell As DataGridViewCell

        Try
            moSelectedDataSet = New DataSet
            If Not grdLookup.DataSource Is Nothing Then
                Dim lbChosen(grdLookup.Rows.Count) As Boolean
                For Each oCell In grdLookup.SelectedCells
                    lbChosen(oCell.RowIndex) = True
                Next

                oTable = CType(grdLookup.DataSource, DataTable).Clone()
                For Each oRow In grdLookup.Rows
                    If oRow.Selected OrElse lbChosen(oRow.Index) Then
                        oTable.ImportRow(CType(oRow.DataBoundItem, DataRowView).Row)
                    End If
                Next
                If oTable.Rows.Count > 0 Then
                    moSelectedDataSet.Tables.Add(oTable)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        moSelectedDataSet = New DataSet
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes CompanayName and ExcelReportTitle in the first two rows of a new sheet, the column
    ''' names and rows from row 4, and shows the sheet. A failure shows cExcelClass's message.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim oExcel As New cExcelClass

        Try
            If oExcel.InitExcel() Then
                oExcel.PutValueInCell(1, 1, msCompanyName)
                oExcel.PutValueInCell(2, 1, msExcelReportTitle)
                If oExcel.SendDataToExcel(moDataSet, 4, 1, cExcelClass.EnumExcelExportOptions.ShowOnly, True, True) Then
                    Exit Sub
                End If
            End If
            MsgBox(oExcel.ErrorMessage, MsgBoxStyle.Information, msMessageTitle)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

End Class
