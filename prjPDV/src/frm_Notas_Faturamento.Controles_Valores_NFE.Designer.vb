Partial Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Friend WithEvents ed_VlICMS As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents btn_Detalhamento_Itens As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Detalhamento_Parcelas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Integracao_Contabil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txt_OBS As System.Windows.Forms.TextBox
    Friend WithEvents txt_VlDesconto As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txt_VlOutras As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txt_VlFrete_NF As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txt_VlSeguro As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txt_Hora_Saida As System.Windows.Forms.TextBox
    Friend WithEvents txt_Especie As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txt_Marca As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btn_Detalhamento_Servicos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Nota As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_Status As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ed_Status As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_CancelaNF As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_DtEmissao As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtSaida As System.Windows.Forms.TextBox
    Friend WithEvents btn_NFE As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ed_NFE As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents ed_Status_NFE As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents ed_NrProtocoloNFE As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Duplicata As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Nfe_Detalhes As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_ConsultaNFE As System.Windows.Forms.ToolStripMenuItem

End Class
