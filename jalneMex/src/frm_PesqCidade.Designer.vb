<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqCidade

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_CIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CIDADE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_UF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "CIDADE", "UF"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_CIDADE, Me.DS_CIDADE, Me.DS_UF})
        '
        'CD_CIDADE
        '
        Me.CD_CIDADE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CIDADE.DataPropertyName = "CD_CIDADE"
        Me.CD_CIDADE.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_CIDADE.HeaderText = "Cód."
        Me.CD_CIDADE.Name = "CD_CIDADE"
        Me.CD_CIDADE.Width = 75
        '
        'DS_CIDADE
        '
        Me.DS_CIDADE.DataPropertyName = "DS_CIDADE"
        Me.DS_CIDADE.HeaderText = "Cidade"
        Me.DS_CIDADE.Name = "DS_CIDADE"
        '
        'DS_UF
        '
        Me.DS_UF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_UF.DataPropertyName = "DS_UF"
        Me.DS_UF.HeaderText = "UF"
        Me.DS_UF.Name = "DS_UF"
        Me.DS_UF.Width = 40
        '
        'frm_PesqCidade
        '
        Me.Name = "frm_PesqCidade"
        Me.Text = "Pesquisa Cidades"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_CIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_CIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_UF As DataGridViewTextBoxColumn
End Class
