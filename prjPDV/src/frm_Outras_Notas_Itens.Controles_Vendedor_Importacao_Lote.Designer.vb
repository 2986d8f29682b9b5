Partial Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    Friend WithEvents ed_TotalVlBase_ICMSSubst As TextBox
    Friend WithEvents ed_Nota As TextBox
    Friend WithEvents lbl_ID As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents st_Status As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents Loading As MRG.Controls.UI.LoadingCircleToolStripMenuItem

    Friend WithEvents lbl_Vendedor As Label
    Friend WithEvents btn_Vendedor As Button
    Friend WithEvents txt_Vendedor As TextBox
    Friend WithEvents lbl_Unidade As Label
    Friend WithEvents btn_Dados_Importacao As ToolStripDropDownButton
    Friend WithEvents btn_Dados_Importacao_DI As ToolStripMenuItem
    Friend WithEvents btn_Dados_Importacao_Adicao As ToolStripMenuItem
    Friend WithEvents txt_IOF As TextBox
    Friend WithEvents lab_VlIOF As Label
    Friend WithEvents txt_VlAduaneiro As TextBox
    Friend WithEvents lab_VlAduaneiro As Label
    Friend WithEvents lbl_Lote As Label
    Friend WithEvents btn_Lote As Button
    Friend WithEvents txt_Lote As TextBox
    Friend WithEvents txt_OBS As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents lab_Motivo_VlUnitario As Label
    Friend WithEvents txt_Motivo_VlUnitario As TextBox
    Friend WithEvents txt_Aliquota_ICMS As TextBox
    Friend WithEvents lab_Aliquota_ICMS As Label
    Friend WithEvents txt_AliquotaFunrural As TextBox
    Friend WithEvents lab_AliquotaFunrural As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents txt_PrDesconto As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents txt_VlDesconto As TextBox
    Friend WithEvents pnl_Principal As Panel
    Friend WithEvents dgv_Detalhamento As DataGridView
    Friend WithEvents stb_Usuarios As StatusStrip
    Friend WithEvents ed_DtCadastro As ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As ToolStripStatusLabel
    Friend WithEvents Label9 As Label
    Friend WithEvents ed_TotalVl_Cofins As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents ed_TotalVl_PIS As TextBox
End Class
