Partial Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form
#Region "Código gerado pelo Windows Form Designer"

    Friend WithEvents txt_Valor_Bem As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txt_DtAbertura_Conta As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_Conta As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txt_Gerente_Conta As System.Windows.Forms.TextBox
    Friend WithEvents txt_Agencia_Conta As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txt_Telefone_Conta As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txt_OBS_Referencia As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txt_Nome_Referencia As System.Windows.Forms.TextBox
    Friend WithEvents txt_Telefone_Referencia As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txt_Empresa_Referencia As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmb_OrgaoConsulta As System.Windows.Forms.ComboBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents DS_NOME_REFERENCIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_EMPRESA_REFERENCIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_TELEFONE_REFERENCIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS_REFERENCIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_REFERENCIA As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CD_ID_REFERENCIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_CONSULTA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_RESULTADO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS_CONSULTA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ORGAO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_CONSULTA As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CD_ID_CONSULTA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btn_Novo_Socio As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Salva_Socio As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Novo_Bem As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Salvar_Bem As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Novo_Conta As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Salvar_Conta As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Novo_Referencia As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Salvar_Referencia As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Novo_Consulta As System.Windows.Forms.ToolStripButton
#End Region
End Class
