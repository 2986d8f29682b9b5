Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Entities.Materiais
Imports System.IO
Imports prj_PDV.Variaveis
Imports System.Text
Imports Mivorio.Empresarial.Entities

Partial Public Class GeracaoRegistrosPaf
    Private ReadOnly _dadosFilial As Object
    Private _estoquesParciais As List(Of MaterialDadosEstoqueParcial)
    Private ReadOnly _dataFinal As String
    Private ReadOnly _dataInicial As String
    Private ReadOnly _impressoraECF As Mivorio.Empresarial.Entities.PDV.Impressora
    Private ReadOnly _arquivoPAF As StreamWriter
    Private ReadOnly _gerarEstoqueParcial As Boolean
    Private ReadOnly _limparEvidencias As Boolean
    Private ReadOnly _tabelasPAF As New List(Of String)
    Private ReadOnly _gerarRegistrosProdutos As Boolean
    Private ReadOnly _nomeProgramas As New List(Of String)
    Private ReadOnly _repositorioMateriais As New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
    Private ReadOnly _caminhoArquivo As String
    Private ReadOnly _versao As String = String.Empty
    Private ReadOnly _davEmitido As Boolean
    Private _integridadeDadosPaf As Boolean = False
    Private _evidenciasECFs As New List(Of Integer)
    Private _evidenciasNotas As New List(Of Integer)
    Private _evidenciasCupom As New List(Of Integer)
    Private _evidenciasEstoque As New List(Of Integer)
    Private _evidenciasReducaoZ As New List(Of Integer)
    Private _evidenciasMateriais As New List(Of Integer)
    Private _evidenciasOrcamento As New List(Of Integer)
    Private _evidenciasItensNotas As New List(Of Integer)
    Private _evidenciaISSReducaoZ As New List(Of Integer)
    Private _evidenciasItensCupom As New List(Of Integer)
    Private _evidenciaICMSReducaoZ As New List(Of Integer)
    Private _evidenciasOutrasNotas As New List(Of Integer)
    Private _evidenciasOrdensServico As New List(Of Integer)
    Private _evidenciasItensOrcamento As New List(Of Integer)
    Private _evidenciasMeiosPagamento As New List(Of DateTime)
    Private _evidenciasDemaisDocumentos As New List(Of Integer)
    Private _evidenciasItensOutrasNotas As New List(Of Integer)
    Private _evidenciasServicosOrcamento As New List(Of Integer)
    Private _evidenciasItensOrcamentoLOG As New List(Of Integer)
    Private _evidenciasItensOrdensServico As New List(Of Integer)
    Private _evidenciasServicosOrdensServico As New List(Of Integer)

    ''' <summary>
    ''' Evidence clearing stays off unless the caller passes True.
    ''' </summary>
    Sub New(dataIncial As String, dataFinal As String, gerarRegistrosProdutos As Boolean, gerarEstoqueParcial As Boolean, Optional limparEvidencias As Boolean = False)
        _dataFinal = dataFinal
        _dataInicial = dataIncial
        _gerarRegistrosProdutos = gerarRegistrosProdutos
        _gerarEstoqueParcial = gerarEstoqueParcial
        _limparEvidencias = limparEvidencias

        _dadosFilial = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarSqlBuscarDadosFilial())

        ' A printer code of "0" means none is set, so the code held by frm_Principal is used
        ' instead.
        _impressoraECF = New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia).ObterImpressora(If(Cd_Impressora = "0", frm_Principal.codigoImpressoraRecuperado, Cd_Impressora))

        ' The file name is the ECF national code, then the last 14 characters of the manufacture
        ' number (the whole value if shorter), then the start date with "/", ":" and spaces
        ' removed. So a "dd/MM/yyyy HH:mm" value contributes only its digits.
        _caminhoArquivo = String.Format("{0}\PafEcf\{1}{2}{3}.txt",
                                        My.Application.Info.DirectoryPath,
                                        Nr_Codigo_Nacional_ECF,
                                        Right(Nr_Fabricacao, 14),
                                        Replace(Replace(Replace(_dataInicial, "/", ""), ":", ""), " ", ""))
        ' This must come after _caminhoArquivo is set, because CriarArquivoPAF reads that path.
        _arquivoPAF = CriarArquivoPAF()

        GerarListaTabelasPaf()
        GerarListaNomeProgrmasPaf()
    End Sub

    ''' <summary>
    ''' This overload leaves product records, partial stock and evidence clearing at False and sets
    ''' only the version and the DAV flag.
    ''' </summary>
    Sub New(versao As String, dataIncial As String, dataFinal As String, davEmitido As Boolean)
        _versao = versao
        _dataFinal = dataFinal
        _dataInicial = dataIncial
        _davEmitido = davEmitido

        _dadosFilial = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarSqlBuscarDadosFilial())

        _impressoraECF = New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia).ObterImpressora(If(Cd_Impressora = "0", frm_Principal.codigoImpressoraRecuperado, Cd_Impressora))

        _caminhoArquivo = String.Format("{0}\PafEcf\{1}{2}{3}.txt",
                                        My.Application.Info.DirectoryPath,
                                        Nr_Codigo_Nacional_ECF,
                                        Right(Nr_Fabricacao, 14),
                                        Replace(Replace(Replace(_dataInicial, "/", ""), ":", ""), " ", ""))
        _arquivoPAF = CriarArquivoPAF()

        GerarListaTabelasPaf()
        GerarListaNomeProgrmasPaf()
    End Sub

    Private Function VerificarRegistros() As Boolean
        ' When the count is zero, the notice becomes the file's content and False is returned. The
        ' writer stays open here.
        If RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(RetornaSqlPesquisaRegistros()) = 0 Then
            _arquivoPAF.Write("Não há dados disponíveis para geração do arquivo eletrônico solicitado.")
            Return False
        End If
        Return True
    End Function

    Private Function CriarArquivoPAF() As Object
        ' The writer below opens in append mode, so an earlier file with the same name is deleted
        ' first. Otherwise a rerun would add to old content.
        If File.Exists(_caminhoArquivo) Then File.Delete(_caminhoArquivo)
        ' Encoding.UTF8 makes the writer emit a byte order mark at the start of the new empty
        ' file.
        Return New StreamWriter(_caminhoArquivo, True, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Each constructor calls this once, so the list holds no duplicates.
    ''' </summary>
    Private Sub GerarListaTabelasPaf()
        _tabelasPAF.Add("TBL_PDV")
        _tabelasPAF.Add("TBL_PDV_ITENS")
        _tabelasPAF.Add("TBL_PDV_IMPRESSORAS")
        _tabelasPAF.Add("TBL_MATERIAIS")
        _tabelasPAF.Add("TBL_MATERIAIS_ESTOQUE")
        _tabelasPAF.Add("TBL_ORCAMENTOS")
        _tabelasPAF.Add("TBL_ORCAMENTOS_ITENS")
        _tabelasPAF.Add("TBL_ORCAMENTOS_SERVICOS")
        _tabelasPAF.Add("TBL_ORDEM_SERVICO")
        _tabelasPAF.Add("TBL_ORDEM_SERVICO_ITENS")
        _tabelasPAF.Add("TBL_ORDEM_SERVICO_SERVICOS")
        _tabelasPAF.Add("TBL_PDV_REDUCAO_Z")
        _tabelasPAF.Add("TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS")
        _tabelasPAF.Add("TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN")
        _tabelasPAF.Add("TBL_PDV_MEIO_PAGAMENTO")
        _tabelasPAF.Add("TBL_PDV_DEMAIS_DOCUMENTOS")
        _tabelasPAF.Add("TBL_NOTAS_FATURAMENTO")
        _tabelasPAF.Add("TBL_NOTAS_FATURAMENTO_ITENS")
        _tabelasPAF.Add("TBL_NOTAS_EMITIDAS")
        _tabelasPAF.Add("TBL_NOTAS_EMITIDAS_ITENS")
        _tabelasPAF.Add("TBL_ORCAMENTOS_ITENS_LOG")
        _tabelasPAF.Add("TBL_AUDITORIA_DIARIA")
    End Sub

    Private Sub GerarListaNomeProgrmasPaf()
        _nomeProgramas.Add("PDV")
        _nomeProgramas.Add("Mivorio")
        _nomeProgramas.Add("Empresarial")
        _nomeProgramas.Add("Atualizador")
        _nomeProgramas.Add("SQLServerCEIP")
        _nomeProgramas.Add(".Net SqlClient Data Provider")
    End Sub

    ''' <summary>
    ''' This runs LimparEvidenciasRegistrosPAF without checking _limparEvidencias.
    ''' </summary>
    Public Sub AcionaAtalhoLimparEvidenciasPAF()
        LimparEvidenciasRegistrosPAF()
    End Sub

End Class
