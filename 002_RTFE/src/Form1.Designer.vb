<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TextCaricamento = New System.Windows.Forms.Label()
        Me.PulsanteRicevute = New System.Windows.Forms.Button()
        Me.PulsanteInviate = New System.Windows.Forms.Button()
        Me.PulsanteImporta = New System.Windows.Forms.Button()
        Me.PulsanteEsporta = New System.Windows.Forms.Button()
        Me.PulsanteQuota = New System.Windows.Forms.Button()
        Me.LabelQuota = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Location = New System.Drawing.Point(12, 60)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(860, 400)
        Me.DataGridView1.TabIndex = 0
        '
        'PulsanteRicevute
        '
        Me.PulsanteRicevute.Location = New System.Drawing.Point(12, 12)
        Me.PulsanteRicevute.Name = "PulsanteRicevute"
        Me.PulsanteRicevute.Size = New System.Drawing.Size(160, 36)
        Me.PulsanteRicevute.TabIndex = 1
        Me.PulsanteRicevute.Text = "Scarica Ricevute PEC"
        '
        'PulsanteInviate
        '
        Me.PulsanteInviate.Location = New System.Drawing.Point(180, 12)
        Me.PulsanteInviate.Name = "PulsanteInviate"
        Me.PulsanteInviate.Size = New System.Drawing.Size(160, 36)
        Me.PulsanteInviate.TabIndex = 2
        Me.PulsanteInviate.Text = "Scarica Inviate PEC"
        '
        'PulsanteImporta
        '
        Me.PulsanteImporta.Location = New System.Drawing.Point(348, 12)
        Me.PulsanteImporta.Name = "PulsanteImporta"
        Me.PulsanteImporta.Size = New System.Drawing.Size(160, 36)
        Me.PulsanteImporta.TabIndex = 3
        Me.PulsanteImporta.Text = "Importa Fatture"
        '
        'PulsanteEsporta
        '
        Me.PulsanteEsporta.Location = New System.Drawing.Point(516, 12)
        Me.PulsanteEsporta.Name = "PulsanteEsporta"
        Me.PulsanteEsporta.Size = New System.Drawing.Size(160, 36)
        Me.PulsanteEsporta.TabIndex = 4
        Me.PulsanteEsporta.Text = "Esporta Fatture"
        '
        'PulsanteQuota
        '
        Me.PulsanteQuota.Location = New System.Drawing.Point(684, 12)
        Me.PulsanteQuota.Name = "PulsanteQuota"
        Me.PulsanteQuota.Size = New System.Drawing.Size(188, 36)
        Me.PulsanteQuota.TabIndex = 5
        Me.PulsanteQuota.Text = "Spazio Casella PEC"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 470)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(860, 19)
        Me.ProgressBar1.TabIndex = 6
        '
        'TextCaricamento
        '
        Me.TextCaricamento.AutoSize = True
        Me.TextCaricamento.Location = New System.Drawing.Point(12, 495)
        Me.TextCaricamento.Name = "TextCaricamento"
        Me.TextCaricamento.TabIndex = 7
        '
        'LabelQuota
        '
        Me.LabelQuota.AutoSize = True
        Me.LabelQuota.Location = New System.Drawing.Point(500, 495)
        Me.LabelQuota.Name = "LabelQuota"
        Me.LabelQuota.TabIndex = 8
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(884, 520)
        Me.Controls.Add(Me.LabelQuota)
        Me.Controls.Add(Me.TextCaricamento)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PulsanteQuota)
        Me.Controls.Add(Me.PulsanteEsporta)
        Me.Controls.Add(Me.PulsanteImporta)
        Me.Controls.Add(Me.PulsanteInviate)
        Me.Controls.Add(Me.PulsanteRicevute)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "Form1"
        Me.Text = "WELNOLIO RealTime FE ©"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents TextCaricamento As Label
    Friend WithEvents PulsanteRicevute As Button
    Friend WithEvents PulsanteInviate As Button
    Friend WithEvents PulsanteImporta As Button
    Friend WithEvents PulsanteEsporta As Button
    Friend WithEvents PulsanteQuota As Button
    Friend WithEvents LabelQuota As Label
End Class
