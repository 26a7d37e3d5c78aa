''' <summary>
''' Drives the modal frmLookup from a Timer: waits until the dialog shows, runs the given steps on
''' it and closes it if the steps left it open. A failure inside the steps is kept and thrown by
''' Check once the dialog has returned. Tests that use it run in the collection Host settings, as
''' cGridNavigate and cColorSetting keep Shared state and the dialog writes the host's colour
''' settings.
''' </summary>
Friend Class LookupDriver
    Private ReadOnly moTimer As New Timer
    Private ReadOnly moSteps As Action(Of BradeVik.frmLookup)
    Private moFailure As Exception
    Private miTicks As Integer

    Friend Sub New(ByVal oSteps As Action(Of BradeVik.frmLookup))
        moSteps = oSteps
        moTimer.Interval = 50
        AddHandler moTimer.Tick, AddressOf Timer_Tick
        moTimer.Start()
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim oForm As BradeVik.frmLookup = Nothing
        For Each oOpen As Form In Application.OpenForms
            If TypeOf oOpen Is BradeVik.frmLookup AndAlso oOpen.Visible Then oForm = CType(oOpen, BradeVik.frmLookup)
        Next
        miTicks += 1
        If oForm Is Nothing Then
            If miTicks > 200 Then moTimer.Stop()
            Exit Sub
        End If
        moTimer.Stop()
        Try
            moSteps(oForm)
        Catch ex As Exception
            moFailure = ex
        End Try
        If Not oForm.IsDisposed AndAlso oForm.Visible Then oForm.Close()
    End Sub

    Friend Sub Check()
        moTimer.Dispose()
        If moFailure IsNot Nothing Then Throw New Exception(moFailure.Message, moFailure)
    End Sub

    ''' <summary>
    ''' A table named Items with the given columns (name, type) and rows.
    ''' </summary>
    Friend Shared Function Items(ByVal oColumns As Object(,), ByVal ParamArray oRows As Object()()) As DataSet
        Dim oDataSet As New DataSet
        Dim oTable As DataTable = oDataSet.Tables.Add("Items")
        For iIndex As Integer = 0 To oColumns.GetUpperBound(0)
            oTable.Columns.Add(CStr(oColumns(iIndex, 0)), CType(oColumns(iIndex, 1), Type))
        Next
        For Each oRow As Object() In oRows
            oTable.Rows.Add(oRow)
        Next
        Return oDataSet
    End Function
End Class
