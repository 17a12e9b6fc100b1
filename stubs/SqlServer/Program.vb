' Stand-in for SQL Server: a small TDS listener on this machine (loopback only) that hands the SQL
' to SQLite, one SQLite file a database. Not SQL Server: it knows just the T-SQL the program sends.
' Usage: SqlServer.dll --port 1433 --data <folder> --user <login> --password <pw> [--load Db=script.sql]...
Module Program
    Public DataDir As String = "data", LoginName As String = "sa", LoginPwd As String = ""

    Sub Main(args As String())
        Dim port = 1433, loads As New List(Of String())
        For i = 0 To args.Length - 2
            Dim v = args(i + 1)
            Select Case args(i)
                Case "--port" : port = CInt(v)
                Case "--data" : DataDir = v
                Case "--user" : LoginName = v
                Case "--password" : LoginPwd = v
                Case "--load" : loads.Add({v.Substring(0, v.IndexOf("="c)), v.Substring(v.IndexOf("="c) + 1)})
            End Select
        Next
        Directory.CreateDirectory(DataDir)
        Dim existed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each l In loads
            If DbFile(l(0)) IsNot Nothing Then existed.Add(l(0))
        Next
        For Each l In loads
            If Not existed.Contains(l(0)) Then RunScript(l(0), File.ReadAllText(l(1)))
        Next
        For Each a In {IPAddress.Loopback, IPAddress.IPv6Loopback}
            Try
                Dim lst As New TcpListener(a, port)
                lst.Start()
                Dim th As New Thread(Sub() AcceptLoop(lst)) With {.IsBackground = True}
                th.Start()
            Catch ex As Exception
                If a Is IPAddress.Loopback Then Throw
                Console.Error.WriteLine("no IPv6 loopback: " & ex.Message)
            End Try
        Next
        Console.WriteLine("ready " & port)
        Console.Out.Flush()
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Sub AcceptLoop(lst As TcpListener)
        Do
            Dim c = lst.AcceptTcpClient()
            Dim th As New Thread(Sub() Call New TdsConn(c).Serve()) With {.IsBackground = True}
            th.Start()
        Loop
    End Sub

    ''' <summary>The file of a database (case-insensitive name), or Nothing when there is none.</summary>
    Function DbFile(name As String) As String
        For Each f In Directory.GetFiles(DataDir, "*.db")
            If String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return Nothing
    End Function

    Sub RunScript(db As String, text As String)
        Using s As New SqlSession(If(DbFile(db), Path.Combine(DataDir, db & ".db")), db)
            For Each batch In Regex.Split(text, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim() = "" Then Continue For
                Dim w As New TdsWriter
                s.Run(batch, Nothing, w, False)
                If s.LastError IsNot Nothing Then Console.Error.WriteLine("load " & db & ": " & s.LastError)
            Next
        End Using
    End Sub
End Module
