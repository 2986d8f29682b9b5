' Handles the service-order form's cargo origin and destination country fields, the two port-name
' fields, the currency field, and the field for the seller who referred the sale, and checks the
' order's items against the selected carteira. Country and seller codes are checked in Validating
' events. Each check queries through the shared CnBanco connection into a client-side ADODB
' Recordset. A miss sets an error on frm_Principal.ErrorProvider and cancels the focus change; a
' hit fills the matching label. Search buttons, and the Cd_Campo_Pesq key, write a tag into the
' shared frm_Nome before calling Centra_Pesquisa. The currency path goes through
' Financeiro.Moedas.Moeda and keeps MoedaCliente and Vl_Cotacao as form-wide state, which the
' quote-refresh button loads again.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Pais de Origem da Carga"
    ''' <summary>
    ''' Text equal to txt_DescCampo skips the lookup and leaves the label and error icon as they
    ''' are. Non-numeric text, including empty, clears the label and the error without cancelling,
    ''' so the field can be left blank.
    ''' </summary>
    Private Sub txt_Pais_Origem_Carga_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Pais_Origem_Carga.Validating
        Try
            If txt_Pais_Origem_Carga.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Pais_Origem_Carga.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando País de Origem da Carga."
                ' DoEvents lets the status bar repaint before the blocking database call.
                Application.DoEvents()
                Dim TbConsulta As New Recordset
                ' RsConsulta and TbConsulta refer to the same Recordset object, so Abrir_RecordSet
                ' opens the object that the With block then reads.
                Dim RsConsulta As Recordset : RsConsulta = TbConsulta
                Dim StrSql As String
                With RsConsulta
                    .ActiveConnection = CnBanco
                    ' A client-side cursor gives a real RecordCount once the recordset is open;
                    ' ADO server-side forward-only cursors can report -1, which would defeat the
                    ' zero test below.
                    .CursorLocation = CursorLocationEnum.adUseClient
                    StrSql = "SELECT CD_PAIS, DS_PAIS " _
                            & "FROM DBO.TBL_ENDERECO_PAIS " _
                            & "WHERE (CD_PAIS = " & txt_Pais_Origem_Carga.Text & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbConsulta, StrSql)
                    StrSql = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_Origem_Carga, "Nenhum Registro com este Código.")
                        ' Cancelling keeps focus in the textbox until the user types a code that
                        ' exists or clears it to non-numeric text.
                        e.Cancel = True
                    Else
                        ' Only the first returned row is read; its DS_PAIS becomes the visible
                        ' country name.
                        lbl_Pais_Origem_Carga.Text = .Fields("DS_PAIS").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_Origem_Carga, "")
                    End If
                    .Close()
                End With
                TbConsulta = Nothing
            Else
                lbl_Pais_Origem_Carga.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_Origem_Carga, "")
            End If
        Catch EX As Exception
            ' Errors are reported with the handler's own name added via reflection; e.Cancel is
            ' not set here, so a failed lookup still lets focus move on.
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pais_Origem_Carga_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pais_Origem_Carga.Click
        Try
            ' frm_Nome tells the shared search form which field asked; with Me.Name
            ' "frm_Ordem_Servico" it becomes "frm_Ordem_Servico_Pais_Origem_Carga".
            frm_Nome = Me.Name & "_Pais_Origem_Carga"
            Call Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, frm_Nome)
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Porto_Origem_Carga_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Porto_Origem_Carga.GotFocus
        Call ComFocus(txt_Porto_Origem_Carga, "Nome do Porto de Origem da Carga.", 1)
    End Sub

    Private Sub txt_Porto_Origem_Carga_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Porto_Origem_Carga.LostFocus
        Call SemFocus(txt_Porto_Origem_Carga, 1)
    End Sub

    Private Sub txt_Porto_Origem_Carga_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Porto_Origem_Carga.KeyPress
        ' Each typed character is passed through Letras, and whatever it returns replaces the key
        ' the textbox receives.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
#End Region

#Region "Pais de Destino da Carga"
    Private Sub txt_Pais_Destino_Carga_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Pais_Destino_Carga.GotFocus
        Call ComFocus(txt_Pais_Destino_Carga, "Código do País de Destino da Carga.", 1)
    End Sub

    Private Sub txt_Pais_Destino_Carga_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Pais_Destino_Carga.LostFocus
        Call SemFocus(txt_Pais_Destino_Carga, 1)
    End Sub

    Private Sub txt_Pais_Destino_Carga_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Pais_Destino_Carga.KeyPress
        ' Numeros works on character codes: typing '5' sends 53 to Numeros, and its integer result
        ' is converted back to the Char the textbox receives.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Pais_Destino_Carga_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Pais_Destino_Carga.KeyDown
        Try
            ' The search key opens the same search as the button by calling its click handler
            ' directly; the KeyEventArgs is passed on as plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Pais_Destino_Carga_Click(sender, e)
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the origin-country check, reading TBL_ENDERECO_PAIS and writing to
    ''' lbl_Pais_Destino_Carga and the destination field's error icon.
    ''' </summary>
    Private Sub txt_Pais_Destino_Carga_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Pais_Destino_Carga.Validating
        Try
            If txt_Pais_Destino_Carga.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Pais_Destino_Carga.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando País de Destino da Carga."
                Application.DoEvents()
                Dim TbConsulta As New Recordset
                Dim RsConsulta As Recordset : RsConsulta = TbConsulta
                Dim StrSql As String
                With RsConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    StrSql = "SELECT CD_PAIS, DS_PAIS " _
                            & "FROM DBO.TBL_ENDERECO_PAIS " _
                            & "WHERE (CD_PAIS = " & txt_Pais_Destino_Carga.Text & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbConsulta, StrSql)
                    StrSql = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_Destino_Carga, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Pais_Destino_Carga.Text = .Fields("DS_PAIS").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_Destino_Carga, "")
                    End If
                    .Close()
                End With
                TbConsulta = Nothing
            Else
                lbl_Pais_Destino_Carga.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_Destino_Carga, "")
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pais_Destino_Carga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pais_Destino_Carga.Click
        Try
            ' This tag differs from the origin button's only in its suffix; both open
            ' frm_PesqPadrao_Tres_Colunas.
            frm_Nome = Me.Name & "_Pais_Destino_Carga"
            Call Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, frm_Nome)
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Porto_Destino_Carga_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Porto_Destino_Carga.GotFocus
        Call ComFocus(txt_Porto_Destino_Carga, "Nome do Porto de Destino da Carga.", 1)
    End Sub

    Private Sub txt_Porto_Destino_Carga_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Porto_Destino_Carga.LostFocus
        Call SemFocus(txt_Porto_Destino_Carga, 1)
    End Sub

    Private Sub txt_Porto_Destino_Carga_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Porto_Destino_Carga.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
#End Region

#Region "Moeda"
    Private Sub txt_Moeda_GotFocus(sender As System.Object, e As System.EventArgs) Handles txt_Moeda.GotFocus
        ' Gets 0 as the last ComFocus argument, while the country fields pass 1; LostFocus still
        ' passes 1.
        Call ComFocus(txt_Moeda, "Código da Moeda.", 0)
    End Sub

    Private Sub txt_Moeda_LostFocus(sender As System.Object, e As System.EventArgs) Handles txt_Moeda.LostFocus
        Call SemFocus(txt_Moeda, 1)
    End Sub

    Private Sub txt_Moeda_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Moeda.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Moeda_Click(sender, e)
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Moeda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Moeda.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Moeda_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Moeda.Validating
        Try
            ' Zero or empty input counts as "no currency": for "0", "000" or "", both the code and
            ' the label are blanked and validation passes. AndAlso keeps Convert.ToInt32 from
            ' running on non-numeric text.
            If (IsNumeric(txt_Moeda.Text) AndAlso Convert.ToInt32(txt_Moeda.Text) = 0) Or String.IsNullOrEmpty(txt_Moeda.Text) Then
                txt_Moeda.Text = String.Empty
                lbl_Moeda.Text = String.Empty
                Exit Sub
            End If

            ' Unlike the country fields, the txt_DescCampo value does not just exit; it refreshes
            ' the quote through Get_Cotacao_Moeda first.
            If txt_Moeda.Text = txt_DescCampo Then
                Call Get_Cotacao_Moeda()
                Exit Sub
            End If

            If IsNumeric(txt_Moeda.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Moeda."
                Application.DoEvents()


                ' CarregarMoeda receives the typed code and the current Vl_Cotacao. A Nothing
                ' result is handled as "code not found" and keeps focus in the field.
                MoedaCliente = Financeiro.Moedas.Moeda.CarregarMoeda(txt_Moeda.Text, Vl_Cotacao)
                If IsNothing(MoedaCliente) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    ' The latest quote is fetched once and stored both on MoedaCliente and in the
                    ' form-level Vl_Cotacao. The later refresh button compares against that stored
                    ' object value.
                    MoedaCliente.Vl_Ultima_Cotacao = MoedaCliente.ObterValorUltimaCotacao()
                    Vl_Cotacao = MoedaCliente.Vl_Ultima_Cotacao

                    ' A currency row with no singular description is rejected: the code is
                    ' blanked, focus is held, and the label receives the Nothing value. The error
                    ' icon is still cleared below, since that call runs in both branches.
                    If IsNothing(MoedaCliente.Ds_Moeda_Singular) Then
                        txt_Moeda.Text = ""
                        lbl_Moeda.Text = MoedaCliente.Ds_Moeda_Singular
                        e.Cancel = True
                    Else
                        lbl_Moeda.Text = MoedaCliente.Ds_Moeda_Singular
                        ' The quote shown in txt_VlCotacao is the value just read from
                        ' ObterValorUltimaCotacao.
                        txt_VlCotacao.Text = Vl_Cotacao
                    End If

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
                End If
            Else
                lbl_Moeda.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Moeda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Moeda.Click
        Try
            frm_Nome = Me.Name & "_Moeda"
            ' The currency search passes the fixed name "frm_Financeiro_Moedas" to frm_PesqPadrao.
            ' After Centra_Pesquisa returns, the quote is refreshed only if txt_Moeda then holds a
            ' number.
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Financeiro_Moedas")
            If IsNumeric(txt_Moeda.Text) Then Call Get_Cotacao_Moeda()
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Atualizar_Valor_Ultima_Cotacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Atualizar_Valor_Ultima_Cotacao.Click
        Try
            ' The guards run in order: status "2" without X_OBS_Transporte blocks with a message;
            ' then a saved order (numeric lbl_Cod) and a numeric currency code are required.
            ' Finally, the update stops silently if either Verifica_Documento check returns True.
            If ed_Status.Text = "2" AndAlso X_OBS_Transporte = False Then
                MsgBox("Status não Permite Atualização no Valor da Cotação de Moeda!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            If IsNumeric(txt_Moeda.Text) = False Then Exit Sub
            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub                  'Não Fiscal
            If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then Exit Sub                     'Fiscal

            frm_Principal.st_Status.Text = "Aguarde... Buscando Status de Finalização."
            Application.DoEvents()

            ' The currency is loaded again here, so Cotacoes and UltimaCotacao reflect the
            ' database now rather than the state from field validation.
            MoedaCliente = Financeiro.Moedas.Moeda.CarregarMoeda(txt_Moeda.Text, Vl_Cotacao)
            If MoedaCliente.Cotacoes.Count > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Buscando Valor Última Cotação."
                Application.DoEvents()

                'Verificar Valor Menor que Zero
                If (MoedaCliente.UltimaCotacao.Vl_Cotacao <= 0) Then
                    Call MsgBox("Valor da Última Cotação é Menor ou Igual a Zero!" & vbNewLine _
                                & "Atualização não pode ser Realizada", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                'Comparar Valores
                If MoedaCliente.Vl_Ultima_Cotacao <> MoedaCliente.UltimaCotacao.Vl_Cotacao Then
                    ' Confirmation is asked only when the stored quote differs from the newest
                    ' one. If they are equal, the items are rewritten without a prompt. The value
                    ' shows with four decimals, so 5.25 appears as 5.2500, with separators from
                    ' the current culture.
                    If MsgBox("Confirma Atualizar o Valor da Cotação " & NomeTela & "?" & vbNewLine _
                        & "Data Última Cotação: " & Format(MoedaCliente.UltimaCotacao.Dt_Cotacao, "dd/MM/yyyy") & vbNewLine _
                            & "Valor Última Cotação: " & Format(CDbl(MoedaCliente.UltimaCotacao.Vl_Cotacao), "#,####0.0000"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                        Exit Sub
                    End If
                End If

                ' Both tables are updated for the same CD_ORDEM; each call runs regardless of the
                ' other's result, since they are separate statements.
                Dim itensAtualizadosLocais As Boolean = MoedaCliente.AtualizarItensComUltimaCotacao(NomeTela, "TBL_ORDEM_SERVICO", "TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM", lbl_Cod.Text)
                Dim itensAtualizadosMateriais As Boolean = MoedaCliente.AtualizarItensComUltimaCotacao(NomeTela, "TBL_ORDEM_SERVICO", "TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM", lbl_Cod.Text)

                ' The success message appears if either table reported an update. When both return
                ' False, nothing is shown, but the form still reloads below.
                If (itensAtualizadosLocais Or itensAtualizadosMateriais) Then
                    Call MsgBox("VALORES DA COTAÇÃO DA ORDEM DE SERVIÇO ATUALIZADA COM SUCESSO!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If
            Else
                ' With no quotes at all, nothing is updated and the form is not reloaded.
                Call MsgBox("Nenhuma Cotação de Moeda Localizada!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Exit Sub
            End If

            ' Setting Codigo_Pesquisado before Localizar reloads this same order, so the grids and
            ' totals show the rewritten values.
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Vendedor que Indicou a Venda"
    Private Sub txt_Vendedor_Indicador_Venda_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.GotFocus
        ' As with the currency field, GotFocus passes 0 and LostFocus passes 1 to the focus
        ' helpers.
        Call ComFocus(txt_Vendedor_Indicador_Venda, "Código do Vendedor que Indicou a Venda.", 0)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.LostFocus
        Call SemFocus(txt_Vendedor_Indicador_Venda, 1)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Vendedor_Indicador_Venda_Click(sender, e)
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the code in TBL_ENTIDADES by CD_ENTIDADE and shows DS_ENTIDADE. Unlike the country
    ''' handlers, the non-numeric branch clears only the label, so an earlier error icon stays on
    ''' the field.
    ''' </summary>
    Private Sub txt_Vendedor_Indicador_Venda_Indicador_Venda_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor_Indicador_Venda.Validating
        Try
            If txt_Vendedor_Indicador_Venda.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()
                Dim TbConsulta As New Recordset
                Dim RsConsulta As Recordset : RsConsulta = TbConsulta
                Dim StrSql As String

                With RsConsulta
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    StrSql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbConsulta, StrSql)
                    StrSql = String.Empty
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
                    End If
                    .Close()
                End With
                TbConsulta = Nothing
            Else
                lbl_Vendedor_Indicador_Venda.Text = ""
            End If
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vendedor_Indicador_Venda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Indicador_Venda.Click
        Try
            frm_Nome = Me.Name & "_Vendedor_Indicador_Venda"
            ' The caption is set on frm_PesqEntidades before it is shown, so the shared entity
            ' search appears as a seller search. "frm_Vendedor" is passed as the search context.
            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns True when at least one order item's material fails X_Carteira_Autorizada_Material
    ''' for txt_Carteira, so True means "something is not authorized". It returns the default False
    ''' when lbl_Cod is not numeric, when every item passes, or when an exception is caught.
    ''' </summary>
    Private Function Verificar_Itens_Autorizados_Carteira() As Boolean
        Try
            If IsNumeric(lbl_Cod.Text) = False Then Exit Function

            Dim NaoAutorizado As Boolean = False
            Call Busca_DataHora_Servidor(1)
            ' The message starts with a header line, and each rejected item adds one line. Two
            ' rejected items give three lines in total.
            Dim x_MsgNaoAutorizado As String = "Forma de Pagamento não autorizada para materiais na lista." & vbNewLine

            Dim TbItens As New Recordset
            Dim StrSql As String = ""

            Application.DoEvents()
            With TbItens
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                StrSql = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL  FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbItens, StrSql)
                StrSql = String.Empty
                ' With no items, the loop is skipped and the result stays False.
                If .RecordCount > 0 Then
                    Cursor.Current = Cursors.WaitCursor
                    Do While Not .EOF
                        ' Authorization is checked one material at a time against the carteira
                        ' code currently typed, not a saved value.
                        If X_Carteira_Autorizada_Material(Me, .Fields("CD_MATERIAL").Value, txt_Carteira.Text) = False Then
                            x_MsgNaoAutorizado += " Item: " & .Fields("CD_ITEM").Value & " Cód Material: " & .Fields("CD_MATERIAL").Value & " Material: " & .Fields("DS_MATERIAL").Value & vbNewLine
                            NaoAutorizado = True
                        End If
                        .MoveNext()
                    Loop
                End If
                .Close()
            End With
            TbItens = Nothing
            ' Only the failure case touches the error provider. An earlier carteira error is not
            ' cleared here when every item passes.
            If NaoAutorizado = True Then
                Call MsgBox(x_MsgNaoAutorizado, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Carteira não autorizada para materiais na lista.")
            End If
            Verificar_Itens_Autorizados_Carteira = NaoAutorizado
        Catch EX As Exception
            Call Trata_Erros(EX.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

End Class
