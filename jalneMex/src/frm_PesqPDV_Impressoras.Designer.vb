<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqPDV_Impressoras

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_IMPRESSORA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_IMPRESSORA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NR_SERIE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_FILIAL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "IMPRESSORA", "Nº SÉRIE"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_IMPRESSORA, Me.DS_IMPRESSORA, Me.NR_SERIE, Me.DS_FILIAL})
        '
        'CD_IMPRESSORA
        '
        Me.CD_IMPRESSORA.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_IMPRESSORA.DataPropertyName = "CD_IMPRESSORA"
        Me.CD_IMPRESSORA.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_IMPRESSORA.HeaderText = "Cód."
        Me.CD_IMPRESSORA.Name = "CD_IMPRESSORA"
        Me.CD_IMPRESSORA.Width = 75
        '
        'DS_IMPRESSORA
        '
        Me.DS_IMPRESSORA.DataPropertyName = "DS_IMPRESSORA"
        Me.DS_IMPRESSORA.HeaderText = "Impressora"
        Me.DS_IMPRESSORA.Name = "DS_IMPRESSORA"
        '
        'NR_SERIE
        '
        Me.NR_SERIE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.NR_SERIE.DataPropertyName = "NR_SERIE"
        Me.NR_SERIE.HeaderText = "Nº Série"
        Me.NR_SERIE.Name = "NR_SERIE"
        Me.NR_SERIE.Width = 150
        '
        'DS_FILIAL
        '
        Me.DS_FILIAL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_FILIAL.DataPropertyName = "DS_FILIAL"
        Me.DS_FILIAL.HeaderText = "Filial"
        Me.DS_FILIAL.Name = "DS_FILIAL"
        Me.DS_FILIAL.Width = 200
        '
        'frm_PesqPDV_Impressoras
        '
        Me.Name = "frm_PesqPDV_Impressoras"
        Me.Text = "Pesquisa Impressoras"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_IMPRESSORA As DataGridViewTextBoxColumn
    Friend WithEvents DS_IMPRESSORA As DataGridViewTextBoxColumn
    Friend WithEvents NR_SERIE As DataGridViewTextBoxColumn
    Friend WithEvents DS_FILIAL As DataGridViewTextBoxColumn
End Class
