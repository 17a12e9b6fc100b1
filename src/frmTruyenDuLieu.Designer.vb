<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmTruyenDuLieu
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents saveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents openFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnXuatDL As System.Windows.Forms.Button
    Friend WithEvents cboTuyChon As System.Windows.Forms.ComboBox
    <Global.System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTruyenDuLieu))
        Me.saveFile = New System.Windows.Forms.SaveFileDialog()
        Me.openFile = New System.Windows.Forms.OpenFileDialog()
        Me.btnBaoCao = New System.Windows.Forms.Button()
        Me.btnXuatDL = New System.Windows.Forms.Button()
        Me.myPrg = New System.Windows.Forms.ProgressBar()
        Me.dteDenNgay = New System.Windows.Forms.DateTimePicker()
        Me.dteTungay = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnChonDuLieuDich = New System.Windows.Forms.Button()
        Me.myGrid = New System.Windows.Forms.DataGrid()
        Me.tblStyleBang = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn5 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridBoolColumn1 = New System.Windows.Forms.DataGridBoolColumn()
        Me.chkChonHet = New System.Windows.Forms.CheckBox()
        Me.btnThoat = New System.Windows.Forms.Button()
        Me.chkBaoGomDuLieuDauKy = New System.Windows.Forms.CheckBox()
        Me.gridLuaChonLoaiChungTu = New System.Windows.Forms.DataGrid()
        Me.tblStyleLoaiChungTu = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTextBoxColumn3 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn4 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridBoolColumn2 = New System.Windows.Forms.DataGridBoolColumn()
        Me.chkChonHetLoaiChungTu = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtDatabase_Dich = New System.Windows.Forms.TextBox()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtServer_Dich = New System.Windows.Forms.TextBox()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMayChu = New System.Windows.Forms.Label()
        Me.chkBoQuaBangDuLieuDaCo = New System.Windows.Forms.CheckBox()
        Me.cboTuyChon = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.myGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridLuaChonLoaiChungTu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBaoCao
        '
        Me.btnBaoCao.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnBaoCao.BackColor = System.Drawing.Color.FloralWhite
        Me.btnBaoCao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBaoCao.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBaoCao.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnBaoCao.Image = CType(resources.GetObject("btnBaoCao.Image"), System.Drawing.Image)
        Me.btnBaoCao.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBaoCao.Location = New System.Drawing.Point(320, 480)
        Me.btnBaoCao.Name = "btnBaoCao"
        Me.btnBaoCao.Size = New System.Drawing.Size(72, 24)
        Me.btnBaoCao.TabIndex = 6
        Me.btnBaoCao.Text = "&Báo cáo"
        Me.btnBaoCao.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnXuatDL
        '
        Me.btnXuatDL.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnXuatDL.BackColor = System.Drawing.Color.FloralWhite
        Me.btnXuatDL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnXuatDL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXuatDL.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnXuatDL.Image = CType(resources.GetObject("btnXuatDL.Image"), System.Drawing.Image)
        Me.btnXuatDL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnXuatDL.Location = New System.Drawing.Point(248, 480)
        Me.btnXuatDL.Name = "btnXuatDL"
        Me.btnXuatDL.Size = New System.Drawing.Size(72, 24)
        Me.btnXuatDL.TabIndex = 5
        Me.btnXuatDL.Text = "Thực &hiện"
        Me.btnXuatDL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'myPrg
        '
        Me.myPrg.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.myPrg.Location = New System.Drawing.Point(0, 509)
        Me.myPrg.Name = "myPrg"
        Me.myPrg.Size = New System.Drawing.Size(672, 8)
        Me.myPrg.Step = 1
        Me.myPrg.TabIndex = 50
        '
        'dteDenNgay
        '
        Me.dteDenNgay.Checked = False
        Me.dteDenNgay.CustomFormat = "dd/MM/yyy"
        Me.dteDenNgay.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dteDenNgay.Location = New System.Drawing.Point(272, 24)
        Me.dteDenNgay.Name = "dteDenNgay"
        Me.dteDenNgay.Size = New System.Drawing.Size(88, 20)
        Me.dteDenNgay.TabIndex = 2
        '
        'dteTungay
        '
        Me.dteTungay.Checked = False
        Me.dteTungay.CustomFormat = "dd/MM/yyy"
        Me.dteTungay.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dteTungay.Location = New System.Drawing.Point(128, 24)
        Me.dteTungay.Name = "dteTungay"
        Me.dteTungay.Size = New System.Drawing.Size(88, 20)
        Me.dteTungay.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Truyền dữ liệu từ ngày:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(216, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "Đến ngày:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnChonDuLieuDich
        '
        Me.btnChonDuLieuDich.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChonDuLieuDich.BackColor = System.Drawing.Color.FloralWhite
        Me.btnChonDuLieuDich.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnChonDuLieuDich.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChonDuLieuDich.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnChonDuLieuDich.Image = CType(resources.GetObject("btnChonDuLieuDich.Image"), System.Drawing.Image)
        Me.btnChonDuLieuDich.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnChonDuLieuDich.Location = New System.Drawing.Point(536, 8)
        Me.btnChonDuLieuDich.Name = "btnChonDuLieuDich"
        Me.btnChonDuLieuDich.Size = New System.Drawing.Size(128, 48)
        Me.btnChonDuLieuDich.TabIndex = 8
        Me.btnChonDuLieuDich.Text = "Thiết lập dữ liệu đích"
        Me.btnChonDuLieuDich.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'myGrid
        '
        Me.myGrid.AlternatingBackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.myGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.myGrid.BackgroundColor = System.Drawing.Color.White
        Me.myGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.myGrid.CaptionBackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.myGrid.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.myGrid.CaptionForeColor = System.Drawing.Color.Red
        Me.myGrid.CaptionText = "Danh mục bảng"
        Me.myGrid.DataMember = ""
        Me.myGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.myGrid.Location = New System.Drawing.Point(0, 64)
        Me.myGrid.Name = "myGrid"
        Me.myGrid.RowHeadersVisible = False
        Me.myGrid.RowHeaderWidth = 10
        Me.myGrid.Size = New System.Drawing.Size(352, 344)
        Me.myGrid.TabIndex = 58
        Me.myGrid.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.tblStyleBang})
        '
        'tblStyleBang
        '
        Me.tblStyleBang.DataGrid = Me.myGrid
        Me.tblStyleBang.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn2, Me.DataGridTextBoxColumn5, Me.DataGridTextBoxColumn1, Me.DataGridBoolColumn1})
        Me.tblStyleBang.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.tblStyleBang.MappingName = ""
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.HeaderText = "SLFK"
        Me.DataGridTextBoxColumn2.MappingName = "SoLuongFK"
        Me.DataGridTextBoxColumn2.NullText = ""
        Me.DataGridTextBoxColumn2.ReadOnly = True
        Me.DataGridTextBoxColumn2.Width = 20
        '
        'DataGridTextBoxColumn5
        '
        Me.DataGridTextBoxColumn5.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.DataGridTextBoxColumn5.Format = ""
        Me.DataGridTextBoxColumn5.FormatInfo = Nothing
        Me.DataGridTextBoxColumn5.HeaderText = "STT"
        Me.DataGridTextBoxColumn5.MappingName = "STT"
        Me.DataGridTextBoxColumn5.NullText = ""
        Me.DataGridTextBoxColumn5.Width = 30
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.HeaderText = "Bảng"
        Me.DataGridTextBoxColumn1.MappingName = "table_name"
        Me.DataGridTextBoxColumn1.NullText = ""
        Me.DataGridTextBoxColumn1.ReadOnly = True
        Me.DataGridTextBoxColumn1.Width = 180
        '
        'DataGridBoolColumn1
        '
        Me.DataGridBoolColumn1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn1.FalseValue = CType(False, Object)
        Me.DataGridBoolColumn1.HeaderText = "Chọn kết chuyển"
        Me.DataGridBoolColumn1.MappingName = "ChonKetChuyen"
        Me.DataGridBoolColumn1.NullText = ""
        Me.DataGridBoolColumn1.NullValue = CType("False", Object)
        Me.DataGridBoolColumn1.TrueValue = CType(True, Object)
        Me.DataGridBoolColumn1.Width = 75
        '
        'chkChonHet
        '
        Me.chkChonHet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkChonHet.Checked = True
        Me.chkChonHet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkChonHet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChonHet.ForeColor = System.Drawing.Color.Red
        Me.chkChonHet.Location = New System.Drawing.Point(256, 64)
        Me.chkChonHet.Name = "chkChonHet"
        Me.chkChonHet.Size = New System.Drawing.Size(96, 24)
        Me.chkChonHet.TabIndex = 59
        Me.chkChonHet.Text = "Chọn hết"
        '
        'btnThoat
        '
        Me.btnThoat.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnThoat.BackColor = System.Drawing.Color.FloralWhite
        Me.btnThoat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnThoat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnThoat.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.btnThoat.Image = CType(resources.GetObject("btnThoat.Image"), System.Drawing.Image)
        Me.btnThoat.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnThoat.Location = New System.Drawing.Point(392, 480)
        Me.btnThoat.Name = "btnThoat"
        Me.btnThoat.Size = New System.Drawing.Size(72, 24)
        Me.btnThoat.TabIndex = 7
        Me.btnThoat.Text = "&Thoát"
        '
        'chkBaoGomDuLieuDauKy
        '
        Me.chkBaoGomDuLieuDauKy.Checked = True
        Me.chkBaoGomDuLieuDauKy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBaoGomDuLieuDauKy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBaoGomDuLieuDauKy.ForeColor = System.Drawing.Color.Black
        Me.chkBaoGomDuLieuDauKy.Location = New System.Drawing.Point(128, 48)
        Me.chkBaoGomDuLieuDauKy.Name = "chkBaoGomDuLieuDauKy"
        Me.chkBaoGomDuLieuDauKy.Size = New System.Drawing.Size(112, 16)
        Me.chkBaoGomDuLieuDauKy.TabIndex = 4
        Me.chkBaoGomDuLieuDauKy.Text = "Cả dữ liệu đầu kỳ"
        '
        'gridLuaChonLoaiChungTu
        '
        Me.gridLuaChonLoaiChungTu.AlternatingBackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.gridLuaChonLoaiChungTu.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridLuaChonLoaiChungTu.BackgroundColor = System.Drawing.Color.White
        Me.gridLuaChonLoaiChungTu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.gridLuaChonLoaiChungTu.CaptionBackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.gridLuaChonLoaiChungTu.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gridLuaChonLoaiChungTu.CaptionForeColor = System.Drawing.Color.Red
        Me.gridLuaChonLoaiChungTu.CaptionText = "Lựa chọn loại chứng từ"
        Me.gridLuaChonLoaiChungTu.DataMember = ""
        Me.gridLuaChonLoaiChungTu.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridLuaChonLoaiChungTu.Location = New System.Drawing.Point(360, 64)
        Me.gridLuaChonLoaiChungTu.Name = "gridLuaChonLoaiChungTu"
        Me.gridLuaChonLoaiChungTu.RowHeadersVisible = False
        Me.gridLuaChonLoaiChungTu.RowHeaderWidth = 10
        Me.gridLuaChonLoaiChungTu.Size = New System.Drawing.Size(312, 344)
        Me.gridLuaChonLoaiChungTu.TabIndex = 61
        Me.gridLuaChonLoaiChungTu.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.tblStyleLoaiChungTu})
        '
        'tblStyleLoaiChungTu
        '
        Me.tblStyleLoaiChungTu.DataGrid = Me.gridLuaChonLoaiChungTu
        Me.tblStyleLoaiChungTu.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn3, Me.DataGridTextBoxColumn4, Me.DataGridBoolColumn2})
        Me.tblStyleLoaiChungTu.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.tblStyleLoaiChungTu.MappingName = ""
        '
        'DataGridTextBoxColumn3
        '
        Me.DataGridTextBoxColumn3.Format = ""
        Me.DataGridTextBoxColumn3.FormatInfo = Nothing
        Me.DataGridTextBoxColumn3.HeaderText = "Mã"
        Me.DataGridTextBoxColumn3.MappingName = "ChungTuID"
        Me.DataGridTextBoxColumn3.NullText = ""
        Me.DataGridTextBoxColumn3.ReadOnly = True
        Me.DataGridTextBoxColumn3.Width = 75
        '
        'DataGridTextBoxColumn4
        '
        Me.DataGridTextBoxColumn4.Format = ""
        Me.DataGridTextBoxColumn4.FormatInfo = Nothing
        Me.DataGridTextBoxColumn4.HeaderText = "Chứng từ"
        Me.DataGridTextBoxColumn4.MappingName = "NoiDung"
        Me.DataGridTextBoxColumn4.NullText = ""
        Me.DataGridTextBoxColumn4.ReadOnly = True
        Me.DataGridTextBoxColumn4.Width = 150
        '
        'DataGridBoolColumn2
        '
        Me.DataGridBoolColumn2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.DataGridBoolColumn2.FalseValue = CType(False, Object)
        Me.DataGridBoolColumn2.HeaderText = "Chọn"
        Me.DataGridBoolColumn2.MappingName = "Chon"
        Me.DataGridBoolColumn2.NullText = ""
        Me.DataGridBoolColumn2.NullValue = resources.GetObject("DataGridBoolColumn2.NullValue")
        Me.DataGridBoolColumn2.TrueValue = CType(True, Object)
        Me.DataGridBoolColumn2.Width = 50
        '
        'chkChonHetLoaiChungTu
        '
        Me.chkChonHetLoaiChungTu.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkChonHetLoaiChungTu.Checked = True
        Me.chkChonHetLoaiChungTu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkChonHetLoaiChungTu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkChonHetLoaiChungTu.ForeColor = System.Drawing.Color.Red
        Me.chkChonHetLoaiChungTu.Location = New System.Drawing.Point(576, 64)
        Me.chkChonHetLoaiChungTu.Name = "chkChonHetLoaiChungTu"
        Me.chkChonHetLoaiChungTu.Size = New System.Drawing.Size(96, 24)
        Me.chkChonHetLoaiChungTu.TabIndex = 62
        Me.chkChonHetLoaiChungTu.Text = "Chọn hết"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtDatabase_Dich)
        Me.GroupBox1.Controls.Add(Me.txtDatabase)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtServer_Dich)
        Me.GroupBox1.Controls.Add(Me.txtServer)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblMayChu)
        Me.GroupBox1.Controls.Add(Me.btnChonDuLieuDich)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(672, 64)
        Me.GroupBox1.TabIndex = 63
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dữ liệu"
        '
        'txtDatabase_Dich
        '
        Me.txtDatabase_Dich.Location = New System.Drawing.Point(368, 40)
        Me.txtDatabase_Dich.Name = "txtDatabase_Dich"
        Me.txtDatabase_Dich.Size = New System.Drawing.Size(160, 20)
        Me.txtDatabase_Dich.TabIndex = 65
        Me.txtDatabase_Dich.Text = ""
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(368, 16)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(160, 20)
        Me.txtDatabase.TabIndex = 64
        Me.txtDatabase.Text = ""
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(312, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Database:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Dữ liệu đích:   Server"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtServer_Dich
        '
        Me.txtServer_Dich.Location = New System.Drawing.Point(144, 40)
        Me.txtServer_Dich.Name = "txtServer_Dich"
        Me.txtServer_Dich.Size = New System.Drawing.Size(160, 20)
        Me.txtServer_Dich.TabIndex = 61
        Me.txtServer_Dich.Text = ""
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(144, 16)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(160, 20)
        Me.txtServer.TabIndex = 60
        Me.txtServer.Text = ""
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(312, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Database:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMayChu
        '
        Me.lblMayChu.BackColor = System.Drawing.Color.Transparent
        Me.lblMayChu.Location = New System.Drawing.Point(8, 16)
        Me.lblMayChu.Name = "lblMayChu"
        Me.lblMayChu.Size = New System.Drawing.Size(136, 16)
        Me.lblMayChu.TabIndex = 56
        Me.lblMayChu.Text = "Dữ liệu nguồn:   Server"
        Me.lblMayChu.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkBoQuaBangDuLieuDaCo
        '
        Me.chkBoQuaBangDuLieuDaCo.Checked = True
        Me.chkBoQuaBangDuLieuDaCo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBoQuaBangDuLieuDaCo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBoQuaBangDuLieuDaCo.ForeColor = System.Drawing.Color.Black
        Me.chkBoQuaBangDuLieuDaCo.Location = New System.Drawing.Point(240, 48)
        Me.chkBoQuaBangDuLieuDaCo.Name = "chkBoQuaBangDuLieuDaCo"
        Me.chkBoQuaBangDuLieuDaCo.Size = New System.Drawing.Size(184, 16)
        Me.chkBoQuaBangDuLieuDaCo.TabIndex = 66
        Me.chkBoQuaBangDuLieuDaCo.Text = "Tiếp tục truyền khi phát sinh lỗi"
        '
        'cboTuyChon
        '
        Me.cboTuyChon.Items.AddRange(New Object() {"Tất cả", "Chỉ thuế", "Chỉ Nội bộ"})
        Me.cboTuyChon.Location = New System.Drawing.Point(480, 24)
        Me.cboTuyChon.Name = "cboTuyChon"
        Me.cboTuyChon.Size = New System.Drawing.Size(88, 21)
        Me.cboTuyChon.TabIndex = 67
        Me.cboTuyChon.Text = "Tất cả"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.dteTungay)
        Me.GroupBox2.Controls.Add(Me.dteDenNgay)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.chkBoQuaBangDuLieuDaCo)
        Me.GroupBox2.Controls.Add(Me.chkBaoGomDuLieuDauKy)
        Me.GroupBox2.Controls.Add(Me.cboTuyChon)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 408)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(672, 72)
        Me.GroupBox2.TabIndex = 68
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tùy chọn"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(360, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 68
        Me.Label5.Text = "Chọn dữ liệu truyền:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmTruyenDuLieu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(672, 517)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkChonHetLoaiChungTu)
        Me.Controls.Add(Me.gridLuaChonLoaiChungTu)
        Me.Controls.Add(Me.btnThoat)
        Me.Controls.Add(Me.chkChonHet)
        Me.Controls.Add(Me.myGrid)
        Me.Controls.Add(Me.myPrg)
        Me.Controls.Add(Me.btnBaoCao)
        Me.Controls.Add(Me.btnXuatDL)
        Me.Name = "frmTruyenDuLieu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Truyền dữ liệu"
        CType(Me.myGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridLuaChonLoaiChungTu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#Region "Khai bao"
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents myPrg As System.Windows.Forms.ProgressBar
    Friend WithEvents btnChonDuLieuDich As System.Windows.Forms.Button
    Friend WithEvents tblStyleBang As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents myGrid As System.Windows.Forms.DataGrid
    Friend WithEvents chkChonHet As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents dteDenNgay As System.Windows.Forms.DateTimePicker
    Friend WithEvents dteTungay As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridTextBoxColumn3 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents chkBaoGomDuLieuDauKy As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents btnBaoCao As System.Windows.Forms.Button
    Friend WithEvents DataGridBoolColumn1 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents txtDatabase_Dich As System.Windows.Forms.TextBox
    Friend WithEvents gridLuaChonLoaiChungTu As System.Windows.Forms.DataGrid
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnThoat As System.Windows.Forms.Button
    Friend WithEvents chkChonHetLoaiChungTu As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridTextBoxColumn4 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents tblStyleLoaiChungTu As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents lblMayChu As System.Windows.Forms.Label
    Friend WithEvents DataGridBoolColumn2 As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtServer_Dich As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkBoQuaBangDuLieuDaCo As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridTextBoxColumn5 As System.Windows.Forms.DataGridTextBoxColumn
#End Region

End Class
