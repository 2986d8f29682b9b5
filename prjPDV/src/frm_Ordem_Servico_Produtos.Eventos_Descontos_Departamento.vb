' Handles the field and button events of the product form for an order: model, discount,
' commission, the reason for a low unit price, department and sub-department, plus cost lookups.
' Code fields share one pattern: GotFocus and LostFocus call ComFocus and SemFocus, and KeyPress
' filters keys through Numeros or NumerosD. Validating exits when the text equals txt_DescCampo;
' otherwise it queries CnBanco through ADODB, fills a description label, and marks errors through
' the main form's ErrorProvider. The percent and value discount fields recompute each other from
' ed_VlTotal, and each path ends in Formata_Campos. Search buttons set frm_Nome before
' Centra_Pesquisa opens a search form.
Imports System.ComponentModel

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the model description for a numeric code; an unknown code cancels validation, so
    ''' focus stays in the box until a valid code or non-numeric text is entered.
    ''' </summary>
    Private Sub txt_Modelo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Modelo.Validating
        Try
            ' Text equal to txt_DescCampo skips the lookup and leaves the label and error icon as
            ' they are.
            If txt_Modelo.Text = txt_DescCampo Then Exit Sub

            ' The IsNumeric guard means only numeric text reaches the SQL string below; anything
            ' else, including an empty box, takes the Else branch.
            If IsNumeric(txt_Modelo.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Modelo."
                ' DoEvents lets the status bar repaint the wait message before the query blocks
                ' the UI thread.
                Application.DoEvents()

                Dim RsPsq As New ADODB.Recordset
                Dim StrSql As String

                With RsPsq
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO fetch the rows locally, so RecordCount below
                    ' holds a real count rather than -1.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                StrSql = "SELECT DS_MODELO FROM DBO.TBL_MATERIAIS_MODELO WHERE CD_MODELO = " & txt_Modelo.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsPsq, StrSql)
                StrSql = String.Empty

                If RsPsq.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Modelo, "Nenhum Registro com este Código")
                    ' Setting Cancel keeps focus in txt_Modelo; the description label keeps
                    ' whatever it showed before.
                    e.Cancel = True
                Else
                    lbl_Modelo.Text = RsPsq.Fields("DS_MODELO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Modelo, "")
                End If

                RsPsq.Close()
                RsPsq = Nothing
            Else
                ' Non-numeric text clears the description and any earlier error, so an empty model
                ' is accepted.
                lbl_Modelo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Modelo, "")
            End If
        Catch ex As Exception
            ' The handler's own name is added to the message so Trata_Erros can report which event
            ' failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Modelo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Modelo.Click
        Try
            ' The "_Modelo" suffix on frm_Nome separates this search from the department and
            ' sub-department searches, which set their own suffixes before calling
            ' Centra_Pesquisa.
            frm_Nome = Me.Name & "_Modelo"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Modelo")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Historico_Alteracoes.Click

    End Sub

    Private Sub btn_Serie_Click(sender As Object, e As EventArgs) Handles btn_Serie.Click

    End Sub

    Private Sub txt_PrDesconto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto.GotFocus
        ComFocus(txt_PrDesconto, "Percentual de Desconto.", 0)
    End Sub

    Private Sub txt_PrDesconto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        ' NumerosD gets the typed key code and the focused box's current text, and its return
        ' value replaces the keystroke.
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto.LostFocus
        SemFocus(txt_PrDesconto, 1)
    End Sub

    ''' <summary>
    ''' Rejects a percent above 100. Otherwise it derives the value discount from the percent.
    ''' </summary>
    Private Sub txt_PrDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        If txt_PrDesconto.Text <> txt_DescCampo Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
            ' Formatting runs before the CDbl calls below read the field text.
            Formata_Campos()

            ' Above 100 both discount fields reset to 0 and focus returns here, but e.Cancel is
            ' not set. Exactly 100 is allowed and gives a discount equal to the total.
            If CDbl(txt_PrDesconto.Text) > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If

            ' Example: a total of 200 with 15 percent gives 200 × 0.15 = 30 in txt_VlDesconto.
            ' Assigning a Double to Text uses the default string conversion, and Formata_Campos
            ' then reformats it.
            txt_VlDesconto.Text = CDbl(ed_VlTotal.Text) * (CDbl(txt_PrDesconto.Text) / 100)
            Formata_Campos()
        End If
    End Sub

    Private Sub txt_VlDesconto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlDesconto.GotFocus
        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    Private Sub txt_VlDesconto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlDesconto.LostFocus
        SemFocus(txt_VlDesconto, 1)
    End Sub

    ''' <summary>
    ''' Mirror of the percent handler. A value above ed_VlTotal is rejected, and otherwise the
    ''' percent is recomputed from the value.
    ''' </summary>
    Private Sub txt_VlDesconto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_VlDesconto.Validating
        If txt_VlDesconto.Text <> txt_DescCampo Then
            Formata_Campos()

            ' The check is strictly greater than, so a value equal to the total passes to the
            ' percent calculation.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If

            ' Value to percent, the reverse of the percent handler. For example, 30 off a total of
            ' 200 gives 15. A value equal to a nonzero total is allowed and gives 100; a zero total
            ' gives 0.
            If CDbl(ed_VlTotal.Text) = 0 Then
                txt_PrDesconto.Text = 0
            Else
                txt_PrDesconto.Text = (CDbl(txt_VlDesconto.Text) / CDbl(ed_VlTotal.Text)) * 100
            End If
            Formata_Campos()
        End If
    End Sub

    Private Sub txt_PrComissao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrComissao.GotFocus
        ComFocus(txt_PrComissao, "Percentual de Comissão.", 0)
    End Sub

    Private Sub txt_PrComissao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrComissao.KeyPress
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrComissao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrComissao.LostFocus
        SemFocus(txt_PrComissao, 1)
    End Sub

    ''' <summary>
    ''' Commission needs no lookup or cross-field rule. A changed value is only reformatted.
    ''' </summary>
    Private Sub txt_PrComissao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrComissao.Validating
        Try
            If txt_PrComissao.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the price-table item search for the current product. If the search changes the unit
    ''' price, the new price goes through the unit-price validation.
    ''' </summary>
    Private Sub btn_TabelaPreco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_TabelaPreco.Click
        Try
            ' The price is captured before the search so the handler can tell afterwards whether a
            ' table price was applied.
            Dim Valor_Unitario_Produto As String = txt_VlUnitario.Text

            ' Without a numeric product code there is nothing to price, so the search is not
            ' opened.
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub

            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqTabela_Precos_Itens, "frm_Tabela_Precos_Itens")

            ' Identical text after the search means nothing was chosen, so no revalidation is
            ' done.
            If Valor_Unitario_Produto <> txt_VlUnitario.Text Then
                Dim TabProd As String = ""
                ' The table code shown after the search is saved here. After the unit-price
                ' validation runs, it is written back to lbl_Tabela_Preco and copied to
                ' Cod_Tabela_Preco_Validar.
                If IsNumeric(lbl_Tabela_Preco.Text) Then TabProd = lbl_Tabela_Preco.Text

                ' txt_DescCampo receives the price from before the search; it is the value the
                ' validation handlers here compare the field text against.
                txt_DescCampo = Valor_Unitario_Produto
                ' The handler is called directly with a fresh CancelEventArgs, so any Cancel it
                ' sets is discarded and focus does not move.
                txt_VlUnitario_Validating(Me, New CancelEventArgs)

                If IsNumeric(TabProd) Then
                    lbl_Tabela_Preco.Text = TabProd
                    Cod_Tabela_Preco_Validar = TabProd
                End If
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Motivo_VlUnitario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.GotFocus
        ComFocus(txt_Motivo_VlUnitario, "Motivo Valor Unitário Abaixo Valor Mínimo Permitido", 0)
    End Sub

    Private Sub txt_Motivo_VlUnitario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Motivo_VlUnitario.LostFocus
        SemFocus(txt_Motivo_VlUnitario, 1)
    End Sub

    ''' <summary>
    ''' A changed reason that is empty or only spaces gets an error icon. e.Cancel is left unset, so
    ''' focus can still leave the field.
    ''' </summary>
    Private Sub txt_Motivo_VlUnitario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Motivo_VlUnitario.Validating
        If txt_Motivo_VlUnitario.Text <> txt_DescCampo Then
            If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Motivo Valor Unitário é Obrigatório.")
                Exit Sub
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If
        End If
    End Sub

    Private Sub btn_Detalhamento_Informacao_Adicional_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Detalhamento_Informacao_Adicional.Click

    End Sub

    Private Sub txt_Departamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Departamento.GotFocus
        ComFocus(txt_Departamento, "Código do Departamento.", 0)
    End Sub

    Private Sub txt_Departamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Departamento.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same department search as the
            ' button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Departamento_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Departamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Departamento.KeyPress
        ' Numeros gets only the key code, unlike NumerosD above, which also gets the current text.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_Departamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Departamento.LostFocus
        SemFocus(txt_Departamento, 1)
    End Sub

    ''' <summary>
    ''' Same lookup pattern as txt_Modelo_Validating, against the departments table: an unknown code
    ''' cancels, and non-numeric text clears the label and any error.
    ''' </summary>
    Private Sub txt_Departamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Departamento.Validating
        Try
            If txt_Departamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Departamento.Text) Then
                ' The status message is written before DoEvents so it is visible during the query.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Departamento."
                Application.DoEvents()

                Dim RsPsq As New ADODB.Recordset
                Dim StrSql As String = ""

                With RsPsq
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                StrSql = "SELECT DS_DEPARTAMENTO FROM DBO.TBL_DEPARTAMENTOS WHERE CD_DEPARTAMENTO = " & txt_Departamento.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsPsq, StrSql)
                StrSql = String.Empty

                If RsPsq.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Nenhum Registro Encontrado com este Código.")
                    ' Cancel keeps focus here until a known code or non-numeric text is entered.
                    e.Cancel = True
                Else
                    lbl_Departamento.Text = RsPsq.Fields("DS_DEPARTAMENTO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
                End If

                RsPsq.Close()
                RsPsq = Nothing
            Else
                lbl_Departamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Departamento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Departamento.Click
        Try
            ' The "_Departamento" suffix identifies this search through frm_Nome.
            frm_Nome = Me.Name & "_Departamento"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Departamentos")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SubDepartamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubDepartamento.GotFocus
        ComFocus(txt_SubDepartamento, "Código do Sub-Departamento.", 0)
    End Sub

    Private Sub txt_SubDepartamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SubDepartamento.KeyDown
        Try
            ' Shares the search-key rule with the department field, opening the sub-department
            ' search.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_SubDepartamento_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_SubDepartamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SubDepartamento.KeyPress
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_SubDepartamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubDepartamento.LostFocus
        SemFocus(txt_SubDepartamento, 1)
    End Sub

    ''' <summary>
    ''' The sub-department view also returns the parent department, so a valid sub-department code
    ''' also fills txt_Departamento and its label.
    ''' </summary>
    Private Sub txt_SubDepartamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubDepartamento.Validating
        Try
            If txt_SubDepartamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_SubDepartamento.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Sub-Departamento."
                Application.DoEvents()

                Dim RsPsq As New ADODB.Recordset
                Dim StrSql As String = ""

                With RsPsq
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                ' The query reads the parent department columns from the same view, so the two
                ' codes stay consistent without a second lookup.
                StrSql = "SELECT CD_DEPARTAMENTO, DS_DEPARTAMENTO, DS_SUBDEPARTAMENTO FROM DBO.SEL_SUBDEPARTAMENTOS WHERE CD_SUBDEPARTAMENTO = " & txt_SubDepartamento.Text
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RsPsq, StrSql)
                StrSql = String.Empty

                If RsPsq.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "Nenhum Registro Encontrado com este Código.")
                    e.Cancel = True
                Else
                    ' Setting Text in code does not raise txt_Departamento_Validating, which is
                    ' why the department description is filled here directly.
                    txt_Departamento.Text = RsPsq.Fields("CD_DEPARTAMENTO").Value
                    lbl_Departamento.Text = RsPsq.Fields("DS_DEPARTAMENTO").Value
                    lbl_SubDepartamento.Text = RsPsq.Fields("DS_SUBDEPARTAMENTO").Value

                    Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
                End If

                RsPsq.Close()
                RsPsq = Nothing
            Else
                ' Non-numeric text clears only the sub-department label; the department code and
                ' description are left as they were.
                lbl_SubDepartamento.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_SubDepartamento, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_SubDepartamento_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_SubDepartamento.Click
        Try
            frm_Nome = Me.Name & "_SubDepartamento"
            ' This search uses its own search form and an empty name; the "_SubDepartamento"
            ' suffix on frm_Nome identifies the caller.
            Centra_Pesquisa(frm_PesqSubDepartamentos, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Item_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The key tied to Cd_Excluir is sent as a keystroke, with braces forming the SendKeys
            ' key syntax, so the deletion runs through the form's key handling.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Multiplos_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btn_Custos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Custos.Click
        ' A non-numeric lbl_ID means the item has no ID, and the cost breakdown is not opened.
        If Not IsNumeric(lbl_ID.Text) Then Exit Sub

        ' frm_Chamou gets an "_Simplificado" suffix when the item form was opened from the
        ' simplified order form, so the cost form can tell the two callers apart.
        Select Case frm_Chamou_Item
            Case "frm_Ordem_Servico_Simplificado"
                frm_Chamou = Me.Name & "_Simplificado"
            Case Else
                frm_Chamou = Me.Name
        End Select

        Centra_Detalhamento(frm_Custos_Desdobramentos, 0)
    End Sub

    ''' <summary>
    ''' Returns the average cost of txt_Produto's material for the current branch and company, read
    ''' from the stock table. It returns 0 when the product code is not numeric, no stock row
    ''' exists, or an error occurs.
    ''' </summary>
    Private Function Busca_Valor_Custo_Medio() As Decimal
        Busca_Valor_Custo_Medio = 0
        Dim RsPsq As ADODB.RecordsetClass = Nothing

        Try
            If Not IsNumeric(txt_Produto.Text) Then Exit Function

            ' The recordset is created only after the guard; on the early exit it stays Nothing,
            ' and the Finally block does nothing.
            RsPsq = New ADODB.RecordsetClass
            Dim StrSql As String = String.Empty

            With RsPsq
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' The filter uses the shared Codigo_Filial and Codigo_Empresa, so the cost follows
            ' whichever branch and company are currently active.
            StrSql = "SELECT VL_CUSTO_MEDIO FROM TBL_MATERIAIS_ESTOQUE WHERE CD_MATERIAL = " & txt_Produto.Text & " AND " & _
                     "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & vbNullString

            ' Opened directly with its own cursor and lock types instead of Abrir_RecordSet; the
            ' connection and client cursor come from the With block above.
            RsPsq.Open(StrSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic, -1)
            StrSql = String.Empty

            ' Only the first row's value is used when more than one row matches.
            If RsPsq.RecordCount > 0 Then Busca_Valor_Custo_Medio = RsPsq.Fields("VL_CUSTO_MEDIO").Value
            RsPsq.Close()
            RsPsq = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        Finally
            ' On the normal path RsPsq is already Nothing. This closes the recordset only when an
            ' exception left it open.
            If RsPsq IsNot Nothing AndAlso RsPsq.State <> ADODB.ObjectStateEnum.adStateClosed Then RsPsq.Close()
        End Try
    End Function

End Class
