Imports System.Reflection
Imports FirebirdSql.Data.FirebirdClient
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial.DBO

Namespace Contabilidade

    Partial Public Class LancamentoContabil
        Inherits nMivorio.IntegracaoContabil.Contabilidade.LancamentoCtbQE

#Region "Metodos Auxiliares para a integração contábil"


#Region "Integração Contábil"

        'Rotina Utilizada no Contexto de Integração com a Contabilidade
        Private Shared Function ConverterLctoCtbQEParaIntegracaoCtb(Lancamento As nMivorio.IntegracaoContabil.Contabilidade.Interface.ILancamentoCtbQE) As IntegracaoCtb
            Dim LancamentoCTBQE As New IntegracaoCtb()
            ' Read again for every converted entry. When the company has no configuration row, the
            ' default False applies and the service-invoice lookup below is skipped.
            Dim CtrlNotaFiscal = Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_WEBSERVICE_DOCUMENTO_NFSE FROM TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}", False, False)
            ' Stays 0 unless the service-invoice lookup runs and finds a number. It is also passed
            ' to ObterComplementoHistorico, so that method sees 0 when no invoice number was used.
            Dim CdNotaFiscal As Integer = 0

            Try
                ' CType to the concrete class throws InvalidCastException for any other
                ' ILancamentoCtbQE implementation. The Catch handles it, and an almost empty
                ' record is still returned.
                LancamentoCTBQE.DadosDoLancamento = CType(Lancamento, nMivorio.IntegracaoContabil.Contabilidade.LancamentoCtbQE)

                'verifica se o lançamento é de um movimento financeiro verificando seu campo Cd_Origem
                If Lancamento.Cd_Origem <> 0 Or Lancamento.X_Cheque = True Then

                    'busca os dados da origem do lançamento
                    LancamentoCTBQE.OrigemDoLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemLctoCtbQE.ObterOrigem(Lancamento.Cd_Origem)

                    ''monta a chave de origem, que é a origem da qual o lançamento veio, sempre ilustrado por As iniciais QEMP 
                    'no inicio da string, depois temos as iniciais da tabela de origem seguida pela chave primária desta tabela
                    LancamentoCTBQE.ChaveOrigem = "QEMP_" & LancamentoCTBQE.OrigemDoLancamento.Abreviacao & "_" & Lancamento.Cd_Id
                End If

                LancamentoCTBQE.CodigoLancamento = Lancamento.Cd_Lancamento 'Codigo do lançamento
                LancamentoCTBQE.CodigoEmpresa = Lancamento.Cd_Empresa_Mivorio 'Codigo Empresa da Integração
                LancamentoCTBQE.CodigoEstab = Lancamento.Cd_Filial_Mivorio  'Codigo Filial da Integração
                LancamentoCTBQE.DataLctoCtb = Lancamento.Dt_Lancamento 'Data do Lançamento
                ' An empty or missing document number is stored as DBNull.Value, not as an empty
                ' string.
                LancamentoCTBQE.NumeroDcto = If(String.IsNullOrEmpty(Lancamento.Nr_Documento), DBNull.Value, Lancamento.Nr_Documento) 'Numero do documento do lançamento

                ' For these origin codes the service-invoice number never replaces the document
                ' number.
                Dim OrigensSemNfse As New List(Of Integer) From {2, 3, 5, 30, 31, 32}

                ' Runs only when the company flag is on and the origin is not excluded above.
                If CtrlNotaFiscal AndAlso Not OrigensSemNfse.Contains(Lancamento.Cd_Origem) Then
                    CdNotaFiscal = Funcoes.retornarValorConsulta(Of Integer)($"SELECT NR_NUMERO_NFSE FROM TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = {Lancamento.Cd_Lancamento}", 0, False)
                    ' A lookup that returns 0 (no row) keeps the document number from above. If
                    ' NR_NUMERO_NFSE is 1234, NumeroDcto becomes the Integer 1234 instead of the
                    ' string number.
                    LancamentoCTBQE.NumeroDcto = If(CdNotaFiscal > 0, CdNotaFiscal, LancamentoCTBQE.NumeroDcto)
                End If

                'Verifica se o cadastro de historico utiliza as espécies como opção e seta a espécie de acordo com a existente 
                'na tabela de origem, caso tenha origem da mesma
                If VerificarEspecieHistorico(Lancamento.Cd_Historico) Then
                    ' Origins not handled in BuscarEspecieLancamento return Nothing here. Especie
                    ' keeps its default when the history does not use species.
                    LancamentoCTBQE.Especie = BuscarEspecieLancamento(Lancamento.Cd_Lancamento, Lancamento.Cd_Origem)
                End If

                LancamentoCTBQE.ContaCtbDeb = If(String.IsNullOrEmpty(Lancamento.Cd_Conta_Debito), DBNull.Value, Lancamento.Cd_Conta_Debito) 'Conta contábil a debito da empresa de destino
                LancamentoCTBQE.DsContaCtbDeb = Lancamento.Ds_Conta_Debito 'Descrição da Conta contábil a debito da empresa de destino
                LancamentoCTBQE.ContaCtbCred = If(String.IsNullOrEmpty(Lancamento.Cd_Conta_Credito), DBNull.Value, Lancamento.Cd_Conta_Credito) 'Conta contábil a credito da empresa de destino
                LancamentoCTBQE.DsContaCtbCred = Lancamento.Ds_Conta_Credito 'Descrição da Conta contábil a credito da empresa de destino
                ' The linked history is used only when it is numeric. IIf evaluates both arguments
                ' before choosing one.
                LancamentoCTBQE.CodigoHistCtb = IIf(IsNumeric(Lancamento.Cd_Historico_Vinculado), Lancamento.Cd_Historico_Vinculado, Lancamento.Cd_Historico) 'Codigo do histórico contábil da empresa de destino
                LancamentoCTBQE.ComplHist = ObterComplementoHistorico(Lancamento, CdNotaFiscal) 'Complementação do historico
                LancamentoCTBQE.ValorLctoCtb = Lancamento.Vl_Lancamento 'Valor do lancamento
                LancamentoCTBQE.CodigoUsuario = Lancamento.Cd_Usuario 'Codigo do usuário
                LancamentoCTBQE.contaCreditoVinculada = Lancamento.Cd_Conta_Credito_Vinculada 'Seta a conta credito vinculada na empresa de origem
                LancamentoCTBQE.contaDebitoVinculada = Lancamento.cdContaDebitoVinculada 'Seta a conta débito vinculada na empresa de origem

            Catch ex As Exception
                ' The line number comes from frame 0 of the exception trace. It is 0 when no debug
                ' symbols are available.
                Dim trace = New StackTrace(True)
                trace = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString, GetType(LancamentoContabil).Name)
            End Try

            ' Also reached after an exception, so the record may be only partly filled.
            Return LancamentoCTBQE
        End Function

        ''' <summary>
        ''' Origin codes are matched as strings. The lancamento argument is the key of whichever
        ''' table the origin points to: CD_ENTRADA for "30" and CD_NOTA for "32". Any unmatched
        ''' origin or any error returns Nothing.
        ''' </summary>
        Public Shared Function BuscarEspecieLancamento(lancamento As String, origem As String) As String
            Try

                Dim sb As New StringBuilder

                Select Case origem
                    Case "1"
                        sb.AppendLine("SELECT DS_ESPECIE_NF FROM TBL_NOTAS_FATURAMENTO")
                        sb.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_NOTAS_FATURAMENTO.CD_SERIE = TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE")
                        sb.AppendLine($"WHERE CD_LANCAMENTO = {lancamento}")

                        ' Nothing when no row matches.
                        Return Funcoes.retornarValorConsulta(Of String)(sb.ToString, Nothing, False)

                    Case "3"
                        Return Funcoes.retornarValorConsulta(Of String)($"SELECT DS_ESPECIE FROM TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO = {lancamento}", Nothing, False)

                    Case "30"
                        Return Funcoes.retornarValorConsulta(Of String)($"SELECT DS_ESPECIE FROM TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = {lancamento}", Nothing, False)

                    Case "32"
                        'Nota emitida via WMS
                        sb.AppendLine("SELECT DS_ESPECIE_NF FROM TBL_NOTAS_EMITIDAS")
                        sb.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS ON TBL_NOTAS_EMITIDAS.CD_SERIE_NF = TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE")
                        sb.AppendLine($"WHERE CD_NOTA = {lancamento}")

                        Return Funcoes.retornarValorConsulta(Of String)(sb.ToString, Nothing, False)

                    Case "7", "6"
                        Return Funcoes.retornarValorConsulta(Of String)($"SELECT DS_ESPECIE FROM TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = {lancamento}", Nothing, False)

                    Case "8", "5"
                        Return Funcoes.retornarValorConsulta(Of String)($"SELECT DS_ESPECIE FROM TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_LANCAMENTO = {lancamento}", Nothing, False)

                End Select

            Catch ex As Exception
                Dim trace = New StackTrace(True)
                trace = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString, GetType(LancamentoContabil).Name)
            End Try
        End Function

        ''' <summary>
        ''' Verifica se o cadastro de historico utiliza as espécies como opção
        ''' </summary>
        Public Shared Function VerificarEspecieHistorico(cd_historico As String) As Boolean
            ' False when the history has no row.
            Return Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_ESPECIE FROM TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = {cd_historico}", False, False)
        End Function

        ''' <summary>
        ''' Verifica se o cadastro de historico utiliza o separador
        ''' </summary>
        Public Shared Function VerificarSeparador(cd_historico As String) As Boolean
            Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)($"SELECT X_UTILIZAR_SEPARADOR_DADOS FROM TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = {cd_historico}")
        End Function

        ''' <param name="Lancamentos">Nesta lista deve está os lançamentos desmembrados </param>
        ''' <param name="CaminhoPasta">Recebe o caminho do diretório onde o arquivo será gerado</param>
        ''' <param name="NomeArquivo">Recebe o nome do arquivo com a extenção</param>
        ''' <param name="ConsultaSQL">Recebe a consulta SQL para a busca do extenso</param>
        ''' <param name="DesdobrarCentroDeCustos">Quando True, desdobra os rateios de Centro de Custos</param>
        ''' <param name="GerarArquivo">Verifica se o arquivo deve ser gerado ou somente gerar o LctoCTBQE</param>
        Private Shared Function GerarLancamentosIntegracaoContabil(
            Lancamentos As LctoCtbQE,
            Optional CaminhoPasta As String = "",
            Optional NomeArquivo As String = "",
            Optional ConsultaSQL As String = "",
            Optional ByVal DesdobrarCentroDeCustos As Boolean = False,
            Optional GerarArquivo As Boolean = False) As List(Of IntegracaoCtb)

            ' Filled in this order: dobrados, then credits, then debits. This unsorted list is
            ' what the function returns.
            Dim ListaDeLancamentosVO As New List(Of IntegracaoCtb)
            Dim listaOrdenada As List(Of IntegracaoCtb) = New List(Of IntegracaoCtb)()
            ' An instance is created only because ProcessarIntegracaoContabil is called on an
            ' instance.
            Dim ProcessarDefatura As New LancamentoContabil()

            ' A failure inside one conversion is caught by ConverterLctoCtbQEParaIntegracaoCtb, so
            ' the loops go on. Failures in processing are caught here.
            Try
                'Porcessa as Parcelas dobradas
                For Each P As nMivorio.IntegracaoContabil.Contabilidade.Interface.ILancamentoCtbQE In Lancamentos.Dobrados
                    ListaDeLancamentosVO.Add(ConverterLctoCtbQEParaIntegracaoCtb(P))
                Next

                'Porcessa as parcelas de credito
                For Each P As nMivorio.IntegracaoContabil.Contabilidade.Interface.ILancamentoCtbQE In Lancamentos.Creditos
                    ListaDeLancamentosVO.Add(ConverterLctoCtbQEParaIntegracaoCtb(P))
                Next

                'Porcessa as parcelas de debito
                For Each P As nMivorio.IntegracaoContabil.Contabilidade.Interface.ILancamentoCtbQE In Lancamentos.Debitos
                    ListaDeLancamentosVO.Add(ConverterLctoCtbQEParaIntegracaoCtb(P))
                Next

                ' With no entries nothing is processed, and an empty list is returned.
                If ListaDeLancamentosVO.Count > 0 AndAlso Not IsNothing(ListaDeLancamentosVO) Then
                    ' OrderBy is stable, so entries that share a CodigoLancamento keep the order
                    ' dobrados, credits, debits.
                    listaOrdenada = ListaDeLancamentosVO.OrderBy(Function(i) i.CodigoLancamento).ToList

                    ' False sends the entries straight to processing. True uses the overload that
                    ' also receives the folder, file name and SQL query for the exported file.
                    If GerarArquivo = False Then
                        ProcessarDefatura.ProcessarIntegracaoContabil(listaOrdenada, DesdobrarCentroDeCustos)

                    Else
                        ProcessarDefatura.ProcessarIntegracaoContabil(listaOrdenada, CaminhoPasta, NomeArquivo, ConsultaSQL, DesdobrarCentroDeCustos, GerarArquivo)
                    End If
                End If


            Catch ex As Exception
                Dim trace = New StackTrace(True)
                trace = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString, GetType(LancamentoContabil).Name)
            End Try

            ' Returned even when processing failed.
            Return ListaDeLancamentosVO

        End Function

        Private Shared Function IntegrarWebServiceCtaCtbDetalhamento() As Boolean
            ' Stays False when the lookup throws.
            Dim Resultado As Boolean = False

            Try
                Resultado = Funcoes.Busca_Campo_Tabela(GetType(LancamentoContabil).Name,
                                                    "X_WEBSERVICE_CONTA_CONTABIL_DETALHAMENTO",
                                                    "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & Variaveis.Codigo_Empresa, "")
            Catch ex As Exception
                Dim trace = New StackTrace(True)
                trace = New StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & trace.GetFrame(0).GetFileLineNumber().ToString, GetType(LancamentoContabil).Name)
            End Try

            Return Resultado
        End Function

#End Region

#End Region

    End Class

End Namespace
