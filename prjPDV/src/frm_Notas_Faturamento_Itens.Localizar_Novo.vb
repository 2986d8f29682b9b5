' Loads, resets and checks the state of the invoice item entry form against an open parent invoice
' form. Localizar reads one item row, chosen by the parent's code and the pending
' Codigo_Pesquisado, into the form's controls through the shared TbNotaFaturamentoItens recordset,
' then refreshes header and totals. Novo prepares the form for a new item while keeping the seller
' and obra of the previous one. Get_Venda_Ordem switches the Venda Ordem entity controls on or off
' from the CME code, and Verifica_Frete reports whether the parent has any charge or discount
' amount above zero.
Imports System.ComponentModel

Imports ADODB

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form


    Private Sub Localizar()

        Try

            ' Zero means no item is waiting to be loaded, so the method returns before touching
            ' the status bar, the recordset or any control.
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status text repaint before the query blocks the UI thread.
            Application.DoEvents()

            Loading_Inicia()

            Dim x_SQL As String
            With TbNotaFaturamentoItens

                ' ADODB raises an error when Open is called on a Recordset that is already open,
                ' so any earlier result is closed first.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' Both values are concatenated as text, so they must be numeric for the statement
                ' to parse; lbl_Cod "120" and item 3 give WHERE (CD_LANCAMENTO = 120) AND (CD_ITEM
                ' = 3).
                x_SQL = "SELECT * " &
                        "  FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS " &
                        " WHERE (CD_LANCAMENTO = " & frm_Notas_Faturamento.lbl_Cod.Text & ") AND " &
                        "       (CD_ITEM = " & Codigo_Pesquisado & ")"
                ' The recordset stays open after this method returns; Novo only closes it when
                ' called with Comando 2.
                .Open(x_SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' "Limpa" definitivamente o Item Pesquisado
                Codigo_Pesquisado = 0
                x_SQL = String.Empty

                ' With no matching row, buttons, header and totals are still refreshed and loading
                ' is ended, but the method returns before the main status bar is set back to
                ' "Pronto.".
                If .RecordCount <= 0 Then

                    Controla_Botoes(4)

                    Carrega_Dados_Cabecalho()

                    Carrega_Totais_Itens()

                    Loading_Fim()

                    Exit Sub
                End If

                ' Each column is copied only when numeric, so a null or non-numeric value leaves
                ' the control with whatever text it already had.
                If IsNumeric(.Fields("CD_ID").Value) = True Then lbl_ID.Text = CStr(.Fields("CD_ID").Value)
                If IsNumeric(.Fields("CD_ITEM").Value) = True Then ed_Item.Text = CStr(.Fields("CD_ITEM").Value)
                If IsNumeric(.Fields("CD_MATERIAL").Value) = True Then txt_Produto.Text = CStr(.Fields("CD_MATERIAL").Value)
                If IsNumeric(.Fields("CD_CME").Value) = True Then txt_CME.Text = CStr(.Fields("CD_CME").Value)
                If IsNumeric(.Fields("CD_VENDEDOR").Value) = True Then txt_Vendedor.Text = CStr(.Fields("CD_VENDEDOR").Value)
                If IsNumeric(.Fields("NR_QUANTIDADE").Value) = True Then txt_NrQuantidade.Text = CStr(.Fields("NR_QUANTIDADE").Value)
                If IsNumeric(.Fields("NR_QUANTIDADE_ENTREGUE").Value) = True Then txt_NrQuantidade_Entregue.Text = CStr(.Fields("NR_QUANTIDADE_ENTREGUE").Value)
                If IsNumeric(.Fields("VL_UNITARIO").Value) = True Then txt_VlUnitario.Text = CStr(.Fields("VL_UNITARIO").Value)
                If IsNumeric(.Fields("NR_QUANTIDADE_CONVERTIDA").Value) = True Then lbl_NrQuantidade_Convertida.Text = CStr(.Fields("NR_QUANTIDADE_CONVERTIDA").Value)
                If IsNumeric(.Fields("VL_UNITARIO_CONVERTIDO").Value) = True Then lbl_VlUnitario_Convertido.Text = CStr(.Fields("VL_UNITARIO_CONVERTIDO").Value)
                If IsNumeric(.Fields("VL_TOTAL").Value) = True Then ed_VlTotal.Text = CStr(.Fields("VL_TOTAL").Value)
                If IsNumeric(.Fields("AL_IPI").Value) = True Then txt_AliquotaIPI.Text = CStr(.Fields("AL_IPI").Value)
                If IsNumeric(.Fields("PR_REDUCAO").Value) = True Then txt_PrReducao.Text = CStr(.Fields("PR_REDUCAO").Value)

                If IsNumeric(.Fields("PR_REDUCAO_ST").Value) = True Then txt_PrReducaoST.Text = CStr(.Fields("PR_REDUCAO_ST").Value)

                If IsNumeric(.Fields("PR_COMISSAO").Value) = True Then txt_PrComissao.Text = CStr(.Fields("PR_COMISSAO").Value)
                If IsNumeric(.Fields("AL_ICMS").Value) = True Then txt_Aliquota_ICMS.Text = CStr(.Fields("AL_ICMS").Value)
                If IsNumeric(.Fields("AL_ICMS_SUBST").Value) = True Then txt_AliquotaICMS_ST.Text = CStr(.Fields("AL_ICMS_SUBST").Value)
                If IsNumeric(.Fields("AL_MARGEM_SUBST").Value) = True Then txt_PrMargem_ST.Text = CStr(.Fields("AL_MARGEM_SUBST").Value)
                If IsNumeric(.Fields("VL_DESCONTO_ITEM").Value) = True Then txt_VlDesconto.Text = CStr(.Fields("VL_DESCONTO_ITEM").Value)
                If IsNumeric(.Fields("PR_DESCONTO").Value) = True Then txt_PrDesconto.Text = CStr(.Fields("PR_DESCONTO").Value)
                If IsNumeric(.Fields("VL_UNITARIO_MOEDA").Value) = True Then txt_VlUnitario_Moeda.Text = CStr(.Fields("VL_UNITARIO_MOEDA").Value)
                If IsNumeric(.Fields("VL_TOTAL_MOEDA").Value) = True Then ed_VlTotal_Moeda.Text = CStr(.Fields("VL_TOTAL_MOEDA").Value)

                ' Dates are shown through CStr, so their format follows the current culture.
                If IsDate(.Fields("DT_CADASTRO").Value) = True Then lbl_DtCadastro.Text = CStr(.Fields("DT_CADASTRO").Value)
                If IsDate(.Fields("DT_ATUALIZACAO").Value) = True Then lbl_DtAtualizacao.Text = CStr(.Fields("DT_ATUALIZACAO").Value)

                If IsNumeric(.Fields("CD_LOTE").Value) = True Then txt_Lote.Text = CStr(.Fields("CD_LOTE").Value)
                If IsNumeric(.Fields("CD_ALMOXARIFADO").Value) = True Then txt_Almoxarifado.Text = CStr(.Fields("CD_ALMOXARIFADO").Value)
                If IsNumeric(.Fields("CD_ENTIDADE_VENDA_ORDEM").Value) = True Then txt_Entidade_Venda_Ordem.Text = CStr(.Fields("CD_ENTIDADE_VENDA_ORDEM").Value)
                If IsNumeric(.Fields("CD_TABELA_PRECO").Value) = True Then lbl_Tabela_Preco.Text = CStr(.Fields("CD_TABELA_PRECO").Value)
                ' This column fills a variable rather than a control, so it is not visible on the
                ' form.
                If IsNumeric(.Fields("CD_TABELA_PRECO_ENTIDADE").Value) = True Then Cod_Tabela_Preco_Validar = CStr(.Fields("CD_TABELA_PRECO_ENTIDADE").Value)
                If IsNumeric(.Fields("CD_OBRA").Value) = True Then txt_Obra.Text = CStr(.Fields("CD_OBRA").Value)

                ' Unlike the columns above, PIS and COFINS fall back to 0 when the column is not
                ' numeric, so rates from a previously loaded item never carry over.
                If IsNumeric(.Fields("AL_PIS").Value) = True Then Al_PIS = CStr(.Fields("AL_PIS").Value) Else Al_PIS = 0
                If IsNumeric(.Fields("AL_COFINS").Value) = True Then Al_COFINS = CStr(.Fields("AL_COFINS").Value) Else Al_COFINS = 0

                ' Text columns are checked only for DBNull, so an empty string is still copied
                ' into the control.
                If IsDBNull(.Fields("DS_INFO_ADICIONAL_NFE").Value) = False Then txt_OBS.Text = CStr(.Fields("DS_INFO_ADICIONAL_NFE").Value)
                If IsDBNull(.Fields("NR_FICHA_IMPORTACAO").Value) = False Then txt_NrFCI.Text = CStr(.Fields("NR_FICHA_IMPORTACAO").Value)

                ' The reason field and its label are shown only when the row has a reason;
                ' otherwise both are hidden and the text cleared.
                If IsDBNull(.Fields("DS_MOTIVO_VL_UNITARIO").Value) = False Then
                    txt_Motivo_VlUnitario.Text = CStr(.Fields("DS_MOTIVO_VL_UNITARIO").Value)
                    txt_Motivo_VlUnitario.Visible = True
                    lab_Motivo_VlUnitario.Visible = True
                Else
                    txt_Motivo_VlUnitario.Text = ""
                    txt_Motivo_VlUnitario.Visible = False
                    lab_Motivo_VlUnitario.Visible = False
                End If

                If IsDBNull(.Fields("DS_DESCONTO_CASCATA").Value) = False Then lbl_PrDesconto_Cascata.Text = CStr(.Fields("DS_DESCONTO_CASCATA").Value)

                ' This writes the form's own st_Status, while the first and last messages of the
                ' method go to frm_Principal's status bar.
                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If IsDBNull(.Fields("DS_LOGIN").Value) = False Then lbl_Usuario.Text = CStr(.Fields("DS_LOGIN").Value)
                If IsDBNull(.Fields("DS_LOGINAT").Value) = False Then lbl_UsuarioAt.Text = CStr(.Fields("DS_LOGINAT").Value)
                If IsDBNull(.Fields("DS_MATERIAL").Value) = False Then lbl_Produto.Text = CStr(.Fields("DS_MATERIAL").Value)
                If IsDBNull(.Fields("DS_VENDEDOR").Value) = False Then lbl_Vendedor.Text = CStr(.Fields("DS_VENDEDOR").Value)
                If IsDBNull(.Fields("DS_CME").Value) = False Then lbl_CME.Text = CStr(.Fields("DS_CME").Value)
                If IsDBNull(.Fields("DS_UNIDADE").Value) = False Then lbl_Unidade.Text = CStr(.Fields("DS_UNIDADE").Value)
                If IsDBNull(.Fields("DS_LOTE").Value) = False Then lbl_Lote.Text = CStr(.Fields("DS_LOTE").Value)
                If IsDBNull(.Fields("DS_ALMOXARIFADO").Value) = False Then lbl_Almoxarifado.Text = CStr(.Fields("DS_ALMOXARIFADO").Value)
                If IsDBNull(.Fields("DS_ENTIDADE_VENDA_ORDEM").Value) = False Then lbl_Entidade_Venda_Ordem.Text = CStr(.Fields("DS_ENTIDADE_VENDA_ORDEM").Value)
                If IsDBNull(.Fields("DS_TABELA_PRECO").Value) = False Then lbl_Tabela_Preco_Nome.Text = CStr("Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value)
                If IsDBNull(.Fields("DS_OBRA").Value) = False Then lbl_Obra.Text = CStr(.Fields("DS_OBRA").Value)

                ' Stock is looked up with the product code just loaded into txt_Produto and
                ' Codigo_Filial, and only the first returned row is used; with the format below,
                ' 1234.5 shows as "1,234.50000" in an en-US culture.
                If X_Exibir_Dados_Estoque Then
                    Dim ds As New DataSet
                    ds = Get_Estoque_Produto(txt_Produto.Text, CStr(Codigo_Filial), "")
                    If ds.Tables.Count > 0 Then
                        If ds.Tables(0).Rows.Count > 0 Then
                            lbl_Estoque.Text = "Estoque Disponível: " & Format(CDbl(ds.Tables(0).Rows(0).Item("NR_ESTOQUE").ToString), "#,#####0.00000")
                        End If
                    End If
                End If
            End With

            ' Header and totals are reloaded only after every field above has been filled.
            Carrega_Dados_Cabecalho()

            Carrega_Totais_Itens()

            ' The focused control's text is stored in txt_DescCampo after the load; Novo resets it
            ' to an empty string.
            If Me.ActiveControl IsNot Nothing Then
                txt_DescCampo = Me.ActiveControl.Text
            End If

            Controla_Botoes(4)

            Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' Any exception is reported through Trata_Erros with the method name; the status bar
            ' and loading indicator are not reset on this path.
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Novo(Optional ByVal Comando As Byte = 0)

        Try

            ' The form refuses a new item when the parent's status equals 2 or its NFE status
            ' starts with one of the three codes listed here.
            If (frm_Notas_Faturamento.ed_Status.Text = 2) Or (Mid(frm_Notas_Faturamento.ed_Status_NFE.Text, 1, 3) = "101") _
                Or (Mid(frm_Notas_Faturamento.ed_Status_NFE.Text, 1, 3) = "301") Or (Mid(frm_Notas_Faturamento.ed_Status_NFE.Text, 1, 3) = "302") Then Exit Sub

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            ' Comando 0 is the interactive path: it returns when the Novo button is disabled, and
            ' when Editar is disabled it offers to save the current item through Gravar(0) first.
            If Comando = 0 Then
                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                              My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(0)
                    End If
                End If
            End If

            ' Only Comando 2 closes the shared recordset; the other values leave the previously
            ' loaded item's recordset open.
            If (Comando = 2) Then
                If TbNotaFaturamentoItens.State = ADODB.ObjectStateEnum.adStateOpen Then TbNotaFaturamentoItens.Close()
            End If

            ' Seller and obra are captured before the reset calls below and written back after
            ' them, so a new item starts with the same seller and obra as the last one shown.
            Dim codVend As String = txt_Vendedor.Text
            Dim nomeVend As String = lbl_Vendedor.Text
            Dim codObra As String = txt_Obra.Text
            Dim nomeObra As String = lbl_Obra.Text

            Type_Cast(Me)
            Formata_Campos()
            Controla_Botoes(1)

            Dim ce As New CancelEventArgs

            ' The seller is restored only when its code is numeric, and it is re-validated through
            ' its Validating handler with a fresh CancelEventArgs whose Cancel result is not
            ' checked. The obra code and name are put back directly, without validation.
            If IsNumeric(codVend) Then
                txt_Vendedor.Text = codVend
                txt_Vendedor_Validating(Me, ce)
            End If
            txt_Obra.Text = codObra
            lbl_Obra.Text = nomeObra

            ' Clearing this value means a discount authorization from the previous item does not
            ' apply to the new one.
            Cod_Usuario_Autorizou_Desconto = String.Empty
            txt_DescCampo = ""
            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub Get_Venda_Ordem()

        Try

            ' A numeric CME code makes Busca_Campo_Tabela read X_VENDA_ORDEM from TBL_CME for that
            ' code; a True result enables the four Venda Ordem controls.
            If IsNumeric(txt_CME.Text) = True Then

                st_Status.Text = "Aguarde... Pesquisando se Natureza Gera Venda Ordem."
                Application.DoEvents()

                If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "X_VENDA_ORDEM", "TBL_CME", _
                                      "CD_CME = " & txt_CME.Text, "", "", False) Then


                    txt_Entidade_Venda_Ordem.Enabled = True
                    lbl_Entidade_Venda_Ordem.Enabled = True
                    btn_Entidade_Venda_Ordem.Enabled = True
                    lab_Entidade_Venda_Ordem.Enabled = True

                Else


                    txt_Entidade_Venda_Ordem.Enabled = False
                    lbl_Entidade_Venda_Ordem.Enabled = False
                    btn_Entidade_Venda_Ordem.Enabled = False
                    lab_Entidade_Venda_Ordem.Enabled = False

                    ' The disable path calls Provider_Erro with an empty message on the entity
                    ' field.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade_Venda_Ordem, "")

                End If

            Else

                ' A blank or non-numeric CME code disables the same controls without querying the
                ' table.
                txt_Entidade_Venda_Ordem.Enabled = False
                lbl_Entidade_Venda_Ordem.Enabled = False
                btn_Entidade_Venda_Ordem.Enabled = False
                lab_Entidade_Venda_Ordem.Enabled = False

                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade_Venda_Ordem, "")

            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Function Verifica_Frete() As Boolean

        Try

            ' The result starts as False, so an exception from CDbl on an empty or non-numeric
            ' parent field is reported by Trata_Erros and the function returns False.
            Verifica_Frete = False

            ' The four parent amounts are checked in order and the first positive one decides; for
            ' example, outras 0 and seguro 15.50 return True without reading frete or desconto.
            If CDbl(frm_Notas_Faturamento.txt_VlOutras.Text) > 0 Then
                Verifica_Frete = True
            ElseIf CDbl(frm_Notas_Faturamento.txt_VlSeguro.Text) > 0 Then
                Verifica_Frete = True
            ElseIf CDbl(frm_Notas_Faturamento.txt_VlFrete_NF.Text) > 0 Then
                Verifica_Frete = True
            ElseIf CDbl(frm_Notas_Faturamento.txt_VlDesconto.Text) > 0 Then
                Verifica_Frete = True
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Function

End Class
