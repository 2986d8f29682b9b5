<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqCME

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CD_CME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"CÓDIGO", "NATUREZA"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_CME, Me.DS_CME})
        '
        'CD_CME
        '
        Me.CD_CME.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CD_CME.DataPropertyName = "CD_CME"
        Me.CD_CME.DefaultCellStyle = DataGridViewCellStyle3
        Me.CD_CME.HeaderText = "Cód."
        Me.CD_CME.Name = "CD_CME"
        Me.CD_CME.Width = 75
        '
        'DS_CME
        '
        Me.DS_CME.DataPropertyName = "DS_CME"
        Me.DS_CME.HeaderText = "Natureza"
        Me.DS_CME.Name = "DS_CME"
        '
        'frm_PesqCME
        '
        Me.Name = "frm_PesqCME"
        Me.Text = "Pesquisa Natureza de Operação"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CD_CME As DataGridViewTextBoxColumn
    Friend WithEvents DS_CME As DataGridViewTextBoxColumn
End Class
