' Handles the keyboard, focus and validation events of an invoice item form's discount, currency
' unit price, sale-order entity, tax-substitution and warehouse fields. Discount percentage and
' discount amount are kept in step: entering one recomputes the other from ed_VlTotal. Either
' value is capped against the maximum configured for the payment method chosen on
' frm_Notas_Faturamento. frm_Autoriza_Credito can override that cap through the shared
' X_Autorizou_Credito flag. Code fields are checked against database tables through client-side
' ADODB recordsets on CnBanco, and the description found is shown in a label. Lookup buttons set
' the shared frm_Nome before opening a search form, and exceptions in Try blocks go to Trata_Erros
' with the handler's name.
Imports ADODB
Imports System.ComponentModel
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Bibliotecas

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter applies the same 100 percent cap that Validating applies. When the value is within the
    ''' cap, Enter recomputes the amount unless a cascade has set it.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_PrDesconto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Formata_Campos()

                ' Any percentage above 100, e.g. 120, resets both percentage and amount to 0 and
                ' puts focus back on the percentage. Formata_Campos runs again after the reset.
                If txt_PrDesconto.Text > 100 Then
                    MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
                    txt_PrDesconto.Text = 0
                    txt_VlDesconto.Text = 0
                    txt_PrDesconto.Focus()
                    Formata_Campos()
                    Exit Sub
                Else
                    ' The payment form's maximum is checked in Validating, which the Tab sent for
                    ' Enter runs.
                    ' A non-empty cascade label means the discount amount was set by cascading
                    ' percentages, so Enter keeps that amount and only reformats. Otherwise the
                    ' amount is the total times the percentage, e.g. total 250.00 at 10% gives
                    ' 25.00.
                    If Trim(lbl_PrDesconto_Cascata.Text) = "" Then
                        txt_VlDesconto.Text = ed_VlTotal.Text * (txt_PrDesconto.Text / 100)
                    End If

                    Formata_Campos()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Every keystroke in the percentage clears the cascade label, so a later Enter recomputes the
    ''' amount from the percentage instead of keeping a cascaded amount. The typed character is
    ''' replaced by what NumerosD returns for its key code and the active control's current text.
    ''' </summary>
    Private Sub txt_PrDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrDesconto.KeyPress
        lbl_PrDesconto_Cascata.Text = ""
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto.LostFocus
        SemFocus(txt_PrDesconto, 1)
    End Sub

    ''' <summary>
    ''' Runs three steps in order: the 100 percent cap, then the payment method's maximum
    ''' percentage, then recomputing the amount from the total. Unlike KeyDown, it overwrites the
    ''' amount whether or not the cascade label is set. It rejects values by resetting them to 0
    ''' rather than by setting e.Cancel.
    ''' </summary>
    Private Sub txt_PrDesconto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto.Validating
        Try
            ' When the text equals txt_DescCampo the handler returns at once, leaving both
            ' discount fields and any error mark as they are.
            If txt_PrDesconto.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Clears any earlier error mark on the field before the checks, by passing an empty
            ' message to Provider_Erro.
            Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")

            Formata_Campos()

            If txt_PrDesconto.Text > 100 Then
                MsgBox("Percentual do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Focus()
                Formata_Campos()
                Exit Sub
            End If

            ' DoEvents lets the status text paint before the database lookup below holds the UI
            ' thread.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Máximo Desconto Forma de Pagamento."
            Application.DoEvents()

            Dim X_Pr_Maximo_Desconto = ""
            ' Reads PR_MAXIMO_DESCONTO for the payment method code in
            ' frm_Notas_Faturamento.txt_FrPagto. Val followed by CLng turns a blank or non-numeric
            ' code into 0. A non-numeric result is then treated as 0.
            X_Pr_Maximo_Desconto = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "PR_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " + CStr(CLng(Val(frm_Notas_Faturamento.txt_FrPagto.Text))), "", "", False)
            If Not IsNumeric(X_Pr_Maximo_Desconto) Then
                X_Pr_Maximo_Desconto = 0
            End If

            ' A stored maximum of 0 skips the check. Example: with a maximum of 5 and 8 entered,
            ' the message shows, frm_Chamou is set, and frm_Autoriza_Credito is opened. If
            ' X_Autorizou_Credito is then false, both fields go back to 0; otherwise the 8 stands.
            If CDbl(X_Pr_Maximo_Desconto) > 0 Then
                If CDbl(txt_PrDesconto.Text) > CDbl(X_Pr_Maximo_Desconto) Then
                    MsgBox("O Percentual de Desconto Informado não Autorizado para a Forma de Pagamento Atual." + vbCrLf +
                           "Percentual Máximo de Desconto Configurado: " + X_Pr_Maximo_Desconto, vbExclamation, My.Application.Info.Title)
                    frm_Chamou = Me.Name + "_Desconto_FrPagto"
                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If Not X_Autorizou_Credito Then
                        txt_PrDesconto.Text = 0
                        txt_VlDesconto.Text = 0
                        txt_PrDesconto.Focus()
                        Formata_Campos()
                        Exit Sub
                    End If
                End If
            End If

            ' Reached only when the percentage is within limits or was authorized. For example, a
            ' total of 400.00 at 8 percent gives 32.00.
            txt_VlDesconto.Text = ed_VlTotal.Text * (txt_PrDesconto.Text / 100)

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub txt_VlDesconto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.GotFocus
        ComFocus(txt_VlDesconto, "Valor do Desconto.", 0)
    End Sub

    ''' <summary>
    ''' Uses the same NumerosD key filter as the percentage, but typing here does not clear the
    ''' cascade label; Validating clears it later.
    ''' </summary>
    Private Sub txt_VlDesconto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlDesconto.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlDesconto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlDesconto.LostFocus
        SemFocus(txt_VlDesconto, 1)
    End Sub

    ''' <summary>
    ''' Mirrors the percentage check but starts from the amount. The amount may not exceed
    ''' ed_VlTotal, and may not exceed the payment method's VL_MAXIMO_DESCONTO unless authorized.
    ''' Finally the percentage is derived back from the amount.
    ''' </summary>
    Private Sub txt_VlDesconto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlDesconto.Validating
        Try
            If txt_VlDesconto.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()

            ' An amount equal to the total is allowed. Only a strictly larger amount resets both
            ' fields and returns focus to the amount.
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlTotal.Text) Then
                MsgBox("Valor do Desconto não pode ser Maior que o Valor Total", vbExclamation, My.Application.Info.Title)
                txt_VlDesconto.Text = 0
                txt_PrDesconto.Text = 0
                txt_VlDesconto.Focus()
                Formata_Campos()
                Exit Sub
            Else
                frm_Principal.st_Status.Text = "Aguarde... Verificando Valor Máximo Desconto Forma de Pagamento."
                Application.DoEvents()

                Dim X_Vl_Maximo_Desconto = ""
                ' Same lookup as the percentage check but on the VL_MAXIMO_DESCONTO column, with a
                ' blank or non-numeric payment code becoming 0.
                X_Vl_Maximo_Desconto = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "VL_MAXIMO_DESCONTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " + CStr(CLng(Val(frm_Notas_Faturamento.txt_FrPagto.Text))), "", "", False)
                If Not IsNumeric(X_Vl_Maximo_Desconto) Then
                    X_Vl_Maximo_Desconto = 0
                End If

                ' As with the percentage, a non-numeric or zero stored maximum skips the check.
                ' When authorization is refused here, focus goes to the percentage field, not the
                ' amount.
                If CDbl(X_Vl_Maximo_Desconto) > 0 Then
                    If CDbl(txt_VlDesconto.Text) > CDbl(X_Vl_Maximo_Desconto) Then
                        MsgBox("O Valor de Desconto Informado não Autorizado para a Forma de Pagamento Atual." + vbCrLf +
                               "Valor Máximo de Desconto Configurado: " + X_Vl_Maximo_Desconto, vbExclamation, My.Application.Info.Title)
                        frm_Chamou = Me.Name + "_Desconto_FrPagto"
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        If Not X_Autorizou_Credito Then
                            txt_PrDesconto.Text = 0
                            txt_VlDesconto.Text = 0
                            txt_PrDesconto.Focus()
                            Formata_Campos()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' Percentage = amount / total × 100, e.g. 30.00 of 240.00 gives 12.5. A zero total
            ' sets the percentage to 0 instead of dividing.
            If CDbl(ed_VlTotal.Text) <> 0 Then
                txt_PrDesconto.Text = txt_VlDesconto.Text / ed_VlTotal.Text * 100
            Else
                txt_PrDesconto.Text = 0
            End If
            ' Clearing the cascade label marks the amount as entered by hand, so a later Enter in
            ' the percentage field recomputes the amount from the percentage.
            lbl_PrDesconto_Cascata.Text = ""

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub txt_VlUnitario_Moeda_GotFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario_Moeda.GotFocus
        ComFocus(txt_VlUnitario_Moeda, "Valor Unitário em Moeda.", 0)
    End Sub

    Private Sub txt_VlUnitario_Moeda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlUnitario_Moeda.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlUnitario_Moeda_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario_Moeda.LostFocus
        SemFocus(txt_VlUnitario_Moeda, 1)
    End Sub

    ''' <summary>
    ''' Converts the currency unit price into txt_VlUnitario using the quote held on
    ''' frm_Notas_Faturamento.
    ''' </summary>
    Private Sub txt_VlUnitario_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario_Moeda.Validating
        Try
            If txt_VlUnitario_Moeda.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric input converts: 12.50 at a quote of 5.20 gives 65.00. Non-numeric text
            ' leaves txt_VlUnitario and any error mark unchanged, but Formata_Campos still runs.
            If IsNumeric(txt_VlUnitario_Moeda.Text) Then
                txt_VlUnitario.Text = txt_VlUnitario_Moeda.Text * frm_Notas_Faturamento.txt_VlCotacao.Text
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario_Moeda, "")
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub txt_Entidade_Venda_Ordem_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade_Venda_Ordem.GotFocus
        ComFocus(txt_Entidade_Venda_Ordem, "Código da Entidade para Venda Ordem.", 0)
    End Sub

    Private Sub txt_Entidade_Venda_Ordem_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade_Venda_Ordem.LostFocus
        SemFocus(txt_Entidade_Venda_Ordem, 1)
    End Sub

    Private Sub txt_Entidade_Venda_Ordem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade_Venda_Ordem.KeyPress
        ' Numeros takes only the key code, whereas the decimal fields also pass the current text
        ' to NumerosD.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Entidade_Venda_Ordem_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade_Venda_Ordem.KeyDown
        Try
            ' Pressing the key code held in Cd_Campo_Pesq opens the same search that the button
            ' does.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Entidade_Venda_Ordem_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Empty input is flagged as required without setting e.Cancel, and the label keeps its text. A
    ''' numeric code must match a TBL_ENTIDADES row with X_CLIENTE = 1. Only a failed match sets
    ''' e.Cancel, which holds focus in the field. Non-numeric input clears the label and flags the
    ''' field as required.
    ''' </summary>
    Private Sub txt_Entidade_Venda_Ordem_Validating(sender As Object, e As CancelEventArgs) Handles txt_Entidade_Venda_Ordem.Validating
        Try
            If txt_Entidade_Venda_Ordem.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade_Venda_Ordem, "Código do Entidade Venda Ordem é Obrigatório.")
                Exit Sub
            ElseIf txt_Entidade_Venda_Ordem.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Entidade_Venda_Ordem.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade Venda Ordem."
                Application.DoEvents()

                ' The client-side cursor makes RecordCount report the actual number of rows, which
                ' the zero test below depends on.
                Dim Rec_PesqEntidade = New ADODB.Recordset
                Dim X_Sql As String
                With Rec_PesqEntidade
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The code text is placed straight into the query and is reached only after
                ' IsNumeric has accepted it.
                X_Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES " +
                        "WHERE CD_ENTIDADE = " + txt_Entidade_Venda_Ordem.Text + " AND X_CLIENTE = 1"

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rec_PesqEntidade, X_Sql)
                X_Sql = String.Empty

                If Rec_PesqEntidade.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade_Venda_Ordem, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    ' The label takes DS_ENTIDADE from the first row returned, and the field's
                    ' error mark is cleared.
                    lbl_Entidade_Venda_Ordem.Text = Rec_PesqEntidade.Fields("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade_Venda_Ordem, "")
                End If

                ' The recordset is closed and released after either branch, before the handler
                ' ends.
                Rec_PesqEntidade.Close()
                Rec_PesqEntidade = Nothing
            Else
                lbl_Entidade_Venda_Ordem.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade_Venda_Ordem, "Código da Entidade Venda Ordem é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shared frm_Nome to this form's name plus _Venda_Ordem. It retitles
    ''' frm_PesqEntidades before Centra_Pesquisa shows it with frm_Clientes as the second argument.
    ''' </summary>
    Private Sub btn_Entidade_Venda_Ordem_Click(sender As Object, e As EventArgs) Handles btn_Entidade_Venda_Ordem.Click
        Try
            frm_Nome = Me.Name + "_Venda_Ordem"

            frm_PesqEntidades.Text = "Pesquisa Clientes"

            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_NúmerosDeSerie_Click(sender As Object, e As EventArgs) Handles btn_NumerosDeSerie.Click
    End Sub

    ''' <summary>
    ''' These handlers keep an ed_ prefix but are wired by Handles to txt_PrMargem_ST.
    ''' </summary>
    Private Sub ed_PrMargem_ST_GotFocus(sender As Object, e As EventArgs) Handles txt_PrMargem_ST.GotFocus
        ComFocus(txt_PrMargem_ST, "Percentual Margem Situação Tributária.", 0)
    End Sub

    Private Sub ed_PrMargem_ST_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrMargem_ST.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub ed_PrMargem_ST_LostFocus(sender As Object, e As EventArgs) Handles txt_PrMargem_ST.LostFocus
        SemFocus(txt_PrMargem_ST, 1)
    End Sub

    ''' <summary>
    ''' The ST margin is only reformatted on validation. No range or database check is applied, and
    ''' txt_DescCampo skips even the reformatting.
    ''' </summary>
    Private Sub ed_PrMargem_ST_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrMargem_ST.Validating
        Try
            If txt_PrMargem_ST.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub txt_AliquotaICMS_ST_GotFocus(sender As Object, e As EventArgs) Handles txt_AliquotaICMS_ST.GotFocus
        ComFocus(txt_AliquotaICMS_ST, "Aliquota de ICMS ST.", 0)
    End Sub

    Private Sub txt_AliquotaICMS_ST_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_AliquotaICMS_ST.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_AliquotaICMS_ST_LostFocus(sender As Object, e As EventArgs) Handles txt_AliquotaICMS_ST.LostFocus
        SemFocus(txt_AliquotaICMS_ST, 1)
    End Sub

    ''' <summary>
    ''' Like the ST margin, the ICMS ST rate is only reformatted, unless its text equals
    ''' txt_DescCampo.
    ''' </summary>
    Private Sub txt_AliquotaICMS_ST_Validating(sender As Object, e As CancelEventArgs) Handles txt_AliquotaICMS_ST.Validating
        Try
            If txt_AliquotaICMS_ST.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub txt_PrReducaoST_GotFocus(sender As Object, e As EventArgs) Handles txt_PrReducaoST.GotFocus
        ComFocus(txt_PrReducaoST, "Percentual de Redução da Base de Calculo do ICMS ST.", 0)
    End Sub

    Private Sub txt_PrReducaoST_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrReducaoST.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_PrReducaoST_LostFocus(sender As Object, e As EventArgs) Handles txt_PrReducaoST.LostFocus
        SemFocus(txt_PrReducaoST, 1)
    End Sub

    ''' <summary>
    ''' The ST base reduction percentage follows the same rule: no bounds check here, only
    ''' Formata_Campos.
    ''' </summary>
    Private Sub txt_PrReducaoST_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrReducaoST.Validating
        Try
            If txt_PrReducaoST.Text = txt_DescCampo Then
                Exit Sub
            End If

            Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub btn_Detalhamento_Informacao_Adicional_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Informacao_Adicional.Click
    End Sub

    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Click
        Atualizar_Valor_Unitario_Com_Base_Custo_Medio()
    End Sub

    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Click
        Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto()
    End Sub

    Private Sub txt_Almoxarifado_GotFocus(sender As Object, e As EventArgs) Handles txt_Almoxarifado.GotFocus
        ComFocus(txt_Almoxarifado, "Código do Almoxarifado.", 0)
    End Sub

    ''' <summary>
    ''' The search key works the same way as in the entity field, opening the warehouse lookup
    ''' through its button handler.
    ''' </summary>
    Private Sub txt_Almoxarifado_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Almoxarifado.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Almoxarifado_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub txt_Almoxarifado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Almoxarifado.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Almoxarifado_LostFocus(sender As Object, e As EventArgs) Handles txt_Almoxarifado.LostFocus
        SemFocus(txt_Almoxarifado, 1)
    End Sub

    ''' <summary>
    ''' Empty input is flagged as required, and the label is cleared, without cancelling. Unlike the
    ''' entity field, there is no txt_DescCampo shortcut. Non-numeric text clears both the label and
    ''' the error mark instead of flagging the field.
    ''' </summary>
    Private Sub txt_Almoxarifado_Validating(sender As Object, e As CancelEventArgs) Handles txt_Almoxarifado.Validating
        Try
            If txt_Almoxarifado.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "Código do Almoxarifado é Obrigatório.")
                lbl_Almoxarifado.Text = ""
                Exit Sub
            ElseIf IsNumeric(txt_Almoxarifado.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Almoxarifado."
                Application.DoEvents()

                Dim Rec_PesqAlmox = New ADODB.Recordset
                Dim X_Sql As String = ""

                With Rec_PesqAlmox
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The warehouse must belong to the current Codigo_Empresa and Codigo_Filial and
                ' have X_PERMITE_VENDER = 1. For example, code 3 is rejected in a branch where
                ' that warehouse does not allow selling.
                X_Sql = "SELECT DS_ALMOXARIFADO FROM DBO.TBL_MATERIAIS_ALMOXARIFADO " +
                        "WHERE CD_ALMOXARIFADO = " + txt_Almoxarifado.Text + " AND " +
                                                   "(CD_EMPRESA = " + CStr(Codigo_Empresa) + ") AND " +
                                                   "(CD_FILIAL = " + CStr(Codigo_Filial) + ") AND " +
                                                   "(X_PERMITE_VENDER = 1)"

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rec_PesqAlmox, X_Sql)
                X_Sql = String.Empty

                ' No matching row flags the field and sets e.Cancel, so focus stays until a valid
                ' code is entered.
                If Rec_PesqAlmox.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "Nenhum Registro Encontrado com este Código.")
                    e.Cancel = True
                Else
                    lbl_Almoxarifado.Text = Rec_PesqAlmox.Fields("DS_ALMOXARIFADO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "")
                End If

                Rec_PesqAlmox.Close()
                Rec_PesqAlmox = Nothing
            Else
                lbl_Almoxarifado.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Almoxarifado, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

            Exit Sub
        End Try
    End Sub

    Private Sub btn_Almoxarifado_Click(sender As Object, e As EventArgs) Handles btn_Almoxarifado.Click
        Try
            ' Only the frm_Nome value of this form's name plus _Almoxarifado tells this search
            ' apart. frm_PesqPadrao_Tres_Colunas is opened with an empty second argument.
            frm_Nome = Me.Name + "_Almoxarifado"

            Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, "")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Atualizar_Natureza_Estoque_Click(sender As Object, e As EventArgs) Handles btn_Atualizar_Natureza_Estoque.Click
    End Sub

    Private Sub txt_NrFCI_GotFocus(sender As Object, e As EventArgs) Handles txt_NrFCI.GotFocus
        ComFocus(txt_NrFCI, "Número Ficha de Conteúdo de Importação.", 0)
    End Sub

    Private Sub txt_NrFCI_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrFCI.KeyPress
        ' Letras receives and returns the character itself, unlike the numeric filters, which work
        ' on key codes converted to Int32.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrFCI_LostFocus(sender As Object, e As EventArgs) Handles txt_NrFCI.LostFocus
        SemFocus(txt_NrFCI, 1)
    End Sub

End Class
