<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PesqLog_Alteracoes

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DT_LOG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_LOGIN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_CAMPO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_DADOS_ANTERIORES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DS_DADOS_ATUAIS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.cmb_Campos.Items.AddRange(New Object() {"USUÁRIO", "CAMPO"})
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DT_LOG, Me.DS_LOGIN, Me.DS_CAMPO, Me.DS_DADOS_ANTERIORES, Me.DS_DADOS_ATUAIS})
        '
        'DT_LOG
        '
        Me.DT_LOG.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DT_LOG.DataPropertyName = "DT_LOG"
        Me.DT_LOG.DefaultCellStyle = DataGridViewCellStyle3
        Me.DT_LOG.HeaderText = "Data"
        Me.DT_LOG.Name = "DT_LOG"
        Me.DT_LOG.Width = 130
        '
        'DS_LOGIN
        '
        Me.DS_LOGIN.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_LOGIN.DataPropertyName = "DS_LOGIN"
        Me.DS_LOGIN.HeaderText = "Usuário"
        Me.DS_LOGIN.Name = "DS_LOGIN"
        Me.DS_LOGIN.Width = 120
        '
        'DS_CAMPO
        '
        Me.DS_CAMPO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DS_CAMPO.DataPropertyName = "DS_CAMPO"
        Me.DS_CAMPO.HeaderText = "Campo"
        Me.DS_CAMPO.Name = "DS_CAMPO"
        Me.DS_CAMPO.Width = 150
        '
        'DS_DADOS_ANTERIORES
        '
        Me.DS_DADOS_ANTERIORES.DataPropertyName = "DS_DADOS_ANTERIORES"
        Me.DS_DADOS_ANTERIORES.HeaderText = "Dados Anteriores"
        Me.DS_DADOS_ANTERIORES.Name = "DS_DADOS_ANTERIORES"
        '
        'DS_DADOS_ATUAIS
        '
        Me.DS_DADOS_ATUAIS.DataPropertyName = "DS_DADOS_ATUAIS"
        Me.DS_DADOS_ATUAIS.HeaderText = "Dados Atuais"
        Me.DS_DADOS_ATUAIS.Name = "DS_DADOS_ATUAIS"
        '
        'frm_PesqLog_Alteracoes
        '
        Me.Name = "frm_PesqLog_Alteracoes"
        Me.Text = "Histórico de Alterações"
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DT_LOG As DataGridViewTextBoxColumn
    Friend WithEvents DS_LOGIN As DataGridViewTextBoxColumn
    Friend WithEvents DS_CAMPO As DataGridViewTextBoxColumn
    Friend WithEvents DS_DADOS_ANTERIORES As DataGridViewTextBoxColumn
    Friend WithEvents DS_DADOS_ATUAIS As DataGridViewTextBoxColumn
End Class
