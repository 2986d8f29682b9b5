' Prepares the invoice form for a new record and fills it with the selected customer's default
' commercial data. Novo may offer to save pending work, may close the shared TbNotaFaturamento
' recordset, and then resets the fields and the button state. Get_Dados_Padrao_Cliente first reads
' the customer row and looks up the carrier and referring-seller names, running the freight and
' currency validation handlers along the way. It then lets the entity configuration dataset
' override those values, and passes payment form and carteira through authorization helpers. Both
' methods report progress on the main form's status bar and send exceptions to Trata_Erros tagged
' with the method name.
Imports ADODB
Imports System.ComponentModel
Imports System.Runtime.Remoting
Imports Mivorio.Empresaria.DBO.Utilidades
Imports Mivorio.Empresaria.DBO.Estoque

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando selects the path. With 0, nothing happens while btn_Novo is disabled, and when
    ''' btn_Editar is disabled the user is asked whether to save through Gravar(0) before clearing.
    ''' With 2, the open TbNotaFaturamento recordset is closed first. Any other value goes straight
    ''' to the reset.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            ' DoEvents lets the status text repaint before the work below holds the UI thread.
            Application.DoEvents()

            If Comando = 0 Then

                If Not btn_Novo.Enabled Then
                    Exit Sub
                End If

                If Not btn_Editar.Enabled Then

                    If MsgBox("Salvar Registro?",
                        MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                        My.Application.Info.Title
                    ) = MsgBoxResult.Yes Then

                        ' Gravar runs before the reset below, so answering Yes stores the values
                        ' still on screen; answering No drops them.
                        Gravar(0)

                    End If

                End If

            End If


            If Comando = 2 Then
                ' In ADODB, State 1 is adStateOpen. Closing only when the recordset is open avoids
                ' the error raised by closing one that is already closed.
                If TbNotaFaturamento.State = 1 Then
                    TbNotaFaturamento.Close()
                End If
            End If

            ' The reset steps come after any save or close above, so nothing is cleared before
            ' Gravar has read it.
            Call Procedures.Type_Cast(Me)

            Call Formata_Campos()

            Call Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The method name is appended to the message so the error report shows which routine
            ' failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns at once unless txt_Cliente holds a number, so a blank or half-typed code runs no
    ''' query. Values are applied in layers: first the customer row from SEL_CLIENTES, then numeric
    ''' values from the entity configuration, and finally the payment form and carteira descriptions
    ''' go through the authorization helpers.
    ''' </summary>
    Private Sub Get_Dados_Padrao_Cliente()

        Try

            If Not IsNumeric(txt_Cliente.Text) Then
                Exit Sub
            End If

            ' Cleared before the lookup so a previous customer's convenio does not stay when the
            ' new one has none or the user declines it.
            lbl_Convenio.Text = ""

            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            Application.DoEvents()

            Dim TbClientes As New Recordset
            Dim Sql As String
            Dim DsDados As DataSet

            With TbClientes

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount report the real row count, which the
                ' checks below rely on.
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT CD_CONVENIO, CD_VENDEDOR_INDICADOR," &
                        " CD_FRETE, CD_CARTEIRA, DS_CARTEIRA, DS_OBS_NF," &
                        " CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO," &
                        " CD_TABELA_PRECO, DS_OBS, CD_TRANSPORTADOR," &
                        " CD_TRANSPORTADOR_REDESPACHO, PR_DESCONTO_FINANCEIRO," &
                        " X_DESCONTA_RETENCAO_TOTAL_NF, PR_DESCONTO_FINANCEIRO," &
                        " CD_MOEDA FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE  = " & txt_Cliente.Text

                Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbClientes, Sql)

                Sql = String.Empty

                ' With no matching customer row, none of the fields below change. The delivery
                ' address and configuration steps after the With block still run.
                If .RecordCount > 0 Then

                    If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then
                        txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                    End If

                    ' Read without a null check. A DBNull converts to an empty string, so a
                    ' customer without a discount clears the field.
                    txt_PrDesconto_Financeiro.Text = TbClientes.Fields("PR_DESCONTO_FINANCEIRO").Value.ToString

                    If Not IsDBNull(.Fields("DS_OBS_NF").Value) Then
                        txt_OBS.Text = .Fields("DS_OBS_NF").Value
                    End If

                    ' The convenio is applied only when the user confirms, and it is kept in the
                    ' label, not in a text box.
                    If IsNumeric(.Fields("CD_CONVENIO").Value) Then

                        If MsgBox("CLIENTE ATUAL POSSUI CONVÊNIO!" & vbNewLine & "DESEJA UTILIZÁ-LO?",
                            MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                            My.Application.Info.Title
                        ) = MsgBoxResult.Yes Then

                            lbl_Convenio.Text = .Fields("CD_CONVENIO").Value

                        End If

                    End If


                    ' Carteira, payment form and both carriers follow one pattern. A numeric code
                    ' fills the box and Provider_Erro is called with an empty message. A null or
                    ' non-numeric code blanks the box.
                    If IsNumeric(.Fields("CD_CARTEIRA").Value) Then

                        txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")

                    Else
                        txt_Carteira.Text = ""
                    End If

                    If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then
                        txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                    Else
                        txt_FrPagto.Text = ""
                    End If

                    If IsNumeric(.Fields("CD_TRANSPORTADOR").Value) Then
                        txt_Transportador.Text = .Fields("CD_TRANSPORTADOR").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador, "")
                    Else
                        txt_Transportador.Text = ""
                    End If

                    If IsNumeric(.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) Then
                        txt_Transportador_Redespacho.Text = .Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "")
                    Else
                        txt_Transportador_Redespacho.Text = ""
                    End If

                    ' The query accepts only entities flagged X_TRANSPORTADOR = 1. If the code
                    ' matches no carrier, RecordCount is 0 and the label keeps whatever it showed
                    ' before.
                    If IsNumeric(txt_Transportador_Redespacho.Text) Then

                        Dim tbTransportador As New Recordset

                        With tbTransportador

                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient

                            Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & TbClientes.Fields("CD_TRANSPORTADOR_REDESPACHO").Value & ") AND (X_TRANSPORTADOR = 1)"

                            Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, tbTransportador, Sql)

                            Sql = String.Empty

                            If .RecordCount > 0 Then

                                If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then
                                    lbl_Transportador_Redespacho.Text = .Fields("DS_ENTIDADE").Value
                                Else
                                    lbl_Transportador_Redespacho.Text = ""
                                End If

                            End If

                            .Close()
                            tbTransportador = Nothing

                        End With

                    Else
                        lbl_Transportador_Redespacho.Text = ""
                    End If

                    ' The handler is called directly with a fresh CancelEventArgs so the same
                    ' logic runs as when the user leaves the field. Its Cancel result is not
                    ' checked.
                    If Not IsDBNull(TbClientes.Fields("CD_MOEDA").Value) Then
                        If IsNumeric(TbClientes.Fields("CD_MOEDA").Value) Then
                            txt_Moeda.Text = TbClientes.Fields("CD_MOEDA").Value
                            Dim MoedaArgs As New CancelEventArgs
                            txt_Moeda_Validating(Me, MoedaArgs)
                        End If
                    End If

                    If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then
                        lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                    Else
                        lbl_Carteira.Text = ""
                    End If

                    If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) Then
                        lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                    Else
                        lbl_FrPagto.Text = ""
                    End If

                    ' When the customer has no numeric freight code, freight falls back to 1
                    ' before the freight validation handler runs.
                    If IsNumeric(TbClientes.Fields("CD_FRETE").Value) Then
                        txt_Frete.Text = TbClientes.Fields("CD_FRETE").Value
                    Else
                        txt_Frete.Text = 1
                    End If

                    txt_DescCampo = String.Empty

                    frm_Principal.st_Status.Text = "Definindo Tipo de Frete."

                    Dim EventArgs As New CancelEventArgs

                    txt_Frete_Validating(Me, EventArgs)

                    ' Mirrors the redespacho lookup above, but keyed on CD_TRANSPORTADOR.
                    If IsNumeric(txt_Transportador.Text) Then

                        Dim tbTransportador As New Recordset

                        With tbTransportador

                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient

                            Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & TbClientes.Fields("CD_TRANSPORTADOR").Value & ") AND (X_TRANSPORTADOR = 1)"

                            Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, tbTransportador, Sql)

                            Sql = String.Empty

                            If .RecordCount > 0 Then

                                If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then
                                    lbl_Transportador.Text = .Fields("DS_ENTIDADE").Value
                                Else
                                    lbl_Transportador.Text = ""
                                End If

                            End If

                            .Close()
                            tbTransportador = Nothing

                        End With

                    Else
                        lbl_Transportador.Text = ""
                    End If

                    ' The seller name is looked up without the carrier flag. The label is emptied
                    ' when no row is found or the name is null.
                    If IsNumeric(.Fields("CD_VENDEDOR_INDICADOR").Value) Then
                        txt_Vendedor_Indicador_Venda.Text = .Fields("CD_VENDEDOR_INDICADOR").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")

                        frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor Indicador."
                        Application.DoEvents()

                        Dim TbVendedorIndicador As New Recordset

                        With TbVendedorIndicador

                            .ActiveConnection = ConexaoBd.CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient

                            Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text & ")"

                            Call Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbVendedorIndicador, Sql)

                            Sql = String.Empty

                            If .RecordCount > 0 AndAlso Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then
                                lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value
                            Else
                                lbl_Vendedor_Indicador_Venda.Text = ""
                            End If
                            .Close()
                            TbVendedorIndicador = Nothing

                        End With

                    Else
                        lbl_Vendedor_Indicador_Venda.Text = ""
                    End If

                    ' The customer's general observation appears as an informational popup once
                    ' the fields are filled.
                    If Not IsDBNull(.Fields("DS_OBS").Value) Then
                        MsgBox(.Fields("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                    End If

                End If

                .Close()
                TbClientes = Nothing

            End With

            ' Runs after the customer recordset is closed, and also when no customer row was
            ' found.
            Call Get_Endereco_Entrega(txt_Cliente.Text, Me)

            DsDados = New DataSet
            'Verifica Configurações do Cliente.
            DsDados = Get_Configuracoes_Padrao_Entidade(txt_Cliente.Text)

            If DsDados.Tables.Count > 0 Then

                If DsDados.Tables(0).Rows.Count > 0 Then

                    If IsNumeric(DsDados.Tables(0).Rows(0)("CD_CARTEIRA").ToString) Then
                        txt_Carteira.Text = DsDados.Tables(0).Rows(0)("CD_CARTEIRA").ToString
                        lbl_Carteira.Text = DsDados.Tables(0).Rows(0)("DS_CARTEIRA").ToString
                    End If

                    If IsNumeric(DsDados.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString) Then
                        txt_FrPagto.Text = DsDados.Tables(0).Rows(0)("CD_FORMA_PAGAMENTO").ToString
                        lbl_FrPagto.Text = DsDados.Tables(0).Rows(0)("DS_FORMA_PAGAMENTO").ToString
                    End If

                    If IsNumeric(DsDados.Tables(0).Rows(0)("CD_FRETE").ToString) Then
                        txt_Frete.Text = DsDados.Tables(0).Rows(0)("CD_FRETE").ToString
                        lbl_Frete.Text = DsDados.Tables(0).Rows(0)("DS_FRETE").ToString
                    End If

                    If IsNumeric(DsDados.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString) Then
                        txt_Transportador.Text = DsDados.Tables(0).Rows(0)("CD_TRANSPORTADOR").ToString
                        lbl_Transportador.Text = DsDados.Tables(0).Rows(0)("DS_TRANSPORTADOR").ToString
                    End If

                    If IsNumeric(DsDados.Tables(0).Rows(0)("CD_MOEDA").ToString) Then
                        txt_Moeda.Text = DsDados.Tables(0).Rows(0)("CD_MOEDA").ToString
                        lbl_Moeda.Text = DsDados.Tables(0).Rows(0)("DS_MOEDA").ToString
                    End If

                End If

            End If

            DsDados = Nothing

            ' These run last so they see the final codes after both layers. Each helper receives
            ' the text box and its current description and returns the label text to show for this
            ' customer.
            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

            ' Formatting is applied again because every value above was written after the last
            ' formatting pass.
            Formata_Campos()

        Catch ex As Exception
            ' Same reporting as in Novo. An exception partway through leaves the fields filled up
            ' to that point.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub


End Class
