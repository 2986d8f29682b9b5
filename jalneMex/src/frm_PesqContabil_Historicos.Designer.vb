<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqContabil_Historicos

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_HISTORICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_HISTORICO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "HISTÓRICO"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_HISTORICO, Me.DS_HISTORICO})
        '
        'CD_HISTORICO
        '
        Me.CD_HISTORICO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_HISTORICO.DataPropertyName = "CD_HISTORICO"
        Me.CD_HISTORICO.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_HISTORICO.HeaderText = "Cód."
        Me.CD_HISTORICO.Name = "CD_HISTORICO"
        Me.CD_HISTORICO.Width = 75
        '
        'DS_HISTORICO
        '
        Me.DS_HISTORICO.DataPropertyName = "DS_HISTORICO"
        Me.DS_HISTORICO.HeaderText = "Histórico"
        Me.DS_HISTORICO.Name = "DS_HISTORICO"
        '
        'frm_PesqContabil_Historicos
        '
        Me.Name = "frm_PesqContabil_Historicos"
        Me.Text = "Pesquisa Históricos Contábeis"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_HISTORICO As DataGridViewTextBoxColumn
    Friend WithEvents DS_HISTORICO As DataGridViewTextBoxColumn
End Class
