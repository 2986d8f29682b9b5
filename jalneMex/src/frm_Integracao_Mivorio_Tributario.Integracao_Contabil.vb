' Runs the accounting and tax integration chosen on this form. ExecutarIntegracaoContabil walks
' the checked items of two lists and, for each recognised text, either calls a generator on this
' form or runs an integration class from the IntegracaoTributario library, whose counts go into
' TreeView. Those library results feed one error flag that adds a warning and a log path at the
' end. IntegrarLancamentosContabeis is reached through the "Lançamentos Contábeis" option. It
' validates the inputs, asks the user to confirm, loads the matching entries once into
' ListaDeLancamentos and hands that list to each checked origin. Both methods report exceptions
' through Trata_Erros and finish by setting the status text to "Pronto.".
Imports ADODB
Imports System.Data.SqlClient
Imports nMivorio.Tools.Common
Imports nMivorio.Tools.Mivorio
Imports Mivorio.Empresarial.Framework.Database
Imports Mivorio.GeradorArquivoTexto.MovimentoDeApuracao
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports nMivorio.Configuracoes.Runtime
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class frm_Integracao_Mivorio_Tributario

    Inherits System.Windows.Forms.Form

#Region "INTEGRAÇÃO CONTÁBIL"

    ''' <summary>
    ''' Runs every option checked in ckd_Opcoes and then every option checked in ckd_Importacao,
    ''' both in list order. Each option is matched by its exact display text, so renaming an item in
    ''' the designer makes it silently do nothing. Any exception stops the remaining options, but
    ''' the connections are still closed.
    ''' </summary>
    Private Sub ExecutarIntegracaoContabil()
        Try
            ' Refreshed from the company's export configuration at the start of each run, before
            ' any option executes, so every option in this pass sees the same value.
            ' Codigo_Empresa is concatenated into the filter text as it stands.
            X_Integrar_Conta_Contabil_Detalhamento = Funcoes.Busca_Campo_Tabela(Me.Name, "X_WEBSERVICE_CONTA_CONTABIL_DETALHAMENTO", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & Codigo_Empresa, "")

            ' Only the library integrations below set this flag, from their SucessoTotal results.
            ' A partial failure there does not throw, so the loop goes on and the problem is
            ' reported once, after both lists have run.
            Dim possuiErroIntegração As Boolean = False

            ' Items are matched with String.Equals, which compares ordinally, so case and accents
            ' must match exactly. Text that matches no branch falls through the If chain with no
            ' effect.
            For Each i As Integer In ckd_Opcoes.CheckedIndices

                ' IntegrarLancamentosContabeis shows its own confirmation and may exit early
                ' without throwing, so declining there still lets the remaining checked options
                ' run.
                If "Lançamentos Contábeis".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** INTEGRAR LANÇAMENTOS CONTÁBEIS ***
                    Call IntegrarLancamentosContabeis()
                ElseIf "Saídas - Vendas".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE SAIDAS ***
                    Gerar_Arquivo_Saidas_Vendas()

                ElseIf "Saídas - Outras".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE SAIDAS ***

                    Gerar_Arquivo_Saidas_Outras(0)
                ElseIf "Saídas - Duplicatas Baixas".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** INTEGRAR DUPLICATAS DE CONTAS A RECEBER COMO MANUAL(13) ***
                    Dim resultadoIntegracao = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoDuplicatasBaixa(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", Mivorio.Empresarial.IntegracaoTributario.OrigemDuplicata.DuplicataContasAReceberBaixasManual, txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)
                    ' Both counts are shown whatever the outcome. Failure is judged by
                    ' SucessoTotal below, not by comparing these two numbers here.
                    TreeView.Nodes.Add(String.Format("Total de duplicatas baixa - saídas a integrar: {0} | Total integrado: {1}", resultadoIntegracao.TotalAIntegrar, resultadoIntegracao.TotalSucesso))

                    ' A partial failure only raises the flag; the loop continues with the next
                    ' checked option.
                    If Not resultadoIntegracao.SucessoTotal Then
                        possuiErroIntegração = True
                    End If
                ElseIf "Entradas - Compras".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE ENTRADAS ***
                    Call Gerar_Arquivo_Entradas_Compras(0)
                ElseIf "Entradas - Outras".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE ENTRADAS ***

                    Gerar_Arquivo_Entrada_Outras(0)

                ElseIf "Entradas - Duplicatas Baixas".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** Integrar Duplicatas de Contas a Pagar Baixadas Manualmente ***
                    Dim resultadoIntegracao = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoDuplicatasBaixa(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", Mivorio.Empresarial.IntegracaoTributario.OrigemDuplicata.DuplicataContasAPagarBaixasManual, txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)
                    ' Same flow as the sales write-off branch, but built with the accounts payable
                    ' manual write-off origin. The node label says "entradas" so the two results
                    ' can be told apart in the tree.
                    TreeView.Nodes.Add(String.Format("Total de duplicatas baixa - entradas a integrar: {0} | Total integrado: {1}", resultadoIntegracao.TotalAIntegrar, resultadoIntegracao.TotalSucesso))

                    If Not resultadoIntegracao.SucessoTotal Then
                        possuiErroIntegração = True
                    End If
                ElseIf "Saídas - Cupons Fiscais".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE SAIDAS ***
                    Call Gerar_Arquivo_Saidas_Cupom_Fiscal_REDUCAO_Z()
                    ' The option runs three generators in sequence: Redução Z, then cupom fiscal,
                    ' then NFC-e. An exception in any of them skips the rest of the three and
                    ' every later option, going straight to the handler.
                    Gerar_Arquivo_Saidas_Cupom_Fiscal()
                    Call Gerar_Arquivo_Saidas_NFCe()
                ElseIf "Inventário".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE INVENTARIO ***
                    Gerar_Arquivo_Inventario()
                ElseIf "SPED Registro 1600 (Movimento Transações TEF)".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE SPED REGISTRO 1600 (MOVIMENTO TRANSAÇÕES TEF) ***
                    Gerar_Arquivo_SPED_1600()
                ElseIf "Produção e Estoque - Consumo Específico".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE PRODUCAO E ESTOQUE ***
                    BlocoK_Consumo_Especifico()
                ElseIf "Produção e Estoque - Estoque Escriturado".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE PRODUCAO E ESTOQUE ***
                    BlocoK_Estoque_Escriturado()
                ElseIf "Produção e Estoque - Fracionamento/Mov. Interna".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE PRODUCAO E ESTOQUE ***
                    BlocoK_Fracionamento_Mov_Interna()
                ElseIf "Produção e Estoque - Ordem de Produção".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE PRODUCAO E ESTOQUE ***
                    BlocoK_Ordem_Producao()
                ElseIf "Produção e Estoque - Ordem de Produção - Terceiros".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE PRODUCAO E ESTOQUE ***
                    BlocoK_Ordem_Producao_Terceiros()
                ElseIf "Saídas - Conhecimento de Transporte".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR ARQUIVO DE CONHECIMENTO DE TRANSPORTE ***
                    Gerar_Arquivo_Saidas_Conhecimento_Transporte()
                ElseIf "Saídas - SAT/CF-e".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** GERAR O ARQUIVO DE SAÍDAS SAT-CFe ***
                    Gerar_Arquivo_Saida_SAT_CFe()
                ElseIf "Complementares E111 - E113".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** Integrar Ajustes Complementares do Documento Fiscal e Ajustes Complementares do Exportador ***
                    IntegrarComplementaresE111E113()
                ElseIf "Estoque - Correções Apontamento".Equals(ckd_Opcoes.GetItemText(ckd_Opcoes.Items(i))) Then
                    '*** Integrar Correções de Apontamento do Estoque ***
                    BlocoKEstoqueCorrecoesApontamento()

                End If
            Next i

            ' Created once, before the import loop, even when no import item is checked. Only the
            ' historical accounts branch uses it.
            Dim CL_Mivorio_Tributario As Mivorio_Tributario = New Mivorio_Tributario

            For Each i As Integer In ckd_Importacao.CheckedIndices

                If "Histórico Contábil".Equals(ckd_Importacao.GetItemText(ckd_Importacao.Items(i))) Then
                    '*** IMPORTAR HISTÓRICOS CONTÁBEIS ***
                    Variaveis.Nr_Total = 0
                    ' The three counters are shared through Variaveis and are read back after the
                    ' import to build the summary node. Zeroing them first makes the summary show
                    ' only this import.
                    Variaveis.Nr_Inseridos = 0
                    Variaveis.Nr_Desconsiderados = 0

                    ' Any exception here skips the summary and goes to this method's handler.
                    CL_Mivorio_Tributario.Importar_Historico_contabil()

                    ' Clears every node already added in this run, including file and count lines
                    ' from the ckd_Opcoes loop. After this, only the history summary and the nodes
                    ' added by later imports remain.
                    TreeView.Nodes.Clear()
                    Dim Nos As TreeNode = New TreeNode
                    Nos = TreeView.Nodes.Add("Informações da Importação dos Históricos Contábeis:")
                    ' The header node is selected so the summary is in view once the detail line
                    ' is added.
                    TreeView.SelectedNode = Nos
                    TreeView.Nodes.Add("Total de registros para importar: " & Variaveis.Nr_Total & " registros. Adicionados: " & Variaveis.Nr_Inseridos & " registros. Desconsiderados (já existentes): " & Variaveis.Nr_Desconsiderados & " registros.")
                    TreeView.SelectedNode = Nos
                ElseIf "Plano de Contas".Equals(ckd_Importacao.GetItemText(ckd_Importacao.Items(i))) Then
                    '*** IMPORTAR PLANO DE CONTAS ***
                    IntegrarPlanoDeContasCTB()
                ElseIf "Contas a Pagar".Equals(ckd_Importacao.GetItemText(ckd_Importacao.Items(i))) Then
                    ' The individual and grouped payable integrations both run before either
                    ' result is checked, so the grouped one still runs when the first reports
                    ' failures. The enum member name is used as it stands.
                    Dim resultadoIntegracaoDuplicatasAPagar = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoDuplicatas(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", Mivorio.Empresarial.IntegracaoTributario.TipoIntegracao.IMPORTTAR_CONTAS_A_PAGAR_MANUAIS, txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)
                    Dim resultadoIntegracaoDuplicatasAPagarAgrupada = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoDuplicatasAgrupadas(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", Mivorio.Empresarial.IntegracaoTributario.TipoIntegracao.IMPORTACAO_CONTAS_A_PAGAR_AGRUPADAS, txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)

                    ' One node per integration, so a user can see which of the two fell short.
                    TreeView.Nodes.Add(String.Format("Total de contas a pagar a integrar: {0} | Total integrado: {1} ", resultadoIntegracaoDuplicatasAPagar.TotalAIntegrar, resultadoIntegracaoDuplicatasAPagar.TotalSucesso))
                    TreeView.Nodes.Add(String.Format("Total de contas a pagar agrupadas a integrar: {0} | Total integrado: {1}", resultadoIntegracaoDuplicatasAPagarAgrupada.TotalAIntegrar, resultadoIntegracaoDuplicatasAPagarAgrupada.TotalSucesso))

                    ' OrElse: a failure in either the individual or the grouped run is enough to
                    ' raise the flag.
                    If Not resultadoIntegracaoDuplicatasAPagar.SucessoTotal OrElse Not resultadoIntegracaoDuplicatasAPagarAgrupada.SucessoTotal Then
                        possuiErroIntegração = True
                    End If
                ElseIf "Contas a Receber".Equals(ckd_Importacao.GetItemText(ckd_Importacao.Items(i))) Then
                    ' Mirrors the payable branch with the receivable enum values. Both
                    ' integrations run in full before their results are checked.
                    Dim resultadoIntegracaoDuplicatasAReceber = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoDuplicatas(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", Mivorio.Empresarial.IntegracaoTributario.TipoIntegracao.IMPORTACAO_CONTAS_A_RECEBER_MANUAIS, txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)
                    Dim resultadoIntegracaoDuplicatasAReceberAgrupada = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoDuplicatasAgrupadas(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", Mivorio.Empresarial.IntegracaoTributario.TipoIntegracao.IMPORTACAO_CONTAS_A_RECEBER_AGRUPADAS, txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)

                    TreeView.Nodes.Add(String.Format("Total de contas a receber a integrar: {0} | Total integrado: {1} ", resultadoIntegracaoDuplicatasAReceber.TotalAIntegrar, resultadoIntegracaoDuplicatasAReceber.TotalSucesso))
                    TreeView.Nodes.Add(String.Format("Total de contas a receber agrupadas a integrar: {0} | Total integrado: {1}", resultadoIntegracaoDuplicatasAReceberAgrupada.TotalAIntegrar, resultadoIntegracaoDuplicatasAReceberAgrupada.TotalSucesso))

                    ' Either receivable run failing raises the shared flag.
                    If Not resultadoIntegracaoDuplicatasAReceber.SucessoTotal OrElse Not resultadoIntegracaoDuplicatasAReceberAgrupada.SucessoTotal Then
                        possuiErroIntegração = True
                    End If
                ElseIf "Controle de Tributos".Equals(ckd_Importacao.GetItemText(ckd_Importacao.Items(i))) Then
                    '*** IMPORTAR TRIBUTOS A RECOLHER ***
                    Dim resultadoIntegracaoTributosDebitos = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoTributosDebitos(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)
                    '*** IMPORTAR CRÉDITOS A UTILIZAR ***
                    Dim resultadoIntegracaoTributosCreditos = New Mivorio.Empresarial.IntegracaoTributario.IntegracaoTributosCreditos(txt_Empresa.Text, txt_Filial.Text, Codigo_Usuario, "Manual", txtConexao.Text).ExecutarIntegracaoCompleta(txt_DtInicial.Text, txt_DtFinal.Text)

                    ' The debit integration runs before the credit one. Each gets its own summary
                    ' node.
                    TreeView.Nodes.Add(String.Format("Total de débitos a integrar: {0} | Total integrado: {1} ", resultadoIntegracaoTributosDebitos.TotalAIntegrar, resultadoIntegracaoTributosDebitos.TotalSucesso))
                    TreeView.Nodes.Add(String.Format("Total de créditos a integrar: {0} | Total integrado: {1}", resultadoIntegracaoTributosCreditos.TotalAIntegrar, resultadoIntegracaoTributosCreditos.TotalSucesso))

                    ' As in the other imports, one failing run out of the pair is enough to flag
                    ' the whole pass.
                    If Not resultadoIntegracaoTributosDebitos.SucessoTotal OrElse Not resultadoIntegracaoTributosCreditos.SucessoTotal Then
                        possuiErroIntegração = True
                    End If
                End If
            Next i

            ' Added only after both lists have finished, so the warning appears once, at the
            ' bottom of the tree.
            If possuiErroIntegração Then
                ' An empty node works as a visual spacer before the warning.
                TreeView.Nodes.Add("")
                ' The path is built and shown here but not written by this method. It joins the
                ' application base folder, a Logs subfolder and the current short date, with
                ' slashes replaced by underscores. For a dd/MM/yyyy culture the name reads
                ' "logIntegracao" + dd_MM_yyyy + ".txt". Any other date separator is kept as is.
                Dim logPath As String = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Logs", "logIntegracao" & DateTime.Now.ToShortDateString.Replace("/", "_") & ".txt")
                TreeView.Nodes.Add("⚠ ATENÇÃO: Algumas integrações apresentaram inconsistências.").ForeColor = Color.Red
                TreeView.Nodes.Add($"Local do arquivo de log: {logPath}")
            End If

            ' Only root-level nodes are scanned, because TreeView.Nodes is the top-level
            ' collection. Child nodes are never highlighted.
            For i As Integer = 0 To TreeView.Nodes.Count - 1 Step 1
                ' Mid is 1-based and tolerates short strings: a node text shorter than 16
                ' characters is returned whole, so it simply fails the comparison and raises no
                ' error.
                If Mid(TreeView.Nodes(i).Text, 1, 16) = "Arquivo Gerado: " Then
                    TreeView.Nodes(i).BackColor = Color.Lavender
                End If
            Next

            ' Lets pending paint messages run so the tree updates show before the status text
            ' changes.
            System.Windows.Forms.Application.DoEvents()
            Variaveis.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' GetCurrentMethod names this method, not the option that failed. The message says
            ' which option failed only if the exception text does.
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        Finally
            '*** ENCERRA A CONEXAO COM O BANCO DE DADOS ***
            ConexaoBancoDadosFireBird.FecharConexao()
            ' Both connections are closed only after all options have run or one has failed, so
            ' every integration above finds them still open.
            cFirebird.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the accounting entries for the chosen company, branch, period and optional document
    ''' range, then integrates them for each origin checked in ckd_Origem_Lcto_Contabil, in list
    ''' order. Validation failure, an empty or disabled origin group, or a "No" answer returns
    ''' without running anything.
    ''' </summary>
    Private Sub IntegrarLancamentosContabeis()
        Dim msgTitulo As String = String.Empty
        Dim _Where_Documento As String = ""

        ' Evaluated once, before validation and confirmation, and the same value goes to every
        ' origin below that takes this parameter.
        Dim integrarCentroDeCustosDesdobrado As Boolean = RealizarDesdobramentoDoCentroDeCustos()

        '*** MONTAR CLAUSULA NR_DOCUMENTO ***
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            ' Added only when both bounds are numeric. If either box is blank or not numeric, no
            ' document filter is applied. For example, 100 and 200 produce " AND (NR_DOCUMENTO >=
            ' '100') AND (NR_DOCUMENTO <= '200')", with the values quoted as text.
            _Where_Documento = String.Format(" AND (NR_DOCUMENTO >= '{0}') AND (NR_DOCUMENTO <= '{1}')", txt_NrDocumento_Inicial.Text, txt_NrDocumento_Final.Text)
        End If

        Try
            '*** VALIDAR DADOS OBRIGATÓRIOS ***
            If Not ValidarDadosObrigatorios() Then Exit Sub

            ' Built inside the Try, after validation, so an invalid date is reported by this
            ' method's handler. Val turns non-numeric company or branch text into 0. Style 112 reads
            ' the date as yyyyMMdd. The upper bound is the day after the final date, so entries at any
            ' time on the final day are included.
            Dim SelLancamentos As String = "SELECT * FROM SEL_LANCAMENTOS_CONTABEIS WHERE (CD_EMPRESA = " & Val(txt_Empresa.Text) & ") AND (CD_FILIAL = " & Val(txt_Filial.Text) & ") AND (CD_LANCAMENTO > 0) AND (DT_LANCAMENTO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyyMMdd") & "', 112)) AND (DT_LANCAMENTO < DATEADD(DAY, 1, CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyyMMdd") & "', 112))) " & _Where_Documento

            ' If the group is disabled the method stops here even when items are checked. Or
            ' evaluates both sides, which has no side effect in this case.
            If ckd_Origem_Lcto_Contabil.CheckedIndices.Count = 0 Or Not grp_Lcto_Contabil.Enabled Then
                MsgBox("NÃO É POSSÍVEL EXECUTAR ESTA OPERAÇÃO SEM QUE HAJA ITENS SELECIONADOS.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub

            ElseIf ckd_Origem_Lcto_Contabil.CheckedIndices.Count > 1 Then
                ' The wording of the confirmation depends on whether one origin or several are
                ' checked.
                msgTitulo = "Confirma Realizar a Integração Contábil dos Itens Selecionados?"
            Else
                msgTitulo = "Confirma Realizar a Integração Contábil do Item Selecionado?"
            End If

            System.Windows.Forms.Application.DoEvents()
            ' Answering No sets the status text and returns before any entries are loaded.
            If MsgBox(msgTitulo, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                Variaveis.st_Status.Text = "Integração Contábil Cancelada."
                Exit Sub
            End If

            ' The query runs once, and every list-based origin below receives this same
            ' ListaDeLancamentos instance. All of them therefore work from one load taken before
            ' any origin runs. The load happens even when only origins that ignore the list are
            ' checked.
            ListaDeLancamentos = New List(Of Contabilidade.LancamentoContabil)(New Contabilidade.LancamentoContabil().CarregarLancamentos(SelLancamentos, Me.Name, True, Nothing))

            For Each i As Integer In ckd_Origem_Lcto_Contabil.CheckedIndices

                ' The Cliente and Fornecedor origins, and Movimentação Cheques further down, take
                ' the dates and company text directly instead of the loaded list. Convert.ToInt32
                ' throws on company text that is not numeric, where Val in the query gave 0. That
                ' exception skips the remaining origins and is reported by the handler below.
                If "Pessoa Conta Contábil - Cliente".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** INTEGRAR CLIENTES ***
                    Contabilidade.LancamentoContabil.IntegrarContasPessoaCliente(txt_DtInicial.Text, txt_DtFinal.Text, Convert.ToInt32(txt_Empresa.Text))
                ElseIf "Pessoa Conta Contábil - Fornecedor".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** INTEGRAR FORNECEDORES ***
                    Contabilidade.LancamentoContabil.IntegrarContasPessoaFornecedor(txt_DtInicial.Text, txt_DtFinal.Text, Convert.ToInt32(txt_Empresa.Text))

                ElseIf "Compara Plano de Contas".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** COMPARA PLANO DE CONTAS ***
                    Throw New NotImplementedException("Funcionalidade não Implementada.")
                ElseIf "Nota Fiscal de Venda".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** NOTAS FISCAIS DE VENDA ***
                    Contabilidade.LancamentoContabil.IntegrarNotaFiscalDeVenda(ListaDeLancamentos, "", "", "", integrarCentroDeCustosDesdobrado, False)

                ElseIf "Nota Fiscal de Entrada".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** NOTAS FISCAIS DE COMPRAS ***
                    Contabilidade.LancamentoContabil.IntegrarNotaFiscalDeEntrada(ListaDeLancamentos, "", "", "", integrarCentroDeCustosDesdobrado, False)
                ElseIf "Outras Notas".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** OUTRAS NOTAS ***
                    Contabilidade.LancamentoContabil.IntegrarOutrasNotas(ListaDeLancamentos, "", "", "", integrarCentroDeCustosDesdobrado, False)
                ElseIf "Contas a Receber".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** CONTAS A RECEBER ***
                    Contabilidade.LancamentoContabil.IntegrarContasAReceber(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Contas a Receber - Baixas".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** CONTAS A RECEBER - BAIXAS ***
                    Contabilidade.LancamentoContabil.IntegrarContasAReceberBaixas(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Contas a Pagar".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** CONTAS A PAGAR ***
                    Contabilidade.LancamentoContabil.IntegrarContasAPagar(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Contas a Pagar - Baixas".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** CONTAS A PAGAR - BAIXAS ***
                    Contabilidade.LancamentoContabil.IntegrarContasAPagarBaixas(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Lançamentos Diários".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** LANÇAMENTOS DIÁRIOS ***
                    Contabilidade.LancamentoContabil.IntegrarLancamentosDiarios(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Transf. Entre Contas Correntes".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** TRANSFERÊNCIAS ENTRE CONTA CORRENTE ***
                    Contabilidade.LancamentoContabil.IntegrarTransferenciasEntreContasCorrentes(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Requisição Contabilização".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** REQUISIÇÃO CONTABILIZAÇÃO ***
                    Contabilidade.LancamentoContabil.IntegrarRequisicaoContabilizacao(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)

                ElseIf "Movimentação Cheques Recebidos".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** MOVIMENTAÇÃO CHEQUES ***
                    Contabilidade.LancamentoContabil.IntegrarMovimentacaoChequesRecebidos(txt_Empresa.Text, txt_Filial.Text, txt_DtInicial.Text, txt_DtFinal.Text)

                ElseIf "Implantação Saldo Inicial".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** IMPLANTACAO SALDO INICIAL ***
                    Contabilidade.LancamentoContabil.IntegrarImplantacaoSaldoInicial(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)
                ElseIf "Conhecimento de Transporte - CT-e".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** CONHECIMENTO DE TRANSPORTES - ELETRÔNICO (CT-e) ***
                    Contabilidade.LancamentoContabil.IntegrarCTe(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)
                ElseIf "Ordem de Produção".Equals(ckd_Origem_Lcto_Contabil.GetItemText(ckd_Origem_Lcto_Contabil.Items(i))) Then
                    '*** ORDEM DE PRODUÇÃO ***
                    Contabilidade.LancamentoContabil.IntegrarOrdemProducao(ListaDeLancamentos, integrarCentroDeCustosDesdobrado)
                End If
            Next i

            ' Reached only when every checked origin completes. Early exits and exceptions skip
            ' the status update and Loading_Fim.
            System.Windows.Forms.Application.DoEvents()
            Variaveis.st_Status.Text = "Pronto."
            Call Loading_Fim()

        Catch ex As Exception
            ' An error in any origin ends the loop, so later checked origins do not run. Control
            ' then returns normally to the caller, whose option loop continues.
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Local do Erro: " & GetType(frm_Integracao_Mivorio_Tributario).Name & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "")
        End Try
    End Sub

#End Region

End Class
