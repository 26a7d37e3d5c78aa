Imports System.Data.SqlClient

''' <summary>
''' cDatabase with DatabaseType SQLServer, against the SQL Server stand-in.
''' </summary>
<Collection("SqlServer")>
Public Class DatabaseTests
    ''' <summary>
    ''' Server fixture handed in by xUnit for the "SqlServer" collection. Every test passes it a
    ''' catalogue name of its own, so no two tests in this class share a catalogue.
    ''' </summary>
    Private moServer As DatabaseServerFixture

    Public Sub New(ByVal oServer As DatabaseServerFixture)
        moServer = oServer
    End Sub

    ''' <summary>
    ''' A new catalogue with table Items (key Id) holding two rows, and an open cDatabase on it.
    ''' </summary>
    Private Function OpenItems(ByVal sCatalog As String) As BradeVik.cDatabase
        ' Row 1 fills every column. Its Stock value is above Int32's maximum, so the bigint column
        ' must come back as Long. Row 2 leaves Price, Made and Stock null, and the reader test
        ' expects those as zero values.
        moServer.Run(sCatalog, "CREATE TABLE [Items] ([Id] int NOT NULL PRIMARY KEY, [Name] nvarchar(40), [Price] float, [Made] datetime, [Active] bit, [Stock] bigint);" &
                     "INSERT INTO [Items] VALUES (1, 'Bolt', 2.5, '2024-03-01 10:30:00', 1, 5000000000);" &
                     "INSERT INTO [Items] VALUES (2, 'Nut', NULL, NULL, 0, NULL)")
        Dim oDatabase As BradeVik.cDatabase = moServer.NewDatabase(sCatalog)
        ' The error text is passed as the assertion message, so a refused connection shows its
        ' reason in the test output.
        Assert.True(oDatabase.OpenConnection(), oDatabase.ErrorMsg)
        Return oDatabase
    End Function

    <Fact>
    Public Sub OpenConnectionUsesServerCatalogueAndSqlLogin()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = moServer.NewDatabase("OpenClose")

                Assert.True(oDatabase.OpenConnection())
                ' The connection opens on the fixture's server and on the catalogue named in
                ' NewDatabase, which is read back from SqlConnection.Database.
                Assert.Equal(ConnectionState.Open, oDatabase.SqlConnection.State)
                Assert.Equal("OpenClose", oDatabase.SqlConnection.Database)
                oDatabase.CloseConnection()
                ' CloseConnection drops the connection object rather than only closing it, so
                ' SqlConnection reads back as Nothing.
                Assert.Null(oDatabase.SqlConnection)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenConnectionReportsTheFirstMissingProperty()
        moServer.OnTestThread(
            Sub()
                ' A bare cDatabase has no database type. The first assertion shows that the type
                ' is checked before the server, catalogue or login.
                Dim oDatabase As New BradeVik.cDatabase

                Assert.False(oDatabase.OpenConnection())
                Assert.Equal(LangText(8), oDatabase.ErrorMsg)
                ' server, catalogue and login are all missing: the server is reported
                oDatabase.DatabaseType = BradeVik.DataSourceType.SQLServer
                Assert.False(oDatabase.OpenConnection())
                Assert.Equal(LangText(5), oDatabase.ErrorMsg)
                ' Each property set here moves the failure one check further along, from server to
                ' catalogue to login, and each check has its own language text.
                oDatabase.DatabaseServer = moServer.Server
                Assert.False(oDatabase.OpenConnection())
                Assert.Equal(LangText(6), oDatabase.ErrorMsg)
                oDatabase.DatabaseName = "Validation"
                Assert.False(oDatabase.OpenConnection())
                Assert.Equal(LangText(7), oDatabase.ErrorMsg)
                ' A failed validation leaves no connection object behind.
                Assert.Null(oDatabase.SqlConnection)
                ' the SQL login is the one the connection needs; LoginId (the program's user) is not
                oDatabase.SQLLoginId = "sa"
                oDatabase.SQLPassword = "sa"
                ' Only the SQL login and password complete the check. LoginId is never set in this
                ' test.
                Assert.True(oDatabase.OpenConnection(), oDatabase.ErrorMsg)
                oDatabase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub GetDataSetFillsTableWithValuesAndKey()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("GetDataSet")
                ' The table carries the name passed to GetDataSet, so Tables("Items") finds it.
                Dim oTable As DataTable = oDatabase.GetDataSet("SELECT * FROM [Items] ORDER BY [Id]", "Items").Tables("Items")

                Assert.Equal(2, oTable.Rows.Count)
                ' ItemArray holds the provider's types: int as Integer, float as Double, datetime
                ' as Date, bit as Boolean and bigint as Long.
                Assert.Equal(New Object() {1, "Bolt", 2.5, New Date(2024, 3, 1, 10, 30, 0), True, 5000000000L}, oTable.Rows(0).ItemArray)
                Assert.Equal(New Object() {2, "Nut", DBNull.Value, DBNull.Value, False, DBNull.Value}, oTable.Rows(1).ItemArray)
                ' The key and the nvarchar length come from the table's schema, so GetDataSet
                ' loads schema along with the rows. Rows.Find in later tests needs this key.
                Assert.Equal("Id", oTable.PrimaryKey(0).ColumnName)
                Assert.Equal(40, oTable.Columns("Name").MaxLength)
                oDatabase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveToDatabaseWritesBackInsertedChangedAndDeletedRows()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("Save")
                Dim oTable As DataTable = oDatabase.GetDataSet("SELECT * FROM [Items]", "Items").Tables(0)

                ' Rows.Find works here only because GetDataSet set Id as the primary key.
                oTable.Rows.Find(1)("Name") = "Big bolt"
                oTable.Rows.Find(2).Delete()
                oTable.Rows.Add(3, "Washer", 0.1, New Date(2024, 5, 6), False, 7L)
                ' Save_To_Database is given the same SELECT the table was filled from. One call
                ' writes the changed row 1, deletes row 2 and inserts row 3.
                Assert.True(oDatabase.Save_To_Database(oTable, "SELECT * FROM [Items]"))

                ' The test reads back from the server instead of checking oTable, which proves the
                ' changes reached the database. Only rows 1 and 3 remain, and 0.1 comes back equal
                ' as a Double.
                oTable = oDatabase.GetDataSet("SELECT [Id], [Name], [Price] FROM [Items] ORDER BY [Id]", "Items").Tables(0)
                Assert.Equal(2, oTable.Rows.Count)
                Assert.Equal(New Object() {1, "Big bolt", 2.5}, oTable.Rows(0).ItemArray)
                Assert.Equal(New Object() {3, "Washer", 0.1}, oTable.Rows(1).ItemArray)
                oDatabase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveToDatabaseWithoutKeyFails()
        moServer.OnTestThread(
            Sub()
                ' The table has no primary key, so GetDataSet returns a table with an empty
                ' PrimaryKey.
                moServer.Run("NoKey", "CREATE TABLE [Notes] ([Text] nvarchar(50)); INSERT INTO [Notes] VALUES ('old')")
                Dim oDatabase As BradeVik.cDatabase = moServer.NewDatabase("NoKey")
                Assert.True(oDatabase.OpenConnection())
                Dim oTable As DataTable = oDatabase.GetDataSet("SELECT * FROM [Notes]", "Notes").Tables(0)

                Assert.Empty(oTable.PrimaryKey)
                oTable.Rows(0)("Text") = "new"
                ' Without a key the save is refused. Its message joins two language texts with a
                ' line break, and the stored text stays "old".
                Assert.False(oDatabase.Save_To_Database(oTable, "SELECT * FROM [Notes]"))
                Assert.Equal(LangText(22) & vbCrLf & LangText(2), oDatabase.ErrorMsg)
                Assert.Equal("old", moServer.Run("NoKey", "SELECT [Text] FROM [Notes]"))
                oDatabase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub ExecuteQueryRunsReaderNonQueryAndScalar()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("Execute")

                ' ExecuteNonQuery returns the affected-row count, which is both rows here.
                Assert.Equal(2, oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteNonQuery, "UPDATE [Items] SET [Active] = 1"))
                ' ExecuteScalar returns an Object, hence the CInt.
                Assert.Equal(2, CInt(oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteScalar, "SELECT COUNT(*) FROM [Items] WHERE [Active] = 1")))
                ' The reader comes back open on the connection. Using closes it before the next
                ' command, since SqlClient allows one open reader per connection unless multiple
                ' active result sets are enabled.
                Using oReader As SqlDataReader = CType(oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteReader, "SELECT [Name] FROM [Items] ORDER BY [Id]"), SqlDataReader)
                    Assert.True(oReader.Read())
                    Assert.Equal("Bolt", oReader.GetString(0))
                    Assert.True(oReader.Read())
                    Assert.False(oReader.Read())
                End Using
                ' After this run of successful calls, ErrorMsg is empty.
                Assert.Equal("", oDatabase.ErrorMsg)
                oDatabase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub ExecuteQueryFailuresSetErrorMsg()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("ExecuteFailures")

                ' Each failing command type returns Nothing and sets ErrorMsg to its own language
                ' text, followed by a space and text 2.
                Assert.Null(oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteReader, "SELECT [x] FROM [Missing]"))
                Assert.Equal(LangText(9) & " " & LangText(2), oDatabase.ErrorMsg)
                Assert.Null(oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteNonQuery, "UPDATE [Missing] SET [x] = 1"))
                Assert.Equal(LangText(10) & " " & LangText(2), oDatabase.ErrorMsg)
                oDatabase.CloseConnection()
                ' With the connection closed, the scalar call fails in the same way and returns
                ' Nothing rather than throwing.
                Assert.Null(oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteScalar, "SELECT COUNT(*) FROM [Items]"))
                Assert.Equal(LangText(16) & " " & LangText(2), oDatabase.ErrorMsg)
            End Sub)
    End Sub

    <Fact>
    Public Sub ReaderGetFieldValueConvertsByNumberAndName()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("ReaderValues")
                Dim lValue As Long, nValue As Single, sValue As String = Nothing
                Dim dtValue As Date, iValue As Integer, bValue As Boolean

                ' The columns are selected in the order of the ordinals used below: 0 is Stock
                ' through 5 is Active.
                Using oReader As IDataReader = CType(oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteReader, "SELECT [Stock], [Price], [Name], [Made], [Id], [Active] FROM [Items] ORDER BY [Id]"), IDataReader)
                    oReader.Read()
                    ' The overload is chosen by the type of the ByRef variable. The column is
                    ' addressed by ordinal on the first row and by name on the second.
                    oDatabase.Reader_GetFieldValue(oReader, lValue, 0)
                    Assert.Equal(5000000000L, lValue)
                    oDatabase.Reader_GetFieldValue(oReader, nValue, 1)
                    Assert.Equal(2.5!, nValue)
                    oDatabase.Reader_GetFieldValue(oReader, sValue, 2)
                    Assert.Equal("Bolt", sValue)
                    oDatabase.Reader_GetFieldValue(oReader, dtValue, 3)
                    Assert.Equal(New Date(2024, 3, 1, 10, 30, 0), dtValue)
                    ' The int Id is read into an Integer and the bit Active into a Boolean, each
                    ' converted to the variable's type.
                    oDatabase.Reader_GetFieldValue(oReader, iValue, 4)
                    Assert.Equal(1, iValue)
                    oDatabase.Reader_GetFieldValue(oReader, bValue, 5)
                    Assert.True(bValue)

                    ' the second row: null fields give 0, "" and the empty date
                    oReader.Read()
                    oDatabase.Reader_GetFieldValue(oReader, lValue, "Stock")
                    Assert.Equal(0L, lValue)
                    oDatabase.Reader_GetFieldValue(oReader, nValue, "Price")
                    Assert.Equal(0!, nValue)
                    oDatabase.Reader_GetFieldValue(oReader, sValue, "Name")
                    Assert.Equal("Nut", sValue)
                    oDatabase.Reader_GetFieldValue(oReader, dtValue, "Made")
                    Assert.Equal(Date.MinValue, dtValue)
                    ' A non-null field on the same row still reads normally.
                    oDatabase.Reader_GetFieldValue(oReader, iValue, "Id")
                    Assert.Equal(2, iValue)
                    oDatabase.Reader_GetFieldValue(oReader, bValue, "Active")
                    Assert.False(bValue)
                End Using
                ' Reading all twelve fields, nulls included, leaves ErrorMsg empty.
                Assert.Equal("", oDatabase.ErrorMsg)
                oDatabase.CloseConnection()
            End Sub)
    End Sub

    <Fact>
    Public Sub TransactionsCommitAndRollBack()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("Transactions")

                ' The rollback throws away the insert of row 3.
                Assert.True(oDatabase.BeginTrans())
                oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteNonQuery, "INSERT INTO [Items] ([Id], [Name]) VALUES (3, 'Dropped')")
                Assert.True(oDatabase.RollbackTrans())

                Assert.True(oDatabase.BeginTrans())
                oDatabase.ExecuteQuery(BradeVik.CommandType.ExecuteNonQuery, "INSERT INTO [Items] ([Id], [Name]) VALUES (4, 'Kept')")
                ' GetDataSet and Save_To_Database run while the transaction is open. The delete of
                ' row 1 is committed together with the insert of row 4.
                Dim oTable As DataTable = oDatabase.GetDataSet("SELECT * FROM [Items]", "Items").Tables(0)
                oTable.Rows.Find(1).Delete()
                Assert.True(oDatabase.Save_To_Database(oTable, "SELECT * FROM [Items]"))
                Assert.True(oDatabase.CommitTrans())
                oDatabase.CloseConnection()

                ' These checks use separate queries through the fixture, run after the cDatabase
                ' is closed. Rows 1 and 3 are gone and row 4 is kept.
                Assert.Equal(0, CInt(moServer.Run("Transactions", "SELECT COUNT(*) FROM [Items] WHERE [Id] IN (1, 3)")))
                Assert.Equal("Kept", moServer.Run("Transactions", "SELECT [Name] FROM [Items] WHERE [Id] = 4"))
            End Sub)
    End Sub

    <Fact>
    Public Sub OnlyOneTransactionAtATime()
        moServer.OnTestThread(
            Sub()
                Dim oDatabase As BradeVik.cDatabase = OpenItems("OneTransaction")

                ' With no transaction open, commit and rollback each fail with their own text.
                Assert.False(oDatabase.CommitTrans())
                Assert.Equal(LangText(18), oDatabase.ErrorMsg)
                Assert.False(oDatabase.RollbackTrans())
                Assert.Equal(LangText(19), oDatabase.ErrorMsg)
                Assert.True(oDatabase.BeginTrans())
                ' A second BeginTrans while one is already open fails, and the open transaction is
                ' still committed below.
                Assert.False(oDatabase.BeginTrans())
                Assert.Equal(LangText(17), oDatabase.ErrorMsg)
                Assert.True(oDatabase.CommitTrans())
                Assert.True(oDatabase.BeginTrans())
                Assert.True(oDatabase.RollbackTrans())
                ' closing ends a pending transaction: the reopened connection takes a new one
                Assert.True(oDatabase.BeginTrans())
                ' A transaction left open here is ended by the close, since the reopened
                ' connection accepts a new BeginTrans.
                oDatabase.CloseConnection()
                Assert.True(oDatabase.OpenConnection())
                Assert.True(oDatabase.BeginTrans())
                Assert.True(oDatabase.CommitTrans())
                oDatabase.CloseConnection()
            End Sub)
    End Sub
End Class
