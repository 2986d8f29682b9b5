<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqContabil_Plano_Contas

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_CONTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CONTA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CLASSIFICACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "CONTA", "CLASSIFICAÇÃO"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_CONTA, Me.DS_CONTA, Me.DS_CLASSIFICACAO})
        '
        'CD_CONTA
        '
        Me.CD_CONTA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CONTA.DataPropertyName = "CD_CONTA"
        Me.CD_CONTA.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_CONTA.HeaderText = "Cód."
        Me.CD_CONTA.Name = "CD_CONTA"
        Me.CD_CONTA.Width = 75
        '
        'DS_CONTA
        '
        Me.DS_CONTA.DataPropertyName = "DS_CONTA"
        Me.DS_CONTA.HeaderText = "Conta"
        Me.DS_CONTA.Name = "DS_CONTA"
        '
        'DS_CLASSIFICACAO
        '
        Me.DS_CLASSIFICACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_CLASSIFICACAO.DataPropertyName = "DS_CLASSIFICACAO"
        Me.DS_CLASSIFICACAO.HeaderText = "Classificação"
        Me.DS_CLASSIFICACAO.Name = "DS_CLASSIFICACAO"
        Me.DS_CLASSIFICACAO.Width = 150
        '
        'frm_PesqContabil_Plano_Contas
        '
        Me.Name = "frm_PesqContabil_Plano_Contas"
        Me.Text = "Pesquisa Plano de Contas"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_CONTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_CONTA As DataGridViewTextBoxColumn
    Friend WithEvents DS_CLASSIFICACAO As DataGridViewTextBoxColumn
End Class
