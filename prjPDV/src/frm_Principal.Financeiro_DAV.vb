' Connects the PDV sale screen with the financial tables and the fiscal printer.
' Gera_Financeiro_DAV finds this PDV's single open receivable title and, inside one database
' transaction, swaps its installments for those of the current DAV quote, copying the quote's
' wallet when it has one. Pesquisa_Cartao and Pesquisa_Cheque_TEF read flags of the payment form
' chosen in cmb_FormaPagamento, and Pesquisa_Cartao also stores that form's code in
' Cd_Forma_Pagamento. LeituraX refuses to print while a fiscal coupon is open, issues the X
' reading through the configured printer model's call set, then records an LX document. The DAV
' and payment-form methods use the shared connection CnBanco and report errors through Trata_Erros
' instead of rethrowing.
Imports System.Reflection
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Faturamento.Enumeradores


Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declaracoes"

#End Region

#Region "Métodos"
    ''' <summary>
    ''' Returns valorBase grown by the percentage once per installment, as valorBase * (1 +
    ''' p/100)^parcelas, rounded to two places. Example: 100 at 2% over 3 installments gives 100 *
    ''' 1.02^3 = 106.1208, returned as 106.12. Zero installments returns valorBase itself. The
    ''' Decimal inputs are converted to Double, so the result carries Double precision.
    ''' </summary>
    Private Shared Function ObterMontanteJuroComposto(valorBase As Decimal, percentualJuroComposto As Decimal, parcelas As Integer) As Double
        Dim montante As Double = Convert.ToDouble(valorBase) * Math.Pow(1 + CDbl(percentualJuroComposto / 100), parcelas)

        ' Math.Round with no mode rounds a midpoint to the even digit, so 0.125 becomes 0.12, not
        ' 0.13.
        Return Math.Round(montante, 2)
    End Function

    ''' <summary>
    ''' Loads the company through a repository built on the shared RepositorioBaseEmpresarial
    ''' instance and returns its management account code for TEF fees.
    ''' </summary>
    Private Function BusarContaGerencial(codigoEmpresa As Long) As Integer
        Dim repositorioDeEmpresa As New Mivorio.Empresarial.Repositorio.Empresa.EmpresaRepositorio(RepositorioBaseEmpresarial.ObterInstancia)

        ' CInt throws OverflowException when the Long code is outside the Integer range.
        Dim empresaObtida = repositorioDeEmpresa.ObterEmpresa(CInt(codigoEmpresa))

        Return empresaObtida.CodigoContaGerencialTarifaTef
    End Function

    ''' <summary>
    ''' Rebuilds the receivable installments of the PDV's open non-TEF title from the installments
    ''' of the current DAV quote. Nothing happens when Cd_DAV is 0 or the quote has no installments.
    ''' Errors go to Trata_Erros and are not rethrown; the title's deletion and new installments
    ''' run in one transaction, rolled back on an error.
    ''' </summary>
    Private Sub Gera_Financeiro_DAV()
        ' Tracks whether this method opened a transaction, so the Catch cancels only a transaction
        ' it started.
        Dim X_Transacao As Boolean = False
        Try
            Dim Cd_CarteiraDAV As Integer

            'BUSCA CD_CARTEIRA
            If Cd_DAV > 0 Then
                ' The first lookup only guards the assignment. When it returns Nothing,
                ' Cd_CarteiraDAV stays 0 and the title's wallet update below is skipped.
                If Busca_Campo_Tabela(MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_CARTEIRA", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Cd_DAV, "", "", False) IsNot Nothing Then
                    Cd_CarteiraDAV = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_CARTEIRA", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & Cd_DAV, "", "", False)
                End If
                st_Status.Text = "Aguarde... Buscando Financeiro DAV."
                lbl_Produto.Text = "Aguarde... Buscando Financeiro DAV."

                'Verifica se listou Parcelas
                If Busca_Count("TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO = " & Cd_DAV) > 0 Then
                    '--------------------------------------------------------
                    Dim Cd_LancamentoReceber As Long = 0
                    ' With Cd_LancamentoReceber at 0, these defaults mean no usable title was
                    ' found.
                    Dim TEF As Boolean = False

                    Dim rsCR As Recordset = New RecordsetClass
                    Dim cSQL As String = String.Empty

                    st_Status.Text = "Aguarde... Buscando Financeiro Contas a Receber."
                    lbl_Produto.Text = "Aguarde... Buscando Financeiro Contas a Receber."

                    With rsCR
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClientBatch

                        cSQL = "SELECT CD_LANCAMENTO, X_TEF "
                        cSQL &= "FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER "
                        cSQL &= "WHERE (CD_PDV = " & st_PDV.Text & ")"

                        Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, rsCR, cSQL)
                        cSQL = String.Empty

                        ' Only an exact match is used. With zero titles, or with two or more open
                        ' titles for this PDV, Cd_LancamentoReceber stays 0 and no installments
                        ' are generated.
                        If (.RecordCount = 1) Then
                            Cd_LancamentoReceber = .Fields("CD_LANCAMENTO").Value
                            TEF = .Fields("X_TEF").Value
                        End If

                        rsCR.Close() : rsCR = Nothing
                    End With
                    '--------------------------------------------------------
                    If (TEF = False And Cd_LancamentoReceber > 0) Then

                        ' DefaultButton2 makes No the default answer, so pressing Enter declines.
                        ' Declining exits before any transaction is opened.
                        If MsgBox("GERAR FINANCEIRO DE ACORDO COM O DAV?", (MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo), My.Application.Info.Title) = MsgBoxResult.No Then
                            Exit Sub
                        End If

                        'EXCLUI PARCELAS ANTERIORES
                        st_Status.Text = "Aguarde... Excluindo Financeiro CR Anterior."
                        lbl_Produto.Text = "Aguarde... Excluindo Financeiro CR Anterior."
                        ' The title's previous installments are deleted before the quote ones are
                        ' inserted, so running this again does not duplicate them. After the
                        ' confirmation there is no further chance to cancel; a failed insert rolls
                        ' the deletion back.
                        X_Transacao = Transacao_Iniciar(Me)
                        ' If the transaction cannot start, the method leaves without touching the
                        ' title.
                        If X_Transacao = False Then Exit Sub
                        Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO", Cd_LancamentoReceber)

                        ' The title keeps its current wallet unless the quote has a positive
                        ' wallet code.
                        If Cd_CarteiraDAV > 0 Then
                            CnBanco.Execute(String.Format("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER SET CD_CARTEIRA = {0} WHERE CD_LANCAMENTO = {1}", Cd_CarteiraDAV, Cd_LancamentoReceber))
                        End If

                        Dim rsParcela As Recordset = New RecordsetClass

                        With rsParcela
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClientBatch


                            ' Only the installment IDs are read here. Each row's other values are
                            ' copied by the INSERT ... SELECT below, straight from the quote
                            ' table.
                            cSQL = "Select CD_ID "
                            cSQL &= "FROM DBO.TBL_ORCAMENTOS_PARCELAS "
                            cSQL &= "WHERE (CD_ORCAMENTO = " & Cd_DAV & ")"

                            Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, rsParcela, cSQL)
                            cSQL = String.Empty

                            If (.RecordCount > 0) Then
                                While Not .EOF
                                    st_Status.Text = "Aguarde... Gerando Parcelas."
                                    ' Copies one quote installment into the title and stamps the
                                    ' current user as both creator and updater. The
                                    ' compound-interest value wins when positive: a row with
                                    ' VL_PARCELA 50 and VL_PARCELA_JUROS_COMPOSTOS 51.50 is stored
                                    ' as 51.50, and with 0 it is stored as 50. The wallet is taken
                                    ' per installment from the quote row.
                                    CnBanco.Execute("INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (" &
                                                                                "        CD_LANCAMENTO,             " &
                                                                                "CD_USUARIO,           " &
                                                                                "CD_USUARIOAT, " &
                                                                                "NR_PARCELA, " &
                                                                                "DT_VENCIMENTO,                                                                               " &
                                                                                "VL_PARCELA, " &
                                                                                "CD_CARTEIRA) " &
                                                                                "Select                                                " & Cd_LancamentoReceber & ", " &
                                                                                Codigo_Usuario & ", " &
                                                                                Codigo_Usuario & ", " &
                                                                                "NR_PARCELA, " &
                                                                                "DT_VENCIMENTO, " &
                                                                                "IIF(VL_PARCELA_JUROS_COMPOSTOS > 0,VL_PARCELA_JUROS_COMPOSTOS, VL_PARCELA) As VL_PARCELA, " &
                                                                                "CD_CARTEIRA " &
                                                                                "FROM DBO.TBL_ORCAMENTOS_PARCELAS " &
                                                                                "WHERE CD_ID = " &
                                                                                .Fields("CD_ID").Value)

                                    .MoveNext()
                                End While

                                ' Runs once, after every installment is inserted, and only when
                                ' the quote returned at least one row. It sits inside the
                                ' transaction, so an error from it also rolls back the deletion
                                ' and the inserts.
                                AtualizarCodigoCaixa(TipoPagamento.Credito, CInt(Cd_LancamentoReceber))
                            End If
                            rsParcela.Close() : rsParcela = Nothing
                        End With
                        ' Commits the deletion, the wallet update and the inserts together. The
                        ' flag is cleared so a later error cannot cancel an already finished
                        ' transaction.
                        Transacao_Finalizar(Me)
                        X_Transacao = False
                    End If

                    ' Resets the locals; nothing outside the method reads them.
                    Cd_LancamentoReceber = 0
                    TEF = False

                    cSQL = vbNullString
                End If
            End If
        Catch ex As Exception
            ' Rolls back only when a transaction is still open. An error before Transacao_Iniciar,
            ' or after the commit, leaves the database unchanged by this Catch.
            If X_Transacao Then Transacao_Cancelar(Me)
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the X_TEF flag of the payment form chosen in cmb_FormaPagamento and, as a side
    ''' effect, sets the form-level Cd_Forma_Pagamento. Any error goes to Trata_Erros, and the
    ''' function then returns its default False.
    ''' </summary>
    Private Function Pesquisa_Cartao(Forma_Pagamento As String) As Boolean
        Try

            st_Status.Text = "Aguarde... Verificando Se É Pagamento Via TEF."

            ' The combo text is expected as "code - description". For example, "3 - CARTAO" splits
            ' into "3" and "CARTAO".
            Dim cmb_Forma_Pagamento() As String = Split(cmb_FormaPagamento.Text, " - ")

            'BUSCA FORMA DE PAGAMENTO PARA ARMAZENAR EM ID_Pagamento NO ESTOQUE
            Cd_Forma_Pagamento = CLng(cmb_Forma_Pagamento(0))        'NUMERO DA FORMA DE PAGAMENTO NA ESTRUTURA DO CHAVE DE PRODUTOS ( NÃO DIRETAMENTE NO SISTEMA )

            st_Status.Text = "Aguarde... Pesquisando Forma De Pagamento ECF."
            ' Vetor_Forma_Pagamento is indexed in step with the combo's items, so it must hold an
            ' entry for SelectedIndex.
            Dim Forma_Pagamento_ECF As String = Vetor_Forma_Pagamento(cmb_FormaPagamento.SelectedIndex)
            If Trim(Forma_Pagamento_ECF) <> "" Then
                cmb_Forma_Pagamento(1) = Forma_Pagamento_ECF
            End If

            'VERIFICA CASO TENHA MARCADO USANDO TEF (REDECARD)
            Dim X_TEF As Boolean = False

            Dim rsTEF As Recordset = New RecordsetClass
            Dim cSQL As String = String.Empty

            With rsTEF
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                cSQL = "SELECT X_TEF "
                cSQL &= "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO "
                ' The code is compared as a quoted literal. It comes from CLng above, so it holds
                ' only digits.
                cSQL &= "WHERE CD_FORMA_PAGAMENTO = '" & Cd_Forma_Pagamento & "'"

                Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, rsTEF, cSQL)

                cSQL = String.Empty

                Try
                    ' When no payment form matches, reading the field on an empty ADO recordset
                    ' raises an error. The Finally still closes the recordset, and the outer Catch
                    ' then makes the function return False.
                    If .Fields("X_TEF").Value = True Then
                        X_TEF = True
                    Else
                        X_TEF = False
                    End If
                Finally
                    'Limpa o recordset da memória
                    If rsTEF.State = 1 Then rsTEF.Close()
                End Try
            End With

            rsTEF = Nothing

            st_Status.Text = "Pronto."

            cmb_Forma_Pagamento = Nothing
            Forma_Pagamento_ECF = Nothing
            cSQL = Nothing

            Return X_TEF

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns X_PDV_CONSULTA_CHEQUE, the cheque-consultation flag, for the payment form whose
    ''' description matches the combo text, among forms enabled for the PDV (X_PDV = 1). With no
    ''' match, or on an error reported through Trata_Erros, it returns False.
    ''' </summary>
    Private Function Pesquisa_Cheque_TEF() As Boolean
        Try
            Dim Tem_TEF As Boolean = False

            Dim rs As Recordset = New RecordsetClass
            Dim cSQL As String = String.Empty

            st_Status.Text = "Aguarde... Buscando Formas De Pagamento."

            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                cSQL = "SELECT X_PDV_CONSULTA_CHEQUE "
                cSQL &= "FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO "
                ' Mid from position 5 drops the code and separator. With a one-digit code, "3 -
                ' CHEQUE" yields "CHEQUE". Single quotes in the description are doubled, so the
                ' SQL literal stays closed.
                cSQL &= "WHERE DS_FORMA_PAGAMENTO = '" & Replace(Mid(cmb_FormaPagamento.Text, 5, Len(cmb_FormaPagamento.Text)), "'", "''") & "' AND X_PDV = 1"

                Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, rs, cSQL)

                cSQL = String.Empty

                If (.RecordCount > 0) Then
                    If (.Fields("X_PDV_CONSULTA_CHEQUE").Value = True) Then
                        Tem_TEF = True
                    Else
                        Tem_TEF = False
                    End If
                Else
                    Tem_TEF = False
                End If

                'Limpa o recordset da memória
                .Close()

            End With

            rs = Nothing

            st_Status.Text = "Pronto."

            cSQL = Nothing

            Return Tem_TEF

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

#End Region

#Region "Funções - 2ª Geração"

    ''' <summary>
    ''' True when the search label shows the scale-code mode, or when the shared flag says the
    ''' product was found through a scale code.
    ''' </summary>
    Private Function IsProdutoBalanca() As Boolean
        Return lbl_Codigo_Pesquisa.Text = "CÓDIGO BALANÇA" OrElse Variaveis.Pesquisou_Produto_Balanca_Codigo_Multipo
    End Function

    Private Function IsVendaDireta() As Boolean
        ' A sale counts as direct only when no pre-sale, DAV or DAV service order code is
        ' positive. Any one of them above 0 makes this False.
        Return Cd_Pre_Venda <= 0 AndAlso Cd_DAV <= 0 AndAlso Cd_DAV_OS <= 0
    End Function

    ''' <summary>
    ''' Asks for confirmation, checks that no fiscal coupon is open, prints the X reading with the
    ''' calls for Codigo_Modelo_Impressora, then records an "LX" document. A model code outside 1 to
    ''' 10 prints nothing, but the LX record is still written. An open coupon exits before the
    ''' record is written.
    ''' </summary>
    Private Sub LeituraX()
        Dim iStatus As Integer
        Dim iFlag As Integer

        ' This prompt appears before the printer is touched. The retry path in the Catch calls the
        ' method again, so the user is asked to confirm again.
        If MsgBox("CONFIRMA EMITIR A LEITURA X?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

        st_Status.Text = "Aguarde... Imprimindo Leitura X."
        lbl_Produto.Text = "Aguarde... Imprimindo Leitura X."

        Try
            Select Case Codigo_Modelo_Impressora
                Case 1 To 10
                    Select Case Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro
                            If Variaveis.ImpressoraECF.Cupom.Status.Aberto = True Or Variaveis.ImpressoraECF.Cupom.Status.EmPagamento = True Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            Else
                                Variaveis.ImpressoraECF.RelatoriosFiscais.ImprimirLeituraX()
                            End If
                            '------------------------------------------------------
                        Case ModeloImpressora.Daruma
                            Dim iCFA As String = String.Empty

                            iCFA = Space(2)
                            ' The status call fills the two-character buffer. A return code other
                            ' than 1 is only shown to the user; the coupon check below still runs
                            ' on whatever the buffer holds.
                            iRetorno = Daruma_ECF_FrameWork.rCFVerificarStatus_ECF_Daruma(iCFA, iStatus)

                            If iRetorno <> 1 Then
                                Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If

                            ' Val turns the buffer into a number, which is then stored back as
                            ' text. A buffer of "1 " becomes "1", meaning an open coupon.
                            iCFA = Val(iCFA)
                            If iCFA = "1" Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            End If

                            iRetorno = Daruma_ECF_FrameWork.iLeituraX_ECF_Daruma()

                            If iRetorno <> 1 Then
                                Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                            End If

                            iCFA = Nothing
                            iStatus = 0
                            '------------------------------------------------------
                        Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                            'SE A IMPRESSORA ESTIVER LIGADA TENTA PEGAR O ESTADO DO CUPOM PARA VER SE ESTA ABERTO OU NÃO
                            Dim Estado_Cupom As String = String.Empty

                            ' If the open-document indicator cannot be read, the method exits with
                            ' nothing printed and no LX record written.
                            If FiscNet_Obtem_Retornos(Estado_Cupom, "Suprimento/Sangria", "LeIndicador", "NomeIndicador", "DocumentoAberto", 7, True) = False Then Exit Sub

                            ' An indicator of "1" means a document is still open on the printer.
                            If (Estado_Cupom = "1") Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Estado_Cupom = Nothing

                                Exit Sub
                            End If

                            FiscNet_Limpa_Parametros()
                            DLLG2_ExecutaComando(iRetorno_FiscNet, "EmiteLeituraX")

                            If FiscNet_Verifica_iRetorno_Impressora("Leitura X - DLLG2_ExecutaComando: EmiteLeituraX", True) = False Then
                                Exit Sub
                            End If
                            '------------------------------------------------------
                        Case ModeloImpressora.Epson
                            Dim Estado_Cupom As String = String.Empty

                            ' The buffer must be preallocated with 56 characters for the call to
                            ' fill. This call set reports success as 0, not 1.
                            Estado_Cupom = Space(56)
                            iRetorno = EPSON_Obter_Estado_Cupom(Estado_Cupom)

                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("Leitura X - EPSON_Obter_Estado_Cupom")
                            End If

                            ' The first two characters of the returned state are "01" while a
                            ' coupon is open.
                            If Mid(Estado_Cupom, 1, 2) = "01" Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Estado_Cupom = Nothing
                                Exit Sub
                            End If

                            iRetorno = EPSON_RelatorioFiscal_LeituraX()

                            If iRetorno <> 0 Then
                                Epson_Verifica_iRetorno_Impressora("Leitura X - EPSON_RelatorioFiscal_LeituraX")
                            End If

                            Estado_Cupom = Nothing
                            '------------------------------------------------------
                        Case ModeloImpressora.ElginX5
                            ' iAck and iSt1 to iSt3 are declared outside this method and receive
                            ' the status bytes. An iSt1 of exactly 2 is treated as an open coupon.
                            iRetorno = Elgin_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

                            If iRetorno <> 1 Then
                                Elgin_Verifica_iRetorno_Impressora("Leitura X - Elgin_VerificaEstadoImpressoraMFD")
                            End If

                            If iSt1 = 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            Else
                                iRetorno = Elgin_LeituraX()

                                If iRetorno <> 1 Then
                                    Elgin_Verifica_iRetorno_Impressora("Leitura X - Elgin_LeituraX")
                                End If
                            End If
                            '------------------------------------------------------
                        Case ModeloImpressora.Sweda
                            iRetorno = ECF_VerificaEstadoImpressoraMFD(iAck, iSt1, iSt2, iSt3)

                            If iRetorno <> 1 Then
                                Sweda_Verifica_iRetorno_Impressora("Leitura X - ECF_VerificaEstadoImpressoraMFD")
                            End If

                            ' For this model, any iSt1 of 2 or more blocks the reading.
                            If iSt1 >= 2 Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            Else
                                iRetorno = ECF_LeituraX()

                                If iRetorno <> 1 Then
                                    Sweda_Verifica_iRetorno_Impressora("Leitura X - ECF_LeituraX")
                                End If
                            End If
                            '------------------------------------------------------
                        Case ModeloImpressora.Nfce, ModeloImpressora.PririroUsb
                            ' The fiscal flags value 1 blocks the reading; iFlag is reset
                            ' afterwards.
                            iRetorno = Pririro_FI_FlagsFiscais(iFlag)

                            If iRetorno <> 1 Then
                                Pririro_Verifica_iRetorno_Impressora("Fechando Sistema - Pririro_FI_FlagsFiscais", False)
                            End If
                            '------------------------------------------------------
                            If iFlag = 1 Then
                                MsgBox("CUPOM FISCAL ABERTO! TRANSAÇÃO NÃO PODE SER REALIZADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                Exit Sub
                            Else
                                iRetorno = Pririro_FI_LeituraX()

                                If iRetorno <> 1 Then
                                    Pririro_Verifica_iRetorno_Impressora("Leitura X - Pririro_FI_LeituraX", False)
                                End If
                            End If

                            iFlag = 0
                    End Select
            End Select

            st_Status.Text = "Aguarde... Atualizando Demais Documentos - LX."
            lbl_Produto.Text = "Aguarde... Atualizando Demais Documentos - LX."

            ' Records the X reading as an "LX" document. It runs only when no branch exited early.
            Grava_Demais_Documentos("LX", "", "", False, "", "", "", "")

            st_Status.Text = "Pronto."
            lbl_Produto.Text = "PDV LIVRE"
        Catch ex As Exception
            ' Only the No answer calls Nao_Confirmar_TransacaoTEF. The Yes answer starts the
            ' X reading again.
            Setar_Foco_Aplicacao(False)
            ' Focus is released first so the dialog can take it. Yes is the default button, and
            ' each Yes recurses into LeituraX, so repeated failures nest one call deeper each
            ' time.
            Dim resultado As DialogResult = MessageBox.Show($"Impressora não responde. Tentar imprimir novamente?{Environment.NewLine}Erro: {ex.Message}{Environment.NewLine}Pilha de Chamadas: {ex.StackTrace}", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            If resultado = DialogResult.No Then
                Nao_Confirmar_TransacaoTEF()
                Exit Sub
            End If

            LeituraX()
        End Try
    End Sub
#End Region

End Class
