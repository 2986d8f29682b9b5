Partial Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Ajuda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Executar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Sair As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents fdb_DestinoArquivo As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents btn_PesqArquivo As System.Windows.Forms.Button
    Friend WithEvents txt_Caminho_Arquivo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_SubGrupo As System.Windows.Forms.Label
    Friend WithEvents btn_SubGrupo As System.Windows.Forms.Button
    Friend WithEvents lab_SubGrupo As System.Windows.Forms.Label
    Friend WithEvents txt_SubGrupo As System.Windows.Forms.TextBox
    Friend WithEvents gb_Produtos As System.Windows.Forms.GroupBox
    Friend WithEvents gb_Pedidos As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_Natureza_Saida As System.Windows.Forms.TextBox
    Friend WithEvents btn_Natureza_Saida As System.Windows.Forms.Button
    Friend WithEvents lbl_Natureza_Saida As System.Windows.Forms.Label
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents cmb_TipoArquivo As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Tipo_Item As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btn_Tipo_Item As System.Windows.Forms.Button
    Friend WithEvents lbl_Tipo_Item As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tscb_Manual As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents gb_ContasReceber As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Carteira As System.Windows.Forms.TextBox
    Friend WithEvents btn_Carteira As System.Windows.Forms.Button
    Friend WithEvents lbl_Carteira As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_FormaPagamento As System.Windows.Forms.TextBox
    Friend WithEvents btn_FormaPagamento As System.Windows.Forms.Button
    Friend WithEvents lbl_FormaPagamento As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
