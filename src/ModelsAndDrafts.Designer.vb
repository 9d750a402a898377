<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModelsAndDrafts
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModelsAndDrafts))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProcessProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ListMenuAllOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListMenuAllDftOn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListMenuAllOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListMenuToggle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdShowMarked = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CmdFilter = New System.Windows.Forms.Button()
        Me.ContextMenuFilter = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripComboBoxItemType = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripMenuHardwarePart = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdLoadDft = New System.Windows.Forms.Button()
        Me.cmdOpenDft = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ContextMenuFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusInfo, Me.ProcessProgress})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 301)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(491, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusInfo
        '
        Me.StatusInfo.AutoSize = False
        Me.StatusInfo.Name = "StatusInfo"
        Me.StatusInfo.Size = New System.Drawing.Size(121, 17)
        Me.StatusInfo.Text = "ToolStripStatusLabel1"
        Me.StatusInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProcessProgress
        '
        Me.ProcessProgress.Name = "ProcessProgress"
        Me.ProcessProgress.Size = New System.Drawing.Size(100, 16)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListMenuAllOn, Me.ListMenuAllDftOn, Me.ListMenuAllOff, Me.ListMenuToggle})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(235, 92)
        '
        'ListMenuAllOn
        '
        Me.ListMenuAllOn.Name = "ListMenuAllOn"
        Me.ListMenuAllOn.Size = New System.Drawing.Size(234, 22)
        Me.ListMenuAllOn.Text = "Alle auswählen"
        '
        'ListMenuAllDftOn
        '
        Me.ListMenuAllDftOn.Name = "ListMenuAllDftOn"
        Me.ListMenuAllDftOn.Size = New System.Drawing.Size(234, 22)
        Me.ListMenuAllDftOn.Text = "Alle mit Zeichnung auswählen"
        '
        'ListMenuAllOff
        '
        Me.ListMenuAllOff.Name = "ListMenuAllOff"
        Me.ListMenuAllOff.Size = New System.Drawing.Size(234, 22)
        Me.ListMenuAllOff.Text = "Alle abwählen"
        '
        'ListMenuToggle
        '
        Me.ListMenuToggle.Name = "ListMenuToggle"
        Me.ListMenuToggle.Size = New System.Drawing.Size(234, 22)
        Me.ListMenuToggle.Text = "Auswahl umkehren"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.CheckBoxes = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(0, 74)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(491, 249)
        Me.ListView1.TabIndex = 6
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdShowMarked)
        Me.Panel1.Controls.Add(Me.CmdFilter)
        Me.Panel1.Controls.Add(Me.cmdLoadDft)
        Me.Panel1.Controls.Add(Me.cmdOpenDft)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(491, 56)
        Me.Panel1.TabIndex = 7
        '
        'cmdShowMarked
        '
        Me.cmdShowMarked.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShowMarked.ImageIndex = 3
        Me.cmdShowMarked.ImageList = Me.ImageList1
        Me.cmdShowMarked.Location = New System.Drawing.Point(92, 6)
        Me.cmdShowMarked.Name = "cmdShowMarked"
        Me.cmdShowMarked.Size = New System.Drawing.Size(36, 36)
        Me.cmdShowMarked.TabIndex = 8
        Me.cmdShowMarked.UseVisualStyleBackColor = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Open.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Laden.bmp")
        Me.ImageList1.Images.SetKeyName(2, "filter.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Einblenden.bmp")
        '
        'CmdFilter
        '
        Me.CmdFilter.ContextMenuStrip = Me.ContextMenuFilter
        Me.CmdFilter.ImageIndex = 2
        Me.CmdFilter.ImageList = Me.ImageList1
        Me.CmdFilter.Location = New System.Drawing.Point(180, 6)
        Me.CmdFilter.Name = "CmdFilter"
        Me.CmdFilter.Size = New System.Drawing.Size(36, 36)
        Me.CmdFilter.TabIndex = 7
        Me.CmdFilter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CmdFilter.UseVisualStyleBackColor = True
        Me.CmdFilter.Visible = False
        '
        'ContextMenuFilter
        '
        Me.ContextMenuFilter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxItemType, Me.ToolStripMenuHardwarePart})
        Me.ContextMenuFilter.Name = "ContextMenuStrip2"
        Me.ContextMenuFilter.Size = New System.Drawing.Size(186, 53)
        Me.ContextMenuFilter.Text = "Normteil Eigenschaft"
        '
        'ToolStripComboBoxItemType
        '
        Me.ToolStripComboBoxItemType.AutoCompleteCustomSource.AddRange(New String() {"Standard"})
        Me.ToolStripComboBoxItemType.Name = "ToolStripComboBoxItemType"
        Me.ToolStripComboBoxItemType.Size = New System.Drawing.Size(121, 23)
        '
        'ToolStripMenuHardwarePart
        '
        Me.ToolStripMenuHardwarePart.Checked = True
        Me.ToolStripMenuHardwarePart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuHardwarePart.Name = "ToolStripMenuHardwarePart"
        Me.ToolStripMenuHardwarePart.Size = New System.Drawing.Size(185, 22)
        Me.ToolStripMenuHardwarePart.Text = "Normteil Eigenschaft"
        '
        'cmdLoadDft
        '
        Me.cmdLoadDft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadDft.ImageIndex = 1
        Me.cmdLoadDft.ImageList = Me.ImageList1
        Me.cmdLoadDft.Location = New System.Drawing.Point(50, 6)
        Me.cmdLoadDft.Name = "cmdLoadDft"
        Me.cmdLoadDft.Size = New System.Drawing.Size(36, 36)
        Me.cmdLoadDft.TabIndex = 6
        Me.cmdLoadDft.UseVisualStyleBackColor = False
        '
        'cmdOpenDft
        '
        Me.cmdOpenDft.ImageIndex = 0
        Me.cmdOpenDft.ImageList = Me.ImageList1
        Me.cmdOpenDft.Location = New System.Drawing.Point(6, 6)
        Me.cmdOpenDft.Name = "cmdOpenDft"
        Me.cmdOpenDft.Size = New System.Drawing.Size(36, 36)
        Me.cmdOpenDft.TabIndex = 5
        Me.cmdOpenDft.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.cmdOpenDft.UseVisualStyleBackColor = True
        '
        'ModelsAndDrafts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 323)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ListView1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModelsAndDrafts"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dialog1"
        Me.TopMost = True
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ContextMenuFilter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProcessProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ListMenuAllOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListMenuAllOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListMenuToggle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListMenuAllDftOn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdOpenDft As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CmdFilter As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdLoadDft As System.Windows.Forms.Button
    Friend WithEvents ContextMenuFilter As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripComboBoxItemType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripMenuHardwarePart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdShowMarked As System.Windows.Forms.Button
End Class
