Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Numero_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents txt_Letra_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents txt_CxPostal_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents txt_Complemento_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents txt_Bairro_Cobranca As System.Windows.Forms.TextBox
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txt_OBS As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Importar_Doc As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_NrMelhor_Dia As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Detalhamento As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents txt_Contato As System.Windows.Forms.TextBox
    Friend WithEvents cmb_FaturamentoBloqueado As System.Windows.Forms.ComboBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents lkb_EnderecoCobranca As System.Windows.Forms.LinkLabel
    Friend WithEvents lbl_Tipo As System.Windows.Forms.Label
    Friend WithEvents btn_Tipo As System.Windows.Forms.Button
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents txt_Tipo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Classificacao As System.Windows.Forms.Label
    Friend WithEvents btn_Classificacao As System.Windows.Forms.Button
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents txt_Classificacao As System.Windows.Forms.TextBox
    Friend WithEvents btn_Contatos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_LimitesCreditoMovimentacao As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_Grupo As System.Windows.Forms.Label
    Friend WithEvents btn_Grupo As System.Windows.Forms.Button
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents txt_Grupo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Frete As System.Windows.Forms.Label
    Friend WithEvents btn_Frete As System.Windows.Forms.Button
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents txt_Frete As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Moeda As System.Windows.Forms.Label
    Friend WithEvents btn_Moeda As System.Windows.Forms.Button
    Friend WithEvents Label60 As System.Windows.Forms.Label
End Class
