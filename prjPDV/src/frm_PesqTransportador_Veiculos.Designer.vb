<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqTransportador_Veiculos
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
        Me.lbl_Texto.AutoSize = True
        Me.lbl_Texto.Location = New System.Drawing.Point(12, 15)
        Me.lbl_Texto.Name = "lbl_Texto"
        Me.lbl_Texto.Text = "Código ou Descrição:"
        '
        'txt_Texto
        '
        Me.txt_Texto.Location = New System.Drawing.Point(130, 12)
        Me.txt_Texto.Name = "txt_Texto"
        Me.txt_Texto.Size = New System.Drawing.Size(300, 20)
        Me.txt_Texto.TabIndex = 0
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(440, 10)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(90, 24)
        Me.btn_Pesquisar.TabIndex = 1
        Me.btn_Pesquisar.Text = "Pesquisar"
        '
        'btn_Selecionar
        '
        Me.btn_Selecionar.Location = New System.Drawing.Point(536, 10)
        Me.btn_Selecionar.Name = "btn_Selecionar"
        Me.btn_Selecionar.Size = New System.Drawing.Size(90, 24)
        Me.btn_Selecionar.TabIndex = 2
        Me.btn_Selecionar.Text = "Selecionar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(632, 10)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(90, 24)
        Me.btn_Sair.TabIndex = 3
        Me.btn_Sair.Text = "Sair"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(12, 44)
        Me.dgv_Pesquisa.MultiSelect = False
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.ReadOnly = True
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(710, 380)
        Me.dgv_Pesquisa.TabIndex = 4
        '
        'frm_PesqTransportador_Veiculos
        '
        Me.ClientSize = New System.Drawing.Size(734, 436)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Selecionar)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.txt_Texto)
        Me.Controls.Add(Me.lbl_Texto)
        Me.KeyPreview = True
        Me.Name = "frm_PesqTransportador_Veiculos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pesquisa de Veículos"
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
