<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqPDV_ReducaoZ

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_LANCAMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DT_MOVIMENTO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CONTADOR_REDUCAO_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_CONTADOR_ORDEM_OPERACAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "CRZ"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_LANCAMENTO, Me.DT_MOVIMENTO, Me.NR_CONTADOR_REDUCAO_Z, Me.NR_CONTADOR_ORDEM_OPERACAO})
        '
        'CD_LANCAMENTO
        '
        Me.CD_LANCAMENTO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_LANCAMENTO.DataPropertyName = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_LANCAMENTO.HeaderText = "Cód."
        Me.CD_LANCAMENTO.Name = "CD_LANCAMENTO"
        Me.CD_LANCAMENTO.Width = 75
        '
        'DT_MOVIMENTO
        '
        Me.DT_MOVIMENTO.DataPropertyName = "DT_MOVIMENTO"
        Me.DT_MOVIMENTO.HeaderText = "Movimento"
        Me.DT_MOVIMENTO.Name = "DT_MOVIMENTO"
        '
        'NR_CONTADOR_REDUCAO_Z
        '
        Me.NR_CONTADOR_REDUCAO_Z.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CONTADOR_REDUCAO_Z.DataPropertyName = "NR_CONTADOR_REDUCAO_Z"
        Me.NR_CONTADOR_REDUCAO_Z.HeaderText = "CRZ"
        Me.NR_CONTADOR_REDUCAO_Z.Name = "NR_CONTADOR_REDUCAO_Z"
        Me.NR_CONTADOR_REDUCAO_Z.Width = 100
        '
        'NR_CONTADOR_ORDEM_OPERACAO
        '
        Me.NR_CONTADOR_ORDEM_OPERACAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_CONTADOR_ORDEM_OPERACAO.DataPropertyName = "NR_CONTADOR_ORDEM_OPERACAO"
        Me.NR_CONTADOR_ORDEM_OPERACAO.HeaderText = "COO"
        Me.NR_CONTADOR_ORDEM_OPERACAO.Name = "NR_CONTADOR_ORDEM_OPERACAO"
        Me.NR_CONTADOR_ORDEM_OPERACAO.Width = 100
        '
        'frm_PesqPDV_ReducaoZ
        '
        Me.Name = "frm_PesqPDV_ReducaoZ"
        Me.Text = "Pesquisa Reduções Z"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_LANCAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents DT_MOVIMENTO As DataGridViewTextBoxColumn
    Friend WithEvents NR_CONTADOR_REDUCAO_Z As DataGridViewTextBoxColumn
    Friend WithEvents NR_CONTADOR_ORDEM_OPERACAO As DataGridViewTextBoxColumn
End Class
