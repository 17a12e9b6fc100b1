''' <summary>
''' The main window as Main opens it, against the stand-in: open, tick all, dates, transfer, report.
''' </summary>
<Collection("db")>
Public Class TruyenDuLieuTests

    ''' <summary>
    ''' Showing the form, not just constructing it, raises its Load event; every test reads the
    ''' grids, boxes and dates as they stand once Load has run.
    ''' </summary>
    Private Shared Function Open() As frmTruyenDuLieu
        Dim f As New frmTruyenDuLieu
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' CType on a reference type throws InvalidCastException when the grid's DataSource is anything
    ''' other than a DataTable, so a grid bound another way fails the test here rather than
    ''' returning Nothing.
    ''' </summary>
    Private Shared Function Grid(ByVal g As DataGrid) As DataTable
        Return CType(g.DataSource, DataTable)
    End Function

    ''' <summary>
    ''' Source: company CTY01 in 2025; vouchers CT1 (HDBH, March), CT2 (PTHU, March, NoiBo), CT3
    ''' (April), CT0 (opening, Thang 0) with details; invoices HD1 (March), HD2 (May).
    ''' Destination: its own customer rows, and rows of CTY01 and of another company.
    ''' </summary>
    Private Shared Sub Seed()
        ' Tests call Seed a second time to reset the rows before another transfer, since a
        ' transfer rewrites destination rows and also stamps MaCty into source rows of the range
        ' (see CT2).
        StandIn.WriteConfig("Nguon", "Dich")
        StandIn.Clear()
        ' Source vouchers carry empty MaCty and TenCty so the tests can see the transfer fill them
        ' in. CT2 at 23:00 on 31 March checks that the end date takes in the whole last day, and
        ' CT0 with Thang 0 is the opening voucher. Over 1–31 March, CT1 and CT2 fall inside the
        ' range and CT3 does not.
        StandIn.Exec("Nguon", "INSERT INTO Sys_ThongTinKhachHang (MaCty, TenCty, NamLamViec) VALUES ('CTY01', N'Công ty Nguồn', 2025)",
            "INSERT INTO Sys_MaChungTu (ChungTuID, GhiChu) VALUES ('HDBH', N'Hóa đơn bán hàng')",
            "INSERT INTO Sys_MaChungTu (ChungTuID, GhiChu) VALUES ('PTHU', N'Phiếu thu')",
            "INSERT INTO DM_DoiTuongCongNo (MaDoiTuong, TenDoiTuong) VALUES ('KH01', N'Khách 1')",
            "INSERT INTO DM_DoiTuongCongNo (MaDoiTuong, TenDoiTuong) VALUES ('KH02', N'Khách 2')",
            "INSERT INTO PS_CongNoHoaDon (ID, NgayNhap, Thang, MaCty, TenCty, SoTien) VALUES ('HD1', '2025-03-10 00:00:00.000', 3, '', '', 100)",
            "INSERT INTO PS_CongNoHoaDon (ID, NgayNhap, Thang, MaCty, TenCty, SoTien) VALUES ('HD2', '2025-05-01 00:00:00.000', 5, '', '', 200)",
            "INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT1', 'HDBH', '2025-03-05 00:00:00.000', 3, '', '', 'KH01', 0)",
            "INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT2', 'PTHU', '2025-03-31 23:00:00.000', 3, '', '', 'KH02', 1)",
            "INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT3', 'HDBH', '2025-04-01 00:00:00.000', 4, '', '', 'KH01', 0)",
            "INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT0', 'HDBH', '2025-01-01 00:00:00.000', 0, '', '', 'KH01', 0)",
            "INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT1-1', 'CT1', 10)",
            "INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT2-1', 'CT2', 20)",
            "INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT3-1', 'CT3', 30)",
            "INSERT INTO PS_BangKeGTGT (MaChiTiet, ID, SoTien) VALUES ('CT1-V', 'CT1', 1)")
        ' KH01 has a name of its own here, so the tests can show that an existing catalogue key is
        ' not overwritten. HDX and CTX are CTY01's March rows and are due to be replaced. HDY
        ' belongs to another company, and CTY lies in June, outside the range; both must survive.
        StandIn.Exec("Dich", "INSERT INTO DM_DoiTuongCongNo (MaDoiTuong, TenDoiTuong) VALUES ('KH01', N'Tên riêng')",
            "INSERT INTO DM_DoiTuongCongNo (MaDoiTuong, TenDoiTuong) VALUES ('KH09', N'Khách riêng')",
            "INSERT INTO PS_CongNoHoaDon (ID, NgayNhap, Thang, MaCty, TenCty, SoTien) VALUES ('HDX', '2025-03-15 00:00:00.000', 3, 'CTY01', N'Công ty Nguồn', 1)",
            "INSERT INTO PS_CongNoHoaDon (ID, NgayNhap, Thang, MaCty, TenCty, SoTien) VALUES ('HDY', '2025-03-15 00:00:00.000', 3, 'KHAC', N'Khác', 1)",
            "INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CTX', 'HDBH', '2025-03-10 00:00:00.000', 3, 'CTY01', N'Công ty Nguồn', 'KH01', 0)",
            "INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CTX-1', 'CTX', 5)",
            "INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CTY', 'HDBH', '2025-06-01 00:00:00.000', 6, 'CTY01', N'Công ty Nguồn', 'KH01', 0)")
    End Sub

    ''' <summary>Opens the window on the seeded data, sets March 2025, applies setUp and clicks Thực hiện.</summary>
    Private Shared Function Transfer(Optional ByVal setUp As Action(Of frmTruyenDuLieu) = Nothing) As frmTruyenDuLieu
        Dim f As frmTruyenDuLieu = Open()
        f.dteTungay.Value = New Date(2025, 3, 1)
        f.dteDenNgay.Value = New Date(2025, 3, 31)
        ' setUp runs after the dates are set and before the click, so it can override ticks,
        ' options or the dates themselves.
        If setUp IsNot Nothing Then setUp(f)
        f.btnXuatDL.PerformClick()
        Return f
    End Function

    ''' <summary>Clicks Báo cáo and returns the table that the report window shows.</summary>
    Private Shared Function Report(ByVal f As frmTruyenDuLieu) As DataTable
        Dim baoCao As DataTable = Nothing
        ' The handler must be in place before the click, because the report window is modal and
        ' PerformClick returns only after it closes. baoCao stays Nothing if no dialog opens, and
        ' Ui.Run clears OnDialog after each test.
        Ui.OnDialog = Sub(d)
                          baoCao = Grid(CType(d, frmBaoCao).myGrid)
                          d.Close()
                      End Sub
        f.btnBaoCao.PerformClick()
        Return baoCao
    End Function

    <Fact>
    Public Sub OpenShowsDatabasesTablesVoucherTypesAndWorkingYear()
        Ui.Run(Sub()
                   Seed()
                   Dim f As frmTruyenDuLieu = Open()
                   Assert.Equal({"127.0.0.1," & StandIn.Port, "Nguon", "127.0.0.1," & StandIn.Port, "Dich"}, {f.txtServer.Text, f.txtDatabase.Text, f.txtServer_Dich.Text, f.txtDatabase_Dich.Text})
                   ' Each database's boxes stand on its own row: source above, destination below.
                   Assert.Equal({f.lblMayChu.Top, f.Label3.Top}, {f.txtDatabase.Top, f.txtServer_Dich.Top})
                   Dim bang As DataTable = Grid(f.myGrid)
                   ' The count covers every table listed from the source database. A table left
                   ' behind by another test, such as DM_GiaBan, would change it.
                   Assert.Equal(27, bang.Rows.Count)
                   Assert.Equal({1, 0}, {CInt(bang.Rows(0)("STT")), CInt(bang.Rows(0)("SoLuongFK"))})
                   Assert.Equal(1, CInt(bang.Select("table_name='PS_ChungTu'")(0)("SoLuongFK")))
                   Assert.Equal(0, CInt(bang.Select("table_name='DM_DoiTuongCongNo'")(0)("SoLuongFK")))
                   Assert.True(bang.Rows.Cast(Of DataRow).All(Function(r) r("ChonKetChuyen")))
                   Dim loai As DataTable = Grid(f.gridLuaChonLoaiChungTu)
                   Assert.Equal("HDBH:Hóa đơn bán hàng:True,PTHU:Phiếu thu:True", String.Join(",", loai.Rows.Cast(Of DataRow).Select(Function(r) r("ChungTuID") & ":" & r("NoiDung") & ":" & r("Chon"))))
                   ' Today's month and day are moved into working year 2025, taken from
                   ' NamLamViec. For example, a run on 10 July 2026 expects 10 July 2025. AddYears
                   ' turns 29 February into 28 February.
                   Assert.Equal(Now.AddYears(2025 - Now.Year).Date, f.dteTungay.Value.Date)
                   Assert.Equal(Now.AddYears(2025 - Now.Year).Date, f.dteDenNgay.Value.Date)

                   ' Without Sys_MaChungTu the built-in list of 22 voucher types is shown.
                   StandIn.Exec("DichThieu", "INSERT INTO Sys_ThongTinKhachHang (MaCty, TenCty, NamLamViec) VALUES ('CTY02', N'B', 2024)")
                   ' DichThieu now serves as the source, and the only row it has been given is the
                   ' company row.
                   StandIn.WriteConfig("DichThieu", "Dich")
                   loai = Grid(Open().gridLuaChonLoaiChungTu)
                   Assert.Equal(22, loai.Rows.Count)
                   Assert.Equal("HDMH", loai.Rows(0)("ChungTuID"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ChonHetTicksAndUnticksEveryRow()
        Ui.Run(Sub()
                   Seed()
                   Dim f As frmTruyenDuLieu = Open()
                   ' The boxes start ticked, because every row is ticked on open. They are cleared
                   ' first because setting True on a box that is already True raises no change and
                   ' would test nothing.
                   f.chkChonHet.Checked = False
                   f.chkChonHetLoaiChungTu.Checked = False
                   Assert.True(Grid(f.myGrid).Rows.Cast(Of DataRow).All(Function(r) Not r("ChonKetChuyen")))
                   Assert.True(Grid(f.gridLuaChonLoaiChungTu).Rows.Cast(Of DataRow).All(Function(r) Not r("Chon")))
                   f.chkChonHet.Checked = True
                   f.chkChonHetLoaiChungTu.Checked = True
                   Assert.True(Grid(f.myGrid).Rows.Cast(Of DataRow).All(Function(r) r("ChonKetChuyen")))
                   Assert.True(Grid(f.gridLuaChonLoaiChungTu).Rows.Cast(Of DataRow).All(Function(r) r("Chon")))
               End Sub)
    End Sub

    <Fact>
    Public Sub DatesComeBackToTheWorkingYear()
        Ui.Run(Sub()
                   Seed()
                   Dim f As frmTruyenDuLieu = Open()
                   ' Dates outside the working year keep their month and day and take the year
                   ' 2025: 4 March 2019 becomes 4 March 2025, and 9 July 2031 becomes 9 July 2025.
                   f.dteTungay.Value = New Date(2019, 3, 4)
                   f.dteDenNgay.Value = New Date(2031, 7, 9)
                   Assert.Equal(New Date(2025, 3, 4), f.dteTungay.Value.Date)
                   Assert.Equal(New Date(2025, 7, 9), f.dteDenNgay.Value.Date)
               End Sub)
    End Sub

    <Fact>
    Public Sub TransferCopiesCataloguesRangeAndHeaderDetailGroups()
        Ui.Run(Sub()
                   Seed()
                   ' A catalogue with a two-column key: V1/K2 is copied though V1 and K2 each stand in other rows.
                   For Each db As String In {"Nguon", "Dich"}
                       ' Both databases get V1/K1 and V2/K2, and only the source gets V1/K2. A
                       ' check on MaVatTu alone would find V1 already at the destination and skip
                       ' the row, so the expected result needs the whole two-column key compared.
                       StandIn.Exec(db, "CREATE TABLE DM_GiaBan (MaVatTu nvarchar(20) NOT NULL, MaKho nvarchar(20) NOT NULL, Gia float NULL, CONSTRAINT PK_DM_GiaBan PRIMARY KEY (MaVatTu, MaKho))",
                                    "INSERT INTO DM_GiaBan (MaVatTu, MaKho, Gia) VALUES ('V1', 'K1', 1)", "INSERT INTO DM_GiaBan (MaVatTu, MaKho, Gia) VALUES ('V2', 'K2', 2)")
                   Next
                   StandIn.Exec("Nguon", "INSERT INTO DM_GiaBan (MaVatTu, MaKho, Gia) VALUES ('V1', 'K2', 3)")
                   ' Finally drops the table even when an assertion fails, so the 27-table count
                   ' and the other tests see the usual schema.
                   Try
                       Transfer()
                       Assert.Equal("V1:K1:1,V1:K2:3,V2:K2:2", StandIn.Values("Dich", "select * from DM_GiaBan"))
                   Finally
                       StandIn.Exec("Nguon", "DROP TABLE DM_GiaBan")
                       StandIn.Exec("Dich", "DROP TABLE DM_GiaBan")
                   End Try
                   ' The completion message is read after the drops, which send no messages, so it
                   ' is still the last one recorded.
                   Assert.StartsWith("Hoàn tất trong ", Ui.Messages.Last())
                   ' Catalogue: rows whose key the destination lacks; the destination's own rows stay.
                   Assert.Equal("KH01:Tên riêng,KH02:Khách 2,KH09:Khách riêng", StandIn.Values("Dich", "select MaDoiTuong, TenDoiTuong from DM_DoiTuongCongNo"))
                   ' Range with opening balances: CT3 (April) is left out, the destination's CTX of the
                   ' range is replaced with its detail CTX-1, CTY (June) stays.
                   Assert.Equal("CT0,CT1,CT2,CTY", StandIn.Values("Dich", "select ID from PS_ChungTu"))
                   ' CTX-1 goes with its replaced header CTX, and CT3-1 never comes across because
                   ' CT3 is out of range. CT0 has no detail rows.
                   Assert.Equal("CT1-1,CT2-1", StandIn.Values("Dich", "select MaChiTiet from PS_ChiTiet"))
                   Assert.Equal("CT1-V", StandIn.Values("Dich", "select MaChiTiet from PS_BangKeGTGT"))
                   Assert.Equal("CTY01:Công ty Nguồn", StandIn.Values("Dich", "select MaCty, TenCty from PS_ChungTu where ID='CT1'"))
                   ' The company code is written back into source rows that were transferred (CT2)
                   ' but not into rows outside the range (CT3).
                   Assert.Equal("CTY01", StandIn.Values("Nguon", "select MaCty from PS_ChungTu where ID='CT2'"))
                   Assert.Equal("", StandIn.Values("Nguon", "select MaCty from PS_ChungTu where ID='CT3'"))
                   ' A transaction table: the range of this company is replaced, another company's row stays.
                   Dim hoaDon As String = StandIn.Values("Dich", "select ID from PS_CongNoHoaDon")
                   ' HD1 lies in March and so is copied. HDY belongs to company KHAC and is kept.
                   ' HDX, CTY01's March invoice, is replaced.
                   Assert.Contains("HD1", hoaDon)
                   Assert.Contains("HDY", hoaDon)
                   Assert.DoesNotContain("HDX", hoaDon)
               End Sub)
    End Sub

    <Fact>
    Public Sub NoiBoOptionsFilterTablesWithNoiBo()
        Ui.Run(Sub()
                   Seed()
                   ' "Chỉ thuế" keeps vouchers with NoiBo 0 (CT0, CT1) and drops CT2. CTY survives
                   ' because June is outside the range.
                   Transfer(Sub(f) f.cboTuyChon.Text = "Chỉ thuế")
                   Assert.Equal("CT0,CT1,CTY", StandIn.Values("Dich", "select ID from PS_ChungTu"))
                   Seed()
                   ' "Chỉ Nội bộ" keeps only CT2. CT0 is left out too, even though it is an
                   ' opening voucher, because its NoiBo is 0.
                   Transfer(Sub(f) f.cboTuyChon.Text = "Chỉ Nội bộ")
                   Assert.Equal("CT2,CTY", StandIn.Values("Dich", "select ID from PS_ChungTu"))
               End Sub)
    End Sub

    <Fact>
    Public Sub UntickedVoucherTypesTablesAndOpeningBalancesAreLeftOut()
        Ui.Run(Sub()
                   Seed()
                   Transfer(Sub(f)
                                ' The transfer reads ticks from these DataTable rows. The result:
                                ' PTHU drops CT2, unticked opening balances drop CT0, and
                                ' PS_CongNoHoaDon is not touched, so HDX and HDY remain.
                                Grid(f.gridLuaChonLoaiChungTu).Select("ChungTuID='PTHU'")(0)("Chon") = False
                                Grid(f.myGrid).Select("table_name='PS_CongNoHoaDon'")(0)("ChonKetChuyen") = False
                                f.chkBaoGomDuLieuDauKy.Checked = False
                            End Sub)
                   Assert.Equal("CT1,CTY", StandIn.Values("Dich", "select ID from PS_ChungTu"))
                   Assert.Equal("HDX,HDY", StandIn.Values("Dich", "select ID from PS_CongNoHoaDon"))
               End Sub)
    End Sub

    <Fact>
    Public Sub FailedTableIsRecordedAndTheRunGoesOnOrStops()
        Ui.Run(Sub()
                   ' DM_DoiTuongCongNo unticked: the vouchers of KH02 cannot be inserted at the destination.
                   Seed()
                   ' With the catalogue untouched, the destination never receives KH02, so CT2
                   ' cannot be inserted. PS_ChungTu has one foreign key. The run still finishes,
                   ' and the tables after PS_ChungTu are still attempted.
                   Dim f As frmTruyenDuLieu = Transfer(Sub(x) Grid(x.myGrid).Select("table_name='DM_DoiTuongCongNo'")(0)("ChonKetChuyen") = False)
                   Assert.StartsWith("Hoàn tất trong ", Ui.Messages.Last())
                   Dim baoCao As DataTable = Report(f)
                   Assert.False(baoCao.Select("TableID='PS_ChungTu'")(0)("HoanTat"))
                   Assert.True(baoCao.Select("TableID='PS_BaoGia'")(0)("HoanTat"))
                   Assert.NotEmpty(baoCao.Select("TableID='PS_ChiTiet'"))

                   Seed()
                   ' Answering No to the prompt that follows a failed table stops the run. For
                   ' that prompt to appear, chkBoQuaBangDuLieuDaCo must be unticked.
                   Ui.Answer = DialogResult.No
                   f = Transfer(Sub(x)
                                    Grid(x.myGrid).Select("table_name='DM_DoiTuongCongNo'")(0)("ChonKetChuyen") = False
                                    x.chkBoQuaBangDuLieuDaCo.Checked = False
                                End Sub)
                   ' The prompt is the second-to-last message, and the closing "not all done"
                   ' notice is the last.
                   Assert.EndsWith("Tiếp tục?", Ui.Messages(Ui.Messages.Count - 2))
                   Assert.Contains("Quá trình truyền dữ liệu không hoàn tất hết", Ui.Messages.Last())
                   baoCao = Report(f)
                   Assert.False(baoCao.Select("TableID='PS_ChungTu'")(0)("HoanTat"))
                   ' PS_ChiTiet is missing from the report because the run stopped before reaching
                   ' it.
                   Assert.Empty(baoCao.Select("TableID='PS_ChiTiet'"))
               End Sub)
    End Sub

    <Fact>
    Public Sub TableMissingAtDestinationIsSkipped()
        Ui.Run(Sub()
                   Seed()
                   ' DichThieu lacks most of the tables, so those tables are skipped and the run
                   ' still ends with the completion message.
                   StandIn.WriteConfig("Nguon", "DichThieu")
                   Transfer()
                   Assert.StartsWith("Hoàn tất trong ", Ui.Messages.Last())
                   ' CTY does not appear because DichThieu never held it. The three rows are the
                   ' March range plus the opening voucher.
                   Assert.Equal("CT0,CT1,CT2", StandIn.Values("DichThieu", "select ID from PS_ChungTu"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ThoatEndsTheProgram()
        ' The program in its own process, started as Main starts it; Thoát is clicked on screen.
        Seed()
        ' CodeBase gives the folder the program assembly was loaded from. The config files are
        ' copied there so the separate process reads the same database names as the in-process
        ' tests.
        Dim bin As String = Path.GetDirectoryName(New Uri(GetType(frmTruyenDuLieu).Assembly.CodeBase).LocalPath)
        For Each ini As String In {"Config.ini", "Config_DuLieuDich.ini"}
            File.Copy(Path.Combine(Application.StartupPath, ini), Path.Combine(bin, ini), True)
        Next
        ' The windows present beforehand are recorded so the program's new window can be picked
        ' out by difference.
        Dim before() As String = Windows()
        Using program As Process = Process.Start("mono", """" & Path.Combine(bin, "BaoCaoTaiChinh.exe") & """")
            Dim window As String = Nothing
            ' Polls for up to 600 × 100 ms, which is 60 seconds, for the new window to appear.
            For i As Integer = 1 To 600
                window = Windows().Except(before).FirstOrDefault()
                If window IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' The window may still be settling on screen: click until the program ends.
            For i As Integer = 1 To 15
                ' Clicks at fixed coordinates relative to the found window. The attempts run up to
                ' 15 × 2 s, which is 30 seconds, waiting for the process to end.
                Process.Start("xdotool", "mousemove --window " & window & " 554 498 click 1").WaitForExit()
                If program.WaitForExit(2000) Then Exit For
            Next
            Assert.True(program.HasExited)
        End Using
    End Sub

    ''' <summary>The visible top-level windows whose title holds "Truy" (controls are windows too, named by their text).</summary>
    Private Shared Function Windows() As String()
        ' Reading StandardOutput requires UseShellExecute False. Output is one window id per line.
        Using xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", "search --maxdepth 1 --onlyvisible --name Truy") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' The trailing line feed leaves an empty last piece, and RemoveEmptyEntries drops it.
            Return xdotool.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    <Fact>
    Public Sub ReportShowsRowsSecondsAndDoneFlagPerTable()
        Ui.Run(Sub()
                   Seed()
                   Dim f As frmTruyenDuLieu = Transfer()
                   Dim baoCao As DataTable = Report(f)
                   ' PS_ChiTiet sends two rows, CT1-1 and CT2-1.
                   Dim chiTiet As DataRow = baoCao.Select("TableID='PS_ChiTiet'")(0)
                   Assert.Equal(2L, chiTiet("Quantity"))
                   ' Record1S is Quantity divided by ThoiGian in seconds, and DBNull when no time
                   ' was measured, which avoids dividing by zero. For example, two rows in 0.5 s
                   ' give 4.
                   Assert.Equal(If(chiTiet("ThoiGian") = 0, DBNull.Value, 2 / chiTiet("ThoiGian")), chiTiet("Record1S"))
                   Assert.True(chiTiet("HoanTat"))
                   ' PS_ChungTu sends three rows: CT0, CT1 and CT2.
                   Assert.Equal(3L, baoCao.Select("TableID='PS_ChungTu'")(0)("Quantity"))
               End Sub)
    End Sub
End Class
