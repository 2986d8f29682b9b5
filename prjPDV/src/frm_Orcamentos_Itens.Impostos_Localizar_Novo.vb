' Fills the item form's tax fields, loads one saved item into the form, and resets the form for a
' new item. The three methods share form-level state such as Cod_CME, the ICMS, PIS and COFINS
' rates, and Codigo_Pesquisado. Get_Impostos reads the tax grid for the client shown in
' frm_Orcamentos and the typed product, and falls back to a default nature when the grid gives
' none. Localizar needs Codigo_Pesquisado set beforehand and ed_Orcamento holding a number; it
' reads the item through TbOrcamentoItens and then refreshes grids, header and totals. Each method
' reports exceptions through Trata_Erros instead of raising them.
Imports System.Reflection
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Negocios.Validacoes
Imports Mivorio.Empresarial.Design.Componentes
Imports Mivorio.Empresarial.Design.Componentes.Interfaces
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Repositorio.DataContext
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports System.Data
Partial Public Class frm_Orcamentos_Itens
    Inherits System.Windows.Forms.Form

#Region "DADOS FISCAIS"

    ''' <summary>
    ''' Reloads the tax values for the current product and client into the shared fields. Without a
    ''' numeric product code nothing is reset, so the previous values stay.
    ''' </summary>
    Private Sub Get_Impostos()
        Try
            If IsNumeric(txt_Produto.Text) = False Then Exit Sub
            ' PIS and COFINS start at zero and are replaced only by positive grid values, so a
            ' grid row with a zero or empty rate leaves them at 0.
            Al_PIS = 0
            Al_COFINS = 0

            ' The client's state is taken as the last two characters of the client label; for
            ' example, a label ending in "SP" gives "SP". The lookup only matches when the label
            ' ends with the state code.
            Ds_UF_Entidade = Microsoft.VisualBasic.Right(frm_Orcamentos.lbl_Cliente.Text, 2)
            ' These rates are held as strings and reset to "0", so an empty grid result leaves
            ' zero rates rather than the previous product's values.
            Pr_Reducao_ICMS = "0"
            Aliquota_Margem_ST = "0"
            Aliquota_ICMS = "0"
            Aliquota_ICMS_ST = "0"
            Cod_CME = ""
            ' Only the first row of the first returned table is used below.
            Dim dsDados As DataSet = Get_Grade_Tributaria(Me, "", frm_Orcamentos.txt_Cliente.Text, txt_Produto.Text, Ds_UF_Entidade, False, 0, 0)

            If dsDados.Tables.Count > 0 Then
                If dsDados.Tables(0).Rows.Count > 0 Then
                    ' The nature code and its description are taken only when the code is numeric.
                    ' A blank value leaves Cod_CME empty, which triggers the fallback below.
                    If IsNumeric(dsDados.Tables(0).Rows(0)("CD_CME_SAIDA").ToString) Then
                        Cod_CME = dsDados.Tables(0).Rows(0)("CD_CME_SAIDA").ToString
                        Ds_CME = dsDados.Tables(0).Rows(0)("DS_CME_SAIDA").ToString
                    End If
                    Pr_Reducao_ICMS = dsDados.Tables(0).Rows(0)("NR_PERCENTUAL_RED_ICMS").ToString
                    Aliquota_Margem_ST = dsDados.Tables(0).Rows(0)("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                    Aliquota_ICMS = dsDados.Tables(0).Rows(0)("AL_ICMS").ToString
                    Aliquota_ICMS_ST = dsDados.Tables(0).Rows(0)("AL_ICMS_SUBST").ToString
                    ' The text is converted to a number for the comparison. For example, a rate of
                    ' 1.65 is above 0 and is copied, while "0" leaves Al_PIS at 0.
                    If dsDados.Tables(0).Rows(0)("AL_PIS").ToString > 0 Then
                        Al_PIS = dsDados.Tables(0).Rows(0)("AL_PIS").ToString
                    End If
                    If dsDados.Tables(0).Rows(0)("AL_COFINS").ToString > 0 Then
                        Al_COFINS = dsDados.Tables(0).Rows(0)("AL_COFINS").ToString
                    End If
                End If
            End If
            'Verifica se tem Natureza
            If Not IsNumeric(Cod_CME) Then
                'Verifica Natureza Padrao da Entidade
                Cod_CME = Busca_Natureza()
                ' DoEvents lets the status bar repaint before the description query runs.
                frm_Principal.st_Status.Text = "Aguarde... Buscando Natureza Estoque."
                Application.DoEvents()
                If IsNumeric(Cod_CME) Then
                    ' Reads the description from TBL_CME by concatenating the code into the
                    ' filter, which happens only after IsNumeric has accepted the code.
                    Ds_CME = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name,
                  "DS_CME",
                  "TBL_CME",
                  "CD_CME = " & Cod_CME, "", "", False)
                End If
            End If

        Catch ex As Exception
            ' The fiscal fields keep whatever had been assigned before the failure.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region
#Region "LOCALIZAR"

    ''' <summary>
    ''' Loads the item identified by Codigo_Pesquisado, within the orçamento typed in ed_Orcamento,
    ''' into the form controls and shared fields.
    ''' </summary>
    Private Sub Localizar()
        Try
            ' Zero means no item was picked, so nothing is queried.
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If
            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Loading_Inicia()
            Dim xSQL As String = ""
            With TbOrcamentoItens

                ' Closing first lets the same recordset be reopened for each lookup.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' CLng throws when ed_Orcamento is not numeric, which sends control to the Catch
                ' before any query runs.
                xSQL = "SELECT * FROM DBO.SEL_ORCAMENTOS_ITENS WHERE (CD_ORCAMENTO = " & CLng(ed_Orcamento.Text) & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"
                .Open(xSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                ' The searched code is cleared right after the query, so a second call without a
                ' new pick exits at the first check.
                Codigo_Pesquisado = 0
                xSQL = String.Empty
                ' A RecordCount of -1, which ADO returns when it cannot count rows, also takes
                ' this branch. In that case the grids, header and totals are not reloaded, and the
                ' status bar keeps its "Buscando" text.
                If .RecordCount <= 0 Then
                    Controla_Botoes(4)
                    Loading_Fim()

                    Exit Sub
                Else
                    ' Each field is copied only when it passes IsNumeric, IsDate or a DBNull
                    ' check. A null or non-matching value therefore leaves the control's current
                    ' content unchanged.
                    If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value
                    If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value
                    If IsNumeric(.Fields("CD_MATERIAL").Value) Then txt_Produto.Text = .Fields("CD_MATERIAL").Value
                    If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                    If IsNumeric(.Fields("VL_UNITARIO").Value) Then txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                    If IsNumeric(.Fields("VL_TOTAL").Value) Then ed_VlTotal.Text = .Fields("VL_TOTAL").Value
                    If IsNumeric(.Fields("AL_IPI").Value) Then txt_AliquotaIPI.Text = .Fields("AL_IPI").Value
                    If IsNumeric(.Fields("VL_IPI").Value) Then ed_VLIPI.Text = .Fields("VL_IPI").Value
                    If IsNumeric(.Fields("AL_ICMS").Value) Then txt_AliquotaICMS.Text = .Fields("AL_ICMS").Value
                    If IsNumeric(.Fields("VL_ICMS").Value) Then ed_VLICMS.Text = .Fields("VL_ICMS").Value
                    If IsNumeric(.Fields("CD_CME").Value) Then Cod_CME = .Fields("CD_CME").Value
                    If IsNumeric(.Fields("AL_ICMS_SUBST").Value) Then Aliquota_ICMS_ST = .Fields("AL_ICMS_SUBST").Value
                    If IsNumeric(.Fields("AL_MARGEM_SUBST").Value) Then Aliquota_Margem_ST = .Fields("AL_MARGEM_SUBST").Value
                    If IsNumeric(.Fields("PR_REDUCAO").Value) Then Pr_Reducao_ICMS = .Fields("PR_REDUCAO").Value
                    If IsNumeric(.Fields("PR_COMISSAO").Value) Then Pr_Comissao_Item = .Fields("PR_COMISSAO").Value
                    If IsNumeric(.Fields("NR_ALTURA_ITEM").Value) Then lbl_NrAltura.Text = .Fields("NR_ALTURA_ITEM").Value
                    If IsNumeric(.Fields("NR_LARGURA_ITEM").Value) Then lbl_NrLargura.Text = .Fields("NR_LARGURA_ITEM").Value
                    If IsNumeric(.Fields("VL_M2").Value) Then lbl_NrMetro_Quadrado.Text = .Fields("VL_M2").Value
                    If IsNumeric(.Fields("VL_M2_CALCULADO").Value) Then lbl_NrMetro_Quadrado_Calculado.Text = .Fields("VL_M2_CALCULADO").Value
                    If IsNumeric(.Fields("VL_DESCONTO").Value) Then txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                    If IsNumeric(.Fields("PR_DESCONTO").Value) Then txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                    If IsNumeric(.Fields("CD_LOTE").Value) Then txt_Lote.Text = .Fields("CD_LOTE").Value
                    If IsNumeric(.Fields("CD_ALMOXARIFADO").Value) Then txt_Almoxarifado.Text = .Fields("CD_ALMOXARIFADO").Value
                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                    If IsNumeric(.Fields("CD_TABELA_PRECO_ENTIDADE").Value) Then Cod_Tabela_Preco_Validar = .Fields("CD_TABELA_PRECO_ENTIDADE").Value
                    If IsNumeric(.Fields("CD_DEPARTAMENTO").Value) Then txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                    If IsNumeric(.Fields("CD_SUBDEPARTAMENTO").Value) Then txt_SubDepartamento.Text = .Fields("CD_SUBDEPARTAMENTO").Value
                    If IsNumeric(.Fields("VL_CUSTO_DIGITADO").Value) Then txt_VlCusto.Text = .Fields("VL_CUSTO_DIGITADO").Value
                    ' Unlike the other fields, PIS and COFINS fall back to 0 explicitly, so a null
                    ' rate never carries over from a previous item.
                    If IsNumeric(.Fields("AL_PIS").Value) Then Al_PIS = .Fields("AL_PIS").Value Else Al_PIS = 0
                    If IsNumeric(.Fields("AL_COFINS").Value) Then Al_COFINS = .Fields("AL_COFINS").Value Else Al_COFINS = 0
                    If IsNumeric(.Fields("VL_UNITARIO_MOEDA").Value) Then txt_VlUnitario_Moeda.Text = .Fields("VL_UNITARIO_MOEDA").Value
                    If IsNumeric(.Fields("VL_TOTAL_MOEDA").Value) Then ed_VlTotal_Moeda.Text = .Fields("VL_TOTAL_MOEDA").Value
                    If IsDate(.Fields("DT_ENTREGA").Value) Then txt_DtEntrega.Text = .Fields("DT_ENTREGA").Value
                    If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                    If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
                    If Not IsDBNull(.Fields("DS_DESCONTO_CASCATA").Value) Then lbl_PrDesconto_Cascata.Text = .Fields("DS_DESCONTO_CASCATA").Value
                    ' The reason field and its label are shown only when the item has a stored
                    ' reason for its unit price; otherwise both are hidden and the text is
                    ' emptied.
                    If Not IsDBNull(.Fields("DS_MOTIVO_VL_UNITARIO").Value) Then
                        txt_Motivo_VlUnitario.Text = .Fields("DS_MOTIVO_VL_UNITARIO").Value
                        txt_Motivo_VlUnitario.Visible = True
                        lab_Motivo_VlUnitario.Visible = True
                    Else
                        txt_Motivo_VlUnitario.Text = ""
                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False
                    End If


                    st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    Application.DoEvents()
                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                    If Not IsDBNull(.Fields("DS_MATERIAL").Value) Then lbl_Produto.Text = .Fields("DS_MATERIAL").Value
                    If Not IsDBNull(.Fields("DS_UNIDADE").Value) Then lbl_Unidade.Text = .Fields("DS_UNIDADE").Value
                    If Not IsDBNull(.Fields("DS_LOTE").Value) Then lbl_Lote.Text = .Fields("DS_LOTE").Value
                    If Not IsDBNull(.Fields("DS_ALMOXARIFADO").Value) Then lbl_Almoxarifado.Text = .Fields("DS_ALMOXARIFADO").Value
                    If Not IsDBNull(.Fields("DS_TABELA_PRECO").Value) Then lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value
                    If Not IsDBNull(.Fields("DS_DEPARTAMENTO").Value) Then lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                    If Not IsDBNull(.Fields("DS_SUBDEPARTAMENTO").Value) Then lbl_SubDepartamento.Text = .Fields("DS_SUBDEPARTAMENTO").Value
                    ' The minimum sale price is formatted with five decimals. The stock figures
                    ' below are appended to this same label.
                    lbl_Estoque.Text = "Vl. Mínimo Venda: " & Format(CDbl(.Fields("VL_MINIMO_VENDA").Value), "#,#### #0.00000")
                    'TAG ESTOQUE
                    '>>>> Declaramos as variáveis e determinamos suas propriedades
                    Dim dsEstoque As New DataSet
                    ' Stock is read for the item's product and the current Codigo_Filial.
                    dsEstoque = Get_Estoque_Produto(txt_Produto.Text, Codigo_Filial, "")
                    If dsEstoque.Tables.Count > 0 Then
                        If dsEstoque.Tables(0).Rows.Count > 0 Then
                            ' Allowed stock is available stock minus the quantity in pending
                            ' orçamentos, computed from the two string columns by implicit
                            ' conversion. For example, 120 available and 35 pending gives 85,
                            ' shown with seven decimals.
                            lbl_Estoque.Text = lbl_Estoque.Text & "   Estoque Disponível: " & dsEstoque.Tables(0).Rows(0)("NR_ESTOQUE").ToString & "   Orçamentos Pendentes: " & dsEstoque.Tables(0).Rows(0)("NR_QUANTIDADE_ORCAMENTO").ToString & "  Estoque Permitido: " & Format(dsEstoque.Tables(0).Rows(0)("NR_ESTOQUE").ToString - dsEstoque.Tables(0).Rows(0)("NR_QUANTIDADE_ORCAMENTO").ToString, "#,#######0.0000000")
                        End If
                    End If
                End If
            End With
            ' These refreshes run only after a row was found, when the form already holds the
            ' item's client and product.
            Carrega_Grid_Ultimos_Orcamentos(ed_Cliente.Text)
            Carrega_Grid_Ultima_Venda(txt_Produto.Text)
            Carrega_Dados_Cabecalho()
            Carrega_Totais_Itens()
            Controla_Botoes(4)
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
#End Region
#Region "NOVO"

    ''' <summary>
    ''' Resets the form for a new item. Comando 0 checks the buttons and offers to save; Comando 2
    ''' closes the item recordset; any other value skips both steps.
    ''' </summary>
    Private Sub Novo(Comando As Byte)
        Try
            ' An orçamento with status 2 blocks adding items.
            If frm_Orcamentos.ed_Status.Text = 2 Then
                Exit Sub
            End If
            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()
            If Comando = 0 Then
                If Not btn_Novo.Enabled Then Exit Sub
                ' With Editar disabled, the form offers to save the current item through Gravar(0)
                ' before clearing it.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        Gravar(0)
                    End If
                End If
            End If
            If IsNumeric(frm_Orcamentos.lbl_Cod.Text) Then
                ' The log call runs whenever the header code is numeric, before the item fields
                ' are reset.
                MD5_Orcamento_Itens_LOG(frm_Orcamentos.lbl_Cod.Text, "")
            End If
            If Comando = 2 Then
                If TbOrcamentoItens.State = ADODB.ObjectStateEnum.adStateOpen Then TbOrcamentoItens.Close()
            End If
            ' Department and subdepartment are captured before the reset calls run, then restored
            ' only when the code was numeric. This lets consecutive new items keep the same
            ' department.
            Dim Cod_Departamento As String = txt_Departamento.Text
            Dim Ds_Departamento As String = lbl_Departamento.Text
            Dim Cod_SubDepartamento As String = txt_SubDepartamento.Text
            Dim Ds_SubDepartamento As String = lbl_SubDepartamento.Text

            Type_Cast(Me)
            Formata_Campos()
            Controla_Botoes(1)
            If IsNumeric(Cod_Departamento) Then
                txt_Departamento.Text = Cod_Departamento
                lbl_Departamento.Text = Ds_Departamento
            End If
            If IsNumeric(Cod_SubDepartamento) Then
                txt_SubDepartamento.Text = Cod_SubDepartamento
                lbl_SubDepartamento.Text = Ds_SubDepartamento
            End If

            ' Clearing the authorizing user keeps a discount authorization from carrying over into
            ' the new item.
            Cod_Usuario_Autorizou_Desconto = String.Empty
            txt_DescCampo = ""
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

End Class
