<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OEOutsQuote
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OEOutsQuote))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tamount = New System.Windows.Forms.TextBox
        Me.tqty = New System.Windows.Forms.TextBox
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.cmdShowReport = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.cmdPrnt = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmdExt = New System.Windows.Forms.ToolStripButton
        Me.PanelAcct = New System.Windows.Forms.Panel
        Me.h_projcode = New System.Windows.Forms.Button
        Me.projcode = New System.Windows.Forms.TextBox
        Me.h_pctrcode = New System.Windows.Forms.Button
        Me.pctrcode = New System.Windows.Forms.TextBox
        Me.h_refcode = New System.Windows.Forms.Button
        Me.refcode = New System.Windows.Forms.TextBox
        Me.h_spercode = New System.Windows.Forms.Button
        Me.spercode = New System.Windows.Forms.TextBox
        Me.txtrefcode = New System.Windows.Forms.Label
        Me.txtpctrcode = New System.Windows.Forms.Label
        Me.txtspercode = New System.Windows.Forms.Label
        Me.txtprojcode = New System.Windows.Forms.Label
        Me.h_acctcdfm = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.acctcdfm = New System.Windows.Forms.TextBox
        Me.BranDefault = New System.Windows.Forms.Button
        Me.BranAll = New System.Windows.Forms.Button
        Me.h_brandcdfm = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.brandcdfm = New System.Windows.Forms.TextBox
        Me.BranchList = New System.Windows.Forms.CheckedListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.calcdate = New System.Windows.Forms.DateTimePicker
        Me.h_itemcdfm = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.itemcdfm = New System.Windows.Forms.TextBox
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.MonthNone = New System.Windows.Forms.Button
        Me.MonthAll = New System.Windows.Forms.Button
        Me.MonthList = New System.Windows.Forms.CheckedListBox
        Me.Panel1.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.ToolStrip.SuspendLayout()
        Me.PanelAcct.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.tamount)
        Me.Panel1.Controls.Add(Me.tqty)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 780)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1703, 62)
        Me.Panel1.TabIndex = 307
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(1062, 14)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(138, 20)
        Me.Label6.TabIndex = 297
        Me.Label6.Text = "Total  Amount :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(735, 14)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 20)
        Me.Label3.TabIndex = 296
        Me.Label3.Text = "Total Quantity :"
        '
        'tamount
        '
        Me.tamount.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tamount.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tamount.BackColor = System.Drawing.Color.Lavender
        Me.tamount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tamount.Location = New System.Drawing.Point(1220, 6)
        Me.tamount.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tamount.MaxLength = 0
        Me.tamount.Name = "tamount"
        Me.tamount.ReadOnly = True
        Me.tamount.Size = New System.Drawing.Size(164, 30)
        Me.tamount.TabIndex = 295
        Me.tamount.TabStop = False
        Me.tamount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tqty
        '
        Me.tqty.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tqty.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tqty.BackColor = System.Drawing.Color.Lavender
        Me.tqty.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tqty.Location = New System.Drawing.Point(888, 6)
        Me.tqty.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tqty.MaxLength = 0
        Me.tqty.Name = "tqty"
        Me.tqty.ReadOnly = True
        Me.tqty.Size = New System.Drawing.Size(164, 30)
        Me.tqty.TabIndex = 294
        Me.tqty.TabStop = False
        Me.tqty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MenuStrip
        '
        Me.MenuStrip.BackColor = System.Drawing.Color.Lavender
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(9, 3, 0, 3)
        Me.MenuStrip.Size = New System.Drawing.Size(1703, 35)
        Me.MenuStrip.TabIndex = 309
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToExcelToolStripMenuItem, Me.ToolStripSeparator8, Me.ExitToolStripMenuItem2})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(50, 29)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExportToExcelToolStripMenuItem
        '
        Me.ExportToExcelToolStripMenuItem.Name = "ExportToExcelToolStripMenuItem"
        Me.ExportToExcelToolStripMenuItem.Size = New System.Drawing.Size(200, 30)
        Me.ExportToExcelToolStripMenuItem.Text = "Export to Excel"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(197, 6)
        '
        'ExitToolStripMenuItem2
        '
        Me.ExitToolStripMenuItem2.Name = "ExitToolStripMenuItem2"
        Me.ExitToolStripMenuItem2.Size = New System.Drawing.Size(200, 30)
        Me.ExitToolStripMenuItem2.Text = "E&xit"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(51, 29)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ToolStrip
        '
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdShowReport, Me.ToolStripSeparator10, Me.cmdPrnt, Me.ToolStripSeparator1, Me.cmdExt})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 35)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip.Size = New System.Drawing.Size(1703, 48)
        Me.ToolStrip.TabIndex = 310
        Me.ToolStrip.TabStop = True
        Me.ToolStrip.Text = "ToolStrip"
        '
        'cmdShowReport
        '
        Me.cmdShowReport.Image = CType(resources.GetObject("cmdShowReport.Image"), System.Drawing.Image)
        Me.cmdShowReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdShowReport.Name = "cmdShowReport"
        Me.cmdShowReport.Size = New System.Drawing.Size(60, 45)
        Me.cmdShowReport.Text = "&Show"
        Me.cmdShowReport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 48)
        '
        'cmdPrnt
        '
        Me.cmdPrnt.Image = CType(resources.GetObject("cmdPrnt.Image"), System.Drawing.Image)
        Me.cmdPrnt.ImageTransparentColor = System.Drawing.Color.Black
        Me.cmdPrnt.Name = "cmdPrnt"
        Me.cmdPrnt.Size = New System.Drawing.Size(52, 45)
        Me.cmdPrnt.Tag = "F01-08"
        Me.cmdPrnt.Text = "&Print"
        Me.cmdPrnt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 48)
        '
        'cmdExt
        '
        Me.cmdExt.Image = CType(resources.GetObject("cmdExt.Image"), System.Drawing.Image)
        Me.cmdExt.ImageTransparentColor = System.Drawing.Color.Black
        Me.cmdExt.Name = "cmdExt"
        Me.cmdExt.Size = New System.Drawing.Size(59, 45)
        Me.cmdExt.Tag = "F01-03"
        Me.cmdExt.Text = "&Close"
        Me.cmdExt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'PanelAcct
        '
        Me.PanelAcct.BackColor = System.Drawing.Color.White
        Me.PanelAcct.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelAcct.Controls.Add(Me.Label4)
        Me.PanelAcct.Controls.Add(Me.MonthNone)
        Me.PanelAcct.Controls.Add(Me.MonthAll)
        Me.PanelAcct.Controls.Add(Me.MonthList)
        Me.PanelAcct.Controls.Add(Me.Label2)
        Me.PanelAcct.Controls.Add(Me.h_projcode)
        Me.PanelAcct.Controls.Add(Me.projcode)
        Me.PanelAcct.Controls.Add(Me.h_pctrcode)
        Me.PanelAcct.Controls.Add(Me.pctrcode)
        Me.PanelAcct.Controls.Add(Me.h_refcode)
        Me.PanelAcct.Controls.Add(Me.refcode)
        Me.PanelAcct.Controls.Add(Me.h_spercode)
        Me.PanelAcct.Controls.Add(Me.spercode)
        Me.PanelAcct.Controls.Add(Me.txtrefcode)
        Me.PanelAcct.Controls.Add(Me.txtpctrcode)
        Me.PanelAcct.Controls.Add(Me.txtspercode)
        Me.PanelAcct.Controls.Add(Me.txtprojcode)
        Me.PanelAcct.Controls.Add(Me.h_acctcdfm)
        Me.PanelAcct.Controls.Add(Me.Label11)
        Me.PanelAcct.Controls.Add(Me.acctcdfm)
        Me.PanelAcct.Controls.Add(Me.BranDefault)
        Me.PanelAcct.Controls.Add(Me.BranAll)
        Me.PanelAcct.Controls.Add(Me.h_brandcdfm)
        Me.PanelAcct.Controls.Add(Me.Label10)
        Me.PanelAcct.Controls.Add(Me.brandcdfm)
        Me.PanelAcct.Controls.Add(Me.BranchList)
        Me.PanelAcct.Controls.Add(Me.Label1)
        Me.PanelAcct.Controls.Add(Me.calcdate)
        Me.PanelAcct.Controls.Add(Me.h_itemcdfm)
        Me.PanelAcct.Controls.Add(Me.Label5)
        Me.PanelAcct.Controls.Add(Me.itemcdfm)
        Me.PanelAcct.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAcct.Location = New System.Drawing.Point(0, 83)
        Me.PanelAcct.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelAcct.Name = "PanelAcct"
        Me.PanelAcct.Size = New System.Drawing.Size(1703, 189)
        Me.PanelAcct.TabIndex = 311
        '
        'h_projcode
        '
        Me.h_projcode.BackColor = System.Drawing.Color.DarkGray
        Me.h_projcode.Location = New System.Drawing.Point(674, 142)
        Me.h_projcode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_projcode.Name = "h_projcode"
        Me.h_projcode.Size = New System.Drawing.Size(32, 35)
        Me.h_projcode.TabIndex = 539
        Me.h_projcode.TabStop = False
        Me.h_projcode.Text = ">"
        Me.h_projcode.UseVisualStyleBackColor = False
        '
        'projcode
        '
        Me.projcode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.projcode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.projcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.projcode.Location = New System.Drawing.Point(538, 142)
        Me.projcode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.projcode.MaxLength = 0
        Me.projcode.Name = "projcode"
        Me.projcode.Size = New System.Drawing.Size(138, 30)
        Me.projcode.TabIndex = 538
        '
        'h_pctrcode
        '
        Me.h_pctrcode.BackColor = System.Drawing.Color.DarkGray
        Me.h_pctrcode.Location = New System.Drawing.Point(672, 99)
        Me.h_pctrcode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_pctrcode.Name = "h_pctrcode"
        Me.h_pctrcode.Size = New System.Drawing.Size(32, 35)
        Me.h_pctrcode.TabIndex = 537
        Me.h_pctrcode.TabStop = False
        Me.h_pctrcode.Text = ">"
        Me.h_pctrcode.UseVisualStyleBackColor = False
        '
        'pctrcode
        '
        Me.pctrcode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.pctrcode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.pctrcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pctrcode.Location = New System.Drawing.Point(537, 99)
        Me.pctrcode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pctrcode.MaxLength = 0
        Me.pctrcode.Name = "pctrcode"
        Me.pctrcode.Size = New System.Drawing.Size(138, 30)
        Me.pctrcode.TabIndex = 536
        '
        'h_refcode
        '
        Me.h_refcode.BackColor = System.Drawing.Color.DarkGray
        Me.h_refcode.Location = New System.Drawing.Point(674, 56)
        Me.h_refcode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_refcode.Name = "h_refcode"
        Me.h_refcode.Size = New System.Drawing.Size(32, 35)
        Me.h_refcode.TabIndex = 535
        Me.h_refcode.TabStop = False
        Me.h_refcode.Text = ">"
        Me.h_refcode.UseVisualStyleBackColor = False
        '
        'refcode
        '
        Me.refcode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.refcode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.refcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.refcode.Location = New System.Drawing.Point(538, 56)
        Me.refcode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.refcode.MaxLength = 0
        Me.refcode.Name = "refcode"
        Me.refcode.Size = New System.Drawing.Size(138, 30)
        Me.refcode.TabIndex = 534
        '
        'h_spercode
        '
        Me.h_spercode.BackColor = System.Drawing.Color.DarkGray
        Me.h_spercode.Location = New System.Drawing.Point(674, 15)
        Me.h_spercode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_spercode.Name = "h_spercode"
        Me.h_spercode.Size = New System.Drawing.Size(32, 35)
        Me.h_spercode.TabIndex = 533
        Me.h_spercode.TabStop = False
        Me.h_spercode.Text = ">"
        Me.h_spercode.UseVisualStyleBackColor = False
        '
        'spercode
        '
        Me.spercode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.spercode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.spercode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.spercode.Location = New System.Drawing.Point(538, 15)
        Me.spercode.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.spercode.MaxLength = 0
        Me.spercode.Name = "spercode"
        Me.spercode.Size = New System.Drawing.Size(138, 30)
        Me.spercode.TabIndex = 532
        '
        'txtrefcode
        '
        Me.txtrefcode.AutoSize = True
        Me.txtrefcode.Location = New System.Drawing.Point(444, 64)
        Me.txtrefcode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.txtrefcode.Name = "txtrefcode"
        Me.txtrefcode.Size = New System.Drawing.Size(84, 20)
        Me.txtrefcode.TabIndex = 531
        Me.txtrefcode.Text = "Reference"
        Me.txtrefcode.Visible = False
        '
        'txtpctrcode
        '
        Me.txtpctrcode.AutoSize = True
        Me.txtpctrcode.Location = New System.Drawing.Point(430, 107)
        Me.txtpctrcode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.txtpctrcode.Name = "txtpctrcode"
        Me.txtpctrcode.Size = New System.Drawing.Size(98, 20)
        Me.txtpctrcode.TabIndex = 530
        Me.txtpctrcode.Text = "Profit Centre"
        '
        'txtspercode
        '
        Me.txtspercode.AutoSize = True
        Me.txtspercode.Location = New System.Drawing.Point(423, 22)
        Me.txtspercode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.txtspercode.Name = "txtspercode"
        Me.txtspercode.Size = New System.Drawing.Size(103, 20)
        Me.txtspercode.TabIndex = 529
        Me.txtspercode.Text = "Sales Person"
        '
        'txtprojcode
        '
        Me.txtprojcode.AutoSize = True
        Me.txtprojcode.Location = New System.Drawing.Point(470, 150)
        Me.txtprojcode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.txtprojcode.Name = "txtprojcode"
        Me.txtprojcode.Size = New System.Drawing.Size(58, 20)
        Me.txtprojcode.TabIndex = 528
        Me.txtprojcode.Text = "Project"
        '
        'h_acctcdfm
        '
        Me.h_acctcdfm.BackColor = System.Drawing.Color.DarkGray
        Me.h_acctcdfm.Location = New System.Drawing.Point(339, 143)
        Me.h_acctcdfm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_acctcdfm.Name = "h_acctcdfm"
        Me.h_acctcdfm.Size = New System.Drawing.Size(32, 35)
        Me.h_acctcdfm.TabIndex = 485
        Me.h_acctcdfm.TabStop = False
        Me.h_acctcdfm.Text = ">"
        Me.h_acctcdfm.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(46, 151)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(110, 20)
        Me.Label11.TabIndex = 488
        Me.Label11.Text = "Account Code"
        '
        'acctcdfm
        '
        Me.acctcdfm.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.acctcdfm.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.acctcdfm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.acctcdfm.Location = New System.Drawing.Point(170, 143)
        Me.acctcdfm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.acctcdfm.MaxLength = 0
        Me.acctcdfm.Name = "acctcdfm"
        Me.acctcdfm.Size = New System.Drawing.Size(164, 30)
        Me.acctcdfm.TabIndex = 484
        '
        'BranDefault
        '
        Me.BranDefault.BackColor = System.Drawing.Color.White
        Me.BranDefault.Location = New System.Drawing.Point(1248, 138)
        Me.BranDefault.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BranDefault.Name = "BranDefault"
        Me.BranDefault.Size = New System.Drawing.Size(136, 35)
        Me.BranDefault.TabIndex = 458
        Me.BranDefault.TabStop = False
        Me.BranDefault.Text = "Select Default"
        Me.BranDefault.UseVisualStyleBackColor = False
        '
        'BranAll
        '
        Me.BranAll.BackColor = System.Drawing.Color.White
        Me.BranAll.Location = New System.Drawing.Point(1128, 138)
        Me.BranAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BranAll.Name = "BranAll"
        Me.BranAll.Size = New System.Drawing.Size(117, 35)
        Me.BranAll.TabIndex = 457
        Me.BranAll.TabStop = False
        Me.BranAll.Text = "Select ALL"
        Me.BranAll.UseVisualStyleBackColor = False
        '
        'h_brandcdfm
        '
        Me.h_brandcdfm.BackColor = System.Drawing.Color.DarkGray
        Me.h_brandcdfm.Location = New System.Drawing.Point(339, 100)
        Me.h_brandcdfm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_brandcdfm.Name = "h_brandcdfm"
        Me.h_brandcdfm.Size = New System.Drawing.Size(32, 35)
        Me.h_brandcdfm.TabIndex = 444
        Me.h_brandcdfm.TabStop = False
        Me.h_brandcdfm.Text = ">"
        Me.h_brandcdfm.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(72, 108)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 20)
        Me.Label10.TabIndex = 447
        Me.Label10.Text = "Item Brand"
        '
        'brandcdfm
        '
        Me.brandcdfm.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.brandcdfm.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.brandcdfm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.brandcdfm.Location = New System.Drawing.Point(170, 100)
        Me.brandcdfm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.brandcdfm.MaxLength = 0
        Me.brandcdfm.Name = "brandcdfm"
        Me.brandcdfm.Size = New System.Drawing.Size(164, 30)
        Me.brandcdfm.TabIndex = 443
        '
        'BranchList
        '
        Me.BranchList.FormattingEnabled = True
        Me.BranchList.Location = New System.Drawing.Point(1128, 29)
        Me.BranchList.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BranchList.Name = "BranchList"
        Me.BranchList.ScrollAlwaysVisible = True
        Me.BranchList.Size = New System.Drawing.Size(253, 109)
        Me.BranchList.TabIndex = 404
        Me.BranchList.ThreeDCheckBoxes = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 20)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 20)
        Me.Label1.TabIndex = 196
        Me.Label1.Text = "As On Dated :"
        '
        'calcdate
        '
        Me.calcdate.CustomFormat = "dd/MMM/yyyy"
        Me.calcdate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.calcdate.Location = New System.Drawing.Point(170, 17)
        Me.calcdate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.calcdate.Name = "calcdate"
        Me.calcdate.Size = New System.Drawing.Size(164, 26)
        Me.calcdate.TabIndex = 194
        '
        'h_itemcdfm
        '
        Me.h_itemcdfm.BackColor = System.Drawing.Color.DarkGray
        Me.h_itemcdfm.Location = New System.Drawing.Point(339, 57)
        Me.h_itemcdfm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.h_itemcdfm.Name = "h_itemcdfm"
        Me.h_itemcdfm.Size = New System.Drawing.Size(32, 35)
        Me.h_itemcdfm.TabIndex = 10
        Me.h_itemcdfm.TabStop = False
        Me.h_itemcdfm.Text = ">"
        Me.h_itemcdfm.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(78, 65)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 20)
        Me.Label5.TabIndex = 191
        Me.Label5.Text = "Item Code"
        '
        'itemcdfm
        '
        Me.itemcdfm.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.itemcdfm.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.itemcdfm.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.itemcdfm.Location = New System.Drawing.Point(170, 57)
        Me.itemcdfm.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.itemcdfm.MaxLength = 0
        Me.itemcdfm.Name = "itemcdfm"
        Me.itemcdfm.Size = New System.Drawing.Size(164, 30)
        Me.itemcdfm.TabIndex = 9
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 272)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(1703, 508)
        Me.DataGridView1.TabIndex = 312
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1124, 4)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(138, 20)
        Me.Label2.TabIndex = 540
        Me.Label2.Text = "Branch Selection :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(795, 4)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 20)
        Me.Label4.TabIndex = 544
        Me.Label4.Text = "Month Selection :"
        '
        'MonthNone
        '
        Me.MonthNone.BackColor = System.Drawing.Color.White
        Me.MonthNone.Location = New System.Drawing.Point(919, 138)
        Me.MonthNone.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MonthNone.Name = "MonthNone"
        Me.MonthNone.Size = New System.Drawing.Size(136, 35)
        Me.MonthNone.TabIndex = 543
        Me.MonthNone.TabStop = False
        Me.MonthNone.Text = "Deselect ALL"
        Me.MonthNone.UseVisualStyleBackColor = False
        '
        'MonthAll
        '
        Me.MonthAll.BackColor = System.Drawing.Color.White
        Me.MonthAll.Location = New System.Drawing.Point(799, 138)
        Me.MonthAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MonthAll.Name = "MonthAll"
        Me.MonthAll.Size = New System.Drawing.Size(117, 35)
        Me.MonthAll.TabIndex = 542
        Me.MonthAll.TabStop = False
        Me.MonthAll.Text = "Select ALL"
        Me.MonthAll.UseVisualStyleBackColor = False
        '
        'MonthList
        '
        Me.MonthList.FormattingEnabled = True
        Me.MonthList.Items.AddRange(New Object() {"01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12"})
        Me.MonthList.Location = New System.Drawing.Point(799, 29)
        Me.MonthList.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MonthList.Name = "MonthList"
        Me.MonthList.ScrollAlwaysVisible = True
        Me.MonthList.Size = New System.Drawing.Size(253, 109)
        Me.MonthList.TabIndex = 541
        Me.MonthList.ThreeDCheckBoxes = True
        '
        'OEOutsQuote
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1703, 842)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.PanelAcct)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "OEOutsQuote"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.PanelAcct.ResumeLayout(False)
        Me.PanelAcct.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tamount As System.Windows.Forms.TextBox
    Friend WithEvents tqty As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdShowReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdPrnt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelAcct As System.Windows.Forms.Panel
    Friend WithEvents h_brandcdfm As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents brandcdfm As System.Windows.Forms.TextBox
    Friend WithEvents BranchList As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents calcdate As System.Windows.Forms.DateTimePicker
    Friend WithEvents h_itemcdfm As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents itemcdfm As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents BranDefault As System.Windows.Forms.Button
    Friend WithEvents BranAll As System.Windows.Forms.Button
    Friend WithEvents h_acctcdfm As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents acctcdfm As System.Windows.Forms.TextBox
    Friend WithEvents h_projcode As System.Windows.Forms.Button
    Friend WithEvents projcode As System.Windows.Forms.TextBox
    Friend WithEvents h_pctrcode As System.Windows.Forms.Button
    Friend WithEvents pctrcode As System.Windows.Forms.TextBox
    Friend WithEvents h_refcode As System.Windows.Forms.Button
    Friend WithEvents refcode As System.Windows.Forms.TextBox
    Friend WithEvents h_spercode As System.Windows.Forms.Button
    Friend WithEvents spercode As System.Windows.Forms.TextBox
    Friend WithEvents txtrefcode As System.Windows.Forms.Label
    Friend WithEvents txtpctrcode As System.Windows.Forms.Label
    Friend WithEvents txtspercode As System.Windows.Forms.Label
    Friend WithEvents txtprojcode As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MonthNone As System.Windows.Forms.Button
    Friend WithEvents MonthAll As System.Windows.Forms.Button
    Friend WithEvents MonthList As System.Windows.Forms.CheckedListBox
End Class
