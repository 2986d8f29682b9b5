Partial Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    Friend WithEvents lab_PrComissao As System.Windows.Forms.Label
    Friend WithEvents btn_TabelaPreco As System.Windows.Forms.Button
    Friend WithEvents lab_Quantidade_Entregue As System.Windows.Forms.Label
    Friend WithEvents txt_NrQuantidade_Entregue As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Lote As System.Windows.Forms.Label
    Friend WithEvents btn_Lote As System.Windows.Forms.Button
    Friend WithEvents txt_Lote As System.Windows.Forms.TextBox
    Friend WithEvents txt_OBS As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents lab_Motivo_VlUnitario As System.Windows.Forms.Label
    Friend WithEvents txt_Motivo_VlUnitario As System.Windows.Forms.TextBox
    Friend WithEvents txt_Aliquota_ICMS As System.Windows.Forms.TextBox
    Friend WithEvents lab_Aliquota_ICMS As System.Windows.Forms.Label
    Friend WithEvents btn_Detalhamento As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Detalhamento_Comissoes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txt_PrDesconto As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txt_VlDesconto As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents lab_VlTotal_Moeda As System.Windows.Forms.Label
    Friend WithEvents ed_VlTotal_Moeda As System.Windows.Forms.TextBox
    Friend WithEvents txt_VlUnitario_Moeda As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlUnitario_Moeda As System.Windows.Forms.Label
    Friend WithEvents lab_Entidade_Venda_Ordem As System.Windows.Forms.Label
    Friend WithEvents lbl_Entidade_Venda_Ordem As System.Windows.Forms.Label
    Friend WithEvents btn_Entidade_Venda_Ordem As System.Windows.Forms.Button
    Friend WithEvents txt_Entidade_Venda_Ordem As System.Windows.Forms.TextBox
    Friend WithEvents btn_NumerosDeSerie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_VlUnitario_Convertido As System.Windows.Forms.Label
    Friend WithEvents lbl_NrQuantidade_Convertida As System.Windows.Forms.Label
    Friend WithEvents lab_PrMargem_ST As System.Windows.Forms.Label
    Friend WithEvents txt_PrMargem_ST As System.Windows.Forms.TextBox
End Class
