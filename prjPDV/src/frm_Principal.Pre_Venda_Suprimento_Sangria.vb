' Cancels pending pre-sales, opens the shared cash-movement form for supplies and withdrawals, and
' validates payment-method and buyer-entity settings before a sale goes on. The cancellation
' routine reads the last Z reduction date from the database to set a date window, then reads the
' fiscal printer's date through the driver for the configured model. It then loads each pending
' pre-sale into the current coupon, closes and cancels it on the printer, and updates its status
' and any linked order. Supply and withdrawal only tag the form with the operation and open it
' when no coupon is open. The two validators return True to let the sale go on and show the
' operator a message or search form when data is missing.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Globalization
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared form state is changed here: X_Reducao_Z is True only while the pending pre-sales are
    ''' processed, and Codigo_Pesquisado, the payment list and the financial amount are reset for
    ''' each record. Any exception goes to Trata_Erros after X_Reducao_Z is cleared.
    ''' </summary>
    Public Sub Cancelar_Pre_Venda()
        Try
            Dim Dt_Ultima_RZ As String = String.Empty
            Dim Dt_Ultimo_Cupom As String = String.Empty
            Dim Data_Impressora As String = String.Empty
            Dim Hora_Impressora As String = String.Empty
            Dim Cod_Pedido As String = String.Empty

            lbl_Produto.Text = "Aguarde... Buscando Pré-Vendas Pendentes."
            st_Status.Text = "Aguarde... Buscando Pré-Vendas Pendentes."

            lbl_Produto.Text = "Aguarde... Buscando Data Último Cupom."
            st_Status.Text = "Aguarde... Buscando Data Último Cupom."

            ' The newest coupon date for this printer is taken by sorting descending in the
            ' condition passed to Busca_Campo_Tabela. When it parses as a date, it is reduced to
            ' day/month/year.
            Dt_Ultimo_Cupom = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DT_CUPOM_FISCAL", "TBL_PDV", "CD_IMPRESSORA  = " & Cd_Impressora & " ORDER BY DT_CUPOM_FISCAL DESC", "", "", False)
            If IsDate(Dt_Ultimo_Cupom) Then
                Dt_Ultimo_Cupom = Format(CDate(Dt_Ultimo_Cupom), "dd/MM/yyyy")
            End If

            lbl_Produto.Text = "Aguarde... Buscando Data Última RZ."
            st_Status.Text = "Aguarde... Buscando Data Última RZ."

            ' The newest non-null movement date among Z reductions becomes the start of the
            ' window, after a round trip through CDate.
            Dt_Ultima_RZ = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "DT_MOVIMENTO IS NOT NULL ORDER BY DT_MOVIMENTO DESC", "", "", False)
            If IsDate(Dt_Ultima_RZ) Then
                Dt_Ultima_RZ = CStr(CDate(Dt_Ultima_RZ))
            End If

            ' The start date is parsed with the current culture. If no Z reduction exists and the
            ' string is empty, Parse throws, and the Catch below clears X_Reducao_Z.
            Dim Dt_Inicio As DateTime = DateTime.Parse(Dt_Ultima_RZ, CultureInfo.CurrentCulture)
            Dim Dt_Fim As DateTime
            Dim Qtd_Pre_Vendas As Long

            ' The end of the window is two days before today. It is clamped so it is never before
            ' the start. If the last Z reduction was yesterday, today minus two falls earlier, so
            ' the window shrinks to that single day.
            Dt_Fim = DateTime.Parse(Now.Date.AddDays(-2).ToString())
            If Dt_Fim < Dt_Inicio Then
                Dt_Fim = Dt_Inicio
            End If

            ' Dates go to SQL as yyyyMMdd with the invariant culture, so CONVERT reads them the
            ' same way whatever the machine's regional settings are. The count only decides
            ' whether the loop below runs at all.
            Qtd_Pre_Vendas = Busca_Count("TBL_PDV_PRE_VENDA", String.Format("CD_STATUS = 1 AND DT_EMISSAO BETWEEN CONVERT(Date, '{0}') AND CONVERT(DATE, '{1}') ", Dt_Inicio.ToString("yyyyMMdd", CultureInfo.InvariantCulture), Dt_Fim.ToString("yyyyMMdd", CultureInfo.InvariantCulture)))

            ' The printer's current date is read in the format each driver uses, then turned into
            ' a slash-separated string. Driver error codes are shown through each model's own
            ' check routine without leaving the method, except in the Urano/Fiscnet branch.
            Select Case Codigo_Modelo_Impressora
                Case ModeloImpressora.Pririro
                    Data_Impressora = CStr(ImpressoraECF.Informacao.DataHoraAtual.Date)

                Case ModeloImpressora.Daruma
                    Data_Impressora = Space(8)
                    Hora_Impressora = Space(6)
                    iRetorno = Daruma_ECF_FrameWork.rDataHoraImpressora_ECF_Daruma(Data_Impressora, Hora_Impressora)
                    If iRetorno <> 1 Then
                        Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    End If
                    ' The buffer is pre-sized with spaces for the driver to fill. Mid is 1-based,
                    ' so positions 1-2, 3-4 and 5-8 give day, month and a four-digit year.
                    Data_Impressora = Mid(Data_Impressora, 1, 2) & "/" & Mid(Data_Impressora, 3, 2) & "/" & Mid(Data_Impressora, 5, 4)

                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet
                    If Not Urano_ECF.FiscNet_Obtem_Retornos(Data_Impressora, "Cancelar Pre-Venda", "LeData", "NomeData", "Data", 7, True) Then
                        ' A failed read in this branch leaves the whole routine. Because this exit
                        ' comes before the flag is set, X_Reducao_Z stays False.
                        Exit Sub
                    End If

                Case ModeloImpressora.Epson
                    Data_Impressora = Space(14)
                    iRetorno = Epson_ECF.EPSON_Obter_Hora_Relogio(Data_Impressora)
                    If iRetorno <> 0 Then
                        Epson_ECF.Epson_Verifica_iRetorno_Impressora("Reducao Z - EPSON_Obter_Hora_Relogio")
                    End If
                    Data_Impressora = Mid(Data_Impressora, 1, 2) & "/" & Mid(Data_Impressora, 3, 2) & "/" & Mid(Data_Impressora, 5, 4)

                Case ModeloImpressora.ElginX5
                    Data_Impressora = Space(6)
                    Hora_Impressora = Space(6)
                    iRetorno = Elgin_ECF.Elgin_DataHoraImpressora(Data_Impressora, Hora_Impressora)
                    If iRetorno <> 1 Then
                        Elgin_ECF.Elgin_Verifica_iRetorno_Impressora("Cancelar Pre-Venda - Elgin_DataHoraImpressora")
                    End If
                    ' This driver returns a six-character date, so the year keeps only two digits
                    ' here.
                    Data_Impressora = Mid(Data_Impressora, 1, 2) & "/" & Mid(Data_Impressora, 3, 2) & "/" & Mid(Data_Impressora, 5, 2)

                Case ModeloImpressora.Sweda
                    Data_Impressora = ""
                    Data_Impressora = Space(6)
                    Hora_Impressora = Space(6)
                    iRetorno = ECF_ECF.ECF_DataHoraImpressora(Data_Impressora, Hora_Impressora)
                    If iRetorno <> 1 Then
                        ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Cancelar Pre-Venda - ECF_DataHoraImpressora")
                    End If
                    ' The year has two digits, and "20" is put in front to make four.
                    Data_Impressora = Mid(Data_Impressora, 1, 2) & "/" & Mid(Data_Impressora, 3, 2) & "/20" & Mid(Data_Impressora, 5, 2)

                Case ModeloImpressora.PririroUsb
                    Data_Impressora = Space(7)
                    Hora_Impressora = Space(7)
                    iRetorno = Pririro_ECF.Pririro_FI_DataHoraImpressora(Data_Impressora, Hora_Impressora)
                    If iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Cancelar Pre-Venda - Pririro_FI_DataHoraImpressora", False)
                    End If
                    Data_Impressora = Mid(Data_Impressora, 1, 2) & "/" & Mid(Data_Impressora, 3, 2) & "/20" & Mid(Data_Impressora, 5, 2)
            End Select

            ' The flag stays set from here until the loop ends, or until an exception is caught,
            ' so code called during import and cancellation can see that automatic processing is
            ' running.
            X_Reducao_Z = True

            If Qtd_Pre_Vendas > 0 Then

                Dim RsTmp As New ADODB.Recordset
                Dim Sql As String = ""

                RsTmp.ActiveConnection = CnBanco
                RsTmp.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The record query filters by company and branch as well as by status 1 and the
                ' same date window used for the count.
                Sql = String.Format("SELECT CD_PRE_VENDA, CD_PEDIDO FROM DBO.TBL_PDV_PRE_VENDA WHERE (CD_STATUS = 1) AND (CD_EMPRESA = {0}) AND (CD_FILIAL = {1}) AND DT_EMISSAO BETWEEN CONVERT(Date, '{2}') AND CONVERT(DATE, '{3}')", Codigo_Empresa, Codigo_Filial, Dt_Inicio.ToString("yyyyMMdd", CultureInfo.InvariantCulture), Dt_Fim.ToString("yyyyMMdd", CultureInfo.InvariantCulture))

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsTmp, Sql)
                Sql = String.Empty

                ' The inner Try/Finally closes the recordset even if one pre-sale fails. The
                ' exception still reaches the outer Catch, and the remaining records are skipped.
                Try
                If RsTmp.RecordCount > 0 Then

                    MsgBox("PRÉ-VENDAS PENDENTES!" & vbNewLine & "O SISTEMA REALIZARÁ A EMISSÃO/CANCELAMENTO AUTOMÁTICO DAS PRÉ-VENDAS PENDENTES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    ' The logged-in user is recorded as the one who cancelled the fiscal coupons
                    ' created by this loop.
                    Cod_Usuario_Cancelou_Cupom_Fiscal = CStr(Codigo_Usuario)

                    Do While Not RsTmp.EOF

                        ' Codigo_Pesquisado is set before Importar_Pre_Venda so that the shared
                        ' field holds the current record's key.
                        Codigo_Pesquisado = CLng(RsTmp.Fields("CD_PRE_VENDA").Value)

                        ' A null order code leaves Cod_Pedido empty, because it is cleared at the
                        ' end of every iteration.
                        If Not IsDBNull(RsTmp.Fields("CD_PEDIDO").Value) Then
                            Cod_Pedido = CStr(RsTmp.Fields("CD_PEDIDO").Value)
                        End If

                        ' The discount and surcharge menus are disabled before the pre-sale is
                        ' loaded into the coupon.
                        mnu_Outras_Funcoes_Desconto.Enabled = False
                        mnu_Outras_Funcoes_Acrescimos.Enabled = False

                        ' The payments and the amount paid are cleared so that one pre-sale's
                        ' values are not carried into the next.
                        Pagamentos_Cupom.Clear()
                        Vl_Pago_Financeiro = CStr(0)

                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Epson
                                iRetorno = Epson_ECF.EPSON_RelatorioFiscal_Abrir_Dia()
                        End Select

                        ' The pre-sale is loaded into the current coupon. The order-status update
                        ' below only runs after the printer steps for this record have finished.
                        Importar_Pre_Venda(True)

                        Select Case Codigo_Modelo_Impressora
                            Case ModeloImpressora.Pririro
                                Iniciar_Fechamento_Global()

                                ' For this model, subtotalizing and totalizing only happen when
                                ' the coupon is not already in payment and has a positive
                                ' subtotal. Each step is skipped if its status flag shows it is
                                ' already done, and then the coupon is finished and cancelled.
                                If Not ImpressoraECF.Cupom.Status.EmPagamento AndAlso CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
                                    If Not ImpressoraECF.Cupom.Status.SubTotalizado Then
                                        ImpressoraECF.Cupom.SubTotalizar()
                                    End If

                                    If Not ImpressoraECF.Cupom.Status.Totalizado Then
                                        ImpressoraECF.Cupom.Totalizar()
                                    End If

                                    Terminar_Venda_Global(True, False)
                                    Cancelar_Cupom_Global(True, False)
                                End If

                            ' For the other models, the coupon is closed, finished and cancelled
                            ' only when the subtotal label is positive. A zero subtotal means
                            ' nothing was put on the printer.
                            Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb
                                If CDbl(lbl_VlSubTotal_Venda.Text) > 0 Then
                                    Iniciar_Fechamento_Global()
                                    Terminar_Venda_Global(True, False)
                                    Cancelar_Cupom_Global(True, False)
                                End If
                        End Select

                        st_Status.Text = "Aguarde... Cancelando Pré-Venda."
                        lbl_Produto.Text = "Aguarde... Cancelando Pré-Venda."

                        ' The pre-sale is moved from status 1 to status 4, so the count and query
                        ' above no longer pick it up.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 4 WHERE CD_PRE_VENDA = " & RsTmp.Fields("CD_PRE_VENDA").Value)

                        ' A linked order is set to whichever global status has X_PERDIDO = 1. If
                        ' no such status exists, or it is not numeric, the order is left as it is.
                        If Trim(Cod_Pedido) <> "" AndAlso IsNumeric(Cod_Pedido) Then
                            Dim Status_Perdido As String = String.Empty

                            Status_Perdido = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_STATUS", "TBL_STATUS_GLOBAL", "X_PERDIDO = 1", "", "", False)

                            If IsNumeric(Status_Perdido) Then
                                st_Status.Text = "Aguarde... Atualizando Status do Pedido (Pré-Venda)."
                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PEDIDOS SET CD_STATUS = " & Status_Perdido & " WHERE CD_PEDIDO = " & Cod_Pedido)
                            End If

                            Status_Perdido = Nothing
                        End If

                        ' Cod_Pedido is cleared so that a later row with a null order code cannot
                        ' update this record's order again.
                        Cod_Pedido = Nothing

                        RsTmp.MoveNext()
                    Loop

                End If

                Finally
                    RsTmp.Close()
                End Try
                RsTmp = Nothing
                Sql = Nothing

            End If

            ' Reached only on the normal path. The Catch clears the flag on failure.
            X_Reducao_Z = False

            Dt_Ultima_RZ = Nothing
            Dt_Ultimo_Cupom = Nothing
            Data_Impressora = Nothing
            Hora_Impressora = Nothing
            Cod_Pedido = Nothing
            Qtd_Pre_Vendas = 0

        Catch ex As System.Exception
            X_Reducao_Z = False
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The shared form reads its Tag to know which operation it is doing. The form is not opened
    ''' while a fiscal coupon is open.
    ''' </summary>
    Private Sub Suprimento()
        Try
            frm_Sangria_Suprimento.Tag = "SUPRIMENTO"

            If Get_Cupom_Aberto(True) Then Exit Sub
            Centra_Pesquisa_Sem_Maximizar(frm_Sangria_Suprimento)

        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Sangria()

        ' The open-cash check only applies to users with a current account. Users without one skip
        ' it and go straight to the form. This check runs outside the Try, so an exception from
        ' the repository reaches the caller instead of Trata_Erros.
        If Not IsNothing(_financeiroRepositorio.ObterUsuario(Codigo_Usuario).CodigoContaCorrente) Then

            'Consulta o código do caixa em aberto do usuário.
            '*****************************************************************************************
            Dim ContaCorrenteEmAberto = _financeiroRepositorio.ObterCodigoCaixaEmAberto(Codigo_Usuario)

            ' A missing value means the user has no open cash session, so the withdrawal stops
            ' before the form is tagged or opened.
            If Not ContaCorrenteEmAberto.HasValue Then

                MessageBox.Show("Caixa fechado!" + vbCrLf +
                                "Não foi possível gerar sangria." + vbCrLf +
                                "Realize a abertura de caixa para prosseguir.",
                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Exit Sub

            End If
        End If

        Try
            frm_Sangria_Suprimento.Tag = "SANGRIA"

            ' As with supply, the form opens only when Get_Cupom_Aberto reports that no coupon is
            ' open.
            If Get_Cupom_Aberto(True) Then Exit Sub
            Centra_Pesquisa_Sem_Maximizar(frm_Sangria_Suprimento)

        Catch ex As System.Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the code is not numeric, when the method is TEF but has no TEF entity
    ''' set, or when an exception is caught. In the early exit and the Catch, the function's default
    ''' value is returned. A code with no matching row, or a non-TEF method, gives True.
    ''' </summary>
    Private Function Verifica_Configuracoes_TEF(ByVal Cod_Forma_Pagamento As String) As Boolean
        Try
            If Not IsNumeric(Cod_Forma_Pagamento) Then
                Exit Function
            End If

            Dim Config_TEF As Boolean = True
            Dim RsTmp As New ADODB.Recordset
            Dim Sql As String = String.Empty

            With RsTmp

                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT CD_ENTIDADE_TEF, DS_ENTIDADE_TEF, X_TEF FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO " &
                        "WHERE CD_FORMA_PAGAMENTO = '" & Cod_Forma_Pagamento & "'"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsTmp, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then

                    ' Only TEF methods need an entity. A null CD_ENTIDADE_TEF warns the operator
                    ' where to configure it and blocks the sale.
                    If .Fields("X_TEF").Value = True Then
                        If IsDBNull(.Fields("CD_ENTIDADE_TEF").Value) Then
                            MsgBox("Para Venda com Cartão é Necessário Configurar A Entidade TEF!" & vbNewLine & "Verifique O Cadastro De Formas De Pagamento [Menu / Financeiro / Cadastros / Forma de Pagamento]", Microsoft.VisualBasic.MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Config_TEF = False
                        End If

                    End If

                End If

                .Close()

            End With
            RsTmp = Nothing
            Sql = Nothing

            Verifica_Configuracoes_TEF = Config_TEF

        Catch ex As System.Exception

            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Function

    ''' <summary>
    ''' Returns True when there is nothing to check: a non-numeric entity or quantity, or a buyer
    ''' already selected in lbl_Pessoa_Compradora. Only an exception, or an entity with authorized
    ''' persons where the operator picked none, gives False.
    ''' </summary>
    Public Function Get_Entidade_Autorizada(ByVal Cd_Entidade As String) As Boolean


        Try
            If Not IsNumeric(Cd_Entidade) Then
                Get_Entidade_Autorizada = True
                Exit Function
            End If

            If Not IsNumeric(txt_NrQuantidade.Text) Then
                Get_Entidade_Autorizada = True
                Exit Function
            End If

            Dim Retorno As Boolean = True

            If IsNumeric(lbl_Pessoa_Compradora.Text) Then
                Get_Entidade_Autorizada = Retorno
                Exit Function
            End If
            'Usado para tratar as entidades...
            'Se o usuário estiver usando as entidades, deve obrigar o operador à
            'selecionar a entidades, inclusive podendo fazer com que o funcionário
            'faça a venda para uma empresa relacionada na tabela abaixo...
            '************************************************************************
            Dim nCount = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT COUNT(CD_ENTIDADE) FROM TBL_ENTIDADES_PESSOAS_AUTORIZADAS WHERE CD_ENTIDADE = {0}", Cd_Entidade))

            If nCount > 0 Then
                ' Codigo_Pesquisado is reset before the search form opens.
                Codigo_Pesquisado = 0

                ' This is evaluated lazily, after the first Centra_Pesquisa_Sem_Maximizar call,
                ' and it decides whether the search form is shown a second time.
                Dim Instancias = Application.OpenForms().OfType(Of frm_PesqEntidades_Pessoas_Autorizadas)

                Centra_Pesquisa_Sem_Maximizar(frm_PesqEntidades_Pessoas_Autorizadas)

                If Not Instancias.Any Then
                    Centra_Pesquisa_Sem_Maximizar(frm_PesqEntidades_Pessoas_Autorizadas)
                End If

                ' The result depends on whether the search left a numeric buyer code in the label.
                ' If it is still empty or non-numeric, the sale is refused.
                If Not IsNumeric(lbl_Pessoa_Compradora.Text) Then
                    Retorno = False
                End If

            End If

            Get_Entidade_Autorizada = Retorno

        Catch ex As System.Exception

            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

        End Try

    End Function

End Class
