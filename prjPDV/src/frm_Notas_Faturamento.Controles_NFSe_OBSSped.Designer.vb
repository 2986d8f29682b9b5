Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Friend WithEvents btn_ConsultaSituacaoNFSe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ConsultaLoteNFSe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_DisponibilizarArquivoXMLNFeViaFTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_RPS As System.Windows.Forms.Label
    Friend WithEvents btn_Mensagem_ICMS_TRR As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ed_VlTotal_Descontos As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrVolumes As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lbl_OBSSped As System.Windows.Forms.Label
    Friend WithEvents btn_OBSSped As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_OBSSped As System.Windows.Forms.TextBox
    Friend WithEvents btn_Gerar_Financeiro As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_NrOrdemCarregamento As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_GerarGNRESubstituicaoTributaria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_NFeConsultaDisponiblidadeDosServicosOnLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_NFeConsultaRelacaoDosWebServicesOnLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Regra_OBS As System.Windows.Forms.Button
    Friend WithEvents Label126 As System.Windows.Forms.Label
    Friend WithEvents txt_PrDesconto_Financeiro As System.Windows.Forms.TextBox
    Friend WithEvents btn_Carta_Correcao_Eletronica As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_NFe_ReEnviar_XML_Cancelamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_tomador_Frete As System.Windows.Forms.TextBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents btn_tomador_Frete As System.Windows.Forms.Button
    Friend WithEvents lbl_tomador_Frete As System.Windows.Forms.Label
    Friend WithEvents lbl_Danfe_Impressa As System.Windows.Forms.Label
    Friend WithEvents lbl_Vendedor_Indicador_Venda As System.Windows.Forms.Label
    Friend WithEvents btn_Indicador_Venda As System.Windows.Forms.Button
    Friend WithEvents txt_Vendedor_Indicador_Venda As System.Windows.Forms.TextBox
    Friend WithEvents lab_UsuarioAutorizou_Credito As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_UsuarioAutorizou_Credito As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAutorizou_Credito As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Orcamento As LinkLabel
    Friend WithEvents btn_Verificar_Estoque As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripSeparator
End Class
