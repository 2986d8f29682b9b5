<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_ECF_Teste
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control here is declared WithEvents. A method whose Handles clause names one of these
    ''' fields is wired up when the field is assigned. If the field is assigned a new object, those
    ''' handlers leave the old object and attach to the new one. Assigning Nothing leaves them
    ''' attached to no object.
    ''' </summary>
    Friend WithEvents menu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu_Principal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Ativar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Desativar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Testar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Principal_Sair As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Equipamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Flags As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Mapa_Resumo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_LX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_RZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_CupomVinculadoCCD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Relatorio_Gerencial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Pular_Linhas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Cortar_Papel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Fecha_Relatorio_Vinculado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Leitura_Memoria_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Testa_Abertura_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Nao_Fiscal_Completo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Sangria As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Separators only divide the menu into groups, so none of them carries a command. Each still
    ''' has its own field, so removing one from the menu also means removing its field and every
    ''' reference to it.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Nao_Fiscal_Suprimento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Abre_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_Registra_Item_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Nao_Fiscal_SubTotaliza_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_SuporteOnLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_Suporte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_Ajuda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Ajuda_Novidades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Dispositivos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Utilitarios As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Variaveis_Aliquotas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Formas_Pagto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Comprovantes_NaoFiscais As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Relatorios_Gerenciais As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Variaveis_Carrega_UN_Medida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Variaveis_Ler_Todas_Variaveis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Relatorios_LX_Serial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Leitura_MFD_Serial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Relatorios_Espelho_MFD_DLL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_Arquivo_MFD_DLL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Relatorios_DAV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Relatorios_DAV_OS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cupom_Fiscal_Identifica_Consumidor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Abre_Cupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cupom_Fiscal_Vende_Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TesteDeVinculadoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EstornaCCDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelatorioGerencialCompletoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbreRelatorioGerencialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimeLinhaRelatorioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CapturaPorNúmeroReduçãoZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CapturaPorPeríodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimePorNúmeroReduçãoZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImprimePorPeríodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These three PorCOO and PorPeríodo pairs share their text and differ only by the numeric
    ''' suffix. The suffix is the only thing that tells the fields apart, so check which handler
    ''' uses a field before editing or removing it.
    ''' </summary>
    Friend WithEvents PorCOOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorPeríodoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorCOOToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorPeríodoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorCOOToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PorPeríodoToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroCupomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubTotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotalPagoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumeroUltimoItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaAlíquotasICMSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisAlíquotasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcaharAlíquotaPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharAlíquotaPorValorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaFormasPagamentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisFormaDePagamentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharFormaDePagamentoPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharFormaDePagamentoPorDescriçãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTrocoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaComprovantesNãoFiscaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisComprovantesNãoFiscalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharCNFPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharCNFPorDescriçãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CarregaRelatóriosGerenciaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LerTotaisRelatóriosGerenciaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcharRelatórioGerencialPorIndiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Menu fields are Friend, so any code in the same assembly can reach them. Changing one to
    ''' Private breaks every reference from outside this class.
    ''' </summary>
    Friend WithEvents AcharReltatórioPorDescriçãoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
