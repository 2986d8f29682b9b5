' Event handlers for the invoice form: one button writes an ICMS substitution summary into the
' observation box, and other handlers filter keystrokes, show focus prompts and validate a SPED
' message code. The rest open related forms: the message search, NF-e service queries, the
' correction letter and the cancellation e-mail. The ICMS handler reads item rows from the
' database through ADODB recordsets and picks its formula by the form-level Cod_Tipo_Empresa.
' Several handlers set the globals frm_Nome or frm_Chamou just before opening a shared form, so
' that assignment must stay ahead of the Centra_Pesquisa call. Errors in most handlers go to
' Trata_Erros, tagged with the handler's name.
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the substitution summary only when Cod_Tipo_Empresa is 3 or 5; any other value falls
    ''' through the Select and leaves txt_OBS unchanged. Case 3 adds up per-item values and appends
    ''' them to the existing text, while case 5 replaces the text with totals computed by the query.
    ''' </summary>
    Private Sub btn_Mensagem_ICMS_TRR_Click(sender As Object, e As EventArgs) Handles btn_Mensagem_ICMS_TRR.Click
        Try

            Select Case Cod_Tipo_Empresa
                Case 3

                    ' Both codes go straight into SQL and into the tax-grid lookup, so a
                    ' non-numeric launch or client code ends the handler silently.
                    If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
                    If IsNumeric(txt_Cliente.Text) = False Then Exit Sub

                    ' Stops with a warning before any recordset is opened when the launch has no
                    ' item rows.
                    If Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & lbl_Cod.Text) <= 0 Then
                        MsgBox("Nenhum Produto Localizado para Cálculo!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    Dim TbSelect As New ADODB.Recordset
                    Dim TbSQL As String
                    With TbSelect
                        .ActiveConnection = CnBanco
                        ' A client-side cursor (3) is used so that RecordCount returns the real
                        ' row count checked below.
                        .CursorLocation = 3
                        TbSQL = "SELECT CD_MATERIAL, AL_ICMS, NR_MARGEM_ST_MATERIAL, VL_BASE_ICMS," &
                                " VL_ICMS, VL_IPI, VL_BASE_ICMS_SUBST, X_IPI_BICMS, X_IPI_BICMSST" &
                                " FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS" &
                                " WHERE CD_LANCAMENTO = " & lbl_Cod.Text
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSelect, TbSQL)
                        TbSQL = ""
                        ' The Finally closes the recordset even if a conversion inside the loop
                        ' throws; the exception still reaches the outer Catch.
                        Try
                        If .RecordCount > 0 Then
                            Dim VL_BC_ICMS_ST_RET_ULT_ENT, VL_TRIB_Icms, St_Margem_STMaterial, VL_ALQ_INTER_DEST_PART As String
                            ' These four values are reassigned for every item; they only carry
                            ' numbers and are run through CDbl before each calculation.
                            VL_BC_ICMS_ST_RET_ULT_ENT = 0
                            VL_TRIB_Icms = 0
                            St_Margem_STMaterial = 0
                            VL_ALQ_INTER_DEST_PART = 0
                            Dim Ds_Grade_Tributaria As New DataSet

                            frm_Principal.st_Status.Text = "Aguarde... Buscando UF Entidade."
                            Application.DoEvents()

                            Dim UF_Entidade As String
                            ' The client's UF is looked up once and reused for the tax-grid lookup
                            ' of every item in the loop.
                            UF_Entidade = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_UF", "SEL_CLIENTES", "CD_ENTIDADE = " & txt_Cliente.Text, "", "", False)

                            ' The two running totals are reset here, so clicking again recomputes
                            ' them rather than adding to the previous click's sums.
                            Vl_Base_GNRE_ST = 0
                            VL_GNRE_ST = 0
                            Do While .EOF = False
                                Ds_Grade_Tributaria.Clear()
                                ' The first row of the first table returned for this item can
                                ' override the margin and the rate; the item's own columns are the
                                ' fallback.
                                Ds_Grade_Tributaria = Get_Grade_Tributaria(Me, "", txt_Cliente.Text, .Fields("CD_MATERIAL").Value, UF_Entidade, False, 0, 0)
                                If Ds_Grade_Tributaria.Tables.Count > 0 Then
                                    If Ds_Grade_Tributaria.Tables(0).Rows.Count > 0 Then
                                        ' A grid margin is used only when it is greater than zero,
                                        ' and the same rule applies to AL_ICMS_SUBST below; when
                                        ' the grid has no tables or no rows, both values come from
                                        ' the item.
                                        If CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString) > 0 Then
                                            St_Margem_STMaterial = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                        Else
                                            St_Margem_STMaterial = .Fields("NR_MARGEM_ST_MATERIAL").Value
                                        End If
                                        'ALIQUOTA DE ICMS
                                        If CDbl(Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString) > 0 Then
                                            VL_ALQ_INTER_DEST_PART = Ds_Grade_Tributaria.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                                        Else
                                            VL_ALQ_INTER_DEST_PART = .Fields("AL_ICMS").Value
                                        End If
                                    Else
                                        St_Margem_STMaterial = .Fields("NR_MARGEM_ST_MATERIAL").Value
                                        VL_ALQ_INTER_DEST_PART = .Fields("AL_ICMS").Value
                                    End If

                                Else
                                    'MARGEM_ST_MATERIAL
                                    St_Margem_STMaterial = .Fields("NR_MARGEM_ST_MATERIAL").Value
                                    'ALIQUOTA DE ICMS
                                    VL_ALQ_INTER_DEST_PART = .Fields("AL_ICMS").Value
                                End If

                                'BASE DE CALCULO ST ULTIMA ENTRADA'
                                If .Fields("X_IPI_BICMS").Value = False And .Fields("X_IPI_BICMSST").Value = True Then
                                    ' IPI is added to the base only when X_IPI_BICMS is False and
                                    ' X_IPI_BICMSST is True. Example: margin 40, VL_BASE_ICMS 1000
                                    ' and VL_IPI 100 give 1.4 × 1100 = 1540; without IPI the base
                                    ' is 1.4 × 1000 = 1400.
                                    VL_BC_ICMS_ST_RET_ULT_ENT = (1 + ((CDbl(St_Margem_STMaterial) / 100))) * CDbl(.Fields("VL_BASE_ICMS").Value + .Fields("VL_IPI").Value)
                                Else
                                    VL_BC_ICMS_ST_RET_ULT_ENT = (1 + ((CDbl(St_Margem_STMaterial) / 100))) * CDbl(.Fields("VL_BASE_ICMS").Value)
                                End If

                                'VALOR DE ICMS ST RETIDO'
                                If CDbl(St_Margem_STMaterial) > 0 Then
                                    ' Retained value = rate% × ST base − the item's own VL_ICMS.
                                    ' Example: rate 18, base 1540 and VL_ICMS 180 give 277.20 −
                                    ' 180 = 97.20. The result is negative when VL_ICMS exceeds the
                                    ' product, and it is added to the total as is.
                                    VL_TRIB_Icms = ((CDbl(VL_ALQ_INTER_DEST_PART) / 100) * CDbl(VL_BC_ICMS_ST_RET_ULT_ENT)) - CDbl(.Fields("VL_ICMS").Value)
                                Else
                                    ' With a zero (or negative) margin both the value and the base
                                    ' are zeroed, so the item adds nothing to either total.
                                    VL_TRIB_Icms = 0
                                    VL_BC_ICMS_ST_RET_ULT_ENT = 0
                                End If


                                ' The totals accumulate across all items of the launch and are
                                ' written to txt_OBS only after the loop ends.
                                Vl_Base_GNRE_ST = CDbl(Vl_Base_GNRE_ST) + CDbl(VL_BC_ICMS_ST_RET_ULT_ENT)
                                VL_GNRE_ST = CDbl(VL_GNRE_ST) + CDbl(VL_TRIB_Icms)

                                .MoveNext()
                            Loop

                            ' Existing observation text is kept, and the summary is appended after
                            ' a space; a blank box gets the summary alone. "Standard" formatting
                            ' gives thousand separators and two decimals in the current culture.
                            If Trim(txt_OBS.Text) <> "" Then
                                txt_OBS.Text = txt_OBS.Text & " " & "Valor Base Icms Substituição: " & Format(CDbl(Vl_Base_GNRE_ST), "Standard") & " Valor Icms Substituição: " & Format(CDbl(VL_GNRE_ST), "Standard")
                            Else
                                txt_OBS.Text = "Valor Base Icms Substituição: " & Format(CDbl(Vl_Base_GNRE_ST), "Standard") & " Valor Icms Substituição: " & Format(CDbl(VL_GNRE_ST), "Standard")
                            End If

                        End If
                        Finally
                        .Close()
                        End Try
                    End With

                Case 5

                    If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
                    If IsNumeric(ed_Filial.Text) = False Then Exit Sub
                    If IsNumeric(txt_Cliente.Text) = False Then Exit Sub

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valores de Pauta."
                    Application.DoEvents()

                    Dim TbSelect As New ADODB.Recordset
                    Dim TbSQL As String
                    With TbSelect
                        .ActiveConnection = CnBanco
                        .CursorLocation = 3
                        ' Sums quantity × unit price for the filial and the entity columns. HAVING
                        ' COUNT(*) > 0 makes the aggregate return no row when there are no items,
                        ' so RecordCount is 0 and txt_OBS is left untouched.
                        TbSQL = "SELECT SUM(NR_QUANTIDADE * VL_UNITARIO_PAUTA_FILIAL) AS VL_BASE_ORIGEM," &
                                " SUM(NR_QUANTIDADE * VL_UNITARIO_PAUTA_ENTIDADE) AS VL_BASE_DESTINO" &
                                " FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS" &
                                " WHERE CD_LANCAMENTO = " & lbl_Cod.Text &
                                " HAVING COUNT(*) > 0"
                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSelect, TbSQL)
                        TbSQL = ""
                        If .RecordCount > 0 Then
                            ' Unlike case 3, this case discards any existing observation text
                            ' before writing.
                            txt_OBS.Clear()
                            ' When Verifica_UF_Filial_Entidade returns False, both origin and
                            ' destination lines are written; when it returns True, only the origin
                            ' line is. Each ICMS figure is base × 12 / 100, e.g. a base of 1000
                            ' shows 120.00.
                            If Verifica_UF_Filial_Entidade(CInt(ed_Filial.Text), CInt(txt_Cliente.Text)) = False Then
                                txt_OBS.Text = "BASE DE CALCULO ORIGEM R$ " & Format(CDbl(.Fields("VL_BASE_ORIGEM").Value), "Standard") & " - ICMS " & Format(CDbl((.Fields("VL_BASE_ORIGEM").Value * 12) / 100), "Standard") & vbNewLine &
                                         "BASE DE CALCULO DESTINO R$ " & Format(CDbl(.Fields("VL_BASE_DESTINO").Value), "Standard") & " - ICMS " & Format(CDbl((.Fields("VL_BASE_DESTINO").Value * 12) / 100), "Standard")

                            Else
                                txt_OBS.Text = "BASE DE CALCULO ORIGEM R$ " & Format(CDbl(.Fields("VL_BASE_ORIGEM").Value), "Standard") & " - ICMS " & Format(CDbl((.Fields("VL_BASE_ORIGEM").Value * 12) / 100), "Standard")
                            End If
                        End If
                        .Close()
                    End With


            End Select

        Catch es As Exception
            ' Failures from either case, including CDbl on a null field, end up here with the
            ' handler name attached.
            Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_GerarGNRESubstituicaoTributaria_Click(sender As Object, e As EventArgs) Handles btn_GerarGNRESubstituicaoTributaria.Click
    End Sub

    Private Sub txt_NrVolumes_GotFocus(sender As Object, e As EventArgs) Handles txt_NrVolumes.GotFocus
        ' ComFocus receives the prompt text shown while this field has focus; SemFocus on
        ' LostFocus is its counterpart.
        Call ComFocus(txt_NrVolumes, "Númeração dos Volumes.", 1)
    End Sub

    Private Sub txt_NrVolumes_LostFocus(sender As Object, e As EventArgs) Handles txt_NrVolumes.LostFocus
        Call SemFocus(txt_NrVolumes, 1)
    End Sub

    Private Sub txt_NrVolumes_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrVolumes.KeyPress
        ' Letras filters the typed character directly, while the Numeros-style filters used
        ' elsewhere work on character codes, hence the AscW/ChrW wrapping there.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_ObsSped_GotFocus(sender As Object, e As EventArgs) Handles txt_OBSSped.GotFocus
        Call ComFocus(txt_OBSSped, "Observação Padrão.", 1)
    End Sub

    Private Sub txt_ObsSped_LostFocus(sender As Object, e As EventArgs) Handles txt_OBSSped.LostFocus
        Call SemFocus(txt_OBSSped, 1)
    End Sub

    Private Sub txt_ObsSped_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_OBSSped.KeyPress
        ' Numeros receives the key's character code and returns a code, which is turned back into
        ' the character to accept.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_ObsSped_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_OBSSped.KeyDown
        Try
            Select Case e.KeyCode
                ' Pressing the key held in Cd_Campo_Pesq opens the same message search as the
                ' button.
                Case Is = Cd_Campo_Pesq
                    Call btn_ObsSped_Click(sender, e)
            End Select
        Catch es As Exception
            Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_ObsSped_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_OBSSped.Validating
        Try
            ' Validation is skipped when the text equals txt_DescCampo.
            If Me.txt_OBSSped.Text = txt_DescCampo Then Exit Sub

            ' A numeric code is looked up in TBL_MENSAGENS. When it is not found, an error is
            ' shown and e.Cancel keeps focus in the field; when found, the message goes into
            ' lbl_OBSSped. Any non-numeric text, including empty, clears the label and the error
            ' without a query and passes validation.
            If IsNumeric(Me.txt_OBSSped.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Observação SPED."
                Application.DoEvents()
                Dim TbSelect As New ADODB.Recordset
                Dim TbSQL As String
                With TbSelect
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                    TbSQL = "SELECT DS_MENSAGEM FROM DBO.TBL_MENSAGENS WHERE CD_MENSAGEM = " & txt_OBSSped.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbSelect, TbSQL)
                    TbSQL = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_OBSSped, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' Providing an empty message clears any error left by an earlier failed
                        ' lookup.
                        Me.lbl_OBSSped.Text = .Fields("DS_MENSAGEM").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_OBSSped, "")
                    End If
                    .Close()
                End With
            Else
                Me.lbl_OBSSped.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_OBSSped, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ObsSped_Click(sender As Object, e As EventArgs) Handles btn_OBSSped.Click
        Try

            ' frm_Nome must be set before Centra_Pesquisa so the value is already in place when
            ' the shared search form opens for "frm_Mensagem".
            frm_Nome = Me.Name & "_Mensagem_SPED"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Mensagem")

        Catch es As Exception
            Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Gerar_Financeiro_lick(sender As Object, e As EventArgs) Handles btn_Gerar_Financeiro.Click
        ' Runs only when ed_Status is numeric and equals 2, and only after the user confirms; any
        ' other status does nothing, with no message.
        If IsNumeric(ed_Status.Text) AndAlso CDbl(ed_Status.Text) = 2 Then
            If MsgBox("Confirma Gerar Financeiro do Lançamento Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            Call Gera_Contas_AReceber(True)
        End If
    End Sub

    Private Sub txt_NrOrdemCarregamento_GotFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCarregamento.GotFocus
        Call ComFocus(txt_NrOrdemCarregamento, "Númeração da Ordem de Carregamento.", 1)
    End Sub

    Private Sub txt_NrOrdemCarregamento_LostFocus(sender As Object, e As EventArgs) Handles txt_NrOrdemCarregamento.LostFocus
        Call SemFocus(txt_NrOrdemCarregamento, 1)
    End Sub

    Private Sub txt_NrOrdemCarregamento_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrOrdemCarregamento.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub btn_NFeConsultaDisponiblidadeDosServicosOnLine_Click(sender As Object, e As EventArgs) Handles btn_NFeConsultaDisponiblidadeDosServicosOnLine.Click
        Try
            ' This button and the next one open the same frm_Nfe_Consulta; only the suffix put
            ' into frm_Nome differs between them.
            frm_Nome = Me.Name & "_Disponibilidade"
            Call Centra_Pesquisa(frm_Nfe_Consulta, "")
        Catch es As Exception
            Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_NFeConsultaRelacaoDosWebServicesOnLine_Click(sender As Object, e As EventArgs) Handles btn_NFeConsultaRelacaoDosWebServicesOnLine.Click
        Try
            frm_Nome = Me.Name & "_WebService"
            Call Centra_Pesquisa(frm_Nfe_Consulta, "")
        Catch es As Exception
            Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Regra_OBS_Click(sender As Object, e As EventArgs) Handles btn_Regra_OBS.Click
        Try
            Call Gerar_Mensagem_Regra()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_PrDesconto_Financeiro_GotFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto_Financeiro.GotFocus
        Call ComFocus(txt_PrDesconto_Financeiro, "Percentual Desconto Financeiro.", 0)
    End Sub

    Private Sub txt_PrDesconto_Financeiro_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrDesconto_Financeiro.KeyPress
        ' NumerosD gets the active control's current text along with the key code, so it can
        ' decide using what has already been typed.
        e.KeyChar = ChrW(NumerosD(AscW(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_Financeiro_LostFocus(sender As Object, e As EventArgs) Handles txt_PrDesconto_Financeiro.LostFocus
        Call SemFocus(txt_PrDesconto_Financeiro, 1)
    End Sub

    Private Sub txt_PrDesconto_Financeiro_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto_Financeiro.Validating
        Try
            ' Formata_Campos runs only when the text differs from txt_DescCampo.
            If txt_PrDesconto_Financeiro.Text = txt_DescCampo Then Exit Sub
            Formata_Campos()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Carta_Correcao_Eletronica_Click(sender As Object, e As EventArgs) Handles btn_Carta_Correcao_Eletronica.Click
        Try

            If IsNumeric(Me.lbl_Cod.Text) = False Then
                Exit Sub
            End If

            ' Only the first three characters of the status text are compared, so any text after
            ' the code does not matter.
            If Mid(ed_Status_NFE.Text, 1, 3) = "100" Then
                Call Centra_Detalhamento(frm_Notas_Faturamento_Carta_Correcao, 1)
            Else
                MsgBox("Status da Documento Atual não Permite Lançamento de Carta de Correção Eletrônica!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_NFe_ReEnviar_XML_Cancelamento_Click(sender As Object, e As EventArgs) Handles btn_NFe_ReEnviar_XML_Cancelamento.Click

        Try

            If IsNumeric(Me.lbl_Cod.Text) = False Then
                Exit Sub
            End If

            ' Only a status starting with "101" may proceed; anything else shows a message saying
            ' the NF-e is not in cancellation status.
            If Mid(ed_Status_NFE.Text, 1, 3) <> "101" Then
                MsgBox("Status da NF-e Diferente de Cancelamento!" & vbNewLine & "Impossível Re-Enviar XML de Cancelanento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' DefaultButton2 makes No the default answer, so pressing Enter does not send the
            ' e-mail.
            If MsgBox("Confirma Re-Enviar Email com o Protocolo de Cancelamento para o Destinatário? " & Me.ed_Documento.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then


                ' PDF files named with this session's Sessao_ID (Danfe, Dacte and two Boleto
                ' paths) are deleted before the e-mail form opens, so files from an earlier send
                ' in the same session are not left in place.
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Sessao_ID & ".pdf") = True Then
                    Call System.IO.File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Sessao_ID & ".pdf")
                End If
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Sessao_ID & ".pdf") = True Then
                    Call System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Sessao_ID & ".pdf")
                End If
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Sessao_ID & ".pdf") = True Then
                    Call System.IO.File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Sessao_ID & ".pdf")
                End If
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Sessao_ID & ".pdf") = True Then
                    Call System.IO.File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Sessao_ID & ".pdf")
                End If

                ' frm_Chamou carries the "_Cancelamento" suffix and must be assigned before
                ' frm_Email is opened.
                frm_Chamou = Me.Name & "_Cancelamento"
                Call Centra_Pesquisa_Sem_Maximizar(frm_Email)
            End If

        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_tomador_Frete_GotFocus(sender As Object, e As EventArgs) Handles txt_tomador_Frete.GotFocus
        Call ComFocus(txt_tomador_Frete, "Código do Tomador do Frete.", 1)
    End Sub

    Private Sub txt_tomador_Frete_LostFocus(sender As Object, e As EventArgs) Handles txt_tomador_Frete.LostFocus
        Call SemFocus(txt_tomador_Frete, 1)
    End Sub

    Private Sub txt_tomador_Frete_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_tomador_Frete.KeyPress
        ' As with txt_OBSSped, only characters accepted by Numeros reach the field.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_tomador_Frete_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_tomador_Frete.KeyDown
        Try
            Select Case e.KeyCode
                Case Is = Cd_Campo_Pesq
                    ' The search key calls btn_tomador_Frete_Click, the same handler as the search
                    ' button.
                    Call btn_tomador_Frete_Click(sender, e)
            End Select
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
