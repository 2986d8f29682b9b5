' Handles the fiscal menu commands (memory reading reports, memory files, pre-sale and DAV import)
' and the client and seller code boxes on the sale screen. Every menu command first calls
' Get_Cupom_Aberto(True) and does nothing when it returns True. Pre-sale import can get a list of
' merged pre-sale codes in Variaveis.Cd_Pre_Venda_Mesclada. Each code is loaded and its receipt is
' cancelled by a printer-specific sequence. The code is then marked in the database, and only
' after that is the chosen pre-sale imported. The cancel routine reports back through
' _preVendaMescladaCancelada and borrows Variaveis.Codigo_Pesquisado for each code.
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Repositorio.Modelos
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Eventos:LMF"

    Private Sub mnu_Fiscal_LMF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_LMF.Click
        ' AndAlso short-circuits, so VerificarReducaoZPendente runs only when no receipt is open,
        ' and the report form opens only when both checks return False.
        If Not Get_Cupom_Aberto(True) AndAlso Not VerificarReducaoZPendente() Then Centra_Pesquisa_Sem_Maximizar(frm_MF)
    End Sub

    Private Sub mnu_Fiscal_ARQUIVO_LMF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_ARQUIVO_LMF.Click
        ' This command checks only for an open receipt; a pending Z reduction does not block it.
        If Not Get_Cupom_Aberto(True) Then Centra_Pesquisa_Sem_Maximizar(frm_Arquivo_MF)
    End Sub

#End Region

#Region "Eventos:PRE-VENDA"

    ''' <summary>
    ''' Função para importar o pre-venda para o pdv
    ''' </summary>
    Private Sub mnu_Fiscal_PreVenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_PreVenda.Click
        Try
            ' A disabled menu item turns any call into a no-op.
            If Not mnu_Fiscal_PreVenda.Enabled Then Exit Sub
            If Get_Cupom_Aberto(True) Then Exit Sub

            Centra_Pesquisa_Sem_Maximizar(frm_Importar_Pre_Venda)

            ' After the import form closes, a non-empty merged list means those pre-sales must be
            ' cancelled before the chosen one is imported.
            If Variaveis.Cd_Pre_Venda_Mesclada <> "" Then

                ' Codigo_Pesquisado holds the pre-sale picked for import. The loop overwrites it
                ' with each merged code, so it is saved here and put back once the loop ends.
                Dim vx_Cancela_Preventa_Aberto = Variaveis.Codigo_Pesquisado

                Dim vx_Cd_Pre_Venda_Mescladas() As String

                ' The list is semicolon-separated. For example, "12;15;" splits into "12", "15"
                ' and "", and the empty last entry fails IsNumeric and is skipped.
                vx_Cd_Pre_Venda_Mescladas = Split(Variaveis.Cd_Pre_Venda_Mesclada, ";")

                For vxy As Long = 0 To vx_Cd_Pre_Venda_Mescladas.Length - 1
                    If IsNumeric(vx_Cd_Pre_Venda_Mescladas(vxy)) Then
                        Variaveis.Codigo_Pesquisado = vx_Cd_Pre_Venda_Mescladas(vxy)
                        ' The code is placed in Codigo_Pesquisado before this call, and the call's
                        ' outcome is read back from _preVendaMescladaCancelada.
                        Cancelar_Pre_Venda_Mesclada()
                        st_Status.Text = "Aguarde... Cancelando PRÉ-VENDA Mesclados."
                        lbl_Produto.Text = "Aguarde... Cancelando PRÉ-VENDA Mesclados."
                        ' Status 4 is written only when the cancel routine reached its end without
                        ' an exception or an open-receipt exit; otherwise the row keeps its
                        ' status.
                        If _preVendaMescladaCancelada Then RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 4 WHERE CD_PRE_VENDA = " & vx_Cd_Pre_Venda_Mescladas(vxy))
                    End If
                Next vxy
                Variaveis.Codigo_Pesquisado = vx_Cancela_Preventa_Aberto

            End If

            ' Cleared on every run, so a later import cannot cancel the same codes again.
            Variaveis.Cd_Pre_Venda_Mesclada = ""

            ' False here, whereas the cancel routine passes True when it loads a merged pre-sale.
            Call Importar_Pre_Venda(False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Set False at the start of each cancellation and True only when the printer steps finish
    ''' without an exception; the merge loop reads it right after each call.
    ''' </summary>
    Private _preVendaMescladaCancelada As Boolean

    ''' <summary>
    ''' Função para cancelar os pre-vendas na nota
    ''' </summary>
    Private Sub Cancelar_Pre_Venda_Mesclada()
        ' Reset first, so an early exit or a caught exception leaves it False.
        _preVendaMescladaCancelada = False
        Try
            If Get_Cupom_Aberto(True) Then Exit Sub
            ' Loads the merged pre-sale as a receipt, which the printer-specific branch below then
            ' closes and cancels.
            Importar_Pre_Venda(True)

            Select Case Variaveis.Codigo_Modelo_Impressora
                ' For Pririro, closing is started in any case. The sale is finished only when the
                ' printer is not already in payment and the subtotal is above zero. Subtotalizing
                ' and totalizing are each skipped if the printer status says they are done.
                Case ModeloImpressora.Pririro
                    Call Iniciar_Fechamento_Global()

                    If Not Variaveis.ImpressoraECF.Cupom.Status.EmPagamento Then
                        ' CDbl throws on non-numeric label text, and the Catch below then leaves
                        ' the flag False.
                        If CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then

                            If Not Variaveis.ImpressoraECF.Cupom.Status.SubTotalizado Then Variaveis.ImpressoraECF.Cupom.SubTotalizar()
                            If Not Variaveis.ImpressoraECF.Cupom.Status.Totalizado Then Variaveis.ImpressoraECF.Cupom.Totalizar()
                            Terminar_Venda_Global(True, False)

                        End If
                    End If

                    Call Cancelar_Cupom_Global(True, False)

                ' These models finish the sale only when the subtotal is positive, without reading
                ' any printer status flags, then cancel.
                Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb

                    If (CDbl(lbl_VlSubTotal_Venda.Text) > 0) Then
                        Iniciar_Fechamento_Global()
                        Terminar_Venda_Global(True, False)
                    End If
                    Cancelar_Cupom_Global(True, False)

                ' Electronic document models skip all closing steps and go straight to
                ' cancellation.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe

                    Cancelar_Cupom_Global(True, False)

            End Select
            ' A model matching no Case runs no printer step yet still counts as cancelled.
            _preVendaMescladaCancelada = True
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

#Region "Eventos:ARQUIVO-MFD"

    Private Sub mnu_Fiscal_ArqMFD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_ArqMFD.Click
        If Not Get_Cupom_Aberto(True) Then
            Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Arquivo_MFD)
        End If
    End Sub


#End Region

#Region "Eventos:DAV"

    Private Sub mnu_Fiscal_AbrirDAV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Fiscal_AbrirDAV.Click
        Try
            If Not mnu_Fiscal_AbrirDAV.Enabled Then Exit Sub
            If Get_Cupom_Aberto(True) Then Exit Sub

            Centra_Pesquisa_Sem_Maximizar(frm_Importar_DAV)
            ' Runs after the DAV form closes; FechamentoImportacao then completes the import.
            ImportarDav(0)

            FechamentoImportacao()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
#End Region

#Region "Eventos:CODIGO, VENDEDOR e CONVENIO"

    Private Sub txt_Cliente_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cliente.Validating
        Try
            ' The box is the closing panel's: left as the panel is hidden (Esc back to the items), it isn't asked for.
            If Not pnl_Pagamento.Visible Then Exit Sub
            ' An empty code clears the name label and returns focus to the box instead of
            ' querying.
            If txt_Cliente.Text = "" Then
                MsgBox("CÓDIGO DO CLIENTE É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                lbl_Cliente.Text = ""
                txt_Cliente.Focus()
                Exit Sub
            End If
            ' Cleared before the lookup, so an agreement label from an earlier client never sits
            ' beside a new one.
            lbl_Convenio.Text = ""

            If IsNumeric(txt_Cliente.Text) Then

                Dim vx_Rst_Entidade As New ADODB.Recordset
                Dim vx_Sql As String = ""

                vx_Rst_Entidade.ActiveConnection = ConexaoBd.CnBanco
                vx_Rst_Entidade.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Only entities flagged both as client and active match. The client-side cursor
                ' gives RecordCount an actual count, which the not-found test relies on.
                vx_Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_OBS, X_FATURAMENTO_BLOQUEADO, DS_UF FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Cliente.Text & " AND X_CLIENTE = 1 AND X_ATIVO = 1"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, vx_Rst_Entidade, vx_Sql)
                vx_Sql = String.Empty

                If vx_Rst_Entidade.RecordCount = 0 Then
                    MsgBox("NENHUM REGISTRO COM ESTE CÓDIGO", MsgBoxStyle.Information, My.Application.Info.Title)
                    txt_Cliente.Text = ""
                    ' e.Cancel keeps focus in the emptied box until a valid code is typed.
                    e.Cancel = True
                Else
                    ' When branch validation is on, the same label filling is done only if the
                    ' branch check passes.
                    If _configuracoesPadraoRepositorio.ObterConfiguracoesPadraoSistema().ValidarClientesFilial Then
                        ValidarClienteFilialPermitida(vx_Rst_Entidade, Variaveis.Codigo_Filial)
                    Else
                        lbl_Cliente.Text = vx_Rst_Entidade.Fields("DS_ENTIDADE").Value
                        lbl_Convenio.Text = ""
                        Variaveis.DS_UF_Entidade = vx_Rst_Entidade.Fields("DS_UF").Value

                        ' The observation pops up only when the column holds a value.
                        If Not IsDBNull(vx_Rst_Entidade.Fields("DS_OBS").Value) Then
                            MsgBox(vx_Rst_Entidade.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                        End If

                    End If
                End If

                vx_Rst_Entidade.Close()
                vx_Rst_Entidade = Nothing

            Else
                ' Non-numeric text clears the name but, unlike the not-found case, does not set
                ' e.Cancel.
                lbl_Cliente.Text = ""
                MsgBox("CÓDIGO DO CLIENTE É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the client label, clears the agreement label and sets DS_UF_Entidade when
    ''' Funcoes.FilialLogadaEstaPermitida accepts the entity for the branch. Otherwise it empties
    ''' the box, both labels and the UF before showing the refusal. It never sets the caller's
    ''' e.Cancel.
    ''' </summary>
    Private Sub ValidarClienteFilialPermitida(dadosEntidade As ADODB.Recordset, codigoFilial As Integer)
        If Funcoes.FilialLogadaEstaPermitida(dadosEntidade.Fields("CD_ENTIDADE").Value, codigoFilial) Then
            lbl_Cliente.Text = dadosEntidade.Fields("DS_ENTIDADE").Value
            lbl_Convenio.Text = ""
            Variaveis.DS_UF_Entidade = dadosEntidade.Fields("DS_UF").Value
            If Not IsDBNull(dadosEntidade.Fields("DS_OBS").Value) Then
                MsgBox(dadosEntidade.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
            End If
        Else
            txt_Cliente.Text = ""
            lbl_Cliente.Text = ""
            lbl_Convenio.Text = ""
            Variaveis.DS_UF_Entidade = ""
            MsgBox("Cliente não permitido para essa filial!", MsgBoxStyle.Information, My.Application.Info.Title)
        End If
    End Sub

    ''' <summary>
    ''' Checks whether the client has an advance balance and offers to pay with it. The ByRef flag
    ''' gets the user's answer only when the question is actually asked; otherwise the caller's
    ''' value stays as it was.
    ''' </summary>
    Private Sub VerificarSaldoAdiantamentoCliente(Optional ByRef UtilizarAdiantamentoCliente As Boolean = True, Optional ByVal utilizaDav As Boolean = False)
        Dim formaAdiantamento As Long = Funcoes.retornarValorConsulta(Of Long)(
            String.Format("SELECT CD_FORMA_PAGAMENTO_ADIANTAMENTO FROM TBL_PDV_CONFIGURACOES WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1} ",
                          Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial), 0L, False)

        ' A configured advance payment method of 0, which is also the query's fallback default,
        ' skips the whole check.
        If formaAdiantamento > 0 Then
            saldoAdiantamento = Funcoes.ObterValorAdiantamentoDisponivel(Funcoes.ToLong(txt_Cliente.Text, 0))

            ' _pagoComAdiantamento stops the question from being asked again once the advance was
            ' chosen.
            If saldoAdiantamento > 0 AndAlso Not _pagoComAdiantamento Then
                ' The balance can only be used when the client's accounting account converts to a
                ' positive number.
                If CInt(Funcoes.BuscaContaContabil(txt_Cliente.Text)) > 0 Then
                    UtilizarAdiantamentoCliente = (MsgBox(
                        String.Format("Atenção!{0}{1}O Cliente Atual Possui Adiantamento em Aberto.{2}Saldo de Adiantamentos em Aberto R$ {3}{4}Deseja usar o saldo de adiantamento?",
                                      vbNewLine, vbNewLine, vbNewLine, Format(saldoAdiantamento, "Standard"), vbNewLine),
                        vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbYes)

                    If UtilizarAdiantamentoCliente Then
                        ' Picks the entry starting with "<code> -", so code 7 matches "7 - ...".
                        ' If FindString finds nothing, it returns -1, which clears the selection.
                        cmb_FormaPagamento.SelectedIndex = cmb_FormaPagamento.FindString(String.Format("{0} -", formaAdiantamento.ToString))
                        _pagoComAdiantamento = True
                        _realizarAdiantamento = True

                        ' The amount is capped at the balance. For example, a balance of 50
                        ' against 80 to pay sets the box to 50 in "N" format.
                        If saldoAdiantamento < Funcoes.ToDouble(txt_VlPagar.Text, 0) Then txt_VlPagar.Text = saldoAdiantamento.ToString("N")
                    End If
                    ' Outside a DAV, the sale is finished here whether the user answered yes or
                    ' no.
                    If Not utilizaDav Then
                        Call Terminar_Venda_Global(False, _pagoComAdiantamento)
                    End If

                Else
                    MsgBox(String.Format("Saldo de Adiantamento não pode ser Utilizado!{0}Entidade não Possui Nenhuma Conta Contábil Vinculada.", vbNewLine), vbExclamation + vbOKOnly, My.Application.Info.Title)
                End If
            End If
        End If
    End Sub

    Private Sub txt_Vendedor_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Procedures.ComFocus(txt_Vendedor, "Código do Vendedor.", 1)
    End Sub

    Private Sub txt_Vendedor_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Procedures.SemFocus(txt_Vendedor, 1)
    End Sub

    Private Sub txt_Vendedor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Enter becomes a Tab to move to the next field; the key is then replaced by what Numeros
        ' returns for its character code.
        If e.KeyChar = Chr(13) Then SendKeys.Send("{TAB}")
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            If txt_Vendedor.Text = "" Then
                MsgBox("CÓDIGO DO VENDEDOR É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                lbl_Vendedor.Text = ""
                txt_Vendedor.Focus()
                Exit Sub
            End If

            ' Text equal to txt_DescCampo is left unchecked.
            If txt_Vendedor.Text = txt_DescCampo Then Exit Sub

            Dim vx_Sql As String = String.Empty

            If IsNumeric(txt_Vendedor.Text) Then

                Dim vx_Rst_Entidade As New ADODB.Recordset

                With vx_Rst_Entidade
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Get_Filtro_Entidade_Filial(Me) appends a branch condition to the seller
                    ' query.
                    vx_Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1" & Get_Filtro_Entidade_Filial(Me)
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, vx_Rst_Entidade, vx_Sql)
                    vx_Sql = String.Empty

                    If .RecordCount = 0 Then
                        MsgBox("NENHUM REGISTRO COM ESTE CÓDIGO", MsgBoxStyle.Information, My.Application.Info.Title)
                        txt_Vendedor.Text = ""
                        ' A missing seller empties the box and e.Cancel keeps focus there.
                        e.Cancel = True
                    Else
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                    End If

                    .Close()
                End With

                vx_Rst_Entidade = Nothing

            Else
                lbl_Vendedor.Text = ""
                MsgBox("CÓDIGO DO VENDEDOR É OBRIGATÓRIO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            vx_Sql = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region


End Class
