<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParTxt
    Inherits System.Windows.Forms.Form

    'Form sovrascrive il metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue  richiesta da Progettazione Windows Form
    'Pu essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParTxt))
		Me.lblFile = New System.Windows.Forms.Label()
		Me.dgv = New System.Windows.Forms.DataGridView()
		Me.sts = New System.Windows.Forms.StatusStrip()
		Me.tlsMenu = New System.Windows.Forms.ToolStrip()
		Me.btnSalva = New System.Windows.Forms.ToolStripButton()
		Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
		CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.sts.SuspendLayout()
		Me.tlsMenu.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblFile
		'
		Me.lblFile.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFile.Location = New System.Drawing.Point(0, 39)
		Me.lblFile.Name = "lblFile"
		Me.lblFile.Size = New System.Drawing.Size(596, 42)
		Me.lblFile.TabIndex = 0
		Me.lblFile.Text = "Nome file:"
		Me.lblFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'dgv
		'
		DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
		Me.dgv.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
		Me.dgv.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(249, Byte), Integer))
		Me.dgv.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle2.BackColor = System.Drawing.Color.PaleTurquoise
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.HotTrack
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
		Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgv.Dock = System.Windows.Forms.DockStyle.Fill
		Me.dgv.EnableHeadersVisualStyles = False
		Me.dgv.Location = New System.Drawing.Point(0, 81)
		Me.dgv.MultiSelect = False
		Me.dgv.Name = "dgv"
		Me.dgv.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle3.BackColor = System.Drawing.Color.PaleTurquoise
		DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgv.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
		Me.dgv.RowHeadersWidth = 25
		Me.dgv.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dgv.Size = New System.Drawing.Size(596, 368)
		Me.dgv.TabIndex = 1
		'
		'sts
		'
		Me.sts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
		Me.sts.Location = New System.Drawing.Point(0, 449)
		Me.sts.Name = "sts"
		Me.sts.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
		Me.sts.Size = New System.Drawing.Size(596, 22)
		Me.sts.TabIndex = 2
		Me.sts.Text = "StatusStrip1"
		'
		'tlsMenu
		'
		Me.tlsMenu.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.tlsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSalva})
		Me.tlsMenu.Location = New System.Drawing.Point(0, 0)
		Me.tlsMenu.Name = "tlsMenu"
		Me.tlsMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
		Me.tlsMenu.Size = New System.Drawing.Size(596, 39)
		Me.tlsMenu.TabIndex = 3
		Me.tlsMenu.Text = "ToolStrip1"
		'
		'btnSalva
		'
		Me.btnSalva.Enabled = False
		Me.btnSalva.Image = CType(resources.GetObject("btnSalva.Image"), System.Drawing.Image)
		Me.btnSalva.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.btnSalva.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.btnSalva.Name = "btnSalva"
		Me.btnSalva.Size = New System.Drawing.Size(70, 36)
		Me.btnSalva.Text = "Salva"
		'
		'lblStatus
		'
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(0, 17)
		'
		'frmTxtPar
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(249, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(596, 471)
		Me.Controls.Add(Me.dgv)
		Me.Controls.Add(Me.lblFile)
		Me.Controls.Add(Me.tlsMenu)
		Me.Controls.Add(Me.sts)
		Me.Name = "frmTxtPar"
		Me.ShowIcon = False
		Me.Text = "Elenco Parametri"
		CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
		Me.sts.ResumeLayout(False)
		Me.sts.PerformLayout()
		Me.tlsMenu.ResumeLayout(False)
		Me.tlsMenu.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents dgv As System.Windows.Forms.DataGridView
    Friend WithEvents sts As System.Windows.Forms.StatusStrip
    Friend WithEvents tlsMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSalva As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel

End Class
