' Sends subsets of accounting entries, chosen by origin code, into integration generation, and
' builds the free-text history complement that goes with an entry. Each Integrar method keeps only
' the entries whose Cd_Origem matches one origin, converts them with ObterLancamentosContabeisQE,
' and hands them to GerarLancamentosIntegracaoContabil. ObterComplementoHistorico builds one
' string from the entry's flags and fields, joined by a separator and cut to 300 characters. It
' calls three private helpers: Busca_Observacao_Baixa and Busca_Numero_Cheque_Origem query the
' shared ADO connection in Variaveis.CnBanco, and BuscaObservacaoNotaFiscal loads the note entity
' through a repository.
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities.Faturamento.NotaCompra
Imports Mivorio.Empresarial.Entities.Faturamento.NotaFiscal
Imports Mivorio.Empresarial.Entities.Faturamento.OutrasNotas
Imports Mivorio.Empresarial.Entities.Contabilidade
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Financeiro

Namespace Contabilidade
    Partial Public Class LancamentoContabil
        Inherits LancamentoCtbQE

        ''' <summary>
        ''' Keeps only the entries whose origin is ORIGEM_TRANSFERENCIA; every other entry in the
        ''' list is ignored. An empty filtered list is still passed on. Any exception is reported
        ''' through Trata_Erros and not rethrown, so the caller cannot tell whether the integration
        ''' ran.
        ''' </summary>
        Public Shared Sub IntegrarTransferenciasEntreContasCorrentes(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)
            Dim Lancamentos_Transferencia = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_TRANSFERENCIA).ToList)

            Dim LC As nMivorio.IntegracaoContabil.LctoCtbQE = New nMivorio.IntegracaoContabil.LctoCtbQE
            Dim LancamentosImportarIntegracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
            LancamentosImportarIntegracao = New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)

            Try

                ' Each Integrar method in this file passes the same three empty strings and a
                ' final False; only the origin filter differs between them.
                GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(Lancamentos_Transferencia), "", "", "", DesdobrarCentroDeCustos, False)

            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                ' The trace is rebuilt from the exception so that frame 0 is the frame that threw.
                ' GetFileLineNumber returns 0 when no debug symbols are loaded, so the reported
                ' "Linha" can read 0.
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
        End Sub
        ''' <summary>
        ''' Works like the transfer integration, but keeps the entries with origin
        ''' ORIGEM_REQUISICAO.
        ''' </summary>
        Public Shared Sub IntegrarRequisicaoContabilizacao(Lancamentos As List(Of LancamentoContabil), Optional DesdobrarCentroDeCustos As Boolean = False)
            Dim Lancamentos_Contabilizados = New List(Of LancamentoContabil)(Lancamentos.Where(Function(lcto) lcto.Cd_Origem = ORIGEM_REQUISICAO).ToList)

            Dim LC As nMivorio.IntegracaoContabil.LctoCtbQE = New nMivorio.IntegracaoContabil.LctoCtbQE
            Dim LancamentosImportarIntegracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)
            LancamentosImportarIntegracao = New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)

            Try

                GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(Lancamentos_Contabilizados), "", "", "", DesdobrarCentroDeCustos, False)

            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Filters on the literal origin code 99 rather than on a named constant; the integration
        ''' call and error handling match the methods above.
        ''' </summary>
        Public Shared Sub IntegrarImplantacaoSaldoInicial(lancamentos As List(Of LancamentoContabil), Optional desdobrarCentroDeCustos As Boolean = False)
            Dim lancamentosSaldoInicialOrigem As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(lancamentos.Where(Function(lcto) lcto.Cd_Origem = 99).ToList)

            Dim lc As nMivorio.IntegracaoContabil.LctoCtbQE = New nMivorio.IntegracaoContabil.LctoCtbQE
            Dim lancamentosImportarIntegracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb) = New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)

            Try
                GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(lancamentosSaldoInicialOrigem), "", "", "", desdobrarCentroDeCustos, False)
            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Filters on the literal origin code 200 and otherwise works like the other Integrar
        ''' methods.
        ''' </summary>
        Public Shared Sub IntegrarCTe(lancamentos As List(Of LancamentoContabil), Optional desdobrarCentroDeCustos As Boolean = False)
            Dim lancamentosCte As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(lancamentos.Where(Function(lcto) lcto.Cd_Origem = 200).ToList)

            Dim lc As nMivorio.IntegracaoContabil.LctoCtbQE = New nMivorio.IntegracaoContabil.LctoCtbQE
            Dim lancamentosImportarIntegracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb) = New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)

            Try
                GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(lancamentosCte), "", "", "", desdobrarCentroDeCustos, False)
            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Filters on the literal origin code 201 and otherwise works like the other Integrar
        ''' methods.
        ''' </summary>
        Public Shared Sub IntegrarOrdemProducao(lancamentos As List(Of LancamentoContabil), Optional desdobrarCentroDeCustos As Boolean = False)
            Dim lancamentosOrdemProd As List(Of LancamentoContabil) = New List(Of LancamentoContabil)(lancamentos.Where(Function(lcto) lcto.Cd_Origem = 201).ToList)

            Dim lc As nMivorio.IntegracaoContabil.LctoCtbQE = New nMivorio.IntegracaoContabil.LctoCtbQE
            Dim lancamentosImportarIntegracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb) = New List(Of nMivorio.IntegracaoContabil.IntegracaoCtb)

            Try
                GerarLancamentosIntegracaoContabil(ObterLancamentosContabeisQE(lancamentosOrdemProd), "", "", "", desdobrarCentroDeCustos, False)
            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try
        End Sub

        ''' <summary>
        ''' Picks where to read the note observation from, based on the entry's origin, and always
        ''' uses Cd_Lancamento converted to Int32 as the note key. Purchase-entry and sale-exit
        ''' notes give their observation only when the entry's accounting history has
        ''' ComplementoNotaFiscal set. Other-notes entries in either direction always give it. Every
        ''' other origin returns Nothing. An exception thrown here is caught in
        ''' ObterComplementoHistorico, which then returns what it had built before this step,
        ''' without the 300-character cut.
        ''' </summary>
        Private Shared Function BuscaObservacaoNotaFiscal(lctoCtb As LancamentoCtbQE) As String
            Dim repositorio As New Mivorio.Empresarial.Repositorio.Contabilidade.ContabilidadeRepositorio(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
            Select Case lctoCtb.Cd_Origem
                Case ORIGEM_NOTAFISCAL_ENTRADA
                    If repositorio.ObterHistoricoContabilPorCodigo(lctoCtb.Cd_Historico).ComplementoNotaFiscal Then
                        Dim nota As NotaCompra = (repositorio.ObterEntidade(Of NotaCompra)(Convert.ToInt32(lctoCtb.Cd_Lancamento)))
                        Return nota.Observacao.Trim
                    End If
                    Return Nothing
                Case ORIGEM_NOTAFISCAL_SAIDA
                    If repositorio.ObterHistoricoContabilPorCodigo(lctoCtb.Cd_Historico).ComplementoNotaFiscal Then
                        Dim nota As Mivorio.Empresarial.Entities.Faturamento.NotaFiscal.NotaFiscal = repositorio.ObterEntidade(Of Mivorio.Empresarial.Entities.Faturamento.NotaFiscal.NotaFiscal)(Convert.ToInt32(lctoCtb.Cd_Lancamento))
                        Return nota.Observacao.Trim
                    End If
                    Return Nothing
                Case ORIGEM_OUTRASNOTAS_ENTRADA, ORIGEM_OUTRASNOTAS_SAIDA
                    Dim nota As OutrasNotas = repositorio.ObterEntidade(Of OutrasNotas)(Convert.ToInt32(lctoCtb.Cd_Lancamento))

                    Return nota.Observacao.Trim
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Assembles the complement in a fixed order: complement text, settlement or daily-entry
        ''' text, reference, document number, installment, entity, cheque and daily-entry
        ''' observation. Then come the exchange rate and the note observation. The first group runs
        ''' only when Cd_Historico is numeric; the last two are added either way. Each piece is
        ''' appended after a separator only when the string already has text, so the result never
        ''' starts with a separator.
        ''' </summary>
        Private Shared Function ObterComplementoHistorico(ByVal LctoCtb As LancamentoCtbQE, numeroNfse As Integer) As String
            Dim RsAux As ADODB.Recordset

            Dim ComplementoHistorico As String = String.Empty
            Dim SeparadorDados As String
            SeparadorDados = IIf(LctoCtb.X_UtilizarSeparadorDados, "|", " ")

            Try
                If IsNumeric(LctoCtb.Cd_Historico) Then
                    ' Reads the history's UsarObservacaoComplementoLancamentoDiario flag once,
                    ' before any piece is added; the flag only decides the daily-entry observation
                    ' step near the end of this block.
                    Dim UsarObservacaoComplementoLancamentoDiario = (New RepositorioBase()).BuscarPorQueryGerador(Of Mivorio.Empresarial.Entities.Contabilidade.HistoricoContabil)(Convert.ToInt32(LctoCtb.Cd_Historico)).UsarObservacaoComplementoLancamentoDiario

                    ' Entries with origin 7 never get their Ds_Complemento, and the later
                    ' Ds_Referente step excludes them too.
                    If LctoCtb.X_Complemento And LctoCtb.Cd_Origem <> 7 And Not String.IsNullOrEmpty(LctoCtb.Ds_Complemento) Then
                        If ComplementoHistorico = "" Then
                            ComplementoHistorico = Trim(LctoCtb.Ds_Complemento)
                        Else
                            ComplementoHistorico = ComplementoHistorico & SeparadorDados & Trim(LctoCtb.Ds_Complemento)
                        End If
                    End If
                    If LctoCtb.X_Complemento = True Then
                        If LctoCtb.Cd_Origem = ORIGEM_ENTRA_BAIXA_CR Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CP Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CR_FAT Then  'BAIXAS
                            ' The settlement observation is used only for the three settlement
                            ' origins, and Busca_Observacao_Baixa builds its query only for those
                            ' same origins.
                            Dim ObsBaixa = Busca_Observacao_Baixa(LctoCtb)
                            If ObsBaixa <> "" Then
                                If ComplementoHistorico = "" Then
                                    ComplementoHistorico = ObsBaixa
                                Else
                                    ComplementoHistorico = ComplementoHistorico & SeparadorDados & ObsBaixa
                                End If
                            Else
                                ' When the settlement observation is empty, the whole complement
                                ' is replaced by Ds_Historico instead of having it appended, so
                                ' any complement text added above is dropped.
                                ComplementoHistorico = LctoCtb.Ds_Historico
                            End If
                        ElseIf LctoCtb.Cd_Origem = ORIGEM_LANC_DIARIO_ENTRADA Or LctoCtb.Cd_Origem = ORIGEM_LANC_DIARIO_SAIDA Then
                            ' Takes the daily entry's CD_TABELA_CONTABIL. Only when that value is
                            ' not numeric, such as empty, does it append the description of the
                            ' history that the daily entry points to.
                            If Not IsNumeric(Funcoes.Busca_Campo_Tabela("", "CD_TABELA_CONTABIL", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", "CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento, "")) Then
                                Dim DescrLcto As String = ""
                                DescrLcto = Funcoes.Busca_Campo_Tabela("", "DS_HISTORICO", "TBL_CONTABIL_HISTORICO", "CD_HISTORICO = (SELECT CD_HISTORICO FROM TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento & ")", "")
                                If DescrLcto <> "" Then
                                    If ComplementoHistorico = "" Then
                                        ComplementoHistorico = DescrLcto
                                    Else
                                        ComplementoHistorico = ComplementoHistorico & SeparadorDados & DescrLcto
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The reference is also skipped for requisition entries. It is trimmed only
                    ' when appended, not when it is the first piece.
                    If LctoCtb.X_Referente And LctoCtb.Cd_Origem <> 7 And LctoCtb.Cd_Origem <> ORIGEM_REQUISICAO And Not String.IsNullOrEmpty(LctoCtb.Ds_Referente) Then
                        If ComplementoHistorico = "" Then
                            ComplementoHistorico = LctoCtb.Ds_Referente
                        Else
                            ComplementoHistorico = ComplementoHistorico & SeparadorDados & Trim(LctoCtb.Ds_Referente)
                        End If
                    End If
                    If LctoCtb.X_Documento AndAlso IsNumeric(LctoCtb.Nr_Documento) Then
                        If (LctoCtb.Cd_Origem <> ORIGEM_REQUISICAO) Then
                            If ComplementoHistorico = "" Then
                                ' A nonzero numeroNfse takes the place of the entry's document
                                ' number. For example, Nr_Documento "4512" with numeroNfse 88
                                ' gives "88", and with numeroNfse 0 it gives "4512".
                                ComplementoHistorico = If(numeroNfse = 0, LctoCtb.Nr_Documento, numeroNfse)
                            Else
                                ComplementoHistorico = ComplementoHistorico & SeparadorDados & If(numeroNfse = 0, LctoCtb.Nr_Documento, numeroNfse)
                            End If
                        End If
                    End If
                    If LctoCtb.X_Parcela AndAlso IsNumeric(LctoCtb.Nr_Parcela) Then
                        ' The installment is shown only for settlement origins. As the first piece
                        ' it reads "PARC. 2 / 5"; when appended it reads "PARC.2 / 5", without the
                        ' space after the dot.
                        If LctoCtb.Cd_Origem = ORIGEM_ENTRA_BAIXA_CR Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CP Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CR_FAT Then  'BAIXAS
                            If ComplementoHistorico = "" Then
                                ComplementoHistorico = "PARC. " & LctoCtb.Nr_Parcela & " / " & LctoCtb.Nr_Parcelas
                            Else
                                ComplementoHistorico = ComplementoHistorico & SeparadorDados & "PARC." & LctoCtb.Nr_Parcela & " / " & LctoCtb.Nr_Parcelas
                            End If
                        End If
                    End If
                    If LctoCtb.X_Entidade Then
                        If ComplementoHistorico = "" Then
                            ComplementoHistorico = Trim(LctoCtb.Ds_Entidade)
                        Else
                            ComplementoHistorico = ComplementoHistorico & SeparadorDados & Trim(LctoCtb.Ds_Entidade)
                        End If
                    End If
                    If LctoCtb.X_Cheque Then
                        ' A cheque number stored on the entry wins. Without one, the number is
                        ' looked up in the source table for the entry's origin, and an empty
                        ' lookup result adds nothing.
                        If LctoCtb.Cd_Origem = ORIGEM_TRANSFERENCIA Or LctoCtb.Cd_Origem = ORIGEM_LANC_DIARIO_SAIDA Or LctoCtb.Cd_Origem = ORIGEM_LANC_DIARIO_ENTRADA Or LctoCtb.Cd_Origem = ORIGEM_ENTRA_BAIXA_CR Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CP Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CR_FAT Or LctoCtb.Cd_Origem = ORIGEM_CHEQUE Then
                            If Not String.IsNullOrEmpty(LctoCtb.Nr_Cheque) Then
                                If ComplementoHistorico = "" Then
                                    ComplementoHistorico = Trim(LctoCtb.Nr_Cheque)
                                Else
                                    ComplementoHistorico = ComplementoHistorico & SeparadorDados & Trim(LctoCtb.Nr_Cheque)
                                End If
                            Else
                                Dim Numero_Cheque_Origem As String
                                Numero_Cheque_Origem = Busca_Numero_Cheque_Origem(LctoCtb)
                                If Not Numero_Cheque_Origem.Equals("") Then
                                    If ComplementoHistorico = "" Then
                                        ComplementoHistorico = Numero_Cheque_Origem
                                    Else
                                        ComplementoHistorico = ComplementoHistorico & SeparadorDados & Numero_Cheque_Origem
                                    End If
                                End If
                            End If

                        End If
                    End If

                    If UsarObservacaoComplementoLancamentoDiario Then
                        ' Finds the daily entry by Cd_Lancamento, limited to the current company
                        ' and branch held in Variaveis. Its observation is appended only when both
                        ' the entry and the observation exist.
                        Dim lancamentoDiario = (New RepositorioBase()).BuscarPorQueryGerador(Of LancamentoDiario)($"CD_LANCAMENTO = {Convert.ToInt32(LctoCtb.Cd_Lancamento)} AND (CD_EMPRESA = {Variaveis.Codigo_Empresa} AND CD_FILIAL = {Variaveis.Codigo_Filial})")

                        If Not lancamentoDiario Is Nothing AndAlso Not lancamentoDiario.Observacao Is Nothing Then
                            If ComplementoHistorico = "" Then
                                ComplementoHistorico = lancamentoDiario.Observacao
                            Else
                                ComplementoHistorico = ComplementoHistorico & SeparadorDados & lancamentoDiario.Observacao
                            End If
                        End If
                    End If
                End If

                ' This step sits outside the numeric-history check, so it applies even when
                ' Cd_Historico is not numeric. With ValorCotacao 5.25, an empty string becomes
                ' "5.25", while "X" becomes "X|Cotação : 5.25".
                If LctoCtb.Cotacao Then
                    If LctoCtb.ValorCotacao > 0 Then      'Adicionar cotação no complemento
                        If ComplementoHistorico = "" Then
                            ComplementoHistorico = LctoCtb.ValorCotacao
                        Else
                            ComplementoHistorico = ComplementoHistorico & SeparadorDados & String.Format("Cotação : {0}", LctoCtb.ValorCotacao)
                        End If
                    End If
                End If
                If LctoCtb.X_Usa_Observacao_Nota Then 'Usar observação da nota em vez da observação do complemento de historico do lancamento
                    If (LctoCtb.Cd_Origem = ORIGEM_NOTAFISCAL_ENTRADA Or LctoCtb.Cd_Origem = ORIGEM_NOTAFISCAL_SAIDA Or LctoCtb.Cd_Origem = ORIGEM_OUTRASNOTAS_ENTRADA Or LctoCtb.Cd_Origem = ORIGEM_OUTRASNOTAS_SAIDA) Then
                        ' The IIf adds the separator only when there is already text. The note
                        ' observation is added after every other piece, for the four note origins
                        ' only.
                        ComplementoHistorico = ComplementoHistorico & IIf(ComplementoHistorico = "", "", SeparadorDados) & BuscaObservacaoNotaFiscal(LctoCtb)
                    End If
                End If
                ' A 320-character result keeps only its first 300 characters, so the pieces
                ' appended last are the ones cut.
                If ComplementoHistorico.Length > 300 Then
                    ComplementoHistorico = ComplementoHistorico.Substring(0, 300)
                End If

            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try

            ' Returns an empty string when no flag produced text, and a partial string when an
            ' exception stopped the assembly partway.
            Return ComplementoHistorico
        End Function

        ''' <summary>
        ''' Returns the settlement observation from the receivable or payable settlement view,
        ''' matched by lancamento, document and installment. The text is kept only when
        ''' X_Usa_Observacao_Complemento is set, so with the flag off the result is empty even if
        ''' DS_OBS has a value. A NULL DS_OBS also gives an empty result, and only the current
        ''' (first) row is read.
        ''' </summary>
        Private Shared Function Busca_Observacao_Baixa(LctoCtb As LancamentoCtbQE) As String
            Dim ComplementoHistorico As String = String.Empty
            Try
                Dim Sql As String = String.Empty
                Dim RsBaixa As New ADODB.Recordset

                If LctoCtb.Cd_Origem = ORIGEM_ENTRA_BAIXA_CR Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CR_FAT Then  'BAIXAS A RECEBER
                    Sql = "SELECT DS_OBS FROM dbo.SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento & " And NR_DOCUMENTO = " & LctoCtb.Nr_Documento & " And NR_PARCELA = " & LctoCtb.Nr_Parcela
                Else  'BAIXAS A PAGAR
                    If LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CP Then
                        Sql = "SELECT DS_OBS FROM dbo.SEL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento & " And NR_DOCUMENTO = " & LctoCtb.Nr_Documento & " And  NR_PARCELA = " & LctoCtb.Nr_Parcela
                    End If
                End If
                With RsBaixa
                    .ActiveConnection = Variaveis.CnBanco
                    ' A client-side cursor makes RecordCount return the real row count; with a
                    ' server-side forward-only cursor ADO can report -1, and the check below would
                    ' then skip the row.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Closes the recordset if it is already open, because Abrir_RecordSet opens it
                    ' again on the same object.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    Funcoes.Abrir_RecordSet(RsBaixa, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        If LctoCtb.X_Usa_Observacao_Complemento Then
                            If Not IsDBNull(.Fields("DS_OBS").Value) Then
                                ComplementoHistorico = ComplementoHistorico & .Fields("DS_OBS").Value
                            End If
                        End If
                    End If
                    ' Closes the recordset after reading one value, so the shared connection in
                    ' Variaveis.CnBanco is not left with an open cursor.
                    .Close()
                End With
                RsBaixa = Nothing
            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento:   " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try

            Return Trim(ComplementoHistorico)
        End Function

        ''' <summary>
        ''' Picks the source table from the origin: transfers by CD_TRANSFERENCIA, daily entries by
        ''' CD_LANCAMENTO, receivable settlements by lancamento and installment, and payable
        ''' settlements by lancamento, installment and installment item. For ORIGEM_CHEQUE, which
        ''' the cheque step of ObterComplementoHistorico also admits, no branch matches and Sql
        ''' stays empty. Any exception while opening is reported, and the result stays empty.
        ''' </summary>
        Private Shared Function Busca_Numero_Cheque_Origem(LctoCtb As LancamentoCtbQE) As String
            Dim Num_Cheque As String = String.Empty
            Try
                Dim Sql As String = String.Empty
                Dim RsCheque As New ADODB.Recordset

                If LctoCtb.Cd_Origem = ORIGEM_TRANSFERENCIA Then
                    Sql = "SELECT NR_CHEQUE FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE CD_TRANSFERENCIA = " & LctoCtb.Cd_Lancamento
                ElseIf LctoCtb.Cd_Origem = ORIGEM_LANC_DIARIO_SAIDA Or LctoCtb.Cd_Origem = ORIGEM_LANC_DIARIO_ENTRADA Then  'DIARIOS
                    Sql = "SELECT NR_CHEQUE FROM dbo.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento
                ElseIf LctoCtb.Cd_Origem = ORIGEM_ENTRA_BAIXA_CR Or LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CR_FAT Then  'BAIXAS A RECEBER
                    Sql = "SELECT NR_CHEQUE FROM dbo.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento & " AND NR_PARCELA = " & LctoCtb.Nr_Parcela
                ElseIf LctoCtb.Cd_Origem = ORIGEM_SAIDA_BAIXA_CP Then  'BAIXAS A PAGAR
                    Sql = "SELECT NR_CHEQUE FROM dbo.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE CD_LANCAMENTO = " & LctoCtb.Cd_Lancamento & " AND NR_PARCELA = " & LctoCtb.Nr_Parcela & "AND CD_ITEM = " & LctoCtb.Cd_Item_Parcela
                End If
                With RsCheque
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                    Funcoes.Abrir_RecordSet(RsCheque, Sql)
                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        ' Only the first row is read. A NULL cheque number leaves the result
                        ' empty, which the caller treats as "no cheque".
                        If Not IsDBNull(.Fields("NR_CHEQUE").Value) Then
                            Num_Cheque = .Fields("NR_CHEQUE").Value
                        End If
                    End If
                    .Close()
                End With
                RsCheque = Nothing
            Catch ex As Exception
                Dim Trace As New System.Diagnostics.StackTrace(True)
                Trace = New System.Diagnostics.StackTrace(ex, True)
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & Trace.GetFrame(0).GetFileLineNumber().ToString(), GetType(LancamentoContabil).Name)
            End Try

            ' The trim stops padding from a fixed-width column from reaching the complement.
            Return Trim(Num_Cheque)
        End Function
    End Class
End Namespace
