<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqFilial_Serie_NF

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_SERIE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_SERIE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_ESPECIE_NF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "SÉRIE", "ESPÉCIE"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_SERIE, Me.DS_SERIE, Me.DS_ESPECIE_NF})
        '
        'CD_SERIE
        '
        Me.CD_SERIE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_SERIE.DataPropertyName = "CD_SERIE"
        Me.CD_SERIE.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_SERIE.HeaderText = "Cód."
        Me.CD_SERIE.Name = "CD_SERIE"
        Me.CD_SERIE.Width = 75
        '
        'DS_SERIE
        '
        Me.DS_SERIE.DataPropertyName = "DS_SERIE"
        Me.DS_SERIE.HeaderText = "Série"
        Me.DS_SERIE.Name = "DS_SERIE"
        '
        'DS_ESPECIE_NF
        '
        Me.DS_ESPECIE_NF.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_ESPECIE_NF.DataPropertyName = "DS_ESPECIE_NF"
        Me.DS_ESPECIE_NF.HeaderText = "Espécie"
        Me.DS_ESPECIE_NF.Name = "DS_ESPECIE_NF"
        Me.DS_ESPECIE_NF.Width = 120
        '
        'frm_PesqFilial_Serie_NF
        '
        Me.Name = "frm_PesqFilial_Serie_NF"
        Me.Text = "Pesquisa Séries de Notas"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_SERIE As DataGridViewTextBoxColumn
    Friend WithEvents DS_SERIE As DataGridViewTextBoxColumn
    Friend WithEvents DS_ESPECIE_NF As DataGridViewTextBoxColumn
End Class
