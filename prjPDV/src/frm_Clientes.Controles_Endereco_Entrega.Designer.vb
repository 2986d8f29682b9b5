Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Moeda As System.Windows.Forms.TextBox

#Region "ENDEREÇO DE ENTREGA"
    Friend WithEvents gb_Endereco_Entrega As System.Windows.Forms.GroupBox
    Friend WithEvents lkb_Endereco_Entrega As System.Windows.Forms.LinkLabel
    Friend WithEvents lbl_Cidade_Entrega As System.Windows.Forms.Label
    Friend WithEvents btn_Cidade_Entrega As System.Windows.Forms.Button
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents txt_Cidade_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents txt_CEP_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents txt_Endereco_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents txt_Numero_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents txt_Letra_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents txt_CxPostal_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents txt_Complemento_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents txt_Bairro_Entrega As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
#End Region
    Friend WithEvents btn_DadosAdicionais As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_Comentarios As System.Windows.Forms.TextBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txt_OBS_NF As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents txt_Email_Ordem_Compra As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents cmb_Enviar_Boleto_PDF As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_Enviar_Danfe_PDF As System.Windows.Forms.ComboBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents btn_AnaliseDeCredito As System.Windows.Forms.ToolStripMenuItem

#Region "FILTRO_PRODUTOR"
    Friend WithEvents cmb_Produtor As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
#End Region

#Region "FILTRO_ORDEM_COMPRA"
    Friend WithEvents cmb_ExigeOC As System.Windows.Forms.ComboBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
#End Region

#Region "PIS/COFINS"
    Friend WithEvents cmb_IsentoPISCOFINS As System.Windows.Forms.ComboBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
#End Region

#Region "ICMS"
    Friend WithEvents cmb_IsentoICMS As System.Windows.Forms.ComboBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
#End Region
    Friend WithEvents btn_Agenda As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmb_Desconta_RetencaoNF As System.Windows.Forms.ComboBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_HistoricoResumido As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Vendedores_Clientes As System.Windows.Forms.ToolStripMenuItem
End Class
