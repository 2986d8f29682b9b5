' Loads one line of the quote whose code is in lbl_Cod (line number in Codigo_Pesquisado) into the
' item-editing controls of the form. Localizar_Itens first checks the X_SERVICO flag of the
' material typed in txt_Produto. It then reads the row into the shared recordset TbItens from
' either the goods-item view or the services view and copies each column into its control. For
' goods it also looks up the minimum sale price and available stock and re-runs the promotion
' check. It ends by formatting the fields and snapshotting the screen into the current and
' previous item arrays, with Texto_Sql and Codigo_Material_Sql building the literals for the
' product filters.
Imports ADODB
Imports Componentes.MyMessageBox
Imports MRG.Controls.UI
Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub Localizar_Itens()
        Try
            ' A zero Codigo_Pesquisado means no line is selected, so the method returns before
            ' touching the status bar, the loading overlay or any control.
            If Codigo_Pesquisado = 0 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status bar repaint before the blocking database calls that follow.
            Application.DoEvents()
            Loading_Inicia()

            Dim Sql As String = ""

            ' The material's X_SERVICO flag chooses the branch: False reads the goods view, True
            ' reads the services view. If CBool cannot convert the returned value, the exception
            ' lands in the outer Catch and nothing is loaded.
            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_SERVICO", "TBL_MATERIAIS", "CD_MATERIAL = " & Codigo_Material_Sql(txt_Produto.Text), "", "", False)) Then


                With TbItens
                    ' TbItens is a form-level recordset reused on every call, so it must be closed
                    ' before Abrir_RecordSet opens it with the new query.
                    If .State = ObjectStateEnum.adStateOpen Then .Close()

                    ' ISNULL turns missing surcharge values into 0, so the IsNumeric checks below
                    ' always pass for these two columns and the surcharge boxes are overwritten
                    ' with zero rather than keeping the previous item's values.
                    Sql = "SELECT CD_ID, CD_ITEM, CD_USUARIO, CD_USUARIOAT, CD_NOME_PROMOCAO, DT_INICIO_PROMOCAO, DT_FIM_PROMOCAO, " &
                  "CD_TABELA_PRECO_ENTIDADE, CD_TABELA_PRECO, DS_TABELA_PRECO, CD_MATERIAL, CD_TIPO_EMBALAGEM, DS_TIPO_EMBALAGEM, VL_CUSTO_DIGITADO, NR_QUANTIDADE, " &
                  "VL_UNITARIO, VL_TOTAL, VL_DESCONTO, PR_DESCONTO, PR_COMISSAO, DT_CADASTRO, DT_ATUALIZACAO, DS_MOTIVO_VL_UNITARIO, DS_LOGIN, DS_LOGINAT, " &
                  "DS_UNIDADE, DS_MATERIAL, X_PROMOCAO, X_CANCELADO, CD_ALMOXARIFADO, " &
                  "NR_INDICADOR_DESCONTO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO, NR_METRO_QUADRADO_MINIMO, DS_DESCONTO_CASCATA,ISNULL(VL_ACRESCIMO,0) AS VL_ACRESCIMO,ISNULL(PR_ACRESCIMO,0) AS PR_ACRESCIMO " &
                  "FROM DBO.SEL_ORCAMENTOS_ITENS " &
                  "WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"

                    ' Each failed open is handed to Get_DeadLock with the message and the SQL. The
                    ' loop repeats only while that returns True, and both a successful open and a
                    ' False answer leave it.
                    Do
                        Try
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbItens, Sql)
                            Exit Do
                        Catch ex As Exception
                            If Not Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message & vbCrLf & "Comando: " & Sql) Then
                                Exit Do
                            End If
                        End Try
                    Loop

                    ' Clearing the selected line number means a later call with no new selection
                    ' stops at the zero check above.
                    Codigo_Pesquisado = 0
                    Sql = String.Empty


                    ' Every copy below is guarded by IsNumeric, IsDate or IsDBNull, so a NULL
                    ' column leaves whatever text the control already showed.
                    If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value

                    If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value

                    If IsNumeric(.Fields("CD_MATERIAL").Value) Then txt_Produto.Text = .Fields("CD_MATERIAL").Value

                    If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrQuantidade.Text = .Fields("NR_QUANTIDADE").Value

                    If IsNumeric(.Fields("VL_UNITARIO").Value) Then txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value

                    If IsNumeric(.Fields("VL_TOTAL").Value) Then ed_VlTotal.Text = .Fields("VL_TOTAL").Value

                    If IsNumeric(.Fields("VL_DESCONTO").Value) Then txt_VlDesconto_Item.Text = .Fields("VL_DESCONTO").Value

                    If IsNumeric(.Fields("PR_DESCONTO").Value) Then txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                    If IsNumeric(.Fields("PR_ACRESCIMO").Value) Then txtPercentualAcrescimo.Text = .Fields("PR_ACRESCIMO").Value

                    If IsNumeric(.Fields("VL_ACRESCIMO").Value) Then txtValorAcrescimo.Text = .Fields("VL_ACRESCIMO").Value

                    If IsNumeric(.Fields("VL_CUSTO_DIGITADO").Value) Then txt_VlCusto.Text = .Fields("VL_CUSTO_DIGITADO").Value

                    If IsNumeric(.Fields("PR_COMISSAO").Value) Then txt_PrComissao.Text = .Fields("PR_COMISSAO").Value

                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value

                    ' This goes into a form field rather than a control, so it feeds later
                    ' price-table validation without being displayed.
                    If IsNumeric(.Fields("CD_TABELA_PRECO_ENTIDADE").Value) Then Cod_Tabela_Preco_Validar = .Fields("CD_TABELA_PRECO_ENTIDADE").Value

                    If IsNumeric(.Fields("CD_TIPO_EMBALAGEM").Value) Then txt_Tipo_Embalagem.Text = .Fields("CD_TIPO_EMBALAGEM").Value

                    If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value

                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value


                    ' The reason box and its label appear only when the row stores a reason;
                    ' otherwise the box is cleared and both are hidden.
                    If Not IsDBNull(.Fields("DS_MOTIVO_VL_UNITARIO").Value) Then
                        txt_Motivo_VlUnitario.Text = .Fields("DS_MOTIVO_VL_UNITARIO").Value
                        txt_Motivo_VlUnitario.Visible = True
                        lab_Motivo_VlUnitario.Visible = True
                    Else
                        txt_Motivo_VlUnitario.Text = ""
                        txt_Motivo_VlUnitario.Visible = False
                        lab_Motivo_VlUnitario.Visible = False
                    End If

                    Nr_Indicador_Desconto = .Fields("NR_INDICADOR_DESCONTO").Value

                    ' There is no Else here, so a NULL cascade-discount description keeps the
                    ' label's earlier text.
                    If Not IsDBNull(.Fields("DS_DESCONTO_CASCATA").Value) Then
                        lbl_PrDesconto_Cascata_Item.Text = .Fields("DS_DESCONTO_CASCATA").Value
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    Application.DoEvents()

                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value

                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value

                    If Not IsDBNull(.Fields("DS_UNIDADE").Value) Then lbl_Unidade.Text = .Fields("DS_UNIDADE").Value

                    If Not IsDBNull(.Fields("DS_MATERIAL").Value) Then lbl_Produto.Text = .Fields("DS_MATERIAL").Value

                    If Not IsDBNull(.Fields("DS_TABELA_PRECO").Value) Then label39.Text = "Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value

                    If Not IsDBNull(.Fields("DS_TIPO_EMBALAGEM").Value) Then lbl_Tipo_Embalagem.Text = .Fields("DS_TIPO_EMBALAGEM").Value

                    If IsNumeric(.Fields("NR_ALTURA_ITEM").Value) Then lbl_NrAltura.Text = .Fields("NR_ALTURA_ITEM").Value

                    If IsNumeric(.Fields("NR_LARGURA_ITEM").Value) Then lbl_NrLargura.Text = .Fields("NR_LARGURA_ITEM").Value

                    If IsNumeric(.Fields("VL_M2").Value) Then lbl_NrMetro_Quadrado.Text = .Fields("VL_M2").Value

                    If IsNumeric(.Fields("VL_M2_CALCULADO").Value) Then lbl_NrMetro_Quadrado_Calculado.Text = .Fields("VL_M2_CALCULADO").Value

                    If IsNumeric(.Fields("NR_METRO_QUADRADO_MINIMO").Value) Then Nr_Metro_Quadrado_Minimo_Produto = .Fields("NR_METRO_QUADRADO_MINIMO").Value

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Valor de Venda Mínimo."
                    Application.DoEvents()

                    ' txt_Produto has just been set from CD_MATERIAL, and the filter matches it as
                    ' either a material code or a barcode, with Codigo_Material_Sql and Texto_Sql
                    ' producing the two literals.
                    Dim Vl_Minimo_Venda As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "VL_MINIMO_VENDA", "TBL_MATERIAIS", "(CD_MATERIAL = " & Codigo_Material_Sql(txt_Produto.Text) & " OR CD_CODBARRA = " & Texto_Sql(txt_Produto.Text) & ")", "", "", False)

                    frm_Principal.st_Status.Text = "Aguarde... Buscando Estoque Disponível."
                    Application.DoEvents()

                    Dim Nr_Estoque_Disponivel As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_ESTOQUE_DISPONIVEL", "SEL_MATERIAIS_ESTOQUE", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & " AND (CD_MATERIAL = " & Codigo_Material_Sql(txt_Produto.Text) & " OR CD_CODBARRA = " & Texto_Sql(txt_Produto.Text) & ")", "", "", False)
                    ' An empty result, meaning no stock row for this company and branch, becomes
                    ' "0" so the CDbl below receives a number.
                    If Nr_Estoque_Disponivel = "" Then Nr_Estoque_Disponivel = "0"

                    ' The minimum price is shown with five decimals, for example 12.5 becomes
                    ' "12.50000". Stock uses the "Standard" format with two decimals and group
                    ' separators from the current culture, for example 1234.5 becomes "1,234.50"
                    ' under an English culture.
                    lbl_Estoque.Text = "Vl. Mín. Venda: " & Format(CDbl(Vl_Minimo_Venda), "#,#####0.00000") & " Estoq. Atual: " & Format(CDbl(Nr_Estoque_Disponivel), "Standard")

                    ' Runs after txt_VlUnitario has been filled from the row. It passes the
                    ' on-screen payment form and issue date along with the promotion fields of the
                    ' form.
                    Get_Produto_Promocao(Me, False, txt_Produto.Text, txt_FrPagto.Text, txt_DtEmissao.Text, txt_VlUnitario, X_Produto_Promocao, Ds_Mensagem_Promocao, Pr_Maximo_Desconto_Promocao, False, Promocao)

                End With
            Else
                With TbItens
                    If .State = ObjectStateEnum.adStateOpen Then .Close()

                    ' The services view has no surcharge, packing, cascade-discount or reason
                    ' columns, so those controls are not updated in this branch.
                    Sql = "SELECT CD_ORCAMENTO, CD_ID, CD_USUARIO, CD_USUARIOAT, CD_TABELA_PRECO_ENTIDADE, CD_TABELA_PRECO, DS_TABELA_PRECO, CD_CME, DS_CME, CD_ITEM, " &
                  "CD_SERVICO, DS_SERVICO, DS_UNIDADE, DS_LOGIN, DS_LOGINAT, VL_CUSTO_DIGITADO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ISS, " &
                  "PR_COMISSAO, DT_CADASTRO, DT_ATUALIZACAO, NR_ALTURA_ITEM, NR_LARGURA_ITEM, VL_M2, VL_M2_CALCULADO, NR_METRO_QUADRADO_MINIMO, VL_DESCONTO, PR_DESCONTO " &
                  "FROM DBO.SEL_ORCAMENTOS_SERVICOS " &
                  "WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"

                    ' This branch opens the recordset once with no deadlock retry, so any failure
                    ' goes straight to the outer Catch.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbItens, Sql)

                    Codigo_Pesquisado = 0
                    Sql = String.Empty

                    If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value

                    If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value

                    ' The service code goes into the same txt_Produto box that holds material
                    ' codes in the goods branch.
                    If IsNumeric(.Fields("CD_SERVICO").Value) Then txt_Produto.Text = .Fields("CD_SERVICO").Value

                    If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrQuantidade.Text = .Fields("NR_QUANTIDADE").Value

                    If IsNumeric(.Fields("VL_UNITARIO").Value) Then txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value

                    If IsNumeric(.Fields("VL_TOTAL").Value) Then ed_VlTotal.Text = .Fields("VL_TOTAL").Value

                    If IsNumeric(.Fields("VL_CUSTO_DIGITADO").Value) Then txt_VlCusto.Text = .Fields("VL_CUSTO_DIGITADO").Value

                    If IsNumeric(.Fields("PR_COMISSAO").Value) Then txt_PrComissao.Text = .Fields("PR_COMISSAO").Value

                    If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value

                    If IsNumeric(.Fields("CD_TABELA_PRECO_ENTIDADE").Value) Then Cod_Tabela_Preco_Validar = .Fields("CD_TABELA_PRECO_ENTIDADE").Value

                    If IsNumeric(.Fields("VL_DESCONTO").Value) Then txt_VlDesconto_Item.Text = .Fields("VL_DESCONTO").Value

                    If IsNumeric(.Fields("PR_DESCONTO").Value) Then txt_PrDesconto_Item.Text = .Fields("PR_DESCONTO").Value

                    If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value

                    If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                    Application.DoEvents()

                    If IsNumeric(.Fields("NR_ALTURA_ITEM").Value) Then lbl_NrAltura.Text = .Fields("NR_ALTURA_ITEM").Value

                    If IsNumeric(.Fields("NR_LARGURA_ITEM").Value) Then lbl_NrLargura.Text = .Fields("NR_LARGURA_ITEM").Value

                    If IsNumeric(.Fields("VL_M2").Value) Then lbl_NrMetro_Quadrado.Text = .Fields("VL_M2").Value

                    If IsNumeric(.Fields("VL_M2_CALCULADO").Value) Then lbl_NrMetro_Quadrado_Calculado.Text = .Fields("VL_M2_CALCULADO").Value

                    If IsNumeric(.Fields("NR_METRO_QUADRADO_MINIMO").Value) Then Nr_Metro_Quadrado_Minimo_Produto = .Fields("NR_METRO_QUADRADO_MINIMO").Value

                    If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value

                    If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value

                    If Not IsDBNull(.Fields("DS_SERVICO").Value) Then lbl_Produto.Text = .Fields("DS_SERVICO").Value

                    If Not IsDBNull(.Fields("DS_UNIDADE").Value) Then lbl_Unidade.Text = .Fields("DS_UNIDADE").Value

                    If Not IsDBNull(.Fields("DS_TABELA_PRECO").Value) Then label39.Text = "Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value

                End With
            End If

            Loading_Fim()

            ' Focus is moved only if the product box is enabled, so txt_DescCampo below may
            ' capture the text of a different active control.
            If txt_Produto.Enabled Then txt_Produto.Focus()

            ' Records the text of whichever control now has focus.
            If Me.ActiveControl IsNot Nothing Then txt_DescCampo = Me.ActiveControl.Text

            frm_Principal.ErrorProvider.Clear()
            Formata_Campos()

            ' Arrays are reference types, so after the two assignments below both variables point
            ' to the same array returned by Carrega_Vetor_Dados_Tela. An in-place change through
            ' one is then visible through the other until either is reassigned.
            ReDim Vetor_Dados_Atual_Itens(0)
            ReDim Vetor_Dados_Anterior_Itens(0)

            ' Snapshots the loaded screen values, so both arrays describe the item exactly as read
            ' from the database.
            Vetor_Dados_Atual_Itens = Carrega_Vetor_Dados_Tela(Me)
            Vetor_Dados_Anterior_Itens = Vetor_Dados_Atual_Itens

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any exception in the method, including a failed CBool or recordset open, is reported
            ' through Trata_Erros with the method name appended.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Doubles each single quote and wraps the result in quotes, for example D'agua becomes
    ''' 'D''agua'. Nothing is treated as an empty string and becomes two quotes.
    ''' </summary>
    Private Function Texto_Sql(ByVal Valor As String) As String
        Return "'" & If(Valor, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' A value that parses as Long is emitted unquoted with invariant-culture digits, for example "
    ''' 123 " becomes 123 and "-5" becomes -5. Anything else, such as "789A" or a digit string too
    ''' long for Long, is passed to Texto_Sql and emitted as a quoted string, so the same filter can
    ''' match a numeric code or a barcode.
    ''' </summary>
    Private Function Codigo_Material_Sql(ByVal Valor As String) As String
        Dim Numero As Long
        If Long.TryParse(If(Valor, "").Trim(), Numero) Then Return Numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Return Texto_Sql(Valor)
    End Function


End Class
