Partial Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form


    Friend WithEvents txt_VlFrete As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlFrete As System.Windows.Forms.Label
    Friend WithEvents pnl_VlOutros_VlDesconto_PrDesconto As System.Windows.Forms.Panel
    Friend WithEvents pnl_PrDesconto As System.Windows.Forms.Panel
    Friend WithEvents lbl_PrDesconto_Cascata As System.Windows.Forms.Label
    Friend WithEvents lab_PrDesconto_Cabecalho As System.Windows.Forms.Label
    Friend WithEvents txt_PrDesconto As System.Windows.Forms.TextBox
    Friend WithEvents pnl_VlDesconto As System.Windows.Forms.Panel
    Friend WithEvents txt_VlDesconto As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlDesconto_Cabecalho As System.Windows.Forms.Label
    Friend WithEvents pnl_Obra As System.Windows.Forms.Panel
    Friend WithEvents lbl_Obra As System.Windows.Forms.Label
    Friend WithEvents txt_Obra As System.Windows.Forms.TextBox
    Friend WithEvents btn_Obra As System.Windows.Forms.Button
    Friend WithEvents pnl_Indicador_Venda As System.Windows.Forms.Panel
    Friend WithEvents lbl_Vendedor_Indicador_Venda As System.Windows.Forms.Label
    Friend WithEvents btn_Indicador_Venda As System.Windows.Forms.Button
    Friend WithEvents txt_Vendedor_Indicador_Venda As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Transportador_TipoAutorizacao As System.Windows.Forms.Panel
    Friend WithEvents pnl_TipoAutorizacao As System.Windows.Forms.Panel
    Friend WithEvents lbl_Tipo_Autorizacao As System.Windows.Forms.Label
    Friend WithEvents pnl_Transportador As System.Windows.Forms.Panel
    Friend WithEvents lbl_Transportador As System.Windows.Forms.Label
    Friend WithEvents txt_Transportador As System.Windows.Forms.TextBox
    Friend WithEvents btn_Transportador As System.Windows.Forms.Button
    Friend WithEvents pnl_Situacao_Vencimento As System.Windows.Forms.Panel
    Friend WithEvents pnl_Vencimento As System.Windows.Forms.Panel
    Friend WithEvents lbl_Pessoa_Compradora As System.Windows.Forms.Label
    Friend WithEvents txt_DtVencimento As System.Windows.Forms.TextBox
    Friend WithEvents lab_Vencimento As System.Windows.Forms.Label
    Friend WithEvents pnl_Situacao As System.Windows.Forms.Panel
    Friend WithEvents txt_Status_Situacao As System.Windows.Forms.TextBox
    Friend WithEvents lab_Status_Situacao As System.Windows.Forms.Label
    Friend WithEvents lbl_Status_Situacao As System.Windows.Forms.Label
    Friend WithEvents btn_Status_Situacao As System.Windows.Forms.Button
    Friend WithEvents tab_Principal As System.Windows.Forms.TabControl
    Friend WithEvents tab_UltimosPedidos As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Ultimos_Orcamentos As System.Windows.Forms.DataGridView
    Friend WithEvents DS_MATERIAL_ULTIMOS_ORCAMENTOS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO_ULTIMOS_ORCAMENTOS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE_ULTIMOS_ORCAMENTOS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_ULTIMOS_ORCAMENTOS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tb_ContasReceber As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Contas_AReceber As System.Windows.Forms.DataGridView
    Friend WithEvents CD_LANCAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
