' Loads one record from the DBO.SEL_ORCAMENTOS view, picked by the code in Codigo_Pesquisado, and
' copies its columns into the form's text boxes and labels. Codigo_Pesquisado must be set to a
' nonzero code and TbCabecalho must be available before Localizar runs. Codigo_Pesquisado is reset
' to zero once the query has been attempted. After the header is shown, the method refreshes
' totals, then the item grid, then the button state, in that order, so those steps see the codes
' already placed in the controls.
Imports ADODB
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports Mivorio.Empresarial.Enums
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Enums.eOrcamento_Status_Situacao
Imports Mivorio.Empresarial.Entities.Parametro
Imports System.ComponentModel.DataAnnotations
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Design.ViewModels
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets its result in three stages: it opens TbCabecalho with a single-row query, retrying
    ''' while Get_DeadLock allows it. It then fills the code and value fields, followed by the
    ''' description labels. Last, it hands off to Carrega_Totais_NF, Carrega_Grid_Itens and
    ''' Controla_Botoes. Any exception from these stages goes to Trata_Erros.
    ''' </summary>
    Private Sub Localizar()
        Try
            ' A code of zero means nothing was requested, so the method returns before touching
            ' the status bar or the loading indicator.
            If Codigo_Pesquisado = 0 Then Exit Sub
            ' TbCabecalho is checked only after Type_Cast(Me) runs. If it is still Nothing, the
            ' method exits silently without showing any status message.
            Type_Cast(Me)
            If TbCabecalho Is Nothing Then Exit Sub
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status text repaint before the blocking query starts.
            Application.DoEvents()
            Loading_Inicia()
            With TbCabecalho
                Dim Sql As String = ""

                ' In ADO a State of 1 means the recordset is open, and an open recordset cannot be
                ' opened again with new SQL, so it is closed first.
                If .State = 1 Then .Close()
                Loading.LoadingCircleControl.Active = True
                ' The view returns each code together with its description, so all the labels are
                ' filled from this one row with no extra lookups. The code is appended as a
                ' literal; for example, Codigo_Pesquisado = 125 ends the command with "WHERE
                ' (CD_ORCAMENTO = 125)".
                Sql = "SELECT CD_ORCAMENTO, " + _
                             "CD_TABELA_PRECO, " + _
                             "DS_TABELA_PRECO, " + _
                             "DS_DESCONTO_CASCATA, " + _
                             "CD_EMPRESA, " + _
                             "CD_FILIAL, " + _
                             "CD_ORIGEM_DADOS, " + _
                             "CD_ENTIDADE_AUTORIZADA, " + _
                             "CD_USUARIO, " + _
                             "CD_USUARIOAT, " + _
                             "CD_ORDEM_SERVICO, " + _
                             "CD_TIPO_ORCAMENTO, " + _
                             "DS_TIPO_ORCAMENTO, " + _
                             "DS_ATENCAO, " + _
                             "DT_VENCIMENTO, " + _
                             "DS_FANTASIA_ENTIDADE, " + _
                             "PR_INDICE_VENDA, " + _
                             "NR_TIPO_AUTORIZACAO_CREDITO, " + _
                             "NR_REGISTRO_BLOQUEADO_EDICAO, " + _
                             "CD_USUARIO_EDITANDO_REGISTRO, " + _
                             "NR_DIAS_VALIDADE_ORCAMENTO, " + _
                             "CD_VENDEDOR, " + _
                             "CD_CARTEIRA, " + _
                             "CD_FORMA_PAGAMENTO, " + _
                             "CD_STATUS, " + _
                             "CD_ENTIDADE, " + _
                             "CD_FRETE, " + _
                             "DS_OBS, " + _
                             "DS_IMPOSTOS, " + _
                             "DS_VALIDADE, " + _
                             "DT_ENTREGA, " + _
                             "DT_EMISSAO, " + _
                             "DT_CADASTRO, " + _
                             "DT_ATUALIZACAO, " + _
                             "DT_CADASTRO, " + _
                             "DT_ATUALIZACAO, " + _
                             "VL_FRETE, " + _
                             "VL_OUTRAS, " + _
                             "VL_DESCONTO, " + _
                             "PR_DESCONTO, " + _
                             "CD_TRANSPORTADOR, " + _
                             "CD_STATUS_SITUACAO, " + _
                             "CD_VENDEDOR_INDICADOR, " + _
                             "CD_OBRA, " + _
                             "NR_CUPOM_FISCAL, " + _
                             "X_IMPRIMIU_DAV, " + _
                             "DS_LOGIN, " + _
                             "DS_LOGINAT, " + _
                             "DS_USUARIO_AUTORIZOU, " + _
                             "DS_VENDEDOR, " + _
                             "DS_CARTEIRA, " + _
                             "DS_FORMA_PAGAMENTO, " + _
                             "DS_STATUS, " + _
                             "DS_ENTIDADE, " + _
                             "NR_DDD_ENTIDADE, " + _
                             "NR_TELEFONE_ENTIDADE, " + _
                             "NR_CPFCNPJ_ENTIDADE, " + _
                             "NR_IE_ENTIDADE, " + _
                             "DS_CIDADE_ENTIDADE, " + _
                             "DS_UF_ENTIDADE, " + _
                             "DS_FRETE, " + _
                             "DS_TRANSPORTADOR, " + _
                             "DS_STATUS_SITUACAO, " + _
                             "DS_VENDEDOR_INDICADOR, " + _
                             "DS_OBRA, " + _
                             "X_GERAR_NF_TRANSFERENCIA_AUTOMATICA, " + _
                             "NR_QUANTIDADE, " + _
                             "NR_PESO_LIQUIDO, " + _
                             "NR_PESO_BRUTO " + _
                      "FROM DBO.SEL_ORCAMENTOS " + _
                      "WHERE (CD_ORCAMENTO = " & Codigo_Pesquisado & ")"
                ' This retry loop leaves on the first successful open. On an exception,
                ' Get_DeadLock receives the method name, the form name, the message and the SQL
                ' text. A False result ends the loop, while any other result runs Abrir_RecordSet
                ' again with the same command.
                Do
                    Try
                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, TbCabecalho, Sql)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, ex.Message & vbNewLine & "Comando: " & Sql) = False Then Exit Do
                    End Try
                Loop
                ' The code is cleared whether or not a row came back, so calling Localizar again
                ' without a new code returns at the first check.
                Codigo_Pesquisado = 0
                Sql = String.Empty
                ' When no row matches, the loading indicator is closed and the status is reset.
                ' The form's controls keep whatever they showed before.
                If .RecordCount <= 0 Then
                    Loading_Fim()
                    frm_Principal.st_Status.Text = "Pronto."
                    Exit Sub
                End If
                ' IsNumeric returns False for DBNull, so a null column leaves the control's
                ' previous text in place instead of failing on the conversion to String.
                If IsNumeric(TbCabecalho.Fields("CD_ORCAMENTO").Value) Then txt_Codigo.Text = TbCabecalho.Fields("CD_ORCAMENTO").Value
                If IsNumeric(TbCabecalho.Fields("CD_ORCAMENTO").Value) Then lbl_Cod.Text = TbCabecalho.Fields("CD_ORCAMENTO").Value
                If IsNumeric(TbCabecalho.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = TbCabecalho.Fields("CD_VENDEDOR").Value
                If IsNumeric(TbCabecalho.Fields("CD_CARTEIRA").Value) Then txt_Carteira.Text = TbCabecalho.Fields("CD_CARTEIRA").Value
                If IsNumeric(TbCabecalho.Fields("CD_FORMA_PAGAMENTO").Value) Then txt_FrPagto.Text = TbCabecalho.Fields("CD_FORMA_PAGAMENTO").Value
                If IsNumeric(TbCabecalho.Fields("CD_STATUS").Value) Then ed_Status.Text = TbCabecalho.Fields("CD_STATUS").Value
                If IsNumeric(TbCabecalho.Fields("CD_ENTIDADE").Value) Then txt_Cliente.Text = TbCabecalho.Fields("CD_ENTIDADE").Value
                If IsNumeric(TbCabecalho.Fields("CD_FRETE").Value) Then txt_Frete.Text = TbCabecalho.Fields("CD_FRETE").Value
                ' Text columns are guarded only against DBNull, so an empty string from the
                ' database still overwrites the control.
                If Not IsDBNull(TbCabecalho.Fields("DS_OBS").Value) Then txt_OBS.Text = TbCabecalho.Fields("DS_OBS").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_IMPOSTOS").Value) Then txt_Impostos.Text = TbCabecalho.Fields("DS_IMPOSTOS").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_VALIDADE").Value) Then txt_Validade.Text = TbCabecalho.Fields("DS_VALIDADE").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_ATENCAO").Value) Then txt_Atencao.Text = TbCabecalho.Fields("DS_ATENCAO").Value
                ' IsDate rejects DBNull. A valid date is converted to text using the current
                ' culture's date format when it is assigned to Text.
                If IsDate(TbCabecalho.Fields("DT_ENTREGA").Value) Then txt_DtEntrega.Text = TbCabecalho.Fields("DT_ENTREGA").Value
                If IsDate(TbCabecalho.Fields("DT_EMISSAO").Value) Then txt_DtEmissao.Text = TbCabecalho.Fields("DT_EMISSAO").Value
                If IsDate(TbCabecalho.Fields("DT_VENCIMENTO").Value) Then txt_DtVencimento.Text = TbCabecalho.Fields("DT_VENCIMENTO").Value
                If IsDate(TbCabecalho.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = TbCabecalho.Fields("DT_CADASTRO").Value
                If IsDate(TbCabecalho.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = TbCabecalho.Fields("DT_ATUALIZACAO").Value
                If IsDate(TbCabecalho.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = TbCabecalho.Fields("DT_CADASTRO").Value
                If IsDate(TbCabecalho.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = TbCabecalho.Fields("DT_ATUALIZACAO").Value
                If IsNumeric(TbCabecalho.Fields("VL_FRETE").Value) Then txt_VlFrete.Text = TbCabecalho.Fields("VL_FRETE").Value
                If IsNumeric(TbCabecalho.Fields("VL_OUTRAS").Value) Then txt_VlOutras.Text = TbCabecalho.Fields("VL_OUTRAS").Value
                If IsNumeric(TbCabecalho.Fields("VL_DESCONTO").Value) Then txt_VlDesconto.Text = TbCabecalho.Fields("VL_DESCONTO").Value
                If IsNumeric(TbCabecalho.Fields("PR_DESCONTO").Value) Then txt_PrDesconto.Text = TbCabecalho.Fields("PR_DESCONTO").Value
                If IsNumeric(TbCabecalho.Fields("CD_TRANSPORTADOR").Value) Then txt_Transportador.Text = TbCabecalho.Fields("CD_TRANSPORTADOR").Value
                If IsNumeric(TbCabecalho.Fields("CD_STATUS_SITUACAO").Value) Then txt_Status_Situacao.Text = TbCabecalho.Fields("CD_STATUS_SITUACAO").Value
                If IsNumeric(TbCabecalho.Fields("CD_VENDEDOR_INDICADOR").Value) Then txt_Vendedor_Indicador_Venda.Text = TbCabecalho.Fields("CD_VENDEDOR_INDICADOR").Value
                If IsNumeric(TbCabecalho.Fields("CD_OBRA").Value) Then txt_Obra.Text = TbCabecalho.Fields("CD_OBRA").Value
                ' The sales index goes into a form-level variable rather than a control, so other
                ' methods of the form can read it after the load.
                If IsNumeric(TbCabecalho.Fields("PR_INDICE_VENDA").Value) Then Pr_Indice_Forma_Pagamento = TbCabecalho.Fields("PR_INDICE_VENDA").Value
                If IsNumeric(TbCabecalho.Fields("CD_TIPO_ORCAMENTO").Value) Then txt_Tipo_Orcamento.Text = TbCabecalho.Fields("CD_TIPO_ORCAMENTO").Value
                If IsNumeric(TbCabecalho.Fields("CD_ENTIDADE_AUTORIZADA").Value) Then lbl_Pessoa_Compradora.Text = TbCabecalho.Fields("CD_ENTIDADE_AUTORIZADA").Value
                ' CD_ORIGEM_DADOS is passed to Set_Informacoes_Extras as it stands, with no null
                ' check.
                Call Set_Informacoes_Extras(Me, TbCabecalho.Fields("CD_ORIGEM_DADOS").Value, New Opcoes_Informacoes_Extras(True))
                ' A numeric coupon number takes priority over the printed flag. For example,
                ' NR_CUPOM_FISCAL = 4512 together with X_IMPRIMIU_DAV = True shows the invoiced
                ' text. If there is no coupon and the flag is False, the label is left unchanged.
                If IsNumeric(TbCabecalho.Fields("NR_CUPOM_FISCAL").Value) Then
                    lbl_Dav_Impresso_PDV.Text = "DAV FATURADO EM PAF-ECF"
                ElseIf TbCabecalho.Fields("X_IMPRIMIU_DAV").Value = True Then
                    lbl_Dav_Impresso_PDV.Text = "DAV IMPRESSO EM PAF-ECF"
                End If
                ' The order-service button is enabled only when the record carries a numeric
                ' order-service code, and it is explicitly disabled otherwise, so a value left
                ' over from a previous record does not persist.
                If IsNumeric(TbCabecalho.Fields("CD_ORDEM_SERVICO").Value) Then
                    btn_Abrir_Ordem_Servico.Enabled = True
                Else
                    btn_Abrir_Ordem_Servico.Enabled = False
                End If
                ' Only authorization type 1 sets a message. Any other value, or null, leaves the
                ' label as it was.
                If IsNumeric(TbCabecalho.Fields("NR_TIPO_AUTORIZACAO_CREDITO").Value) Then
                    If TbCabecalho.Fields("NR_TIPO_AUTORIZACAO_CREDITO").Value = 1 Then
                        lbl_Tipo_Autorizacao.Text = "AUTORIZADO - CLIENTE COM LIMITE DE CRÉDITO DISPONÍVEL"
                    End If
                End If
                If Not IsDBNull(TbCabecalho.Fields("DS_DESCONTO_CASCATA").Value) Then
                    lbl_PrDesconto_Cascata.Text = TbCabecalho.Fields("DS_DESCONTO_CASCATA").Value
                End If
                ' The price table code fills the text box, and its description fills the header
                ' label below.
                If Not IsDBNull(TbCabecalho.Fields("CD_TABELA_PRECO").Value) Then
                    txt_Tabela_Preco.Text = TbCabecalho.Fields("CD_TABELA_PRECO").Value
                End If
                If Not IsDBNull(TbCabecalho.Fields("CD_TABELA_PRECO").Value) Then
                    lbl_Tabela_Preco_Cabecalho.Text = TbCabecalho.Fields("DS_TABELA_PRECO").Value
                End If
                If IsNumeric(TbCabecalho.Fields("NR_QUANTIDADE").Value) Then txt_NrVolumes.Text = TbCabecalho.Fields("NR_QUANTIDADE").Value
                If IsNumeric(TbCabecalho.Fields("NR_PESO_LIQUIDO").Value) Then txt_NrPeso_Liquido.Text = TbCabecalho.Fields("NR_PESO_LIQUIDO").Value
                If IsNumeric(TbCabecalho.Fields("NR_PESO_BRUTO").Value) Then txt_NrPeso_Bruto.Text = TbCabecalho.Fields("NR_PESO_BRUTO").Value
                ' The second status stage marks the move from codes to the related descriptions.
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()
                If Not IsDBNull(TbCabecalho.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = TbCabecalho.Fields("DS_LOGIN").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = TbCabecalho.Fields("DS_LOGINAT").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_VENDEDOR").Value) Then lbl_Vendedor.Text = TbCabecalho.Fields("DS_VENDEDOR").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_CARTEIRA").Value) Then lbl_Carteira.Text = TbCabecalho.Fields("DS_CARTEIRA").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_FORMA_PAGAMENTO").Value) Then lbl_FrPagto.Text = TbCabecalho.Fields("DS_FORMA_PAGAMENTO").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_STATUS").Value) Then lbl_Status.Text = TbCabecalho.Fields("DS_STATUS").Value
                ' The entity name goes into two labels. Only lbl_Cliente is then extended with
                ' phone and document data.
                If Not IsDBNull(TbCabecalho.Fields("DS_ENTIDADE").Value) Then lbl_Cliente.Text = TbCabecalho.Fields("DS_ENTIDADE").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_ENTIDADE").Value) Then lbl_Cliente_Nome.Text = TbCabecalho.Fields("DS_ENTIDADE").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_FANTASIA_ENTIDADE").Value) Then lbl_Cliente_Fantasia.Text = TbCabecalho.Fields("DS_FANTASIA_ENTIDADE").Value
                ' The contact data is built up in pieces. With name "CLIENTE X", DDD 11 and phone
                ' 5555-0000, the label reads "CLIENTE X (11) 5555-0000" before the document data
                ' is added.
                If Not IsDBNull(TbCabecalho.Fields("NR_DDD_ENTIDADE").Value) Then lbl_Cliente.Text = lbl_Cliente.Text + " (" & TbCabecalho.Fields("NR_DDD_ENTIDADE").Value & ")"
                If Not IsDBNull(TbCabecalho.Fields("NR_TELEFONE_ENTIDADE").Value) Then lbl_Cliente.Text = lbl_Cliente.Text + " " & TbCabecalho.Fields("NR_TELEFONE_ENTIDADE").Value
                ' This part is appended with no DBNull checks. A null column converts to an empty
                ' string under &, leaving only the captions and separators.
                lbl_Cliente.Text = lbl_Cliente.Text + "  CNPJ: " & TbCabecalho.Fields("NR_CPFCNPJ_ENTIDADE").Value & "  INSC. ESTADUAL: " & TbCabecalho.Fields("NR_IE_ENTIDADE").Value & "  -  " & TbCabecalho.Fields("DS_CIDADE_ENTIDADE").Value & "/" & TbCabecalho.Fields("DS_UF_ENTIDADE").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_FRETE").Value) Then lbl_Frete.Text = TbCabecalho.Fields("DS_FRETE").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_TRANSPORTADOR").Value) Then lbl_Transportador.Text = TbCabecalho.Fields("DS_TRANSPORTADOR").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_STATUS_SITUACAO").Value) Then lbl_Status_Situacao.Text = TbCabecalho.Fields("DS_STATUS_SITUACAO").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_VENDEDOR_INDICADOR").Value) Then lbl_Vendedor_Indicador_Venda.Text = TbCabecalho.Fields("DS_VENDEDOR_INDICADOR").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_OBRA").Value) Then lbl_Obra.Text = TbCabecalho.Fields("DS_OBRA").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_USUARIO_AUTORIZOU").Value) Then lbl_UsuarioAutorizou_Credito.Text = TbCabecalho.Fields("DS_USUARIO_AUTORIZOU").Value
                If Not IsDBNull(TbCabecalho.Fields("DS_TIPO_ORCAMENTO").Value) Then lbl_Tipo_Orcamento.Text = TbCabecalho.Fields("DS_TIPO_ORCAMENTO").Value
                ' Turns off the circle animation that was switched on before the query.
                Loading.LoadingCircleControl.Active = False
            End With
            ' Records the text of the focused control after the fill, so txt_DescCampo holds the
            ' newly loaded value rather than the one shown before.
            If Not Me.ActiveControl Is Nothing Then
                txt_DescCampo = Me.ActiveControl.Text
            End If
            ' The totals and the item grid are loaded only after the header controls are filled,
            ' and only after that is Controla_Botoes called with mode 4.
            Call Carrega_Totais_NF()
            Call Carrega_Grid_Itens()
            Call Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Every exception raised in the method, including one thrown after the retry loop,
            ' ends here with the method name attached to the message.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
