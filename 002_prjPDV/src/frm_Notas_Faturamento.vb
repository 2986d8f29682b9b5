<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Friend WithEvents btn_Reprocessar_Contas_AReceber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Complementares As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Imprimir_Romaneio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Contratos_Vinculados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents ed_VlAproxTributos As System.Windows.Forms.TextBox
    Friend WithEvents lab_VlRetencoes_Produtos As System.Windows.Forms.Label
    Friend WithEvents ed_VlRetencoes_Produtos As System.Windows.Forms.TextBox
    Friend WithEvents btn_UF_Consumo_Produtos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_Limpar_Zerar_Quantidade_Entrega As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents Panel40 As System.Windows.Forms.Panel
    Friend WithEvents Panel39 As System.Windows.Forms.Panel
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents Panel37 As System.Windows.Forms.Panel
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents pnl_Desconto As System.Windows.Forms.Panel
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Moeda As System.Windows.Forms.Panel
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lay_Produto As System.Windows.Forms.Panel
    Friend WithEvents lbl_Convenio As System.Windows.Forms.Label
    Friend WithEvents btn_Vincular_Contratos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lab_VlTotal_Materiais_Contrato As System.Windows.Forms.Label
    Friend WithEvents ed_VlTotal_Materiais_Contrato As System.Windows.Forms.TextBox
    Friend WithEvents btn_Imprimir_Numeros_Serie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_VisualizarDanfeSimplificado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_ImprimirEtiquetaNF_Volumes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Tabela_Preco As System.Windows.Forms.Panel
    Friend WithEvents txt_Tabela_Preco As System.Windows.Forms.TextBox
    Friend WithEvents btn_Tabela_Preco As System.Windows.Forms.Button
    Friend WithEvents lbl_Tabela_Preco As System.Windows.Forms.Label
    Friend WithEvents btn_Reprocessar_Faturamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_DocumentosDeArrecadacaoReferenciados As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Ind_Pres As System.Windows.Forms.Panel
    ''' <summary>
    ''' While nothing is selected, SelectedIndex is -1 and SelectedItem is Nothing. Code that reads
    ''' the choice from this combo, or from cmb_Nr_Destino_Operacao, must handle that state.
    ''' </summary>
    Friend WithEvents cmb_Nr_Ind_Pres As System.Windows.Forms.ComboBox
    Friend WithEvents Label300 As System.Windows.Forms.Label
    Friend WithEvents Pnl_Destino_Operacao As System.Windows.Forms.Panel
    Friend WithEvents cmb_Nr_Destino_Operacao As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnl_TabelaContabil As System.Windows.Forms.Panel
    Friend WithEvents txt_TabelaContabil As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_TabelaContabil As System.Windows.Forms.Button
    Friend WithEvents lbl_TabelaContabil As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    ''' <summary>
    ''' These two use the unqualified name Label, unlike the fully qualified fields above. They
    ''' therefore depend on System.Windows.Forms being imported for this file or project. If another
    ''' imported namespace also defines Label, the name becomes ambiguous.
    ''' </summary>
    Friend WithEvents Label55 As Label
    Friend WithEvents Label56 As Label

    '------------------------------------------------------------------------------
    ''' <summary>
    ''' Integer fields start at 0 before anything assigns them, so 0 here cannot tell an unloaded
    ''' setting apart from a loaded value of 0. The same applies to Nr_Tributacao.
    ''' </summary>
    Private Nr_Regime_Apuracao_Custo As Integer
    Private Nr_Tributacao As Integer
    ''' <summary>
    ''' Percentages and amounts in this class are held as String, here and in Pr_Desconto,
    ''' Pr_Maximo_Desconto_Usuario, Vl_Pre_Emprego, Vl_Base_GNRE_ST, VL_GNRE_ST, Vl_ICMS_Total_NF
    ''' and the discount fields. Each one has to be converted before arithmetic. Val reads only a
    ''' period as the decimal separator and stops at a comma, while CDbl and CDec follow the current
    ''' culture. For example, "12,5" gives 12 with Val but 12.5 with CDbl under a comma-decimal
    ''' culture. As strings they also start as Nothing, not zero.
    ''' </summary>
    Private Pr_Credito_Simples_Nacional As String
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    Private X_Detalhar_Custos_Automatico As Boolean
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    Private X_Alterou_Valores As Boolean
    '------------------------------------------------------------------------------
    Private X_Gera_Danfe_Paisagem_Retrato As Byte
    '------------------------------------------------------------------------------
    Private X_Gera_Creditos As Boolean
    '------------------------------------------------------------------------------
    Private Vl_Pre_Emprego As String
    '------------------------------------------------------------------------------
    Private Cod_Tipo_Empresa As Long
    Private Desc_Especie As String
    Private Desc_Marca As String
    Private Ds_Software_NFSE As String
    Private X_Serie_NFSE As Boolean
    Private X_Serie_NFS As Boolean
    '------------------------------------------------------------------------------
    Private X_Data_Hora_Saida_NF As Boolean
    '------------------------------------------------------------------------------
    Private Vl_ICMS_Total_NF As String
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
End Class
