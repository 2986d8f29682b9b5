Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Cidade_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents txt_Complemento_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents txt_Bairro_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents txt_Endereco_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents txt_Profissao_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtNascimento_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents txt_Emprego_Anterior As System.Windows.Forms.TextBox
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents txt_Tempo_Residencia As System.Windows.Forms.TextBox
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents txt_VlOutras_Rendas As System.Windows.Forms.TextBox
    Friend WithEvents txt_CPF_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents txt_RG_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents txt_VlSalario_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents txt_Email_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents txt_Telefone_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents txt_NrDDD_Trabalho_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents txt_DtAdmissao_Conjuge As System.Windows.Forms.TextBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents txt_VlFinanciamento As System.Windows.Forms.TextBox
    Friend WithEvents Label107 As System.Windows.Forms.Label
End Class
