<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMelaOffline
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMelaOffline))
        Me.pnlMessage = New System.Windows.Forms.Panel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.tmr = New System.Windows.Forms.Timer(Me.components)
        Me.pnlTop = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnMela = New System.Windows.Forms.Button()
        Me.btnInviaDati = New System.Windows.Forms.Button()
        Me.btnScarico = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlMessage.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMessage
        '
        Me.pnlMessage.BackColor = System.Drawing.Color.Lavender
        Me.pnlMessage.Controls.Add(Me.lblMessage)
        Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMessage.Location = New System.Drawing.Point(0, 117)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(541, 145)
        Me.pnlMessage.TabIndex = 1
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.LightGray
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessage.Font = New System.Drawing.Font("Verdana", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Padding = New System.Windows.Forms.Padding(8)
        Me.lblMessage.Size = New System.Drawing.Size(541, 145)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Premere i pulsanti sopra per eseguire l'operazione desiderata"
        '
        'tmr
        '
        Me.tmr.Interval = 10
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.Silver
        Me.pnlTop.Controls.Add(Me.btnMela)
        Me.pnlTop.Controls.Add(Me.btnInviaDati)
        Me.pnlTop.Controls.Add(Me.btnScarico)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(541, 117)
        Me.pnlTop.TabIndex = 3
        '
        'btnMela
        '
        Me.btnMela.BackColor = System.Drawing.Color.White
        Me.btnMela.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMela.Location = New System.Drawing.Point(30, 30)
        Me.btnMela.Margin = New System.Windows.Forms.Padding(30)
        Me.btnMela.Name = "btnMela"
        Me.btnMela.Size = New System.Drawing.Size(107, 51)
        Me.btnMela.TabIndex = 1
        Me.btnMela.Text = "Avvia Programma"
        Me.btnMela.UseVisualStyleBackColor = False
        Me.btnMela.Visible = False
        '
        'btnInviaDati
        '
        Me.btnInviaDati.BackColor = System.Drawing.Color.LightGray
        Me.btnInviaDati.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInviaDati.Location = New System.Drawing.Point(197, 30)
        Me.btnInviaDati.Margin = New System.Windows.Forms.Padding(30)
        Me.btnInviaDati.Name = "btnInviaDati"
        Me.btnInviaDati.Size = New System.Drawing.Size(107, 51)
        Me.btnInviaDati.TabIndex = 2
        Me.btnInviaDati.Text = "Invia dati al Server SEA"
        Me.btnInviaDati.UseVisualStyleBackColor = False
        Me.btnInviaDati.Visible = False
        '
        'btnScarico
        '
        Me.btnScarico.BackColor = System.Drawing.Color.LightGray
        Me.btnScarico.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScarico.Location = New System.Drawing.Point(364, 30)
        Me.btnScarico.Margin = New System.Windows.Forms.Padding(30)
        Me.btnScarico.Name = "btnScarico"
        Me.btnScarico.Size = New System.Drawing.Size(123, 51)
        Me.btnScarico.TabIndex = 0
        Me.btnScarico.Text = "Scarica dati dal Server"
        Me.btnScarico.UseVisualStyleBackColor = False
        Me.btnScarico.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 117)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(541, 2)
        Me.Panel1.TabIndex = 1
        '
        'frmMelaOffline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(541, 262)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlMessage)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMelaOffline"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MELA Offline"
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents tmr As System.Windows.Forms.Timer
    Friend WithEvents pnlTop As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnMela As System.Windows.Forms.Button
    Friend WithEvents btnInviaDati As System.Windows.Forms.Button
    Friend WithEvents btnScarico As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
