Partial Class frm_Exportar_Inventario
	Inherits System.Windows.Forms.Form

    Friend WithEvents lbl_Acao As System.Windows.Forms.Label
	Friend WithEvents cmb_Tipo As System.Windows.Forms.ComboBox
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents lbl_Data_Ini As System.Windows.Forms.Label
	Friend WithEvents TreeView As System.Windows.Forms.TreeView
	Friend WithEvents txt_Caminho As System.Windows.Forms.TextBox
	Friend WithEvents lbl_Caminho As System.Windows.Forms.Label
	Friend WithEvents lbl_Data_Fim As System.Windows.Forms.Label
	Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
	Friend WithEvents lbl_Produtos As System.Windows.Forms.Label
    Friend WithEvents lbl_Produto As System.Windows.Forms.Label
    Friend WithEvents btn_Produto As System.Windows.Forms.Button
    Friend WithEvents txt_Produto As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Entidades As System.Windows.Forms.Label
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents btn_Caminho As System.Windows.Forms.Button
    Friend WithEvents lbl_Empresas As System.Windows.Forms.Label
    Friend WithEvents btn_Empresa As System.Windows.Forms.Button
    Friend WithEvents txt_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Filiais As System.Windows.Forms.Label
    Friend WithEvents btn_Filial As System.Windows.Forms.Button
    Friend WithEvents txt_Filial As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Filial As System.Windows.Forms.Label
    Friend WithEvents lbl_Empresa As System.Windows.Forms.Label
    Friend WithEvents GroupBox_Arquivo As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_Filtros As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox_Exportacao As System.Windows.Forms.GroupBox
End Class
