<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseServer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChooseServer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ServerNameMTB = New System.Windows.Forms.MaskedTextBox
        Me.ServerNamesLV = New System.Windows.Forms.ListView
        Me.CMSView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RefreshTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewTSMI = New System.Windows.Forms.ToolStripMenuItem
        Me.LargeIconToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SmallIconToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImLLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.ImLSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnRefresh = New System.Windows.Forms.Button
        Me.bwRefresh = New System.ComponentModel.BackgroundWorker
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.CMSView.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(76, 281)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Selected Server:"
        '
        'ServerNameMTB
        '
        Me.ServerNameMTB.Location = New System.Drawing.Point(11, 24)
        Me.ServerNameMTB.Margin = New System.Windows.Forms.Padding(2)
        Me.ServerNameMTB.Name = "ServerNameMTB"
        Me.ServerNameMTB.Size = New System.Drawing.Size(213, 21)
        Me.ServerNameMTB.TabIndex = 3
        '
        'ServerNamesLV
        '
        Me.ServerNamesLV.ContextMenuStrip = Me.CMSView
        Me.ServerNamesLV.LargeImageList = Me.ImLLarge
        Me.ServerNamesLV.Location = New System.Drawing.Point(12, 49)
        Me.ServerNamesLV.Margin = New System.Windows.Forms.Padding(2)
        Me.ServerNamesLV.MultiSelect = False
        Me.ServerNamesLV.Name = "ServerNamesLV"
        Me.ServerNamesLV.Size = New System.Drawing.Size(213, 223)
        Me.ServerNamesLV.SmallImageList = Me.ImLSmall
        Me.ServerNamesLV.TabIndex = 4
        Me.ServerNamesLV.UseCompatibleStateImageBehavior = False
        '
        'CMSView
        '
        Me.CMSView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshTSMI, Me.ViewTSMI})
        Me.CMSView.Name = "CMSView"
        Me.CMSView.Size = New System.Drawing.Size(113, 48)
        '
        'RefreshTSMI
        '
        Me.RefreshTSMI.Name = "RefreshTSMI"
        Me.RefreshTSMI.Size = New System.Drawing.Size(112, 22)
        Me.RefreshTSMI.Text = "&Refresh"
        '
        'ViewTSMI
        '
        Me.ViewTSMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LargeIconToolStripMenuItem, Me.SmallIconToolStripMenuItem, Me.TileToolStripMenuItem, Me.ListToolStripMenuItem})
        Me.ViewTSMI.Name = "ViewTSMI"
        Me.ViewTSMI.Size = New System.Drawing.Size(112, 22)
        Me.ViewTSMI.Text = "&View"
        '
        'LargeIconToolStripMenuItem
        '
        Me.LargeIconToolStripMenuItem.Name = "LargeIconToolStripMenuItem"
        Me.LargeIconToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.LargeIconToolStripMenuItem.Text = "&Large Icon"
        '
        'SmallIconToolStripMenuItem
        '
        Me.SmallIconToolStripMenuItem.Name = "SmallIconToolStripMenuItem"
        Me.SmallIconToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.SmallIconToolStripMenuItem.Text = "&Small Icon"
        '
        'TileToolStripMenuItem
        '
        Me.TileToolStripMenuItem.Name = "TileToolStripMenuItem"
        Me.TileToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.TileToolStripMenuItem.Text = "&Tile"
        '
        'ListToolStripMenuItem
        '
        Me.ListToolStripMenuItem.Name = "ListToolStripMenuItem"
        Me.ListToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.ListToolStripMenuItem.Text = "&List"
        '
        'ImLLarge
        '
        Me.ImLLarge.ImageStream = CType(resources.GetObject("ImLLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImLLarge.TransparentColor = System.Drawing.Color.Transparent
        Me.ImLLarge.Images.SetKeyName(0, "SNAPIN.ICO")
        Me.ImLLarge.Images.SetKeyName(1, "ICS client.ico")
        Me.ImLLarge.Images.SetKeyName(2, "warning.ico")
        '
        'ImLSmall
        '
        Me.ImLSmall.ImageStream = CType(resources.GetObject("ImLSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImLSmall.TransparentColor = System.Drawing.Color.Transparent
        Me.ImLSmall.Images.SetKeyName(0, "SNAPIN.ICO")
        Me.ImLSmall.Images.SetKeyName(1, "ICS client.ico")
        Me.ImLSmall.Images.SetKeyName(2, "warning.ico")
        '
        'BtnRefresh
        '
        Me.BtnRefresh.BackColor = System.Drawing.Color.Transparent
        Me.BtnRefresh.Location = New System.Drawing.Point(11, 284)
        Me.BtnRefresh.Name = "BtnRefresh"
        Me.BtnRefresh.Size = New System.Drawing.Size(63, 23)
        Me.BtnRefresh.TabIndex = 5
        Me.BtnRefresh.Text = "&Refresh"
        Me.BtnRefresh.UseVisualStyleBackColor = False
        '
        'bwRefresh
        '
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(18, 60)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(201, 200)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'frmChooseServer
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(238, 326)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.BtnRefresh)
        Me.Controls.Add(Me.ServerNamesLV)
        Me.Controls.Add(Me.ServerNameMTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChooseServer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Server..."
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.CMSView.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ServerNameMTB As System.Windows.Forms.MaskedTextBox
    Friend WithEvents ServerNamesLV As System.Windows.Forms.ListView
    Friend WithEvents ImLSmall As System.Windows.Forms.ImageList
    Friend WithEvents ImLLarge As System.Windows.Forms.ImageList
    Friend WithEvents BtnRefresh As System.Windows.Forms.Button
    Friend WithEvents CMSView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RefreshTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewTSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LargeIconToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmallIconToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bwRefresh As System.ComponentModel.BackgroundWorker
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
