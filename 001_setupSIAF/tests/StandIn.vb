Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The SQL Server stand-in (stubs/sqlserver) on a free port of this machine, serving the two
''' databases built from 001_setupSIAF/sql; C:\siaf\siaf.ini names it, as the monitor reads it.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "siaf-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Server As String
    Private ReadOnly stub As Process

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Sqlite("AuditorDB", ".read AuditorDB.sql")
        Sqlite("IMPORTACAO", ".read importacao.sql")
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        stub = Start("python3", "sqlserver.py", port.ToString(), Folder)
        Server = "127.0.0.1," & port
        For attempt = 1 To 100
            Try
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        File.WriteAllText("C:\siaf\siaf.ini", Server)
    End Sub

    ''' <summary>Runs fixed SQL on a database file with the sqlite3 command; returns what it prints.</summary>
    Public Function Sqlite(database As String, ParamArray sql() As String) As String
        Dim run = Start("sqlite3", {Path.Combine(Folder, database & ".db")}.Concat(sql).ToArray())
        Dim output = run.StandardOutput.ReadToEnd()
        run.WaitForExit()
        Return output
    End Function

    Public Shared Function Start(program As String, ParamArray args() As String) As Process
        Dim info As New ProcessStartInfo(program, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True,
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        Return Process.Start(info)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        stub.Kill()
        Directory.Delete(Folder, True)
    End Sub
End Class
