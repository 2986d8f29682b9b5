<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqNFe_Motivos_Cancelamento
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_Motivo = New System.Windows.Forms.Label()
        Me.txt_Motivo = New System.Windows.Forms.TextBox()
        Me.lbl_Anteriores = New System.Windows.Forms.Label()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Motivo
        '
        Me.lbl_Motivo.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Motivo.Name = "lbl_Motivo"
        Me.lbl_Motivo.Size = New System.Drawing.Size(400, 24)
        Me.lbl_Motivo.TabIndex = 0
        Me.lbl_Motivo.Text = "Motivo do Cancelamento (mínimo 15 caracteres):"
        '
        'txt_Motivo
        '
        Me.txt_Motivo.Location = New System.Drawing.Point(12, 44)
        Me.txt_Motivo.Name = "txt_Motivo"
        Me.txt_Motivo.Size = New System.Drawing.Size(560, 60)
        Me.txt_Motivo.TabIndex = 1
        '
        'lbl_Anteriores
        '
        Me.lbl_Anteriores.Location = New System.Drawing.Point(12, 112)
        Me.lbl_Anteriores.Name = "lbl_Anteriores"
        Me.lbl_Anteriores.Size = New System.Drawing.Size(200, 24)
        Me.lbl_Anteriores.TabIndex = 2
        Me.lbl_Anteriores.Text = "Motivos Anteriores:"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(12, 144)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(560, 200)
        Me.dgv_Pesquisa.TabIndex = 3
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.ReadOnly = True
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Location = New System.Drawing.Point(12, 352)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Confirmar.TabIndex = 4
        Me.btn_Confirmar.Text = "Confirmar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 352)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 5
        Me.btn_Sair.Text = "Sair"
        '
        'frm_PesqNFe_Motivos_Cancelamento
        '
        Me.ClientSize = New System.Drawing.Size(584, 388)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Confirmar)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.lbl_Anteriores)
        Me.Controls.Add(Me.txt_Motivo)
        Me.Controls.Add(Me.lbl_Motivo)
        Me.KeyPreview = True
        Me.Name = "frm_PesqNFe_Motivos_Cancelamento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Motivo do Cancelamento"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Motivo As System.Windows.Forms.Label
    Friend WithEvents txt_Motivo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Anteriores As System.Windows.Forms.Label
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
End Class
