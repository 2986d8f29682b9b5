Partial Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Friend WithEvents btn_Consulta_ReciboNFE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label37 As Label
    Friend WithEvents ed_VlServicos As TextBox
    Friend WithEvents pnl_Principal As Panel
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents btn_Refaz_Contabilizacao As ToolStripButton
    Friend WithEvents btn_Boleto As ToolStripButton
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents txt_Veiculo As TextBox
    Friend WithEvents btn_Veiculo As Button
    Friend WithEvents lbl_Veiculo As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents txt_NrPeso_Liquido As TextBox
    Friend WithEvents txt_NrPeso_Bruto As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents txt_QtdeVolumes As TextBox
    Friend WithEvents btn_Receituario As ToolStripButton
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents btn_Importar_Doc As ToolStripButton
    Friend WithEvents btn_Visualiza As ToolStripDropDownButton
    Friend WithEvents btn_VisualizarNF As ToolStripMenuItem
    Friend WithEvents btn_VisualizarDanfe As ToolStripMenuItem
    Friend WithEvents btn_Custos As ToolStripButton
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents Label43 As Label
    Friend WithEvents txt_Tipo_NFe As TextBox
    Friend WithEvents btn_Tipo_NFe As Button
    Friend WithEvents lbl_Tipo_NFe As Label
    Friend WithEvents btn_NFe_VisualizarXML As ToolStripMenuItem
    Friend WithEvents btn_Importar_Dados As ToolStripButton
    Friend WithEvents lbl_Frete As Label
    Friend WithEvents btn_Frete As Button
    Friend WithEvents Label39 As Label
    Friend WithEvents txt_Frete As TextBox
    Friend WithEvents lbl_Cod_Modelo As Label
    Friend WithEvents txt_SerieNF As TextBox
    Friend WithEvents btn_SerieNF As Button
    Friend WithEvents lbl_SerieNF As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents btn_Imprimir As ToolStripDropDownButton
    Friend WithEvents btn_ImprimirLancamentoAtual As ToolStripMenuItem
    Friend WithEvents btn_ImprimirEtiquetaNF As ToolStripMenuItem
End Class
