' Edits the target SQL Server connection. On load, every registered server found by walking the
' SQL-DMO server groups goes into the server list, and the fields show the stored server, login,
' password and database from DuLieuDich. The view-data button connects with the typed values and
' lists that server's databases. Accepting writes all four fields back to DuLieuDich, calls
' HamDungChung.ChangeSystemInfo_DuLieuDich and then GetSystemInfo_DuLieuDich, and closes the form.
Imports Microsoft.VisualBasic
Imports System
Imports SQLDMO

Public Class frmConfigDuLieuDich
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    'Danh sach may chu
    Private Sub ListServerGroups(ByVal ServerGroups As ServerGroups)
        Dim ServerGroup As ServerGroup
        ' Nested groups are walked depth-first before a group's own servers are added, so servers
        ' in subgroups appear earlier in the list.
        For Each ServerGroup In ServerGroups
            If ServerGroup.ServerGroups.Count > 0 Then
                ListServerGroups(ServerGroup.ServerGroups)
            End If
            ListRegisteredServers(ServerGroup)
        Next ServerGroup
    End Sub

    Private Sub ListRegisteredServers(ByVal ServerGroup As ServerGroup)
        Dim RegisteredServer As RegisteredServer
        For Each RegisteredServer In ServerGroup.RegisteredServers
            cboServer.Items.Add(RegisteredServer.Name)
        Next RegisteredServer
    End Sub

    Public Sub LoadConfig()
        Dim App As SQLDMO.Application = New SQLDMO.Application
        ' Refresh the ServerGroup collection
        App.ServerGroups.Refresh()
        'List the servers recursively
        ListServerGroups(App.ServerGroups)
        App = Nothing

        ' The stored server is set as text, not chosen from the list, so it still shows when it is
        ' not registered.
        cboServer.Text = DuLieuDich.sSERVER_Dich
        txtUID.Text = DuLieuDich.sUID_Dich
        txtPwd.Text = DuLieuDich.sPWD_Dich

    End Sub

    Private Sub btnThoat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThoat.Click
        Me.Close()
    End Sub

    Private Sub frmConfigDuLieuDich_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter is turned into a Tab keystroke so focus moves to the next control.
        If e.KeyCode = Keys.Enter Then
            e.Handled = False
            SendKeys.Send(vbTab)
        End If
    End Sub

    Private Sub btnChapNhan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChapNhan.Click
        DuLieuDich.sSERVER_Dich = cboServer.Text
        DuLieuDich.sUID_Dich = txtUID.Text
        DuLieuDich.sPWD_Dich = txtPwd.Text
        DuLieuDich.sDatabase_Dich = cboDatabase.Text
        ' The globals must be assigned before this call, and the Get call runs after it.
        Call HamDungChung.ChangeSystemInfo_DuLieuDich()
        Call HamDungChung.GetSystemInfo_DuLieuDich()

        Me.Close()
    End Sub

    Private Sub frmConfigDuLieuDich_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadConfig()
        ' LoadConfig does not set the database, so the load handler fills it here.
        cboDatabase.Text = DuLieuDich.sDatabase_Dich
    End Sub

    Private Sub btnViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewData.Click
        GetDatabaseFromServer()
    End Sub

    Private Sub GetDatabaseFromServer()
        Dim Server As New SQLServer()
        Try
            Server.Connect(cboServer.Text, txtUID.Text, txtPwd.Text)
        Catch ex As Exception
            Try
                ' If connecting fails, starting the server with the same values is tried; if that
                ' also fails, the database list is left unchanged.
                Server.Start(True, cboServer.Text, txtUID.Text, txtPwd.Text)
            Catch ex1 As Exception
                Server = Nothing
                MsgBox("Kiểm tra cấu hình cơ sở dữ liệu", MsgBoxStyle.Critical)
                Exit Sub
            End Try
        End Try

        ' Clear all items in the combobox
        cboDatabase.Items.Clear()
        cboDatabase.Text = ""
        Dim db As Database
        For Each db In Server.Databases
            cboDatabase.Items.Add(db.Name)
        Next
        Server.DisConnect()

        ' The stored name is restored even if this server has no database of that name.
        cboDatabase.Text = DuLieuDich.sDatabase_Dich
    End Sub
End Class
