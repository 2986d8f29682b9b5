<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqEntidades

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ENTIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FANTASIA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CPFCNPJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "NOME", "FANTASIA", "CPF/CNPJ"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_ENTIDADE, Me.DS_ENTIDADE, Me.DS_FANTASIA, Me.NR_CPFCNPJ})
        '
        'CD_ENTIDADE
        '
        Me.CD_ENTIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_ENTIDADE.DataPropertyName = "CD_ENTIDADE"
        Me.CD_ENTIDADE.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_ENTIDADE.HeaderText = "Cód."
        Me.CD_ENTIDADE.Name = "CD_ENTIDADE"
        Me.CD_ENTIDADE.Width = 75
        '
        'DS_ENTIDADE
        '
        Me.DS_ENTIDADE.DataPropertyName = "DS_ENTIDADE"
        Me.DS_ENTIDADE.HeaderText = "Nome"
        Me.DS_ENTIDADE.Name = "DS_ENTIDADE"
        '
        'DS_FANTASIA
        '
        Me.DS_FANTASIA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_FANTASIA.DataPropertyName = "DS_FANTASIA"
        Me.DS_FANTASIA.HeaderText = "Fantasia"
        Me.DS_FANTASIA.Name = "DS_FANTASIA"
        Me.DS_FANTASIA.Width = 200
        '
        'NR_CPFCNPJ
        '
        Me.NR_CPFCNPJ.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CPFCNPJ.DataPropertyName = "NR_CPFCNPJ"
        Me.NR_CPFCNPJ.HeaderText = "CPF/CNPJ"
        Me.NR_CPFCNPJ.Name = "NR_CPFCNPJ"
        Me.NR_CPFCNPJ.Width = 130
        '
        'frm_PesqEntidades
        '
        Me.Name = "frm_PesqEntidades"
        Me.Text = "Pesquisa Entidades"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_ENTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_FANTASIA As DataGridViewTextBoxColumn
    Friend WithEvents NR_CPFCNPJ As DataGridViewTextBoxColumn
End Class
