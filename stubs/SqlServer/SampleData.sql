-- Sample rows for the source database of the SQL Server stand-in: the company and its working
-- year, a few voucher types, customers and transactions inside and outside December 2026.
INSERT INTO Sys_ThongTinKhachHang (MaCty, TenCty, NamLamViec) VALUES ('CTY01', N'Công ty Mẫu', 2026)
INSERT INTO Sys_MaChungTu (ChungTuID, GhiChu) VALUES ('HDBH', N'Hóa đơn bán hàng')
INSERT INTO Sys_MaChungTu (ChungTuID, GhiChu) VALUES ('PTHU', N'Phiếu thu')
INSERT INTO Sys_MaChungTu (ChungTuID, GhiChu) VALUES ('PCHI', N'Phiếu chi')
INSERT INTO DM_DoiTuongCongNo (MaDoiTuong, TenDoiTuong) VALUES ('KH01', N'Khách hàng 1')
INSERT INTO DM_DoiTuongCongNo (MaDoiTuong, TenDoiTuong) VALUES ('KH02', N'Khách hàng 2')
INSERT INTO PS_CongNoHoaDon (ID, NgayNhap, Thang, MaCty, TenCty, SoTien) VALUES ('HD01', '2026-12-05 00:00:00.000', 12, '', N'', 1500000)
INSERT INTO PS_ThanhToanHoaDon (ID, NhapID, NgayTT, Thang, MaCty, TenCty, SoTien) VALUES ('TT01', 'HD01', '2026-12-10 00:00:00.000', 12, '', N'', 500000)
INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT01', 'HDBH', '2026-12-05 00:00:00.000', 12, '', N'', 'KH01', 0)
INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT02', 'PTHU', '2026-12-12 00:00:00.000', 12, '', N'', 'KH02', 1)
INSERT INTO PS_ChungTu (ID, ChungTuID, NgayNhap, Thang, MaCty, TenCty, MaDoiTuong, NoiBo) VALUES ('CT03', 'HDBH', '2026-11-20 00:00:00.000', 11, '', N'', 'KH01', 0)
INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT01-1', 'CT01', 1000000)
INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT01-2', 'CT01', 500000)
INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT02-1', 'CT02', 700000)
INSERT INTO PS_ChiTiet (MaChiTiet, ID, SoTien) VALUES ('CT03-1', 'CT03', 300000)
INSERT INTO PS_BangKeGTGT (MaChiTiet, ID, SoTien) VALUES ('CT01-VAT', 'CT01', 150000)
GO
