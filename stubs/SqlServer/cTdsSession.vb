' Part of the SQL Server stand-in (see mSqlServer.vb): one client connection. It answers what
' SqlClient sends for BradeVik's cDatabase: PRELOGIN, LOGIN7, SQL batches, RPC sp_executesql and
' transaction manager requests, running the SQL on the catalogue's SQLite file.
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' Serves one client connection: Run reads each request message through ReadMessage, picks a
''' handler by packet type, and every handler builds its reply with cTdsWriter and hands it to
''' SendReply, which splits it into packets. Login opens the SQLite connection that the transaction,
''' batch and RPC handlers all run their SQL on. Batches and sp_executesql calls go through RunSql,
''' which splits the text into statements and keeps the FMTONLY and NO_BROWSETABLE flags.
''' RunStatement and WriteResult then turn each SQLite reader into COLMETADATA, optional TABNAME and
''' COLINFO, ROW and DONE tokens. The transaction id and both flags last across messages until a
''' reset request clears them.
''' </summary>
Public Class cTdsSession

#Region "TDS constants"
    Private Const PKT_BATCH As Byte = 1
    Private Const PKT_RPC As Byte = 3
    Private Const PKT_REPLY As Byte = 4
    Private Const PKT_ATTENTION As Byte = 6
    Private Const PKT_TRANSACTION As Byte = 14
    Private Const PKT_LOGIN7 As Byte = 16
    Private Const PKT_PRELOGIN As Byte = 18

    Private Const TOK_RETURNSTATUS As Byte = &H79
    Private Const TOK_COLMETADATA As Byte = &H81
    Private Const TOK_TABNAME As Byte = &HA4
    Private Const TOK_COLINFO As Byte = &HA5
    Private Const TOK_LOGINACK As Byte = &HAD
    Private Const TOK_ROW As Byte = &HD1
    Private Const TOK_ENVCHANGE As Byte = &HE3
    Private Const TOK_DONE As Byte = &HFD
    Private Const TOK_DONEPROC As Byte = &HFE
    Private Const TOK_DONEINPROC As Byte = &HFF

    Private Const DONE_MORE As Integer = &H1
    Private Const DONE_ERROR As Integer = &H2
    Private Const DONE_COUNT As Integer = &H10
    Private Const DONE_ATTN As Integer = &H20

    Private Const TYPE_INTN As Byte = &H26
    Private Const TYPE_BITN As Byte = &H68
    Private Const TYPE_FLTN As Byte = &H6D
    Private Const TYPE_DATETIMN As Byte = &H6F
    Private Const TYPE_VARBINARY As Byte = &HA5
    Private Const TYPE_NVARCHAR As Byte = &HE7
    Private Const PLP_MAX As Integer = &HFFFF

    ''' <summary>
    ''' SQL_Latin1_General_CP1_CI_AS: LCID 1033 with its flags, sort id 52 (code page 1252).
    ''' </summary>
    Private Shared ReadOnly gabCollation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly gdtBaseDate As New Date(1900, 1, 1)

    ''' <summary>
    ''' SqlClient puts "SET FMTONLY OFF;" / "SET NO_BROWSETABLE OFF;" after the caller's text
    ''' without a semicolon between them.
    ''' </summary>
    Private Shared ReadOnly goTrailingOption As New Regex("^(.*?)\s*\bSET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
#End Region

    ''' <summary>
    ''' What the reply tells about one result column.
    ''' </summary>
    Private Class cColumn
        Public Name As String
        Public TdsType As Byte
        Public Size As Integer
        Public Nullable As Boolean
        Public Identity As Boolean
        Public IsKey As Boolean
        Public BaseTable As String
        Public BaseColumn As String
    End Class

    Private moClient As TcpClient
    Private moStream As NetworkStream
    Private msFolder As String
    Private miPacketSize As Integer = 4096
    Private mbyPacketId As Byte
    Private moConn As SqliteConnection
    Private mlTransactionId As Long
    Private mbFmtOnly As Boolean
    Private mbBrowseMode As Boolean

    Public Sub New(ByVal oClient As TcpClient, ByVal sFolder As String)
        moClient = oClient
        msFolder = sFolder
    End Sub

    ''' <summary>
    ''' Answers request messages until the client goes away.
    ''' </summary>
    Public Sub Run()
        Dim byType As Byte
        Dim byStatus As Byte
        Dim abData() As Byte = Nothing

        Try
            moStream = moClient.GetStream()
            Do While ReadMessage(byType, byStatus, abData)
                ' A pooled connection handed out again asks for a reset: an open transaction ends.
                If (byStatus And &H8) <> 0 Then ResetSession()
                Select Case byType
                    Case PKT_PRELOGIN
                        SendPreLoginReply()
                    Case PKT_LOGIN7
                        Login(abData)
                    Case PKT_BATCH
                        RunBatch(abData)
                    Case PKT_RPC
                        RunRpc(abData)
                    Case PKT_TRANSACTION
                        RunTransactionRequest(abData)
                    ' SQL Server uses an attention to cancel the request that is running. Here
                    ' each request has already run to completion before the next message is read,
                    ' so the attention only gets a DONE with the attention bit back.
                    Case PKT_ATTENTION
                        Dim oOut As New cTdsWriter
                        oOut.WriteDone(TOK_DONE, DONE_ATTN, 0, 0)
                        SendReply(oOut.ToArray())
                    Case Else
                        Exit Do
                End Select
            Loop
        Catch ex As IOException
            ' the client closed the connection
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If Not moConn Is Nothing Then moConn.Close()
            moClient.Close()
        End Try
    End Sub

#Region "Packets"
    Private Sub ReadExact(ByVal abBuffer() As Byte, ByVal iOffset As Integer, ByVal iCount As Integer)
        Do While iCount > 0
            Dim iNow As Integer = moStream.Read(abBuffer, iOffset, iCount)
            If iNow <= 0 Then Throw New IOException("connection closed")
            iOffset += iNow
            iCount -= iNow
        Loop
    End Sub

    ''' <summary>
    ''' Reads the packets of one message; False when the client has closed the connection.
    ''' </summary>
    Private Function ReadMessage(ByRef byType As Byte, ByRef byStatus As Byte, ByRef abData() As Byte) As Boolean
        Dim abHeader(7) As Byte
        Dim oData As New MemoryStream

        If moStream.Read(abHeader, 0, 1) <= 0 Then Return False
        ReadExact(abHeader, 1, 7)
        byType = abHeader(0)
        byStatus = abHeader(1)
        Do
            Dim iLength As Integer = abHeader(2) * 256 + abHeader(3) - 8
            Dim abPart(iLength) As Byte
            ReadExact(abPart, 0, iLength)
            oData.Write(abPart, 0, iLength)
            If (abHeader(1) And 1) = 1 Then Exit Do
            ReadExact(abHeader, 0, 8)
        Loop

        abData = oData.ToArray()
        Return True
    End Function

    ''' <summary>
    ''' Sends a reply, split into packets of the size the client asked for at login.
    ''' </summary>
    Private Sub SendReply(ByVal abData() As Byte)
        Dim iChunk As Integer = miPacketSize - 8
        Dim iPos As Integer = 0
        Do
            Dim iCount As Integer = Math.Min(iChunk, abData.Length - iPos)
            Dim bLast As Boolean = iPos + iCount >= abData.Length
            Dim abPacket(iCount + 7) As Byte
            abPacket(0) = PKT_REPLY
            abPacket(1) = CByte(If(bLast, 1, 0))
            abPacket(2) = CByte((iCount + 8) \ 256)
            abPacket(3) = CByte((iCount + 8) Mod 256)
            ' Bytes 4 and 5 of the header hold the server process id. Every session here reports
            ' 51, whereas SQL Server gives each session its own id.
            abPacket(5) = 51
            mbyPacketId = CByte((mbyPacketId + 1) Mod 256)
            abPacket(6) = mbyPacketId
            Array.Copy(abData, iPos, abPacket, 8, iCount)
            moStream.Write(abPacket, 0, abPacket.Length)
            iPos += iCount
        Loop Until iPos >= abData.Length
    End Sub

    ''' <summary>
    ''' A reply of one ERROR token and the DONE that marks it failed.
    ''' </summary>
    Private Sub SendError(ByVal iNumber As Integer, ByVal byClass As Byte, ByVal sMessage As String)
        Dim oOut As New cTdsWriter

        oOut.WriteError(iNumber, byClass, sMessage)
        oOut.WriteDone(TOK_DONE, DONE_ERROR, 0, 0)
        SendReply(oOut.ToArray())
    End Sub

    ''' <summary>
    ''' Batches, RPC and transaction requests begin with ALL_HEADERS (its total length first).
    ''' </summary>
    Private Shared Function SkipAllHeaders(ByVal abData() As Byte) As Integer
        Return BitConverter.ToInt32(abData, 0)
    End Function
#End Region

#Region "Pre-login and login"
    ''' <summary>
    ''' Version 13.0, no encryption, no instance check, no MARS.
    ''' </summary>
    Private Sub SendPreLoginReply()
        Dim abOptions()() As Byte = {New Byte() {13, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim abIds() As Byte = {0, 1, 2, 4}
        Dim oOut As New cTdsWriter
        Dim iOffset As Integer = abIds.Length * 5 + 1

        For i As Integer = 0 To abIds.Length - 1
            oOut.Writer.Write(abIds(i))
            oOut.Writer.Write(CByte(iOffset \ 256))
            oOut.Writer.Write(CByte(iOffset Mod 256))
            oOut.Writer.Write(CByte(0))
            oOut.Writer.Write(CByte(abOptions(i).Length))
            iOffset += abOptions(i).Length
        Next
        oOut.Writer.Write(CByte(&HFF))
        For Each abOption As Byte() In abOptions
            oOut.Writer.Write(abOption)
        Next
        SendReply(oOut.ToArray())
    End Sub

    ''' <summary>
    ''' Text field of LOGIN7: offset and character count at iField.
    ''' </summary>
    Private Shared Function LoginField(ByVal abData() As Byte, ByVal iField As Integer) As String
        Dim iOffset As Integer = BitConverter.ToUInt16(abData, iField)
        Dim iChars As Integer = BitConverter.ToUInt16(abData, iField + 2)
        Return Encoding.Unicode.GetString(abData, iOffset, iChars * 2)
    End Function

    ''' <summary>
    ''' A SQL login is accepted whatever its name and password (the application checks its own
    ''' users). The catalogue's SQLite file is opened, and made when it does not exist yet.
    ''' </summary>
    Private Sub Login(ByVal abData() As Byte)
        Dim oOut As New cTdsWriter
        Dim sDatabase As String = LoginField(abData, 68)

        miPacketSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(abData, 8)))
        If sDatabase = "" Then sDatabase = "master"

        ' The field at offset 80 is the length of the SSPI data. SQL Server accepts Windows
        ' authentication, but this server refuses any login that carries SSPI data.
        If BitConverter.ToUInt16(abData, 80) > 0 Then
            SendError(18452, 14, "Login failed. The login is from an untrusted domain and cannot be used with Windows authentication.")
            Return
        End If
        If sDatabase.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse sDatabase.StartsWith(".") Then
            SendError(4060, 11, "Cannot open database """ & sDatabase & """ requested by the login. The login failed.")
            Return
        End If

        moConn = New SqliteConnection("Data Source=" & Path.Combine(msFolder, sDatabase & ".db") & ";Version=3;Default Timeout=10")
        moConn.Open()

        WriteEnvChange(oOut, 1, sDatabase, "master")
        Dim oCollation As New cTdsWriter
        oCollation.Writer.Write(CByte(7))
        oCollation.Writer.Write(CByte(5))
        oCollation.Writer.Write(gabCollation)
        oCollation.Writer.Write(CByte(0))
        oOut.WriteToken(TOK_ENVCHANGE, oCollation)

        Dim oAck As New cTdsWriter
        oAck.Writer.Write(CByte(1))
        oAck.Writer.Write(New Byte() {&H74, 0, 0, 4})
        oAck.WriteBText("Microsoft SQL Server")
        oAck.Writer.Write(New Byte() {13, 0, 7, 208})
        oOut.WriteToken(TOK_LOGINACK, oAck)

        WriteEnvChange(oOut, 4, CStr(miPacketSize), CStr(miPacketSize))
        oOut.WriteDone(TOK_DONE, 0, 0, 0)
        SendReply(oOut.ToArray())
    End Sub

    Private Sub WriteEnvChange(ByVal oOut As cTdsWriter, ByVal byType As Byte, ByVal sNew As String, ByVal sOld As String)
        Dim oBody As New cTdsWriter
        oBody.Writer.Write(byType)
        oBody.WriteBText(sNew)
        oBody.WriteBText(sOld)
        oOut.WriteToken(TOK_ENVCHANGE, oBody)
    End Sub

    ''' <summary>
    ''' A reset in SQL Server also restores other session state, such as SET options. Here only an
    ''' open transaction and the two flags this session tracks are cleared.
    ''' </summary>
    Private Sub ResetSession()
        If mlTransactionId <> 0 Then
            Execute("ROLLBACK")
            mlTransactionId = 0
        End If
        mbFmtOnly = False
        mbBrowseMode = False
    End Sub
#End Region

#Region "Transactions"
    Private Sub Execute(ByVal sSql As String)
        Using oCmd As New SqliteCommand(sSql, moConn)
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Begin (5), commit (7) and rollback (8) of a local transaction, each answered with the
    ''' ENVCHANGE SqlClient waits for.
    ''' </summary>
    Private Sub RunTransactionRequest(ByVal abData() As Byte)
        Dim oIn As New cTdsReader(abData, SkipAllHeaders(abData))
        Dim oOut As New cTdsWriter
        Dim oEnv As New cTdsWriter
        Dim iRequest As Integer = oIn.ReadUShort()

        Try
            Select Case iRequest
                Case 5
                    Execute("BEGIN")
                    mlTransactionId += 1
                    oEnv.Writer.Write(CByte(8))
                    oEnv.Writer.Write(CByte(8))
                    oEnv.Writer.Write(mlTransactionId)
                    oEnv.Writer.Write(CByte(0))
                Case 7, 8
                    Execute(If(iRequest = 7, "COMMIT", "ROLLBACK"))
                    oEnv.Writer.Write(CByte(If(iRequest = 7, 9, 10)))
                    oEnv.Writer.Write(CByte(0))
                    oEnv.Writer.Write(CByte(8))
                    oEnv.Writer.Write(mlTransactionId)
                    mlTransactionId = 0
                ' SQL Server also accepts other transaction manager requests, such as savepoints.
                ' Here every request other than 5, 7 or 8 fails with error 3902.
                Case Else
                    Throw New NotSupportedException("Transaction manager request " & iRequest & " is not supported.")
            End Select
        Catch ex As Exception
            SendError(3902, 16, ex.Message)
            Return
        End Try
        oOut.WriteToken(TOK_ENVCHANGE, oEnv)
        oOut.WriteDone(TOK_DONE, 0, 0, 0)
        SendReply(oOut.ToArray())
    End Sub
#End Region

#Region "Batches and RPC"
    Private Sub RunBatch(ByVal abData() As Byte)
        Dim iStart As Integer = SkipAllHeaders(abData)
        Dim sSql As String = Encoding.Unicode.GetString(abData, iStart, abData.Length - iStart)
        Dim oOut As New cTdsWriter

        RunSql(oOut, sSql, New List(Of SqliteParameter), TOK_DONE)
        If Not oOut.EndWithLastDone() Then oOut.WriteDone(TOK_DONE, 0, 0, 0)
        SendReply(oOut.ToArray())
    End Sub

    ''' <summary>
    ''' sp_executesql (procedure id 10): the statement, the parameter declarations, then the
    ''' parameters themselves.
    ''' </summary>
    Private Sub RunRpc(ByVal abData() As Byte)
        Dim oIn As New cTdsReader(abData, SkipAllHeaders(abData))
        Dim oOut As New cTdsWriter
        Dim oParams As New List(Of SqliteParameter)
        Dim sSql As String = Nothing
        Dim iStatus As Integer = 0
        Dim iNameLength As Integer = oIn.ReadUShort()
        Dim sProc As String

        If iNameLength = &HFFFF Then
            sProc = If(oIn.ReadUShort() = 10, "sp_executesql", "")
        Else
            sProc = oIn.ReadText(iNameLength)
        End If
        oIn.ReadUShort()

        Try
            ' SQL Server runs any stored procedure it has. Here every name other than
            ' sp_executesql is answered with error 2812.
            If Not String.Equals(sProc, "sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Could not find stored procedure '" & sProc & "'.")
            End If
            Dim iIndex As Integer = 0
            Do While Not oIn.AtEnd
                Dim sName As String = oIn.ReadBText()
                ' The parameter's status byte is read and dropped, so output parameters get no
                ' value back. sp_executesql on SQL Server does return them.
                oIn.ReadByte()
                Dim oValue As Object = ReadParameterValue(oIn)
                If iIndex = 0 Then
                    sSql = CStr(oValue)
                ElseIf iIndex > 1 Then
                    oParams.Add(New SqliteParameter(sName, oValue))
                End If
                iIndex += 1
            Loop
        Catch ex As Exception
            oOut.WriteError(2812, 16, ex.Message)
            sSql = Nothing
            iStatus = DONE_ERROR
        End Try

        If sSql IsNot Nothing AndAlso Not RunSql(oOut, sSql, oParams, TOK_DONEINPROC) Then iStatus = DONE_ERROR
        oOut.Writer.Write(TOK_RETURNSTATUS)
        oOut.Writer.Write(If(iStatus = 0, 0, -6))
        oOut.WriteDone(TOK_DONEPROC, iStatus, &HE0, 0)
        SendReply(oOut.ToArray())
    End Sub

    ''' <summary>
    ''' A parameter's TYPE_INFO and value, for the types this server's result columns have.
    ''' </summary>
    Private Function ReadParameterValue(ByVal oIn As cTdsReader) As Object
        Dim byType As Byte = oIn.ReadByte()
        Dim abValue() As Byte = Nothing
        Dim iLength As Integer

        Select Case byType
            Case TYPE_INTN, TYPE_BITN, TYPE_FLTN, TYPE_DATETIMN
                oIn.ReadByte()
                iLength = oIn.ReadByte()
                If iLength = 0 Then Return DBNull.Value
                abValue = oIn.ReadBytes(iLength)
                Select Case byType
                    Case TYPE_BITN
                        Return abValue(0) <> 0
                    Case TYPE_FLTN
                        If iLength = 4 Then Return CDbl(BitConverter.ToSingle(abValue, 0))
                        Return BitConverter.ToDouble(abValue, 0)
                    Case TYPE_DATETIMN
                        If iLength = 4 Then Return gdtBaseDate.AddDays(BitConverter.ToUInt16(abValue, 0)).AddMinutes(BitConverter.ToUInt16(abValue, 2))
                        Return gdtBaseDate.AddDays(BitConverter.ToInt32(abValue, 0)).AddMilliseconds(Math.Round(BitConverter.ToInt32(abValue, 4) / 0.3))
                    Case Else
                        Select Case iLength
                            Case 1 : Return CInt(abValue(0))
                            Case 2 : Return CInt(BitConverter.ToInt16(abValue, 0))
                            Case 4 : Return BitConverter.ToInt32(abValue, 0)
                            Case Else : Return BitConverter.ToInt64(abValue, 0)
                        End Select
                End Select
            Case TYPE_NVARCHAR, &HEF, &HA7, &HAF, TYPE_VARBINARY, &HAD
                Dim iMax As Integer = oIn.ReadUShort()
                If byType <> TYPE_VARBINARY AndAlso byType <> &HAD Then oIn.ReadBytes(5)
                If iMax = PLP_MAX Then
                    abValue = ReadPlp(oIn)
                Else
                    iLength = oIn.ReadUShort()
                    If iLength <> &HFFFF Then abValue = oIn.ReadBytes(iLength)
                End If
            Case &H63, &H23
                ' ntext / text: sp_executesql's statement when it is longer than 4000 characters
                oIn.ReadInt()
                oIn.ReadBytes(5)
                iLength = oIn.ReadInt()
                If iLength >= 0 Then abValue = oIn.ReadBytes(iLength)
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & Hex(byType) & " is not supported.")
        End Select

        If abValue Is Nothing Then Return DBNull.Value
        Select Case byType
            Case TYPE_NVARCHAR, &HEF, &H63
                Return Encoding.Unicode.GetString(abValue)
            Case &HA7, &HAF, &H23
                Return Encoding.GetEncoding(1252).GetString(abValue)
        End Select
        Return abValue
    End Function

    Private Function ReadPlp(ByVal oIn As cTdsReader) As Byte()
        Dim oValue As New MemoryStream
        If oIn.ReadLong() = -1 Then Return Nothing
        Do
            Dim iChunk As Integer = oIn.ReadInt()
            If iChunk = 0 Then Exit Do
            oValue.Write(oIn.ReadBytes(iChunk), 0, iChunk)
        Loop
        Return oValue.ToArray()
    End Function
#End Region

#Region "Statements"
    ''' <summary>
    ''' Splits the text at semicolons outside quotes, brackets and comments.
    ''' </summary>
    Private Shared Function SplitStatements(ByVal sSql As String) As List(Of String)
        Dim oList As New List(Of String)
        Dim iStart As Integer = 0
        Dim i As Integer = 0

        Do While i < sSql.Length
            Dim c As Char = sSql(i)
            If c = "'"c OrElse c = """"c OrElse c = "["c Then
                Dim cEnd As Char = If(c = "["c, "]"c, c)
                i = sSql.IndexOf(cEnd, i + 1)
                If i < 0 Then i = sSql.Length
            ElseIf c = "-"c AndAlso i + 1 < sSql.Length AndAlso sSql(i + 1) = "-"c Then
                i = sSql.IndexOf(vbLf, i)
                If i < 0 Then i = sSql.Length
            ElseIf c = "/"c AndAlso i + 1 < sSql.Length AndAlso sSql(i + 1) = "*"c Then
                i = sSql.IndexOf("*/", i + 2)
                i = If(i < 0, sSql.Length, i + 1)
            ElseIf c = ";"c Then
                oList.Add(sSql.Substring(iStart, i - iStart))
                iStart = i + 1
            End If
            i += 1
        Loop
        If iStart < sSql.Length Then oList.Add(sSql.Substring(iStart))
        Return oList
    End Function

    ''' <summary>
    ''' Runs the statements of a batch or of sp_executesql. SET statements are accepted and
    ''' ignored, except FMTONLY (metadata only) and NO_BROWSETABLE (table and key information).
    ''' Stops at the first error, which is sent as an ERROR token; False then.
    ''' </summary>
    Private Function RunSql(ByVal oOut As cTdsWriter, ByVal sSql As String, ByVal oParams As List(Of SqliteParameter), ByVal byDone As Byte) As Boolean
        For Each sStatement As String In SplitStatements(sSql)
            Dim oOption As Match = goTrailingOption.Match(sStatement)
            If oOption.Success Then sStatement = oOption.Groups(1).Value
            sStatement = sStatement.Trim()

            ' SET NOCOUNT ON is ignored as well, so DONE tokens keep their row counts where SQL
            ' Server would leave them out.
            If sStatement <> "" AndAlso Not Regex.IsMatch(sStatement, "^SET\s", RegexOptions.IgnoreCase) Then
                Try
                    RunStatement(oOut, sStatement, oParams, byDone)
                Catch ex As Exception
                    ' Every failing statement is reported as number 50000, class 16, with SQLite's
                    ' own message. SQL Server would report the specific error number instead.
                    oOut.WriteError(50000, 16, ex.Message)
                    oOut.WriteDone(byDone, DONE_ERROR Or DONE_MORE, 0, 0)
                    Return False
                End Try
            End If

            If oOption.Success Then
                Dim bOn As Boolean = oOption.Groups(3).Value.ToUpperInvariant() = "ON"
                If oOption.Groups(2).Value.ToUpperInvariant() = "FMTONLY" Then mbFmtOnly = bOn Else mbBrowseMode = bOn
            End If
        Next
        Return True
    End Function

    Private Sub RunStatement(ByVal oOut As cTdsWriter, ByVal sStatement As String, ByVal oParams As List(Of SqliteParameter), ByVal byDone As Byte)
        Dim sVerb As String = Regex.Match(sStatement, "^\w+").Value.ToUpperInvariant()
        Dim iCurCmd As Integer

        Select Case sVerb
            Case "INSERT" : iCurCmd = &HC3
            Case "DELETE" : iCurCmd = &HC4
            Case "UPDATE" : iCurCmd = &HC5
            Case Else : iCurCmd = &HC1
        End Select
        ' with FMTONLY ON only the shape of a query's result is asked for
        If mbFmtOnly AndAlso sVerb <> "SELECT" AndAlso sVerb <> "WITH" Then Return

        ' The statement goes to SQLite exactly as written. T-SQL syntax that SQLite does not
        ' understand therefore fails here, even where SQL Server would run it.
        Using oCmd As New SqliteCommand(sStatement, moConn)
            For Each oParam As SqliteParameter In oParams
                oCmd.Parameters.Add(New SqliteParameter(oParam.ParameterName, oParam.Value))
            Next
            Dim oReader As SqliteDataReader = oCmd.ExecuteReader()
            If oReader.FieldCount > 0 Then
                Dim lRows As Long = WriteResult(oOut, oReader)
                oReader.Close()
                oOut.WriteDone(byDone, DONE_MORE Or DONE_COUNT, &HC1, lRows)
            Else
                oReader.Close()
                oOut.WriteDone(byDone, DONE_MORE Or If(iCurCmd = &HC1, 0, DONE_COUNT), iCurCmd, Math.Max(oReader.RecordsAffected, 0))
            End If
        End Using
    End Sub
#End Region

#Region "Result sets"
    ''' <summary>
    ''' COLMETADATA, in browse mode TABNAME and COLINFO, then the rows. Returns the row count.
    ''' </summary>
    Private Function WriteResult(ByVal oOut As cTdsWriter, ByVal oReader As SqliteDataReader) As Long
        Dim oSchema As DataTable = oReader.GetSchemaTable()
        Dim iCount As Integer = oReader.FieldCount
        Dim oRows As New List(Of Object())
        Dim aoColumns(iCount - 1) As cColumn
        Dim oTables As New List(Of String)

        If Not mbFmtOnly Then
            Do While oReader.Read()
                Dim aoValues(iCount - 1) As Object
                oReader.GetValues(aoValues)
                oRows.Add(aoValues)
            Loop
        End If
        For i As Integer = 0 To iCount - 1
            aoColumns(i) = DescribeColumn(oSchema.Rows(i), oRows, i)
            If aoColumns(i).BaseTable <> "" AndAlso Not oTables.Contains(aoColumns(i).BaseTable) Then oTables.Add(aoColumns(i).BaseTable)
        Next

        With oOut.Writer
            .Write(TOK_COLMETADATA)
            .Write(CUShort(iCount))
            For Each oCol As cColumn In aoColumns
                .Write(0)
                Dim iFlags As Integer = If(oCol.Nullable, 1, 0) Or If(oCol.BaseTable = "", 0, 8) Or If(oCol.Identity, &H10, 0)
                .Write(CUShort(iFlags))
                .Write(If(oCol.Nullable, oCol.TdsType, FixedType(oCol)))
                Select Case oCol.TdsType
                    Case TYPE_NVARCHAR
                        .Write(CUShort(oCol.Size))
                        .Write(gabCollation)
                    Case TYPE_VARBINARY
                        .Write(CUShort(oCol.Size))
                    Case Else
                        If oCol.Nullable Then .Write(CByte(oCol.Size))
                End Select
                oOut.WriteBText(oCol.Name)
            Next
        End With

        If mbBrowseMode Then
            Dim oNames As New cTdsWriter
            For Each sTable As String In oTables
                oNames.Writer.Write(CByte(1))
                oNames.WriteUsText(sTable)
            Next
            oOut.WriteToken(TOK_TABNAME, oNames)
            Dim oInfo As New cTdsWriter
            For i As Integer = 0 To iCount - 1
                Dim oCol As cColumn = aoColumns(i)
                Dim bOtherName As Boolean = oCol.BaseTable <> "" AndAlso oCol.BaseColumn <> oCol.Name
                oInfo.Writer.Write(CByte(i + 1))
                oInfo.Writer.Write(CByte(oTables.IndexOf(oCol.BaseTable) + 1))
                oInfo.Writer.Write(CByte(If(oCol.BaseTable = "", 4, 0) Or If(oCol.IsKey, 8, 0) Or If(bOtherName, &H20, 0)))
                If bOtherName Then oInfo.WriteBText(oCol.BaseColumn)
            Next
            oOut.WriteToken(TOK_COLINFO, oInfo)
        End If

        For Each aoValues As Object() In oRows
            oOut.Writer.Write(TOK_ROW)
            For i As Integer = 0 To iCount - 1
                WriteValue(oOut.Writer, aoColumns(i), aoValues(i))
            Next
        Next
        Return oRows.Count
    End Function

    ''' <summary>
    ''' The TDS type follows the .NET type Mono.Data.Sqlite gives the column (from its declared
    ''' type); for an expression, the type of its first value.
    ''' </summary>
    Private Function DescribeColumn(ByVal oInfo As DataRow, ByVal oRows As List(Of Object()), ByVal iColumn As Integer) As cColumn
        Dim oCol As New cColumn
        Dim oType As Type = TryCast(oInfo("DataType"), Type)
        Dim iSize As Integer = 0

        oCol.Name = CStr(oInfo("ColumnName"))
        oCol.BaseTable = If(IsDBNull(oInfo("BaseTableName")), "", CStr(oInfo("BaseTableName")))
        oCol.BaseColumn = If(IsDBNull(oInfo("BaseColumnName")), oCol.Name, CStr(oInfo("BaseColumnName")))
        oCol.IsKey = oCol.BaseTable <> "" AndAlso oInfo("IsKey").Equals(True)
        oCol.Identity = oInfo("IsAutoIncrement").Equals(True)
        oCol.Nullable = Not oInfo("AllowDBNull").Equals(False)
        If Not IsDBNull(oInfo("ColumnSize")) Then iSize = CInt(oInfo("ColumnSize"))

        For Each aoValues As Object() In oRows
            If IsDBNull(aoValues(iColumn)) Then
                oCol.Nullable = True
            Else
                If oCol.BaseTable = "" OrElse oType Is Nothing Then oType = aoValues(iColumn).GetType()
                If TypeOf aoValues(iColumn) Is String Then iSize = Math.Max(iSize, CStr(aoValues(iColumn)).Length)
                If TypeOf aoValues(iColumn) Is Byte() Then iSize = Math.Max(iSize, CType(aoValues(iColumn), Byte()).Length)
            End If
        Next

        If oType Is GetType(Boolean) Then
            oCol.TdsType = TYPE_BITN : oCol.Size = 1
        ElseIf oType Is GetType(Byte) OrElse oType Is GetType(Int16) OrElse oType Is GetType(Int32) Then
            oCol.TdsType = TYPE_INTN : oCol.Size = 4
        ElseIf oType Is GetType(Int64) Then
            oCol.TdsType = TYPE_INTN : oCol.Size = 8
        ElseIf oType Is GetType(Single) OrElse oType Is GetType(Double) OrElse oType Is GetType(Decimal) Then
            ' A Decimal is sent as an eight-byte float, so the client receives a double where SQL
            ' Server would send a decimal value.
            oCol.TdsType = TYPE_FLTN : oCol.Size = 8
        ElseIf oType Is GetType(Date) Then
            oCol.TdsType = TYPE_DATETIMN : oCol.Size = 8
        ElseIf oType Is GetType(Byte()) Then
            oCol.TdsType = TYPE_VARBINARY : oCol.Size = If(iSize > 0 AndAlso iSize <= 8000, iSize, PLP_MAX)
        Else
            oCol.TdsType = TYPE_NVARCHAR : oCol.Size = If(iSize > 0 AndAlso iSize <= 4000, iSize * 2, PLP_MAX)
        End If
        Return oCol
    End Function

    ''' <summary>
    ''' SqlClient takes a column that allows no nulls to have the fixed-length type (no length
    ''' bytes), as SQL Server sends it.
    ''' </summary>
    Private Shared Function FixedType(ByVal oCol As cColumn) As Byte
        Select Case oCol.TdsType
            Case TYPE_INTN : Return CByte(If(oCol.Size = 4, &H38, &H7F))
            Case TYPE_BITN : Return &H32
            Case TYPE_FLTN : Return &H3E
            Case TYPE_DATETIMN : Return &H3D
        End Select
        Return oCol.TdsType
    End Function

    Private Sub WriteValue(ByVal oOut As BinaryWriter, ByVal oCol As cColumn, ByVal oValue As Object)
        Dim bNull As Boolean = IsDBNull(oValue) OrElse oValue Is Nothing

        Select Case oCol.TdsType
            Case TYPE_NVARCHAR, TYPE_VARBINARY
                Dim abValue() As Byte = Nothing
                If Not bNull Then
                    If oCol.TdsType = TYPE_VARBINARY Then abValue = CType(oValue, Byte()) Else abValue = Encoding.Unicode.GetBytes(Convert.ToString(oValue))
                End If
                If oCol.Size = PLP_MAX Then
                    If bNull Then
                        oOut.Write(-1L)
                    Else
                        oOut.Write(CLng(abValue.Length))
                        If abValue.Length > 0 Then
                            oOut.Write(abValue.Length)
                            oOut.Write(abValue)
                        End If
                        oOut.Write(0)
                    End If
                ElseIf bNull Then
                    oOut.Write(CUShort(&HFFFF))
                Else
                    oOut.Write(CUShort(abValue.Length))
                    oOut.Write(abValue)
                End If
            Case Else
                If bNull Then
                    oOut.Write(CByte(0))
                    Return
                End If
                If oCol.Nullable Then oOut.Write(CByte(oCol.Size))
                Select Case oCol.TdsType
                    Case TYPE_BITN
                        oOut.Write(CByte(If(Convert.ToBoolean(oValue), 1, 0)))
                    Case TYPE_FLTN
                        oOut.Write(Convert.ToDouble(oValue))
                    Case TYPE_DATETIMN
                        Dim dtValue As Date = Convert.ToDateTime(oValue)
                        Dim iTicks As Integer = CInt(Math.Round(dtValue.TimeOfDay.TotalMilliseconds * 0.3))
                        Dim iDays As Integer = (dtValue.Date - gdtBaseDate).Days
                        If iTicks >= 25920000 Then
                            iTicks -= 25920000
                            iDays += 1
                        End If
                        oOut.Write(iDays)
                        oOut.Write(iTicks)
                    Case Else
                        If oCol.Size = 4 Then oOut.Write(Convert.ToInt32(oValue)) Else oOut.Write(Convert.ToInt64(oValue))
                End Select
        End Select
    End Sub
#End Region

End Class
