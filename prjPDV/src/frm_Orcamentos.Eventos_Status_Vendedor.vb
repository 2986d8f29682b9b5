' Handles entry, keystroke filtering and validation for the header fields of the quote form:
' customer name, notes, header text, status, seller, taxes, validity, delivery term and branch.
' Each box calls ComFocus with a description when it gains focus and SemFocus when it loses it.
' Code fields look up their description through the shared CnBanco connection with a client-side
' Recordset opened by Abrir_RecordSet, and report problems on frm_Principal.ErrorProvider through
' Provider_Erro. Pressing Enter in the notes box saves the record through Gravar and can then open
' item entry. Every handler that catches exceptions sends the message and its own name to
' Trata_Erros.
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    Private Sub txt_Cliente_Digitado_GotFocus(sender As Object, e As EventArgs) Handles txt_Cliente_Digitado.GotFocus

        ComFocus(txt_Cliente_Digitado, "Nome do Cliente.", 0)

    End Sub

    Private Sub txt_Cliente_Digitado_LostFocus(sender As Object, e As EventArgs) Handles txt_Cliente_Digitado.LostFocus

        SemFocus(txt_Cliente_Digitado, 1)

    End Sub

    Private Sub txt_Cliente_Digitado_Validating(sender As Object, e As CancelEventArgs) Handles txt_Cliente_Digitado.Validating

        Try

            ' When the text equals txt_DescCampo, the handler leaves without setting or clearing
            ' any error.
            If txt_Cliente_Digitado.Text = txt_DescCampo Then Exit Sub

            ' Trim makes whitespace-only text count as empty. The error is only shown: e.Cancel is
            ' not set, so focus can still leave the box.
            If Trim(txt_Cliente_Digitado.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente_Digitado, "Nome do Cliente é Obrigatório")
            Else
                ' Passing an empty message clears an error left by an earlier validation of this
                ' box.
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente_Digitado, "")
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus

        ComFocus(txt_OBS, "Observações Gerais.", 0)

    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus

        SemFocus(txt_OBS, 1)

    End Sub

    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown

        Try

            ' When exactly Control is the modifier, the key is left to the text box. Ctrl+Enter
            ' therefore never reaches the save logic below, while Ctrl+Shift+Enter still does.
            If e.Modifiers = (Keys.Control) Then Exit Sub

            If e.KeyCode = Keys.Enter Then

                ' Suppressing the key press stops Enter from reaching the text box as typed input.
                e.SuppressKeyPress = True

                ' A non-numeric lbl_Cod takes the first-save path. If lbl_Cod is still not numeric
                ' after Gravar(0), the handler stops, so the item prompt is not offered.
                If Not IsNumeric(lbl_Cod.Text) Then

                    Call Gravar(0)

                    If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

                Else

                    ' For a record that already has a code, saving happens only when the
                    ' permission field X_ALTERAR is true and btn_Editar is disabled. The user must
                    ' confirm, and No is the default button.
                    If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                        If btn_Editar.Enabled = False Then

                            If MsgBox("Salvar Registro?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle), My.Application.Info.Title) = MsgBoxResult.Yes Then

                                If IsNumeric(lbl_Cod.Text) Then

                                    Dim Cupom_Fiscal As String

                                    Cupom_Fiscal = ""

                                    ' Reads NR_CUPOM_FISCAL from TBL_PDV for this quote's code. A
                                    ' numeric result blocks the save, sets Codigo_Pesquisado and
                                    ' reloads the record through Localizar, discarding nothing
                                    ' else in this handler.
                                    Cupom_Fiscal = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                                    If IsNumeric(Cupom_Fiscal) Then

                                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine & "Cupom Fiscal Nr.: " & Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                        If IsNumeric(lbl_Cod.Text) Then

                                            Codigo_Pesquisado = lbl_Cod.Text

                                            Localizar()

                                        End If

                                        Exit Sub

                                    End If

                                End If

                                Call Gravar(0)

                            End If

                        End If

                    End If

                End If

                ' This check also runs when the user answered No or lacked permission, so whether
                ' item entry is offered depends only on btn_Salvar's state at this point.
                If btn_Salvar.Enabled = False Then

                    If MsgBox("Deseja Informar os Itens?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), My.Application.Info.Title) = MsgBoxResult.Yes Then

                        ' The KeyEventArgs is passed on as the click handler's EventArgs.
                        Call btn_Detalhamento_Itens_Click(Me, e)

                    End If

                End If

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Cabecalho_GotFocus(sender As Object, e As EventArgs) Handles txt_Cabecalho.GotFocus

        Try

            ComFocus(txt_Cabecalho, "Dados/Informações no Cabeçalho do Orçamento.", 0)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Cabecalho_LostFocus(sender As Object, e As EventArgs) Handles txt_Cabecalho.LostFocus

        Try

            SemFocus(txt_Cabecalho, 1)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub ed_Status_GotFocus(sender As Object, e As EventArgs) Handles ed_Status.GotFocus

        ComFocus(ed_Status, "Código do Status.", 1)

    End Sub

    Private Sub ed_Status_LostFocus(sender As Object, e As EventArgs) Handles ed_Status.LostFocus

        SemFocus(ed_Status, 1)

    End Sub

    Private Sub ed_Status_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_Status.KeyPress

        ' The character code goes through Numeros and the returned code replaces the typed
        ' character. txt_Vendedor and txt_PrEntrega filter their keys the same way.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub ed_Status_Validating(sender As Object, e As CancelEventArgs) Handles ed_Status.Validating

        Try

            ' Text that is not numeric, including an empty box, clears the description and the
            ' error, so the status code is not required here.
            If IsNumeric(ed_Status.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Status."
                ' DoEvents lets the status bar message show before the query runs.
                Application.DoEvents()

                Dim TbStatus As New Recordset

                With TbStatus

                    .ActiveConnection = CnBanco
                    ' A client-side cursor gives an accurate RecordCount, which the check below
                    ' relies on.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim Qr_Sql As String

                    ' The code goes into the SQL unquoted, which depends on the IsNumeric test
                    ' above.
                    Qr_Sql = "SELECT CD_STATUS, DS_STATUS FROM DBO.TBL_STATUS WHERE CD_STATUS = " & ed_Status.Text
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Name, TbStatus, Qr_Sql)
                    Qr_Sql = String.Empty

                    If .RecordCount = 0 Then
                        ' An unknown status only shows the error. e.Cancel is not set and
                        ' lbl_Status keeps its previous text.
                        Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "Nenhum Status com este Código")
                    Else
                        lbl_Status.Text = .Fields("DS_STATUS").Value

                        Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")
                    End If

                    .Close()

                End With

                ' Drops the Recordset reference after Close.
                TbStatus = Nothing

            Else

                lbl_Status.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, ed_Status, "")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.GotFocus

        ComFocus(txt_Vendedor, "Código do Vendedor.", 0)

    End Sub

    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.LostFocus

        SemFocus(txt_Vendedor, 1)

    End Sub

    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Vendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor.KeyDown

        Try

            ' The key held in Cd_Campo_Pesq opens the seller search, just as the button does.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Vendedor_Click(sender, e)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Vendedor_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vendedor.Validating

        Try

            ' An empty box is flagged and its description cleared before the txt_DescCampo test,
            ' so an empty seller code always shows the error.
            If txt_Vendedor.Text = "" Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""

                Exit Sub

            End If

            If txt_Vendedor.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Vendedor.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()

                Dim TbVendedor As New Recordset

                With TbVendedor

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim Qr_Sql As String

                    ' The entity must be flagged as a seller. It must also have no branch
                    ' restriction, name exactly the current branch, or list it in the
                    ' semicolon-separated DS_FILIAIS_ACESSO. Wrapping the list in ';' matches
                    ' whole entries: with '1;12' and branch 2, ';1;12;' does not match '%;2;%',
                    ' while branch 12 does. The text returned by Get_Filtro_Entidade_Filial(Me) is
                    ' appended to the end of the WHERE clause.
                    Qr_Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES" _
                           & " WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1" _
                           & " AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')" _
                           & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Name, TbVendedor, Qr_Sql)
                    Qr_Sql = String.Empty

                    If .RecordCount = 0 Then

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        ' Cancelling keeps focus in the box until a valid seller code is entered.
                        ' lbl_Vendedor keeps its previous name meanwhile.
                        e.Cancel = True

                    Else

                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")

                    End If

                    .Close()

                End With

                TbVendedor = Nothing

            Else

                ' Non-numeric text clears the name and shows the required-field error, but focus
                ' is not held.
                lbl_Vendedor.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Vendedor_Click(sender As Object, e As EventArgs) Handles btn_Vendedor.Click

        Try

            ' frm_Nome is set before the search form opens. The "_Vendedor" suffix makes it differ
            ' from the plain form name that btn_PrEntrega_Click stores.
            frm_Nome = Me.Name & "_Vendedor"

            frm_PesqEntidades.Text = "Pesquisa Vendedores"

            Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Impostos_GotFocus(sender As Object, e As EventArgs) Handles txt_Impostos.GotFocus

        ComFocus(txt_Impostos, "Descrição dos Impostos do Orçamento.", 0)

    End Sub

    Private Sub txt_Impostos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Impostos.KeyPress

        ' Letras takes and returns the character itself, unlike the code-based Numeros filter.
        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Impostos_LostFocus(sender As Object, e As EventArgs) Handles txt_Impostos.LostFocus

        SemFocus(txt_Impostos, 1)

    End Sub

    Private Sub txt_Impostos_Validating(sender As Object, e As CancelEventArgs) Handles txt_Impostos.Validating

        Try

            If txt_Impostos.Text = txt_DescCampo Then Exit Sub

            ' As with the customer name, blank text is flagged without cancelling validation.
            If Trim(txt_Impostos.Text) = "" Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Impostos, "Descrição dos Impostos é Obrigatório.")

            Else

                Provider_Erro(frm_Principal.ErrorProvider, txt_Impostos, "")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Validade_GotFocus(sender As Object, e As EventArgs) Handles txt_Validade.GotFocus

        ComFocus(txt_Validade, "Prazo de Validade do Orçamento.", 0)

    End Sub

    Private Sub txt_Validade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Validade.KeyPress

        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Validade_LostFocus(sender As Object, e As EventArgs) Handles txt_Validade.LostFocus

        SemFocus(txt_Validade, 1)

    End Sub

    Private Sub txt_Validade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Validade.Validating

        Try

            If txt_Validade.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_Validade.Text) = "" Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Validade, "Prazo de Validade do Orçamento é Obrigatório.")

            Else

                Provider_Erro(frm_Principal.ErrorProvider, txt_Validade, "")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_PrEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_PrEntrega.GotFocus

        ComFocus(txt_PrEntrega, "Código do Prazo de Entrega.", 0)

    End Sub

    Private Sub txt_PrEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_PrEntrega.LostFocus

        SemFocus(txt_PrEntrega, 1)

    End Sub

    Private Sub txt_PrEntrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrEntrega.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_PrEntrega_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrEntrega.Validating

        Try

            ' An empty delivery term is flagged and its description cleared even before the
            ' txt_DescCampo test.
            If txt_PrEntrega.Text = "" Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_PrEntrega, "Código do Prazo de Entrega é Obrigatório.")
                lbl_PrEntrega.Text = ""

                Exit Sub

            End If

            If txt_PrEntrega.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_PrEntrega.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Prazo de Entrega."
                Application.DoEvents()

                Dim TbPrEntrega As New Recordset

                With TbPrEntrega

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim Qr_Sql As String

                    Qr_Sql = "SELECT DS_PRAZO_ENTREGA, NR_DIAS FROM DBO.TBL_PRAZO_ENTREGA WHERE CD_PRAZO_ENTREGA = " & txt_PrEntrega.Text
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Name, TbPrEntrega, Qr_Sql)
                    Qr_Sql = String.Empty

                    ' The Finally block closes the Recordset even when filling the fields throws,
                    ' for example when CDate cannot parse txt_DtEmissao. The exception then
                    ' reaches the outer Catch.
                    Try

                    If .RecordCount = 0 Then

                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrEntrega, "Nenhum Prazo de Entrega com este Código.")
                        ' Unlike the status field, an unknown delivery term holds focus in the
                        ' box.
                        e.Cancel = True

                    Else

                        lbl_PrEntrega.Text = .Fields("DS_PRAZO_ENTREGA").Value

                        ' The delivery date is the emission date plus NR_DIAS days, written as
                        ' dd/MM/yyyy. With NR_DIAS = 10 it is ten days after the emission date,
                        ' and AddDays handles month and year rollover. CDate reads txt_DtEmissao
                        ' using the current culture.
                        txt_DtEntrega.Text = Format(CDate(txt_DtEmissao.Text).AddDays(.Fields("NR_DIAS").Value), "dd/MM/yyyy")

                        Provider_Erro(frm_Principal.ErrorProvider, txt_PrEntrega, "")

                    End If

                    Finally

                    .Close()

                    End Try

                End With

                TbPrEntrega = Nothing

            Else

                lbl_PrEntrega.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_PrEntrega, "Código do Prazo de Entrega é Obrigatório.")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub txt_PrEntrega_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_PrEntrega.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then Call btn_PrEntrega_Click(sender, e)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Private Sub btn_PrEntrega_Click(sender As Object, e As EventArgs) Handles btn_PrEntrega.Click

        Try

            ' Here frm_Nome is the plain form name, with no suffix.
            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqPrazo_Entrega, "frm_Prazo_Entrega")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try
    End Sub

    Private Sub ed_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles ed_Filial.KeyDown

        Try

            ' The search key opens the branch lookup through btn_Filial_Click.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Filial_Click(sender, e)

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name, Name, Nothing)

        End Try

    End Sub

    Public Function Get_Contato_Entidade(Cod_Entidade As String) As String

        Try

            Get_Contato_Entidade = ""

        Catch ex As Exception

            Get_Contato_Entidade = ""

        End Try

    End Function

End Class
