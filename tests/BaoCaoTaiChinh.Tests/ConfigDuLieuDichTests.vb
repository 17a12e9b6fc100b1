''' <summary>
''' The destination settings: the first run without Config_DuLieuDich.ini, and the dialog later.
''' </summary>
<Collection("db")>
Public Class ConfigDuLieuDichTests

    ''' <summary>
    ''' The tests compare this "host,port" text verbatim with the dialog fields and the saved ini,
    ''' so it must match what StandIn.WriteConfig writes.
    ''' </summary>
    Private Shared ReadOnly Server As String = "127.0.0.1," & StandIn.Port
    ''' <summary>
    ''' WriteConfig deletes this file when given Nothing, which is how the first-run test starts
    ''' without a destination ini.
    ''' </summary>
    Private Shared ReadOnly Ini As String = Path.Combine(Application.StartupPath, "Config_DuLieuDich.ini")

    ''' <summary>
    ''' Points Config.ini at Nguon, then writes the destination ini for dich or deletes it when dich
    ''' is Nothing. It then empties the tables and leaves one company row in the source.
    ''' </summary>
    Private Shared Sub Seed(ByVal dich As String)
        StandIn.WriteConfig("Nguon", dich)
        StandIn.Clear()
        StandIn.Exec("Nguon", "INSERT INTO Sys_ThongTinKhachHang (MaCty, TenCty, NamLamViec) VALUES ('CTY01', N'A', 2025)")
    End Sub

    ''' <summary>
    ''' Joins the item texts with commas, so a whole list can be stored in one string and split or
    ''' compared later.
    ''' </summary>
    Private Shared Function Items(ByVal c As ComboBox) As String
        Return String.Join(",", c.Items.Cast(Of Object))
    End Function

    <Fact>
    Public Sub FirstRunAsksForTheDestinationSavesAndConnectsIt()
        Ui.Run(Sub()
                   Seed(Nothing)
                   ' Drops any destination connection left by an earlier test, so the connection
                   ' checked at the end is the one made from the dialog.
                   DuLieuDich.m_DataAccess_Dich = Nothing
                   Dim databases As String = Nothing
                   Ui.OnDialog = Sub(d)
                                     Dim c As frmConfigDuLieuDich = CType(d, frmConfigDuLieuDich)
                                     c.cboServer.Text = Server
                                     c.txtUID.Text = "sa"
                                     c.txtPwd.Text = StandIn.Password
                                     c.btnViewData.PerformClick()
                                     databases = Items(c.cboDatabase)
                                     c.cboDatabase.Text = "Dich"
                                     c.btnChapNhan.PerformClick()
                                 End Sub
                   Dim f As New frmTruyenDuLieu
                   f.Show()
                   Assert.Equal("Kiểm tra dữ liệu đích!!!", Ui.Messages(0))
                   For Each db As String In {"Nguon", "Dich", "DichThieu", "Khac"}
                       ' Splitting gives exact names, so "Dich" is not matched by "DichThieu".
                       Assert.Contains(db, databases.Split(","c))
                   Next
                   ' The dialog must write exactly these five lines in this order, with Database
                   ' before UID, the same layout WriteConfig uses.
                   Assert.Equal({"[Config]", "Server=" & Server, "Database=Dich", "UID=sa", "PWD=" & StandIn.Password}, File.ReadAllLines(Ini))
                   Assert.Equal({Server, "Dich"}, {f.txtServer_Dich.Text, f.txtDatabase_Dich.Text})
                   ' Seed emptied PS_ChungTu, so the query through the new destination connection
                   ' finds no rows.
                   Assert.False(DuLieuDich.m_DataAccess_Dich.KiemTraDuLieu("select * from PS_ChungTu"))
               End Sub)
    End Sub

    <Fact>
    Public Sub DialogListsDatabasesKeepsThemOnAWrongLoginAndSaves()
        Ui.Run(Sub()
                   Seed("Dich")
                   Dim f As New frmTruyenDuLieu
                   f.Show()
                   Dim opened, listed, afterWrongLogin As String
                   Dim nguon As DataOperation = DuLieuNguon.m_DataAccess
                   Ui.OnDialog = Sub(d)
                                     Dim c As frmConfigDuLieuDich = CType(d, frmConfigDuLieuDich)
                                     ' Captures what the dialog loads from the ini that Seed
                                     ' wrote, plus the server list, which is expected to hold only
                                     ' "localhost".
                                     opened = String.Join("|", c.cboServer.Text, c.txtUID.Text, c.txtPwd.Text, c.cboDatabase.Text, Items(c.cboServer))
                                     c.btnViewData.PerformClick()
                                     ' The current database text is appended after the list, so
                                     ' the assertions can check that listing keeps Dich selected.
                                     listed = Items(c.cboDatabase) & "|" & c.cboDatabase.Text
                                     c.txtPwd.Text = "sai"
                                     c.btnViewData.PerformClick()
                                     afterWrongLogin = Items(c.cboDatabase)
                                     c.txtPwd.Text = StandIn.Password
                                     c.cboDatabase.Text = "DichThieu"
                                     c.btnChapNhan.PerformClick()
                                 End Sub
                   f.btnChonDuLieuDich.PerformClick()
                   Assert.Equal(String.Join("|", Server, "sa", StandIn.Password, "Dich", "localhost"), opened)
                   Assert.EndsWith("|Dich", listed)
                   Assert.Contains("DichThieu", listed)
                   Assert.Equal("Kiểm tra cấu hình cơ sở dữ liệu", Ui.Messages.Single())
                   ' The wrong password must show a single message and leave the previously listed
                   ' databases in place.
                   Assert.Equal(listed.Split("|"c)(0), afterWrongLogin)
                   Assert.Contains("Database=DichThieu", File.ReadAllLines(Ini))
                   Assert.Equal("DichThieu", f.txtDatabase_Dich.Text)
                   ' Saving the destination leaves the source as it was loaded.
                   Assert.Same(nguon, DuLieuNguon.m_DataAccess)

                   ' Exit closes without saving.
                   Ui.OnDialog = Sub(d)
                                     ' Changing the database to Khac and then pressing Exit must
                                     ' leave the ini still naming DichThieu.
                                     CType(d, frmConfigDuLieuDich).cboDatabase.Text = "Khac"
                                     CType(d, frmConfigDuLieuDich).btnThoat.PerformClick()
                                 End Sub
                   f.btnChonDuLieuDich.PerformClick()
                   Assert.Contains("Database=DichThieu", File.ReadAllLines(Ini))
               End Sub)
    End Sub
End Class
