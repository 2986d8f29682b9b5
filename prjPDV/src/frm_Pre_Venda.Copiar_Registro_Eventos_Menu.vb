' Loads a customer's default sales settings into the pre-sale form, copies a whole pre-sale with
' its items inside a database transaction, and routes keyboard shortcuts and toolbar buttons to
' the form's actions. The buttons do not act directly: each one sends the keystroke mapped to its
' action code through SendKeys, so the KeyDown handler is the single dispatcher for both paths.
' Before save, edit, delete or cancel, the handler looks up a fiscal coupon number in TBL_PDV for
' the loaded pre-sale and, when one exists, reloads the record and stops. State is shared through
' the ADODB connection CnBanco, Codigo_Pesquisado (set just before Localizar is called), and the
' form-level recordsets released on close. Every method here sends exceptions to Trata_Erros
' together with its own method name.
Imports ADODB

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    'FUNÇÃO REFERENTE A PROCEDURES
    Private Sub Get_Dados_Padrao_Cliente()
        ' Fills carteira, payment form and seller from SEL_CLIENTES for the customer in
        ' txt_Cliente. Numeric values from the entity configuration then override those, and
        ' payment and carteira pass through the authorization helpers. Last, X_Usa_Desconto_Valor
        ' is set from the payment form's discount rows. The steps run in that order, so each later
        ' source overwrites what the earlier one wrote.
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados Padrão."
            ' DoEvents lets the status bar repaint before the blocking queries run on the UI
            ' thread.
            Application.DoEvents()

            ' A client-side cursor makes RecordCount return the real row count; an ADO server-side
            ' forward-only cursor reports -1, which would make the > 0 test below fail.
            Dim TbCliente As New ADODB.Recordset
            With TbCliente
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            'BUSCA DADOS PADRÕES DO CLIENTE
            Dim ComandoSQL As String
            ' CLng runs before any query, so empty or non-numeric customer text such as "abc"
            ' throws here, ends in the Catch, and leaves every field as it was.
            ComandoSQL = "SELECT CD_FRETE, CD_CARTEIRA, DS_CARTEIRA, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_TRANSPORTADOR, CD_TRANSPORTADOR_REDESPACHO, CD_VENDEDOR FROM DBO.SEL_CLIENTES WHERE CD_ENTIDADE  = " & CLng(txt_Cliente.Text)
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCliente, ComandoSQL)
            ComandoSQL = String.Empty

            ' When the customer has no row, nothing in this block runs, so values from a
            ' previously loaded customer stay until the configuration step below may replace them.
            If TbCliente.RecordCount > 0 Then

                'CARREGA CARTEIRA
                If IsNumeric(TbCliente.Fields("CD_CARTEIRA").Value) = True Then
                    ' IsNumeric rejects DBNull as well as text, so a null carteira clears the box
                    ' instead of raising a conversion error.
                    txt_Carteira.Text = TbCliente.Fields("CD_CARTEIRA").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
                Else
                    txt_Carteira.Text = ""
                End If

                'CARREGA FRETE
                If IsNumeric(TbCliente.Fields("CD_TRANSPORTADOR_REDESPACHO").Value) = True Then
                    ' The redespacho carrier is kept in a form field rather than a control; it
                    ' becomes an empty string when the column is null or not numeric.
                    Cd_Transportador_Redespacho = TbCliente.Fields("CD_TRANSPORTADOR_REDESPACHO").Value
                Else
                    Cd_Transportador_Redespacho = String.Empty
                End If

                'CARREGA FORMA PAGAMENTO
                If IsNumeric(TbCliente.Fields("CD_FORMA_PAGAMENTO").Value) = True Then
                    txt_FrPagto.Text = TbCliente.Fields("CD_FORMA_PAGAMENTO").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")
                Else
                    txt_FrPagto.Text = ""
                End If

                'CARREGA VENDEDOR
                If IsNumeric(TbCliente.Fields("CD_VENDEDOR").Value) = True Then
                    ' The seller-name lookup runs only inside this numeric branch, so the code
                    ' concatenated into its WHERE clause is always a number.
                    txt_Vendedor.Text = TbCliente.Fields("CD_VENDEDOR").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")

                    Dim TbVendedor As New ADODB.Recordset
                    With TbVendedor
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With

                    'BUSCA DS_NOME VENDEDOR
                    ComandoSQL = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbVendedor, ComandoSQL)
                    ComandoSQL = String.Empty

                    ' If no entity matches the seller code, lbl_Vendedor keeps whatever text it
                    ' had before.
                    If TbVendedor.RecordCount > 0 Then
                        lbl_Vendedor.Text = TbVendedor.Fields("DS_ENTIDADE").Value
                    End If

                    ' The nested recordset is closed and released here, while the customer
                    ' recordset is still open and used below.
                    TbVendedor.Close()
                    TbVendedor = Nothing
                Else
                    txt_Vendedor.Text = ""
                End If

                'CARREGA DESCRIÇÃO CARTEIRA
                If IsDBNull(TbCliente.Fields("DS_CARTEIRA").Value) = False Then
                    lbl_Carteira.Text = TbCliente.Fields("DS_CARTEIRA").Value
                Else
                    lbl_Carteira.Text = ""
                End If

                'CARREGA DESCRIÇÃO FORMA DE PAGAMENTO
                If IsDBNull(TbCliente.Fields("DS_FORMA_PAGAMENTO").Value) = False Then
                    lbl_FrPagto.Text = TbCliente.Fields("DS_FORMA_PAGAMENTO").Value
                Else
                    lbl_FrPagto.Text = ""
                End If
            End If

            ' The customer recordset is closed only after both descriptions have been read from
            ' it.
            TbCliente.Close()
            TbCliente = Nothing

            'CONFIGURAÇÕES PADRÃO DA ENTIDADE
            Dim TbFrt As DataSet
            TbFrt = New DataSet
            ' The DataSet returned by Get_Configuracoes_Padrao_Entidade replaces the empty one
            ' created above. For example, if the customer row gave carteira 3 and the
            ' configuration gives 7, the box ends with 7 and the label with the configuration's
            ' DS_CARTEIRA.
            TbFrt = Get_Configuracoes_Padrao_Entidade(txt_Cliente.Text)
            ' Both guards skip the override when no table or no row comes back; only the first row
            ' is ever read.
            If TbFrt.Tables.Count > 0 Then
                If TbFrt.Tables(0).Rows.Count > 0 Then
                    ' Each code overrides its box and label together, and only when it is numeric,
                    ' so a null configuration value keeps the customer's default.
                    If IsNumeric(TbFrt.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString) = True Then
                        txt_Carteira.Text = TbFrt.Tables(0).Rows(0).Item("CD_CARTEIRA").ToString
                        lbl_Carteira.Text = TbFrt.Tables(0).Rows(0).Item("DS_CARTEIRA").ToString
                    End If
                    If IsNumeric(TbFrt.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString) = True Then
                        txt_FrPagto.Text = TbFrt.Tables(0).Rows(0).Item("CD_FORMA_PAGAMENTO").ToString
                        lbl_FrPagto.Text = TbFrt.Tables(0).Rows(0).Item("DS_FORMA_PAGAMENTO").ToString
                    End If
                    If IsNumeric(TbFrt.Tables(0).Rows(0).Item("CD_VENDEDOR").ToString) = True Then
                        txt_Vendedor.Text = TbFrt.Tables(0).Rows(0).Item("CD_VENDEDOR").ToString
                        lbl_Vendedor.Text = TbFrt.Tables(0).Rows(0).Item("DS_VENDEDOR").ToString
                    End If
                End If
            End If
            TbFrt = Nothing

            'FORMA DE PAGAMENTO AUTORIZADA
            lbl_FrPagto.Text = Get_Forma_Pagamento_Autorizada(txt_FrPagto, lbl_FrPagto.Text, txt_Cliente.Text)
            'CARTEIRA AUTORIZADA
            lbl_Carteira.Text = Get_Carteira_Autorizada(txt_Carteira, lbl_Carteira.Text, txt_Cliente.Text)

            'VERIFICA SE FORMA PAGAMENTO POSSUI DESCONTO VALOR A VISTA
            If IsNumeric(txt_FrPagto.Text) = True Then
                ' Any discount row for the payment form turns the cash-value discount on. When
                ' txt_FrPagto is not numeric, this block is skipped and X_Usa_Desconto_Valor keeps
                ' its previous value.
                Dim X_Qt_Findes As Long = Busca_Count("TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS", "CD_FORMA_PAGAMENTO = " & txt_FrPagto.Text)
                If X_Qt_Findes > 0 Then
                    X_Usa_Desconto_Valor = True
                Else
                    X_Usa_Desconto_Valor = False
                End If
            End If

        Catch ex As Exception
            ' Errors are reported rather than rethrown, so callers continue with whatever fields
            ' were already filled.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Duplicates the loaded pre-sale. It copies the header row, then each item row re-pointed to
    ''' the new header, then recomputes totals with SP_TOTAL_PRE_VENDA, all between
    ''' Transacao_Iniciar and Transacao_Finalizar. Afterwards the form loads the copy.
    ''' </summary>
    Private Sub Copiar_Registro()
        Try
            ' lbl_Cod holds the code of the loaded pre-sale and is concatenated into every query
            ' below, so a non-numeric value stops here before anything is written.
            If IsNumeric(lbl_Cod.Text) = False Then
                MsgBox("Nenhum Registro Carregado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If

            ' An inactive customer, as judged by Get_Entidade_Inativa, aborts the copy before the
            ' confirmation prompt.
            If Get_Entidade_Inativa(txt_Cliente.Text, Me.Name) = False Then Exit Sub

            If MsgBox("Confirma Copiar Registro Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            ' The transaction starts only after the user confirms, so declining leaves nothing to
            ' roll back.
            If Transacao_Iniciar(Me) = False Then Exit Sub

            'CABEÇALHO
            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Cabeçalho."
            Application.DoEvents()

            Dim ComandoSql As String
            ' The header is copied server-side by INSERT…SELECT. Both user columns get
            ' Codigo_Usuario, the status becomes 1, and DT_CADASTRO and DT_ATUALIZACAO become
            ' GETDATE(). DT_EMISSAO and the values keep the original's data, and columns not
            ' listed take their table defaults.
            CnBanco.Execute("INSERT INTO DBO.TBL_PDV_PRE_VENDA (CD_VENDEDOR,     " &
                                                            "CD_USUARIO,             " &
                                                            "CD_USUARIOAT,       " &
                                                            "CD_IMPRESSORA, " &
                                                            "CD_CLIENTE, " &
                                                            "CD_CARTEIRA, " &
                                                            "CD_FORMA_PAGAMENTO, " &
                                                            "CD_STATUS, " &
                                                            "DT_EMISSAO, " &
                                                            "DT_CADASTRO, " &
                                                            "DT_ATUALIZACAO, " &
                                                            "DS_OBSERVACOES, " &
                                                            "VL_DESCONTO, " &
                                                            "CD_EMPRESA, " &
                                                            "CD_FILIAL, " &
                                                            "VL_ACRESCIMO)" &
                             "SELECT                             CD_VENDEDOR, " & Codigo_Usuario & ", " & Codigo_Usuario & ", " &
                                                            "CD_IMPRESSORA, " &
                                                            "CD_CLIENTE, " &
                                                            "CD_CARTEIRA, " &
                                                            "CD_FORMA_PAGAMENTO, " &
                                                            "1,         " &
                                                            "DT_EMISSAO, " &
                                                            "GETDATE(),   " &
                                                            "GETDATE(),      " &
                                                            "DS_OBSERVACOES, " &
                                                            "VL_DESCONTO, " &
                                                            "CD_EMPRESA, " &
                                                            "CD_FILIAL, " &
                                                            "VL_ACRESCIMO " &
                             "FROM DBO.TBL_PDV_PRE_VENDA " &
                             "WHERE (CD_PRE_VENDA = " & lbl_Cod.Text & ")")

            'CÓDIGO CADASTRADO
            Codigo_Pesquisado = Busca_Identity("TBL_PDV_PRE_VENDA")

            'ITENS
            Dim Tb_Itens As New ADODB.Recordset
            ' Codigo_Pesquisado now holds the new header's identity, read right after the insert.
            ' The item inserts, the totals procedure and Localizar all depend on it, so nothing
            ' may insert into TBL_PDV_PRE_VENDA between those two steps.
            Tb_Itens.ActiveConnection = CnBanco
            Tb_Itens.CursorLocation = CursorLocationEnum.adUseClient

            frm_Principal.st_Status.Text = "Aguarde... Copiando Registro - Produtos."
            Application.DoEvents()

            With Tb_Itens
                ' The recordset was just created, so this close only matters if the block is ever
                ' reused on an open recordset.
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()

                ' The original items are read only to walk their CD_ITEM values; each copy is made
                ' by its own INSERT…SELECT.
                ComandoSql = "SELECT * " &
                             "FROM DBO.TBL_PDV_PRE_VENDA_ITENS " &
                             "WHERE CD_PRE_VENDA = " & lbl_Cod.Text
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Itens, ComandoSql)
                ComandoSql = String.Empty

                ' With zero items the loop is skipped, leaving a header without items, but totals
                ' are still recomputed below.
                If .RecordCount > 0 Then
                    Do While .EOF = False
                        ' Copies one item row, keyed by the original pre-sale and the current
                        ' CD_ITEM, with CD_PRE_VENDA replaced by the new code and the user columns
                        ' by the current user. Unlike the header, item dates are copied from the
                        ' original. For example, original 120 with items 1, 2 and 3 and new code
                        ' 121 gives three rows under 121 with CD_ITEM 1, 2 and 3.
                        CnBanco.Execute("INSERT INTO DBO.TBL_PDV_PRE_VENDA_ITENS (CD_PRE_VENDA,          " &
                                                                                 "CD_ITEM, " &
                                                                                 "CD_PRODUTO, " &
                                                                                 "CD_TABELA_PRECO,     " &
                                                                                 "CD_USUARIO,             " &
                                                                                 "CD_USUARIOAT,       " &
                                                                                 "DT_CADASTRO, " &
                                                                                 "DT_ATUALIZACAO, " &
                                                                                 "NR_QUANTIDADE, " &
                                                                                 "VL_UNITARIO, " &
                                                                                 "VL_TOTAL, " &
                                                                                 "PR_DESCONTO, " &
                                                                                 "VL_DESCONTO, " &
                                                                                 "DS_MOTIVO_VL_UNITARIO, " &
                                                                                 "VL_DESCONTO_RATEADO, " &
                                                                                 "PR_ACRESCIMO, " &
                                                                                 "VL_ACRESCIMO, " &
                                                                                 "VL_ACRESCIMO_RATEADO, " &
                                                                                 "X_CANCELADO)" &
                                                                        "SELECT                               " & Codigo_Pesquisado & ", " &
                                                                                 "CD_ITEM, " &
                                                                                 "CD_PRODUTO, " &
                                                                                 "CD_TABELA_PRECO, " &
                                                                                 Codigo_Usuario & ", " &
                                                                                 Codigo_Usuario & ", " &
                                                                                 "DT_CADASTRO, " &
                                                                                 "DT_ATUALIZACAO, " &
                                                                                 "NR_QUANTIDADE, " &
                                                                                 "VL_UNITARIO, " &
                                                                                 "VL_TOTAL, " &
                                                                                 "PR_DESCONTO, " &
                                                                                 "VL_DESCONTO, " &
                                                                                 "DS_MOTIVO_VL_UNITARIO, " &
                                                                                 "VL_DESCONTO_RATEADO, " &
                                                                                 "PR_ACRESCIMO, " &
                                                                                 "VL_ACRESCIMO, " &
                                                                                 "VL_ACRESCIMO_RATEADO, " &
                                                                                 "X_CANCELADO " &
                                                                        "FROM DBO.TBL_PDV_PRE_VENDA_ITENS " &
                                                                        "WHERE (CD_PRE_VENDA = " & lbl_Cod.Text & ") AND (CD_ITEM = " & .Fields("CD_ITEM").Value & ")")
                        ' Without MoveNext the loop would insert the same item until an error
                        ' stopped it.
                        .MoveNext()
                    Loop
                End If
            End With

            ' Totals are recomputed for the new code only after every item exists, and still
            ' inside the transaction, so a failure in the procedure rolls back the whole copy.
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais."
            Application.DoEvents()

            'ATUALIZA TOTAIS
            CnBanco.Execute("SP_TOTAL_PRE_VENDA " & Codigo_Pesquisado)

            ' The item recordset stays open while the procedure runs and is closed only
            ' afterwards.
            Tb_Itens.Close()
            Tb_Itens = Nothing

            ' If finalizing fails, the method leaves without the success message and without
            ' loading the copy, and the status bar keeps its last "Atualizando Totais" text.
            If Transacao_Finalizar(Me) = False Then Exit Sub

            MsgBox("Cópia Efetuada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            ' Localizar runs with Codigo_Pesquisado set to the new code, so the form now shows the
            ' copy rather than the original.
            Call Localizar()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The rollback has its own empty Try so that an error raised while cancelling cannot
            ' replace the original error reported below.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the total in ed_VlTotalNF is zero or negative, meaning nothing to bill.
    ''' For example, 0 gives True and 15.5 gives False. Text that CDbl cannot convert throws, and
    ''' after the error is reported the function returns its default False.
    ''' </summary>
    Private Function Verifica_Itens() As Boolean
        Try

            If CDbl(ed_VlTotalNF.Text) <= 0 Then
                Verifica_Itens = True
            Else
                Verifica_Itens = False
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    'FUNÇÃO REFERENTE A FORMS
    Private Sub frm_Pre_Venda_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Set_Registro_Bloqueado receives TbNFEntrada while it is still open, so it must run
        ' before the recordsets are closed below.
        Try
            Call Set_Registro_Bloqueado(True, 0, TbNFEntrada, Me)

            ' State 1 is adStateOpen; closing only open recordsets avoids the error ADO raises
            ' when closing a closed one.
            If TbNFEntrada.State = 1 Then TbNFEntrada.Close()
            TbNFEntrada = Nothing

            If TbNFEntrada_Total.State = 1 Then TbNFEntrada_Total.Close()
            TbNFEntrada_Total = Nothing

            If TbPermissoes.State = 1 Then TbPermissoes.Close()
            TbPermissoes = Nothing

            ' Libera_Form runs last, after every form-level recordset has been released.
            Call Libera_Form(Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Central dispatcher for the form actions: each action code is matched with Shift not held, so
    ''' a Shift combination triggers nothing. A form-level KeyDown sees keys typed inside child
    ''' controls only when the form's KeyPreview is True.
    ''' </summary>
    Private Sub frm_Pre_Venda_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Holds the NR_CUPOM_FISCAL found for the loaded pre-sale; a numeric value means a
            ' fiscal coupon is already linked.
            Dim X_Status As String = ""

            If e.KeyCode = Cd_Novo And e.Shift = 0 Then
                ' Handled stays False in every dispatched branch, so the key is not swallowed and
                ' other handlers still receive it.
                e.Handled = False
                Call Novo(0)
                If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then
                e.Handled = False
                'VERIFICA SE PRE VENDA JÁ POSSUI CUPOM FISCAL VINCULADO
                If IsNumeric(lbl_Cod.Text) = True Then
                    ' A linked coupon blocks saving: the record is reloaded through Localizar and
                    ' the method exits before Gravar. The edit, delete and cancel branches below
                    ' repeat this same check.
                    X_Status = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(X_Status) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Status, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) = True Then
                            Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If
                Call Gravar(0)
            ElseIf e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                ' When the user may alter records, btn_Editar is disabled and Verifica_Localizar
                ' passes, the user is offered a save before searching. Answering No clears the
                ' error marks so the check below does not block the search.
                If TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso btn_Editar.Enabled = False Then
                    If Verifica_Localizar(lbl_Cod.Text, "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA", 0) = True Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Call Gravar(0)
                        Else
                            frm_Principal.ErrorProvider.Clear()
                        End If
                    End If
                End If
                ' Any error mark still on the form stops the search here, after the optional save
                ' above.
                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Sub
                ' frm_Nome identifies this form to the search window opened next; Localizar then
                ' loads whatever the search selected.
                frm_Nome = Me.Name
                Call Centra_Pesquisa(frm_PesqPreVenda, "frm_Pre_Venda")
                Call Localizar()
            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False
                Call Relatorio()
            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then
                e.Handled = False
                'VERIFICA SE PRE VENDA JÁ POSSUI CUPOM FISCAL VINCULADO
                If IsNumeric(lbl_Cod.Text) = True Then
                    X_Status = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(X_Status) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Status, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) = True Then
                            Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If
                Call Alterar()
            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then
                ' When X_PDV is True, deletion is refused outright with the PAF-ECF message, no
                ' coupon lookup runs, and Handled is left unchanged.
                If X_PDV = True Then
                    MsgBox("EXCLUSÃO DE DADOS BLOQUEADA DE ACORDO COM A LEGISLAÇÃO DO PAF-ECF!" & vbNewLine & "[Requisito VI do Roteiro PAF-ECF]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Else
                    e.Handled = False
                    'VERIFICA SE PRE VENDA JÁ POSSUI CUPOM FISCAL VINCULADO
                    If IsNumeric(lbl_Cod.Text) = True Then
                        X_Status = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & lbl_Cod.Text, "", "", False)
                        If IsNumeric(X_Status) = True Then
                            MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Status, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                            If IsNumeric(lbl_Cod.Text) = True Then
                                Codigo_Pesquisado = lbl_Cod.Text
                                Call Localizar()
                            End If
                            Exit Sub
                        End If
                    End If
                    Call Excluir()
                End If
            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then
                e.Handled = False
                'VERIFICA SE PRE VENDA JÁ POSSUI CUPOM FISCAL VINCULADO
                If IsNumeric(lbl_Cod.Text) = True Then
                    X_Status = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & lbl_Cod.Text, "", "", False)
                    If IsNumeric(X_Status) = True Then
                        MsgBox("Existe Cupom Fiscal Vinculado a Pré-Venda Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & X_Status, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) = True Then
                            Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If
                        Exit Sub
                    End If
                End If

                ' Focus moves to txt_Codigo only when it is enabled, and this happens before
                ' Cancelar runs.
                If txt_Codigo.Enabled = True Then txt_Codigo.Focus()
                Call Cancelar()
            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                ' Shows table information for both the base table and its SEL_ view.
                Call Informacao_Tabelas(Me, "TBL_PDV_PRE_VENDA", "SEL_PDV_PRE_VENDA")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                ' Closing the form raises FormClosed, which releases the recordsets and calls
                ' Libera_Form.
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub frm_Pre_Venda_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is passed to Enter_Tab together with its event
            ' arguments.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Novo_Click(sender As Object, e As EventArgs) Handles btn_Novo.Click
        Try
            ' The button does not call Novo itself: it sends the key named by
            ' Busca_Descricao_Tecla in braces, so the action arrives at KeyDown as if typed. For
            ' example, a description of F2 sends "{F2}".
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Novo) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click
        Try
            ' Goes through KeyDown like the keyboard path, so the coupon check still runs before
            ' Alterar.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click
        Try
            ' Goes through KeyDown, so the X_PDV deletion block and the coupon check apply to the
            ' button as well.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Pesquisar_Click(sender As Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' frm_Chamou is set only on the button path; the keyboard path sets only frm_Nome in
            ' KeyDown.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click
        Try
            ' Goes through KeyDown, so a linked fiscal coupon also blocks saving from the button.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
