Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnu_Outras_Funcoes_Desconto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_PesquisaAuxiliar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_PreVendasPendentes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Acrescimos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_AbrirGaveta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Suprimento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Sangria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_AbrirCaixa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_FecharCaixa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_TipoDeCodigoProduto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnl_Cabecalho As System.Windows.Forms.Panel
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents pnl_Imagem_Produto As System.Windows.Forms.Panel
    Friend WithEvents mnu_Fiscal_PreVenda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_AbrirDAV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_AbrirDAVOS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_CancelarCupom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Desconto_Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Acrescimo_Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programar_ECF_ProgramarRelatorioGerencial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Outras_Funcoes_Configurar_Balanca As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tim_Balcanca As System.Windows.Forms.Timer
    Friend WithEvents mnu_Outras_Funcoes_Configurar_Modelo_Balanca As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_TEF_Pagamento_Avulso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Fiscal_Parametro_Configuracao As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents st_Versao_NFE As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents st_Empresa As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnu_Cadastros_NFe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cadastros_NFe_Outras As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Cadastros_Pre_Venda As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cadastros_Orcamentos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cadastros_DAV_OS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents img_Menus As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnu_Outras_Funcoes_ComunicacaoECF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_ECF_Somente_Consulta As System.Windows.Forms.Label
    Friend WithEvents mnu_Fiscal_TEF_Adiantamento As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgv_Produtos As System.Windows.Forms.DataGridView
End Class
