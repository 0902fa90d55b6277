' A stand-in SQL Server for this project's tests and tries: it speaks TDS over loopback and hands
' each statement to a SQLite file through Mono.Data.Sqlite.
'   mono SqlServer.exe <port> <database-file> [sql-file ...]
' makes the database file afresh, runs the sql files in order through SqlText's Rewrite, then serves
' 127.0.0.1:<port> until it is killed, one thread and one SQLite connection for each client.
Module Program

    Sub Main(ByVal args As String())
        Dim port As Integer = CInt(args(0))
        Dim databaseFile As String = args(1)
        For Each oldFile As String In {databaseFile, databaseFile & "-wal", databaseFile & "-shm"}
            If File.Exists(oldFile) Then File.Delete(oldFile)
        Next

        SqliteFunction.RegisterFunction(GetType(HebConvert))
        Using connection As SqliteConnection = OpenDatabase(databaseFile)
            Execute(connection, "PRAGMA journal_mode=WAL")
            For index As Integer = 2 To args.Length - 1
                Execute(connection, Rewrite(File.ReadAllText(args(index))))
            Next
        End Using

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New Session(client, OpenDatabase(databaseFile))
            Dim thread As New Thread(AddressOf session.Run)
            thread.IsBackground = True
            thread.Start()
        Loop
    End Sub

    Public Function OpenDatabase(ByVal databaseFile As String) As SqliteConnection
        Dim connection As New SqliteConnection("Data Source=" & databaseFile & ";Version=3")
        connection.Open()
        Execute(connection, "PRAGMA busy_timeout=10000")
        Return connection
    End Function

    Public Sub Execute(ByVal connection As SqliteConnection, ByVal sql As String)
        Using command As New SqliteCommand(sql, connection)
            command.ExecuteNonQuery()
        End Using
    End Sub

End Module

' system.dbo.tabula_hebconvert of the host ERP turns its stored Hebrew into readable text; the
' sample data holds readable text already, so the stand-in gives its argument back.
<SqliteFunction(Name:="tabula_hebconvert", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class HebConvert
    Inherits SqliteFunction

    Public Overrides Function Invoke(ByVal args As Object()) As Object
        Return args(0)
    End Function

End Class
