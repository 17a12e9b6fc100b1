<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigDuLieuDich
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblPwd As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtPwd As System.Windows.Forms.TextBox
    Friend WithEvents txtUID As System.Windows.Forms.TextBox
    Friend WithEvents lblMayChu As System.Windows.Forms.Label
    Friend WithEvents btnChapNhan As System.Windows.Forms.Button
    Friend WithEvents myFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnThoat As System.Windows.Forms.Button
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnViewData As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConfigDuLieuDich))
        Me.btnChapNhan = New System.Windows.Forms.Button
        Me.lblPwd = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.txtPwd = New System.Windows.Forms.TextBox
        Me.txtUID = New System.Windows.Forms.TextBox
        Me.lblMayChu = New System.Windows.Forms.Label
        Me.myFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.btnThoat = New System.Windows.Forms.Button
        Me.cboServer = New System.Windows.Forms.ComboBox
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnViewData = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnChapNhan
        '
        Me.btnChapNhan.BackColor = System.Drawing.Color.FloralWhite
        Me.btnChapNhan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnChapNhan.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnChapNhan.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnChapNhan.Image = CType(resources.GetObject("btnChapNhan.Image"), System.Drawing.Image)
        Me.btnChapNhan.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChapNhan.Location = New System.Drawing.Point(72, 112)
        Me.btnChapNhan.Name = "btnChapNhan"
        Me.btnChapNhan.Size = New System.Drawing.Size(72, 23)
        Me.btnChapNhan.TabIndex = 5
        Me.btnChapNhan.Text = "&OK"
        '
        'lblPwd
        '
        Me.lblPwd.BackColor = System.Drawing.Color.Transparent
        Me.lblPwd.Location = New System.Drawing.Point(8, 56)
        Me.lblPwd.Name = "lblPwd"
        Me.lblPwd.Size = New System.Drawing.Size(56, 16)
        Me.lblPwd.TabIndex = 49
        Me.lblPwd.Text = "Pwd:"
        Me.lblPwd.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUser
        '
        Me.lblUser.BackColor = System.Drawing.Color.Transparent
        Me.lblUser.Location = New System.Drawing.Point(8, 32)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(56, 17)
        Me.lblUser.TabIndex = 48
        Me.lblUser.Text = "User:"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPwd
        '
        Me.txtPwd.Location = New System.Drawing.Point(64, 56)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(160, 20)
        Me.txtPwd.TabIndex = 2
        Me.txtPwd.Text = ""
        '
        'txtUID
        '
        Me.txtUID.Location = New System.Drawing.Point(64, 32)
        Me.txtUID.Name = "txtUID"
        Me.txtUID.Size = New System.Drawing.Size(160, 20)
        Me.txtUID.TabIndex = 1
        Me.txtUID.Text = ""
        '
        'lblMayChu
        '
        Me.lblMayChu.BackColor = System.Drawing.Color.Transparent
        Me.lblMayChu.Location = New System.Drawing.Point(8, 8)
        Me.lblMayChu.Name = "lblMayChu"
        Me.lblMayChu.Size = New System.Drawing.Size(56, 16)
        Me.lblMayChu.TabIndex = 47
        Me.lblMayChu.Text = "Server:"
        Me.lblMayChu.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnThoat
        '
        Me.btnThoat.BackColor = System.Drawing.Color.FloralWhite
        Me.btnThoat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnThoat.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnThoat.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnThoat.Image = CType(resources.GetObject("btnThoat.Image"), System.Drawing.Image)
        Me.btnThoat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnThoat.Location = New System.Drawing.Point(144, 112)
        Me.btnThoat.Name = "btnThoat"
        Me.btnThoat.Size = New System.Drawing.Size(72, 23)
        Me.btnThoat.TabIndex = 6
        Me.btnThoat.Text = "&Exit"
        '
        'cboServer
        '
        Me.cboServer.Location = New System.Drawing.Point(64, 8)
        Me.cboServer.Name = "cboServer"
        Me.cboServer.Size = New System.Drawing.Size(160, 21)
        Me.cboServer.TabIndex = 0
        '
        'cboDatabase
        '
        Me.cboDatabase.Location = New System.Drawing.Point(64, 80)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(160, 21)
        Me.cboDatabase.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Database:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnViewData
        '
        Me.btnViewData.BackColor = System.Drawing.Color.FloralWhite
        Me.btnViewData.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnViewData.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnViewData.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnViewData.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnViewData.Location = New System.Drawing.Point(224, 56)
        Me.btnViewData.Name = "btnViewData"
        Me.btnViewData.Size = New System.Drawing.Size(64, 24)
        Me.btnViewData.TabIndex = 3
        Me.btnViewData.Text = "View data"
        Me.btnViewData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmConfigDuLieuDich
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 143)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnViewData)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.txtUID)
        Me.Controls.Add(Me.txtPwd)
        Me.Controls.Add(Me.btnChapNhan)
        Me.Controls.Add(Me.btnThoat)
        Me.Controls.Add(Me.lblMayChu)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblPwd)
        Me.Controls.Add(Me.cboServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmConfigDuLieuDich"
        Me.Text = "Config database"
        Me.ResumeLayout(False)

    End Sub

End Class
