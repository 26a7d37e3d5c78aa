Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer) on a free port with a database folder of its
''' own, and stops it when the tests of the collection are done. The tests run on one thread of
''' its own (see OnTestThread).
''' </summary>
Public Class DatabaseServerFixture
    Implements IDisposable

    Private moProcess As Process
    Private msFolder As String
    Private moThread As Thread
    Private moWork As New BlockingCollection(Of Action)

    Public ReadOnly Property Server() As String

    Public Sub New()
        moThread = New Thread(Sub()
                                  For Each oWork As Action In moWork.GetConsumingEnumerable()
                                      oWork()
                                  Next
                              End Sub)
        moThread.SetApartmentState(ApartmentState.STA)
        moThread.IsBackground = True
        moThread.Start()
        ' Under Mono each My.Application.Log (one per assembly and thread) has a file listener of
        ' its own besides the one they share, all on the same log file, and the second listener to
        ' write gets a sharing violation. On this thread BradeVik and DrateZa keep only the shared
        ' one, writing to a file of these tests.
        OnTestThread(Sub()
                         For Each oAssembly As Assembly In {GetType(BradeVik.cDatabase).Assembly, GetType(DrateZa.ClsLangMaint).Assembly}
                             Dim oMy As Type = oAssembly.GetType(oAssembly.GetName().Name & ".My.MyProject")
                             Dim oApplication As Object = oMy.GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
                             Dim oLog As Logging.Log = CType(CallByName(oApplication, "Log", CallType.Get), Logging.Log)
                             For i As Integer = oLog.TraceSource.Listeners.Count - 1 To 0 Step -1
                                 If TypeOf oLog.TraceSource.Listeners(i) Is Logging.FileLogTraceListener AndAlso oLog.TraceSource.Listeners(i) IsNot oLog.DefaultFileLogWriter Then oLog.TraceSource.Listeners.RemoveAt(i)
                             Next
                             oLog.DefaultFileLogWriter.BaseFileName = "SqlServerTests"
                         Next
                     End Sub)

        Dim oProbe As New TcpListener(IPAddress.Loopback, 0)
        oProbe.Start()
        Dim iPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
        oProbe.Stop()

        msFolder = Path.Combine(Path.GetTempPath(), "sqlserver-tests-" & Guid.NewGuid().ToString("N"))
        Dim oStart As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe") & """ " & iPort & " """ & msFolder & """")
        oStart.UseShellExecute = False
        oStart.RedirectStandardOutput = True
        moProcess = Process.Start(oStart)
        ' the stand-in writes one line once it listens
        If moProcess.StandardOutput.ReadLine() Is Nothing Then Throw New InvalidOperationException("The SQL Server stand-in did not start.")
        Server = "127.0.0.1," & iPort
    End Sub

    ''' <summary>
    ''' Runs oTest on the one thread these tests share. My.Application belongs to a thread, and
    ''' under Mono a second My.Application.Log writing to the same log file (from another thread
    ''' or another assembly) fails with a sharing violation.
    ''' </summary>
    Public Sub OnTestThread(ByVal oTest As Action)
        Dim oError As Exception = Nothing
        Using oDone As New ManualResetEventSlim
            moWork.Add(Sub()
                           Try
                               oTest()
                           Catch ex As Exception
                               oError = ex
                           Finally
                               oDone.Set()
                           End Try
                       End Sub)
            oDone.Wait()
        End Using
        If oError IsNot Nothing Then ExceptionDispatchInfo.Capture(oError).Throw()
    End Sub

    ''' <summary>
    ''' A cDatabase for catalogue sCatalog with a SQL login, not yet opened.
    ''' </summary>
    Public Function NewDatabase(ByVal sCatalog As String) As BradeVik.cDatabase
        Dim oDatabase As New BradeVik.cDatabase
        oDatabase.DatabaseType = BradeVik.DataSourceType.SQLServer
        oDatabase.DatabaseServer = Server
        oDatabase.DatabaseName = sCatalog
        oDatabase.SQLLoginId = "sa"
        oDatabase.SQLPassword = "sa"
        oDatabase.LoginId = "tester"
        Return oDatabase
    End Function

    ''' <summary>
    ''' Runs set-up SQL straight through SqlClient, with oValues as its parameters @p0, @p1 ...,
    ''' and returns the first value of its result.
    ''' </summary>
    Public Function Run(ByVal sCatalog As String, ByVal sSql As String, ByVal ParamArray oValues() As Object) As Object
        Using oConn As New SqlConnection("Data Source=" & Server & ";Initial Catalog=" & sCatalog & ";uid=sa;pwd=sa")
            oConn.Open()
            Using oCmd As New SqlCommand(sSql, oConn)
                For iValue As Integer = 0 To oValues.Length - 1
                    oCmd.Parameters.AddWithValue("@p" & iValue, oValues(iValue))
                Next
                Return oCmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moWork.CompleteAdding()
        SqlConnection.ClearAllPools()
        If Not moProcess.HasExited Then moProcess.Kill()
        moProcess.WaitForExit()
        moProcess.Dispose()
        If Directory.Exists(msFolder) Then Directory.Delete(msFolder, True)
    End Sub
End Class

<CollectionDefinition("SqlServer")>
Public Class DatabaseServerCollection
    Implements ICollectionFixture(Of DatabaseServerFixture)
End Class

''' <summary>
''' What the BradeVik and SQL Server tests share.
''' </summary>
Friend Module DatabaseTestHelpers

    ''' <summary>
    ''' The text BradeVik's language file gives message iNumber (GetLangString is Friend there).
    ''' </summary>
    Friend Function LangText(ByVal iNumber As Integer) As String
        Dim oMethod As MethodInfo = GetType(BradeVik.cLangInitialize).GetMethod("GetLangString", BindingFlags.NonPublic Or BindingFlags.Static)
        Return CStr(oMethod.Invoke(Nothing, New Object() {CStr(iNumber)}))
    End Function

    ''' <summary>
    ''' Runs fnAction while a Timer hands each visible form of this thread (a modal dialog or
    ''' message box) to oAnswer. After 20 seconds the forms are closed instead, so no test hangs.
    ''' </summary>
    Friend Function WithDialogs(Of T)(ByVal oAnswer As Action(Of Form), ByVal fnAction As Func(Of T)) As T
        Dim oTimer As New System.Windows.Forms.Timer
        Dim iTicks As Integer = 0

        oTimer.Interval = 200
        AddHandler oTimer.Tick, Sub()
                                    oTimer.Stop()
                                    iTicks += 1
                                    Dim oForms As New List(Of Form)
                                    For Each oForm As Form In Application.OpenForms
                                        ' forms of other tests' threads are theirs to answer
                                        If oForm.Visible AndAlso Not oForm.InvokeRequired Then oForms.Add(oForm)
                                    Next
                                    For Each oForm As Form In oForms
                                        If iTicks > 100 Then oForm.Close() Else oAnswer(oForm)
                                    Next
                                    oTimer.Start()
                                End Sub
        oTimer.Start()
        Try
            Return fnAction()
        Finally
            oTimer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' A table named Items with the given columns (name, type) and rows.
    ''' </summary>
    Friend Function Items(ByVal oColumns As Object(,), ByVal ParamArray oRows As Object()()) As DataSet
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
End Module
