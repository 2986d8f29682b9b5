Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_IEProdutor_Rural As System.Windows.Forms.TextBox
    Friend WithEvents lab_IEProdutor_Rural As System.Windows.Forms.Label
    Friend WithEvents txt_Codigo As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ClassificarEntidade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_DDD_Celular As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_DDD_Fax As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_Historico_Alteracoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_CondicoesEspeciaisDeVenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmb_Tributacao As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lkb_Consulta_Site_Simples_Nacional As System.Windows.Forms.LinkLabel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_PrJuros As System.Windows.Forms.TextBox
    Friend WithEvents txt_PrMulta As System.Windows.Forms.TextBox
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents btn_Adiantamentos As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents txt_VlRenda_Familiar As System.Windows.Forms.TextBox
    Friend WithEvents txt_VlSalario As System.Windows.Forms.TextBox
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents txt_Telefone_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents txt_DDD_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents lbl_Cidade_Trabalho As System.Windows.Forms.Label
    Friend WithEvents btn_Cidade_Trabalho As System.Windows.Forms.Button
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents txt_Cidade_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents txt_Endereco_Trabalho As System.Windows.Forms.TextBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents txt_CEP_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents lbl_Cidade_Trabalho_Conjuge As System.Windows.Forms.Label
    Friend WithEvents btn_Cidade_Trabalho_Conjuge As System.Windows.Forms.Button
    Friend WithEvents Label93 As System.Windows.Forms.Label
End Class
