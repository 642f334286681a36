<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTIFFDPIConvertor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTIFFDPIConvertor))
        Me.btnConvertDPI = New System.Windows.Forms.Button()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnRemove = New System.Windows.Forms.Button()
        Me.LstFiles = New System.Windows.Forms.ListBox()
        Me.BtnFolderMerge = New System.Windows.Forms.Button()
        Me.BtnFileSelect = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.lbl_NoOfFiles = New System.Windows.Forms.Label()
        Me.lblElapsed = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkResize = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtDPI = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnConvertDPI
        '
        Me.btnConvertDPI.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConvertDPI.Location = New System.Drawing.Point(767, 460)
        Me.btnConvertDPI.Name = "btnConvertDPI"
        Me.btnConvertDPI.Size = New System.Drawing.Size(126, 23)
        Me.btnConvertDPI.TabIndex = 0
        Me.btnConvertDPI.Text = "Convert Image(s)"
        Me.btnConvertDPI.UseVisualStyleBackColor = True
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Location = New System.Drawing.Point(87, 460)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(85, 23)
        Me.btnRemoveAll.TabIndex = 4
        Me.btnRemoveAll.Text = "Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(195, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "No. of Files Found:"
        '
        'BtnRemove
        '
        Me.BtnRemove.Location = New System.Drawing.Point(6, 460)
        Me.BtnRemove.Name = "BtnRemove"
        Me.BtnRemove.Size = New System.Drawing.Size(75, 23)
        Me.BtnRemove.TabIndex = 3
        Me.BtnRemove.Text = "Remove"
        Me.BtnRemove.UseVisualStyleBackColor = True
        '
        'LstFiles
        '
        Me.LstFiles.FormattingEnabled = True
        Me.LstFiles.HorizontalScrollbar = True
        Me.LstFiles.Location = New System.Drawing.Point(7, 46)
        Me.LstFiles.Name = "LstFiles"
        Me.LstFiles.ScrollAlwaysVisible = True
        Me.LstFiles.Size = New System.Drawing.Size(885, 407)
        Me.LstFiles.TabIndex = 2
        '
        'BtnFolderMerge
        '
        Me.BtnFolderMerge.Location = New System.Drawing.Point(101, 12)
        Me.BtnFolderMerge.Name = "BtnFolderMerge"
        Me.BtnFolderMerge.Size = New System.Drawing.Size(88, 23)
        Me.BtnFolderMerge.TabIndex = 1
        Me.BtnFolderMerge.Text = "Select folder"
        Me.BtnFolderMerge.UseVisualStyleBackColor = True
        '
        'BtnFileSelect
        '
        Me.BtnFileSelect.Location = New System.Drawing.Point(7, 12)
        Me.BtnFileSelect.Name = "BtnFileSelect"
        Me.BtnFileSelect.Size = New System.Drawing.Size(88, 23)
        Me.BtnFileSelect.TabIndex = 0
        Me.BtnFileSelect.Text = "Select files"
        Me.BtnFileSelect.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lbl_NoOfFiles
        '
        Me.lbl_NoOfFiles.AutoSize = True
        Me.lbl_NoOfFiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoOfFiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbl_NoOfFiles.Location = New System.Drawing.Point(316, 17)
        Me.lbl_NoOfFiles.Name = "lbl_NoOfFiles"
        Me.lbl_NoOfFiles.Size = New System.Drawing.Size(14, 13)
        Me.lbl_NoOfFiles.TabIndex = 18
        Me.lbl_NoOfFiles.Text = "0"
        '
        'lblElapsed
        '
        Me.lblElapsed.Location = New System.Drawing.Point(808, 14)
        Me.lblElapsed.Name = "lblElapsed"
        Me.lblElapsed.ReadOnly = True
        Me.lblElapsed.Size = New System.Drawing.Size(79, 20)
        Me.lblElapsed.TabIndex = 20
        Me.lblElapsed.Text = "0"
        Me.lblElapsed.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lblElapsed.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(703, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Time Elapsed (Sec)"
        Me.Label3.Visible = False
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblMessage.Location = New System.Drawing.Point(9, 489)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(10, 13)
        Me.lblMessage.TabIndex = 22
        Me.lblMessage.Text = ":"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 505)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(885, 23)
        Me.ProgressBar1.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(601, 463)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Change DPI to"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(178, 461)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(88, 22)
        Me.PictureBox1.TabIndex = 24
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(908, 154)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(302, 348)
        Me.PictureBox2.TabIndex = 26
        Me.PictureBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(4, 538)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(577, 16)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "*. System will overwrite existing file, please backup before run conversion proces" & _
            "s."
        '
        'chkResize
        '
        Me.chkResize.AutoSize = True
        Me.chkResize.Checked = True
        Me.chkResize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResize.Location = New System.Drawing.Point(345, 462)
        Me.chkResize.Name = "chkResize"
        Me.chkResize.Size = New System.Drawing.Size(211, 17)
        Me.chkResize.TabIndex = 5
        Me.chkResize.Text = "Resize image with maintain aspect ratio"
        Me.chkResize.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 569)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(902, 22)
        Me.StatusStrip1.TabIndex = 29
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(71, 17)
        Me.ToolStripStatusLabel1.Text = "Version 1.0.0"
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(908, 46)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(236, 90)
        Me.Panel2.TabIndex = 30
        '
        'txtDPI
        '
        Me.txtDPI.FormattingEnabled = True
        Me.txtDPI.Items.AddRange(New Object() {"96", "200", "240", "300", "480", "600"})
        Me.txtDPI.Location = New System.Drawing.Point(686, 461)
        Me.txtDPI.Name = "txtDPI"
        Me.txtDPI.Size = New System.Drawing.Size(75, 21)
        Me.txtDPI.TabIndex = 6
        Me.txtDPI.Text = "600"
        '
        'frmTIFFDPIConvertor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(902, 591)
        Me.Controls.Add(Me.txtDPI)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.chkResize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblElapsed)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbl_NoOfFiles)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnRemove)
        Me.Controls.Add(Me.LstFiles)
        Me.Controls.Add(Me.BtnFolderMerge)
        Me.Controls.Add(Me.BtnFileSelect)
        Me.Controls.Add(Me.btnConvertDPI)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTIFFDPIConvertor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TIF Image Bitmap Converter"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnConvertDPI As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnRemove As System.Windows.Forms.Button
    Friend WithEvents LstFiles As System.Windows.Forms.ListBox
    Friend WithEvents BtnFolderMerge As System.Windows.Forms.Button
    Friend WithEvents BtnFileSelect As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lbl_NoOfFiles As System.Windows.Forms.Label
    Friend WithEvents lblElapsed As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkResize As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtDPI As System.Windows.Forms.ComboBox

End Class
