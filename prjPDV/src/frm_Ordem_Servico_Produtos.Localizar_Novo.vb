' Loads one service-order item into the form, clears the form for a new item, and refreshes the
' order's header and totals through ADODB recordsets. Localizar reads the item named by
' Variaveis.Codigo_Pesquisado for the order in ed_Ordem and fills the controls. It then calls
' Carrega_Dados_Cabecalho and Carrega_Totais_Itens in that order, and the totals step also reloads
' the grid and reformats the fields. Novo clears the form but carries the previous item's
' technician, department and subdepartment over. Each method sends errors to
' Procedures.Trata_Erros with its own name.
Imports ADODB

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    Private Sub Localizar()

        Try

            ' With no item chosen, nothing is loaded and the form is left as it is.
            If Variaveis.Codigo_Pesquisado = 0 Then Exit Sub

            Procedures.Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            ' DoEvents lets the status text paint before the query blocks the UI thread.
            Application.DoEvents()
            Procedures.Loading_Inicia()

            Dim SQL_Localizar As String = Nothing

            ' An ADO recordset must be closed before it can be opened again, so an open one (State
            ' 1) is closed first.
            With TbOrdem_ServicoItens : If .State = 1 Then .Close()

                ' The item is found by order number plus item number. If ed_Ordem does not hold a
                ' number, CLng throws and control goes to the Catch.
                SQL_Localizar = "SELECT * FROM DBO.SEL_ORDEM_SERVICO_ITENS WHERE (CD_ORDEM = " & CLng(ed_Ordem.Text) & ") AND (CD_ITEM = " & Variaveis.Codigo_Pesquisado & ")"

                .Open(SQL_Localizar, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

            End With

            ' The chosen code is used only once: it is cleared as soon as the query is open, so
            ' another call without a new choice exits at the first check.
            Variaveis.Codigo_Pesquisado = Nothing : SQL_Localizar = String.Empty

            With TbOrdem_ServicoItens

                ' When no row matches, the buttons and loading indicator are reset before leaving,
                ' so the form does not stay in the loading state.
                If .RecordCount <= 0 Then
                    Controla_Botoes(4)
                    Procedures.Loading_Fim()
                    Exit Sub
                End If

                ' Each column is copied only when it passes its IsNumeric, IsDate or IsDBNull
                ' test. A null column is skipped, and its control keeps the value it had after
                ' Type_Cast.
                If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value
                If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value
                If IsNumeric(.Fields("CD_MATERIAL").Value) Then txt_Produto.Text = .Fields("CD_MATERIAL").Value
                If IsNumeric(.Fields("CD_TECNICO").Value) Then txt_Tecnico.Text = .Fields("CD_TECNICO").Value
                If IsNumeric(.Fields("CD_MARCA").Value) Then txt_Marca.Text = .Fields("CD_MARCA").Value
                If IsNumeric(.Fields("CD_MODELO").Value) Then txt_Modelo.Text = .Fields("CD_MODELO").Value
                If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                If IsNumeric(.Fields("VL_UNITARIO").Value) Then txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                If IsNumeric(.Fields("VL_TOTAL").Value) Then ed_VlTotal.Text = .Fields("VL_TOTAL").Value
                If IsNumeric(.Fields("VL_DESCONTO").Value) Then txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                If IsNumeric(.Fields("PR_DESCONTO").Value) Then txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value
                If IsNumeric(.Fields("PR_COMISSAO").Value) Then txt_PrComissao.Text = .Fields("PR_COMISSAO").Value
                If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                If IsNumeric(.Fields("CD_TABELA_PRECO_ENTIDADE").Value) Then Cod_Tabela_Preco_Validar = .Fields("CD_TABELA_PRECO_ENTIDADE").Value
                If IsNumeric(.Fields("VL_UNITARIO_MOEDA").Value) Then txt_Vl_Unitario_Moeda.Text = .Fields("VL_UNITARIO_MOEDA").Value
                If IsNumeric(.Fields("VL_TOTAL_MOEDA").Value) Then ed_Vl_Total_Item_Moeda.Text = .Fields("VL_TOTAL_MOEDA").Value
                If IsNumeric(.Fields("CD_DEPARTAMENTO").Value) Then txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                If IsNumeric(.Fields("CD_SUBDEPARTAMENTO").Value) Then txt_SubDepartamento.Text = .Fields("CD_SUBDEPARTAMENTO").Value
                If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
                If IsDate(.Fields("DT_ENTREGA").Value) Then txt_DtEntrega.Text = .Fields("DT_ENTREGA").Value
                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                ' The reason for the unit price is shown only when one was stored. Otherwise its
                ' text box and label are emptied and hidden, so a reason from an item loaded
                ' earlier does not stay on screen.
                If Not IsDBNull(.Fields("DS_MOTIVO_VL_UNITARIO").Value) Then
                    txt_Motivo_VlUnitario.Text = .Fields("DS_MOTIVO_VL_UNITARIO").Value
                    txt_Motivo_VlUnitario.Visible = True
                    lab_Motivo_VlUnitario.Visible = True
                Else
                    txt_Motivo_VlUnitario.Text = ""
                    txt_Motivo_VlUnitario.Visible = False
                    lab_Motivo_VlUnitario.Visible = False
                End If

                If IsNumeric(.Fields("VL_UNITARIO_MOEDA").Value) Then txt_Vl_Unitario_Moeda.Text = .Fields("VL_UNITARIO_MOEDA").Value

                If IsNumeric(.Fields("VL_TOTAL_MOEDA").Value) Then ed_Vl_Total_Item_Moeda.Text = .Fields("VL_TOTAL_MOEDA").Value

                ' This status update goes to the form's own status bar, while the start and end
                ' messages go to frm_Principal's.
                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents

                If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                If Not IsDBNull(.Fields("DS_MATERIAL").Value) Then lbl_Produto.Text = .Fields("DS_MATERIAL").Value
                If Not IsDBNull(.Fields("DS_TECNICO").Value) Then lbl_Tecnico.Text = .Fields("DS_TECNICO").Value
                If Not IsDBNull(.Fields("DS_MODELO").Value) Then lbl_Modelo.Text = .Fields("DS_MODELO").Value
                If Not IsDBNull(.Fields("DS_MARCA").Value) Then lbl_Marca.Text = .Fields("DS_MARCA").Value
                If Not IsDBNull(.Fields("DS_UNIDADE").Value) Then lbl_Unidade.Text = .Fields("DS_UNIDADE").Value
                ' The price-table name is shown with a fixed caption in front of it, unlike the
                ' other description labels.
                If Not IsDBNull(.Fields("DS_TABELA_PRECO").Value) Then lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value
                If Not IsDBNull(.Fields("DS_DEPARTAMENTO").Value) Then lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                If Not IsDBNull(.Fields("DS_SUBDEPARTAMENTO").Value) Then lbl_SubDepartamento.Text = .Fields("DS_SUBDEPARTAMENTO").Value
            End With

            ' The header is loaded after the item fields. When the form was opened from
            ' frm_Ordem_Servico, the header load writes the order's quotation into the unit
            ' currency value, so the value read from the item is kept and put back afterwards.
            Dim Vl_Unitario_Moeda_Temp As String = txt_Vl_Unitario_Moeda.Text
            Carrega_Dados_Cabecalho()
            txt_Vl_Unitario_Moeda.Text = Vl_Unitario_Moeda_Temp
            Carrega_Totais_Itens()

            Controla_Botoes(4)
            frm_Principal.st_Status.Text = "Pronto."
            Procedures.Loading_Fim()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Novo(ByVal Comando As Byte)

        Try

            ' A new item is refused only when the form was opened from frm_Ordem_Servico and that
            ' order's status text is "2". The method then returns before any status message is
            ' shown.
            If frm_Chamou_Item = "frm_Ordem_Servico" Then
                If frm_Ordem_Servico.ed_Status.Text = "2" Then ' 2 = Cancelado
                    Exit Sub
                End If
            End If

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            '1 - O parametro Command foi acrescentado para validar quando ao chamar o Botão Novo, ja exista um registro ativo para ser Gravado.

            If Comando = 0 Then

                ' Comando 0 is the button path. It does nothing when Novo is disabled, and it
                ' offers to save first when Editar is disabled.
                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Gravar(Nothing)
                    End If
                End If
            End If

            ' Comando 2 also closes the item recordset. Any other value except 0 skips both checks
            ' and goes straight to clearing the form.
            If Comando = 2 Then
                With TbOrdem_ServicoItens
                    If .State = 1 Then .Close()
                End With
            End If

            ' The technician, department and subdepartment are saved before the form is cleared,
            ' so consecutive items can share them. For example, a technician code of "15" is put
            ' back, while a blank code is not.
            Dim Cod_Funcionario_Temp As String = txt_Tecnico.Text
            Dim Ds_Funcionario_Temp As String = lbl_Tecnico.Text

            Dim Cod_Departamento_Temp As String = txt_Departamento.Text
            Dim Ds_Departamento_Tem As String = lbl_Departamento.Text

            Dim Cod_SubDepartamento_Temp As String = txt_SubDepartamento.Text
            Dim Ds_SubDepartamento_Tem As String = lbl_SubDepartamento.Text

            Procedures.Type_Cast(Me)
            Formata_Campos()

            Controla_Botoes(1)

            ' Each saved pair is restored only when its code is numeric, so an empty or typed-over
            ' code leaves the field as cleared.
            If IsNumeric(Cod_Departamento_Temp) Then
                txt_Departamento.Text = Cod_Departamento_Temp
                lbl_Departamento.Text = Ds_Departamento_Tem
            End If

            If IsNumeric(Cod_SubDepartamento_Temp) Then
                txt_SubDepartamento.Text = Cod_SubDepartamento_Temp
                lbl_SubDepartamento.Text = Ds_SubDepartamento_Tem
            End If

            If IsNumeric(Cod_Funcionario_Temp) Then
                txt_Tecnico.Text = Cod_Funcionario_Temp
                lbl_Tecnico.Text = Ds_Funcionario_Temp
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Carrega_Dados_Cabecalho()

        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            ' Header fields are copied only when the caller is frm_Ordem_Servico. From any other
            ' caller they are left untouched.
            If frm_Chamou_Item = "frm_Ordem_Servico" Then

                ed_Ordem.Text = frm_Ordem_Servico.lbl_Cod.Text
                ed_Fornecedor.Text = frm_Ordem_Servico.txt_Cliente.Text
                lbl_Fornecedor.Text = frm_Ordem_Servico.txt_Cliente_Digitado.Text
                txt_Vl_Unitario_Moeda.Text = frm_Ordem_Servico.txt_VlCotacao.Text

            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub Carrega_Totais_Itens()

        Try

            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()

            ' An empty Source means the totals recordset has never been opened. After the first
            ' open, the stored query is reused, so its order number is the one in ed_Ordem at that
            ' first call.
            If TbOrdem_Servico_Total.Source = "" Then

                With TbOrdem_Servico_Total : If .State = 1 Then .Close()

                    ' ISNULL makes an order with no items return 0 and 0 instead of nulls. COUNT
                    ' counts item rows, not quantities: two items totalling 10.00 and 5.50 give 2
                    ' and 15.50.
                    Dim SQL_Total As String = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS  " &
                                              "FROM DBO.TBL_ORDEM_SERVICO_ITENS " &
                                              "WHERE (CD_ORDEM = " & CLng(ed_Ordem.Text) & ")"

                    Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbOrdem_Servico_Total, SQL_Total)

                    SQL_Total = String.Empty

                End With
            End If

            With TbOrdem_Servico_Total
                ' Requery runs the stored query again on every call, including the one that just
                ' opened it, so the totals reflect items saved since the last load.
                .Requery()
                ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
            End With

            ' The grid reload and field formatting come after the totals, so formatting also
            ' applies to the two total boxes just filled.
            Carrega_Grid_Itens()
            Formata_Campos()

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
