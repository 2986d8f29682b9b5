' Turns a saved sales invoice, identified by lbl_Cod, into one accounts-receivable title header
' plus one receivable instalment for each invoice instalment, and skips all of this when the
' invoice already has a title. The steps run in a fixed order. It checks for an existing title,
' then inserts the header with INSERT...SELECT from the invoice view, then reads back the header's
' generated CD_LANCAMENTO, then subtracts tax retentions from the header total, then copies the
' instalments under that key. The payment form in txt_FrPagto decides whether the title is billed
' to the invoice client or to a TEF entity with a fee percentage taken off. A numeric txt_Moeda
' with a positive quotation also fills the foreign-currency columns. Every statement runs on the
' shared ConexaoBd.CnBanco connection, the status bar of frm_Principal reports each stage, and any
' exception goes to Trata_Erros and returns False.
Imports ADODB
Imports prj_PDV.Funcoes
Imports prj_PDV.Procedures
Imports Pririro.Fiscal
Imports Pririro.Boleto
Imports Pririro.CNAB
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Extensions
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.SuporteOnline
Imports Mivorio.Empresarial.Enums
Imports System.Math
Imports System.Web
Imports nMivorio.Tools.IO
Imports nMivorio.Tools.Extensions
Imports Mivorio.TEF.Interface
Imports Mivorio.TEF.CliSitef
Imports nMivorio.SATCFe.Interface
Imports nMivorio.SATCFe.Enums.Execucao
Imports Mivorio.Empresarial.WebServices.Designs
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 
    ''' Função Geradora de gera os Títulos à Receber Copiando 
    ''' os Títulos e Parcelas Gerados em Notas de Venda.  
    ''' 
    ''' - Resultado = TRUE = Executou Corretamente
    ''' - Resultado = FALSE = Executou com Erro    
    ''' 
    ''' </summary>
    ''' <returns></returns>
    Private Function Gera_Contas_AReceber(ByVal X_Movimenta_Limite_Credito As Boolean) As Boolean

        ' One Try covers the whole method, so any failed text-to-number conversion or SQL error
        ' ends in the Catch with a False result. This method opens no transaction of its own, so
        ' whether statements that ran before the error are kept depends on the connection state
        ' the caller sets.
        Try

            ' Primary key of the header row once it has been read back. It stays 0 when no header
            ' is found, and the method then returns False before any instalment is written.
            Dim Cod_Titulo_Receber As Int64 = 0

            ' Flag on the payment form that moves both the header and the instalments onto the TEF
            ' path. It is read once here and reused in the instalment loop, so both steps take the
            ' same branch. Val turns a blank or non-numeric payment-form code into 0, so the
            ' filter is still a valid numeric comparison.
            Dim X_Gerar_Titulo_TEF As Boolean = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name,
                                                                   "X_GERAR_CR_ENTIDADE_TEF_NOTA_VENDA",
                                                                   "TBL_FINANCEIRO_FORMAS_PAGAMENTO",
                                                                   "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)

            ' Each stage first writes its status text to the main form and then calls DoEvents.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Titulos a Receber."
            ' DoEvents lets the status bar repaint while the rest of the work runs synchronously
            ' on the UI thread.
            System.Windows.Forms.Application.DoEvents()

            ' Recordset used only to find out whether this invoice already has a receivable title.
            Dim rst As New ADODB.Recordset
            Dim vSQL As String = ""

            With rst
                ' All queries here use the same global connection that the INSERT and UPDATE
                ' statements use, so later reads see the rows written earlier in this method.
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes ADO report the real RecordCount, and the checks below
                ' depend on it. A server-side cursor can report -1.
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Uses the same filter as the read-back query further down. Both find the header
                ' through CD_NOTA_FATURAMENTO, so the method relies on there being at most one
                ' header per invoice.
                vSQL = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                       "WHERE CD_NOTA_FATURAMENTO  = " & lbl_Cod.Text

                ' Abrir_RecordSet gets the method and form names along with the SQL, the same call
                ' pattern the other lookups here use.
                Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rst, vSQL)
                vSQL = String.Empty

                ' Repeat-call guard: if the invoice already has a receivable title, the method
                ' reports success without inserting anything. Calling it twice for the same
                ' invoice therefore creates no duplicate header or instalments.
                If .RecordCount > 0 Then
                    .Close()
                    Return True
                End If

                ' The total is kept as a String and mixed with arithmetic below through implicit
                ' conversions in the current culture. The text must therefore parse as a number in
                ' that culture, or the conversion throws and ends in the Catch.
                Dim X_Valor_Total_NF As String = ed_VlTotalNF.Text

                ' The financial discount applies only when X_Deduzir_Desconto_Financeiro is set,
                ' and it is applied before any TEF fee.
                If X_Deduzir_Desconto_Financeiro = True Then

                    ' Example: a total of 1000 with 5 in txt_PrDesconto_Financeiro gives 1000 -
                    ' (1000 * 5) / 100 = 950. The header's VL_TITULO is built from this reduced
                    ' amount. The instalments below are copied from the invoice's own instalment
                    ' values and do not see this reduction.
                    X_Valor_Total_NF = X_Valor_Total_NF - (X_Valor_Total_NF * txt_PrDesconto_Financeiro.Text) / 100

                End If

                ' Reached only when the guard above did not return, so this block handles an
                ' invoice that has no receivable title yet.
                If .RecordCount = 0 Then

                    ' Non-TEF path: the title is billed to the invoice's own client, taken as
                    ' CD_CLIENTE from the view.
                    If X_Gerar_Titulo_TEF = False Then

                        ' The header insert comes first because the instalment rows below need the
                        ' key that the database generates for it.
                        frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho Titulos a Receber."
                        System.Windows.Forms.Application.DoEvents()

                        ' The same currency test decides, in four places, whether the currency
                        ' columns are filled. It must stay identical to the test in the instalment
                        ' loop so that header and instalments agree. "AndAlso" reads txt_VlCotacao
                        ' only when txt_Moeda is numeric; an empty quotation with a numeric currency
                        ' still fails the conversion to a number, which lands in the Catch.
                        If IsNumeric(txt_Moeda.Text) AndAlso txt_VlCotacao.Text > 0 Then

                            ' Header with currency columns. It copies company, branch, client,
                            ' seller, portfolio, payment form and notes from the invoice's view
                            ' row, stores the invoice key as CD_NOTA_FATURAMENTO, fixes
                            ' CD_ORIGEM_DADOS at 14 and uses DT_EMISSAO as both issue and posting
                            ' date. VL_TITULO_MOEDA is divided in SQL, e.g. "950 / 5.25". Replace
                            ' swaps the culture's decimal comma for the dot that SQL needs.
                            ' NR_NUMERO_NFSE is copied only when the view's X_EXIBIR_NUMERO_NFSE
                            ' is 1.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER(" &
                                                      "CD_EMPRESA, " &
                                                      "CD_FILIAL, " &
                                                      "CD_CLIENTE, " &
                                                      "CD_HISTORICO, " &
                                                      "CD_CONVENIO, " &
                                                      "CD_FUNCIONARIO, " &
                                                      "CD_VENDEDOR, " &
                                                      "CD_CARTEIRA, " &
                                                      "CD_FORMA_PAGAMENTO, " &
                                                      "CD_NOTA_FATURAMENTO, " &
                                                      "CD_ORIGEM_DADOS, " &
                                                      "CD_USUARIO, " &
                                                      "CD_USUARIOAT, " &
                                                      "DT_EMISSAO, " &
                                                      "DT_LANCAMENTO, " &
                                                      "NR_PARCELAS, " &
                                                      "DS_OBS, " &
                                                      "NR_DOCUMENTO, " &
                                                      "VL_TITULO, " &
                                                      "CD_MOEDA, " &
                                                      "NR_NUMERO_NFSE, " &
                                                      "VL_TITULO_MOEDA, " &
                                                      "VL_COTACAO, " &
                                                      "DS_ESPECIE, " &
                                                      "X_MOVIMENTA_LIMITE_CREDITO)" &
                                                      " SELECT 	    		       		             " &
                                                      "CD_EMPRESA, " &
                                                      "CD_FILIAL, " &
                                                      "CD_CLIENTE, " &
                                                      "CD_HISTORICO_CR_AUTOMATICO, " &
                                                      "CD_CONVENIO_LANCAMENTO, " &
                                                      "CD_FUNCIONARIO, " &
                                                      "CD_VENDEDOR, " &
                                                      "CD_CARTEIRA, " &
                                                      "CD_FORMA_PAGAMENTO, " &
                                                      "CD_LANCAMENTO, " &
                                                      "14, " &
                                                      "CD_USUARIO, " &
                                                      "CD_USUARIOAT, " &
                                                      "DT_EMISSAO, " &
                                                      "DT_EMISSAO, " &
                                                      "NR_PARCELAS, " &
                                                      "DS_OBS, " &
                                                      "NR_DOCUMENTO, " &
                                                      Replace(CDbl(X_Valor_Total_NF), ",", ".") & ", " &
                                                      " CD_MOEDA, " &
                                                      "CASE WHEN X_EXIBIR_NUMERO_NFSE = 1 THEN NR_NUMERO_NFSE ELSE NULL END, " &
                                                      Replace(CDbl(X_Valor_Total_NF), ",", ".") & " / " & Replace(CDbl(txt_VlCotacao.Text), ",", ".") & ", " &
                                                      "VL_COTACAO, " &
                                                      "DS_ESPECIE, " &
                                                      "       " & Convert.ToInt32(X_Movimenta_Limite_Credito) & " " &
                                                      "FROM DBO.SEL_GERA_TITULOS_ARECEBER_NOTAS_FATURAMENTO " &
                                                      "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                        Else

                            ' Same header without VL_TITULO_MOEDA and VL_COTACAO, used when the
                            ' currency test fails. The other columns match the insert above, so a
                            ' change to one of the four header inserts should be made in all of
                            ' them.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER(" &
                                                      "CD_EMPRESA, " &
                                                      "CD_FILIAL, " &
                                                      "CD_CLIENTE, " &
                                                      "CD_HISTORICO, " &
                                                      "CD_CONVENIO, " &
                                                      "CD_FUNCIONARIO, " &
                                                      "CD_VENDEDOR, " &
                                                      "CD_CARTEIRA, " &
                                                      "CD_FORMA_PAGAMENTO, " &
                                                      "CD_NOTA_FATURAMENTO, " &
                                                      "CD_ORIGEM_DADOS, " &
                                                      "CD_USUARIO, " &
                                                      "CD_USUARIOAT, " &
                                                      "DT_EMISSAO, " &
                                                      "DT_LANCAMENTO, " &
                                                      "NR_PARCELAS, " &
                                                      "DS_OBS, " &
                                                      "NR_DOCUMENTO, " &
                                                      "VL_TITULO, " &
                                                      "CD_MOEDA, " &
                                                      "NR_NUMERO_NFSE, " &
                                                      "DS_ESPECIE, " &
                                                      "X_MOVIMENTA_LIMITE_CREDITO)" &
                                                      " SELECT 	    		       		             " &
                                                      "CD_EMPRESA, " &
                                                      "CD_FILIAL, " &
                                                      "CD_CLIENTE, " &
                                                      "CD_HISTORICO_CR_AUTOMATICO, " &
                                                      "CD_CONVENIO_LANCAMENTO, " &
                                                      "CD_FUNCIONARIO, " &
                                                      "CD_VENDEDOR, " &
                                                      "CD_CARTEIRA, " &
                                                      "CD_FORMA_PAGAMENTO, " &
                                                      "CD_LANCAMENTO, " &
                                                      "14, " &
                                                      "CD_USUARIO, " &
                                                      "CD_USUARIOAT, " &
                                                      "DT_EMISSAO, " &
                                                      "DT_EMISSAO, " &
                                                      "NR_PARCELAS, " &
                                                      "DS_OBS, " &
                                                      "NR_DOCUMENTO, " &
                                                      Replace(CDbl(X_Valor_Total_NF), ",", ".") & ", " &
                                                      " CD_MOEDA, " &
                                                      "CASE WHEN X_EXIBIR_NUMERO_NFSE = 1 THEN NR_NUMERO_NFSE ELSE NULL END, " &
                                                      " DS_ESPECIE, " &
                                                      "       " & Convert.ToInt32(X_Movimenta_Limite_Credito) & " " &
                                                      "FROM DBO.SEL_GERA_TITULOS_ARECEBER_NOTAS_FATURAMENTO " &
                                                      "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                        End If

                    Else

                        ' TEF path: the receivable is billed to the card-processing entity
                        ' configured on the payment form. That code replaces the invoice client in
                        ' CD_CLIENTE.
                        Dim Cd_Entidade_TEF As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_ENTIDADE_TEF", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)

                        ' If the entity code is blank or non-numeric, no header is inserted. The
                        ' read-back below then finds nothing and the method returns False.
                        If IsNumeric(Cd_Entidade_TEF) = True Then

                            ' Administrator fee percentage configured on the same payment form. It
                            ' reduces the amount credited by the TEF entity.
                            Dim X_PR_ADMINISTRADORA_TEF As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "PR_ADMINISTRADORA_TEF", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)

                            ' A missing or non-numeric fee counts as 0 %, which leaves the total
                            ' unchanged.
                            If Not IsNumeric(X_PR_ADMINISTRADORA_TEF) = True Then X_PR_ADMINISTRADORA_TEF = "0"

                            ' Example: a total of 950 with a 3 % fee gives 950 - (3 * 950) / 100 =
                            ' 921.5. The fee is applied after any financial discount taken above.
                            ' The instalment loop later applies the same percentage to each
                            ' instalment separately.
                            X_Valor_Total_NF = X_Valor_Total_NF - (X_PR_ADMINISTRADORA_TEF * X_Valor_Total_NF) / 100

                            ' Same currency test as in the non-TEF branch and in the instalment
                            ' loop.
                            If IsNumeric(txt_Moeda.Text) AndAlso txt_VlCotacao.Text > 0 Then

                                ' Currency variant of the TEF header. It matches the non-TEF
                                ' currency insert except that CD_CLIENTE is the TEF entity code,
                                ' written directly into the SQL text, and VL_TITULO and
                                ' VL_TITULO_MOEDA start from the fee-reduced total.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER(" &
                                                          "CD_EMPRESA, " &
                                                          "CD_FILIAL, " &
                                                          "CD_CLIENTE, " &
                                                          "CD_HISTORICO, " &
                                                          "CD_CONVENIO, " &
                                                          "CD_FUNCIONARIO, " &
                                                          "CD_VENDEDOR, " &
                                                          "CD_CARTEIRA, " &
                                                          "CD_FORMA_PAGAMENTO, " &
                                                          "CD_NOTA_FATURAMENTO, " &
                                                          "CD_ORIGEM_DADOS, " &
                                                          "CD_USUARIO, " &
                                                          "CD_USUARIOAT, " &
                                                          "DT_EMISSAO, " &
                                                          "DT_LANCAMENTO, " &
                                                          "NR_PARCELAS, " &
                                                          "DS_OBS, " &
                                                          "NR_DOCUMENTO, " &
                                                          "VL_TITULO, " &
                                                          "CD_MOEDA, " &
                                                          "NR_NUMERO_NFSE, " &
                                                          "VL_TITULO_MOEDA, " &
                                                          "VL_COTACAO, " &
                                                          "DS_ESPECIE, " &
                                                          "X_MOVIMENTA_LIMITE_CREDITO)" &
                                                          " SELECT 	    		       		             " &
                                                          "CD_EMPRESA, " &
                                                          "CD_FILIAL, " &
                                                          "" & Cd_Entidade_TEF & ", " &
                                                          "CD_HISTORICO_CR_AUTOMATICO, " &
                                                          "CD_CONVENIO_LANCAMENTO, " &
                                                          "CD_FUNCIONARIO, " &
                                                          "CD_VENDEDOR, " &
                                                          "CD_CARTEIRA, " &
                                                          "CD_FORMA_PAGAMENTO, " &
                                                          "CD_LANCAMENTO, " &
                                                          "14, " &
                                                          "CD_USUARIO, " &
                                                          "CD_USUARIOAT, " &
                                                          "DT_EMISSAO, " &
                                                          "DT_EMISSAO, " &
                                                          "NR_PARCELAS, " &
                                                          "DS_OBS, " &
                                                          "NR_DOCUMENTO, " &
                                                          Replace(CDbl(X_Valor_Total_NF), ",", ".") & ", " &
                                                          " CD_MOEDA, " &
                                                          "CASE WHEN X_EXIBIR_NUMERO_NFSE = 1 THEN NR_NUMERO_NFSE ELSE NULL END, " &
                                                          Replace(CDbl(X_Valor_Total_NF), ",", ".") & " / " & Replace(CDbl(txt_VlCotacao.Text), ",", ".") & ", " &
                                                          "VL_COTACAO, " &
                                                          "DS_ESPECIE, " &
                                                          "       " & Convert.ToInt32(X_Movimenta_Limite_Credito) & " " &
                                                          "FROM DBO.SEL_GERA_TITULOS_ARECEBER_NOTAS_FATURAMENTO " &
                                                          "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                            Else

                                ' TEF header without the currency columns. Only CD_CLIENTE and the
                                ' fee-reduced VL_TITULO differ from the plain non-TEF insert.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER(" &
                                                          "CD_EMPRESA, " &
                                                          "CD_FILIAL, " &
                                                          "CD_CLIENTE, " &
                                                          "CD_HISTORICO, " &
                                                          "CD_CONVENIO, " &
                                                          "CD_FUNCIONARIO, " &
                                                          "CD_VENDEDOR, " &
                                                          "CD_CARTEIRA, " &
                                                          "CD_FORMA_PAGAMENTO, " &
                                                          "CD_NOTA_FATURAMENTO, " &
                                                          "CD_ORIGEM_DADOS, " &
                                                          "CD_USUARIO, " &
                                                          "CD_USUARIOAT, " &
                                                          "DT_EMISSAO, " &
                                                          "DT_LANCAMENTO, " &
                                                          "NR_PARCELAS, " &
                                                          "DS_OBS, " &
                                                          "NR_DOCUMENTO, " &
                                                          "VL_TITULO, " &
                                                          "CD_MOEDA, " &
                                                          "NR_NUMERO_NFSE, " &
                                                          "DS_ESPECIE, " &
                                                          "X_MOVIMENTA_LIMITE_CREDITO)" &
                                                          " SELECT 	    		       		             " &
                                                          "CD_EMPRESA, " &
                                                          "CD_FILIAL, " &
                                                          "" & Cd_Entidade_TEF & ", " &
                                                          "CD_HISTORICO_CR_AUTOMATICO, " &
                                                          "CD_CONVENIO_LANCAMENTO, " &
                                                          "CD_FUNCIONARIO, " &
                                                          "CD_VENDEDOR, " &
                                                          "CD_CARTEIRA, " &
                                                          "CD_FORMA_PAGAMENTO, " &
                                                          "CD_LANCAMENTO, " &
                                                          "14, " &
                                                          "CD_USUARIO, " &
                                                          "CD_USUARIOAT, " &
                                                          "DT_EMISSAO, " &
                                                          "DT_EMISSAO, " &
                                                          "NR_PARCELAS, " &
                                                          "DS_OBS, " &
                                                          "NR_DOCUMENTO," & Replace(CDbl(X_Valor_Total_NF), ",", ".") & ", " &
                                                          " CD_MOEDA, " &
                                                          "CASE WHEN X_EXIBIR_NUMERO_NFSE = 1 THEN NR_NUMERO_NFSE ELSE NULL END, " &
                                                          " DS_ESPECIE, " &
                                                          "       " & Convert.ToInt32(X_Movimenta_Limite_Credito) & " " &
                                                          "FROM DBO.SEL_GERA_TITULOS_ARECEBER_NOTAS_FATURAMENTO " &
                                                          "WHERE CD_LANCAMENTO = " & lbl_Cod.Text)

                            End If

                        End If

                    End If

                End If
                ' Closes the check recordset. The header, if one was inserted, is now in the table
                ' and is looked up again below.
                .Close()
            End With

            ' Drops the reference to the check recordset.
            rst = Nothing
            ' Read-back stage: the generated key is not returned by Execute, so it is found again
            ' through the invoice code.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código Gerado pelo Cabeçalho."
            System.Windows.Forms.Application.DoEvents()

            ' Second recordset, opened after the insert, so it reads the newly written header.
            Dim rsTmp0 As New ADODB.Recordset
            With rsTmp0
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The header is found again by its invoice code, which depends on the
                ' one-header-per-invoice guard above. If several rows matched, only the first
                ' row's CD_LANCAMENTO would be used.
                vSQL = "SELECT CD_LANCAMENTO " &
                       "FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER  " &
                       "WHERE CD_NOTA_FATURAMENTO  = " & lbl_Cod.Text

                ' Opened with the same client-side cursor settings, so RecordCount below is
                ' reliable.
                Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rsTmp0, vSQL)
                vSQL = String.Empty

                ' No row means no header was inserted, for example on the TEF path with a
                ' non-numeric entity code.
                If .RecordCount = 0 Then
                    Cod_Titulo_Receber = 0
                Else
                    ' Key of the new header. All retention updates and every instalment row below
                    ' refer to it.
                    Cod_Titulo_Receber = .Fields.Item("CD_LANCAMENTO").Value
                End If
                ' Closing here leaves Cod_Titulo_Receber as the only state carried into the later
                ' stages.
                .Close()
            End With
            rsTmp0 = Nothing

            ' Stops before the retention updates and instalments, so no instalment is written
            ' without a header. This False is returned directly and is not passed to Trata_Erros.
            If Cod_Titulo_Receber = 0 Then Return False

            ' Mensagem only holds the retention amount text used in the first retention update.
            Dim Mensagem As String = ""

            ' Receives X_DESCONTA_RETENCAO_PARCELAS, the flag for subtracting the whole retention
            ' amount. It stays False if the payment form is not found.
            Dim Ret_PIS As Boolean = False
            ' Receives X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS, the flag for subtracting only PIS
            ' and COFINS. It stays False if the payment form is not found.
            Dim Ret_COFINS As Boolean = False

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Entidade."
            System.Windows.Forms.Application.DoEvents()

            ' Client-level flag read from TBL_ENTIDADES. When it is True, neither retention update
            ' below runs and the header keeps its full computed total.
            Dim X_DESCONTA_RETENCAO_TOTAL_NF As Boolean = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name,
                                                                             "X_DESCONTA_RETENCAO_TOTAL_NF",
                                                                             "TBL_ENTIDADES",
                                                                             "CD_ENTIDADE = " & Val(txt_Cliente.Text), "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."
            System.Windows.Forms.Application.DoEvents()

            ' Desconto Retenção Imposto - Parcelas - Lanca Titulos em Aberto

            Dim rsTmp1 As New ADODB.Recordset
            ' Reads both retention flags of the payment form in one query.
            With rsTmp1
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Val on the payment-form code keeps the filter numeric even when the field is
                ' blank.
                vSQL = "SELECT X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS, X_DESCONTA_RETENCAO_PARCELAS " &
                       "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                       "WHERE (CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text) & ")"

                Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rsTmp1, vSQL)
                vSQL = String.Empty

                ' With no matching payment form both flags stay False, and no retention is
                ' subtracted.
                If .RecordCount > 0 Then
                    ' The field values are converted implicitly to Boolean. A NULL column value
                    ' would fail that conversion and end in the Catch.
                    Ret_PIS = .Fields.Item("X_DESCONTA_RETENCAO_PARCELAS").Value
                    Ret_COFINS = .Fields.Item("X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS").Value
                End If
                .Close()
            End With
            ' Drops the reference to the payment-form flag recordset.
            rsTmp1 = Nothing

            ' First retention rule: the whole ed_VlRetencoes amount is taken off the header.
            ' Example: VL_TITULO 950 with retentions of 30 becomes 920. Only the header is
            ' updated; the instalment rows written later keep the invoice's instalment values.
            If X_DESCONTA_RETENCAO_TOTAL_NF = False And Ret_PIS = True Then

                ' The retention text must parse as a number in the current culture for the CDbl
                ' below to succeed.
                Mensagem = ed_VlRetencoes.Text

                ' Status update before the retention update.
                frm_Principal.st_Status.Text = "Aguarde... Calculando Desconto Retenção Imposto."
                System.Windows.Forms.Application.DoEvents()

                ' The update subtracts in SQL from the value already stored, so the financial
                ' discount or TEF fee applied earlier is kept and the retention comes off on top
                ' of it.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                                          "SET VL_TITULO = VL_TITULO - " & Replace(CDbl(Mensagem), ",", ".") & " " &
                                          "WHERE CD_LANCAMENTO = " & Cod_Titulo_Receber)

            End If

            ' Second rule, which runs only when Ret_PIS is False, so the two rules never both
            ' reduce the same header. Only the PIS and COFINS retention is taken off.
            If X_DESCONTA_RETENCAO_TOTAL_NF = False And Ret_PIS = False Then
                ' With Ret_COFINS False as well, the header keeps its computed total.
                If Ret_COFINS = True Then

                    ' A positive value in the product-retention field takes priority. Otherwise
                    ' the PIS and COFINS amounts stored on the invoice are summed from the
                    ' database. The comparison converts the text implicitly, so a blank field ends
                    ' in the Catch.
                    If ed_VlRetencoes_Produtos.Text > 0 Then

                        ' Status update before the product-retention update.
                        frm_Principal.st_Status.Text = "Aguarde... Calculando Desconto Retenção Imposto - PIS/COFINS."
                        System.Windows.Forms.Application.DoEvents()

                        ' Example: VL_TITULO 950 with 36.5 in ed_VlRetencoes_Produtos becomes
                        ' 913.5.
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                                                  "SET VL_TITULO = VL_TITULO - " & Replace(CDbl(ed_VlRetencoes_Produtos.Text), ",", ".") & " " &
                                                  "WHERE CD_LANCAMENTO = " & Cod_Titulo_Receber)

                    Else

                        ' Status update before reading the stored PIS amount.
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis Retido."
                        System.Windows.Forms.Application.DoEvents()


                        ' Sum of VL_PIS for this invoice. A non-numeric result, for example when
                        ' nothing matches, counts as 0, so the update below still runs.
                        Dim vVlPis As String = Sum_Campo_Tabela("VL_PIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text)
                        ' Defaulting to "0" makes the later CDbl always succeed for this value.
                        If IsNumeric(vVlPis) = False Then vVlPis = "0"

                        ' Status update before reading the stored COFINS amount.
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Cofins Retido."
                        System.Windows.Forms.Application.DoEvents()


                        ' Sum of VL_COFINS for the same invoice, with the same default to 0.
                        Dim vVlCofins As String = Sum_Campo_Tabela("VL_COFINS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & lbl_Cod.Text)
                        ' With both sums at 0, the update below subtracts 0 and leaves the title
                        ' unchanged.
                        If IsNumeric(vVlCofins) = False Then vVlCofins = "0"

                        ' Status update before the PIS/COFINS update.
                        frm_Principal.st_Status.Text = "Aguarde... Calculando Desconto Retenção Imposto - PIS/COFINS."
                        System.Windows.Forms.Application.DoEvents()

                        ' Example: PIS 6.5 plus COFINS 30 takes 36.5 off VL_TITULO. The two values
                        ' are added as numbers first, so the separator is swapped only once, on
                        ' the sum.
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                                                  "SET VL_TITULO = VL_TITULO - " & Replace(CDbl(vVlPis) + CDbl(vVlCofins), ",", ".") & " " &
                                                  "WHERE CD_LANCAMENTO = " & Cod_Titulo_Receber)

                    End If

                End If
            End If

            ' Status update before the instalment stage. Instalments come from the invoice, not
            ' from the header's adjusted total.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas do Titulos a Receber."
            System.Windows.Forms.Application.DoEvents()

            ' Recordset over the invoice's instalments.
            Dim rsTmp2 As New ADODB.Recordset
            With rsTmp2
                ' Same connection, so the instalment inserts and this read share one session.
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is needed here too so RecordCount is reliable.
                .CursorLocation = CursorLocationEnum.adUseClient

                '**************** ENTRADAS ****************

                vSQL = "SELECT CD_LANCAMENTO, CD_CARTEIRA, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA, VL_COMISSAO_PARCELA " &
                       "FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS " &
                       " WHERE CD_LANCAMENTO  = " & lbl_Cod.Text

                ' Reads each invoice instalment with its portfolio, number, due date, value and
                ' commission.
                Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, rsTmp2, vSQL)
                ' Clears the SQL text after the instalment query has been opened.
                vSQL = String.Empty

                ' An invoice without instalments leaves a header with no instalments, and the
                ' method still returns True.
                If .RecordCount > 0 Then
                    ' Each invoice instalment becomes one receivable instalment with the same
                    ' number, due date, portfolio and commission.
                    While Not .EOF
                        ' Uses the flag read at the start, so the instalments follow the same TEF
                        ' branch as the header.
                        If X_Gerar_Titulo_TEF = False Then
                            ' Re-evaluated for every row with the same test used for the header.
                            ' Changing only one of them would let the header and instalments
                            ' disagree about the currency columns.
                            If IsNumeric(txt_Moeda.Text) AndAlso txt_VlCotacao.Text > 0 Then

                                ' An empty CD_CARTEIRA is written as the SQL literal NULL. The due
                                ' date is sent as year-month-day text converted on the server, so
                                ' the day and month order does not depend on the server language.
                                ' VL_PARCELA_MOEDA is divided in VB, not in SQL: 475 / 5.25 gives
                                ' about 90.476, and then the separator is swapped.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS(    " &
                                                          "CD_LANCAMENTO,           " &
                                                          "CD_CARTEIRA,                                                                                " &
                                                          "NR_PARCELA,                         " &
                                                          "CD_USUARIO,             " &
                                                          "CD_USUARIOAT,       " &
                                                          "DT_VENCIMENTO,                                                                                     " &
                                                          "VL_PARCELA,                                             " &
                                                          "VL_PARCELA_MOEDA,                                                                    " &
                                                          "VL_COMISSAO_PARCELA) " &
                                                          "VALUES                                                  (" & Cod_Titulo_Receber & " , " &
                                                          IIf(IsDBNull(.Fields("CD_CARTEIRA").Value), "NULL", .Fields("CD_CARTEIRA").Value) & ", " &
                                                          .Fields("NR_PARCELA").Value & ", " &
                                                          Variaveis.Codigo_Usuario & ", " &
                                                          Variaveis.Codigo_Usuario & ", CONVERT(DATETIME, '" &
                                                          Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                                          Replace(.Fields("VL_PARCELA").Value, ",", ".") & ", " &
                                                          Replace(.Fields("VL_PARCELA").Value / CDbl(txt_VlCotacao.Text), ",", ".") & "," &
                                                          Replace(.Fields("VL_COMISSAO_PARCELA").Value, ",", ".") & ")")
                            Else
                                ' Same instalment without VL_PARCELA_MOEDA. Value and commission
                                ' are copied unchanged from the invoice instalment.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS(    " &
                                                          "CD_LANCAMENTO,           " &
                                                          "CD_CARTEIRA,                                                                                " &
                                                          "NR_PARCELA,                         " &
                                                          "CD_USUARIO,             " &
                                                          "CD_USUARIOAT,       " &
                                                          "DT_VENCIMENTO,                                                                                     " &
                                                          "VL_PARCELA,                                            " &
                                                          "VL_COMISSAO_PARCELA) " &
                                                          "VALUES                                                  (" & Cod_Titulo_Receber & " , " &
                                                          IIf(IsDBNull(.Fields("CD_CARTEIRA").Value), "NULL", .Fields("CD_CARTEIRA").Value) & ", " &
                                                          .Fields("NR_PARCELA").Value & ", " &
                                                          Variaveis.Codigo_Usuario & ", " &
                                                          Variaveis.Codigo_Usuario & ", CONVERT(DATETIME, '" &
                                                          Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                                          Replace(.Fields("VL_PARCELA").Value, ",", ".") & "," &
                                                          Replace(.Fields("VL_COMISSAO_PARCELA").Value, ",", ".") & ")")
                            End If
                        Else
                            ' On this path Cd_Entidade_TEF receives PR_ADMINISTRADORA_TEF, the fee
                            ' percentage. It is read again from the payment form for every
                            ' instalment.
                            Dim Cd_Entidade_TEF As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "PR_ADMINISTRADORA_TEF", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Val(txt_FrPagto.Text), "", "", False)

                            ' A missing or non-numeric fee counts as 0 %, so the instalment value
                            ' is copied unchanged.
                            If IsNumeric(Cd_Entidade_TEF) = False Then Cd_Entidade_TEF = "0"

                            ' Copies the invoice instalment value as text in the current culture
                            ' before the fee is deducted.
                            Dim X_Valor_Parcela As String = CStr(.Fields("VL_PARCELA").Value)

                            ' Same fee formula as the header, applied to each instalment. Example:
                            ' 475 at 3 % gives 475 - 3 * 475 / 100 = 460.75.
                            X_Valor_Parcela = CStr(CDbl(X_Valor_Parcela) - CDbl(Cd_Entidade_TEF) * CDbl(X_Valor_Parcela) / 100)

                            ' Same currency test again, now on the TEF path.
                            If IsNumeric(txt_Moeda.Text) AndAlso txt_VlCotacao.Text > 0 Then

                                ' TEF instalment with currency. Both VL_PARCELA and
                                ' VL_PARCELA_MOEDA start from the fee-reduced value. Example:
                                ' 460.75 / 5.25 is about 87.76.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS(    " &
                                                          "CD_LANCAMENTO,           " &
                                                          "CD_CARTEIRA,                                                                                " &
                                                          "NR_PARCELA,                         " &
                                                          "CD_USUARIO,             " &
                                                          "CD_USUARIOAT,       " &
                                                          "DT_VENCIMENTO,                                                                                     " &
                                                          "VL_PARCELA,                                             " &
                                                          "VL_PARCELA_MOEDA,                                        " &
                                                          "VL_COMISSAO_PARCELA) " &
                                                          "VALUES                                                  (" & Cod_Titulo_Receber & " , " &
                                                          IIf(IsDBNull(.Fields("CD_CARTEIRA").Value), "NULL", .Fields("CD_CARTEIRA").Value) & ", " &
                                                          .Fields("NR_PARCELA").Value & ", " &
                                                          Variaveis.Codigo_Usuario & ", " &
                                                          Variaveis.Codigo_Usuario & ", CONVERT(DATETIME, '" &
                                                          Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                                          Replace(X_Valor_Parcela, ",", ".") & ", " &
                                                          Replace(CDbl(X_Valor_Parcela) / CDbl(txt_VlCotacao.Text), ",", ".") & "," &
                                                          Replace(.Fields("VL_COMISSAO_PARCELA").Value, ",", ".") & ")")

                            Else

                                ' TEF instalment without currency. Only VL_PARCELA differs from
                                ' the plain insert, carrying the fee-reduced value.
                                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS(    " &
                                                          "CD_LANCAMENTO,           " &
                                                          "CD_CARTEIRA,                                                                                " &
                                                          "NR_PARCELA,                         " &
                                                          "CD_USUARIO,             " &
                                                          "CD_USUARIOAT,       " &
                                                          "DT_VENCIMENTO,                                                                                     " &
                                                          "VL_PARCELA,                              " &
                                                          "VL_COMISSAO_PARCELA) " &
                                                          "VALUES                                                  (" & Cod_Titulo_Receber & " , " &
                                                          IIf(IsDBNull(.Fields("CD_CARTEIRA").Value), "NULL", .Fields("CD_CARTEIRA").Value) & ", " &
                                                          .Fields("NR_PARCELA").Value & ", " &
                                                          Variaveis.Codigo_Usuario & ", " &
                                                          Variaveis.Codigo_Usuario & ", CONVERT(DATETIME, '" &
                                                          Format(CDate(.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                                          Replace(X_Valor_Parcela, ",", ".") & "," &
                                                          Replace(.Fields("VL_COMISSAO_PARCELA").Value, ",", ".") & ")")
                            End If
                        End If
                        ' Advances to the next instalment. Without this step the loop would never
                        ' reach EOF.
                        .MoveNext()
                    End While
                End If
                ' Closes the instalment recordset after the last instalment has been written.
                .Close()
            End With
            ' Drops the reference to the instalment recordset.
            rsTmp2 = Nothing

            ' Reached only after the header, any retention update and all instalments have been
            ' written without an exception.
            frm_Principal.st_Status.Text = "Pronto. Titulos Gerados com Sucesso."
            ' Clears the local key once it is no longer needed.
            Cod_Titulo_Receber = 0
            ' Assigning to the function name sets the value returned when End Function is reached.
            Gera_Contas_AReceber = True

        Catch Ex As Exception
            ' Adds the method name to the exception text before passing it to Trata_Erros with
            ' this form's name.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            ' Reports failure to the caller. Rows written before the exception are not removed by
            ' this method.
            Gera_Contas_AReceber = False

        End Try

    End Function

End Class
