''' <summary>
''' Drives the modal frmLookup from a Timer: waits until the dialog shows, runs the given steps on
''' it and closes it if the steps left it open. A failure inside the steps is kept and thrown by
''' Check once the dialog has returned. Tests that use it share the collection LookupDialog, as
''' cGridNavigate and cColorSetting keep Shared state.
''' </summary>
Friend Class LookupDriver
    ''' <summary>
    ''' My.Application.Log is one per assembly and thread, all writing the same file, and under
    ''' Mono a log cannot open that file while another one holds it: its write then throws out of
    ''' the Catch that logs. Run therefore executes every test of the collection on this one
    ''' thread, whose BradeVik and DrateZa logs get files of their own (OwnLogFiles).
    ''' </summary>
    Private Shared ReadOnly moQueue As New Concurrent.BlockingCollection(Of Action)
    Private Shared moThread As Threading.Thread

    Private ReadOnly moTimer As New Timer
    Private ReadOnly moSteps As Action(Of Form)
    Private moFailure As Exception
    Private miTicks As Integer

    Friend Sub New(ByVal oSteps As Action(Of Form))
        moSteps = oSteps
        moTimer.Interval = 50
        AddHandler moTimer.Tick, AddressOf Timer_Tick
        moTimer.Start()
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim oForm As Form = Nothing
        For Each oOpen As Form In Application.OpenForms
            If TypeOf oOpen Is BradeVik.frmLookup AndAlso oOpen.Visible Then oForm = oOpen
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

    Friend Shared Sub Run(ByVal oTest As Action)
        Dim oFailure As Exception = Nothing
        SyncLock moQueue
            If moThread Is Nothing Then
                moThread = New Threading.Thread(Sub()
                                                    OwnLogFiles()
                                                    For Each oWork As Action In moQueue.GetConsumingEnumerable()
                                                        oWork()
                                                    Next
                                                End Sub)
                moThread.IsBackground = True
                moThread.SetApartmentState(Threading.ApartmentState.STA)
                moThread.Start()
            End If
        End SyncLock
        Using oDone As New Threading.ManualResetEventSlim
            moQueue.Add(Sub()
                            Try
                                oTest()
                            Catch ex As Exception
                                oFailure = ex
                            Finally
                                oDone.Set()
                            End Try
                        End Sub)
            oDone.Wait()
        End Using
        If oFailure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oFailure).Throw()
    End Sub

    Private Shared Sub OwnLogFiles()
        For Each oAssembly As Reflection.Assembly In {GetType(BradeVik.cLookup).Assembly, GetType(DrateZa.ClsLangMaint).Assembly}
            Dim sName As String = oAssembly.GetName().Name
            Dim oApplication As Object = oAssembly.GetType(sName & ".My.MyProject").GetProperty("Application", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
            oApplication.Log.DefaultFileLogWriter.BaseFileName = sName & "-LookupTests"
        Next
    End Sub

    Friend Shared Function Grid(ByVal oForm As Form) As DataGridView
        Return CType(oForm.Controls.Find("grdLookup", True)(0), DataGridView)
    End Function

    Friend Shared Sub Click(ByVal oForm As Form, ByVal sName As String)
        Dim oFound() As Control = oForm.Controls.Find(sName, True)
        If oFound.Length > 0 Then
            CType(oFound(0), Button).PerformClick()
        Else
            ToolItem(oForm, sName).PerformClick()
        End If
    End Sub

    Friend Shared Function ToolItem(ByVal oForm As Form, ByVal sName As String) As ToolStripItem
        Return CType(oForm.Controls.Find("tlsLookup", True)(0), ToolStrip).Items(sName)
    End Function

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
