' What the tests share: the SQL Server stand-in from stubs/, started once on a free loopback
' port, and the suite's settings that point at it.
<CollectionDefinition("stand-ins")>
Public Class StandIns
    Implements ICollectionFixture(Of StandIns), IDisposable

    Public Const Database As String = "Kanzlei"
    Public Const Password As String = "geheim"
    Public Shared ReadOnly Root As String = FindRoot(AppDomain.CurrentDomain.BaseDirectory)
    Public ReadOnly Port As Integer
    Private ReadOnly server As Process

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        server = Start("python3", Quote(Stub("sqlserver.py")) & " " & Port & " sa " & Password &
                       " kanzlei=" & Quote(Stub("kanzlei.sql")), Nothing)
        server.StandardOutput.ReadLine()
    End Sub

    Private Shared Function FindRoot(folder As String) As String
        Do Until Directory.Exists(Path.Combine(folder, "stubs"))
            folder = Path.GetDirectoryName(folder)
        Loop
        Return folder
    End Function

    Public Shared Function Stub(name As String) As String
        Return Path.Combine(Root, "stubs", name)
    End Function

    Public Shared Function Quote(text As String) As String
        Return """" & text & """"
    End Function

    ' The Verbindung values that the suite keeps for the stand-in's catalog.
    Public Function Connection(password As String) As String()
        Return {"Data Source=127.0.0.1," & Port, "Initial Catalog=kanzlei", "User Id=sa", "Password=" & password}
    End Function

    ' Starts a program with its output read; with a home, under that HOME and so that
    ' registry store.
    Public Shared Function Start(program As String, arguments As String, home As String) As Process
        Dim info As New ProcessStartInfo(program, arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        If home IsNot Nothing Then info.EnvironmentVariables("HOME") = home
        Return Process.Start(info)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub
End Class
