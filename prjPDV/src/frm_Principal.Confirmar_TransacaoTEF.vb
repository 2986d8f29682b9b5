' Handles what happens to a TEF transaction after its receipt is printed on the sales form, and
' builds product search filters. Imprimir_CancelamentoTEF prints the receipt on the configured
' printer. It then either stops on a recognized operator message or records a document and calls
' Confirmar_TransacaoTEF. If the operator declines a reprint, it calls Nao_Confirmar_TransacaoTEF
' instead. Both confirmation routines share the ImpressoraECF.TEF object, locking its keyboard
' around manager checks and looping until they get through. MontarFiltroPesquisarProduto turns the
' code typed in txt_Codigo_Barra into an SQL AND fragment, escaping it through Formatar_Texto_SQL
' and Formatar_Numero_SQL.
Imports Pririro.Fiscal
Imports Mivorio.Empresarial.BD.Funcionario
Imports Mivorio.SuporteOnline
Imports prj_PDV.TEF
Imports System.Drawing.Printing
Imports Pririro

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after the receipt prints and the transaction goes through
    ''' Confirmar_TransacaoTEF. It returns False when the operator gives up on a failed print.
    ''' Because Exit Function leaves the Boolean at its default, it also returns False whenever
    ''' TextoOperador matches one of the listed messages.
    ''' </summary>
    Private Function Imprimir_CancelamentoTEF(ByVal transacaoCancelamento As Pririro.Fiscal.TEF.Transacao) As Boolean

        ImpressoraECF.TEF.TimeoutEntreComprovantes = 2

        ' The keyboard stays locked during printing. Every exit path below unlocks it, and the
        ' retry path locks it again before looping.
        ImpressoraECF.TEF.TravarTeclado(True)

        Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

        ' Loops until a print succeeds or the operator declines the retry. A failure in any step
        ' inside the Try, including recording the document, lands in the Catch.
        Do
            Try
                ' A model not listed in either Case prints nothing here and goes straight to the
                ' message checks.
                Select Case Codigo_Modelo_Impressora

                    Case ModeloImpressora.Pririro

                        ImpressoraECF.TEF.Imprimir(transacaoCancelamento, True)

                    Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet

                        Dim mEcf As New TEF

                        If Not (mEcf.ImprimirTEF(transacaoCancelamento)) Then
                            ' Raising error 1 turns a False result into an exception, so the Catch
                            ' offers the same retry prompt as a thrown printer error.
                            Err.Raise(1)
                        End If

                End Select

                ' Each branch compares TextoOperador exactly, case and punctuation included. A
                ' match shows the text, unlocks the keyboard and returns False without recording
                ' or confirming anything. For example, "OPERACAO CANCELADA!" matches its own
                ' branch, while "Operacao cancelada" falls through to the Else and gets confirmed.
                If transacaoCancelamento.TextoOperador = "Cancelada pelo Operador" Then

                    ' Focus goes back to the amount field only when it is enabled.
                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "OPERACAO FINALIZADA - OF" Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "A operação foi cancelada." Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "OPERACAO CANCELADA" Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "OPERACAO CANCELADA!" Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "Inicialização___Ok." Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "OPERACAO REALIZADA" Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                ElseIf transacaoCancelamento.TextoOperador = "Senha inválida !" Then

                    If txt_VlPagar.Enabled = True Then txt_VlPagar.Focus()

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador

                    MsgBox(transacaoCancelamento.TextoOperador, vbInformation + vbOKOnly, My.Application.Info.Title)

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Exit Function

                Else

                    Me.lbl_Produto.Text = transacaoCancelamento.TextoOperador
                    ' The "RG" document is recorded before the confirmation. If this call throws,
                    ' the Catch prompts for a reprint, and answering Yes prints the receipt again
                    ' before this runs again.
                    Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

                    ' Confirmar_TransacaoTEF catches its own exceptions and loops, so control
                    ' returns here only once it has left that loop.
                    Confirmar_TransacaoTEF()

                End If

                ImpressoraECF.TEF.TravarTeclado(False)

                Exit Do

            Catch Ex As Exception

                ImpressoraECF.TEF.TravarTeclado(False)

                Setar_Foco_Aplicacao(False)

                ' Answering Yes relocks the keyboard and repeats the whole print. Answering No
                ' sends a non-confirmation for the pending transactions and returns False.
                If MessageBox.Show(String.Format("Impressora não responde. Tentar imprimir novamente?{0}Erro: {1}{2}Pilha de Chamadas: {3}", Environment.NewLine, Ex.Message, Environment.NewLine, Ex.StackTrace), My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.No Then

                    Nao_Confirmar_TransacaoTEF()

                    Return False
                End If

                ImpressoraECF.TEF.TravarTeclado(True)
            End Try
        Loop

        Return True

    End Function
    ''' <summary>
    ''' Writes an SQL fragment starting with " AND " into Filtro and returns whether Filtro ends up
    ''' non-empty. Filtro is only ever assigned, never cleared, so callers should pass it empty. A
    ''' value left from an earlier search survives the invalid-scale case and skips the fallbacks
    ''' below.
    ''' </summary>
    Private Function MontarFiltroPesquisarProduto(ByRef Filtro As String, _
                               ByVal TipoPesquisar As TipoPesquisarProduto) As Boolean


        Select Case TipoPesquisar

            Case TipoPesquisarProduto.tcpCodigoBalanca

                ' Scale codes need at least 12 characters. Shorter input shows the error and
                ' leaves Filtro as passed, so with an empty Filtro the function returns False.
                If Len(txt_Codigo_Barra.Text) < 12 Then

                    MsgBox("CÓDIGO DE BARRAS DA BALANÇA INVÁLIDO.", vbCritical,
                           My.Application.Info.Title)

                Else

                    ' The product code starts at character 2 and is Nr_Digitos_Produto_CodBarras
                    ' characters long. Example: "2001230004567" with 5 digits gives "00123",
                    ' producing " AND (MATERIAIS.CD_MATERIAL = 00123)".
                    Filtro = String.Format(" AND (MATERIAIS.CD_MATERIAL = {0})",
                                           Formatar_Numero_SQL(Mid(txt_Codigo_Barra.Text, 2, Nr_Digitos_Produto_CodBarras)))

                End If

            Case TipoPesquisarProduto.tcpCodigoBarras

                ' With identification search on, the code may match the barcode or the
                ' identification code. With linked items also on, it may instead match the
                ' condition returned by Get_Materiais_Codigo_Identificacao.
                If X_Pesquisar_Codigo_Identificacao Then

                    If X_Pesquisa_Codigo_Identificacao_Vinculados Then

                        Dim tItens_Vinculados As String = Get_Materiais_Codigo_Identificacao(txt_Codigo_Barra.Text, False, "MATERIAIS")

                        If Not String.IsNullOrWhiteSpace(tItens_Vinculados) Then

                            ' Mid from position 5 drops the first four characters of the returned
                            ' condition so it can sit inside the OR group.
                            Filtro = String.Format(" AND ((MATERIAIS.CD_CODBARRA = '{0}') OR ({1}))",
                            Formatar_Texto_SQL(txt_Codigo_Barra.Text), Mid(tItens_Vinculados, 5, Len(tItens_Vinculados)))

                        Else

                            Filtro = String.Format(" AND ((MATERIAIS.CD_CODBARRA =  '{0}') OR (MATERIAIS.CD_IDENTIFICACAO = '{1}'))",
                            Formatar_Texto_SQL(txt_Codigo_Barra.Text), Formatar_Texto_SQL(txt_Codigo_Barra.Text))

                        End If
                    Else

                        Filtro = String.Format(" AND ((MATERIAIS.CD_CODBARRA =  '{0}') OR (MATERIAIS.CD_IDENTIFICACAO = '{1}'))",
                        Formatar_Texto_SQL(txt_Codigo_Barra.Text), Formatar_Texto_SQL(txt_Codigo_Barra.Text))

                    End If
                End If

                ' Filtro is still empty here only when identification search is off, which leaves
                ' a plain barcode match.
                If Filtro = "" Then

                    Filtro = String.Format(" AND (MATERIAIS.CD_CODBARRA = '{0}')",
                                           Formatar_Texto_SQL(txt_Codigo_Barra.Text))

                End If

            Case TipoPesquisarProduto.tcpCodigoIdentificacaoProduto

                If X_Pesquisar_Codigo_Identificacao Then

                    If X_Pesquisa_Codigo_Identificacao_Vinculados Then

                        Dim tItens_Vinculados As String = Get_Materiais_Codigo_Identificacao(txt_Codigo_Barra.Text, False, "MATERIAIS")

                        If Not String.IsNullOrWhiteSpace(tItens_Vinculados) Then

                            ' Formatar_Numero_SQL yields NULL for non-numeric input. So "ABC12"
                            ' gives CD_MATERIAL = NULL, which matches no row under SQL comparison
                            ' rules, and only the other ORed conditions can find the product.
                            Filtro = String.Format(" AND ((MATERIAIS.CD_MATERIAL = {0}) OR ({1}) OR (MATERIAIS.CD_CODBARRA =  '{2}'))",
                            Formatar_Numero_SQL(txt_Codigo_Barra.Text), Mid(tItens_Vinculados, 5, Len(tItens_Vinculados)), Formatar_Texto_SQL(txt_Codigo_Barra.Text))

                        Else

                            Filtro = String.Format(" AND ((MATERIAIS.CD_MATERIAL = {0}) OR (MATERIAIS.CD_IDENTIFICACAO = '{1}') OR (MATERIAIS.CD_CODBARRA =  '{2}'))",
                            Formatar_Numero_SQL(txt_Codigo_Barra.Text), Formatar_Texto_SQL(txt_Codigo_Barra.Text), Formatar_Texto_SQL(txt_Codigo_Barra.Text))

                        End If
                    Else

                        Filtro = String.Format(" AND ((MATERIAIS.CD_MATERIAL = {0}) OR (MATERIAIS.CD_IDENTIFICACAO = '{1}') OR (MATERIAIS.CD_CODBARRA =  '{2}'))",
                        Formatar_Numero_SQL(txt_Codigo_Barra.Text), Formatar_Texto_SQL(txt_Codigo_Barra.Text), Formatar_Texto_SQL(txt_Codigo_Barra.Text))

                    End If
                End If

                ' With identification search off, the code is matched only as a numeric product
                ' code.
                If Filtro = "" Then

                    Filtro = String.Format(" AND (MATERIAIS.CD_MATERIAL = {0})",
                                           Formatar_Numero_SQL(txt_Codigo_Barra.Text))
                End If


            Case TipoPesquisarProduto.tcpCodigoProduto

                ' Non-numeric input still produces the non-empty filter "CD_MATERIAL = NULL". This
                ' case therefore returns True even though the search can find nothing.
                Filtro = String.Format(" AND (MATERIAIS.CD_MATERIAL = {0})", Formatar_Numero_SQL(txt_Codigo_Barra.Text))

        End Select

        Return Filtro <> ""

    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the value stays inside an SQL string literal; "D'AGUA" becomes
    ''' "D''AGUA".
    ''' </summary>
    Private Function Formatar_Texto_SQL(ByVal Valor As String) As String

        Return Replace(Valor, "'", "''")

    End Function

    ''' <summary>
    ''' Returns the trimmed value when it is all digits, otherwise the literal NULL. " 123 " gives
    ''' "123", while "12.5", "-3" and "" give "NULL". Char.IsDigit accepts any Unicode decimal
    ''' digit, so non-ASCII digits pass as well.
    ''' </summary>
    Private Function Formatar_Numero_SQL(ByVal Valor As String) As String

        If Trim(Valor) <> "" AndAlso Trim(Valor).All(AddressOf Char.IsDigit) Then Return Trim(Valor)

        Return "NULL"

    End Function

    ''' <summary>
    ''' Sends a non-confirmation for the pending TEF transactions and does not return until one send
    ''' succeeds. With no transactions, it only resets the status to "Pronto.".
    ''' </summary>
    Private Sub Nao_Confirmar_TransacaoTEF()

        If ImpressoraECF.TEF.Transacoes.Count > 0 Then

            st_Status.Text = "Aguarde... Não Confirmação TEF " & Rede_TEF & "."

            Me.lbl_Produto.Text = "Aguarde... Não Confirmação TEF " & Rede_TEF & "."

            ' The request and response folders depend on the network name. Any name not listed
            ' uses the TEF_DIAL folders. The paths are set once, before the loop creates the
            ' request.
            Select Case Rede_TEF

                Case "HCARD", "HIPERCARD"

                    ImpressoraECF.TEF.PathSolicitacao = "C:\HiperTEF\req"
                    ImpressoraECF.TEF.PathResposta = "C:\HiperTEF\resp"

                Case "TECBAN"

                    ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                    ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"

                Case "BANRISUL"

                    ImpressoraECF.TEF.PathSolicitacao = "C:\Tef_disc\req"
                    ImpressoraECF.TEF.PathResposta = "C:\Tef_disc\resp"

                Case Else '"REDECARD Tef Dial"

                    ImpressoraECF.TEF.PathSolicitacao = "C:\TEF_DIAL\REQ"
                    ImpressoraECF.TEF.PathResposta = "C:\TEF_DIAL\RESP"

            End Select

            ' The only way out of the loop is a successful send. An inactive manager or a
            ' TEFException starts another pass, while any other exception leaves the method with
            ' the status not reset.
            Do
                Try

                    ImpressoraECF.TEF.TravarTeclado(True)

                    ' Thread.Sleep blocks the form's thread, so the window does not respond during
                    ' these one-second pauses.
                    Threading.Thread.Sleep(1000)

                    ' An inactive manager shows the message and restarts the loop. The method
                    ' keeps waiting, one second per pass plus the message box, until the manager
                    ' is active.
                    If Not ImpressoraECF.TEF.GerenciadorAtivo() Then

                        ImpressoraECF.TEF.TravarTeclado(False)

                        Setar_Foco_Aplicacao(False)

                        MsgBox("O GERENCIADOR PADRÃO NÃO ESTÁ ATIVO.", vbCritical,
                               My.Application.Info.Title)

                        Me.lbl_Produto.Text = "O Gerenciador Padrão não está ativo."

                        Continue Do

                    Else

                        ImpressoraECF.TEF.TravarTeclado(False)

                    End If

                    Threading.Thread.Sleep(1000)

                    st_Status.Text = "Aguarde... Estornando Transação TEF."

                    Me.lbl_Produto.Text = "Aguarde... Estornando Transação TEF."

                    Dim estaSolicitacao As Pririro.Fiscal.TEF.SolicitacaoNaoConfirmacao

                    estaSolicitacao = ImpressoraECF.TEF.CriarSolicitacaoNaoConfirmacao()

                    Dim ResultadoNaoConfirmar As String = ImpressoraECF.TEF.NaoConfirmarTransacao(estaSolicitacao)

                    Me.lbl_Produto.Text = ResultadoNaoConfirmar

                    MsgBox(ResultadoNaoConfirmar, MsgBoxStyle.Exclamation,
                           My.Application.Info.Title)

                    Exit Do

                Catch Ex As Pririro.Fiscal.TEF.GerenciadorInativoException

                    ' Retries without showing anything; only the keyboard is unlocked before the
                    ' next pass.
                    ImpressoraECF.TEF.TravarTeclado(False)

                Catch Ex As Pririro.Fiscal.TEF.TEFException

                    ImpressoraECF.TEF.TravarTeclado(False)

                    MessageBox.Show(Ex.Message, My.Application.Info.Title,
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End Try
            Loop

        End If

        st_Status.Text = "Pronto."

        Me.lbl_Produto.Text = "Pronto."

    End Sub
    ''' <summary>
    ''' Sends the confirmation for the TEF transaction, then generates the standalone payment and
    ''' the advance receipt when those are pending. It keeps retrying until the steps succeed or an
    ''' error message starts with "Transação".
    ''' </summary>
    Private Sub Confirmar_TransacaoTEF()

        Threading.Thread.Sleep(1000)

        Do
            Try
                ImpressoraECF.TEF.TravarTeclado(True)

                Threading.Thread.Sleep(1000)

                ' Unlike Nao_Confirmar_TransacaoTEF, an inactive manager here only shows the
                ' message. Execution still goes on to create and send the confirmation in the same
                ' pass.
                If Not ImpressoraECF.TEF.GerenciadorAtivo() Then

                    ImpressoraECF.TEF.TravarTeclado(False)

                    Setar_Foco_Aplicacao(False)

                    MsgBox("O Gerenciador Padrão não está ativo.", vbCritical,
                           My.Application.Info.Title)

                    Me.lbl_Produto.Text = "O Gerenciador Padrão não está ativo."

                End If
                ' The keyboard is unlocked before the confirmation is sent, so it is not locked
                ' during ConfirmarTransacao.
                ImpressoraECF.TEF.TravarTeclado(False)

                Threading.Thread.Sleep(1000)

                'Cria uma solicitação de confirmação
                Dim estaSolicitacao As Pririro.Fiscal.TEF.SolicitacaoConfirmacao
                estaSolicitacao = ImpressoraECF.TEF.CriarSolicitacaoConfirmacao()

                st_Status.Text = "Aguarde... Confirmando Transação TEF."

                Me.lbl_Produto.Text = "Aguarde... Confirmando Transação TEF."

                ImpressoraECF.TEF.ConfirmarTransacao(estaSolicitacao)

                ' These run only after ConfirmarTransacao returns. An exception from either
                ' generator goes to a Catch below, and unless its message starts with "Transação",
                ' the loop creates and sends a new confirmation.
                If Trim(Cod_Pagamento_TEF_Avulso) <> "" Then

                    Gera_Pagamento_Avulso_TEF()

                End If

                If X_Adiantamento_TEF Then

                    Gerar_Recibo_Adiantamento_TEF()

                End If

                Exit Do

            Catch Ex As Pririro.Fiscal.TEF.GerenciadorInativoException

                MessageBox.Show(Ex.Message, My.Application.Info.Title,
                    MessageBoxButtons.OK, MessageBoxIcon.Error)

            Catch Ex As Exception

                ' An error whose first nine characters are "Transação" ends the loop without a
                ' message. Any other error is shown, and the whole confirmation pass is repeated.
                If Mid(Ex.Message, 1, 9) <> "Transação" Then
                    MessageBox.Show(Ex.Message, My.Application.Info.Title,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Exit Do
                End If

            End Try
        Loop

        ' Reached only after leaving the loop, by success or a "Transação" error, and resets both
        ' status displays.
        st_Status.Text = "Pronto."

        Me.lbl_Produto.Text = "Pronto."

    End Sub


End Class
