<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAziende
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAziende = New System.Windows.Forms.Label()
        Me.clbAziende = New System.Windows.Forms.CheckedListBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblAziende
        '
        Me.lblAziende.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAziende.Name = "lblAziende"
        Me.lblAziende.Size = New System.Drawing.Size(384, 25)
        Me.lblAziende.Text = "Selezionare le aziende da scaricare"
        Me.lblAziende.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clbAziende
        '
        Me.clbAziende.CheckOnClick = True
        Me.clbAziende.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbAziende.Name = "clbAziende"
        Me.clbAziende.TabIndex = 0
        '
        'btnOk
        '
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(384, 30)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "OK"
        '
        'frmAziende
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 261)
        Me.Controls.Add(Me.clbAziende)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblAziende)
        Me.Name = "frmAziende"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Aziende"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAziende As System.Windows.Forms.Label
    Friend WithEvents clbAziende As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
