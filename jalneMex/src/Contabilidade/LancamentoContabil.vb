Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports QAssinador
Imports System.Web.Services
Imports System.Text
Imports System.Text.RegularExpressions
Imports nMivorio.IntegracaoContabil.Contabilidade.Interface
Imports System.Xml.Serialization
Imports ADODB
Imports nMivorio.Utils.Criptografia
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports Mivorio.Empresarial.IntegracaoTributario
Imports nMivorio.Tools.IntegracaoContabil

Namespace Contabilidade
''' <summary>
''' Classe responsavel por executar as regras de negocio da integração contábil
''' </summary>
''' <remarks></remarks>
Partial Public Class LancamentoContabil
    Inherits nMivorio.IntegracaoContabil.Contabilidade.LancamentoCtbQE

#Region "Atributos"
    Private Nr_Registros As Long = 0
    Private t_inicioArquivo As Date
    Private t_fimArquivo As Date
    Private t_diferencaArquivo As TimeSpan
    Private Configuracao As New ConfiguracaoExportacaoCtb
    Private UtilizaPlanoPadraoContabil As Boolean = False

    Protected _repositorioEmpresarial As Mivorio.Empresarial.Repositorio.RepositorioBase
    Protected _repositorioFirebird As Mivorio.Empresarial.Repositorio.RepositorioBase
    Protected _utilitariosBusca As Mivorio.Empresarial.IntegracaoTributario.UtilitariosBusca

    ''' <summary>
    ''' These are the origin codes compared against Cd_Origem.
    ''' </summary>
    Private Const ORIGEM_CHEQUE As Integer = 0
    Private Const ORIGEM_NOTAFISCAL_SAIDA As Integer = 1
    Private Const ORIGEM_LANC_DIARIO_SAIDA As Integer = 2
    Private Const ORIGEM_LANC_DIARIO_ENTRADA As Integer = 3
    Private Const ORIGEM_TRANSFERENCIA As Integer = 4
    Private Const ORIGEM_SAIDA_BAIXA_CP As Integer = 5
    Private Const ORIGEM_ENTRA_BAIXA_CR As Integer = 6
    Private Const ORIGEM_SAIDA_BAIXA_CR_FAT As Integer = 9
    Private Const ORIGEM_NOTAFISCAL_ENTRADA As Integer = 30
    Private Const ORIGEM_OUTRASNOTAS_ENTRADA As Integer = 31
    Private Const ORIGEM_OUTRASNOTAS_SAIDA As Integer = 32
    Private Const ORIGEM_REQUISICAO As Integer = 51

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Overloads hides the base members with the same name; code that sees only the base type reads
    ''' the base members instead.
    ''' </summary>
    Public Overloads Property SqlPesq As String = String.Empty
    Public Overloads Property Formulario As String = String.Empty
#End Region

#Region "Construtor"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Contrustor utiliado para a obtencao do arquivo de lctos. contabeis
    ''' via QE.
    ''' </summary>
    ''' <param name="_SqlPesq">string: sql de consulta para pessoas juridicas.</param>
    ''' <param name="_Formulario">String: Formulario origem do lcto. contlbe.</param>
    ''' <remarks></remarks>
    Public Sub New(_SqlPesq As String, _Formulario As String)
        MyBase.New()
        Me.SqlPesq = _SqlPesq
        Me.Formulario = _Formulario
    End Sub
#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Obtem o plano padrao que a empresa filial utilizará para o sistema contabil.
    ''' </summary>
    ''' <param name="CodigoEmpresa">Inteiro: codigo da empresa.</param>
    ''' <param name="CodigoFilial">Inteiro: codigo da filial.</param>
    ''' <returns>Inteiro: codigo do plano padrao.</returns>
    ''' <remarks></remarks>
    Private Function ObterPlanoPadraoIntegracaoContabil(ByVal CodigoEmpresa As Integer, _
                                                        ByVal CodigoFilial As Integer) As Boolean

        ' The flag column is read through CBool, so it must hold a value convertible to Boolean.
        ' The method returns a flag, not a plan code.
        Return CBool(Busca_Campo_Tabela(GetType(LancamentoContabil).Name, _
                                        "X_PLANO_PADRAO_INTEGRACAO_CONTABIL", _
                                        "SEL_EMPRESAS_FILIAIS", _
                                        String.Concat("CD_EMPRESA = ", CodigoEmpresa, " AND ", _
                                                      "CD_FILIAL = ", CodigoFilial), _
                                        ""))

    End Function

    ''' <summary>
    ''' Obtem o numero do documento utilizado como identificador unico da entidade.
    ''' </summary>
    ''' <param name="CodigoEntidade">Inteiro: codigo da entidade.</param>
    ''' <returns>string: numero do docmento.</returns>
    ''' <remarks></remarks>
    Private Function ObterNrCpfCnpjEntidade(ByVal CodigoEntidade As Integer) As String

        ' The document number is returned as text, as Busca_Campo_Tabela gives it.
        Return Busca_Campo_Tabela(GetType(LancamentoContabil).Name, _
                                  "NR_CPFCNPJ", _
                                  "TBL_ENTIDADES", _
                                  String.Concat("CD_ENTIDADE = ", CodigoEntidade), _
                                  "")

    End Function

    ''' <summary>
    ''' Efetua a carga dos dados de um novo lcto. contbil a partir do objecto da classe
    ''' QE responsavel em capturar os dados do lcto. contabil.
    ''' </summary>
    ''' <returns>ILancamentoCtbQE: objeto com os dados do novo lcto. Contabil.</returns>
    ''' <remarks></remarks>
    Private Shared Function CarregarLancamento(ByVal NovoLancamento As ILancamentoCtbQE, _
                                               ByVal Lancamento As LancamentoContabil) As ILancamentoCtbQE

        Try
            ' Properties are copied one by one, so a property added to ILancamentoCtbQE stays
            ' unset in the copy until it is added here.
            NovoLancamento.Cd_Chave = Lancamento.Cd_Chave
            NovoLancamento.Cd_Conta_Credito = Lancamento.Cd_Conta_Credito
            NovoLancamento.Cd_Conta_Credito_Vinculada = Lancamento.Cd_Conta_Credito_Vinculada
            NovoLancamento.cdContaDebitoVinculada = Lancamento.cdContaDebitoVinculada
            NovoLancamento.Cd_Conta_Debito = Lancamento.Cd_Conta_Debito
            NovoLancamento.Cd_Empresa = Lancamento.Cd_Empresa
            NovoLancamento.Cd_Empresa_Mivorio = Lancamento.Cd_Empresa_Mivorio
            NovoLancamento.Cd_Entidade = Lancamento.Cd_Entidade
            NovoLancamento.Cd_Filial = Lancamento.Cd_Filial
            NovoLancamento.Cd_Filial_Mivorio = Lancamento.Cd_Filial_Mivorio
            NovoLancamento.Cd_Historico = Lancamento.Cd_Historico
            NovoLancamento.Cd_Historico_Vinculado = Lancamento.Cd_Historico_Vinculado
            NovoLancamento.Cd_Id = Lancamento.Cd_Id
            NovoLancamento.Cd_Item_Parcela = Lancamento.Cd_Item_Parcela
            NovoLancamento.Cd_Lancamento = Lancamento.Cd_Lancamento
            NovoLancamento.Cd_Origem = Lancamento.Cd_Origem
            NovoLancamento.Cd_Usuario = Lancamento.Cd_Usuario
            NovoLancamento.Cd_UsuarioAt = Lancamento.Cd_UsuarioAt
            NovoLancamento.Ds_Complemento = Lancamento.Ds_Complemento
            NovoLancamento.Ds_Complemento_Historico = Lancamento.Ds_Complemento_Historico
            NovoLancamento.Ds_Conta_Credito = Lancamento.Ds_Conta_Credito
            NovoLancamento.Ds_Conta_Debito = Lancamento.Ds_Conta_Debito
            NovoLancamento.Ds_Empresa = Lancamento.Ds_Empresa
            NovoLancamento.Ds_Entidade = Lancamento.Ds_Entidade
            NovoLancamento.Ds_Historico = Lancamento.Ds_Historico
            NovoLancamento.Ds_Referente = Lancamento.Ds_Referente
            NovoLancamento.Ds_Texto = Lancamento.Ds_Texto
            NovoLancamento.Dt_Atualizacao = Lancamento.Dt_Atualizacao
            NovoLancamento.Dt_Cadastro = Lancamento.Dt_Cadastro
            NovoLancamento.Dt_Lancamento = Lancamento.Dt_Lancamento
            NovoLancamento.Nr_Cheque = Lancamento.Nr_Cheque
            NovoLancamento.Nr_Documento = Lancamento.Nr_Documento
            NovoLancamento.Nr_Parcela = Lancamento.Nr_Parcela
            NovoLancamento.Nr_Parcelas = Lancamento.Nr_Parcelas
            NovoLancamento.Vl_Lancamento = Lancamento.Vl_Lancamento

            NovoLancamento.ValorCotacao = Lancamento.ValorCotacao
            NovoLancamento.Cotacao = Lancamento.Cotacao

            NovoLancamento.X_Ativo = Lancamento.X_Ativo
            NovoLancamento.X_Cheque = Lancamento.X_Cheque
            NovoLancamento.X_Complemento = Lancamento.X_Complemento
            NovoLancamento.X_Documento = Lancamento.X_Documento
            NovoLancamento.X_Entidade = Lancamento.X_Entidade
            NovoLancamento.X_Parcela = Lancamento.X_Parcela
            NovoLancamento.X_Usa_Observacao_Complemento = Lancamento.X_Usa_Observacao_Complemento
            NovoLancamento.X_Usa_Observacao_Complemento_Lancamento_Diario = Lancamento.X_Usa_Observacao_Complemento_Lancamento_Diario
            NovoLancamento.X_Usa_Observacao_Nota = Lancamento.X_Usa_Observacao_Nota
            NovoLancamento.X_Referente = Lancamento.X_Referente
            NovoLancamento.X_UtilizarSeparadorDados = Lancamento.X_UtilizarSeparadorDados
            NovoLancamento.ContaContabilDebitoImposto = Lancamento.ContaContabilDebitoImposto

        Catch Ex As Exception
            Dim st As StackTrace = New StackTrace(True)
            st = New StackTrace(Ex, True)
            Call Trata_Erros(Ex.Message & vbCrLf & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                             "Linha: " & st.GetFrame(0).GetFileLineNumber.ToString, GetType(LancamentoContabil).Name)
        End Try

        ' The object is returned even when copying stopped partway, so it may be only partly
        ' filled.
        Return NovoLancamento

    End Function

    ''' <summary>
    ''' Monta string SQL utilizado para obter a distribuição 
    ''' para cada centro de custo.
    ''' </summary>
    ''' <returns>String: SQL de pesquisa.</returns>
    ''' <remarks></remarks>
    Private Function CarregarSqlCentroCusto(Lancamento As ILancamentoCtbQE, LancamentoCredito As Boolean, NomeView As String) As String
        Dim strCondicao As String = ""

        ' Origin 9 has the same value as ORIGEM_SAIDA_BAIXA_CR_FAT. Here Cd_Lancamento is treated
        ' as a billing note code and swapped for the receivable entry that points to that note.
        If Lancamento.Cd_Origem = 9 Then
            Dim codigoLancamentoContaReceber As Integer = BuscarLancamentoContasAReceberNota(CInt(Lancamento.Cd_Lancamento))

            ' When the receivable lookup yields 0, the filter falls back to the entry's own
            ' Cd_Lancamento.
            strCondicao = String.Format("CD_LANCAMENTO = {0}",
                                        If(codigoLancamentoContaReceber = 0, Lancamento.Cd_Lancamento, codigoLancamentoContaReceber))
        Else
            strCondicao = String.Format("CD_LANCAMENTO = {0}", Lancamento.Cd_Lancamento)
        End If

        Dim strSql = New StringBuilder

        '############################################################################################################
        'Disponibilizado 11/09/2017
        'Ao utilizar apenas o código de lançamento, poderemos buscar informações erradas, visto que o mesmo já foi
        'baixado demais vezes sendo a primeira ou list com valores diferentes. Fazendo a distribuição o total, 
        'automaticamente estará errado.
        If Funcoes.Contains(Lancamento.Cd_Origem.ToString, ORIGEM_SAIDA_BAIXA_CP, ORIGEM_ENTRA_BAIXA_CR, ORIGEM_SAIDA_BAIXA_CR_FAT) Then
            ' For the settlement origins the same CD_LANCAMENTO can be settled several times with
            ' different values, so the filter is narrowed to the installment and item. Without
            ' this the distribution would sum every settlement and the total would no longer match
            ' the entry.
            strCondicao = String.Format("{0} And NR_PARCELA = {1} And CD_ITEM_PARCELA = {2}",
                                        strCondicao,
                                        Lancamento.Nr_Parcela,
                                        Lancamento.Cd_Item_Parcela)
        End If
        '############################################################################################################

        If X_DistribuirCentroCustoPlanoContasGerencial Then
            ' The account filter uses the side being exported: the credit account when
            ' LancamentoCredito is True, otherwise the debit account.
            Dim contaContabil As String =
                    If(LancamentoCredito, Lancamento.Cd_Conta_Credito, Lancamento.Cd_Conta_Debito)

            strCondicao = String.Format("{0} And CD_CONTA_CTB = {1}", strCondicao, ToLong(contaContabil))
        End If

        strSql.Append("SELECT CD_CENTRO_CUSTO, ")
        strSql.Append("       SUM(VL_CUSTO) AS VL_CUSTO, ")
        strSql.Append("       SUM(NR_PERCENTUAL) AS NR_PERCENTUAL ")
        strSql.Append(String.Format(" FROM {0} ", NomeView))
        strSql.Append(String.Format("WHERE {0} ", strCondicao))
        strSql.Append(" GROUP BY CD_CENTRO_CUSTO ")
        ' The cost center groups are kept only when the VL_CUSTO sum over all of them equals the entry value.
        ' The decimal comma is swapped for a dot so the SQL gets a numeric literal, e.g. 1234,56
        ' becomes 1234.56.
        strSql.Append(String.Format(" HAVING (SELECT SUM(VL_CUSTO) FROM {0} WHERE {1}) = {2}", NomeView, strCondicao, Lancamento.Vl_Lancamento.ToString.Replace(",", ".")))
        ' ORDER BY 2 sorts on the summed VL_CUSTO in ascending order, and this order sets the
        ' order of the XX lines in the file.
        strSql.Append(" ORDER BY 2 ")

        Return strSql.ToString
    End Function

    Private Function BuscarLancamentoContasAReceberNota(ByVal codigoNotaFiscal As Integer) As Integer
        Dim sql As String = String.Format("SELECT CD_LANCAMENTO FROM TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_FATURAMENTO = {0}", codigoNotaFiscal)

        ' A 0 result is what triggers the fallback to the entry's own code in
        ' CarregarSqlCentroCusto.
        Return retornarValorConsulta(sql, 0)
    End Function

    ''' <summary>
    ''' Procedimento utilizado para retirar o estrangeiro da chave do lançamento contabil.
    ''' </summary>
    ''' <param name="Chave"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExtrairChaveDoLancamento(ByVal Chave As Object) As String

        'Instanciar um objecto do tipo string para receber
        'o objecto chave.
        Dim str As String = Chave.ToString()

        'Definir as opçoes de substituiçao.
        Dim options As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
                                                                     System.Text.RegularExpressions.RegexOptions.Multiline

        ' The greedy first group swallows everything up to the last underscore, so only the text
        ' after it is kept, e.g. "AB_12_345" gives "345". Text without an underscore comes back
        ' unchanged. With Multiline each line is handled separately.
        Dim regexString As String = "(.*_)(.*)"
        Dim replaceString As String = "$2"
        Dim regex As System.Text.RegularExpressions.Regex = _
            New System.Text.RegularExpressions.Regex(regexString, options)

        'Instanciar string para retorno.
        Dim tmp As String = String.Empty

        Try
            ' When the replace fails, the error is reported and an empty string is returned.
            tmp = regex.Replace(str, replaceString)

        Catch ex As ArgumentException

            Dim st As StackTrace = New StackTrace(True)
            st = New StackTrace(ex, True)

            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza Do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                             "Linha " & st.GetFrame(0).GetFileLineNumber.ToString, GetType(LancamentoContabil).Name)
        End Try

        'Retornar chave.
        Return tmp
    End Function

    ''' <summary>
    ''' Procedimento utilizado para obter a chave do lancamento
    ''' to integrar via Mivorio Tributario.
    ''' </summary>
    ''' <param name="Lancamento">nMivorio.IntegracaoContabil.IntegracaoCtb: Lcto a ser integrado.</param>
    ''' <returns>String: chave do lctos. contabeis.</returns>
    ''' <remarks></remarks>
    Private Function AtualizarChaveDaIntegracao(Lancamento As nMivorio.IntegracaoContabil.IntegracaoCtb) As String

        ' Values are concatenated straight into the statement, so ChaveLctoCtb must be numeric
        ' text. The row is matched by company, branch and CD_ID.
        Return "UPDATE TBL_CONTABIL_LANCAMENTOS_CTB " & _
               "Set CD_CHAVE = " & Lancamento.ChaveLctoCtb & " " & _
               "WHERE CD_EMPRESA = " & Lancamento.DadosDoLancamento.Cd_Empresa & " And " & _
               "CD_FILIAL = " & Lancamento.DadosDoLancamento.Cd_Filial & " And " & _
               "CD_ID = " & Lancamento.DadosDoLancamento.Cd_Id

    End Function

    ''' <summary>
    ''' Procedimento utilizado para obter os lancamentos
    ''' contabeis da genexus.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ObterLancamentosContabeisQE(ListaDeLancamentos As List(Of LancamentoContabil)) As nMivorio.IntegracaoContabil.LctoCtbQE

        Dim LctoCtb As New nMivorio.IntegracaoContabil.LctoCtbQE

        Try
            'Carregar objecto com lancamentos.
            LctoCtb.Dobrados = LancamentosDobrados(ListaDeLancamentos)
            LctoCtb.Creditos = LancamentosDeCreditos(ListaDeLancamentos)
            LctoCtb.Debitos = LancamentosDeDebitos(ListaDeLancamentos, False)

        Catch ex As Exception
            Dim st As StackTrace = New StackTrace(True)
            st = New StackTrace(ex, True)

            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza Do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                             "Linha " & st.GetFrame(0).GetFileLineNumber.ToString, GetType(LancamentoContabil).Name)

        End Try

        Return LctoCtb

    End Function

    ''' <summary>
    ''' Procedimento utilizado para determinar a proxima chave contabil
    ''' do lanctos. contabil.
    ''' </summary>
    ''' <param name="CodigoEmpresa"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ObterChaveDoLancamento(CodigoEmpresa As String) As Integer

        Dim obj As Object = Nothing
        Dim Valor As Long = 0

        Try
            'Tentar obter o proximo codigo chave
            obj = Get_Max_Lcto_Ctb_Firebird(CLng(CodigoEmpresa))

            ' When there is no maximum or the maximum is "0", the key starts at 1. Otherwise the
            ' returned value is used as it is, with no increment here.
            If IsNothing(obj) OrElse "0".Equals(obj.ToString) Then
                Valor = 1
            Else
                Valor = Convert.ToInt64(obj)
            End If
        Catch ex As Exception
            Dim st As StackTrace = New StackTrace(True)
            st = New StackTrace(ex, True)

            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza Do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                             "Linha " & st.GetFrame(0).GetFileLineNumber.ToString, GetType(LancamentoContabil).Name)
        End Try

        'Retornar codigo do proximo lanctos. contabil.
        Return CInt(Valor)

    End Function

    ''' <summary>
    ''' Determina a origem de possiveis erros ocorridos durante a execucao 
    ''' de integracao contabil listada pelo sistema QT.
    ''' </summary>
    ''' <param name="Erro">String: erro processado durante a execucao da integracao contabil.</param>
    ''' <param name="Lcto">nMivorio.IntegracaoContabil.IntegracaoCtb: objeto com dados do lctos. contabil.</param>
    ''' <returns>String: origem do erro.</returns>
    ''' <remarks></remarks>
    Private Function ObterOrigemErro(Erro As String,
                                     Lcto As nMivorio.IntegracaoContabil.IntegracaoCtb) As Object

        Dim Origem As String = String.Empty
        Dim Trecho As String = String.Empty

        Try
            ' The pattern captures the quoted name starting with CONTACTB and the text after it up
            ' to the last digit. The first run of digits in that text is reported as the account
            ' number. When nothing matches, Trecho is empty and Origem stays empty.
            Trecho = Regex.Match(Erro, "(\" & Chr(34) & "CONTACTB.*\" & Chr(34) & ")(.*\d+)").Value

            If Trecho.Contains("CONTACTBCRED") Then
                Origem = String.Format("Empresa {0}; " & _
                                       "Filial: {1}; " & _
                                       "Código do Lançamento: {2}; " & _
                                       "Número de Documento: {3}; " & _
                                       "Identificação do Lançamento: {4}; " & _
                                       "Conta Contábil de Crédito Nr: {5} - {6}",
                                       Lcto.DadosDoLancamento.Cd_Empresa,
                                       Lcto.DadosDoLancamento.Cd_Filial,
                                       Lcto.CodigoLancamento,
                                       Lcto.DadosDoLancamento.Nr_Documento,
                                       Lcto.DadosDoLancamento.Cd_Id,
                                       Regex.Match(Trecho, "(\d+)").Value,
                                       Lcto.DsContaCtbCred)

            ElseIf Trecho.Contains("CONTACTBDEB") Then
                Origem = String.Format("Empresa {0}; " & _
                                       "Filial: {1}; " & _
                                       "Código do Lançamento: {2}; " & _
                                       "Número de Documento: {3}; " & _
                                       "Identificação do Lançamento: {4}; " & _
                                       "Conta Contábil de Débito Nr: {5} - {6}",
                                       Lcto.DadosDoLancamento.Cd_Empresa,
                                       Lcto.DadosDoLancamento.Cd_Filial,
                                       Lcto.CodigoLancamento,
                                       Lcto.DadosDoLancamento.Nr_Documento,
                                       Lcto.DadosDoLancamento.Cd_Id,
                                       Regex.Match(Trecho, "(\d+)").Value,
                                       Lcto.DsContaCtbDeb)
            End If

        Catch ex As ArgumentException
            Dim st As StackTrace = New StackTrace(True)
            st = New StackTrace(ex, True)

            Call Trata_Erros(ex.Message & vbCrLf & _
                             "Natureza do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                             "Linha " & st.GetFrame(0).GetFileLineNumber.ToString, GetType(LancamentoContabil).Name)
        End Try

        ' Only a String is ever returned, even though the declared type is Object.
        Return Origem

    End Function

    ''' <summary>
    ''' Procedimento utilizado para determinar o total de 
    ''' lancamentos contabeis.
    ''' </summary>
    ''' <param name="Integracao">Ojeto que contem os lancamentos.</param>
    ''' <returns>Inteiro: total de lancamentos contabeis.</returns>
    ''' <remarks></remarks>
    Private Function TotalLancamentos(Integracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb),
                                      CodigoLcto As Integer,
                                      Optional ByVal Tipo As String = "") As Integer

        'Instanciar objecto para contagem de registros.
        Dim Total As Integer = 0

        'Percorrer registros
        For Each Lcto As nMivorio.IntegracaoContabil.IntegracaoCtb In Integracao

            'informar qual lancamento a ser contabilizado
            If Tipo = String.Empty Then
                If Lcto.DadosDoLancamento.Cd_Lancamento = CodigoLcto Then
                    Total = Total + 1
                End If

            ElseIf Tipo = "C" Then
                ' This uses And, not AndAlso, so both tests always run. Only entries whose credit
                ' account is numeric are counted.
                If Lcto.DadosDoLancamento.Cd_Lancamento = CodigoLcto And IsNumeric(Lcto.DadosDoLancamento.Cd_Conta_Credito) Then
                    Total = Total + 1
                End If

            ElseIf Tipo = "D" Then
                ' Only entries whose debit account is numeric are counted. Any Tipo other than "",
                ' "C" or "D" gives 0.
                If Lcto.DadosDoLancamento.Cd_Lancamento = CodigoLcto And IsNumeric(Lcto.DadosDoLancamento.Cd_Conta_Debito) Then
                    Total = Total + 1
                End If
            End If

        Next

        'retornar total de lctos.
        Return Total

    End Function

    ''' <summary>
    ''' Procedimento responsavel por efetuar a integracao contabil via string
    ''' processada a partir do structure base do sistema e exportada para um arquivo
    ''' texto no padrao do Mivorio Tributario. Este arquivo sera lido via importador de
    ''' lancamentos contabeis a partir do registro XX.
    ''' </summary>
    ''' <param name="Lancamento"></param>
    ''' <returns>Arquivo de integracao contabil.</returns>
    ''' <remarks>Lcto que nao possuem lctos. de xx, nao serao processados pois a contabilidade
    ''' e gerada via lctos. distribuidos, para cada lcto custei..</remarks>
    Private Function ProcessarIntegracaoContabilViaArquivoRegistroXX(Lancamento As ILancamentoCtbQE,
                                                                     ConsultaSQL As String) As StringBuilder

        'Criar objecto para retorno.
        Dim SbConteudo As New StringBuilder

        'Instanciar objectos.
        Dim RsCentroDeCusto As New Recordset()

        Try
            'Atualizar status
            st_Status.Text = "Aguarde... Transferências - " & "[Custos]."
            ' DoEvents lets the status label repaint, and it also lets other queued UI events run
            ' in the middle of the export.
            Application.DoEvents()

            'Determinar tipo de valor para XX.
            '"3"  : 'Vendas de produtos
            '"7"  : 'Transferência entre empresas
            '"5"  : 'Saldo de Contas á Pagar
            '"1"  : 'Nota de Entrada
            '"32" : 'Outras Entradas
            Dim SQL As String
            Dim TipoValor As String

            ' Origins 3, 7, 5, 1 and 32 produce "-1" (debit); every other origin produces "1"
            ' (credit).
            If Contains(Lancamento.Cd_Origem.ToString, 3, 7, 5, 1, 32) Then
                'Debito
                TipoValor = "-1"
            Else
                'Credito
                TipoValor = "1"
            End If

            'Consultar custos.
            With RsCentroDeCusto
                .ActiveConnection = CnBanco
                ' A client-side cursor is needed so RecordCount is known up front; the loop below
                ' relies on it instead of testing EOF.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' A TipoValor of "-1" passes True as LancamentoCredito, so debit-valued lines
                ' filter by the credit account when the managerial chart distribution is on.
                SQL = CarregarSqlCentroCusto(Lancamento, TipoValor = "-1", ConsultaSQL)
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then
                    Dim VL_CUSTO As Decimal

                    ' The loop runs exactly RecordCount times with one MoveNext per pass, so every
                    ' row is read once.
                    For Contador As Long = 1 To .RecordCount

                        VL_CUSTO = CDec(.Fields("VL_CUSTO").Value)

                        ' A line break is written only between lines, so the block never starts or
                        ' ends with a newline.
                        If Not String.IsNullOrEmpty(SbConteudo.ToString) Then SbConteudo.AppendLine()

                        ' Each line is "XX;type;center;value;" with a trailing semicolon and two
                        ' decimals. Format$ follows the current culture, and the Replace turns a
                        ' dot into a comma either way, e.g. 1234.5 becomes "1234,50".
                        SbConteudo.Append(String.Format("XX;{0};{1};{2};",
                                                        TipoValor,
                                                        .Fields("CD_CENTRO_CUSTO").Value.ToString,
                                                        Replace(Format$(VL_CUSTO, "0.00"), ".", ",")))

                        'Predecessor
                        .MoveNext()
                    Next
                End If
            End With

        Catch Ex As Exception
            ' The error is logged rather than rethrown, so the caller gets whatever lines were
            ' built before the failure.
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            ' Both figures are totals of the same span, e.g. 90 seconds shows as "1.500000 minutos
            ' e 90.000000 segundos".
            Dim str_TempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"
            Call Gravar_Log_Exportacao(True, _
                                       Ds_Nome_Arquivo_Log, _
                                       frm_Integracao_Mivorio_Tributario.TreeView, _
                                       Ex.Message, _
                                       System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                       "Inicio: " & t_inicioArquivo.ToString & _
                                       "  Fim: " & t_fimArquivo.ToString & _
                                       " Tempo Decorrido: " & str_TempoDecorrido, _
                                       False)
        Finally

            ' Close is called only on an open recordset, because ADO raises an error when closing
            ' one that is already closed.
            If RsCentroDeCusto.State = ObjectStateEnum.adStateOpen Then
                RsCentroDeCusto.Close()
            End If
            RsCentroDeCusto = Nothing

        End Try

        Return SbConteudo

    End Function
#End Region

End Class

End Namespace
