<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqNotaFiscal_Entrada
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
        Me.lbl_Texto = New System.Windows.Forms.Label()
        Me.txt_Texto = New System.Windows.Forms.TextBox()
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.btn_Selecionar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Texto
        '
        Me.lbl_Texto.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Texto.Name = "lbl_Texto"
        Me.lbl_Texto.Size = New System.Drawing.Size(130, 24)
        Me.lbl_Texto.TabIndex = 0
        Me.lbl_Texto.Text = "Código ou Documento:"
        '
        'txt_Texto
        '
        Me.txt_Texto.Location = New System.Drawing.Point(148, 12)
        Me.txt_Texto.Name = "txt_Texto"
        Me.txt_Texto.Size = New System.Drawing.Size(200, 24)
        Me.txt_Texto.TabIndex = 1
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(354, 12)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Pesquisar.TabIndex = 2
        Me.btn_Pesquisar.Text = "Pesquisar"
        '
        'btn_Selecionar
        '
        Me.btn_Selecionar.Location = New System.Drawing.Point(460, 12)
        Me.btn_Selecionar.Name = "btn_Selecionar"
        Me.btn_Selecionar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Selecionar.TabIndex = 3
        Me.btn_Selecionar.Text = "Selecionar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(566, 12)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 4
        Me.btn_Sair.Text = "Sair"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(12, 44)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(760, 380)
        Me.dgv_Pesquisa.TabIndex = 5
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.ReadOnly = True
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frm_PesqNotaFiscal_Entrada
        '
        Me.ClientSize = New System.Drawing.Size(784, 436)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Selecionar)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.txt_Texto)
        Me.Controls.Add(Me.lbl_Texto)
        Me.KeyPreview = True
        Me.Name = "frm_PesqNotaFiscal_Entrada"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa de Notas Fiscais de Entrada"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_Texto As System.Windows.Forms.Label
    Friend WithEvents txt_Texto As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents btn_Selecionar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
End Class
