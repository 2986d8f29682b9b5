Partial Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_SubDepartamento As System.Windows.Forms.TextBox
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents txt_PrComissao As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txt_PrDesconto As System.Windows.Forms.TextBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents txt_VlDesconto As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Tabela_Preco_Nome As System.Windows.Forms.Label
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents ed_VlTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents lab_Motivo_VlUnitario As System.Windows.Forms.Label
    Friend WithEvents txt_Motivo_VlUnitario As System.Windows.Forms.TextBox
    Friend WithEvents btn_TabelaPreco As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_VlUnitario As System.Windows.Forms.TextBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Unidade As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_NrQuantidade As System.Windows.Forms.TextBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents txt_DtEntrega As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btn_Modelo As System.Windows.Forms.Button
    Friend WithEvents lbl_Modelo As System.Windows.Forms.Label
    Friend WithEvents txt_Modelo As System.Windows.Forms.TextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btn_Marca As System.Windows.Forms.Button
    Friend WithEvents lbl_Marca As System.Windows.Forms.Label
    Friend WithEvents txt_Marca As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Tecnico As System.Windows.Forms.Label
    Friend WithEvents btn_Tecnico As System.Windows.Forms.Button
    Friend WithEvents txt_Tecnico As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_Produto As System.Windows.Forms.TextBox
    Friend WithEvents btn_Produto As System.Windows.Forms.Button
End Class
