''' <summary>
''' Starts the SQL Server stand-in once for the test run, with the accounting schema loaded into
''' the source (Nguon), the destination (Dich), a database that lacks PS_KhauHao and Sys_MaChungTu
''' (DichThieu),
''' and the tables that RaiseDataError names (Khac); points Config.ini at it.
''' </summary>
Public Class StandIn
    Implements IDisposable

    ''' <summary>
    ''' Mod binds tighter than +, so the port is 14330 plus the process id modulo 500, in the range
    ''' 14330–14829; pid 1234 gives 14564.
    ''' </summary>
    Public Shared ReadOnly Port As Integer = 14330 + Process.GetCurrentProcess().Id Mod 500
    Public Const Password As String = "Test_123"
    Private ReadOnly m_Process As Process
    ''' <summary>
    ''' A unique temporary folder per fixture for the scripts and server data, removed in Dispose.
    ''' </summary>
    Private ReadOnly m_Data As String = Path.Combine(Path.GetTempPath(), "baocao-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim root As String = Path.GetDirectoryName(New Uri(GetType(StandIn).Assembly.CodeBase).LocalPath)
        ' Walks up parent folders from the test assembly's folder to the one holding
        ' BaoCaoTaiChinh.sln, since the schema and stub paths are relative to it.
        While Not File.Exists(Path.Combine(root, "BaoCaoTaiChinh.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim schema As String = Path.Combine(root, "src", "Schema.sql")
        Directory.CreateDirectory(m_Data)
        Dim thieu As String = Path.Combine(m_Data, "thieu.sql")
        ' Renames the two tables in a copy of the schema, so DichThieu has no tables by those
        ' names. The trailing space limits the match to exactly those names.
        File.WriteAllText(thieu, File.ReadAllText(schema).Replace("TABLE PS_KhauHao ", "TABLE PS_KhauHao_Khac ").Replace("TABLE Sys_MaChungTu ", "TABLE Sys_MaChungTu_Khac "))
        Dim khac As String = Path.Combine(m_Data, "khac.sql")
        ' The foreign key from PS_ChiTiet to DM_VatTu is what lets the tests provoke missing-item
        ' and item-in-use errors.
        File.WriteAllText(khac, "CREATE TABLE DM_VatTu (MaVatTu nvarchar(20) NOT NULL, TenVatTu nvarchar(100) NULL, CONSTRAINT PK_DM_VatTu PRIMARY KEY (MaVatTu))" & vbLf & "GO" & vbLf &
            "CREATE TABLE PS_ChiTiet (ID nvarchar(20) NOT NULL, MaVatTu nvarchar(20) NULL, SoLuong float NULL, CONSTRAINT PK_PS_ChiTiet PRIMARY KEY (ID)," &
            " CONSTRAINT FK_PS_ChiTiet_DM_VatTu FOREIGN KEY (MaVatTu) REFERENCES DM_VatTu (MaVatTu))" & vbLf & "GO" & vbLf &
            "CREATE TABLE DM_Kho (ID nvarchar(20) NOT NULL, TenKho nvarchar(100) NULL, CONSTRAINT PK_DM_Kho PRIMARY KEY (ID))" & vbLf & "GO" & vbLf &
            "CREATE TABLE Sys_Log (Noidung nvarchar(100) NULL)" & vbLf & "GO" & vbLf)
        Dim dll As String = Directory.GetFiles(Path.Combine(root, "stubs", "SqlServer", "bin"), "SqlServer.dll", SearchOption.AllDirectories).
            OrderByDescending(Function(f) File.GetLastWriteTime(f)).First()
        Dim info As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}"" --user sa --password {3} --load Nguon=""{4}"" --load Dich=""{4}"" --load DichThieu=""{5}"" --load Khac=""{6}""",
                                                                 dll, Port, m_Data, Password, schema, thieu, khac))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        m_Process = Process.Start(info)
        Dim line As String = m_Process.StandardOutput.ReadLine()
        ' Waits for the server's first output line, which must begin with "ready". Otherwise it
        ' throws with that line, which is Nothing if output ended.
        If line Is Nothing OrElse Not line.StartsWith("ready") Then Throw New Exception("SQL Server stand-in did not start: " & line)
        WriteConfig("Nguon", "Dich")
    End Sub

    Public Shared Function Cnstr(ByVal db As String) As String
        Return "server=127.0.0.1," & Port & ";uid=sa;pwd=" & Password & ";database=" & db
    End Function

    ''' <summary>Config.ini beside the program for the source, and Config_DuLieuDich.ini for db (none when db is Nothing).</summary>
    Public Shared Sub WriteConfig(ByVal source As String, ByVal db As String)
        Dim config As String = Path.Combine(Application.StartupPath, "Config.ini")
        ' Config.ini lists UID and PWD before Database, while the destination file puts Database
        ' first. Tests compare these files line by line.
        If source Is Nothing Then File.Delete(config) Else File.WriteAllText(config, "[Config]" & vbCrLf & "Server=127.0.0.1," & Port & vbCrLf & "UID=sa" & vbCrLf & "PWD=" & Password & vbCrLf & "Database=" & source & vbCrLf)
        Dim dich As String = Path.Combine(Application.StartupPath, "Config_DuLieuDich.ini")
        If db Is Nothing Then
            File.Delete(dich)
        Else
            File.WriteAllText(dich, "[Config]" & vbCrLf & "Server=127.0.0.1," & Port & vbCrLf & "Database=" & db & vbCrLf & "UID=sa" & vbCrLf & "PWD=" & Password & vbCrLf)
        End If
    End Sub

    Public Shared Sub Exec(ByVal db As String, ByVal ParamArray sqls() As String)
        Using cn As New SqlConnection(Cnstr(db))
            cn.Open()
            For Each sql As String In sqls
                Call New SqlCommand(sql, cn).ExecuteNonQuery()
            Next
        End Using
    End Sub

    Public Shared Function Query(ByVal db As String, ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Call New SqlDataAdapter(sql, Cnstr(db)).Fill(dt)
        Return dt
    End Function

    ''' <summary>The rows of a query, each as its values joined by colons, sorted and joined by commas.</summary>
    Public Shared Function Values(ByVal db As String, ByVal sql As String) As String
        ' A row ("K1", "Kho 1") becomes "K1:Kho 1", and the strings are sorted with the default
        ' string order.
        Return String.Join(",", Query(db, sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray)).OrderBy(Function(s) s))
    End Function

    Private Shared ReadOnly Tables() As String = {"PS_ChiTiet", "PS_BangKeGTGT", "PS_PhieuYeuCauChiTiet", "PS_BaoGiaChitiet", "PS_DonHangChiTiet", "PS_ChungTu", "PS_PhieuYeuCau", "PS_BaoGia", "PS_DonHang", "DM_DoiTuongCongNo", "PS_TaiSan",
        "PS_KhauHao", "PS_CongNoHoaDon", "PS_CongNoHoaDon_PhaiTra", "PS_FIFO_VatTuNhap", "PS_LIFO_VatTuNhap", "PS_TTDD_VatTuNhap", "PS_NgoaiTeNhap",
        "Sys_MaChungTu", "Sys_ThongTinKhachHang"}

    ''' <summary>Empties every table of the source and both destinations (partner rows go with theirs).</summary>
    Public Shared Sub Clear()
        For Each db As String In {"Nguon", "Dich", "DichThieu"}
            ' DichThieu lacks PS_KhauHao and Sys_MaChungTu, so those two deletes are skipped
            ' there. The deletes run in the order the tables are listed.
            Exec(db, Tables.Where(Function(t) db <> "DichThieu" OrElse (t <> "PS_KhauHao" AndAlso t <> "Sys_MaChungTu")).Select(Function(t) "Delete from " & t).ToArray())
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Process.Kill()
        ' Waiting for the exit lets the process release its files before the data folder is
        ' deleted. The two ini files are removed last.
        m_Process.WaitForExit()
        Directory.Delete(m_Data, True)
        WriteConfig(Nothing, Nothing)
    End Sub
End Class

''' <summary>
''' Every test class marked Collection("db") shares this one StandIn, and xUnit runs a collection's
''' tests one after another, so they never touch the shared databases and ini files at the same
''' time.
''' </summary>
<CollectionDefinition("db")>
Public Class DbCollection
    Implements ICollectionFixture(Of StandIn)
End Class
