' Supports the NFC-e/CF-e import with stock movement, receivable lookups and checks on payment
' forms mapped for import. ExecutarCalculaEstoque does nothing unless the system setting
' MovimentarEstoqueImportarNfce is on. When it runs, it passes SP_CALCULA_ESTOQUE the code of the
' item that ObterPdvItem returns for the PDV and contador. BuscarTitulo and
' VerificarExistenciaTipoPadrao only read data.
Imports MRG.Controls.UI
Imports nMivorio.Configuracoes
Imports nMivorio.IntegradorAccera
Imports nMivorio.IntegradorSicca.ViewModels
Imports nMivorio.IntegradorSicca.Services
Imports nMivorio.ServicosBancarios
Imports nMivorio.TabOrder
Imports nMivorio.Tools
Imports nMivorio.Utils
Imports nMivorio.Utils.BOLETO
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Financeiro
Imports Mivorio.Empresarial.Negocios.PDV
Imports Mivorio.Empresarial.IntegracaoTributario
Imports QAssinador
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio_NFe.Classes

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Seção de Variáveis"
#End Region

#Region "Seção de Declarações de Métodos"
    Private Sub ExecutarCalculaEstoque(ByVal PdvCodigoGerado As String, produto As frm_Importar_NFCeSAT.Produto, contador As Integer)
        If _repositorioPadrao.ObterConfiguracoesPadraoSistema().MovimentarEstoqueImportarNfce Then
            ' CInt makes the PDV code fail unless it is numeric, and the same text goes into the
            ' command unchanged. The "s" format writes the timestamp as yyyy-MM-ddTHH:mm:ss, so no
            ' culture-specific separators reach the SQL text.
            _repositorioPadrao.ExecutarComando($"EXEC SP_CALCULA_ESTOQUE 44, {PdvCodigoGerado}, {_pdvRepositorio.ObterPdvItem(CInt(PdvCodigoGerado), contador).Codigo} ,'{DateTime.Now:s}', {Variaveis.Codigo_Filial}, {produto.Codigo}, 0, 0, 1")
        End If
    End Sub
    Private Function BuscarTitulo(pdvCodigoGerado As String, cMP As String) As Integer
        Dim Query As New System.Text.StringBuilder
        Query.AppendLine("SELECT TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO FROM TBL_FINANCEIRO_TITULOS_ARECEBER")
        Query.AppendLine("INNER JOIN TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS ON TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.CD_LANCAMENTO = TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO")
        ' cMP is parsed with the invariant culture, so "03" gives 3. Non-numeric text throws
        ' before the query runs.
        Query.AppendLine($"WHERE CD_PDV = {CInt(pdvCodigoGerado)} AND CD_FORMA_PAGAMENTO = {Integer.Parse(cMP, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture)}")
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(Query.ToString)
    End Function
    Private Function ObterPadraoTipoPagamento(codigoPadrao As Integer) As FormaPagamento
        Return _financeiroRepositorio.ObterFormaPagamentoPorTipoPadraoImportacao(codigoPadrao)
    End Function
    Private Function VerificarExistenciaTipoPadrao() As Integer
        ' Returns how many payment forms have an import code set, and 0 by default.
        Return Funcoes.retornarValorConsulta(Of Integer)("SELECT COUNT(*) FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE NR_TIPO_PADRAO_IMPORTACAO is not null", 0, False)
    End Function

#End Region


End Class
