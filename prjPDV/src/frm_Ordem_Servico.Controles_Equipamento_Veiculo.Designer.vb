Partial Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_NrSerie As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txt_Modelo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Modelo As System.Windows.Forms.Label
    Friend WithEvents btn_Modelo As System.Windows.Forms.Button
    Friend WithEvents txt_Marca As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Marca As System.Windows.Forms.Label
    Friend WithEvents btn_Marca As System.Windows.Forms.Button
    Friend WithEvents lbl_Equipamento As System.Windows.Forms.TextBox
    Friend WithEvents txt_Equipamento As System.Windows.Forms.TextBox
    Friend WithEvents btn_Equipamento As System.Windows.Forms.Button
    Friend WithEvents txt_NrTelefone As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Contato As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Cliente_Digitado As System.Windows.Forms.TextBox
    Friend WithEvents btn_Detalhamento_Produtos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cmb_Enviar As System.Windows.Forms.ComboBox
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txt_Codigo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Cod As System.Windows.Forms.Label
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Custos As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_NrRenavam As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_NrPlaca As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_Ano_Modelo As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Ano_Fabricacao As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_Imprimir As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_ImprimirOrdemDeServico As System.Windows.Forms.ToolStripMenuItem

End Class
