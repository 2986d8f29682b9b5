' Event handlers for parts of frm_Orcamentos: a vehicle code, the code of the seller who indicated
' the sale, due and return dates, a tracking report, opening the linked service order, and two
' print buttons. Code fields are checked in Validating by running an ADODB query over CnBanco. A
' match fills the matching label; no match shows a message through Provider_Erro on
' frm_Principal.ErrorProvider and sets e.Cancel so focus stays in the box. Before a search or
' linked form is opened, shared values in Variaveis are set. The tracking button uses the code in
' lbl_Cod to look up related records in several tables and shows them in one message box.
Imports ADODB
Imports System.Reflection
Imports System.ComponentModel
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Bibliotecas.Funcoes
Imports Mivorio.Empresarial.Design.Utilitarios
Imports Mivorio.Empresarial.Design.Utilitarios.Funcoes
Imports Mivorio.Empresarial.UI.Funcoes

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    Private Sub txt_Veiculo_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Veiculo.Validating
        Try
            ' When the text equals Variaveis.txt_DescCampo, the handler returns before any lookup,
            ' so the label and error indicator keep their current state.
            If txt_Veiculo.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' Only numeric text reaches the query, because the code is joined straight into the
            ' WHERE clause; any other text clears the label and the error indicator.
            If IsNumeric(txt_Veiculo.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Veículo."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread.
                System.Windows.Forms.Application.DoEvents()

                Dim TbTransp As New Recordset
                Dim X_Sql As String = ""

                With TbTransp
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count; with a
                    ' server cursor ADO can return -1, and the zero test below would fail.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    X_Sql = "SELECT DS_VEICULO, NR_QUILOMETRAGEM, NR_SERIE, NR_PLACA, NR_RENAVAM, " &
                            "NR_ANO_FABRICACAO, NR_ANO_MODELO FROM DBO.TBL_ENTIDADES_VEICULOS WHERE CD_VEICULO = " & txt_Veiculo.Text
                    ' As in every query in this file, the current method name and the form name
                    ' are passed along with the recordset and the SQL.
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbTransp, X_Sql)
                    X_Sql = String.Empty

                    Try
                        ' Zero rows leaves the label as it was, shows the error and cancels
                        ' validation so the user cannot leave the field with an unknown vehicle.
                        If .RecordCount = 0 Then
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "Nenhum Registro com este Código")
                            e.Cancel = True
                        Else
                            lbl_Veiculo.Text = .Fields("DS_VEICULO").Value
                            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
                        End If
                    Finally
                        ' Finally closes the recordset even if reading DS_VEICULO throws; the
                        ' outer Catch then reports the exception.
                        .Close()
                    End Try
                    TbTransp = Nothing
                End With
            Else
                lbl_Veiculo.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Veiculo, "")
            End If

        Catch Ex As Exception
            ' Exceptions are reported through Trata_Erros and not rethrown, so e.Cancel keeps
            ' whatever value it had when the exception occurred.
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Veiculo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Veiculo.Click
        Try
            ' The plain form name in Variaveis.frm_Nome is what distinguishes this search from the
            ' seller search, which appends a suffix to the same value.
            Variaveis.frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqTransportador_Veiculos, "frm_Transportador_Veiculos")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ImprimirOrcamento_Modelo4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ImprimirOrcamento_Modelo4.Click
        Call Relatorio(4)
    End Sub

    ''' <summary>
    ''' Each input field pairs ComFocus on entry, which gets a prompt text and a flag, with SemFocus
    ''' on exit.
    ''' </summary>
    Private Sub txt_Vendedor_Indicador_Venda_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.GotFocus
        Call ComFocus(txt_Vendedor_Indicador_Venda, "Código do Vendedor que Indicou a Venda.", 0)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.LostFocus
        Call SemFocus(txt_Vendedor_Indicador_Venda, 1)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyPress
        ' Every keystroke is passed as a character code to Numeros and replaced by the character
        ' it returns; the two date fields and txt_Obra filter keys in the same way.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyDown
        Try
            ' Pressing the key stored in Variaveis.Cd_Campo_Pesq opens the seller search, the same
            ' as clicking the button.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Vendedor_Indicador_Venda_Click(sender, e)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same lookup as the vehicle field, against TBL_ENTIDADES. Unlike that
    ''' handler, non-numeric text here only clears the label, and any earlier error indicator stays.
    ''' </summary>
    Private Sub txt_Vendedor_Indicador_Venda_Indicador_Venda_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor_Indicador_Venda.Validating
        Try
            If txt_Vendedor_Indicador_Venda.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                System.Windows.Forms.Application.DoEvents()

                Dim TbTemp As New Recordset
                Dim X_Sql As String

                With TbTemp
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    X_Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbTemp, X_Sql)
                    X_Sql = String.Empty

                    ' No matching entity shows the error and cancels validation. Otherwise
                    ' DS_ENTIDADE fills the label and the error is cleared.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
                    End If

                    .Close()
                    TbTemp = Nothing
                End With
            Else
                lbl_Vendedor_Indicador_Venda.Text = ""
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vendedor_Indicador_Venda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Indicador_Venda.Click
        Try
            ' The suffix added to the form name, along with the caption set on the shared
            ' frm_PesqEntidades window, marks this search as the seller search, not the vehicle
            ' one.
            Variaveis.frm_Nome = Me.Name & "_Vendedor_Indicador_Venda"
            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtVencimento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtVencimento.GotFocus
        Call ComFocus(txt_DtVencimento, "Data de Vencimento.", 0)
    End Sub

    Private Sub txt_DtVencimento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtVencimento.LostFocus
        Call SemFocus(txt_DtVencimento, 1)
    End Sub

    Private Sub txt_DtVencimento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtVencimento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A blank due date is only flagged when X_Validar_Vencimento is set. Validation is not
    ''' cancelled in that case, so focus can still leave the field.
    ''' </summary>
    Private Sub txt_DtVencimento_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtVencimento.Validating
        Try
            If Trim(txt_DtVencimento.Text) = "" Then
                ' Inside this branch the text is blank, so IsDate is False and the required-date
                ' message is shown whenever the flag is set.
                If X_Validar_Vencimento Then
                    If Not IsDate(txt_DtVencimento.Text) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
                    End If
                Else
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "")
                End If
            Else
                ' Format_Data gets both the box and its text, and its result is converted to
                ' Boolean. False cancels validation and keeps focus in the field.
                If Not CBool(Format_Data(txt_DtVencimento, txt_DtVencimento.Text)) Then
                    e.Cancel = True
                Else
                    ' A due date before the issue date gets a message but no cancel. For example,
                    ' an issue date of 10/05 and a due date of 01/05 makes CDate(emission)
                    ' greater, so the message appears; equal dates pass. CDate parses using the
                    ' current culture.
                    If IsDate(txt_DtEmissao.Text) And _
                       IsDate(txt_DtVencimento.Text) AndAlso _
                       CDate(txt_DtEmissao.Text) > CDate(txt_DtVencimento.Text) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser Menor que a Data de Emissão.")
                    End If
                End If
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtRetorno_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtRetorno.GotFocus
        Call ComFocus(txt_DtRetorno, "Data de Retorno.", 0)
    End Sub

    Private Sub txt_DtRetorno_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtRetorno.LostFocus
        Call SemFocus(txt_DtRetorno, 1)
    End Sub

    Private Sub txt_DtRetorno_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtRetorno.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtRetorno_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtRetorno.Validating
        Try
            ' The return date is optional: blank text clears any error, and non-blank text must
            ' pass Format_Data or validation is cancelled.
            If Trim(txt_DtRetorno.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtRetorno, txt_DtRetorno.Text)) Then
                    e.Cancel = True
                End If
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtRetorno, "")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Rastreamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Rastreamento.Click
        Try
            ' Without a numeric code in lbl_Cod no query runs and no message appears.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' Each of these strings collects one section of the final message. Blank means nothing
            ' was found for that section, and only non-blank sections are shown.
            Dim X_Cd_Solicitacao_Compras As String = ""
            Dim X_Cd_Nota_Emitida As String = ""
            Dim X_Cd_Nota_Faturamento As String = ""
            Dim X_Cd_Cupom_Fiscal As String = ""
            Dim X_Cd_Pedido As String = ""


            '►►►► Busca Nota Faturamento
            frm_Principal.st_Status.Text = "Aguarde... Buscando Nota Faturamento."
            System.Windows.Forms.Application.DoEvents()

            Dim TbNF As New Recordset
            Dim X_Sql As String = ""

            With TbNF
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' A billing note matches when it points directly at this code or when the code
                ' appears in CD_ORCAMENTOS_IMPORTADOS. The list is padded with spaces, and the
                ' pattern needs a non-digit on both sides of the code. For code 12, the list
                ' "112,12" becomes " 112,12 " and matches at ",12 ", while the list "112" becomes
                ' " 112 " and does not match, because the character before "12" is the digit 1.
                X_Sql = "SELECT CD_LANCAMENTO, NR_DOCUMENTO, CD_ORCAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE " &
                        "(CD_ORCAMENTO = " & lbl_Cod.Text & ") OR ((' ' + CD_ORCAMENTOS_IMPORTADOS + ' ') LIKE '%[^0-9]" & lbl_Cod.Text & "[^0-9]%')"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNF, X_Sql)
                X_Sql = String.Empty

                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' The first row with a numeric document number starts the text and later
                        ' rows append to it. Each row adds its posting number and a line break.
                        ' For example, notes 500 and 501 with postings 7 and 8 give two lines,
                        ' each a note followed by a tab and its posting.
                        If IsNumeric(.Fields("NR_DOCUMENTO").Value) And String.IsNullOrEmpty(X_Cd_Nota_Faturamento) Then
                            X_Cd_Nota_Faturamento = "Nota Fiscal de Venda Nr.: " & .Fields("NR_DOCUMENTO").Value & vbTab
                        Else
                            X_Cd_Nota_Faturamento &= "Nota Fiscal de Venda Nr.: " & .Fields("NR_DOCUMENTO").Value & vbTab
                        End If


                        If Trim(X_Cd_Nota_Faturamento) <> "" Then
                            If IsNumeric(.Fields("CD_LANCAMENTO").Value) Then X_Cd_Nota_Faturamento &= "  Lançamento Nr.: " & .Fields("CD_LANCAMENTO").Value & vbNewLine
                        Else
                            If IsNumeric(.Fields("CD_LANCAMENTO").Value) Then X_Cd_Nota_Faturamento = "Lançamento Nr.: " & .Fields("CD_LANCAMENTO").Value & vbNewLine
                        End If

                        .MoveNext()
                    Loop
                End If


                '►►►► Busca Solicitação
                frm_Principal.st_Status.Text = "Aguarde... Buscando Solicitação."
                System.Windows.Forms.Application.DoEvents()

                ' Busca_Campo_Tabela returns a single value as text. The numeric test below treats
                ' anything else as not found.
                X_Cd_Solicitacao_Compras = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", _
                                                              "CD_SOLICITACAO", "TBL_COMPRAS_SOLICITACAO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(X_Cd_Solicitacao_Compras) Then
                    frm_Principal.st_Status.Text = "Aguarde... Buscando NF de Transferência."
                    System.Windows.Forms.Application.DoEvents()

                    ' State 1 is adStateOpen. The same Recordset object is reused for every query
                    ' here, and ADO will not open a recordset that is already open, so it is
                    ' closed first.
                    If .State = 1 Then .Close()

                    X_Sql = "SELECT CD_NOTA, NR_DOCUMENTO FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_SOLICITACAO = " & X_Cd_Solicitacao_Compras
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNF, X_Sql)
                    X_Sql = String.Empty

                    ' Only the first row for the request is read, so at most one extra note is
                    ' listed.
                    If .RecordCount > 0 Then
                        If IsNumeric(.Fields("NR_DOCUMENTO").Value) Then X_Cd_Nota_Emitida = "Outras Notas Nr.: " & .Fields("NR_DOCUMENTO").Value

                        If Trim(X_Cd_Nota_Emitida) <> "" Then
                            If IsNumeric(.Fields("CD_NOTA").Value) Then X_Cd_Nota_Emitida &= "   Lançamento Nr.: " & .Fields("CD_NOTA").Value
                        Else
                            If IsNumeric(.Fields("CD_NOTA").Value) Then X_Cd_Nota_Emitida = "Lançamento Nr.: " & .Fields("CD_NOTA").Value
                        End If
                    End If
                End If


                '►►►► Busca Cupom Fiscal
                frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Fiscal."
                System.Windows.Forms.Application.DoEvents()

                ' This variable first holds the found CD_PDV. If that row has a numeric receipt
                ' number, the code is replaced by descriptive text. If not, the bare CD_PDV code
                ' is what appears in the message.
                X_Cd_Cupom_Fiscal = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", _
                                                       "CD_PDV", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(X_Cd_Cupom_Fiscal) Then
                    frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Fiscal."
                    System.Windows.Forms.Application.DoEvents()

                    If .State = 1 Then .Close()

                    X_Sql = "SELECT NR_SERIE, NR_CUPOM_FISCAL FROM DBO.TBL_PDV WHERE CD_PDV = " & X_Cd_Cupom_Fiscal
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNF, X_Sql)
                    X_Sql = String.Empty

                    If .RecordCount > 0 Then
                        If IsNumeric(.Fields("NR_CUPOM_FISCAL").Value) Then
                            X_Cd_Cupom_Fiscal = "Lançamento em Cupom Fiscal Nr.: " & .Fields("NR_CUPOM_FISCAL").Value & _
                                                " Impressora: " & .Fields("NR_SERIE").Value
                        End If
                    End If
                End If


                '►►►► Busca Pedido
                frm_Principal.st_Status.Text = "Aguarde... Buscando Pedido."
                System.Windows.Forms.Application.DoEvents()
                ' The order lookup runs every time, whatever the earlier lookups found. Only the
                ' first matching CD_PEDIDO is used.
                If .State = 1 Then .Close()

                X_Sql = "SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNF, X_Sql)
                X_Sql = String.Empty

                If .RecordCount > 0 Then
                    If IsNumeric(.Fields("CD_PEDIDO").Value) Then X_Cd_Pedido = "Lançamento em Pedidos Nr.: " & .Fields("CD_PEDIDO").Value
                End If
            End With

            ' The last query inside the With block may leave the recordset open, so it is closed
            ' here before the reference is released.
            If TbNF.State = 1 Then TbNF.Close()
            TbNF = Nothing

            'Busca o Evento
            Dim X_Evento As String = ""
            ' Only a non-blank event code gets the "Evento Nr.:" prefix, so the section is left
            ' out when nothing was found.
            X_Evento = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", _
                                           "CD_EVENTO", "TBL_ENTIDADES_EVENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
            If Trim(X_Evento) <> "" Then
                X_Evento = "Evento Nr.: " & X_Evento
            End If

            Dim X_Mensagem As String = ""

            ' The header is added only when at least one section has content. That makes a
            ' non-blank X_Mensagem mean something was found.
            If Trim(X_Cd_Nota_Faturamento) <> "" Or _
               Trim(X_Cd_Solicitacao_Compras) <> "" Or _
               Trim(X_Cd_Nota_Emitida) <> "" Or _
               Trim(X_Cd_Cupom_Fiscal) <> "" Or _
               Trim(X_Cd_Pedido) <> "" Or _
               Trim(X_Evento) <> "" Then
                X_Mensagem = "Detalhes do Rastreamento." & vbNewLine & vbNewLine
            End If

            If Trim(X_Mensagem) <> "" Then
                ' Sections are listed in a fixed order: billing notes, other notes, transfer
                ' request, receipt, order, event. The request is stored as a raw code, so its
                ' label is added here.
                If Trim(X_Cd_Nota_Faturamento) <> "" Then X_Mensagem &= vbNewLine & X_Cd_Nota_Faturamento
                If Trim(X_Cd_Nota_Emitida) <> "" Then X_Mensagem &= vbNewLine & X_Cd_Nota_Emitida
                If Trim(X_Cd_Solicitacao_Compras) <> "" Then X_Mensagem &= vbNewLine & "Lançamento em Solicitação de Transferência Nr.: " & X_Cd_Solicitacao_Compras
                If Trim(X_Cd_Cupom_Fiscal) <> "" Then X_Mensagem &= vbNewLine & X_Cd_Cupom_Fiscal
                If Trim(X_Cd_Pedido) <> "" Then X_Mensagem &= vbNewLine & X_Cd_Pedido
                If Trim(X_Evento) <> "" Then X_Mensagem &= vbNewLine & X_Evento

                Call MsgBox(X_Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                ' When every lookup is empty, a warning box is shown instead of the report.
                Call MsgBox("NENHUM REGISTRO LOCALIZADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Imprimir_Romaneio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Imprimir_Romaneio.Click
        ' Both print buttons call the same Relatorio routine and differ only in the number they
        ' pass.
        Call Relatorio(5)
    End Sub

    Private Sub btn_Abrir_Ordem_Servico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Abrir_Ordem_Servico.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' The service order code is read from the current row of TbOrcamentos, not from a
            ' control. A null or non-numeric value does nothing.
            If IsNumeric(TbOrcamentos.Fields("CD_ORDEM_SERVICO").Value) Then
                ' These shared values are set before the service order form is opened: the caller
                ' marker, this form's name and the order code to show.
                Variaveis.frm_Nome = "CHAMOU_CADASTRO"
                Variaveis.frm_Chamou = Me.Name
                Variaveis.Codigo_Pesquisado = TbOrcamentos.Fields("CD_ORDEM_SERVICO").Value

                frm_Principal.st_Status.Text = "Aguarde... Verificando Tela de Ordem Serviço Padrão."
                System.Windows.Forms.Application.DoEvents()

                'Verifica Tela Padrão para Atendimento
                Dim X_Tela As String
                ' The screen setting is read per company and branch from the current
                ' Variaveis.Codigo_Empresa and Variaveis.Codigo_Filial.
                X_Tela = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", _
                                            "NR_TELA_ORDEM_SERVICO_ABRIR", "TBL_CONFIGURACOES_ORDEM_SERVICO", _
                                            "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)

                If IsNumeric(X_Tela) Then
                    ' The text setting is compared with the numeric cases. A setting of 0, or no
                    ' numeric setting at all, opens frm_Ordem_Servico through CentraMDIFilho
                    ' inside frm_Principal.
                    Select Case X_Tela
                        Case 0
                            ' A live instance is disposed first. Referring to the default form
                            ' instance after Dispose then creates a fresh one, so the window opens
                            ' new instead of reusing an old one.
                            If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                            CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                        Case 1
                    End Select
                Else
                    If Not frm_Ordem_Servico.IsDisposed Then frm_Ordem_Servico.Dispose()
                    CentraMDIFilho(frm_Principal, frm_Ordem_Servico, 1)
                End If
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Obra_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.GotFocus
        ' Unlike the other fields in this file, txt_Obra passes 1, not 0, as the last argument to
        ' ComFocus.
        Call ComFocus(txt_Obra, "Código do Obra.", 1)
    End Sub

    Private Sub txt_Obra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.LostFocus
        Call SemFocus(txt_Obra, 1)
    End Sub

    Private Sub txt_Obra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Obra.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class
