Partial Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Hora_Inicio As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txt_HrFim As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents dgv_Detalhamento As System.Windows.Forms.DataGridView
    Friend WithEvents btn_Detalhamento As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btn_Detalhamento_Informacao_Adicional As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_Unidade As System.Windows.Forms.Label
    Friend WithEvents btn_TabelaPreco As System.Windows.Forms.Button
    Friend WithEvents lbl_Tabela_Preco_Nome As System.Windows.Forms.Label
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents txt_Hora_Inicio_Tarde As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_Hora_Fim_Tarde As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_Hora_Inicio_Manha As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Hora_Fim_Manha As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txt_PrDesconto As System.Windows.Forms.TextBox
    Friend WithEvents lbl_SubDepartamento As System.Windows.Forms.Label
    Friend WithEvents btn_SubDepartamento As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txt_SubDepartamento As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Departamento As System.Windows.Forms.Label
    Friend WithEvents btn_Departamento As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_Departamento As System.Windows.Forms.TextBox
    Friend WithEvents lab_Tipo_Atendimento As System.Windows.Forms.Label
    Friend WithEvents lab_DtEmissao As System.Windows.Forms.Label
    Friend WithEvents lab_FrPagto As System.Windows.Forms.Label
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents txt_Horimetro_Final As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Panel20 As System.Windows.Forms.Panel

End Class
