Partial Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    Friend WithEvents btn_Salvar_Consulta As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lbl_IDSocio As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lbl_IDBem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lbl_IDConta As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lbl_IDReferencia As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lbl_IDConsulta As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tab_Historicos As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Historico_Alteracoes As System.Windows.Forms.DataGridView
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CD_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_ENTIDADE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_CADASTRO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_LOGIN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_LIMITE_ANTERIOR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_LIMITE_ATUAL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txt_OBS_Socio As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_DtSociedade_Socio As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DS_SOCIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_CARGO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_CPFCNPJ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NR_COTAS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_SOCIO As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CD_ID_SOCIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DT_SOCIEDADE_SOCIO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS_SOCIO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents Tab_Garantia As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Garantia As System.Windows.Forms.DataGridView
    Friend WithEvents DS_GARANTIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_GARANTIA_TIPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DS_GARANTIA_OBS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VL_GARANTIA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_GARANTIA As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CD_ID_GARANTIA As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents nav_Bar_Garantia As System.Windows.Forms.BindingNavigator
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btn_Novo_Garantia As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_Salvar_Garantia As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTextBox3 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_IDGarantia As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmb_Garantia_Tipo As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txt_Garantia_OBS As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txt_Garantia_Valor As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txt_Garantia As System.Windows.Forms.TextBox

End Class
