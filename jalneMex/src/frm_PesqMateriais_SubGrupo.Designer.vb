<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqMateriais_SubGrupo

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_SUBGRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SUBGRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_GRUPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "SUBGRUPO", "GRUPO"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_SUBGRUPO, Me.DS_SUBGRUPO, Me.DS_GRUPO})
        '
        'CD_SUBGRUPO
        '
        Me.CD_SUBGRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_SUBGRUPO.DataPropertyName = "CD_SUBGRUPO"
        Me.CD_SUBGRUPO.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_SUBGRUPO.HeaderText = "Cód."
        Me.CD_SUBGRUPO.Name = "CD_SUBGRUPO"
        Me.CD_SUBGRUPO.Width = 75
        '
        'DS_SUBGRUPO
        '
        Me.DS_SUBGRUPO.DataPropertyName = "DS_SUBGRUPO"
        Me.DS_SUBGRUPO.HeaderText = "SubGrupo"
        Me.DS_SUBGRUPO.Name = "DS_SUBGRUPO"
        '
        'DS_GRUPO
        '
        Me.DS_GRUPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_GRUPO.DataPropertyName = "DS_GRUPO"
        Me.DS_GRUPO.HeaderText = "Grupo"
        Me.DS_GRUPO.Name = "DS_GRUPO"
        Me.DS_GRUPO.Width = 200
        '
        'frm_PesqMateriais_SubGrupo
        '
        Me.Name = "frm_PesqMateriais_SubGrupo"
        Me.Text = "Pesquisa SubGrupo"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_SUBGRUPO As DataGridViewTextBoxColumn
    Friend WithEvents DS_SUBGRUPO As DataGridViewTextBoxColumn
    Friend WithEvents DS_GRUPO As DataGridViewTextBoxColumn
End Class
