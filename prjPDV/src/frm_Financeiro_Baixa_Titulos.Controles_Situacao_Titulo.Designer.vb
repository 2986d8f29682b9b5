Partial Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Carteira As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents btn_Carteira As Button
    Friend WithEvents lbl_Carteira As Label
    Friend WithEvents btn_GeraCP_Agrupado As ToolStripButton
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents gb_Situacao_Titulo As GroupBox
    Friend WithEvents btn_Atualiza_Situacao_Titulo As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Label24 As Label
    Friend WithEvents cmb_Situacao As System.Windows.Forms.ComboBox
    Friend WithEvents btn_SituacaoTitulos As ToolStripButton
    Friend WithEvents btn_Imprimir As ToolStripDropDownButton
    Friend WithEvents btn_Imprimir_Recibos As ToolStripMenuItem
    Friend WithEvents btn_Imprimir_Espelho As ToolStripMenuItem
    Friend WithEvents X_EmAberto As RadioButton
    Friend WithEvents btn_Abrir As ToolStripDropDownButton
    Friend WithEvents btn_Abrir_LancamentoSelecionado As ToolStripMenuItem
    Friend WithEvents btn_brirCadastroDaEntidadeSelecionada As ToolStripMenuItem
    Friend WithEvents btn_AbrirHistoricoResumidoDaEntidadeSelecionada As ToolStripMenuItem
    Friend WithEvents AbrirNotaFiscal_VendaSelecionada As ToolStripMenuItem
    Friend WithEvents btn_GeraCR_Agrupado As ToolStripButton
    Friend WithEvents lab_Situacao As Label
    Friend WithEvents cmb_Situacao_Filtro As System.Windows.Forms.ComboBox
    Friend WithEvents txt_DtEmissao_Inicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtEmissao_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Menu_Agenda As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnu_AnotacoesNaAgenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_NovaAnotacaoNaAgenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_PrMulta_Mensal As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txt_NrDias_Tolerancia As System.Windows.Forms.TextBox
    Friend WithEvents txt_PrJuros_Mensal As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txt_DtBase_Juros As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tab_Titulos As System.Windows.Forms.TabControl
    Friend WithEvents tab_Contas_AReceber As System.Windows.Forms.TabPage
End Class
