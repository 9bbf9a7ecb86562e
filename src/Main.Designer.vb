Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.tvPlayLists = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button_Proc = New System.Windows.Forms.Button
        Me.CheckBox_RemDead = New System.Windows.Forms.CheckBox
        Me.CheckBox_Overwrite = New System.Windows.Forms.CheckBox
        Me.ArtistInfo = New System.Windows.Forms.Label
        Me.CheckBox_ShowArt = New System.Windows.Forms.CheckBox
        Me.AlbumInfo = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TitleInfo = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel_Percentage = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel_TrackCountInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.CheckBox_creatplaylist = New System.Windows.Forms.CheckBox
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvPlayLists
        '
        Me.tvPlayLists.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvPlayLists.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tvPlayLists.FullRowSelect = True
        Me.tvPlayLists.HideSelection = False
        Me.tvPlayLists.ImageIndex = 0
        Me.tvPlayLists.ImageList = Me.ImageList1
        Me.tvPlayLists.Location = New System.Drawing.Point(4, 4)
        Me.tvPlayLists.Name = "tvPlayLists"
        Me.tvPlayLists.SelectedImageIndex = 0
        Me.tvPlayLists.ShowLines = False
        Me.tvPlayLists.Size = New System.Drawing.Size(219, 262)
        Me.tvPlayLists.TabIndex = 14
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "folder-yellow.gif")
        Me.ImageList1.Images.SetKeyName(1, "web-page-grey.gif")
        '
        'Button_Proc
        '
        Me.Button_Proc.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.Button_Proc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Proc.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_Proc.Location = New System.Drawing.Point(355, 213)
        Me.Button_Proc.Name = "Button_Proc"
        Me.Button_Proc.Size = New System.Drawing.Size(72, 57)
        Me.Button_Proc.TabIndex = 18
        Me.Button_Proc.Text = "Start"
        Me.Button_Proc.UseVisualStyleBackColor = True
        '
        'CheckBox_RemDead
        '
        Me.CheckBox_RemDead.AutoSize = True
        Me.CheckBox_RemDead.Checked = True
        Me.CheckBox_RemDead.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_RemDead.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_RemDead.Location = New System.Drawing.Point(231, 210)
        Me.CheckBox_RemDead.Name = "CheckBox_RemDead"
        Me.CheckBox_RemDead.Size = New System.Drawing.Size(118, 15)
        Me.CheckBox_RemDead.TabIndex = 19
        Me.CheckBox_RemDead.Text = "Remove dead tracks"
        Me.CheckBox_RemDead.UseVisualStyleBackColor = True
        '
        'CheckBox_Overwrite
        '
        Me.CheckBox_Overwrite.AutoSize = True
        Me.CheckBox_Overwrite.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_Overwrite.Location = New System.Drawing.Point(231, 224)
        Me.CheckBox_Overwrite.Name = "CheckBox_Overwrite"
        Me.CheckBox_Overwrite.Size = New System.Drawing.Size(108, 15)
        Me.CheckBox_Overwrite.TabIndex = 19
        Me.CheckBox_Overwrite.Text = "Overwrite existing"
        Me.CheckBox_Overwrite.UseVisualStyleBackColor = True
        '
        'ArtistInfo
        '
        Me.ArtistInfo.BackColor = System.Drawing.Color.Gainsboro
        Me.ArtistInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ArtistInfo.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArtistInfo.Location = New System.Drawing.Point(51, 32)
        Me.ArtistInfo.Name = "ArtistInfo"
        Me.ArtistInfo.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ArtistInfo.Size = New System.Drawing.Size(366, 18)
        Me.ArtistInfo.TabIndex = 20
        Me.ArtistInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox_ShowArt
        '
        Me.CheckBox_ShowArt.AutoSize = True
        Me.CheckBox_ShowArt.Checked = True
        Me.CheckBox_ShowArt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_ShowArt.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_ShowArt.Location = New System.Drawing.Point(231, 238)
        Me.CheckBox_ShowArt.Name = "CheckBox_ShowArt"
        Me.CheckBox_ShowArt.Size = New System.Drawing.Size(90, 15)
        Me.CheckBox_ShowArt.TabIndex = 19
        Me.CheckBox_ShowArt.Text = "Show Artwork"
        Me.CheckBox_ShowArt.UseVisualStyleBackColor = True
        '
        'AlbumInfo
        '
        Me.AlbumInfo.BackColor = System.Drawing.Color.Gainsboro
        Me.AlbumInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.AlbumInfo.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AlbumInfo.Location = New System.Drawing.Point(51, 14)
        Me.AlbumInfo.Name = "AlbumInfo"
        Me.AlbumInfo.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.AlbumInfo.Size = New System.Drawing.Size(366, 18)
        Me.AlbumInfo.TabIndex = 20
        Me.AlbumInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Album"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TitleInfo)
        Me.GroupBox1.Controls.Add(Me.ArtistInfo)
        Me.GroupBox1.Controls.Add(Me.AlbumInfo)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(2, 272)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(425, 76)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Track Info."
        '
        'TitleInfo
        '
        Me.TitleInfo.BackColor = System.Drawing.Color.Gainsboro
        Me.TitleInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TitleInfo.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TitleInfo.Location = New System.Drawing.Point(51, 50)
        Me.TitleInfo.Name = "TitleInfo"
        Me.TitleInfo.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.TitleInfo.Size = New System.Drawing.Size(366, 18)
        Me.TitleInfo.TabIndex = 20
        Me.TitleInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Title"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Artist"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Desktop
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(229, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 200)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel_Percentage, Me.ToolStripStatusLabel_TrackCountInfo})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 351)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(432, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 23
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripProgressBar1.Maximum = 1000
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(230, 16)
        Me.ToolStripProgressBar1.Step = 1
        '
        'ToolStripStatusLabel_Percentage
        '
        Me.ToolStripStatusLabel_Percentage.AutoSize = False
        Me.ToolStripStatusLabel_Percentage.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel_Percentage.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel_Percentage.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripStatusLabel_Percentage.Name = "ToolStripStatusLabel_Percentage"
        Me.ToolStripStatusLabel_Percentage.Size = New System.Drawing.Size(42, 17)
        Me.ToolStripStatusLabel_Percentage.Text = "- %"
        Me.ToolStripStatusLabel_Percentage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripStatusLabel_TrackCountInfo
        '
        Me.ToolStripStatusLabel_TrackCountInfo.AutoSize = False
        Me.ToolStripStatusLabel_TrackCountInfo.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel_TrackCountInfo.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel_TrackCountInfo.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStripStatusLabel_TrackCountInfo.Name = "ToolStripStatusLabel_TrackCountInfo"
        Me.ToolStripStatusLabel_TrackCountInfo.Size = New System.Drawing.Size(154, 17)
        Me.ToolStripStatusLabel_TrackCountInfo.Text = "- / - tracks"
        Me.ToolStripStatusLabel_TrackCountInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBox_creatplaylist
        '
        Me.CheckBox_creatplaylist.AutoSize = True
        Me.CheckBox_creatplaylist.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_creatplaylist.Location = New System.Drawing.Point(231, 252)
        Me.CheckBox_creatplaylist.Name = "CheckBox_creatplaylist"
        Me.CheckBox_creatplaylist.Size = New System.Drawing.Size(83, 15)
        Me.CheckBox_creatplaylist.TabIndex = 19
        Me.CheckBox_creatplaylist.Text = "Creat playlist"
        Me.CheckBox_creatplaylist.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(432, 373)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.CheckBox_creatplaylist)
        Me.Controls.Add(Me.CheckBox_ShowArt)
        Me.Controls.Add(Me.CheckBox_Overwrite)
        Me.Controls.Add(Me.CheckBox_RemDead)
        Me.Controls.Add(Me.Button_Proc)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.tvPlayLists)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(440, 400)
        Me.MinimumSize = New System.Drawing.Size(440, 400)
        Me.Name = "Main"
        Me.Text = "iArtworx"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvPlayLists As System.Windows.Forms.TreeView
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button_Proc As System.Windows.Forms.Button
    Friend WithEvents CheckBox_RemDead As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Overwrite As System.Windows.Forms.CheckBox
    Friend WithEvents ArtistInfo As System.Windows.Forms.Label
    Friend WithEvents CheckBox_ShowArt As System.Windows.Forms.CheckBox
    Friend WithEvents AlbumInfo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TitleInfo As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel_Percentage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel_TrackCountInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CheckBox_creatplaylist As System.Windows.Forms.CheckBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
