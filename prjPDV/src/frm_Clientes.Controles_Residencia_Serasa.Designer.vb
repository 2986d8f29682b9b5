Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_VlAluguel As System.Windows.Forms.TextBox
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents cmb_Enviar_SPC As System.Windows.Forms.ComboBox
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents txt_Pessoa_Contato As System.Windows.Forms.TextBox
    Friend WithEvents Label108 As System.Windows.Forms.Label
    Friend WithEvents txt_Telefone_Residencia As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDDD_Residencia As System.Windows.Forms.TextBox
    Friend WithEvents Label109 As System.Windows.Forms.Label
    Friend WithEvents gb_Conjuge As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Tipo_Residencia As System.Windows.Forms.TextBox
    Friend WithEvents txt_Bairro_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents Label222 As System.Windows.Forms.Label
    Friend WithEvents txt_Complemento_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents Label117 As System.Windows.Forms.Label
    Friend WithEvents txt_CEP_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents txt_DtAdmissao As System.Windows.Forms.TextBox
    Friend WithEvents Label113 As System.Windows.Forms.Label
    Friend WithEvents txt_Estado_Civil As System.Windows.Forms.TextBox
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents txt_RG_UF As System.Windows.Forms.TextBox
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents txt_RG_Orgao_Expedidor As System.Windows.Forms.TextBox
    Friend WithEvents Label115 As System.Windows.Forms.Label
    Friend WithEvents txt_RG_DtEmissao As System.Windows.Forms.TextBox
    Friend WithEvents btn_Imprimir As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_CadastroDoCliente As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_FichaCadastral As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lab_NrProtesto As System.Windows.Forms.Label
    Friend WithEvents txt_NrProtesto As System.Windows.Forms.TextBox
    Friend WithEvents btn_Serasa As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Serasa_Consulta_Sintese_Empresarial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label118 As System.Windows.Forms.Label
    Friend WithEvents txt_NrRegistro_Junta As System.Windows.Forms.TextBox
    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents txt_DtRegistro_Junta As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_CarteirasAutorizadas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_FormasDePagamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmb_Vender_Preco_Custo_Medio As System.Windows.Forms.ComboBox
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents cmb_Retem_ISS As System.Windows.Forms.ComboBox
End Class
