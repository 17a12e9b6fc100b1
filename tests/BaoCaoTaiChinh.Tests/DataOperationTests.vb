''' <summary>
''' DataOperation and the HamDungChung helpers as callers use them, against the stand-in database
''' Khac (DM_Kho, DM_VatTu, PS_ChiTiet referencing DM_VatTu).
''' </summary>
<Collection("db")>
Public Class DataOperationTests

    ''' <summary>
    ''' Empties PS_ChiTiet before DM_VatTu because of its foreign key to DM_VatTu, then opens a
    ''' fresh DataOperation on Khac.
    ''' </summary>
    Private Shared Function Open() As DataOperation
        StandIn.Exec("Khac", "Delete from PS_ChiTiet", "Delete from DM_VatTu", "Delete from DM_Kho")
        Return New DataOperation(StandIn.Cnstr("Khac"))
    End Function

    Private Shared Function Kho() As String
        ' Gives the warehouse rows as sorted "ID:TenKho" pairs, for example "K1:Kho 1,K2:Kho hai",
        ' and "" when the table is empty.
        Return StandIn.Values("Khac", "select ID, TenKho from DM_Kho")
    End Function

    Private Shared Function ErrorOf(ByVal action As Action) As String
        ' Accepts any exception type and returns only its message, since the tests check the text
        ' alone.
        Return Assert.ThrowsAny(Of Exception)(action).Message
    End Function

    <Fact>
    Public Sub DataOperationReadsWritesInOneTransactionAndLogs()
        Ui.Run(Sub()
                   Dim d As DataOperation = Open()
                   Assert.True(d.Excecute("INSERT INTO DM_Kho (ID, TenKho) VALUES ('K1', N'Kho một')"))
                   Dim prg As New ProgressBar
                   ' Two statements give a progress bar ending at Value 2 of Maximum 2, one step
                   ' per statement.
                   Assert.True(d.ExcecuteBatch(New Collection From {"INSERT INTO DM_Kho (ID, TenKho) VALUES ('K2', N'Kho hai')", "UPDATE DM_Kho set TenKho=N'Kho 1' where ID='K1'"}, prg))
                   Assert.Equal({2, 2}, {prg.Value, prg.Maximum})
                   Assert.Equal("K1:Kho 1,K2:Kho hai", Kho())
                   Assert.Equal(2, d.Table("select * from DM_Kho").Rows.Count)
                   Assert.Equal("Kho hai", d.Row("DM_Kho", "K2")("TenKho"))
                   Assert.Equal("Kho 1", d.Row("select * from DM_Kho order by ID")("TenKho"))
                   ' The column is read back as "id" although the query names it ID, so Fields
                   ' must match names without regard to case.
                   Assert.Equal("K2", d.Fields("select ID, TenKho from DM_Kho where ID='K2'")("id"))
                   Assert.True(d.KiemTraDuLieu("select * from DM_Kho where ID='K1'"))
                   Assert.False(d.KiemTraDuLieu("select * from DM_Kho where ID='K9'"))

                   Dim dt As DataTable = d.Table("select * from DM_Kho")
                   dt.Select("ID='K1'")(0)("TenKho") = "Kho mới"
                   dt.Select("ID='K2'")(0).Delete()
                   dt.Rows.Add("K3", "Kho ba")
                   ' The table carries one edit, one delete and one insert, so the expected result
                   ' is K1 renamed, K2 gone and K3 added.
                   Assert.True(d.UpdateTable(dt, "select * from DM_Kho"))
                   Assert.Equal("K1:Kho mới,K3:Kho ba", Kho())

                   ' Another DataOperation, and then this one, add their lines after what the log holds.
                   Dim before As String = Log()
                   ' The log only grows: the earlier text stays as a prefix, the second
                   ' DataOperation's query appears, and d's last query is the final line.
                   Assert.Contains(": select * from DM_Kho where ID='K9'", before)
                   Call New DataOperation(StandIn.Cnstr("Khac")).KiemTraDuLieu("select * from DM_Kho where ID='K8'")
                   d.KiemTraDuLieu("select ID from DM_Kho")
                   Dim after As String = Log()
                   Assert.StartsWith(before, after)
                   Assert.Contains(": select * from DM_Kho where ID='K8'", after)
                   Assert.EndsWith(": select ID from DM_Kho" & Environment.NewLine, after)
               End Sub)
    End Sub

    Private Shared Function Log() As String
        ' Opened with FileShare.ReadWrite so the log can be read while the program may still hold
        ' it open for writing.
        Using reader As New StreamReader(New FileStream(Path.Combine(Application.StartupPath, "logfile.txt"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub EmptyResultsFailuresAndServerErrorsFollowTheirRules()
        Ui.Run(Sub()
                   Dim d As DataOperation = Open()
                   ' A query with no match gives a detached row of DBNull values rather than
                   ' Nothing, so callers can still index its columns.
                   Dim blank As DataRow = d.Row("select * from DM_Kho where ID='K9'")
                   Assert.True(IsDBNull(blank("TenKho")))
                   Assert.Equal(DataRowState.Detached, blank.RowState)

                   ' One failing statement leaves none of the batch applied.
                   Assert.Contains("Trùng mã!!!", ErrorOf(Sub() d.ExcecuteBatch(New Collection From {"INSERT INTO DM_Kho (ID) VALUES ('K5')", "INSERT INTO DM_Kho (ID) VALUES ('K5')"})))
                   Assert.Equal("", Kho())

                   d.Excecute("INSERT INTO DM_VatTu (MaVatTu) VALUES ('V1')")
                   ' Two columns of one name: Fields fails, and its reader is closed for the next call.
                   Assert.Throws(Of ArgumentException)(Sub() d.Fields("select MaVatTu, TenVatTu as MaVatTu from DM_VatTu"))
                   Assert.True(d.KiemTraDuLieu("select * from DM_VatTu"))
                   ' Each server error is mapped to its own message: a duplicate item code, a
                   ' foreign key to an item that does not exist, deleting an item still in use,
                   ' and otherwise a generic text. The generic text carries the SQL and the error,
                   ' separated by vbCr.
                   Assert.StartsWith("Trùng mã hàng!!!", ErrorOf(Sub() d.Excecute("INSERT INTO DM_VatTu (MaVatTu) VALUES ('V1')")))
                   Assert.StartsWith("Mã hàng không tồn tại. Vui lòng thêm mới trước khi lưu!!!", ErrorOf(Sub() d.Excecute("INSERT INTO PS_ChiTiet (ID, MaVatTu) VALUES ('C1', 'V9')")))
                   d.Excecute("INSERT INTO PS_ChiTiet (ID, MaVatTu) VALUES ('C1', 'V1')")
                   Assert.StartsWith("Mã hàng đã phát sinh, không được xóa!!!", ErrorOf(Sub() d.Excecute("Delete from DM_VatTu where MaVatTu='V1'")))
                   Assert.StartsWith("Không thể thực hiện lệnh, vui lòng kiểm tra câu lệnh thực thi." & vbCr & "SQlEx:select * from KhongCo" & vbCr & "Lỗi:",
                                     ErrorOf(Sub() d.Excecute("select * from KhongCo")))

                   ' A wrong login shows the server's message; each later call tries to open again.
                   Dim sai As New DataOperation(StandIn.Cnstr("Khac").Replace(StandIn.Password, "sai"))
                   ' The constructor shows the login error exactly once. A later call opens again
                   ' and throws the SqlException itself.
                   Assert.Contains("Login failed for user 'sa'.", Ui.Messages.Single())
                   Assert.Throws(Of SqlException)(Sub() sai.KiemTraDuLieu("select * from DM_Kho"))
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpersFillControlsAndUpdateInOneTransaction()
        Ui.Run(Sub()
                   ' K1 goes through DataOperation and K2 goes straight to the database, so the
                   ' helpers see rows written both ways.
                   Open().Excecute("INSERT INTO DM_Kho (ID, TenKho) VALUES ('K1', N'Kho một')")
                   StandIn.Exec("Khac", "INSERT INTO DM_Kho (ID, TenKho) VALUES ('K2', N'Kho hai')")
                   Using cn As New SqlConnection(StandIn.Cnstr("Khac"))
                       cn.Open()
                       Dim dt As DataTable = HamDungChung.Table(cn, "select * from DM_Kho order by ID")
                       Dim ds As New DataSet
                       ds.Tables.Add(dt)
                       Dim grid As New DataGrid
                       FillDataGrid(grid, ds, 0)
                       Assert.Same(dt, grid.DataSource)
                       Dim combo As New TVMultiColumnComboBox
                       FillMulticolumnCombox(combo, dt, 2, "50;150", {"ID", "TenKho"}, "ID='K2'")
                       ' The filter ID='K2' leaves one item while the table keeps both rows. The
                       ' drop-down width of 200 is the column widths 50 plus 150.
                       Assert.Equal({1, 2, 200}, {combo.Items.Count, dt.Rows.Count, combo.DropDownWidth})
                       Assert.Equal("K2", combo.GetItemText(combo.Items(0)))
                       Dim list As ListControl = New ComboBox
                       FillListControl(list, dt, "ID", "TenKho", True)
                       ' With True, a blank row is added to the same table and sorts first, so row
                       ' 0 has ID "" and row 1 is K1.
                       Assert.Equal({"", "K1"}, {dt.Rows(0)("ID"), dt.Rows(1)("ID")})
                       Assert.Same(dt, list.DataSource)
                       Assert.True(HamDungChung.KiemTraDuLieu(cn, "select * from DM_Kho"))

                       ' Rows whose ID is blank are dropped (new) or deleted (stored) before the update.
                       dt = HamDungChung.Table(cn, "select * from DM_Kho")
                       ' K2 is stored with a blank ID, so it is deleted, and the new blank row is
                       ' dropped. Only K3 is inserted, leaving K1 and K3.
                       dt.Select("ID='K2'")(0)("ID") = ""
                       dt.Rows.Add("", "Trống")
                       dt.Rows.Add("K3", "Kho ba")
                       Assert.True(HamDungChung.UpdateTable(cn, dt, "select * from DM_Kho"))
                       Assert.Equal("K1:Kho một,K3:Kho ba", Kho())

                       ' A failure rolls the whole update back.
                       dt = HamDungChung.Table(cn, "select * from DM_Kho")
                       dt.Rows.Add("K7", "")
                       ' K7 is new but K1 already exists, so the update fails and K7 must not
                       ' remain.
                       dt.Rows.Add("K1", "")
                       Assert.False(HamDungChung.UpdateTable(cn, dt, "select * from DM_Kho"))
                       Assert.Equal("K1:Kho một,K3:Kho ba", Kho())

                       ' A row deleted meanwhile: the concurrency error reaches the caller after the
                       ' rollback, and cn takes the next command.
                       dt = HamDungChung.Table(cn, "select * from DM_Kho order by ID")
                       StandIn.Exec("Khac", "Delete from DM_Kho where ID='K3'")
                       dt.Rows(0)("TenKho") = "Kho 1"
                       dt.Rows(1)("TenKho") = "Kho 3"
                       ' Updating K3, deleted meanwhile, touches zero rows. The exception must
                       ' arrive after K1's rename is rolled back, which the next two checks
                       ' confirm.
                       Assert.Throws(Of DBConcurrencyException)(Sub() HamDungChung.UpdateTable(cn, dt, "select * from DM_Kho"))
                       Assert.True(HamDungChung.KiemTraDuLieu(cn, "select * from DM_Kho"))
                       Assert.Equal("K1:Kho một", Kho())

                       ' On a query error, Table returns Nothing and shows one message holding the
                       ' SQL.
                       Assert.Null(HamDungChung.Table(cn, "select * from KhongCo"))
                       Assert.StartsWith("Không thể truy vấn dữ liệu." & vbCr & "SQLEx:select * from KhongCo", Ui.Messages.Single())
                   End Using
               End Sub)
    End Sub
End Class
