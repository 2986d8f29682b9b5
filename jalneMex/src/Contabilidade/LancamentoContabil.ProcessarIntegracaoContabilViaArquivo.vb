' Exports accounting entries to a semicolon-delimited text file, one "C;" line per entry.
' ProcessarIntegracaoContabil drives the run. It sets the shared UtilizaPlanoPadraoContabil,
' Configuracao, log file name and start time, then walks the entries, numbering them within each
' Cd_Lancamento. For each entry it decides whether the extra record may follow and calls
' ProcessarIntegracaoContabilViaArquivo to build the text. The line builder reads that shared
' state, so it only works after the driver has set it. Successful lines are appended to the export
' file, failed entries go to a separate list file, and the outcome is shown in the TreeView.
Imports System.IO
Imports System.Text
Imports Mivorio.Empresarial.Repositorio
Imports System.Collections.Generic
Imports FirebirdSql

Imports Mivorio.Empresarial.Utilitarios
Imports ADODB

Imports nMivorio.IntegracaoContabil
Imports nMivorio.IntegracaoContabil.Contabilidade
Imports nMivorio.Configuracoes
Imports nMivorio.Utils
Imports nMivorio.Configuracoes.Configuracao.ERP

Namespace Contabilidade

    Partial Public Class LancamentoContabil
        Inherits LancamentoCtbQE

        ''' <summary>
        ''' Builds one "C;" line with company, date, document, debit, credit, value, history code
        ''' and complement, with "~" for an empty field. Errors are logged and then rethrown to
        ''' the caller.
        ''' </summary>
        Private Function ProcessarIntegracaoContabilViaArquivo(Lcto As IntegracaoCtb,
                                                               ConsultaSQL As String,
                                                               DesdobrarCentroDeCustos As Boolean,
                                                               Contador As Integer,
                                                               TotalDeLancamentos As Integer,
                                                               Optional X_GerarXX As Boolean = False) As StringBuilder

            Dim strBuilder As New StringBuilder
            Dim strBuilderXX As New StringBuilder
            Dim LinhaCorpo As String = String.Empty
            Dim ContaCredSbP As String = ""
            Dim ContaDebSbP As String = ""


            Try

                ' An empty result means the account has no linked account, and the code below
                ' falls back to the plan account or the raw account.
                ContaCredSbP = Funcoes.retornarValorConsulta(Of String)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", Lcto.ContaCtbCred, Variaveis.Codigo_Empresa), "", False)
                ContaDebSbP = Funcoes.retornarValorConsulta(Of String)(String.Format("SELECT CD_CONTA_VINCULADA FROM TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = {0} AND CD_EMPRESA = {1}", Lcto.ContaCtbDeb, Variaveis.Codigo_Empresa), "", False)

                LinhaCorpo += "C;"
                ' CInt throws for a non-numeric company code. The Catch then rethrows, and the
                ' driver reports this entry as not exported.
                LinhaCorpo += CInt(Lcto.CodigoEmpresa) & ";"
                LinhaCorpo += Format(CType(Lcto.DataLctoCtb, DateTime), "dd/MM/yyyy") & ";"

                If IsNothing(Lcto.NumeroDcto) OrElse IsDBNull(Lcto.NumeroDcto) Then
                    LinhaCorpo += "~;"
                Else
                    LinhaCorpo += (Lcto.NumeroDcto) & ";"
                End If

                ' With the standard plan, a linked account is honoured only when exactly one side
                ' is DBNull. When both sides are filled, or both are DBNull, both go through
                ' PlanoDeContas.ObterConta and any linked account is ignored.
                If UtilizaPlanoPadraoContabil = True Then

                    ' Debit-only entry: the debit field is filled and the credit field gets the
                    ' empty marker.
                    If Not IsDBNull(Lcto.ContaCtbDeb) AndAlso IsDBNull(Lcto.ContaCtbCred) Then

                        If ContaDebSbP <> "" Then
                            LinhaCorpo += ContaDebSbP & ";"
                        Else
                            LinhaCorpo += PlanoDeContas.ObterConta(Lcto.DadosDoLancamento.Cd_Empresa, Lcto.ContaCtbDeb) & ";"
                        End If

                        LinhaCorpo += "~;"

                    ElseIf Not IsDBNull(Lcto.ContaCtbCred) AndAlso IsDBNull(Lcto.ContaCtbDeb) Then


                        LinhaCorpo += "~;"

                        If ContaCredSbP <> "" Then

                            LinhaCorpo += ContaCredSbP & ";"

                        Else

                            LinhaCorpo += PlanoDeContas.ObterConta(Lcto.DadosDoLancamento.Cd_Empresa, Lcto.ContaCtbCred) & ";"

                        End If

                    Else
                        LinhaCorpo += PlanoDeContas.ObterConta(Lcto.DadosDoLancamento.Cd_Empresa, Lcto.ContaCtbDeb) & ";"
                        LinhaCorpo += PlanoDeContas.ObterConta(Lcto.DadosDoLancamento.Cd_Empresa, Lcto.ContaCtbCred) & ";"
                    End If
                Else
                    ' Without the standard plan, the linked account wins, then the raw account,
                    ' then "~" for DBNull. Example: debit 110 with linked "1.1.01" writes
                    ' "1.1.01;", while debit DBNull with no linked account writes "~;".
                    LinhaCorpo &= If(ContaDebSbP = "", If(IsDBNull(Lcto.ContaCtbDeb), "~", Lcto.ContaCtbDeb), ContaDebSbP) & ";"
                    LinhaCorpo &= If(ContaCredSbP = "", If(IsDBNull(Lcto.ContaCtbCred), "~", Lcto.ContaCtbCred), ContaCredSbP) & ";"
                End If

                ' CStr formats with the current culture, so the decimal separator of the value
                ' follows the machine's regional settings.
                LinhaCorpo += CStr(Lcto.ValorLctoCtb) & ";"
                LinhaCorpo += CStr(Lcto.CodigoHistCtb) & ";"

                'ajuste 06/04/2022
                Dim SemNumeroDcto As Boolean = IsDBNull(Lcto.NumeroDcto)
                ' SemNumeroDcto is taken before DBNull is replaced with 0, so an entry without a
                ' document number never gets Especie inserted. These two assignments change the
                ' caller's Lcto object itself.
                If IsDBNull(Lcto.NumeroDcto) Then Lcto.NumeroDcto = 0
                If IsDBNull(Lcto.Especie) Then Lcto.Especie = ""
                ' Especie is inserted only when the complement actually contains the document
                ' number text.
                If Not SemNumeroDcto AndAlso (Lcto.ComplHist).ToString().Contains(Lcto.NumeroDcto) AndAlso Lcto.Especie <> "" Then
                    ' i is the position just after the first occurrence of the number. Example:
                    ' complement "NF 123 cli", number 123 and Especie "NFE" give IndexOf = 3, i =
                    ' 6, and the result "NF 123|NFE cli".
                    Dim i = (Lcto.ComplHist).ToString().IndexOf(Lcto.NumeroDcto) + (Lcto.NumeroDcto).ToString().Count()
                    Lcto.ComplHist = (Lcto.ComplHist).ToString().Insert(i, "|" & Lcto.Especie)
                End If
                ' The complement is the last field and is cut to 300 characters. It is not
                ' escaped, so any ";" inside it becomes an extra field.
                LinhaCorpo &= Left(Lcto.ComplHist, 300)

                ' Only trailing spaces of the whole line are removed before the closing ";", so a
                ' complement padded with spaces ends cleanly.
                strBuilder.Append(LinhaCorpo.TrimEnd(CChar(" ")) & ";")


                ' The second block is produced only when the caller's flag, a query, cost-center
                ' splitting and Configuracao.X_Registro_O are all set. It is separated from the
                ' "C;" line by a line break, and empty output adds nothing.
                If X_GerarXX AndAlso Not String.IsNullOrEmpty(ConsultaSQL) Then
                    If DesdobrarCentroDeCustos AndAlso Configuracao.X_Registro_O = True Then
                        strBuilderXX = ProcessarIntegracaoContabilViaArquivoRegistroXX(Lcto.DadosDoLancamento, ConsultaSQL)

                        If Not String.IsNullOrEmpty(strBuilderXX.ToString) Then
                            strBuilder.AppendLine.Append(strBuilderXX.ToString)
                        End If
                    End If

                End If

            Catch ex As Exception
                ' The exception is rethrown after logging, so the caller adds this entry to the
                ' not-exported list. TotalMinutes and
                ' TotalSeconds each hold the whole duration, so 90 s logs as "1.500000 minutos e
                ' 90.000000 segundos".
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim TempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, frm_Exportar_Contabilidade.TreeView, ex.Message,
                                                 System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorrido: " & TempoDecorrido, False)
                Throw
            End Try

            Return strBuilder

        End Function

        Private Function ProcessarIntegracaoContabil(Integracao As List(Of IntegracaoCtb),
                                                     CaminhoPasta As String,
                                                     NomeArquivo As String,
                                                     ConsultaSQL As String,
                                                     DesdobrarCentroDeCustos As Boolean,
                                                     GerarArquivo As Boolean) As Boolean

            Dim TextoProcesso As String = String.Empty
            Dim TextoMotivo As String = String.Empty
            Dim TextoArquivo As String = String.Empty
            Dim TextoContasNaoCadastradas As String = String.Empty
            Dim Nr_Registros_Exportados As Integer = 0
            Dim Nr_Registro_Atual As Integer = 1
            Dim strBuilder As New StringBuilder
            Dim strBuilderXX As New StringBuilder
            Dim strBuilderTodos As New StringBuilder
            Dim strBuilderNaoImportado As New StringBuilder
            Dim ListaNaoImportado As New List(Of String)
            Dim Doc_Atual As New IntegracaoCtb
            Dim Doc_Anterior As New IntegracaoCtb

            Dim Nr_Lcto As Integer = 0
            Dim Total_Nr_Lcto As Integer = 0

            Dim CadastrarC As Boolean = True

            Try

                ' This sets the shared flag that the line builder reads to choose between plan
                ' accounts and raw accounts, so it must come before the loop.
                UtilizaPlanoPadraoContabil = ObterPlanoPadraoIntegracaoContabil(Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial)

                ' Configuration comes from the first entry's company. An empty list skips this
                ' and reaches the "no records" message.
                If Integracao.Count > 0 Then Configuracao = ConfiguracaoExportacaoCtb.CarregarConfiguracao(Integracao.FirstOrDefault.DadosDoLancamento.Cd_Empresa)

                ' Colons are illegal in Windows file names, so a name such as "a:b.txt" gives the
                ' log name "Log_a_b.txt".
                Variaveis.Ds_Nome_Arquivo_Log = Replace("Log_" & NomeArquivo, ":", "_")
                TextoProcesso = "Integração Contábil Via Arquivos"

                Procedures.Gravar_Mensagem_TreeView(frm_Exportar_Contabilidade.TreeView, TextoProcesso, True, "", "", "", True)

                Variaveis.frm_Chamou = Formulario

                ' The start time is shared with the line builder's Catch, which uses it for
                ' elapsed-time logging.
                t_inicioArquivo = Now
                Procedures.Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, frm_Exportar_Contabilidade.TreeView, "", "", "", True)

                Procedures.Loading_Inicia()

                If Integracao.Count > 0 Then

                    Nr_Registros = Integracao.Count
                    Nr_Registro_Atual = 1

                    frm_Exportar_Contabilidade.ProgressBar.Visible = True
                    frm_Exportar_Contabilidade.ProgressBar.Value = 0
                    frm_Exportar_Contabilidade.ProgressBar.Maximum = Integracao.Count
                    Application.DoEvents()

                    For Each Lcto In Integracao

                        ' Totals and numbering restart whenever Cd_Lancamento differs from the
                        ' last successfully built entry, or when no entry has succeeded yet. For
                        ' entries with Cd_Lancamento 5, 5, 7, Nr_Lcto goes 1, 2, 1.
                        If Doc_Anterior.DadosDoLancamento.Cd_Lancamento = 0 Then
                            Nr_Lcto = 0
                            Total_Nr_Lcto = TotalLancamentos(Integracao, Lcto.DadosDoLancamento.Cd_Lancamento, "")

                            TotalLancamentos(Integracao, Lcto.DadosDoLancamento.Cd_Lancamento, "C")
                            TotalLancamentos(Integracao, Lcto.DadosDoLancamento.Cd_Lancamento, "D")
                        ElseIf Lcto.DadosDoLancamento.Cd_Lancamento <> Doc_Anterior.DadosDoLancamento.Cd_Lancamento Then
                            Nr_Lcto = 0
                            Total_Nr_Lcto = TotalLancamentos(Integracao, Lcto.DadosDoLancamento.Cd_Lancamento, "")

                            TotalLancamentos(Integracao, Lcto.DadosDoLancamento.Cd_Lancamento, "C")
                            TotalLancamentos(Integracao, Lcto.DadosDoLancamento.Cd_Lancamento, "D")
                        End If
                        Nr_Lcto += 1

                        ' Each entry has its own Try, so one failing entry does not stop the
                        ' others.
                        Try

                            ' CadastrarC allows the extra record when both accounts are numeric.
                            ' With only one numeric side, it depends on whether Funcoes.Contains
                            ' matches Cd_Origem against that side's list of codes. With neither
                            ' side numeric, it stays False.
                            CadastrarC = False

                            If IsNumeric(Lcto.ContaCtbCred) AndAlso IsNumeric(Lcto.ContaCtbDeb) Then
                                CadastrarC = True
                            ElseIf IsNumeric(Lcto.ContaCtbCred) AndAlso Not IsNumeric(Lcto.ContaCtbDeb) Then
                                If Funcoes.Contains(Lcto.DadosDoLancamento.Cd_Origem.ToString(), New Long() {3, 7, 5, 1, 32}) Then
                                    CadastrarC = True
                                End If
                            ElseIf Not IsNumeric(Lcto.ContaCtbCred) AndAlso IsNumeric(Lcto.ContaCtbDeb) Then
                                If Funcoes.Contains(Lcto.DadosDoLancamento.Cd_Origem.ToString(), New Long() {2, 4, 6, 8, 9, 30, 31, 51, 99}) Then
                                    CadastrarC = True
                                End If
                            End If


                            strBuilder = Me.ProcessarIntegracaoContabilViaArquivo(Lcto,
                                                                                  ConsultaSQL,
                                                                                  DesdobrarCentroDeCustos,
                                                                                  Nr_Lcto,
                                                                                  Total_Nr_Lcto,
                                                                                  CadastrarC)


                            ' Each built block becomes one line of the final text, so the file
                            ' gets a line break after every entry.
                            If Not String.IsNullOrEmpty(strBuilder.ToString) Then
                                strBuilderTodos.AppendLine(strBuilder.ToString)
                            End If

                            ' Doc_Anterior changes only on success, so a failed entry does not
                            ' start a new group for the numbering above.
                            Doc_Anterior = Lcto

                            Nr_Registros_Exportados += 1
                        Catch ex As Exception
                            ' The exception message and the entry are turned into one line of the
                            ' not-exported list, and the loop goes on.
                            ListaNaoImportado.Add(ObterOrigemErro(ex.Message, Lcto))

                        End Try
                        ' The bar advances for failed entries too, so it always reaches Maximum.
                        ' DoEvents keeps the form responsive during the loop.
                        frm_Exportar_Contabilidade.ProgressBar.Value += 1

                        Nr_Registro_Atual += 1
                        Application.DoEvents()

                    Next

                    If ListaNaoImportado.Count > 0 Then
                        strBuilderNaoImportado.Append(String.Join(vbNewLine, ListaNaoImportado))
                    End If

                    ' The folder is created even when nothing will be written.
                    If Not Directory.Exists(CaminhoPasta) Then
                        Directory.CreateDirectory(CaminhoPasta)
                    End If

                    ' When every entry failed, neither the export file nor the not-exported list
                    ' is written, and the no-records message is shown.
                    If Not String.IsNullOrEmpty(strBuilderTodos.ToString) Then

                        ' The file is opened in append mode with the system ANSI code page, so
                        ' reruns add to an existing file. No separator is inserted, so
                        ' CaminhoPasta must end with one.
                        Using sw = New StreamWriter(CaminhoPasta & NomeArquivo, True, Encoding.Default)
                            sw.Write(strBuilderTodos.ToString)
                        End Using

                        If String.IsNullOrEmpty(strBuilderNaoImportado.ToString) Then

                            ' Any error while reading the first entry's origin description falls
                            ' back to the generic success text.
                            Try
                                TextoProcesso = "Integração " & If(IsNothing(Integracao.FirstOrDefault.OrigemDoLancamento.Descricao),
                                                               "Via Arquivos", Integracao.FirstOrDefault.OrigemDoLancamento.Descricao) &
                                                               " - Gerada com Sucesso!"

                            Catch ex As Exception
                                TextoProcesso = "Integração Via Arquivos - Gerada com Sucesso!"
                            End Try

                            Procedures.Gravar_Mensagem_TreeView(frm_Exportar_Contabilidade.TreeView, TextoProcesso, False, "", "", "", True)
                        Else

                            ' The not-exported list goes under the application folder, named after
                            ' the log file with a "Nao_Integrados_" prefix.
                            Dim CaminhoArquivoNI As String = My.Application.Info.DirectoryPath & "\Log_Exportacao\Lancamento_Nao_Importados\"

                            If Not Directory.Exists(CaminhoArquivoNI) Then
                                Directory.CreateDirectory(CaminhoArquivoNI)
                            End If

                            CaminhoArquivoNI = CaminhoArquivoNI & "Nao_Integrados_" & Variaveis.Ds_Nome_Arquivo_Log

                            ' Unlike the export file, this constructor overwrites any existing
                            ' file and writes UTF-8.
                            Using sw = New StreamWriter(CaminhoArquivoNI)
                                sw.Write(strBuilderNaoImportado.ToString)
                            End Using

                            ' Nr_Registros holds the full input count, so the message reads as
                            ' exported out of selected, for example "8 de 10".
                            TextoProcesso = "ATENÇÃO! Foram integrados apenas " & CStr(Nr_Registros_Exportados) & " de " & CStr(Nr_Registros) & " registros selecionados na " &
                                            "Integração: " & Integracao.FirstOrDefault.OrigemDoLancamento.Descricao & ". Integração Realizada Parcialmente!"
                            TextoMotivo = "Motivo: Existem Contas não Cadastradas no Contábil! " &
                                          "Os lançamentos que utilizam essas contas não foram importados."
                            TextoArquivo = "Local do Arquivo de Log: " & My.Application.Info.DirectoryPath & "\Log_Exportacao\" & Variaveis.Ds_Nome_Arquivo_Log
                            TextoContasNaoCadastradas = "Contas Não Cadastradas: " & CaminhoArquivoNI

                            Procedures.Gravar_Mensagem_TreeView(frm_Exportar_Contabilidade.TreeView, TextoProcesso, False, TextoMotivo, TextoArquivo, TextoContasNaoCadastradas, True)
                        End If
                    Else
                        TextoProcesso = "Nenhum Registro Localizado para Integração!"
                        Procedures.Gravar_Mensagem_TreeView(frm_Exportar_Contabilidade.TreeView, TextoProcesso, False, "", "", "", True)
                    End If
                Else
                    TextoProcesso = "Nenhum Registro Localizado para Integração!"
                    Procedures.Gravar_Mensagem_TreeView(frm_Exportar_Contabilidade.TreeView, TextoProcesso, False, "", "", "", True)
                End If
                ' Loading_Fim runs on both the normal path and the error path, closing the
                ' indicator opened by Loading_Inicia.
                Procedures.Loading_Fim()
                Return True
            Catch ex As Exception

                ' After logging, the function ends without a Return, so it yields the Boolean
                ' default False. True comes only from a normal completion.
                Procedures.Loading_Fim()
                t_fimArquivo = Now
                t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
                Dim TempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"
                Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, frm_Exportar_Contabilidade.TreeView, ex.Message,
                                                 System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio: " & t_inicioArquivo.ToString() & "  Fim: " & t_fimArquivo.ToString() & " Tempo Decorrido: " & TempoDecorrido, False)
            End Try

        End Function

    End Class

End Namespace
