-- Accounting database schema in its plainest working form: the tables that the program names,
-- each with its primary key, the columns that it reads or filters on, and the foreign keys that
-- its copying order implies. Partner rows go with the rows they reference.
CREATE TABLE Sys_ThongTinKhachHang (MaCty nvarchar(20) NOT NULL, TenCty nvarchar(200) NULL, NamLamViec int NULL,
  CONSTRAINT PK_Sys_ThongTinKhachHang PRIMARY KEY (MaCty))
GO
CREATE TABLE Sys_MaChungTu (ChungTuID nvarchar(10) NOT NULL, GhiChu nvarchar(200) NULL,
  CONSTRAINT PK_Sys_MaChungTu PRIMARY KEY (ChungTuID))
GO
CREATE TABLE DM_DoiTuongCongNo (MaDoiTuong nvarchar(20) NOT NULL, TenDoiTuong nvarchar(200) NULL,
  CONSTRAINT PK_DM_DoiTuongCongNo PRIMARY KEY (MaDoiTuong))
GO
CREATE TABLE PS_KhauHao (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_KhauHao PRIMARY KEY (ID))
GO
CREATE TABLE PS_CongNoHoaDon (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_CongNoHoaDon PRIMARY KEY (ID))
GO
CREATE TABLE PS_ThanhToanHoaDon (ID nvarchar(20) NOT NULL, NhapID nvarchar(20) NULL, NgayTT datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_ThanhToanHoaDon PRIMARY KEY (ID),
  CONSTRAINT FK_PS_ThanhToanHoaDon_PS_CongNoHoaDon FOREIGN KEY (NhapID) REFERENCES PS_CongNoHoaDon (ID) ON DELETE CASCADE)
GO
CREATE TABLE PS_CongNoHoaDon_PhaiTra (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_CongNoHoaDon_PhaiTra PRIMARY KEY (ID))
GO
CREATE TABLE PS_ThanhToanHoaDon_PhaiTra (ID nvarchar(20) NOT NULL, NhapID nvarchar(20) NULL, NgayTT datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_ThanhToanHoaDon_PhaiTra PRIMARY KEY (ID),
  CONSTRAINT FK_PS_ThanhToanHoaDon_PhaiTra_PS_CongNoHoaDon_PhaiTra FOREIGN KEY (NhapID) REFERENCES PS_CongNoHoaDon_PhaiTra (ID) ON DELETE CASCADE)
GO
CREATE TABLE PS_FIFO_VatTuNhap (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_FIFO_VatTuNhap PRIMARY KEY (ID))
GO
CREATE TABLE PS_FIFO_VatTuXuat (ID nvarchar(20) NOT NULL, NhapID nvarchar(20) NULL, NgayXuat datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_FIFO_VatTuXuat PRIMARY KEY (ID),
  CONSTRAINT FK_PS_FIFO_VatTuXuat_PS_FIFO_VatTuNhap FOREIGN KEY (NhapID) REFERENCES PS_FIFO_VatTuNhap (ID) ON DELETE CASCADE)
GO
CREATE TABLE PS_LIFO_VatTuNhap (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_LIFO_VatTuNhap PRIMARY KEY (ID))
GO
CREATE TABLE PS_LIFO_VatTuXuat (ID nvarchar(20) NOT NULL, NhapID nvarchar(20) NULL, NgayXuat datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_LIFO_VatTuXuat PRIMARY KEY (ID),
  CONSTRAINT FK_PS_LIFO_VatTuXuat_PS_LIFO_VatTuNhap FOREIGN KEY (NhapID) REFERENCES PS_LIFO_VatTuNhap (ID) ON DELETE CASCADE)
GO
CREATE TABLE PS_TTDD_VatTuNhap (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_TTDD_VatTuNhap PRIMARY KEY (ID))
GO
CREATE TABLE PS_TTDD_VatTuXuat (ID nvarchar(20) NOT NULL, NhapID nvarchar(20) NULL, NgayXuat datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_TTDD_VatTuXuat PRIMARY KEY (ID),
  CONSTRAINT FK_PS_TTDD_VatTuXuat_PS_TTDD_VatTuNhap FOREIGN KEY (NhapID) REFERENCES PS_TTDD_VatTuNhap (ID) ON DELETE CASCADE)
GO
CREATE TABLE PS_NgoaiTeNhap (ID nvarchar(20) NOT NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_NgoaiTeNhap PRIMARY KEY (ID))
GO
CREATE TABLE PS_NgoaiTeXuat (ID nvarchar(20) NOT NULL, NhapID nvarchar(20) NULL, NgayXuat datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, SoTien float NULL,
  CONSTRAINT PK_PS_NgoaiTeXuat PRIMARY KEY (ID),
  CONSTRAINT FK_PS_NgoaiTeXuat_PS_NgoaiTeNhap FOREIGN KEY (NhapID) REFERENCES PS_NgoaiTeNhap (ID) ON DELETE CASCADE)
GO
CREATE TABLE PS_TaiSan (MaTaiSan nvarchar(20) NOT NULL, TenTaiSan nvarchar(200) NULL,
  CONSTRAINT PK_PS_TaiSan PRIMARY KEY (MaTaiSan))
GO
CREATE TABLE PS_TaiSan_TacDong (ID nvarchar(20) NOT NULL, MaTaiSan nvarchar(20) NOT NULL, NgayTacDong datetime NULL,
  CONSTRAINT PK_PS_TaiSan_TacDong PRIMARY KEY (ID),
  CONSTRAINT FK_PS_TaiSan_TacDong_PS_TaiSan FOREIGN KEY (MaTaiSan) REFERENCES PS_TaiSan (MaTaiSan) ON DELETE CASCADE)
GO
CREATE TABLE PS_PhieuYeuCau (ID nvarchar(20) NOT NULL, NgayPhieuYeuCau datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, MaDoiTuong nvarchar(20) NULL,
  CONSTRAINT PK_PS_PhieuYeuCau PRIMARY KEY (ID),
  CONSTRAINT FK_PS_PhieuYeuCau_DM_DoiTuongCongNo FOREIGN KEY (MaDoiTuong) REFERENCES DM_DoiTuongCongNo (MaDoiTuong))
GO
CREATE TABLE PS_PhieuYeuCauChiTiet (MaChiTiet nvarchar(20) NOT NULL, ID nvarchar(20) NOT NULL, SoTien float NULL,
  CONSTRAINT PK_PS_PhieuYeuCauChiTiet PRIMARY KEY (MaChiTiet),
  CONSTRAINT FK_PS_PhieuYeuCauChiTiet_PS_PhieuYeuCau FOREIGN KEY (ID) REFERENCES PS_PhieuYeuCau (ID))
GO
CREATE TABLE PS_BaoGia (ID nvarchar(20) NOT NULL, NgayBaogia datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, MaDoiTuong nvarchar(20) NULL,
  CONSTRAINT PK_PS_BaoGia PRIMARY KEY (ID),
  CONSTRAINT FK_PS_BaoGia_DM_DoiTuongCongNo FOREIGN KEY (MaDoiTuong) REFERENCES DM_DoiTuongCongNo (MaDoiTuong))
GO
CREATE TABLE PS_BaoGiaChitiet (MaChiTiet nvarchar(20) NOT NULL, ID nvarchar(20) NOT NULL, SoTien float NULL,
  CONSTRAINT PK_PS_BaoGiaChitiet PRIMARY KEY (MaChiTiet),
  CONSTRAINT FK_PS_BaoGiaChitiet_PS_BaoGia FOREIGN KEY (ID) REFERENCES PS_BaoGia (ID))
GO
CREATE TABLE PS_DonHang (ID nvarchar(20) NOT NULL, NgayDonHang datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, MaDoiTuong nvarchar(20) NULL,
  CONSTRAINT PK_PS_DonHang PRIMARY KEY (ID),
  CONSTRAINT FK_PS_DonHang_DM_DoiTuongCongNo FOREIGN KEY (MaDoiTuong) REFERENCES DM_DoiTuongCongNo (MaDoiTuong))
GO
CREATE TABLE PS_DonHangChiTiet (MaChiTiet nvarchar(20) NOT NULL, ID nvarchar(20) NOT NULL, SoTien float NULL,
  CONSTRAINT PK_PS_DonHangChiTiet PRIMARY KEY (MaChiTiet),
  CONSTRAINT FK_PS_DonHangChiTiet_PS_DonHang FOREIGN KEY (ID) REFERENCES PS_DonHang (ID))
GO
CREATE TABLE PS_ChungTu (ID nvarchar(20) NOT NULL, ChungTuID nvarchar(10) NULL, NoiBo bit NULL, NgayNhap datetime NULL, Thang int NULL, MaCty nvarchar(20) NULL, TenCty nvarchar(200) NULL, MaDoiTuong nvarchar(20) NULL,
  CONSTRAINT PK_PS_ChungTu PRIMARY KEY (ID),
  CONSTRAINT FK_PS_ChungTu_DM_DoiTuongCongNo FOREIGN KEY (MaDoiTuong) REFERENCES DM_DoiTuongCongNo (MaDoiTuong))
GO
CREATE TABLE PS_ChiTiet (MaChiTiet nvarchar(20) NOT NULL, ID nvarchar(20) NOT NULL, SoTien float NULL,
  CONSTRAINT PK_PS_ChiTiet PRIMARY KEY (MaChiTiet),
  CONSTRAINT FK_PS_ChiTiet_PS_ChungTu FOREIGN KEY (ID) REFERENCES PS_ChungTu (ID))
GO
CREATE TABLE PS_BangKeGTGT (MaChiTiet nvarchar(20) NOT NULL, ID nvarchar(20) NOT NULL, SoTien float NULL,
  CONSTRAINT PK_PS_BangKeGTGT PRIMARY KEY (MaChiTiet),
  CONSTRAINT FK_PS_BangKeGTGT_PS_ChungTu FOREIGN KEY (ID) REFERENCES PS_ChungTu (ID))
GO
