Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txt_RG As System.Windows.Forms.TextBox
    Friend WithEvents btn_Contas As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Historico As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_IE_Subs_Tributario As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt_Suframa As System.Windows.Forms.TextBox
    Friend WithEvents gb_DadosPadrao As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents btn_Tabela_Preco As System.Windows.Forms.Button
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents txt_Tabela_Preco As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Forma_Pagamento As System.Windows.Forms.Label
    Friend WithEvents btn_Forma_Pagamento As System.Windows.Forms.Button
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txt_Forma_Pagamento As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Carteira As System.Windows.Forms.Label
    Friend WithEvents btn_Carteira As System.Windows.Forms.Button
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents txt_Carteira As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
    Friend WithEvents btn_Vendedor As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Transportador As System.Windows.Forms.Label
    Friend WithEvents btn_Transportador As System.Windows.Forms.Button
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents txt_Transportador As System.Windows.Forms.TextBox
    Friend WithEvents btn_Gerar_Contas_Clientes As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Mascara_IE As System.Windows.Forms.ToolStripButton
    Friend WithEvents gb_EnderecoCobranca As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Cidade_Cobranca As System.Windows.Forms.Label
    Friend WithEvents btn_Cidade_Cobranca As System.Windows.Forms.Button
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents txt_Cidade_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents txt_CEP_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents txt_Endereco_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
End Class
