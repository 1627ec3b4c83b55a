<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnServer = New System.Windows.Forms.Button
        Me.cmbPersonnels = New System.Windows.Forms.ComboBox
        Me.cmbiId = New System.Windows.Forms.ComboBox
        Me.btnrefresh = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(319, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Please Select then user name:"
        '
        'Button2
        '
        Me.Button2.Image = My.Resources.Resources.update_00
        Me.Button2.Location = New System.Drawing.Point(12, 79)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(279, 54)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Export Wizard"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.FILECOPY_16
        Me.Button1.Location = New System.Drawing.Point(12, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(279, 50)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Import wizard"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnServer
        '
        Me.btnServer.BackgroundImage = My.Resources.Resources.mstsc
        Me.btnServer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnServer.Location = New System.Drawing.Point(297, 91)
        Me.btnServer.Name = "btnServer"
        Me.btnServer.Size = New System.Drawing.Size(197, 42)
        Me.btnServer.TabIndex = 4
        Me.btnServer.Text = "Chanse Server"
        Me.btnServer.UseVisualStyleBackColor = True
        '
        'cmbPersonnels
        '
        Me.cmbPersonnels.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbPersonnels.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbPersonnels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPersonnels.FormattingEnabled = True
        Me.cmbPersonnels.Location = New System.Drawing.Point(296, 64)
        Me.cmbPersonnels.Name = "cmbPersonnels"
        Me.cmbPersonnels.Size = New System.Drawing.Size(136, 21)
        Me.cmbPersonnels.TabIndex = 5
        '
        'cmbiId
        '
        Me.cmbiId.FormattingEnabled = True
        Me.cmbiId.Location = New System.Drawing.Point(297, 64)
        Me.cmbiId.Name = "cmbiId"
        Me.cmbiId.Size = New System.Drawing.Size(135, 21)
        Me.cmbiId.TabIndex = 6
        Me.cmbiId.Visible = False
        '
        'btnrefresh
        '
        Me.btnrefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnrefresh.Location = New System.Drawing.Point(438, 64)
        Me.btnrefresh.Name = "btnrefresh"
        Me.btnrefresh.Size = New System.Drawing.Size(56, 21)
        Me.btnrefresh.TabIndex = 4
        Me.btnrefresh.Text = "Refresh"
        Me.btnrefresh.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 145)
        Me.Controls.Add(Me.cmbiId)
        Me.Controls.Add(Me.cmbPersonnels)
        Me.Controls.Add(Me.btnrefresh)
        Me.Controls.Add(Me.btnServer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Import & Export (local)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnServer As System.Windows.Forms.Button
    Friend WithEvents cmbPersonnels As System.Windows.Forms.ComboBox
    Friend WithEvents cmbiId As System.Windows.Forms.ComboBox
    Friend WithEvents btnrefresh As System.Windows.Forms.Button

End Class
