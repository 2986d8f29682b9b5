' Checks invoice items before they are kept, and can reprice a whole invoice from average cost,
' using the shared ADODB connection CnBanco and this form's fields. Get_Margem_Minima compares an
' item's net amount after cost and taxes with a minimum margin set on the product or its subgroup,
' and deletes the item when no authorization is given. Verifica_Regra_Venda blocks a material
' whose subgroup has a sale rule against a subgroup already in the grid. Get_Valor_Minimo_Venda
' checks the per-unit price against a minimum and needs both an authorization and a reason. In
' every case the authorization comes from frm_Autoriza_Credito, and its outcome is read from
' X_Autorizou_Credito. Atualizar_Valor_Unitario_Com_Base_Custo_Medio saves the form, then reprices
' every stored item and recalculates taxes, totals and volumes.
Imports ADODB
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.SuporteOnline
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.ViewModels


Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the item may stay and False when it was rejected and cleaned up. The Catch
    ''' block never assigns the result, so an exception also yields the Boolean default False.
    ''' </summary>
    Private Function Get_Margem_Minima() As Boolean

        Try

            ' The method passes without checking when there is no numeric product, no numeric CME
            ' or no item in the grid.
            If Not IsNumeric(txt_Produto.Text) Then
                Get_Margem_Minima = True
                Exit Function
            End If

            If Not IsNumeric(txt_CME.Text) Then
                Get_Margem_Minima = True
                Exit Function
            End If

            If dgv_Detalhamento.RowCount = 0 Then
                Get_Margem_Minima = True
                Exit Function
            End If

            'ANTES DE INCLUIR ITEM NA VENDA DO PDV, VERIFICAR OS DADOS DO PRODUTO E DA NATUREZA...

            st_Status.Text = "Aguarde... Verificando se Produto usa Margem Mínima de Venda."
            ' DoEvents lets the status label repaint before the blocking database calls that
            ' follow.
            System.Windows.Forms.Application.DoEvents()

            Dim Usa_Margem_Minimo As Boolean = False
            ' The margins are held as String and converted implicitly when compared with 0 and
            ' when passed to CDbl.
            Dim Margem_Minimo_Produto As String = 0

            Dim rsDP As New Recordset
            Dim Sql As String
            With rsDP
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' This gives the product-level margin. Any value above zero turns the margin check on
            ' for the product.
            Sql = "SELECT VL_MARGEM_MINIMA FROM DBO.TBL_MATERIAIS_DADOS_ADICIONAIS WHERE CD_MATERIAL = " & txt_Produto.Text

            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsDP, Sql)

            Sql = String.Empty

            If rsDP.RecordCount > 0 Then
                Margem_Minimo_Produto = rsDP.Fields("VL_MARGEM_MINIMA").Value
                If Margem_Minimo_Produto > 0 Then
                    Usa_Margem_Minimo = True
                End If
            End If

            ' Each recordset is closed and released before the next one is created, so no cursor
            ' stays open across the later lookups.
            rsDP.Close()

            rsDP = Nothing

            'SE USA VERIFICA AS CONFIGURAÇÕES DO SUBGRUPO DO MATERIAL...
            st_Status.Text = "Aguarde... Pesquisando SubGrupo do Material Atual."
            System.Windows.Forms.Application.DoEvents()

            ' The subgroup is looked up even when the product has its own margin. Its margin is
            ' only used in the Else branch below.
            Dim cSubGrupo As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

            st_Status.Text = "Aguarde... Verificando se SubGrupo Produto usa Margem Mínima de Venda."
            System.Windows.Forms.Application.DoEvents()

            Dim Usa_Margem_Minimo_SubGrupo As Boolean = False
            Dim Margem_Minimo_Produto_SubGrupo As String = 0

            Dim rsDP_SB As New Recordset
            With rsDP_SB
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Sql = "SELECT VL_MARGEM_MINIMA FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & cSubGrupo

            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsDP_SB, Sql)

            Sql = String.Empty

            If rsDP_SB.RecordCount > 0 Then
                Margem_Minimo_Produto_SubGrupo = rsDP_SB.Fields("VL_MARGEM_MINIMA").Value
                If Margem_Minimo_Produto_SubGrupo > 0 Then
                    Usa_Margem_Minimo_SubGrupo = True
                End If
            End If

            rsDP_SB.Close()

            rsDP_SB = Nothing

            ' A positive product margin takes precedence. The subgroup margin applies only when
            ' the product has none.
            If Usa_Margem_Minimo Then
                'VERIFICA SE O VALOR DE VENDA ESTA ACIMA DO PERMITIDO...
                Dim rsRC As New Recordset
                Dim xCMe As String = ""
                With rsRC
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' This sums the item's stored ICMS, PIS, COFINS, commission and freight into one
                ' deduction. If the item has not been saved yet, no row is found and the check is
                ' skipped.
                Sql = "SELECT VL_ICMS +  VL_PIS +  VL_COFINS +  VL_COMISSAO +  VL_FRETE AS VL_DESCONTOS FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text) & " AND CD_ITEM = " & Codigo_Numerico(ed_Item.Text)

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsRC, Sql)

                Sql = String.Empty

                If rsRC.RecordCount > 0 Then

                    xCMe = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_CUSTO_MEDIO", "SEL_MATERIAIS_PESQUISA", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                    ' A missing or non-numeric average cost counts as zero, so the whole unit
                    ' price minus taxes counts as margin.
                    If Not IsNumeric(xCMe) Then
                        xCMe = 0
                    End If

                    ' Net amount is unit price minus average cost minus deductions. For example,
                    ' 100 - 70 - 20 gives 10.
                    Dim Saldo_Liquido As String = (txt_VlUnitario.Text - xCMe - rsRC.Fields("VL_DESCONTOS").Value)

                    Dim Perc_Saldo_Liquido As String = ((Saldo_Liquido / txt_VlUnitario.Text) * 100)

                    ' The absolute net amount is compared, not the percentage. With a net of 10
                    ' and a margin of 15, the sale is blocked.
                    If CDbl(Saldo_Liquido) < CDbl(Margem_Minimo_Produto) Then
                        ' rsRC is closed here because every path in this block exits before the
                        ' later Close.
                        rsRC.Close()
                        MsgBox("Valor de Venda não Pode ser Inferior a Margem Mínima de Venda do Produto.Verifique as Configurações do Produto.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        If MsgBox("DESEJA AUTORIZAR VENDA DESTE PRODUTO?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            ' frm_Chamou tells the authorization form which check opened it. A
                            ' positive X_Autorizou_Credito keeps the item and returns True.
                            frm_Chamou = Me.Name & "_Valor_Margem"
                            Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            If X_Autorizou_Credito Then
                                Get_Margem_Minima = True
                                Exit Function
                            End If
                        End If

                        'EXCLUI ITEM PORQUE NÃO POSSUI AUTORIZAÇÃO PARA MANTER...

                        If IsNumeric(lbl_ID.Text) Then
                            'SE ESTADO EDIÇÃO EXCLUINDO ITEM...
                            CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES WHERE CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text) & " AND CD_ITEM_VENDA = " & Codigo_Numerico(ed_Item.Text))

                            'EXCLUI ITENS...

                            CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text) & ") AND (CD_ITEM = " & Codigo_Numerico(ed_Item.Text) & ")")

                            'CONTROLA LINHA ATUAL PARA ACERTAR O NUMERO DE SEQUENCIA...
                            Linha_Atual -= 1

                            'ATUALIZA SEQUENCIA DE ITENS...
                            Atualiza_Item()
                        End If

                        ' Whether or not a stored row was deleted, totals are reloaded and the
                        ' form goes back to entry mode with an empty lbl_ID. The method then
                        ' returns False.
                        Carrega_Totais_Itens()

                        lbl_ID.Text = ""

                        Call Controla_Botoes(1)

                        'HABILITA OS CAMPOS PARA PREENCHIMENTO...

                        If txt_Produto.Enabled Then
                            txt_Produto.Focus()
                        End If

                        ' False tells the caller the item was rejected and the fields were reset.
                        Get_Margem_Minima = False
                        Exit Function

                    End If

                End If

                ' This is reached when no item row exists or the net amount meets the margin.
                rsRC.Close()

                rsRC = Nothing

            Else
                ' This mirrors the product branch, but compares against the subgroup margin.
                If Usa_Margem_Minimo_SubGrupo Then
                    'VERIFICA SE O VALOR DE VENDA ESTA ACIMA DO PERMITIDO...
                    Dim rsRC As New Recordset
                    Dim xCMe As String = ""
                    With rsRC
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    Sql = "SELECT VL_ICMS +  VL_PIS +  VL_COFINS +  VL_COMISSAO +  VL_FRETE AS VL_DESCONTOS FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text) & " AND CD_ITEM = " & Codigo_Numerico(ed_Item.Text)

                    Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsRC, Sql)

                    Sql = String.Empty

                    If rsRC.RecordCount > 0 Then

                        xCMe = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "VL_CUSTO_MEDIO", "SEL_MATERIAIS_PESQUISA", "CD_MATERIAL = " & txt_Produto.Text, "", "", False)

                        If Not IsNumeric(xCMe) Then
                            xCMe = 0
                        End If

                        ' The formula is the same as in the product branch. Only the threshold
                        ' differs.
                        Dim Saldo_Liquido As String = (txt_VlUnitario.Text - xCMe - rsRC.Fields("VL_DESCONTOS").Value)

                        Dim Perc_Saldo_Liquido As String = ((Saldo_Liquido / txt_VlUnitario.Text) * 100)

                        ' For example, with a net of 8 and a subgroup margin of 5, the sale
                        ' passes.
                        If CDbl(Saldo_Liquido) < CDbl(Margem_Minimo_Produto_SubGrupo) Then
                            rsRC.Close()
                            MsgBox("Valor de Venda não Pode ser Inferior a Margem Mínima de Venda do Produto.Verifique as Configurações do Produto.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            If MsgBox("DESEJA AUTORIZAR VENDA DESTE PRODUTO?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                frm_Chamou = Me.Name & "_Valor_Margem"
                                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                                If X_Autorizou_Credito Then
                                    Get_Margem_Minima = True
                                    Exit Function
                                End If
                            End If

                            'EXCLUI ITEM PORQUE NÃO POSSUI AUTORIZAÇÃO PARA MANTER...

                            If IsNumeric(lbl_ID.Text) Then
                                'SE ESTADO EDIÇÃO EXCLUINDO ITEM...
                                CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES WHERE CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text) & " AND CD_ITEM_VENDA = " & Codigo_Numerico(ed_Item.Text))

                                'EXCLUI ITENS...

                                CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text) & ") AND (CD_ITEM = " & Codigo_Numerico(ed_Item.Text) & ")")

                                'CONTROLA LINHA ATUAL PARA ACERTAR O NUMERO DE SEQUENCIA...
                                Linha_Atual -= 1

                                'ATUALIZA SEQUENCIA DE ITENS...
                                Atualiza_Item()
                            End If

                            Carrega_Totais_Itens()

                            lbl_ID.Text = ""

                            Call Controla_Botoes(1)

                            'HABILITA OS CAMPOS PARA PREENCHIMENTO...

                            If txt_Produto.Enabled Then
                                txt_Produto.Focus()
                            End If

                            ' False reports the rejection to the caller, as in the product branch.
                            Get_Margem_Minima = False
                            Exit Function

                        End If

                    End If

                    rsRC.Close()

                    rsRC = Nothing
                End If
            End If

            ' The result is True only when no margin applies, no item row is stored, the margin is
            ' met, or the sale was authorized.
            st_Status.Text = "Pronto."

            ' The checks above passed, or no margin applied, so the item may stay.
            Get_Margem_Minima = True

        Catch EX As Exception
            ' Errors are reported through Trata_Erros, and the function then returns False.
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' The guards test the text boxes, while the lookups use Cod_Material and Cod_CME. Returns
    ''' False on the first conflicting row, or on an exception.
    ''' </summary>
    Private Function Verifica_Regra_Venda(ByVal Cod_Material As Integer, ByVal Cod_CME As Integer) As Boolean

        Try

            If Not IsNumeric(txt_Produto.Text) Then
                Verifica_Regra_Venda = True
                Exit Function
            End If

            If Not IsNumeric(txt_CME.Text) Then
                Verifica_Regra_Venda = True
                Exit Function
            End If

            If dgv_Detalhamento.RowCount = 0 Then
                Verifica_Regra_Venda = True
                Exit Function
            End If

            'ANTES DE INCLUIR ITEM NA VENDA DO PDV, VERIFICAR OS DADOS DO PRODUTO E DA NATUREZA...

            st_Status.Text = "Aguarde... Verificando se Natureza usa Regra de Venda."
            System.Windows.Forms.Application.DoEvents()

            'PRIMEIRO VERIFICA SE PERLA CATEGORIA QUE É TRATADO A NATUREZA...

            If Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_REGRA_VENDA_SUBGRUPO", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False) Then
                st_Status.Text = "Aguarde... Pesquisando se Usa Regra de Venda no SubGrupo."
                System.Windows.Forms.Application.DoEvents()

                Dim rsRC As New Recordset
                With rsRC
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim iSQL As String = ""

                Dim SubGrupoItem As String = ""

                'SE USA VERIFICA AS CONFIGURAÇÕES DO SUBGRUPO DO MATERIAL...
                st_Status.Text = "Aguarde... Pesquisando SubGrupo do Material Atual."
                System.Windows.Forms.Application.DoEvents()

                Dim cSubGrupo As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & Cod_Material, "", "", False)

                ' Every grid row is checked, so the cost is one subgroup lookup and one rule query
                ' per row.
                For Lin As Integer = 0 To dgv_Detalhamento.RowCount - 1
                    st_Status.Text = "Aguarde... Pesquisando SubGrupo dos Outros Materiais."

                    System.Windows.Forms.Application.DoEvents()
                    SubGrupoItem = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & dgv_Detalhamento.Rows(Lin).Cells("CD_MATERIAL").Value, "", "", False)

                    st_Status.Text = "Aguarde... Pesquisando Regras do SubGrupo."
                    System.Windows.Forms.Application.DoEvents()

                    ' AND binds tighter than OR, so a rule matches in either direction. The pair
                    ' (current subgroup, row subgroup) and the pair (row subgroup, current
                    ' subgroup) both block the sale.
                    iSQL = "SELECT * FROM DBO.TBL_MATERIAIS_SUBGRUPO_REGRAS_VENDA WHERE CD_SUBGRUPO_ITEM = " & cSubGrupo & " AND CD_SUBGRUPO = " & SubGrupoItem & " OR CD_SUBGRUPO_ITEM = " & SubGrupoItem & " AND CD_SUBGRUPO = " & cSubGrupo

                    ' The same Recordset object is reopened on each pass, which is why it is
                    ' closed at the end of every iteration.
                    Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsRC, iSQL)

                    iSQL = String.Empty

                    ' Any matching rule row blocks the sale, whatever its content.
                    If rsRC.RecordCount > 0 Then
                        MsgBox("O Material Atual não pode ser Vendido/Transportado de Acordo com a Regra de Venda do SubGrupo do Material.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        rsRC.Close()
                        rsRC = Nothing
                        Verifica_Regra_Venda = False
                        Exit Function
                    End If

                    rsRC.Close()

                Next

                ' Reached only when no grid row conflicted, or the grid loop ran to completion.
                rsRC = Nothing

            End If

            st_Status.Text = "Pronto."

            Verifica_Regra_Venda = True

        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the price is at or above the minimum, or when it is below but has both
    ''' authorization and a reason. X_Credito is not read in this body.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda(Optional ByVal X_Credito As Boolean = True) As Boolean

        Try

            'ANTES DE INCLUIR ITEM NA VENDA DO PDV, VERIFICAR SE ESTÁ ABAIXO DO VALOR PERMITIDO QUE PODE SER VENDIDO...

            Formata_Campos()

            If Not IsNumeric(txt_Produto.Text) Then
                Get_Valor_Minimo_Venda = True
                Exit Function
            End If

            ' Division binds tighter than subtraction, so the value checked is unit price minus
            ' per-unit discount. For example, 50 - 10 / 4 gives 47.5.
            If Not Funcoes.Verifica_Valor_Minimo(txt_Produto.Text, txt_VlUnitario.Text - txt_VlDesconto.Text / txt_NrQuantidade.Text, lbl_Tabela_Preco.Text, frm_Notas_Faturamento.txt_Carteira.Text, frm_Notas_Faturamento.txt_FrPagto.Text, False, "0") Then
                frm_Chamou = Me.Name & "_Valor_Minimo_Venda"
                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                ' The error marker stays on the unit price until authorization is granted.
                If X_Autorizou_Credito = False Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                End If

                ' The reason field is shown only while the price is below the minimum.
                txt_Motivo_VlUnitario.Visible = True
                lab_Motivo_VlUnitario.Visible = True

                ' A reason is required even after authorization. Without one, the method returns
                ' False.
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If

                If txt_Motivo_VlUnitario.Visible Then
                    txt_Motivo_VlUnitario.Focus()
                End If

                ' Both conditions must hold for the item to continue.
                If X_Autorizou_Credito And Trim(txt_Motivo_VlUnitario.Text) <> "" Then
                Else
                    Get_Valor_Minimo_Venda = False
                    Exit Function
                End If
            Else
                ' When the price is valid, a leftover reason and the error markers are cleared, so
                ' an earlier failure does not linger.
                txt_Motivo_VlUnitario.Text = ""
                txt_Motivo_VlUnitario.Visible = False
                lab_Motivo_VlUnitario.Visible = False

                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If

            ' The authorization is reset so that the next check has to be authorized again.
            X_Autorizou_Credito = False

            Get_Valor_Minimo_Venda = True

        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Repricing is refused when the grid is empty, when the document status is 2 or 99, or when
    ''' the total is not positive.
    ''' </summary>
    Private Sub Atualizar_Valor_Unitario_Com_Base_Custo_Medio()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando dados do documento atual."
            System.Windows.Forms.Application.DoEvents()

            If dgv_Detalhamento.RowCount <= 0 Then
                Exit Sub
            End If

            If frm_Notas_Faturamento.ed_Status.Text = 2 Or frm_Notas_Faturamento.ed_Status.Text = 99 Then
                MsgBox("Atenção!. O Documento Atual já se Encontra Faturado.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            If ed_VlTotal.Text <= 0 Then
                MsgBox("Documento sem Valor.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The current item is saved first. If that leaves any error marker on the form, the
            ' method stops before any prices change.
            Gravar(0)

            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Itens da Nota Atual."
            System.Windows.Forms.Application.DoEvents()

            Dim rsCM As New Recordset
            Dim Sql As String
            With rsCM
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' This works from the stored items, not from the grid, so only saved rows are
            ' repriced.
            Sql = "SELECT CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_CME FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Codigo_Numerico(ed_Lancamento.Text)

            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rsCM, Sql)

            Sql = String.Empty

            If rsCM.RecordCount > 0 Then
                Do While Not rsCM.EOF
                    ' Average cost is fetched per material and branch. The comma is replaced with
                    ' a dot so the value reads as a decimal number in the SQL.
                    CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO_ITENS SET VL_UNITARIO = " & Replace(Funcoes.Busca_CustoMedio(rsCM.Fields("CD_MATERIAL").Value, frm_Notas_Faturamento.ed_Filial.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & rsCM.Fields("CD_LANCAMENTO").Value & " AND CD_ITEM =" & rsCM.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & rsCM.Fields("CD_MATERIAL").Value)
                    ' The total is rebuilt from the new unit price, and then the item's taxes are
                    ' recalculated by the stored procedure.
                    CnBanco.Execute("UPDATE TBL_NOTAS_FATURAMENTO_ITENS SET VL_TOTAL = VL_UNITARIO * NR_QUANTIDADE WHERE CD_LANCAMENTO = " & rsCM.Fields("CD_LANCAMENTO").Value & " AND CD_ITEM =" & rsCM.Fields("CD_ITEM").Value & " AND CD_MATERIAL = " & rsCM.Fields("CD_MATERIAL").Value)
                    CnBanco.Execute(" SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO " & Codigo_Numerico(ed_Lancamento.Text) & " , " & rsCM.Fields("CD_ITEM").Value & ", " & rsCM.Fields("CD_CME").Value & ", " & rsCM.Fields("CD_MATERIAL").Value)
                    rsCM.MoveNext()
                Loop
                ' GravarMD5 runs only after items were actually updated, over every row of the
                ' document.
                GravarMD5(String.Format("CD_LANCAMENTO = {0}", Codigo_Numerico(ed_Lancamento.Text)), "TBL_NOTAS_FATURAMENTO_ITENS", "")
            End If

            rsCM.Close()

            rsCM = Nothing

            ' The document totals are recalculated after all items, and the volume count
            ' afterwards.
            CnBanco.Execute("SP_TOTAL_NOTAS_FATURAMENTO " & Codigo_Numerico(ed_Lancamento.Text))
            ' RECEBER QUANTIDADE DE VOLUMES...
            CnBanco.Execute("SP_CALCULA_VOLUMES_NOTAS_FATURAMENTO " & Codigo_Numerico(ed_Lancamento.Text) & " , " & Codigo_Empresa)

            ' Localizar repositions on the current item, or on item 1 when there is no numeric
            ' item.
            If IsNumeric(ed_Item.Text) Then
                'LOCALIZA ULTIMA OCORRENCIA...
                Codigo_Pesquisado = ed_Item.Text
            Else
                'LOCALIZA ULTIMA OCORRENCIA...
                Codigo_Pesquisado = 1
            End If
            Localizar()

            Carrega_Totais_Itens()

        Catch EX As Exception
            Trata_Erros(EX.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Normalises a numeric text through Long, so "007" becomes "7". CLng rounds fractions, and
    ''' non-numeric text throws an exception that the callers' Catch blocks report.
    ''' </summary>
    Private Function Codigo_Numerico(ByVal Valor As String) As String
        Return CStr(CLng(Valor))
    End Function

End Class
