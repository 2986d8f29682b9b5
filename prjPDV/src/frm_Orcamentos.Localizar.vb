' Loads one quote, identified by the pending Codigo_Pesquisado value, from the SEL_ORCAMENTOS view
' into the form's text boxes and labels. Localizar reuses the shared TbOrcamentos recordset and
' closes it first if it is already open. It copies each column only when the value is numeric, a
' date or non-null, so a control whose column is empty keeps the text it already had. Separate
' queries find a linked service order and the salesperson's name, and then Carrega_Totais_NF and
' Controla_Botoes run on the loaded form. Status-bar messages with Application.DoEvents let the
' main window repaint between steps, and any exception goes to Trata_Erros.
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

#Region "Rotinas Genericas"

#Region "Procedimentos"

    ''' <summary>
    ''' A Codigo_Pesquisado of zero means no search is pending, so the routine returns without
    ''' touching the form.
    ''' </summary>
    Private Sub Localizar()
        Try
            If Codigo_Pesquisado = 0 Then Exit Sub
            ' Type_Cast(Me) is called before TbOrcamentos is checked, and a Nothing recordset ends
            ' the search silently.
            Type_Cast(Me)
            If TbOrcamentos Is Nothing Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status bar repaint before the blocking query starts.
            Application.DoEvents()
            Loading_Inicia()
            With TbOrcamentos
                Dim SQL As String = ""
                ' State 1 is ADO's adStateOpen; an open recordset has to be closed before Open can
                ' run again with new SQL.
                If .State = 1 Then Call .Close()
                Loading.LoadingCircleControl.Active = True
                ' The code is joined in as a bare number, so Codigo_Pesquisado = 125 gives "...
                ' WHERE (CD_ORCAMENTO = 125)".
                SQL = "SELECT * FROM DBO.SEL_ORCAMENTOS WHERE (CD_ORCAMENTO = " & Codigo_Pesquisado & ")"
                ' The arguments 2, 2 are ADO's dynamic cursor and pessimistic lock; with the
                ' connection argument left out, the recordset's own ActiveConnection is used.
                Call .Open(SQL, , 2, 2)
                ' The pending code is consumed as soon as the query is open, so a later call does
                ' nothing until a new code is set, even when no row was found.
                Codigo_Pesquisado = 0
                SQL = String.Empty
                ' With no matching row the loading indicator stops and the routine returns, so
                ' Carrega_Totais_NF and Controla_Botoes are skipped and the form's fields are left
                ' as they were.
                If .RecordCount <= 0 Then
                    Call Loading_Fim()
                    Exit Sub
                End If
                ' The same quote number fills both txt_Codigo and lbl_Cod; lbl_Cod is later used
                ' as the filter in the service-order lookup.
                If IsNumeric(.Fields("CD_ORCAMENTO").Value) Then txt_Codigo.Text = .Fields("CD_ORCAMENTO").Value
                If IsNumeric(.Fields("CD_ORCAMENTO").Value) Then lbl_Cod.Text = .Fields("CD_ORCAMENTO").Value
                If IsNumeric(.Fields("CD_FILIAL").Value) Then ed_Filial.Text = .Fields("CD_FILIAL").Value
                If IsNumeric(.Fields("CD_STATUS").Value) Then ed_Status.Text = .Fields("CD_STATUS").Value
                If IsNumeric(.Fields("CD_ENTIDADE").Value) Then txt_Cliente.Text = .Fields("CD_ENTIDADE").Value
                If IsNumeric(.Fields("CD_CARTEIRA").Value) Then txt_Carteira.Text = .Fields("CD_CARTEIRA").Value
                If IsNumeric(.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                If IsNumeric(.Fields("CD_FORMA_PAGAMENTO").Value) Then txt_FrPagto.Text = .Fields("CD_FORMA_PAGAMENTO").Value
                If IsNumeric(.Fields("CD_PRAZO_ENTREGA").Value) Then txt_PrEntrega.Text = .Fields("CD_PRAZO_ENTREGA").Value
                If IsNumeric(.Fields("CD_TRANSPORTADOR").Value) Then txt_Transportador.Text = .Fields("CD_TRANSPORTADOR").Value
                If IsNumeric(.Fields("CD_FRETE").Value) Then txt_Frete.Text = .Fields("CD_FRETE").Value
                If IsNumeric(.Fields("VL_FRETE").Value) Then txt_VlFrete_NF.Text = .Fields("VL_FRETE").Value
                If IsNumeric(.Fields("VL_DESCONTO").Value) Then txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                If IsNumeric(.Fields("PR_DESCONTO").Value) Then txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                If IsNumeric(.Fields("VL_OUTRAS").Value) Then txt_VlOutras.Text = .Fields("VL_OUTRAS").Value
                If IsNumeric(.Fields("CD_STATUS_SITUACAO").Value) Then txt_Status_Situacao.Text = .Fields("CD_STATUS_SITUACAO").Value
                If IsNumeric(.Fields("CD_VEICULO").Value) Then txt_Veiculo.Text = .Fields("CD_VEICULO").Value
                If IsNumeric(.Fields("CD_VENDEDOR_INDICADOR").Value) Then txt_Vendedor_Indicador_Venda.Text = .Fields("CD_VENDEDOR_INDICADOR").Value
                If IsNumeric(.Fields("CD_OBRA").Value) Then txt_Obra.Text = .Fields("CD_OBRA").Value
                If IsNumeric(.Fields("CD_CONTATO").Value) Then txt_Contato.Text = .Fields("CD_CONTATO").Value
                If IsNumeric(.Fields("CD_MOEDA").Value) Then txt_Moeda.Text = .Fields("CD_MOEDA").Value
                If IsNumeric(.Fields("CD_TIPO_ORCAMENTO").Value) Then txt_Tipo_Orcamento.Text = .Fields("CD_TIPO_ORCAMENTO").Value
                If IsNumeric(.Fields("CD_ENTIDADE_AUTORIZADA").Value) Then lbl_Pessoa_Compradora.Text = .Fields("CD_ENTIDADE_AUTORIZADA").Value
                ' Text columns use an IsDBNull test instead of IsNumeric, so an empty string is
                ' still copied over the previous text.
                If Not IsDBNull(.Fields("DS_IMPOSTOS").Value) Then txt_Impostos.Text = .Fields("DS_IMPOSTOS").Value
                If Not IsDBNull(.Fields("DS_VALIDADE").Value) Then txt_Validade.Text = .Fields("DS_VALIDADE").Value
                If Not IsDBNull(.Fields("DS_CABECALHO").Value) Then txt_Cabecalho.Text = .Fields("DS_CABECALHO").Value
                If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
                If Not IsDBNull(.Fields("DS_ATENCAO").Value) Then txt_Atencao.Text = .Fields("DS_ATENCAO").Value
                If Not IsDBNull(.Fields("DS_EMAIL").Value) Then txt_Email.Text = .Fields("DS_EMAIL").Value
                ' A date is copied only when IsDate accepts it, and the control receives the
                ' value's default string form.
                If IsDate(.Fields("DT_EMISSAO").Value) Then txt_DtEmissao.Text = .Fields("DT_EMISSAO").Value
                If IsDate(.Fields("DT_ENTREGA").Value) Then txt_DtEntrega.Text = .Fields("DT_ENTREGA").Value
                If IsDate(.Fields("DT_VENCIMENTO").Value) Then txt_DtVencimento.Text = .Fields("DT_VENCIMENTO").Value
                If IsDate(.Fields("DT_RETORNO").Value) Then txt_DtRetorno.Text = .Fields("DT_RETORNO").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                ' Set_Informacoes_Extras receives the raw CD_ORIGEM_DADOS value, which can be
                ' DBNull.
                Call Set_Informacoes_Extras(Me, .Fields("CD_ORIGEM_DADOS").Value, New Opcoes_Informacoes_Extras(True))
                If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then txt_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                If Not IsDBNull(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value
                If Not IsDBNull(.Fields("DS_DESCONTO_CASCATA").Value) Then lbl_PrDesconto_Cascata.Text = .Fields("DS_DESCONTO_CASCATA").Value
                If IsNumeric(.Fields("VL_COTACAO").Value) Then txt_VlCotacao.Text = .Fields("VL_COTACAO").Value
                If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrVolumes.Text = .Fields("NR_QUANTIDADE").Value
                If IsNumeric(.Fields("NR_PESO_LIQUIDO").Value) Then txt_NrPeso_Liquido.Text = .Fields("NR_PESO_LIQUIDO").Value
                If IsNumeric(.Fields("NR_PESO_BRUTO").Value) Then txt_NrPeso_Bruto.Text = .Fields("NR_PESO_BRUTO").Value
                ' The service-order label has two sources: a CD_ORDEM_SERVICO stored on the quote
                ' means the quote came from that order; otherwise TBL_ORDEM_SERVICO is searched
                ' for an order whose CD_ORCAMENTO points back to this quote.
                If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) Then
                    lbl_Ordem_Servico.Text = "Orçamento Gerado Através da Ordem de Serviço Nr.: " & .Fields("CD_ORDEM_SERVICO").Value
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Ordem de Serviço Vinculada."
                    Application.DoEvents()
                    ' The reverse lookup filters on lbl_Cod.Text, filled from CD_ORCAMENTO above;
                    ' a non-numeric result clears the label.
                    Dim Ordem_Servico_Vinculada As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ORDEM", "TBL_ORDEM_SERVICO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(Ordem_Servico_Vinculada) Then
                        lbl_Ordem_Servico.Text = "Ordem de Serviço Vinculada Nr.: " & Ordem_Servico_Vinculada
                    Else
                        lbl_Ordem_Servico.Text = ""
                    End If
                End If
                ' A fiscal coupon number takes precedence over the X_IMPRIMIU_DAV flag; when
                ' neither applies, lbl_Dav_Impresso_PDV keeps its previous text.
                If IsNumeric(.Fields("NR_CUPOM_FISCAL").Value) Then
                    lbl_Dav_Impresso_PDV.Text = "DAV FATURADO EM PAF-ECF"
                ElseIf .Fields("X_IMPRIMIU_DAV").Value = True Then
                    lbl_Dav_Impresso_PDV.Text = "DAV IMPRESSO EM PAF-ECF"
                End If
                ' Only an order number stored on the quote enables btn_Abrir_Ordem_Servico; an
                ' order found through the reverse lookup leaves the button disabled.
                If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) Then
                    btn_Abrir_Ordem_Servico.Enabled = True
                Else
                    btn_Abrir_Ordem_Servico.Enabled = False
                End If
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()
                ' The salesperson's name is read from TBL_ENTIDADES with a second, client-side
                ' recordset (CursorLocation 3) opened on CnBanco through Abrir_RecordSet and
                ' closed right after the name is taken.
                If IsNumeric(txt_Vendedor.Text) Then
                    Dim rs As New ADODB.Recordset
                    With rs
                        .ActiveConnection = CnBanco
                        .CursorLocation = 3
                        SQL = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor.Text & ")"
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, SQL)
                        SQL = String.Empty
                        ' Inside this inner With block, .Fields refers to rs and not to
                        ' TbOrcamentos.
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        Call .Close()
                        rs = Nothing
                    End With
                End If
                ' After the inner With ends, .Fields refers to TbOrcamentos again.
                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                ' A typed customer name is preferred, and DS_ENTIDADE is the fallback when none
                ' was typed.
                If Not IsDBNull(.Fields("DS_ENTIDADE_DIGITADA").Value) Then
                    txt_Cliente_Digitado.Text = .Fields("DS_ENTIDADE_DIGITADA").Value
                Else
                    If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then txt_Cliente_Digitado.Text = .Fields("DS_ENTIDADE").Value
                End If
                If Not IsDBNull(.Fields("DS_FILIAL").Value) Then lbl_Filial.Text = .Fields("DS_FILIAL").Value
                If Not IsDBNull(.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = .Fields("DS_CARTEIRA").Value
                If Not IsDBNull(.Fields("DS_FORMA_PAGAMENTO").Value) Then lbl_FrPagto.Text = .Fields("DS_FORMA_PAGAMENTO").Value
                If Not IsDBNull(.Fields("DS_TRANSPORTADOR").Value) Then lbl_Transportador.Text = .Fields("DS_TRANSPORTADOR").Value
                If Not IsDBNull(.Fields("DS_STATUS").Value) Then lbl_Status.Text = .Fields("DS_STATUS").Value
                If Not IsDBNull(.Fields("DS_PRAZO_ENTREGA").Value) Then lbl_PrEntrega.Text = .Fields("DS_PRAZO_ENTREGA").Value
                If Not IsDBNull(.Fields("DS_FRETE").Value) Then lbl_Frete.Text = .Fields("DS_FRETE").Value
                ' Name, CPF/CNPJ, state registration and city/UF are joined into one line, e.g.
                ' "Nome  CNPJ: 123  INSC. ESTADUAL: 456  -  Cidade/UF"; only DS_ENTIDADE is tested
                ' for DBNull before joining.
                If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then lbl_Cliente.Text = .Fields("DS_ENTIDADE").Value & "  CNPJ: " & .Fields("NR_CPFCNPJ_ENTIDADE").Value & "  INSC. ESTADUAL: " & .Fields("NR_IE_ENTIDADE").Value & "  -  " & .Fields("DS_CIDADE_ENTIDADE").Value & "/" & .Fields("DS_UF_ENTIDADE").Value
                If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then lbl_Cliente_Nome.Text = .Fields("DS_ENTIDADE").Value
                If Not IsDBNull(.Fields("DS_FANTASIA_ENTIDADE").Value) Then lbl_Cliente_Fantasia.Text = .Fields("DS_FANTASIA_ENTIDADE").Value
                If Not IsDBNull(.Fields("DS_STATUS_SITUACAO").Value) Then lbl_Status_Situacao.Text = .Fields("DS_STATUS_SITUACAO").Value
                If Not IsDBNull(.Fields("DS_VEICULO").Value) Then lbl_Veiculo.Text = .Fields("DS_VEICULO").Value
                If Not IsDBNull(.Fields("DS_VENDEDOR_INDICADOR").Value) Then lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_VENDEDOR_INDICADOR").Value
                If Not IsDBNull(.Fields("DS_USUARIO_AUTORIZOU").Value) Then lbl_UsuarioAutorizou_Credito.Text = .Fields("DS_USUARIO_AUTORIZOU").Value
                If Not IsDBNull(.Fields("DS_OBRA").Value) Then lbl_Obra.Text = .Fields("DS_OBRA").Value
                If Not IsDBNull(.Fields("DS_CONTATO").Value) Then lbl_Contato.Text = .Fields("DS_CONTATO").Value
                If Not IsDBNull(.Fields("DS_MOEDA").Value) Then lbl_Moeda.Text = .Fields("DS_MOEDA").Value
                If Not IsDBNull(.Fields("DS_TIPO_ORCAMENTO").Value) Then lbl_Tipo_Orcamento.Text = .Fields("DS_TIPO_ORCAMENTO").Value
                ' On this path the loading circle is switched off directly, because Loading_Fim is
                ' called only when no row is found.
                Loading.LoadingCircleControl.Active = False
            End With
            ' txt_DescCampo takes the text of whichever control is active once every field has
            ' been filled.
            If Not Me.ActiveControl Is Nothing Then txt_DescCampo = Me.ActiveControl.Text
            ' Totals and button states are refreshed only when a record was found and every column
            ' has been copied.
            Call Carrega_Totais_NF()
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The method name is appended to the message so Trata_Erros reports where the failure
            ' happened, including failures in the secondary lookups.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

#End Region

End Class
