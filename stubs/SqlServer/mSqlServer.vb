' A stand-in for Microsoft SQL Server, used by BradeVik's cDatabase and cLogin (through
' System.Data.SqlClient). It listens for TDS 7.4 clients on 127.0.0.1 and keeps each catalogue
' (Initial Catalog) in its own SQLite file in a database folder.
'   mono SqlServer.exe [port] [database folder]      (defaults: 1433, ./Databases)
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module mSqlServer

    ''' <summary>
    ''' Accepts connections until the process is stopped; each client gets its own session thread.
    ''' </summary>
    Sub Main(ByVal sArgs() As String)
        Dim iPort As Integer = 1433
        Dim sFolder As String = Path.Combine(Environment.CurrentDirectory, "Databases")

        If sArgs.Length > 0 Then iPort = CInt(sArgs(0))
        If sArgs.Length > 1 Then sFolder = Path.GetFullPath(sArgs(1))
        Directory.CreateDirectory(sFolder)

        Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
        oListener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & iPort & " with databases in " & sFolder)

        Do
            Dim oSession As New cTdsSession(oListener.AcceptTcpClient(), sFolder)
            Dim oThread As New Thread(AddressOf oSession.Run)
            oThread.IsBackground = True
            oThread.Start()
        Loop
    End Sub

End Module
