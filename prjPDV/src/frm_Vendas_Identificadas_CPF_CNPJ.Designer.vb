<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Vendas_Identificadas_CPF_CNPJ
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
        Me.lbl_CPFCNPJ = New System.Windows.Forms.Label()
        Me.txt_CPFCNPJ = New System.Windows.Forms.TextBox()
        Me.btn_Cliente = New System.Windows.Forms.Button()
        Me.lbl_Periodo = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.btn_Pesquisar = New System.Windows.Forms.Button()
        Me.btn_Sair = New System.Windows.Forms.Button()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_CPFCNPJ
        '
        Me.lbl_CPFCNPJ.Location = New System.Drawing.Point(12, 12)
        Me.lbl_CPFCNPJ.Name = "lbl_CPFCNPJ"
        Me.lbl_CPFCNPJ.Size = New System.Drawing.Size(80, 24)
        Me.lbl_CPFCNPJ.TabIndex = 0
        Me.lbl_CPFCNPJ.Text = "CPF/CNPJ:"
        '
        'txt_CPFCNPJ
        '
        Me.txt_CPFCNPJ.Location = New System.Drawing.Point(98, 12)
        Me.txt_CPFCNPJ.Name = "txt_CPFCNPJ"
        Me.txt_CPFCNPJ.Size = New System.Drawing.Size(160, 24)
        Me.txt_CPFCNPJ.TabIndex = 1
        '
        'btn_Cliente
        '
        Me.btn_Cliente.Location = New System.Drawing.Point(264, 12)
        Me.btn_Cliente.Name = "btn_Cliente"
        Me.btn_Cliente.Size = New System.Drawing.Size(30, 24)
        Me.btn_Cliente.TabIndex = 2
        Me.btn_Cliente.Text = "..."
        '
        'lbl_Periodo
        '
        Me.lbl_Periodo.Location = New System.Drawing.Point(300, 12)
        Me.lbl_Periodo.Name = "lbl_Periodo"
        Me.lbl_Periodo.Size = New System.Drawing.Size(60, 24)
        Me.lbl_Periodo.TabIndex = 3
        Me.lbl_Periodo.Text = "Período:"
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.Location = New System.Drawing.Point(366, 12)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(90, 24)
        Me.txt_DtInicial.TabIndex = 4
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.Location = New System.Drawing.Point(462, 12)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(90, 24)
        Me.txt_DtFinal.TabIndex = 5
        '
        'btn_Pesquisar
        '
        Me.btn_Pesquisar.Location = New System.Drawing.Point(12, 44)
        Me.btn_Pesquisar.Name = "btn_Pesquisar"
        Me.btn_Pesquisar.Size = New System.Drawing.Size(100, 24)
        Me.btn_Pesquisar.TabIndex = 6
        Me.btn_Pesquisar.Text = "Pesquisar"
        '
        'btn_Sair
        '
        Me.btn_Sair.Location = New System.Drawing.Point(118, 44)
        Me.btn_Sair.Name = "btn_Sair"
        Me.btn_Sair.Size = New System.Drawing.Size(100, 24)
        Me.btn_Sair.TabIndex = 7
        Me.btn_Sair.Text = "Sair"
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(12, 76)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(700, 300)
        Me.dgv_Pesquisa.TabIndex = 8
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.ReadOnly = True
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frm_Vendas_Identificadas_CPF_CNPJ
        '
        Me.ClientSize = New System.Drawing.Size(730, 388)
        Me.Controls.Add(Me.dgv_Pesquisa)
        Me.Controls.Add(Me.btn_Sair)
        Me.Controls.Add(Me.btn_Pesquisar)
        Me.Controls.Add(Me.txt_DtFinal)
        Me.Controls.Add(Me.txt_DtInicial)
        Me.Controls.Add(Me.lbl_Periodo)
        Me.Controls.Add(Me.btn_Cliente)
        Me.Controls.Add(Me.txt_CPFCNPJ)
        Me.Controls.Add(Me.lbl_CPFCNPJ)
        Me.KeyPreview = True
        Me.Name = "frm_Vendas_Identificadas_CPF_CNPJ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Vendas Identificadas por CPF/CNPJ"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lbl_CPFCNPJ As System.Windows.Forms.Label
    Friend WithEvents txt_CPFCNPJ As System.Windows.Forms.TextBox
    Friend WithEvents btn_Cliente As System.Windows.Forms.Button
    Friend WithEvents lbl_Periodo As System.Windows.Forms.Label
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pesquisar As System.Windows.Forms.Button
    Friend WithEvents btn_Sair As System.Windows.Forms.Button
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
End Class
