Partial Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnl_Titulos As System.Windows.Forms.Panel
    Friend WithEvents tab_Contas_AReceber As System.Windows.Forms.TabPage
    Friend WithEvents tab_Titulos As System.Windows.Forms.TabControl
    Friend WithEvents lbl_Conta_Corrente As System.Windows.Forms.Label
    Friend WithEvents btn_Conta_Corrente As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_Conta_Corrente As System.Windows.Forms.TextBox
    Friend WithEvents grb_Visualizar As System.Windows.Forms.GroupBox
    Friend WithEvents X_Todos As System.Windows.Forms.RadioButton
    Friend WithEvents X_Baixados As System.Windows.Forms.RadioButton
    Friend WithEvents X_Vencidos As System.Windows.Forms.RadioButton
    Friend WithEvents X_AVencer As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Grupo As System.Windows.Forms.Label
    Friend WithEvents btn_Grupo As System.Windows.Forms.Button
    Friend WithEvents lab_Grupo As System.Windows.Forms.Label
    Friend WithEvents txt_Grupo As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt_FrPagto As System.Windows.Forms.TextBox
    Friend WithEvents btn_FrPagto As System.Windows.Forms.Button
    Friend WithEvents lbl_FrPagto As System.Windows.Forms.Label
    Friend WithEvents txt_Carteira As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btn_Carteira As System.Windows.Forms.Button
    Friend WithEvents lbl_Carteira As System.Windows.Forms.Label
    Friend WithEvents btn_Imprimir As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Imprimir_Recibos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Imprimir_Espelho As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents X_EmAberto As System.Windows.Forms.RadioButton
    Friend WithEvents dgv_Contas_AReceber As DataHelper.DataGridViewSummary.DataGridViewSummary
    Friend WithEvents lab_Situacao As System.Windows.Forms.Label
    Friend WithEvents cmb_Situacao_Filtro As System.Windows.Forms.ComboBox
    Friend WithEvents txt_DtEmissao_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtEmissao_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Menu_Agenda As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_AnotacoesNaAgenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NovaAnotacaoNaAgenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Selecionar_Titulos As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_PrMulta_Mensal As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txt_NrDias_Tolerancia As System.Windows.Forms.TextBox
End Class
