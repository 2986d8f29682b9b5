' Runs the checks and adjustments the invoicing form makes before billing a document. The
' payment-method discount routine reads that method's limits, then resets the discount, fills in a
' suggested one, or sends the user to the authorization form. Most X_ functions are guards: they
' return True when billing must stop, usually after showing a message. Shared state links them:
' error-provider marks set here are later detected by X_Campos_Nao_Validados, and
' X_Autorizou_Credito and frm_Chamou are used around the authorization form. The stock check also
' sets the document-wide sale flags and refreshes each material's last-sale date.
Imports ADODB
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

#Region "Controles"

#End Region

#Region "Variaveis Diversas"

#End Region

#Region "Constantes para Evitar Literal"

#End Region

#Region "Metodos Diversos"

    ''' <summary>
    ''' Pr_Desconto is passed by value, so assigning to it changes only the local copy used in the
    ''' comparisons further down. X_Verifica_Valor turns on the maximum-discount checks.
    ''' </summary>
    Private Sub Get_Verifica_Percentual_Desconto_FrPagto(Pr_Desconto As String, Optional X_Verifica_Valor As Boolean = False)

        Try

            ' The payment code is concatenated into the query below, so a non-numeric value
            ' returns here before any lookup or status change.
            If IsNumeric(txt_FrPagto.Text) = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Desconto Forma de Pagamento."
            ' DoEvents lets the status text repaint before the query blocks the form.
            Application.DoEvents()

            Dim ADOcmd As New ADODB.Recordset
            Dim DSQL As String = ""

            With ADOcmd
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If .State = ObjectStateEnum.adStateOpen Then
                    .Close()
                End If

                ' Only payment methods marked X_SOMENTE_VENDA = 1 match. When no row is found, the
                ' discount fields are left as they are.
                DSQL = "SELECT VL_MAXIMO_DESCONTO, PR_MAXIMO_DESCONTO, PR_DESCONTO_SUGERIDO, VL_MINIMO_VENDA_PERMITIR_DESCONTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text & " AND (X_SOMENTE_VENDA = 1)"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ADOcmd, DSQL)

                DSQL = String.Empty

                If .RecordCount > 0 Then

                    ' The minimum-sale rule applies only when a minimum above zero is configured
                    ' and some discount, by percent or by value, is requested.
                    If CDbl(.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value) > 0 AndAlso (CDbl(Pr_Desconto) > 0 Or CDbl(txt_VlDesconto.Text) > 0) Then

                        ' Products and services are added together for the comparison. For
                        ' example, a minimum of 500 with products 300 and services 100 gives 400,
                        ' so the discount is refused and zeroed.
                        If CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text) < CDbl(.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value) Then

                            MsgBox("DESCONTO NÃO PERMITIDO!" & vbCrLf & "VALOR DE VENDA INFERIOR AO MINIMO PERMITIDO!" & vbCrLf & "Total Produtos/Serviços: " & Format(CDbl(ed_VlProdutos.Text) + CDbl(ed_VlServicos.Text), "Standard") & vbCrLf & "Valor Mínimo de Venda: " & Format(CDbl(.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value), "Standard"), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Pr_Desconto = 0
                            txt_VlDesconto.Text = 0
                            Call Formata_Campos()

                            Exit Sub

                        End If

                    End If

                    ' A suggested percent above zero replaces the percent passed in. The discount
                    ' value is computed on products only, so products 200 at 5 percent give 200 *
                    ' (5 / 100) = 10.
                    If CDbl(.Fields("PR_DESCONTO_SUGERIDO").Value) > 0 Then
                        Pr_Desconto = .Fields("PR_DESCONTO_SUGERIDO").Value
                        If CDbl(Pr_Desconto) > 0 Then
                            txt_VlDesconto.Text = CDbl(ed_VlProdutos.Text) * (CDbl(Pr_Desconto) / 100)
                        Else
                            txt_VlDesconto.Text = 0

                        End If
                    End If

                    ' The limits are skipped once credit is already authorized, or when the caller
                    ' did not ask for value verification.
                    If Not X_Autorizou_Credito Then
                        If X_Verifica_Valor Then
                            ' The value limit takes precedence. The percent limit is consulted
                            ' only when VL_MAXIMO_DESCONTO is zero or less.
                            If CDbl(.Fields("VL_MAXIMO_DESCONTO").Value) > 0 Then
                                If CDbl(txt_VlDesconto.Text) > CDbl(.Fields("VL_MAXIMO_DESCONTO").Value) Then
                                    MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & "Valor Máximo de Desconto Configurado: " & .Fields("VL_MAXIMO_DESCONTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    ' frm_Chamou carries the caller context for the authorization
                                    ' form. X_Autorizou_Credito is read again right after that
                                    ' form, so its value at that point decides whether the
                                    ' discount stays.
                                    frm_Chamou = Me.Name & "_Desconto"
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                    If Not X_Autorizou_Credito Then
                                        ' The error mark left on txt_VlDesconto keeps
                                        ' X_Campos_Nao_Validados returning True until it is
                                        ' cleared, as happens on the authorized branch.
                                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "O Valor de Desconto Informado não está Autorizado para a Forma de Pagamento Atual.")
                                        txt_VlDesconto.Text = 0
                                        txt_VlDesconto.Focus()
                                    Else
                                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")
                                    End If
                                End If
                            Else
                                If CDbl(.Fields("PR_MAXIMO_DESCONTO").Value) > 0 Then
                                    If CDbl(Pr_Desconto) > CDbl(.Fields("PR_MAXIMO_DESCONTO").Value) Then
                                        MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." & vbCrLf & "Percentual Máximo de Desconto Configurado: " & .Fields("PR_MAXIMO_DESCONTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                        frm_Chamou = Me.Name & "_Desconto"
                                        Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                        If Not X_Autorizou_Credito Then
                                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "O Valor de Desconto Informado não está Autorizado para a Forma de Pagamento Atual.")
                                            Pr_Desconto = 0
                                            txt_VlDesconto.Text = 0
                                            txt_VlDesconto.Focus()
                                        Else
                                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Runs whenever a payment-method row was found, so any recalculated or zeroed
                    ' discount is reformatted.
                    Call Formata_Campos()

                End If

                .Close()

            End With

            ADOcmd = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Errors, including a failed CDbl on a blank text box, are reported with the method
            ' name and are not rethrown.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a generic billing-failure message.
    ''' </summary>
    Private Sub Erro_Faturar_Nota()
        MsgBox("ERRO AO FATURAR NOTA FISCAL.", MsgBoxStyle.Information, My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' True when lbl_Cod holds no number. The other methods here build SQL from lbl_Cod.Text, so
    ''' they depend on it being numeric.
    ''' </summary>
    Private Function X_Lancamento_Incompleto() As Boolean
        X_Lancamento_Incompleto = IIf(IsNumeric(lbl_Cod.Text) = False, True, False)
    End Function

    ''' <summary>
    ''' CDbl on ed_Status throws if the text is not numeric.
    ''' </summary>
    Private Function X_Documento_Importado() As Boolean

        If CDbl(ed_Status.Text) = DOCUMENTO_IMPORTADO Then
            MsgBox("ATENÇÃO! DOCUMENTO IMPORTADO - IMPOSSÍVEL CONTINUAR.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Blocks only when the status is invoiced and neither electronic flag is set. In that case it
    ''' reprints through Relatorio(0). The flags are declared ByRef but are only read.
    ''' </summary>
    Private Function X_Nota_Faturada(ByRef X_NFe As Boolean, ByRef X_NFSe As Boolean) As Boolean

        If Documento_Status() = STATUS_FATURADO And X_NFe = False And X_NFSe = False Then
            MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", MsgBoxStyle.Information, My.Application.Info.Title)
            Call Relatorio(0)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function X_Nota_Eletronica_Faturada(ByRef X_NFe As Boolean) As Boolean
        ' And rather than AndAlso means Documento_Status is called even when X_NFe is False. The
        ' result is True only when both conditions hold.
        Return Documento_Status() = STATUS_FATURADO And X_NFe
    End Function

    Private Function X_Documento_Sem_Valor() As Boolean

        ' Zero and negative totals are both treated as having no value.
        If CDbl(ed_VlTotalNF.Text) <= 0 Then
            MsgBox("Documento sem Valor para Faturamento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function X_Quantidade_Volumes_Zerada() As Boolean

        ' Zero or negative volume counts block billing. A non-numeric text makes CDbl throw.
        If CDbl(txt_QtdeVolumes.Text) <= NUMERO_ZERO Then
            MsgBox("A Quantidade de Volumes Não Foi Informada! É Necessário" & vbCrLf &
                   "Informar a Quantidade de Volumes no Documento para Faturamento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function X_Documento_Faturado_Sefaz() As Boolean

        Dim Chave As String = String.Empty
        Dim SefazMsgRetorno As String = String.Empty

        ' The access key and SEFAZ message are read back after this lookup for document type
        ' "NFV", this entry, company and branch.
        Call Retorna_Chave_Lancamento_Serie("NFV", lbl_Cod.Text, Chave, SefazMsgRetorno, Variaveis.Codigo_Empresa, ed_Filial.Text)

        ' Any non-blank key blocks the process, whatever status the SEFAZ message reports.
        If Trim(Chave) <> "" Then
            MsgBox("A T E N Ç Ã O ! ! !" & vbCrLf & vbCrLf &
                   "ESTE DOCUMENTO JÁ ESTÁ FATURADO COM A CHAVE DE ACESSO NÚMERO:" &
                   vbCrLf & Chave &
                   vbCrLf & " COM STATUS NA SEFAZ: " & SefazMsgRetorno &
                   vbCrLf & vbCrLf &
                   "O PROCESSO NÃO PODERÁ CONTINUAR" & vbCrLf & vbCrLf &
                   "INFORME O ADMINISTRADOR DO SISTEMA!", MsgBoxStyle.Critical, My.Application.Info.Title)
            Return True
        End If

        Return False

    End Function

#End Region

#Region "Metodos Validacao"

    ''' <summary>
    ''' Both IsNumeric calls always run because of And. The block applies only when both codes are
    ''' numeric and Get_Cliente_Bloqueado returns False. Every other case clears the mark on
    ''' txt_Cliente.
    ''' </summary>
    Private Function X_Faturamento_Bloqueado_Para_Cliente() As Boolean

        If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) AndAlso Not Get_Cliente_Bloqueado(Me, txt_FrPagto.Text, txt_Cliente.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Cliente, "Faturamento Bloqueado para esse Cliente nas Vendas a Prazo.")
            Return True
        Else
            Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Cliente, "")
            Return False
        End If

    End Function

    Private Function X_Campos_Nao_Validados() As Boolean

        ' Picks up any error-provider mark set on this form, including those from Provider_Erro
        ' above, and moves focus to the marked control.
        If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
            Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function X_Material_Sem_CFOP() As Boolean

        Dim Mensagem As String

        Mensagem = "Aguarde... Verificando CFOP's."

        Call Atualizar_Menu_Status(Mensagem)

        ' True when Busca_CFOP_Lancamento returns False for this entry's item rows.
        Return Busca_CFOP_Lancamento("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & lbl_Cod.Text) = False

    End Function

    ''' <summary>
    ''' Checks each controlled material in the entry against per-client limits. It returns nothing:
    ''' a failed check exits immediately, so later items are not checked and the agrochemical alert
    ''' is not shown.
    ''' </summary>
    Private Sub Verificar_Produto_Controlado_Limite_Venda_Mensal()

        Dim Adocmd As New ADODB.Recordset
        Dim DSQL As String

        With Adocmd

            .ActiveConnection = CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient

            ' Grouping by material sums quantities across lines. For example, two lines of the
            ' same material with 3 and 2 become one row with 5.
            DSQL = "SELECT dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO, SUM(dbo.TBL_NOTAS_FATURAMENTO_ITENS.NR_QUANTIDADE) AS NR_QUANTIDADE, dbo.TBL_MATERIAIS.X_CONTROLADO, dbo.TBL_MATERIAIS.X_AGROTOXICO, dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL FROM dbo.TBL_MATERIAIS INNER JOIN dbo.TBL_NOTAS_FATURAMENTO_ITENS ON dbo.TBL_MATERIAIS.CD_MATERIAL = dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL WHERE (dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO = " & lbl_Cod.Text & ") GROUP BY dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO, dbo.TBL_MATERIAIS.X_CONTROLADO, dbo.TBL_MATERIAIS.X_AGROTOXICO, dbo.TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL"

            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Adocmd, DSQL)

            DSQL = String.Empty

            If .RecordCount > NUMERO_ZERO Then

                Dim X_Eh_Agrotoxico As Boolean = False

                While Not .EOF

                    If .Fields("X_CONTROLADO").Value = True Then

                        ' Set before either check so the called routines see this form as the
                        ' caller.
                        frm_Chamou = Me.Name

                        ' The flag selects between two paths: a monthly-limit check followed by a
                        ' licence check, or a single combined check that takes controls.
                        If Not X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF Then
                            'Verifica Limite de Venda de Produto Controlado Por Cliente Permitido pela Policia Federal.
                            If Not Limite_Venda_Mes(txt_Cliente.Text, .Fields("CD_MATERIAL").Value, .Fields("NR_QUANTIDADE").Value, txt_DtEmissao.Text,
                                                    1) Then
                                Exit Sub
                            Else
                                If Verifica_Licenca_PF(txt_DtEmissao.Text, txt_Cliente.Text, .Fields("CD_MATERIAL").Value) = False Then
                                    Exit Sub
                                End If
                            End If
                        Else
                            'Verifica Limite de Venda de Produto Controlado Por Cliente Permitido pela Policia Federal.
                            If Not Verifica_Produto_Controlado_Policia_Federal(Me,
                                                                               txt_Cliente,
                                                                               New Windows.Forms.Control(.Fields("NR_QUANTIDADE").Value),
                                                                               Nothing,
                                                                               txt_DtEmissao,
                                                                               New Windows.Forms.Control(.Fields("CD_MATERIAL").Value)) Then

                                Exit Sub

                            End If
                        End If

                    End If

                    'Verifica se Algum Item da Nota é Agrotoxico.
                    If .Fields("X_AGROTOXICO").Value = True Then
                        ' Accumulated across all rows so the agrochemical message appears once
                        ' after the loop.
                        X_Eh_Agrotoxico = True
                    End If


                    .MoveNext()

                End While

                'Alerta para emitir o receituario Agronomico.
                If X_Eh_Agrotoxico Then
                    MsgBox("Atenção! Para os Produtos Contidos na Nota Fiscal Atual deve ser Gerado o Receituário Agronômico!", MsgBoxStyle.Information, My.Application.Info.Title)
                End If

            End If

            .Close()

        End With

        Adocmd = Nothing

    End Sub

    ''' <summary>
    ''' Checks stock per material, lot and warehouse, and returns False at the first shortfall.
    ''' Items processed before that point already had their last-sale date updated.
    ''' </summary>
    Private Function X_Produto_Tem_Estoque() As Boolean

        Dim Itens As ADODB.Recordset

        Dim Mensagem, DSQL As String

        Mensagem = "Aguarde... Verificando Estoque."

        Call Atualizar_Menu_Status(Mensagem)

        Itens = New ADODB.Recordset

        With Itens

            .ActiveConnection = CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient

            ' ISNULL turns missing lot and warehouse codes into 0 before they are passed to
            ' Verifica_Estoque_Material.
            DSQL = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0) AS CD_LOTE, ISNULL(CD_ALMOXARIFADO, 0) AS CD_ALMOXARIFADO, X_VENDA_ORDEM, X_EXPORTACAO, X_MOVIMENTA_LIMITE_CREDITO" &
            " FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS" &
          " WHERE CD_LANCAMENTO = " & lbl_Cod.Text &
                 " GROUP BY CD_CME, CD_MATERIAL, CD_LOTE, CD_ALMOXARIFADO, X_VENDA_ORDEM, X_EXPORTACAO, X_MOVIMENTA_LIMITE_CREDITO"

            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Itens, DSQL)

            DSQL = String.Empty

            If .RecordCount > NUMERO_ZERO Then

                While Not .EOF

                    If Not Verifica_Estoque_Material(.Fields("CD_CME").Value, .Fields("CD_MATERIAL").Value, CLng(ed_Filial.Text), .Fields("NR_QUANTIDADE").Value, .Fields("CD_LOTE").Value, .Fields("CD_ALMOXARIFADO").Value, True) Then
                        .Close()
                        Itens = Nothing
                        Return False
                    End If

                    If .Fields("X_VENDA_ORDEM").Value = True Then
                        ' These document flags are only ever set in one direction here, so their
                        ' values from before the call carry over.
                        X_Venda_Ordem_Documento_Fatura = True
                    End If

                    If .Fields("X_MOVIMENTA_LIMITE_CREDITO").Value = False Then
                        ' A single item with X_MOVIMENTA_LIMITE_CREDITO False clears the flag for
                        ' the whole document.
                        X_Movimenta_Limite_Credito_Documento_Fatura = False
                    End If

                    If .Fields("X_EXPORTACAO").Value = True Then
                        X_Exportacao_Documento_Fatura = True
                    End If

                    Mensagem = "Aguarde... Atualizando Data Última Venda."

                    Call Atualizar_Menu_Status(Mensagem)

                    ' Dt_Servidor_Documento_Fatura must convert with CDate, and it is stored as
                    ' yyMMdd text.
                    CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET DT_ULTIMA_VENDA = '" & Format(CDate(Dt_Servidor_Documento_Fatura), "yyMMdd") & "' WHERE CD_MATERIAL = " & .Fields("CD_MATERIAL").Value)
                    ' Called right after each material update, using the same CD_MATERIAL filter
                    ' as the update.
                    Call GravarMD5(String.Format("CD_MATERIAL = {0}", Itens.Fields("CD_MATERIAL").Value), "TBL_MATERIAIS", "")

                    .MoveNext()

                End While

            End If

            .Close()

        End With

        Itens = Nothing

        Return True

    End Function

    Private Function X_Falta_Dados_Exportacao_Alerta() As Boolean

        Dim Mensagem As String = "Aguarde... Verificando Dados de Exportação."

        Call Atualizar_Menu_Status(Mensagem)

        'Verifica se Contem Exportacao
        If Busca_Count("TBL_NOTAS_FATURAMENTO_EXPORTACAO", "CD_LANCAMENTO = " & lbl_Cod.Text) <= 0 Then
            If MsgBox("Atenção!!! Os Dados Sobre a Exportação não Foram Informados!." & vbCrLf & vbCrLf &
                  "Confirma Continuar Emissão da Nota?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Return True
            End If

        End If

        Return False

    End Function

    Private Function X_Forma_Pagamento_Nao_Configurada_Alerta() As Boolean

        Dim Mensagem As String = "Aguarde... Verificando Tipo de Pagamento."

        Call Atualizar_Menu_Status(Mensagem)

        ' Only installment-type payment methods are checked.
        If Tipo_Forma_Pagamento() = APRAZO Then

            ' The warning appears only when no installments were generated and no day rows are
            ' configured for the method.
            If Numero_Parcelas_Geradas() <= 0 AndAlso Intervalo_Dias() <= 0 Then

                If MsgBox("Atenção!!! A Forma de Pagamento Utilizada não Configurada para Gerar Parcelas Financeiras." & vbCrLf & vbCrLf &
                          "Confirma Continuar Emissão da Nota?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                    Return True
                End If

            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Counts the day rows configured for the payment method. A code that does not parse gives 0.
    ''' </summary>
    Private Function Intervalo_Dias() As Integer

        Dim FrPagtoDias As Integer
        Dim Cd_FrPagto As Long

        If Not Long.TryParse(Trim(Me.txt_FrPagto.Text), Cd_FrPagto) Then Return 0

        FrPagtoDias = Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS", "CD_FORMA_PAGAMENTO = " & Cd_FrPagto.ToString(Globalization.CultureInfo.InvariantCulture))

        Return FrPagtoDias

    End Function

    Private Function X_Parcelas_Incorretas() As Boolean

        Dim Mensagem As String = "Aguarde... Verificando Parceas X Forma Pagamento."

        Call Atualizar_Menu_Status(Mensagem)

        ' The function returns False unless the mismatch branch returns True.
        X_Parcelas_Incorretas = False

        ' The total is compared only for methods that require installment verification and do not
        ' deduct retentions.
        If X_Verificar_Parcelas() And Not X_Desconta_RetencoesNF() Then

            Dim Total_Parcelas As String = Sum_Campo_Tabela("VL_PARCELA", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & lbl_Cod.Text)

            ' The comparison runs only if at least one installment row exists. With none, the
            ' check passes.
            If IsNumeric(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)) Then
                ' Compared as exact Doubles, so installments of 50 and 50.01 against a total of
                ' 100 give 100.01 and fail.
                If CDbl(Total_Parcelas) <> CDbl(ed_VlTotalNF.Text) Then
                    MsgBox("Valor da Parcelas não Confere com Total da Nota Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Return True
                End If
            End If

        End If

    End Function

    Private Function X_Verificar_Parcelas() As Boolean

        Dim Cd_FrPagto As Long

        If Not Long.TryParse(Trim(txt_FrPagto.Text), Cd_FrPagto) Then Return False

        ' Returns False for a non-numeric code. Otherwise the looked-up flag is converted to
        ' Boolean implicitly.
        Return Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_VERIFICA_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Cd_FrPagto.ToString(Globalization.CultureInfo.InvariantCulture), "", "", False)

    End Function

    Private Function X_Desconta_RetencoesNF() As Boolean

        Dim Cd_FrPagto As Long

        If Not Long.TryParse(Trim(txt_FrPagto.Text), Cd_FrPagto) Then Return False

        ' Like X_Verificar_Parcelas, but reads the retention-deduction flag.
        Return Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_DESCONTA_RETENCAO_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & Cd_FrPagto.ToString(Globalization.CultureInfo.InvariantCulture), "", "", False)

    End Function

#End Region

End Class
