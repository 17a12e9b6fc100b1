' Copies data from the source database (m_DataAccess) to the destination database
' (m_DataAccess_Dich) for the tables ticked in the grid. On load, the form reads the company and
' working year, builds a list of tables from INFORMATION_SCHEMA on both sides, and loads primary
' keys, tables that have a noibo column, and document types. A run has two kinds of step.
' Date-bounded PS tables are stamped with the company, cleared in the destination and re-inserted.
' Other tables are compared on their primary key, and only the missing rows are inserted.
' CapNhatBang writes each table, advances the progress bar, records a row in dtBangBaocao and adds
' the table to arrBangDaDuocTruyen, so the later passes skip tables already sent.
Imports BaoCaoTaiChinh.LoiData
Public Class frmTruyenDuLieu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loaded by LapDulieuBang from Sys_ThongTinKhachHang. The company values are written onto
    ''' source PS rows and then used to filter them, and the year pins both date pickers.
    ''' </summary>
    Dim sMaCty, sTenCty As String
    Dim iNamLamViec As Integer
    'Danh sach cac bang, cac cot
    Dim sDanhSachBang, sDanhSachBangTuXML As String
    ''' <summary>
    ''' One row per CapNhatBang call, with columns built once by KhoiTaoCauTrucBangBaoCao. Its rows
    ''' are cleared at the start of each run, and the same table is handed to frmBaoCao.
    ''' </summary>
    Dim dtBangBaocao As New DataTable()
    ''' <summary>
    ''' The source table list (STT, SoLuongFK, table_name) plus the ChonKetChuyen flag bound to the
    ''' grid. Every transfer method checks that flag before touching a table.
    ''' </summary>
    Dim dtBangNguon As DataTable
    ''' <summary>
    ''' The same table-list query run on the destination. A table is only transferred when its name
    ''' also appears here.
    ''' </summary>
    Dim dtBangDich As DataTable
    ''' <summary>
    ''' Primary-key columns per table, read from the source schema and queried by KhoaChinhs.
    ''' </summary>
    Dim dtKhoaChinh As DataTable
    ''' <summary>
    ''' Upper-cased names of tables that CapNhatBang wrote without error in the current run. It is
    ''' recreated at the start of each run.
    ''' </summary>
    Dim arrBangDaDuocTruyen As ArrayList
    ''' <summary>
    ''' Document types with a Chon flag. Only the PS_ChungTu transfer uses them to narrow its rows.
    ''' </summary>
    Dim dtLoaiChungTu As New DataTable
    ''' <summary>
    ''' Source tables that have a column named noibo. CapNhatBang filters on NoiBo only for these
    ''' tables.
    ''' </summary>
    Dim dtBangChuaCotNoiBo As New DataTable
    ''' <summary>
    ''' Set by btnXuatDL_Click before each run, and at most one of the two is True. They are read by
    ''' CapNhatBang.
    ''' </summary>
    Dim blnChiNoiBo As Boolean = False
    Dim blnChiThue As Boolean = False

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment. Application.Run keeps the message loop
    ''' alive until the form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmTruyenDuLieu)
    End Sub
#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region "Form load"
    Private Sub frmTruyenDuLieu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A copy of the current culture with a day-first short date pattern is put on the UI
        ' thread. The date text passed to mFunction.MDY in the filter builders comes from
        ' DateTime.ToString and so follows this pattern.
        Dim culterInfo As New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.ToString)
        culterInfo.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
        System.Threading.Thread.CurrentThread.CurrentCulture = culterInfo
        ' Lay thong tin he thong
        GetSystemInfo()
        GetSystemInfo_DuLieuDich()
        ' Cac thiet lap du lieu trong form
        Me.txtServer.Text = sSERVER
        Me.txtDatabase.Text = sDatabase
        Me.txtServer_Dich.Text = sSERVER_Dich
        Me.txtDatabase_Dich.Text = sDatabase_Dich
        ' LapDulieuBang also sets the date pickers, and it must run after iNamLamViec is known,
        ' which it reads itself. KhoiTaoCauTrucBangBaoCao adds the report columns. It runs only
        ' here, because adding a column name twice to a DataTable throws.
        LapDulieuBang()
        KhoiTaoCauTrucBangBaoCao()
    End Sub
#End Region

#Region "Danh sach bang"
    Private Sub chkChonHet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkChonHet.CheckedChanged
        ' An error on one row is ignored and the loop moves to the next row. Because the grid is
        ' bound to dtBangNguon, every tick box follows the master box.
        On Error Resume Next
        For Each r As DataRow In dtBangNguon.Rows
            r("ChonKetChuyen") = chkChonHet.Checked
        Next
    End Sub
#End Region

#Region "Form load"
    ''' <summary>
    ''' End stops the whole process, not just this form.
    ''' </summary>
    Private Sub frmTruyenDuLieu_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        End
    End Sub
#End Region

#Region "Tat form"
    Private Sub btnThoat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThoat.Click
        End
    End Sub
#End Region
#Region "Chon thoi gian"
    Private Sub dteTungay_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteTungay.ValueChanged
        ' Keeps the picker inside the working year by shifting it whole years. For example, a day
        ' picked in year N+1 moves back one year to the same day in N. Setting Value fires this
        ' handler again, and the second time the years match, so it stops.
        If dteTungay.Value.Year <> iNamLamViec Then dteTungay.Value = dteTungay.Value.AddYears(iNamLamViec - dteTungay.Value.Year)
    End Sub

    Private Sub dteDenNgay_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteDenNgay.ValueChanged
        If dteDenNgay.Value.Year <> iNamLamViec Then dteDenNgay.Value = dteDenNgay.Value.AddYears(iNamLamViec - dteDenNgay.Value.Year)
    End Sub
#End Region

#Region "Bao cao qua trinh truyen du lieu"
    Private Sub btnBaoCao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBaoCao.Click
        ' The report form gets the live dtBangBaocao through tblBang and is shown modally.
        Dim frm As New frmBaoCao
        frm.tblBang = dtBangBaocao
        frm.ShowDialog()
    End Sub
#End Region

#Region "Truyen du lieu"
    Private Sub btnXuatDL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnXuatDL.Click
        ' Both flags are reset on every click, so a previous choice does not carry over. Combo
        ' text other than the two exact strings leaves both False, and then CapNhatBang keeps
        ' every row.
        blnChiNoiBo = False
        blnChiThue = False
        If cboTuyChon.Text = "Chỉ Nội bộ" Then
            blnChiNoiBo = True
        ElseIf cboTuyChon.Text = "Chỉ thuế" Then
            blnChiThue = True
        End If
        TruyenDuLieu(chkBaoGomDuLieuDauKy.Checked)
    End Sub
    Private Sub btnChonDuLieuDich_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChonDuLieuDich.Click
        ' The server and database boxes are re-read from the shared values after the dialog
        ' closes, however it was closed.
        Dim frm As New frmConfigDuLieuDich
        frm.ShowDialog()
        Me.txtServer_Dich.Text = sSERVER_Dich
        Me.txtDatabase_Dich.Text = sDatabase_Dich
    End Sub
    ''' <summary>
    ''' The order of phases lets parent tables arrive before the tables that reference them. First
    ''' come the date-bounded single PS tables, then tables with no FK-named key columns, then
    ''' DM_DoiTuongcongNo, then other non-PS tables with FKs, then PS_TaiSan and PS_TaiSan_TacDong,
    ''' then the master/detail sets, and last any remaining PS tables. The parameter only reaches
    ''' PS_ChungTu; the single-table calls read the check box directly.
    ''' </summary>
    Private Sub TruyenDuLieu(Optional ByVal blnBaoGomDuLieuDauKy As Boolean = False)
        Try
            Me.dtBangBaocao.Rows.Clear()
            ' Start time for the elapsed seconds shown in the closing message.
            Dim tNow As DateTime = Now
            arrBangDaDuocTruyen = New ArrayList
            myPrg.Value = 0
            ' Each successful CapNhatBang call adds one step and the catalogue phase adds one more
            ' after DM_DoiTuongcongNo, so 10 selected tables give a maximum of 20.
            myPrg.Maximum = 2 * dtBangNguon.Select("ChonKetChuyen=True").Length

            ' Tables dated by NgayTT or NgayXuat always pass False, so only the NgayNhap tables
            ' can also bring their Thang=0 rows. Each call does nothing unless its table is ticked
            ' and exists in the destination.
            TruyenDuLieuPhatSinh("PS_KhauHao", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_CongNoHoaDon", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_ThanhToanHoaDon", "NgayTT", dteTungay.Value, dteDenNgay.Value, False)
            TruyenDuLieuPhatSinh("PS_CongNoHoaDon_PhaiTra", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_ThanhToanHoaDon_PhaiTra", "NgayTT", dteTungay.Value, dteDenNgay.Value, False)
            TruyenDuLieuPhatSinh("PS_FIFO_VatTuNhap", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_FIFO_VatTuXuat", "NgayXuat", dteTungay.Value, dteDenNgay.Value, False)
            TruyenDuLieuPhatSinh("PS_LIFO_VatTuNhap", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_LIFO_VatTuXuat", "NgayXuat", dteTungay.Value, dteDenNgay.Value, False)
            TruyenDuLieuPhatSinh("PS_TTDD_VatTuNhap", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_TTDD_VatTuXuat", "NgayXuat", dteTungay.Value, dteDenNgay.Value, False)
            TruyenDuLieuPhatSinh("PS_NgoaiTeNhap", "NgayNhap", dteTungay.Value, dteDenNgay.Value, chkBaoGomDuLieuDauKy.Checked)
            TruyenDuLieuPhatSinh("PS_NgoaiTeXuat", "NgayXuat", dteTungay.Value, dteDenNgay.Value, False)

            Dim sBang As String
            ' Names are upper-cased before the later filters. DataTable.Select compares strings
            ' case-insensitively by default, so they still match table_name.
            For Each dr As DataRow In dtBangNguon.Select("ChonKetChuyen=True and SoLuongFK=0")
                sBang = Chuoi(dr("table_name")).ToUpper
                TruyenDanhMuc(sBang)
            Next
            ' Sent by name even when it has FK columns, so it lands before the other FK tables.
            ' The progress step here is added exactly once, whether or not the table was sent.
            TruyenDanhMuc("DM_DoiTuongcongNo")
            myPrg.Value += 1
            ' Non-PS tables with FK columns. A table already in arrBangDaDuocTruyen is not sent a
            ' second time.
            For Each dr As DataRow In dtBangNguon.Select("ChonKetChuyen=True and SoLuongFK>0 and not table_name like 'PS_%'")
                sBang = Chuoi(dr("table_name")).ToUpper
                If arrBangDaDuocTruyen.IndexOf(sBang) < 0 Then TruyenDanhMuc(sBang)
            Next
            ' These two tables are copied whole by key comparison, with no date range.
            TruyenDanhMuc("PS_TaiSan")
            TruyenDanhMuc("PS_TaiSan_TacDong")
            Dim sBangPS_CacBangCo As String
            Dim colBangChiTiet_PS_CacBangCo As Collection
            ' A new Collection for each set, so detail names from the previous set do not carry
            ' over.
            colBangChiTiet_PS_CacBangCo = New Collection
            sBangPS_CacBangCo = "PS_PhieuYeuCau"
            colBangChiTiet_PS_CacBangCo.Add("PS_PhieuYeuCauChiTiet")
            TruyenDuLieuPhatSinhNhieuCo(sBangPS_CacBangCo, colBangChiTiet_PS_CacBangCo, "NgayPhieuYeuCau", dteTungay.Value, dteDenNgay.Value, False)

            sBangPS_CacBangCo = "PS_BaoGia"
            colBangChiTiet_PS_CacBangCo = New Collection
            colBangChiTiet_PS_CacBangCo.Add("PS_BaoGiaChitiet")
            TruyenDuLieuPhatSinhNhieuCo(sBangPS_CacBangCo, colBangChiTiet_PS_CacBangCo, "NgayBaogia", dteTungay.Value, dteDenNgay.Value, False)

            sBangPS_CacBangCo = "PS_DonHang"
            colBangChiTiet_PS_CacBangCo = New Collection
            colBangChiTiet_PS_CacBangCo.Add("PS_DonHangChiTiet")
            TruyenDuLieuPhatSinhNhieuCo(sBangPS_CacBangCo, colBangChiTiet_PS_CacBangCo, "NgayDonHang", dteTungay.Value, dteDenNgay.Value, False)

            sBangPS_CacBangCo = "PS_ChungTu"
            colBangChiTiet_PS_CacBangCo = New Collection
            colBangChiTiet_PS_CacBangCo.Add("PS_ChiTiet")
            colBangChiTiet_PS_CacBangCo.Add("PS_BangKeGTGT")
            ' PS_ChungTu is the only set that gets the method's own parameter and dtLoaiChungTu,
            ' so the document-type filter applies to it alone.
            TruyenDuLieuPhatSinhNhieuCo(sBangPS_CacBangCo, colBangChiTiet_PS_CacBangCo, "NgayNhap", dteTungay.Value, dteDenNgay.Value, blnBaoGomDuLieuDauKy, dtLoaiChungTu)

            ' The remaining PS tables with FK columns that no earlier step wrote are copied whole
            ' by key comparison.
            For Each dr As DataRow In dtBangNguon.Select("ChonKetChuyen=True and SoLuongFK>0 and table_name like 'PS_%'")
                sBang = Chuoi(dr("table_name")).ToUpper
                If arrBangDaDuocTruyen.IndexOf(sBang) < 0 Then TruyenDanhMuc(sBang)
            Next
            myPrg.Value = 0
            MsgBox("Hoàn tất trong " & DateDiff(DateInterval.Second, tNow, Now) & " giây!!!", MsgBoxStyle.Information)
        Catch ex As Exception
            ' Any exception ends the run here, including srError raised when the user answers No
            ' in CapNhatBang. dtBangBaocao keeps the rows for tables processed so far.
            MsgBox(ex.Message & vbCr & "Quá trình truyền dữ liệu không hoàn tất hết. Vui lòng kiểm tra báo cáo!!!", MsgBoxStyle.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the whole table on both sides and inserts only source rows whose primary key is
    ''' missing in the destination. Existing destination rows are neither updated nor deleted. The
    ''' select text is passed on to CapNhatBang as the command for UpdateTable.
    ''' </summary>
    Private Sub TruyenDanhMuc(ByVal sBang As String)
        If dtBangNguon.Select("ChonKetChuyen=True and table_name='" & sBang & "'").Length > 0 And dtBangDich.Select("table_name='" & sBang & "'").Length > 0 Then
            '---Chuan bi du lieu truyen---------------
            Dim sSelect As String = "Select * from " & sBang
            Dim dtNguon As DataTable = m_DataAccess.Table(sSelect)
            Dim dtDich As DataTable = m_DataAccess_Dich.Table(sSelect)
            Dim colKhoaChinh As Collection = KhoaChinhs(sBang)
            CapNhatBang(sBang, TableDoiChieu(dtNguon, dtDich, colKhoaChinh), sSelect)
        End If
    End Sub
    ''' <summary>
    ''' Used for tables whose rows belong to a date range. The rows are stamped with the company,
    ''' removed from the destination and sent again in full, so re-running the same range replaces
    ''' those rows rather than adding copies.
    ''' </summary>
    Private Sub TruyenDuLieuPhatSinh(ByVal sBang As String, ByVal sCotNgay As String, ByVal dTuNgay As DateTime, ByVal dDenNgay As DateTime, Optional ByVal blnBaoGomDuLieuDauKy As Boolean = False)
        If dtBangNguon.Select("ChonKetChuyen=True and table_name='" & sBang & "'").Length > 0 And dtBangDich.Select("table_name='" & sBang & "'").Length > 0 Then
            Dim sDieuKienNgay, sFilter As String
            If blnBaoGomDuLieuDauKy Then
                ' datediff(dd,col,from)<=0 means col is on or after the start day, and
                ' datediff(dd,col,to)>=0 means it is on or before the end day. For example, with a
                ' range from day 1 to day 31, a row on day 15 gives -14 and 16, so it is kept. The
                ' Thang=0 branch is qualified with the table name and sits inside the parentheses,
                ' so the company conditions added later still apply to it.
                sDieuKienNgay = "((datediff(dd," & sCotNgay & ",'" & mFunction.MDY(dTuNgay.ToString) & "')<=0 and DateDiff(dd," & sCotNgay & ",'" & mFunction.MDY(dDenNgay.ToString) & "')>=0) or " & sBang & ".Thang=0) "
            Else
                sDieuKienNgay = "datediff(dd," & sCotNgay & ",'" & mFunction.MDY(dTuNgay.ToString) & "')<=0 and DateDiff(dd," & sCotNgay & ",'" & mFunction.MDY(dDenNgay.ToString) & "')>=0 "
            End If

            'Cap nhat thong tin cong ty tren nguon
            sFilter = "Update " & sBang & " set MaCty='" & ChuoiSql(sMaCty) & "',TenCty=N'" & ChuoiSql(sTenCty) & "' where " & sDieuKienNgay
            ' Source rows in the range are stamped with this company's MaCty/TenCty first, so the
            ' filter below selects them. The destination delete then clears the same rows,
            ' leaving dtDich empty and every source row to be inserted.
            m_DataAccess.Excecute(sFilter)
            ' ChuoiSql doubles any quotes in the company values, and the N prefix keeps TenCty as
            ' a Unicode literal.
            sFilter = sDieuKienNgay & " and MaCty='" & ChuoiSql(sMaCty) & "' and TenCty=N'" & ChuoiSql(sTenCty) & "'"

            'Xoa ben dich
            Dim sSelect As String = "Delete from " & sBang & " where " & sFilter
            m_DataAccess_Dich.Excecute(sSelect)

            '---Chuan bi du lieu truyen---------------
            sSelect = "Select * from " & sBang & " where " & sFilter
            Dim dtNguon As DataTable = m_DataAccess.Table(sSelect)
            Dim dtDich As DataTable = m_DataAccess_Dich.Table(sSelect)
            Dim colKhoaChinh As Collection = KhoaChinhs(sBang)
            CapNhatBang(sBang, TableDoiChieu(dtNguon, dtDich, colKhoaChinh), sSelect)
        End If
    End Sub
    ''' <summary>
    ''' Sends one main table and its detail tables for a date range. The main table is stamped in
    ''' the source. In the destination, the detail rows are deleted first and then the main rows.
    ''' The main rows are inserted, and finally each detail table is read joined to the main table.
    ''' Detail rows are chosen by their main row's date and company, not by their own columns.
    ''' </summary>
    Private Function TruyenDuLieuPhatSinhNhieuCo(ByVal sBangChinh As String, ByVal colBangChiTiet As Collection, _
    ByVal sCotNgay As String, ByVal dTuNgay As DateTime, ByVal dDenNgay As DateTime, _
    Optional ByVal blnBaoGomDuLieuDauKy As Boolean = False, Optional ByVal dtChonLoaiChungTu As DataTable = Nothing) _
    As Boolean
        Dim sBangChiTiet As String
        If dtBangNguon.Select("ChonKetChuyen=True and table_name='" & sBangChinh & "'").Length > 0 And dtBangDich.Select("table_name='" & sBangChinh & "'").Length > 0 Then
            Dim sDieuKienNgay, sFilter As String
            If blnBaoGomDuLieuDauKy Then
                sDieuKienNgay = "((datediff(dd," & sCotNgay & ",'" & mFunction.MDY(dTuNgay.ToString) & "')<=0 and DateDiff(dd," & sCotNgay & ",'" & mFunction.MDY(dDenNgay.ToString) & "')>=0) or " & sBangChinh & ".Thang=0) "
            Else
                sDieuKienNgay = "datediff(dd," & sCotNgay & ",'" & mFunction.MDY(dTuNgay.ToString) & "')<=0 and DateDiff(dd," & sCotNgay & ",'" & mFunction.MDY(dDenNgay.ToString) & "')>=0 "
            End If

            ' Builds ((ChungTuID<>'' and ChungTuID<> each listed id) or ChungTuID= each ticked
            ' id). For example, with list A,B and only A ticked, a row with C or A passes, while
            ' B, '' and NULL do not. With every box ticked, any non-empty id passes. The clause is
            ' appended to sDieuKienNgay, so it also limits the stamping update.
            If Not dtChonLoaiChungTu Is Nothing Then
                sDieuKienNgay &= " and ((ChungTuID<>''"
                For Each drLoaiCTu As DataRow In dtChonLoaiChungTu.Rows
                    sDieuKienNgay &= " and ChungTuID<>'" & ChuoiSql(mFunction.Chuoi(drLoaiCTu("ChungTuID"))) & "'"
                Next
                sDieuKienNgay &= ")"
                For Each drLoaiCTu As DataRow In dtChonLoaiChungTu.Rows
                    If mFunction.DungSai(drLoaiCTu("Chon")) Then
                        sDieuKienNgay &= " or ChungTuID='" & ChuoiSql(mFunction.Chuoi(drLoaiCTu("ChungTuID"))) & "'"
                    End If
                Next
                sDieuKienNgay &= ")"
            End If

            'Cap nhat thong tin cong ty tren nguon
            sFilter = "Update " & sBangChinh & " set MaCty='" & ChuoiSql(sMaCty) & "',TenCty=N'" & ChuoiSql(sTenCty) & "' where " & sDieuKienNgay
            m_DataAccess.Excecute(sFilter)
            sFilter = sDieuKienNgay & " and MaCty='" & ChuoiSql(sMaCty) & "' and TenCty=N'" & ChuoiSql(sTenCty) & "'"

            '---Chuan bi du lieu truyen---------------
            '----Bang chinh
            ' Xoa du lieu ben dich: the detail rows of these main rows go first, since they
            ' reference them.
            For Each sBangChiTiet In colBangChiTiet
                If dtBangNguon.Select("ChonKetChuyen=True and table_name='" & sBangChiTiet & "'").Length > 0 And dtBangDich.Select("table_name='" & sBangChiTiet & "'").Length > 0 Then
                    Dim sNoiBang As String = ""
                    ' Joins each detail row to the main table on the main table's key columns. The
                    ' trailing " and " joins straight onto sFilter. Unqualified filter columns in
                    ' the subquery resolve to the main table first.
                    For Each sKhoa As String In KhoaChinhs(sBangChinh)
                        sNoiBang &= sBangChiTiet & "." & sKhoa & "=" & sBangChinh & "." & sKhoa & " and "
                    Next
                    m_DataAccess_Dich.Excecute("Delete from " & sBangChiTiet & " where exists (select * from " & sBangChinh & " where " & sNoiBang & sFilter & ")")
                End If
            Next
            ' The main rows go in before any detail is read, so inserted detail rows find their
            ' parents.
            Dim sSelect As String = "Delete from " & sBangChinh & " where " & sFilter
            m_DataAccess_Dich.Excecute(sSelect)
            sSelect = "Select * from " & sBangChinh & " where " & sFilter
            Dim dtNguon As DataTable = m_DataAccess.Table(sSelect)
            Dim dtDich As DataTable = m_DataAccess_Dich.Table(sSelect)
            Dim colKhoaChinh As Collection = KhoaChinhs(sBangChinh)
            CapNhatBang(sBangChinh, TableDoiChieu(dtNguon, dtDich, colKhoaChinh), sSelect)
            '----Bang chi tiet
            For Each sBangChiTiet In colBangChiTiet
                If dtBangNguon.Select("ChonKetChuyen=True and table_name='" & sBangChiTiet & "'").Length > 0 And dtBangDich.Select("table_name='" & sBangChiTiet & "'").Length > 0 Then
                    ' The row set carries the columns of both tables. After the select, the
                    ' command passed to CapNhatBang is reset to the detail table alone.
                    sSelect = "Select * from " & sBangChiTiet & " inner join " & sBangChinh & " on "
                    Dim sKhoaChinh_NoiBang As String
                    For Each sKhoaChinh_NoiBang In colKhoaChinh
                        sSelect &= sBangChiTiet & "." & sKhoaChinh_NoiBang & "=" & sBangChinh & "." & sKhoaChinh_NoiBang & " and "
                    Next
                    ' Drops the trailing "and " left by the loop. For example, "...=PS_ChungTu.ID
                    ' and " becomes "...=PS_ChungTu.ID ".
                    sSelect = sSelect.Remove(sSelect.Length - 4, 4)
                    sSelect &= " where " & sFilter
                    dtNguon = m_DataAccess.Table(sSelect)
                    dtDich = m_DataAccess_Dich.Table(sSelect)
                    sSelect = "Select * from " & sBangChiTiet
                    ' The detail is compared on its own key. Its destination rows for these main
                    ' rows were deleted above, so normally every joined row is inserted.
                    CapNhatBang(sBangChiTiet, TableDoiChieu(dtNguon, dtDich, KhoaChinhs(sBangChiTiet)), sSelect)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' SQL literal. For example, a'b
    ''' becomes a''b.
    ''' </summary>
    Private Function ChuoiSql(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function
#End Region
#Region "Hàm truyền dữ liệu"
    ''' <summary>
    ''' Returns the key columns in dtKhoaChinh row order. A table with no primary key gives an empty
    ''' collection, which makes TableDoiChieu treat every row as new.
    ''' </summary>
    Private Function KhoaChinhs(ByVal sTableName As String) As Collection
        Dim colKhoaChinh As New Collection
        For Each r As DataRow In dtKhoaChinh.Select("Table_Name='" & sTableName & "'")
            colKhoaChinh.Add(Chuoi(r("Column_Name")))
        Next
        Return colKhoaChinh
    End Function
    ''' <summary>
    ''' Returns a table with the source schema that holds only the rows to insert. The rows are
    ''' matched against desTable in memory, not in the database.
    ''' </summary>
    Private Function TableDoiChieu(ByVal souTable As DataTable, ByVal desTable As DataTable, ByVal colPK As Collection) As DataTable
        'Chuan bi du lieu nguon truyen den
        Dim dtReturn As DataTable = souTable.Clone
        Dim isInsert As Boolean
        For Each row As DataRow In souTable.Rows
            isInsert = False
            If colPK.Count = 0 Then
                isInsert = True
            Else 'Kiem tra ban ghi da ton tai theo khoa chinh chua?
                Dim sDieuKienKhoa As String = ""
                For Each sPK As String In colPK
                    ' The source row itself is changed, so the lookup compares STT as '0' and the
                    ' inserted copy carries 0. For example, keys MaCty,STT give "MaCty='X' and
                    ' STT='0'".
                    If sPK.ToUpper = "STT" Then row("STT") = 0 ' Cot khong truyen
                    ' The key columns are looked up together. A row is skipped only when one row of
                    ' desTable holds all of its key values. Each value is compared as a quoted
                    ' string.
                    sDieuKienKhoa &= " and " & sPK & "='" & Chuoi(row(sPK)) & "'"
                Next
                ' Substring(5) strips the leading " and ". For example, " and Ma='1' and STT='0'"
                ' becomes "Ma='1' and STT='0'".
                isInsert = desTable.Select(sDieuKienKhoa.Substring(5)).Length = 0
            End If
            If isInsert Then
                Dim r As DataRow = dtReturn.NewRow
                ' Copying ItemArray into NewRow adds the row to dtReturn with RowState Added, not
                ' as an imported unchanged row.
                r.ItemArray = row.ItemArray
                dtReturn.Rows.Add(r)
            End If
        Next
        Return dtReturn
    End Function
    ''' <summary>
    ''' Writes dt through the destination connection and records one report row for the table. A
    ''' table that is not ticked is skipped here, which also covers detail tables.
    ''' </summary>
    Private Sub CapNhatBang(ByVal sBang As String, ByVal dt As DataTable, ByVal sSql As String)
        'Kiem tra bang co can truyen
        If dtBangNguon.Select("ChonKetChuyen=True and table_name='" & sBang & "'").Length = 0 Then Exit Sub

        'Cap nhat du lieu sang bang tiep theo
        Dim dr As DataRow = dtBangBaocao.NewRow
        Try
            Dim tBegin As DateTime
            tBegin = Now
            ' The loop runs backwards so RemoveAt does not shift rows not yet visited. The "Chỉ
            ' Nội bộ" option keeps rows where NoiBo is true; "Chỉ thuế" keeps rows where it is
            ' false. Removed rows leave the table entirely, so they are never sent.
            If dtBangChuaCotNoiBo.Select("table_name='" & sBang & "'").Length > 0 And dt.Rows.Count > 0 And (blnChiNoiBo Or blnChiThue) Then
                For iDong As Integer = dt.Rows.Count - 1 To 0 Step -1
                    If (blnChiNoiBo And mFunction.DungSai(dt.Rows(iDong)("NoiBo")) = False) Or (blnChiThue And mFunction.DungSai(dt.Rows(iDong)("NoiBo"))) Then
                        dt.Rows.RemoveAt(iDong)
                    End If
                Next
            End If

            m_DataAccess_Dich.UpdateTable(dt, sSql)
            myPrg.Value += 1
            ' Only successful tables are added here. The SoLuongFK>0 loops in TruyenDuLieu therefore
            ' retry a table that failed when it was called by name, such as PS_TaiSan.
            arrBangDaDuocTruyen.Add(sBang.ToUpper)

            dr("TableID") = sBang
            ' Quantity is the row count after NoiBo filtering.
            dr("Quantity") = dt.Rows.Count
            ' DateDiff counts whole-second boundaries. For example, 500 rows in 4 seconds give
            ' Record1S 125. A run under one second leaves ThoiGian 0 and Record1S empty.
            dr("ThoiGian") = DateDiff(DateInterval.Second, tBegin, Now)
            If mFunction.SoThuc(dr("ThoiGian")) > 0 Then
                dr("Record1S") = dt.Rows.Count / mFunction.SoThuc(dr("ThoiGian"))
            End If
            dr("HoanTat") = True
            dtBangBaocao.Rows.Add(dr)
        Catch ex As Exception
            dr("TableID") = sBang
            dr("Quantity") = 0
            dr("ThoiGian") = 0
            dr("Record1S") = 0
            dr("HoanTat") = False
            dtBangBaocao.Rows.Add(dr)
            ' When the continue-on-error box is checked, a failure is recorded and skipped.
            ' Otherwise answering No raises srError, which the Catch in TruyenDuLieu receives,
            ' so the rest of the run stops. Tables already written stay written.
            If chkBoQuaBangDuLieuDaCo.Checked Then Exit Sub
            If MsgBox(ex.Message & vbCr & "Tiếp tục?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                Err.Raise(srError, "CapNhatBang", ex.Message)
            End If
        End Try
    End Sub
#End Region

#Region "Lap du lieu danh muc"
    ''' <summary>
    ''' Reads the company and year, then loads the table lists, key columns, noibo tables and
    ''' document types that the transfer needs. Both pickers start at today's month and day moved
    ''' into iNamLamViec.
    ''' </summary>
    Private Sub LapDulieuBang()
        Dim r As DataRow = m_DataAccess.Row("Select * from Sys_ThongTinKhachHang")
        sMaCty = mFunction.Chuoi(r("MaCty"))
        sTenCty = mFunction.Chuoi(r("TenCty"))
        iNamLamViec = mFunction.SoNguyen(r("NamLamViec"))
        Me.dteTungay.Value = Now.AddYears(iNamLamViec - Now.Year)
        Me.dteDenNgay.Value = Now.AddYears(iNamLamViec - Now.Year)

        ' For each table in KEY_COLUMN_USAGE, counts key-column rows whose constraint name starts
        ' with FK_, so a two-column FK counts 2. Tables with no key constraint do not appear, so
        ' they cannot be selected or transferred. STT is renumbered below.
        Dim sSelect As String = _
        "select 0 as STT, sum(FK) as SoLuongFK,table_name from (SELECT case when left(constraint_name,3)='FK_' then 1 else 0 end FK,table_name " & _
        "FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE cu ) A group by table_name order by sum(FK),table_name"
        dtBangNguon = m_DataAccess.Table(sSelect)
        ' Every table starts ticked.
        dtBangNguon.Columns.Add("ChonKetChuyen", System.Type.GetType("System.Boolean", True, True))
        Dim i As Integer = 0
        For Each r In dtBangNguon.Rows
            i += 1
            r("STT") = i
            r("ChonKetChuyen") = True
        Next
        Me.myGrid.DataSource = dtBangNguon
        Me.tblStyleBang.MappingName = dtBangNguon.TableName
        dtBangDich = m_DataAccess_Dich.Table(sSelect)
        ' Primary-key columns come from the source schema only. They are matched to
        ' KEY_COLUMN_USAGE by constraint name.
        dtKhoaChinh = m_DataAccess.Table("SELECT cu.CONSTRAINT_NAME, cu.COLUMN_NAME,cu.Table_Name " & _
        " FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE cu WHERE EXISTS ( SELECT tc.* FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS " & _
        "tc WHERE tc.CONSTRAINT_TYPE = 'PRIMARY KEY' AND tc.CONSTRAINT_NAME = cu.CONSTRAINT_NAME)")

        dtBangChuaCotNoiBo = m_DataAccess.Table("SELECT Table_Name  FROM INFORMATION_SCHEMA.COLUMNS where column_name='noibo'")

        'Lua chon loai chung tu can truyen
        If m_DataAccess.KiemTraDuLieu("Select name from sysobjects where name='Sys_MaChungTu'") Then
            dtLoaiChungTu = m_DataAccess.Table("Select *,GhiChu as Noidung from Sys_MaChungTu")
        Else
            dtLoaiChungTu.Columns.Add("ChungTuID")
            dtLoaiChungTu.Columns.Add("NoiDung")

            Dim drNew As DataRow
            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "HDMH"
            drNew("NoiDung") = "Hóa đơn mua hàng"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "MHDV"
            drNew("NoiDung") = "Mua hàng dịch vụ"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "MHNK"
            drNew("NoiDung") = "Mua hàng nhập khẩu"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "GGHM"
            drNew("NoiDung") = "Giảm giá hàng mua"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "XHTL"
            drNew("NoiDung") = "Xuất hàng trả lại"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "HDBH"
            drNew("NoiDung") = "Hóa đơn bán hàng"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "HDBL"
            drNew("NoiDung") = "Hóa đơn bán lẻ"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "HDDV"
            drNew("NoiDung") = "Hóa đơn dịch vụ"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "NHTL"
            drNew("NoiDung") = "Nhập hàng trả lại"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PTHU"
            drNew("NoiDung") = "Phiếu thu"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PCHI"
            drNew("NoiDung") = "Phiếu chi"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PTNH"
            drNew("NoiDung") = "Giấy báo Có Ngân hàng"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PCNH"
            drNew("NoiDung") = "Giấy báo Nợ ngân hàng"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "UCHI"
            drNew("NoiDung") = "Ủy nhiệm chi"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PNKO"
            drNew("NoiDung") = "Phiếu nhập kho hàng trả về"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PXKO"
            drNew("NoiDung") = "Phiếu xuất kho bán hàng"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PXVT"
            drNew("NoiDung") = "Xuất kho vật tư"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PNVT"
            drNew("NoiDung") = "Nhập kho vật tư"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PNTP"
            drNew("NoiDung") = "Nhập kho thành phẩm"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "CKNB"
            drNew("NoiDung") = "Chuyển kho nội bộ"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PDCK"
            drNew("NoiDung") = "Phiếu điều chỉnh kho"
            dtLoaiChungTu.Rows.Add(drNew)

            drNew = dtLoaiChungTu.NewRow
            drNew("ChungTuID") = "PNBO"
            drNew("NoiDung") = "Phiếu kế toán"
            dtLoaiChungTu.Rows.Add(drNew)
        End If

        ' Every type starts ticked, so by default the PS_ChungTu filter admits any non-empty
        ' ChungTuID.
        dtLoaiChungTu.Columns.Add("Chon", System.Type.GetType("System.Boolean"))
        For Each r In dtLoaiChungTu.Rows
            r("Chon") = True
        Next
        Me.gridLuaChonLoaiChungTu.DataSource = dtLoaiChungTu
        Me.tblStyleLoaiChungTu.MappingName = dtLoaiChungTu.TableName
    End Sub
#End Region
#Region "Cau truc bang bao cao"
    ''' <summary>
    ''' Quantity and ThoiGian are Int64 and Record1S is Double. CapNhatBang writes HoanTat, which
    ''' reaches the "Hoantat" column because DataTable column lookup ignores case.
    ''' </summary>
    Private Sub KhoiTaoCauTrucBangBaoCao()
        dtBangBaocao.Columns.Add("TableID", System.Type.GetType("System.String", True, True))
        dtBangBaocao.Columns.Add("Quantity", System.Type.GetType("System.Int64", True, True))
        dtBangBaocao.Columns.Add("ThoiGian", System.Type.GetType("System.Int64", True, True))
        dtBangBaocao.Columns.Add("Hoantat", System.Type.GetType("System.Boolean", True, True))
        dtBangBaocao.Columns.Add("Record1S", System.Type.GetType("System.Double", True, True))
    End Sub
#End Region

    ''' <summary>
    ''' Same pattern as chkChonHet. Errors on a row are ignored, and the bound grid shows every Chon
    ''' flag following the master box.
    ''' </summary>
    Private Sub chkChonHetLoaiChungTu_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkChonHetLoaiChungTu.CheckedChanged
        On Error Resume Next
        For Each r As DataRow In dtLoaiChungTu.Rows
            r("Chon") = chkChonHetLoaiChungTu.Checked
        Next
    End Sub

End Class
