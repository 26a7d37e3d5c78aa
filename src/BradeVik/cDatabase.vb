' Wraps a single database connection, either an OLE DB connection to an Access file or a SqlClient
' connection to SQL Server, chosen by DatabaseType. Every query, dataset fill and table save goes
' to whichever connection is active. Callers set the connection properties, call OpenConnection
' (which validates them, builds a connection string and opens a new connection), then use
' GetDataSet, ExecuteQuery, Save_To_Database and the Reader_GetFieldValue overloads. BeginTrans,
' CommitTrans and RollbackTrans manage one pending transaction, and every command built here
' attaches it while it is open. Failures are caught rather than thrown: methods return False or
' Nothing, put a GetLangString text in ErrorMsg and pass the exception to the cException handler.
Imports DrateZa.mCommonGlobals
Imports System.Data.SqlClient
Imports System.Data.OleDb

''' <summary>
''' Each method picks the connection and transaction by the current DatabaseType, so the type should
''' stay the same from OpenConnection to CloseConnection. Changing it in between sends calls to the
''' other, unopened connection.
''' </summary>
Public Class cDatabase
    Private moAccessConn As OleDbConnection
    Private moSQLConnection As SqlConnection
    Private msSQLLoginId As String
    Private msSQLPassword As String
    Private msLoginId As String
    Private msPassword As String
    ''' <summary>
    ''' Starts as NotSet in the constructor, which makes validation fail until a caller chooses
    ''' Access or SQLServer.
    ''' </summary>
    Private muDataSourceType As DataSourceType
    Private mbSQLExpress As Boolean
    Private msDATABASENAME As String
    Private mbTrustedConn As Boolean
    Private msMDBPath As String
    Private msMDBPassword As String
    Private msProvider As String
    Private msDatabaseServer As String
    ''' <summary>
    ''' Cleared only at the start of GetDataSet, ValidateReqProperties and ExecuteQuery. Other
    ''' methods leave an older message in place when they return False without an error of their
    ''' own.
    ''' </summary>
    Private msErrorMsg As String
    ''' <summary>
    ''' Set only after a successful Open and cleared by CloseConnection or a failed open. It is not
    ''' resynced if the underlying connection closes by itself.
    ''' </summary>
    Private mbConnectionOpen As Boolean
    Private mbWriteToLog As Boolean
    Private mbShowMessage As Boolean
    Private miTimeOutSeconds As Integer
    ''' <summary>
    ''' Every catch block asks this object whether WriteToLog is set, which decides if a second text
    ''' is appended to ErrorMsg, and then hands it the exception.
    ''' </summary>
    Private moException As New cException
    Private msSQL As String
    Private moAccessTransaction As OleDbTransaction
    Private moSQLTransaction As SqlTransaction
    ''' <summary>
    ''' True between a successful BeginTrans and the matching Commit or Rollback. While it is set,
    ''' each command created here is given the pending transaction object.
    ''' </summary>
    Private mbBeginTrans As Boolean
    Private moGlobalGen As New cGlobalGen

    ''' <summary>
    ''' Raised only from OnRowUpdated, which is attached on the Access save path. It carries the
    ''' inserted row together with the value read back after the insert.
    ''' </summary>
    Public Event IdentityGenerated(ByVal oDataRow As DataRow, ByVal iIdentityValue As Integer)

    Public Property LoginId() As String
      Get
        LoginId = msLoginId
      End Get
      Set(ByVal Value As String)
        msLoginId = Value
      End Set
    End Property

    Public Property Password() As String
      Get
        Password = msPassword
      End Get
      Set(ByVal Value As String)
        msPassword = Value
      End Set
    End Property
    ''' <summary>
    ''' Written into the connection string only when SQLExpress and TrustedConnection are both
    ''' False; in that case validation requires it to be non-empty.
    ''' </summary>
    Public Property SQLLoginId() As String
      Get
        SQLLoginId = msSQLLoginId
      End Get
      Set(ByVal Value As String)
        msSQLLoginId = Value
      End Set
    End Property

    Public Property SQLPassword() As String
      Get
        SQLPassword = msSQLPassword
      End Get
      Set(ByVal Value As String)
        msSQLPassword = Value
      End Set
    End Property


    Public Property DatabaseType() As DataSourceType
      Get
        DatabaseType = muDataSourceType
      End Get
      Set(ByVal Value As DataSourceType)
        muDataSourceType = Value
      End Set
    End Property

    ''' <summary>
    ''' When True, the SQL Server connection string uses integrated security and ignores
    ''' TrustedConnection, SQLLoginId and SQLPassword.
    ''' </summary>
    Public Property SQLExpress() As Boolean
      Get
        SQLExpress = mbSQLExpress
      End Get
      Set(ByVal Value As Boolean)
        mbSQLExpress = Value
      End Set
    End Property

    Public Property DatabaseName() As String
      Get
        DatabaseName = msDATABASENAME
      End Get
      Set(ByVal Value As String)
        msDATABASENAME = Value
      End Set
    End Property


    Public Property TrustedConnection() As Boolean
      Get
        TrustedConnection = mbTrustedConn
      End Get
      Set(ByVal Value As Boolean)
        mbTrustedConn = Value
      End Set
    End Property

    Public Property MDBPath() As String
      Get
        MDBPath = msMDBPath
      End Get
      Set(ByVal Value As String)
        msMDBPath = Value
      End Set
    End Property

    ''' <summary>
    ''' Appended as the Jet database password only when it is not an empty string.
    ''' </summary>
    Public WriteOnly Property MDBPassword() As String
      Set(ByVal Value As String)
        msMDBPassword = Value
      End Set
    End Property

    ''' <summary>
    ''' Read only when building the Access connection string. If it is empty at validation time, a
    ''' default provider is stored here and stays set afterwards.
    ''' </summary>
    Public Property ProviderString() As String
      Get
        ProviderString = msProvider
      End Get
      Set(ByVal Value As String)
        msProvider = Value
      End Set
    End Property

    Public Property DatabaseServer() As String
      Get
        DatabaseServer = msDatabaseServer
      End Get
      Set(ByVal Value As String)
        msDatabaseServer = Value
      End Set
    End Property

    ''' <summary>
    ''' Holds the text of the last failure recorded by any method of this class.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
      Get
        ErrorMsg = msErrorMsg
      End Get
    End Property

    ''' <summary>
    ''' Every branch returns the stored OLE DB connection, so callers get it whether it is open,
    ''' closed or Nothing and must check its State themselves.
    ''' </summary>
    Public ReadOnly Property AccessConnection() As OleDbConnection
      Get
        If mbConnectionOpen AndAlso Not moAccessConn Is Nothing Then
          If moAccessConn.State = ConnectionState.Open Then
            AccessConnection = moAccessConn
          Else
            AccessConnection = moAccessConn
          End If
        Else
          AccessConnection = moAccessConn
        End If
      End Get
    End Property

    ''' <summary>
    ''' Returns the SQL connection only when OpenConnection has succeeded and the connection reports
    ''' Open; otherwise the result is Nothing.
    ''' </summary>
    Public ReadOnly Property SqlConnection() As SqlConnection
      Get
        Dim oRetConnection As SqlConnection = Nothing
        If mbConnectionOpen AndAlso Not moSQLConnection Is Nothing Then
          If moSQLconnection.State = ConnectionState.Open Then
            SqlConnection = moSQLConnection
          Else
            SqlConnection = oRetConnection
          End If
        Else
          SqlConnection = oRetConnection
        End If
      End Get

    End Property

    Public Property TimeOutSeconds() As Integer
      Get
        TimeOutSeconds = miTimeOutSeconds
      End Get
      Set(ByVal Value As Integer)
        miTimeOutSeconds = Value
      End Set
    End Property

    ''' <summary>
    ''' Replaces the handler used by every catch block in this class, so setting it changes logging
    ''' for all later calls.
    ''' </summary>
    Public WriteOnly Property DatabaseException() As cException
      Set(ByVal Value As cException)
        moException = Value
      End Set
    End Property

    ''' <summary>
    ''' Fills a new DataSet with one table named sTableName from the active connection. Returns
    ''' Nothing when the type does not match a created connection, when that connection is not Open,
    ''' or when the query throws; only the last case sets ErrorMsg.
    ''' </summary>
    Public Function GetDataSet(ByVal sSql As String, ByVal sTableName As String) As DataSet
      Dim oAccessDataAdapt As OleDbDataAdapter
      Dim oAccessTable As DataTable
      Dim oDataSet As New DataSet
      Dim oRetDataSet As DataSet = Nothing
      Dim oSQLDataAdapt As SqlDataAdapter
      Dim oSQLTable As DataTable

      Try
        msErrorMsg = ""
        If (muDataSourceType = DataSourceType.Access) AndAlso Not moAccessConn Is Nothing Then
          If moAccessConn.State = ConnectionState.Open Then
            oAccessDataAdapt = New OleDbDataAdapter(sSql, moAccessConn)
            ' AddWithKey makes Fill bring in primary key information, so the filled table can
            ' locate and merge rows by key.
            oAccessDataAdapt.MissingSchemaAction = MissingSchemaAction.AddWithKey
            'If a transaction has been started, then assign it to the command object's transaction property 
            If mbBeginTrans Then
              oAccessDataAdapt.SelectCommand.Transaction = moAccessTransaction
            End If
            oAccessDataAdapt.Fill(oDataSet, sTableName)
            ' Tables(0) is the table Fill just created, because the DataSet starts empty;
            ' FillSchema then applies the source column constraints to it.
            oAccessDataAdapt.FillSchema(oDataSet.Tables(0), SchemaType.Mapped)
            GetDataSet = oDataSet
            Exit Function
          End If
        ElseIf (muDataSourceType = DataSourceType.SQLServer) AndAlso Not moSQLConnection Is Nothing Then
          If moSQLConnection.State = ConnectionState.Open Then
            oSQLDataAdapt = New SqlClient.SqlDataAdapter(sSql, moSQLconnection)
            oSQLDataAdapt.MissingSchemaAction = MissingSchemaAction.AddWithKey
            'If a transaction has been started, then assign it to the command object's transaction property 
            If mbBeginTrans Then
              oSQLDataAdapt.SelectCommand.Transaction = moSQLTransaction
            End If
            oSQLDataAdapt.Fill(oDataSet, sTableName)
            oSQLDataAdapt.FillSchema(oDataSet.Tables(0), SchemaType.Mapped)
            GetDataSet = oDataSet
            Exit Function
          End If
        End If
      Catch ex As Exception
        ' On failure the method falls through to the Nothing return below, so callers should check
        ' for Nothing before reading ErrorMsg.
        msErrorMsg = GetLangString(78)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg & " " & GetLangString(2)
        moException.HandleException(ex)
      End Try

      GetDataSet = oRetDataSet
    End Function

    ''' <summary>
    ''' Writes the pending inserts, updates and deletes of oDataTable back to the database. A
    ''' command builder generates the statements from sSelectSql, so that query must name the same
    ''' table and return its key columns. Returns True only when Update completes; an unopened
    ''' connection gives False without setting ErrorMsg.
    ''' </summary>
    Public Function Save_To_Database(ByVal oDataTable As DataTable, ByVal sSelectSql As String) As Boolean
      Dim oAccessDataAdapt As OleDbDataAdapter
      Dim oCommand As OleDb.OleDbCommand
      Dim oAccessCmdBuilder As OleDbCommandBuilder
      Dim oSQLCmdBuilder As SqlClient.SqlCommandBuilder
      Dim oSQLCommand As New SqlClient.SqlCommand
      Dim oSQLDataAdapt As SqlClient.SqlDataAdapter
      Dim oAccessCommand As OleDb.OleDbCommand
      Dim oSQLCmd As New SqlClient.SqlCommand
      Dim bRetVal As Boolean
      Try
        bRetVal = False

        If (muDataSourceType = DataSourceType.Access) AndAlso Not moAccessConn Is Nothing Then
          If moAccessConn.State = ConnectionState.Open Then
            oCommand = New OleDb.OleDbCommand(sSelectSql, moAccessConn)
            'If a transaction has been started, then assign it to the command object's transaction property 
            If mbBeginTrans Then
              oCommand.Transaction = moAccessTransaction
            End If
            Dim oAccessAdapter As New OleDb.OleDbDataAdapter

            ' Only the Access path attaches this handler, so IdentityGenerated is raised for
            ' Access inserts and never for SQL Server saves.
            AddHandler oAccessAdapter.RowUpdated, AddressOf Me.OnRowUpdated

            oAccessAdapter.SelectCommand = oCommand
            oAccessCmdBuilder = New OleDbCommandBuilder(oAccessAdapter)
            ' Brackets make the generated statements quote table and column names, so names with
            ' spaces or reserved words still work.
            oAccessCmdBuilder.QuotePrefix = "["
            oAccessCmdBuilder.QuoteSuffix = "]"
            oAccessCommand = oAccessCmdBuilder.GetUpdateCommand
            'If a transaction has been started, then assign it to the command object's transaction property 
            If mbBeginTrans Then
              oAccessCommand.Transaction = moAccessTransaction
            End If

            ' The adapter sends one statement per changed row according to its RowState. A failure
            ' on any row throws into the catch below and returns False, and rows already sent stay
            ' written unless a transaction is rolled back.
            oAccessAdapter.Update(oDataTable)
            bRetVal = True
          End If
        ElseIf (muDataSourceType = DataSourceType.SQLServer) AndAlso Not moSQLConnection Is Nothing Then
          If moSQLConnection.State = ConnectionState.Open Then
            oSQLCommand = New SqlClient.SqlCommand(sSelectSql, moSQLconnection)
            'If a transaction has been started, then assign it to the command object's transaction property 
            If mbBeginTrans Then
              oSQLCommand.Transaction = moSQLTransaction
            End If
            oSQLDataAdapt = New SqlClient.SqlDataAdapter
            oSQLDataAdapt.SelectCommand = oSQLCommand
            ' Building the commands needs the select command's connection, so SelectCommand must
            ' be set before the builder is created.
            oSQLCmdBuilder = New SqlClient.SqlCommandBuilder(oSQLDataAdapt)
            oSQLCmdBuilder.QuotePrefix = "["
            oSQLCmdBuilder.QuoteSuffix = "]"
            oSQLCmd = oSQLCmdBuilder.GetUpdateCommand()
            'If a transaction has been started, then assign it to the command object's transaction property 
            If mbBeginTrans Then
              oSQLCmd.Transaction = moSQLTransaction
            End If
            oSQLDataAdapt.Update(oDataTable)
            bRetVal = True
          End If
        End If
      Catch ex As Exception
        bRetVal = False
        msErrorMsg = GetLangString(22)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + vbCrLf + GetLangString(2)
        moException.HandleException(ex)
      Finally
        Save_To_Database = bRetVal
      End Try
    End Function


    ''' <summary>
    ''' Validates the properties, then creates a new, unopened connection object and sets its
    ''' connection string; a connection object left from before is replaced. For example, SQLServer
    ''' with server SRV1, database Sales, SQLExpress False and TrustedConnection True gives "Data
    ''' Source=SRV1;Initial Catalog=Sales;Trusted_Connection=Yes;".
    ''' </summary>
    Private Function PrepareConnection() As Boolean
      Dim sConnString As String = ""
      Dim bRetVal As Boolean

      Try
        bRetVal = False

        If ValidateReqProperties Then
          If muDataSourceType = DataSourceType.Access Then
            moAccessConn = New OleDbConnection()
            sConnString = "Provider=" & msProvider & ";"
            sConnString &= "Data Source=" & msMDBPath & ";"
            If msMDBPassword <> "" Then sConnString &= "Jet OLEDB:Database Password=" & msMDBPassword & ";"
            moAccessConn.ConnectionString = sConnString
          ElseIf muDataSourceType = DataSourceType.SQLServer Then
            moSQLConnection = New SqlConnection
            ' Express mode always uses the Windows identity (SSPI), so no login or password is
            ' added for it.
            If mbSQLExpress Then
              sConnString &= "Data Source=" & msDatabaseServer & ";"
              sConnString &= "Integrated Security=SSPI;Persist Security Info=False;"

              sConnString &= "Initial Catalog=" & msDATABASENAME & ";"
            Else
              sConnString &= "Data Source=" & msDatabaseServer & ";"
              sConnString &= "Initial Catalog=" & msDATABASENAME & ";"
              If Not mbTrustedConn Then
                sConnString &= "uid=" & msSQLLoginId & ";"
                sConnString &= "pwd=" & msSQLPassword & ";"
                sConnString &= "Trusted_Connection=No;"
              Else
                sConnString &= "Trusted_Connection=Yes;"

              End If
            End If

            moSQLConnection.ConnectionString = sConnString
          End If
          bRetVal = True

        End If

      Catch ex As Exception
        bRetVal = False
        msErrorMsg = GetLangString(79)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      Finally
        PrepareConnection = bRetVal
      End Try
    End Function


    ''' <summary>
    ''' Returns True when a connection is open, either already or newly. When it is not yet open,
    ''' PrepareConnection runs first, so the property values at this moment decide the connection
    ''' string.
    ''' </summary>
    Public Function OpenConnection() As Boolean
      Dim bRetVal As Boolean

      Try
        ' Trusts the flag rather than the connection State, so a second call after an external
        ' close still returns True.
        If mbConnectionOpen Then
          'if connection is already open, just return true
          bRetVal = True
        Else
          'connection is not open, then need to prepare the connection
          If PrepareConnection() Then
            'if connection is prepared successfully, then open the connection
            If muDataSourceType = DataSourceType.Access Then
              moAccessConn.Open()
            Else
              ' Reached only for SQLServer, because PrepareConnection fails validation for any
              ' type other than Access or SQLServer.
              moSQLConnection.Open()
            End If
            bRetVal = True
            mbConnectionOpen = True
          Else
            mbConnectionOpen = False
            bRetVal = False
          End If
        End If

      Catch ex As Exception
        bRetVal = False
        mbConnectionOpen = False
        msErrorMsg = GetLangString(79)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      Finally
        OpenConnection = bRetVal
      End Try
    End Function

    Public Sub CloseConnection()
      ' Only the connection matching the current DatabaseType is closed. The flags are cleared in
      ' every case, so the next OpenConnection prepares a new connection and a transaction still
      ' pending ends with the connection.
      If muDataSourceType = DataSourceType.Access Then
        If Not moAccessConn Is Nothing Then
          If moAccessConn.State <> ConnectionState.Closed Then
            moAccessConn.Close()
          End If
        End If
      ElseIf muDataSourceType = DataSourceType.SQLServer Then
        If Not moSQLConnection Is Nothing Then
          If moSQLConnection.State <> ConnectionState.Closed Then
            moSQLConnection.Close()
          End If
        End If

      End If
      mbConnectionOpen = False
      mbBeginTrans = False
    End Sub

    ''' <summary>
    ''' Checks that the properties needed for the chosen type are present and fills in a default
    ''' provider. It returns False with a specific ErrorMsg on the first missing item; the NotSet
    ''' type always fails.
    ''' </summary>
    Private Function ValidateReqProperties() As Boolean
      Dim bRetVal As Boolean
      Try
        bRetVal = True
        msErrorMsg = ""
        Select Case muDataSourceType
          Case Is = DataSourceType.Access
            If msMDBPath = "" Then
              msErrorMsg = GetLangString(3)
              bRetVal = False
            ElseIf Dir(msMDBPath) = "" Then
              msErrorMsg = GetLangString(4) & " '" & msMDBPath & "'"
              bRetVal = False
            ElseIf ((IO.File.GetAttributes(MDBPath) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly) Then
              msErrorMsg = GetLangString(21) & " '" & msMDBPath & "'"
              bRetVal = False
            End If
            If bRetVal Then
              If msProvider = "" Then
                msProvider = "Microsoft.Jet.OLEDB.4.0"
              End If
            End If
          Case Is = DataSourceType.SQLServer
            If msDatabaseServer = "" Then
              msErrorMsg = GetLangString(5)
              bRetVal = False
            ElseIf msDATABASENAME = "" Then
              msErrorMsg = GetLangString(6)
              bRetVal = False
            End If
            ' The SQL login is required only when neither SQLExpress nor TrustedConnection is set.
            If bRetVal AndAlso Not mbSQLExpress AndAlso Not mbTrustedConn AndAlso msSQLLoginId = "" Then
              msErrorMsg = GetLangString(7)
              bRetVal = False
            End If
            If bRetVal Then
              If msProvider = "" Then
                msProvider = "SQLOLEDB"
              End If
            End If
          Case Else
            msErrorMsg = GetLangString(8)
            bRetVal = False
        End Select
        ValidateReqProperties = bRetVal

      Catch ex As Exception
        bRetVal = False
        msErrorMsg = GetLangString(80)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      Finally
        ValidateReqProperties = bRetVal
      End Try
    End Function

    Public Sub New()
      muDataSourceType = DataSourceType.NotSet
      mbConnectionOpen = False
    End Sub

    ''' <summary>
    ''' Runs sCommandText on the active connection in the way Type chooses. It returns a data
    ''' reader, the affected row count or the first column of the first row, or Nothing on failure,
    ''' on a Type without a case, or when DatabaseType is NotSet. Connection state is not checked
    ''' first, so a closed or missing connection surfaces as a caught exception.
    ''' </summary>
    Public Function ExecuteQuery(ByVal Type As CommandType, ByVal sCommandText As String) As Object
      Dim oRetval As Object = Nothing
      Dim oAccessCmd As OleDb.OleDbCommand
      Dim oSQLCmd As New SqlClient.SqlCommand

      msErrorMsg = ""
      ExecuteQuery = Nothing
      If (muDataSourceType = DataSourceType.Access) Then
        oAccessCmd = New OleDb.OleDbCommand
        'If a transaction has been started, then assign it to the command object's transaction property 
        If mbBeginTrans Then
          oAccessCmd.Transaction = moAccessTransaction
        End If
        oAccessCmd.Connection = moAccessConn
        oAccessCmd.CommandText = sCommandText
        Select Case Type
          Case Is = CommandType.ExecuteReader
            Try
              ' A returned reader keeps the connection busy until the caller closes it, so it
              ' should be closed before other commands run on this connection.
              oRetval = oAccessCmd.ExecuteReader()
            Catch ex As Exception
              msErrorMsg = GetLangString(9)
              If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
              moException.HandleException(ex)
            End Try
          Case Is = CommandType.ExecuteNonQuery
            Try
              oRetval = oAccessCmd.ExecuteNonQuery()
            Catch ex As Exception
              msErrorMsg = GetLangString(10)
              If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
              moException.HandleException(ex)
            End Try
          Case Is = CommandType.ExecuteScalar
            Try
              oRetval = oAccessCmd.ExecuteScalar()
            Catch ex As Exception
              msErrorMsg = GetLangString(16)
              If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
              moException.HandleException(ex)
            End Try
        End Select
      ElseIf muDataSourceType = DataSourceType.SQLServer Then
        oSQLCmd.Connection = moSQLConnection
        oSQLCmd.CommandText = sCommandText
        'If a transaction has been started, then assign it to the command object's transaction property 
        If mbBeginTrans Then
          oSQLCmd.Transaction = moSQLTransaction
        End If
        Select Case Type
          Case Is = CommandType.ExecuteReader
            Try
              oRetval = oSQLCmd.ExecuteReader()
            Catch ex As Exception
              msErrorMsg = GetLangString(9)
              If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
              moException.HandleException(ex)
            End Try
          Case Is = CommandType.ExecuteNonQuery
            Try
              oRetval = oSQLCmd.ExecuteNonQuery()
            Catch ex As Exception
              msErrorMsg = GetLangString(10)
              If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
              moException.HandleException(ex)
            End Try
          Case Is = CommandType.ExecuteScalar
            Try
              oRetval = oSQLCmd.ExecuteScalar()
            Catch ex As Exception
              msErrorMsg = GetLangString(16)
              If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
              moException.HandleException(ex)
            End Try
        End Select
      End If
      ExecuteQuery = oRetval
    End Function

    ''' <summary>
    ''' Each overload reads one field by ordinal or by name and converts it to the ByRef target's
    ''' type. Prefixing with "" turns a DBNull value into an empty string before the cGlobalGen
    ''' conversion. When the read or conversion throws, the target keeps the value it had and
    ''' ErrorMsg is set.
    ''' </summary>
    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef lValue As Long, ByVal iFieldNumber As Integer)
      Try
        lValue = moGlobalGen.CLng1("" & oDataReader.GetValue(iFieldNumber))
      Catch ex As Exception
        msErrorMsg = GetLangString(13)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try

    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef lValue As Long, ByVal sFieldName As String)
      Try
        lValue = moGlobalGen.CLng1("" & oDataReader.Item(sFieldName))
      Catch ex As Exception
        msErrorMsg = GetLangString(13)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef nValue As Single, ByVal iFieldNumber As Integer)
      Try
        nValue = moGlobalGen.CSng1("" & oDataReader.GetValue(iFieldNumber))
      Catch ex As Exception
        msErrorMsg = GetLangString(14)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef nValue As Single, ByVal sFieldName As String)
      Try
        ' ToString is applied before the concatenation here, and DBNull.ToString also gives an
        ' empty string, so the result matches the ordinal overload.
        nValue = moGlobalGen.CSng1("" & oDataReader.Item(sFieldName).ToString)
      Catch ex As Exception
        msErrorMsg = GetLangString(14)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef sValue As String, ByVal iFieldNumber As Integer)
      Try
        sValue = "" & oDataReader.GetValue(iFieldNumber)
      Catch ex As Exception
        msErrorMsg = GetLangString(11)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef sValue As String, ByVal sFieldName As String)
      Try
        sValue = "" & oDataReader.Item(sFieldName).ToString
      Catch ex As Exception
        msErrorMsg = GetLangString(11)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef dtValue As Date, ByVal iFieldNumber As Integer)
      Try
        dtValue = moGlobalGen.cDate1("" & oDataReader.GetValue(iFieldNumber))
      Catch ex As Exception
        msErrorMsg = GetLangString(15)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef dtValue As Date, ByVal sFieldName As String)
      Try
        dtValue = moGlobalGen.cDate1("" & oDataReader.Item(sFieldName))
      Catch ex As Exception
        msErrorMsg = GetLangString(15)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef iValue As Integer, ByVal iFieldNumber As Integer)
      Try
        iValue = moGlobalGen.CInt1("" & oDataReader.GetValue(iFieldNumber))
      Catch ex As Exception
        msErrorMsg = GetLangString(12)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef iValue As Integer, ByVal sFieldName As String)
      Try
        iValue = moGlobalGen.CInt1("" & oDataReader.Item(sFieldName))
      Catch ex As Exception
        msErrorMsg = GetLangString(12)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef bValue As Boolean, ByVal sFieldName As String)
      Try
        bValue = moGlobalGen.cBool1("" & oDataReader.Item(sFieldName))
      Catch ex As Exception
        msErrorMsg = GetLangString(20)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub

    Public Sub Reader_GetFieldValue(ByVal oDataReader As IDataReader, ByRef bValue As Boolean, ByVal iFieldNumber As Integer)
      Try
        bValue = moGlobalGen.cBool1("" & oDataReader.GetValue(iFieldNumber))
      Catch ex As Exception
        msErrorMsg = GetLangString(20)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      End Try
    End Sub


    ''' <summary>
    ''' Starts the single transaction that later commands in this class attach. A second call while
    ''' one is pending returns False with a message instead of nesting. The connection only needs to
    ''' exist; if it is not open, BeginTransaction throws and the catch returns False.
    ''' </summary>
    Public Function BeginTrans() As Boolean
      Dim bRetVal As Boolean

      Try
        bRetVal = False
        If mbBeginTrans = False Then
          If muDataSourceType = DataSourceType.Access Then
            If Not moAccessConn Is Nothing Then
              ' The returned transaction is kept so the commands built later and OnRowUpdated can
              ' be enlisted in it.
              moAccessTransaction = moAccessConn.BeginTransaction
              mbBeginTrans = True
              bRetVal = True
            Else
              msErrorMsg = GetLangString(75)
            End If
          End If
          If muDataSourceType = DataSourceType.SQLServer Then
            If Not moSQLConnection Is Nothing Then
              moSQLTransaction = moSQLConnection.BeginTransaction
              mbBeginTrans = True
              bRetVal = True
            Else
              msErrorMsg = GetLangString(75)
            End If
          End If
        Else
          msErrorMsg = GetLangString(17)
        End If
      Catch ex As Exception
        bRetVal = False
        msErrorMsg = GetLangString(81)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      Finally
        BeginTrans = bRetVal
      End Try

    End Function

    ''' <summary>
    ''' Commits the pending transaction and clears the flag. It returns False with a message when
    ''' none is pending. If Commit throws, the flag stays True, so RollbackTrans can still be
    ''' called.
    ''' </summary>
    Public Function CommitTrans() As Boolean
      Dim bRetVal As Boolean

      Try
        bRetVal = False
        If mbBeginTrans = True Then
          If muDataSourceType = DataSourceType.Access Then
            If Not moAccessConn Is Nothing Then
              moAccessTransaction.Commit()
              mbBeginTrans = False
              bRetVal = True
            Else
              msErrorMsg = GetLangString(75)
            End If
          End If
          If muDataSourceType = DataSourceType.SQLServer Then
            If Not moSQLConnection Is Nothing Then

              moSQLTransaction.Commit()
              mbBeginTrans = False
              bRetVal = True
            Else
              msErrorMsg = GetLangString(75)
            End If
          End If
        Else
          msErrorMsg = GetLangString(18)
        End If
      Catch ex As Exception
        bRetVal = False
        msErrorMsg = GetLangString(76)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      Finally
        CommitTrans = bRetVal
      End Try

    End Function

    ''' <summary>
    ''' Rolls back the pending transaction and clears the flag only on success. Without a pending
    ''' transaction it returns False with a message and touches nothing.
    ''' </summary>
    Public Function RollbackTrans() As Boolean
      Dim bRetVal As Boolean

      Try
        bRetVal = False
        If mbBeginTrans = True Then
          If muDataSourceType = DataSourceType.Access Then
            If Not moAccessConn Is Nothing Then
              moAccessTransaction.Rollback()
              mbBeginTrans = False
              bRetVal = True
            Else
              msErrorMsg = GetLangString(75)
            End If
          End If
          If muDataSourceType = DataSourceType.SQLServer Then
            If Not moSQLConnection Is Nothing Then
              moSQLTransaction.Rollback()
              mbBeginTrans = False
              bRetVal = True
            Else
              msErrorMsg = GetLangString(75)
            End If
          End If
        Else
          msErrorMsg = GetLangString(19)
        End If
      Catch ex As Exception
        bRetVal = False
        msErrorMsg = GetLangString(77)
        If moException.WriteToLog Then msErrorMsg = msErrorMsg + " " + GetLangString(2)
        moException.HandleException(ex)
      Finally
        RollbackTrans = bRetVal
      End Try

    End Function


    Private Sub OnRowUpdated(ByVal sender As Object, ByVal args As OleDb.OleDbRowUpdatedEventArgs)
      'This is access implementation of Identity column after insert in the table.
      Dim oResult As Integer = 0
      Dim ocmdGetIdentity As New OleDb.OleDbCommand("SELECT @@IDENTITY", moAccessConn)
      ' The transaction is Nothing when none was started, and the command then runs outside any
      ' transaction.
      ocmdGetIdentity.Transaction = moAccessTransaction
      Dim oDataRow As DataRow = args.Row

      ' Check whether there is an insert event
      If (args.StatementType = StatementType.Insert) Then
        ' Updates and deletes skip this query, so the event fires once per inserted row and at no
        ' other time.
        oResult = ocmdGetIdentity.ExecuteScalar()
        RaiseEvent IdentityGenerated(oDataRow, oResult)

      End If
    End Sub

  End Class
