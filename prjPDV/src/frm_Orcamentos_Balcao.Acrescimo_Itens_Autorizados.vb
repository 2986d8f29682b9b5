' Manages part of the counter-quote form. It locks or unlocks the discount fields from a flag,
' shows the authorization panel when its label has text, and wires focus, keypress and validation
' handlers for weight, volume and other-value fields. It checks the user's maximum discount,
' offering an authorization form when the limit is exceeded. It checks each grid item against the
' chosen wallet or payment method, and keeps the surcharge value and percentage in step with the
' total. AtualizarTotalAcrescimoItensOrcamento sums the item surcharges from the database, stores
' the total on the quote row, and then calls GravarMD5 for that row.
Imports ADODB
Imports Mivorio.ViaCep
Imports TalneTix.BD
Imports nMivorio.Tools
Imports TalneTix.Utilitarios.ValidadorDeEntidades
Imports System.ComponentModel.DataAnnotations
Imports jalneMex.XmlNFe
Imports jalneMex.XmlSat
Imports System.Xml.Serialization
Imports Mivorio.Empresrial.DBO.Commands
Imports Mivorio.SuporteOnline
Imports TalneTix.Utilitarios
Imports TalneTix.Negocios
Imports TalneTix.Entities
Imports TalneTix.Repositorio

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub Usar_Desconto_Vinculado_Forma_Pagamento()

        Try
            ' When X_Usa_Desconto_Valor is set, all four discount inputs (item and overall, value
            ' and percentage) are locked together. Clearing the flag unlocks the same four, so
            ' they never end up partly enabled.
            If X_Usa_Desconto_Valor Then
                txt_VlDesconto_Item.Enabled = False
                txt_PrDesconto_Item.Enabled = False
                txt_VlDesconto.Enabled = False
                txt_PrDesconto.Enabled = False
            Else
                txt_VlDesconto_Item.Enabled = True
                txt_PrDesconto_Item.Enabled = True

                txt_PrDesconto.Enabled = True
                txt_VlDesconto.Enabled = True
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub tab_Principal_VisibleChanged(sender As Object, e As EventArgs) Handles tab_Principal.VisibleChanged

        If tab_Principal.Visible Then
            ' Reuses the tab's click logic, so showing the tab has the same effect as clicking it.
            tab_Principal_Click(sender, New EventArgs)
        End If

    End Sub
    Private Sub lbl_Tipo_Autorizacao_TextChanged(sender As Object, e As EventArgs) Handles lbl_Tipo_Autorizacao.TextChanged

        Try

            ControlaPainelComLabel()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    Private Sub ControlaPainelComLabel()
        Try

            ' An empty label hides the authorization panel only while the transporter panel is
            ' hidden. Any text shows it. The panel is not hidden when the label is empty but the
            ' transporter panel is visible.
            If String.IsNullOrEmpty(lbl_Tipo_Autorizacao.Text) Then
                If Not pnl_Transportador.Visible Then
                    pnl_Transportador_TipoAutorizacao.Visible = False
                End If
            ElseIf Not pnl_Transportador_TipoAutorizacao.Visible Then
                pnl_Transportador_TipoAutorizacao.Visible = True
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrPeso_Liquido_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrPeso_Liquido.GotFocus
        ComFocus(txt_NrPeso_Liquido, "Peso Liquido.", 0)
    End Sub
    Private Sub txt_NrPeso_Liquido_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeso_Liquido.KeyPress
        ' The typed key is replaced by the code NumerosD returns for it. NumerosD is given the
        ' text of the currently focused control, which is this field while it has focus.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrPeso_Liquido_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrPeso_Liquido.LostFocus
        SemFocus(txt_NrPeso_Liquido, 1)
    End Sub
    Private Sub txt_NrPeso_Liquido_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPeso_Liquido.Validating
        Formata_Campos()
    End Sub

    Private Sub txt_NrPeso_Bruto_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrPeso_Bruto.GotFocus
        ComFocus(txt_NrPeso_Bruto, "Peso Bruto.", 0)
    End Sub
    Private Sub txt_NrPeso_Bruto_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeso_Bruto.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrPeso_Bruto_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrPeso_Bruto.LostFocus
        SemFocus(txt_NrPeso_Bruto, 1)
    End Sub
    Private Sub txt_NrPeso_Bruto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPeso_Bruto.Validating
        Formata_Campos()
    End Sub

    Private Sub txt_NrVolumes_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrVolumes.GotFocus
        ComFocus(txt_NrVolumes, "Quantidade de Volumes.", 0)
    End Sub
    Private Sub txt_NrVolumes_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrVolumes.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrVolumes_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrVolumes.LostFocus
        SemFocus(txt_NrVolumes, 1)
    End Sub
    Private Sub txt_NrVolumes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrVolumes.Validating
        Formata_Campos()
    End Sub

    Private Sub txt_VlOutras_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlOutras.GotFocus
        ComFocus(txt_VlOutras, "Outros Valores.", 0)
    End Sub

    Sub Validar_Desconto_Maximo_Saidas_Usuario()
        ' The user limit is checked unless every one of these holds: the special-condition
        ' permission flag is on, the special-discount label is filled in, that discount is above
        ' zero, and the item percentage does not exceed it. Because `And` is not short-circuiting,
        ' both CDbl conversions inside the parentheses run.
        If Not X_Permitir_Desconto_Condicao_Especial_Superior_Usuario OrElse Trim(lbl_Desconto_especial.Text) = "" OrElse Not (CDbl(lbl_Desconto_especial.Text) > 0 And CDbl(txt_PrDesconto_Item.Text) <= CDbl(lbl_Desconto_especial.Text)) Then
            ' A user maximum of zero means no limit, so the check is skipped. For example, with a
            ' maximum of 5 and an item discount of 7, the prompt appears.
            If CDbl(Pr_Maximo_Desconto_Usuario) > 0 AndAlso CDbl(txt_PrDesconto_Item.Text) > CDbl(Pr_Maximo_Desconto_Usuario) Then
                If MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbNewLine & _
                           vbNewLine & _
                           "DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    ' frm_Chamou tells the authorization form which caller opened it.
                    ' X_Autorizou_Credito is read as soon as the form call returns, to decide
                    ' whether the error marker stays on the discount field.
                    frm_Chamou = Me.Name & "_Desconto_Maximo"
                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                    If Not X_Autorizou_Credito Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto_Item, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto_Item, "")
                    End If
                Else
                    ' Declining the prompt leaves the error marker on the percentage field, which
                    ' is the same outcome as a refused authorization.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto_Item, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                End If
            End If
        End If
    End Sub
    Private Function Verificar_Itens_Autorizados_Carteira() As Boolean

        Try

            Dim linhas As Boolean = False
            Dim Vr_Mensagem As String

            ' Called once before the per-item checks, with the same argument as in the
            ' payment-method check.
            Busca_DataHora_Servidor(1)

            Vr_Mensagem = "Carteira não autorizada para materiais na lista." & vbCrLf

            ' Each grid row is tested against the wallet code. Every failing item is appended to
            ' one message, so the user sees all offending materials at once rather than only the
            ' first.
            For r As Integer = 0 To dgv_Detalhamento.RowCount - 1
                If Not X_Carteira_Autorizada_Material(Me, dgv_Detalhamento.Rows(r).Cells("CD_MATERIAL").Value, txt_Carteira.Text) Then
                    Vr_Mensagem += " Item: " & dgv_Detalhamento.Rows(r).Cells("CD_ITEM").Value & " Cód Material: " & dgv_Detalhamento.Rows(r).Cells("CD_MATERIAL").Value & " Material: " & dgv_Detalhamento.Rows(r).Cells("DS_MATERIAL").Value & vbCrLf
                    linhas = True
                End If
            Next

            If linhas Then
                MsgBox(Vr_Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Carteira não autorizada para materiais na lista.")
            End If

            ' True means at least one item is not authorized. If an exception is handled, the
            ' function ends without a Return and yields the Boolean default, False.
            Return linhas

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Function
    Private Function Verificar_Itens_Autorizados_Fr_Pgto() As Boolean

        Try

            Dim linhas As Boolean = False
            Dim Vr_Mensagem As String

            Busca_DataHora_Servidor(1)

            Vr_Mensagem = "Forma de Pagamento não autorizada para materiais na lista." & vbCrLf

            For r As Integer = 0 To dgv_Detalhamento.RowCount - 1
                ' Same per-row scan as the wallet check, but each material is tested against the
                ' payment method code.
                If Not X_Forma_Pagamento_Autorizada_Material(Me, dgv_Detalhamento.Rows(r).Cells("CD_MATERIAL").Value, txt_FrPagto.Text) Then
                    Vr_Mensagem += " Item: " & dgv_Detalhamento.Rows(r).Cells("CD_ITEM").Value & " Cód Material: " & dgv_Detalhamento.Rows(r).Cells("CD_MATERIAL").Value & " Material: " & dgv_Detalhamento.Rows(r).Cells("DS_MATERIAL").Value & vbCrLf
                    linhas = True
                End If
            Next

            If linhas Then
                MsgBox(Vr_Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Forma de Pagamento não autorizada para materiais na lista.")
            End If

            Return linhas

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Function

    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click

        Try

            ' Sends the keystroke mapped to Cd_Excluir, so a button click follows the same path as
            ' pressing the delete key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txtValorAcrescimo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtValorAcrescimo.Validating
        ' Non-numeric text is left to the shared numeric validator, which marks it as invalid.
        If Not IsNumeric(txtValorAcrescimo.Text) Then Exit Sub
        ' A surcharge larger than the total is rejected, and both surcharge fields are reset to
        ' zero. Otherwise the percentage is derived from the value: a total of 200 and a surcharge
        ' of 20 give 100/200*20 = 10.00.
        If CDbl(txtValorAcrescimo.Text) > CDbl(ed_VlTotal.Text) Then
            MsgBox("Valor do acrescimo não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            txtValorAcrescimo.Text = 0
            txtPercentualAcrescimo.Text = 0

            txtValorAcrescimo.Focus()
        Else
            ' The positive-total check avoids dividing by zero when the quote has no total yet.
            If IsNumeric(ed_VlTotal.Text) And CDbl(ed_VlTotal.Text) > 0 Then
                txtPercentualAcrescimo.Text = Format(100 / CDbl(ed_VlTotal.Text) * CDbl(txtValorAcrescimo.Text), "Standard")
            End If
        End If
    End Sub
    Private Sub txtPercentualAcrescimo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtPercentualAcrescimo.Validating
        If Not IsNumeric(txtPercentualAcrescimo.Text) Then Exit Sub
        ' Percentages above 100 are refused. Both fields are then zeroed and focus returns to the
        ' percentage field.
        If txtPercentualAcrescimo.Text > 100 Then
            MsgBox("Percentual do Acrescimo não pode ser Maior que o Valor Total", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            txtPercentualAcrescimo.Text = 0
            txtValorAcrescimo.Text = 0.00

            txtPercentualAcrescimo.Focus()
        Else
            If IsNumeric(txtPercentualAcrescimo.Text) And CDbl(txtPercentualAcrescimo.Text) > 0 Then
                ' The value is derived from the percentage: 10 percent of a total of 200 gives
                ' 200*(10/100) = 20.00. A zero percentage leaves the value field unchanged.
                txtValorAcrescimo.Text = Format(CDbl(ed_VlTotal.Text) * (CDbl(txtPercentualAcrescimo.Text) / 100), "Standard")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the same Validating events as the two handlers above. It rewrites the text in
    ''' "Standard" format, or sets an "invalid value" error marker when the text is not numeric.
    ''' </summary>
    Private Sub CamposNumericosFlutuantes_Validating(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPercentualAcrescimo.Validating, txtValorAcrescimo.Validating
        If Not IsNumeric(sender.Text) Then
            Provider_Erro(frm_Principal.ErrorProvider, sender, "Valor Inválido")
        Else
            sender.Text = Format(sender.Text, "Standard")
            Provider_Erro(frm_Principal.ErrorProvider, sender, "")
        End If
    End Sub

    Private Sub AtualizarTotalAcrescimoItensOrcamento()

        Try

            ' CLng throws when the code field is not numeric. The handler then reports the error,
            ' and nothing is updated.
            Dim Codigo_Orcamento As Long = CLng(txt_Codigo.Text)

            'Atualiza Valor Acrescimo Itens
            Dim Vl_Total_Acrescimo = retornarValorConsulta(Of Decimal)($"SELECT ISNULL(SUM(VL_ACRESCIMO),0) FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = {Codigo_Orcamento}", 0, False)
            ' The value goes through FormatDecimalValue before being placed into the SQL text, and
            ' the row is selected by the same quote code used in the sum.
            CnBanco.Execute($"UPDATE TBL_ORCAMENTOS SET VL_ACRESCIMO_ITENS = {FormatDecimalValue(Vl_Total_Acrescimo)} " +
                                $"WHERE CD_ORCAMENTO = {Codigo_Orcamento}")

            'Grava MD5
            GravarMD5($"CD_ORCAMENTO = {Codigo_Orcamento}", "TBL_ORCAMENTOS", "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
