' Handles field events on the products tab of a service-order form: unit price, quantity and
' total, the technician and delivery date, notes, brand and model. Most fields follow one pattern:
' GotFocus shows a hint through ComFocus, LostFocus calls SemFocus, KeyPress passes each key
' through the Numeros or NumerosD filter, and the key in Cd_Campo_Pesq opens a lookup. Validating
' the price or quantity reformats the fields, recomputes the discount value from its percentage,
' and then rewrites the total through CalcularTotal. Technician and brand codes are checked
' against the database with client-side ADODB recordsets on CnBanco; a missing record marks the
' field through the main form's ErrorProvider and cancels the focus change. Two loaders copy the
' user's maximum discount and the filial's decimal places into shared fields, and Enter in the
' notes field saves the item unless the order already has a fiscal coupon.
Imports System.ComponentModel

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

#Region "Produtos"
#Region "Valor Unitário"
    ''' <summary>
    ''' Only acts once txt_Produto holds a numeric code; the search key then opens the price table
    ''' through btn_TabelaPreco_Click, passing the KeyEventArgs as its EventArgs.
    ''' </summary>
    Private Sub txt_VlUnitario_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlUnitario.KeyDown
        Try
            If Not IsNumeric(txt_Produto.Text) Then Exit Sub
            If e.KeyCode = Cd_Campo_Pesq Then btn_TabelaPreco_Click(sender, e)
        Catch ex As Exception
            ' Errors are not rethrown: Trata_Erros gets the message plus this handler's name, read
            ' through reflection, and the form's name. Every handler in this file that has a Catch
            ' reports the same way.
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_VlUnitario_LostFocus(sender As Object, e As EventArgs) Handles txt_VlUnitario.LostFocus
        SemFocus(txt_VlUnitario, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_VlUnitario_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlUnitario.Validating
        Try
            ' When the text equals txt_DescCampo the handler leaves without reformatting or
            ' recalculating anything.
            If txt_VlUnitario.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

            ' These comparisons convert Text to a number at run time, so text that is not a number
            ' raises an exception that the Catch reports. The error mark is cleared only for a
            ' positive price; zero or a negative value leaves any earlier mark in place.
            If txt_VlUnitario.Text > 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")

            ' The discount value is recalculated only while a positive percentage is set; with no
            ' percentage, txt_VlDesconto keeps its value.
            If txt_PrDesconto.Text > 0 Then
                If ed_VlTotal.Text > 0 Then
                    ' Uses the total that Formata_Campos above recomputed from the quantity and
                    ' the new unit price. For example, a total of 200,00 at 10% gives 20.
                    txt_VlDesconto.Text = ed_VlTotal.Text * (txt_PrDesconto.Text / 100)
                Else
                    ' With a zero or negative total, both the discount value and the percentage
                    ' are reset to zero rather than left at a stale amount.
                    txt_VlDesconto.Text = 0    ' Não Faz Sentido
                    txt_PrDesconto.Text = 0    ' Não Faz Sentido
                End If
                ' Runs a second time so that the discount value just written is shown in the
                ' formatted style.
                Formata_Campos()
            End If

            ' Called only after the discount has been recomputed, so it sees the new price and
            ' discount values.
            Get_Valor_Minimo_Venda(True)

            ' Any accepted price edit clears both price-table labels.
            lbl_Tabela_Preco.Text = ""
            lbl_Tabela_Preco_Nome.Text = ""

            ' Overwrites ed_VlTotal with quantity times unit price, so a total typed earlier is
            ' replaced.
            CalcularTotal()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Quantidade"
    Private Sub txt_NrQuantidade_GotFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.GotFocus
        ComFocus(txt_NrQuantidade, "Informa a Quantidade.", eTpCampo.Informa_Descricao)
    End Sub
    Private Sub txt_NrQuantidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrQuantidade.KeyPress
        ' Without a numeric product code the key is marked handled and is dropped, although the
        ' filter below still runs on it.
        If Not IsNumeric(txt_Produto.Text) Then e.Handled = True

        ' When X_Unidade_Inteira is False, NumerosD also receives the active control's current
        ' text. Otherwise Numeros sees only the key code.
        If Not X_Unidade_Inteira Then
            e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
        Else
            e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        End If
    End Sub
    Private Sub txt_NrQuantidade_LostFocus(sender As Object, e As EventArgs) Handles txt_NrQuantidade.LostFocus
        SemFocus(txt_NrQuantidade, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_NrQuantidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrQuantidade.Validating
        Try
            ' Same sequence as the unit price handler, except that it neither calls
            ' Get_Valor_Minimo_Venda nor clears the price-table labels.
            If txt_NrQuantidade.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

            If txt_NrQuantidade.Text > 0 Then Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "")

            If txt_PrDesconto.Text > 0 Then
                If ed_VlTotal.Text > 0 Then
                    ' Example: a total of 150,00 with a 5% discount gives a discount value of 7,5.
                    txt_VlDesconto.Text = ed_VlTotal.Text * (txt_PrDesconto.Text / 100)
                Else
                    txt_VlDesconto.Text = 0    ' Não Faz Sentido
                    txt_PrDesconto.Text = 0    ' Não Faz Sentido
                End If
                Formata_Campos()
            End If

            CalcularTotal()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Valor Total"
    Private Sub ed_VlTotal_GotFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.GotFocus
        ComFocus(ed_VlTotal, "Valor Total do Produtos.", eTpCampo.Informa_Descricao)
    End Sub
    Private Sub txt_VlTotal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ed_VlTotal.KeyPress
        ' The handler's name says txt_VlTotal, but it is wired to ed_VlTotal and accepts the same
        ' decimal keys as the quantity field.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub ed_VlTotal_LostFocus(sender As Object, e As EventArgs) Handles ed_VlTotal.LostFocus
        SemFocus(ed_VlTotal, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub ed_VlTotal_Validating(sender As Object, e As CancelEventArgs) Handles ed_VlTotal.Validating
        Try
            ' A typed total is only reformatted here. Neither the discount nor CalcularTotal runs,
            ' so the typed value stands until the next price or quantity validation rewrites it.
            If ed_VlTotal.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub CalcularTotal()
        ' Both texts are multiplied after conversion at run time, and "Standard" formats the
        ' product with two decimals and group separators. Example: a quantity of 3 and a unit
        ' price of 12,50 give 37,50. Text that is not a number raises an exception, which the
        ' calling handlers catch.
        ed_VlTotal.Text = Format((txt_NrQuantidade.Text * txt_VlUnitario.Text), "Standard")
    End Sub

    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                ' The first visible row is captured before Localizar runs, so the grid can be
                ' scrolled back to the same position afterwards.
                iTopRow = .FirstDisplayedScrollingRowIndex
            End With

            ' This check guards the CurrentRow reads below, which need at least one row.
            If dgv_Detalhamento.RowCount <= 0 Then Exit Sub

            ' The row's CD_ITEM becomes the key that Localizar loads into the edit fields, and its
            ' index is kept to reselect the row afterwards.
            Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
            Linha_Atual = dgv_Detalhamento.CurrentRow.Index

            Localizar()

            With dgv_Detalhamento
                ' Restores the scroll position and selects the first cell of the same row index
                ' once Localizar has finished.
                .FirstDisplayedScrollingRowIndex = iTopRow
                .Rows(Linha_Atual).Cells(0).Selected = True
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

    Private Sub Carrega_Configuracoes_Usuario()
        Try
            ' The status goes to the main form's status bar, and DoEvents lets it paint before the
            ' blocking query runs.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações do Usuário."
            Application.DoEvents()

            Dim Rst_Localizar As New ADODB.Recordset
            With Rst_Localizar
                .ActiveConnection = CnBanco
                ' A client-side cursor makes ADO fill RecordCount. The filial and technician
                ' loaders rely on this when they test for zero rows.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Strsql As String
            Strsql = "SELECT X_ALTERA_VALOR_PRE_VENDA, PR_MAXIMO_DESCONTO_SAIDAS" &
                     " FROM DBO.TBL_USUARIOS" &
                     " WHERE" &
                     " CD_CODUSUARIO = " & Codigo_Usuario

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Localizar, Strsql)
            Strsql = String.Empty

            ' Only the maximum discount is copied, taken from the first row returned, into
            ' Pr_Maximo_Desconto_Usuario.
            Pr_Maximo_Desconto_Usuario = Rst_Localizar.Fields("PR_MAXIMO_DESCONTO_SAIDAS").Value

            Rst_Localizar.Close()
            Rst_Localizar = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub Carrega_Configuracoes_Filial()
        Try
            ' Unlike the user loader, this one writes its status to the form's own st_Status.
            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()

            Dim Rst_Localizar As New ADODB.Recordset

            With Rst_Localizar
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Strsql As String
            Strsql = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO" &
                     " FROM DBO.TBL_EMPRESAS_FILIAIS" &
                     " WHERE" &
                     " CD_FILIAL = " & Codigo_Filial & " AND" &
                     " CD_EMPRESA = " & Codigo_Empresa

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Localizar, Strsql)
            Strsql = String.Empty

            ' The default of 2 places is used only when the filial has no row. If the row exists
            ' but a column holds no number, the matching field keeps whatever value it already
            ' had.
            If Rst_Localizar.RecordCount > 0 Then
                If IsNumeric(Rst_Localizar.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) Then Numero_Casas_Decimais_Quantidade = Rst_Localizar.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                If IsNumeric(Rst_Localizar.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) Then Numero_Casas_Decimais_Vl_Unitario = Rst_Localizar.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
            Else
                Numero_Casas_Decimais_Quantidade = 2
                Numero_Casas_Decimais_Vl_Unitario = 2
            End If

            If Numero_Casas_Decimais_Quantidade > 0 Then
                ' The place count builds a .NET numeric format string: for example, 3 places gives
                ' "n3", and 1234,5 then shows as 1.234,500. A count of zero leaves the column's
                ' existing format unchanged.
                dgv_Detalhamento.Columns("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Quantidade
            End If

            If Numero_Casas_Decimais_Vl_Unitario > 0 Then
                dgv_Detalhamento.Columns("VL_UNITARIO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
            End If

            Rst_Localizar.Close()
            Rst_Localizar = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Dados Técnico"
    Private Sub txt_Tecnico_GotFocus(sender As Object, e As EventArgs) Handles txt_Tecnico.GotFocus
        ComFocus(txt_Tecnico, "Código da Entidade.", eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_Tecnico_LostFocus(sender As Object, e As EventArgs) Handles txt_Tecnico.LostFocus
        SemFocus(txt_Tecnico, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_Tecnico_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Tecnico.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Tecnico_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tecnico.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Tecnico_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Tecnico_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tecnico.Validating
        Try
            ' A code that is not numeric is flagged as required and the name label is cleared
            ' before the txt_DescCampo check, so the flag is set even when that check then ends
            ' the handler.
            If Not IsNumeric(txt_Tecnico.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Código do Técnico é Obrigatório.")
                lbl_Tecnico.Text = ""
            End If

            If txt_Tecnico.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tecnico.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Técnico."
                Application.DoEvents()

                Dim Rst_Localizar As New ADODB.Recordset

                With Rst_Localizar
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Dim Strsql As String
                ' Only numeric text reaches this query. Rows are limited to staff entities
                ' (X_FUNCIONARIO = 1), plus whatever clause Get_Filtro_Entidade_Filial returns for
                ' this form.
                Strsql = "SELECT CD_ENTIDADE, DS_ENTIDADE, X_VENDEDOR, PR_COMISSAO" &
                         " FROM DBO.TBL_ENTIDADES" &
                         " WHERE" &
                         " CD_ENTIDADE = " & txt_Tecnico.Text & " AND" &
                         " X_FUNCIONARIO = 1" & Get_Filtro_Entidade_Filial(Me)

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Localizar, Strsql)
                Strsql = String.Empty

                If Rst_Localizar.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Nenhuma Entidade com este Código.")
                    ' Cancelling keeps focus in the field until a code that exists is entered.
                    e.Cancel = True
                Else
                    ' The commission is chosen in this order. A seller with a positive PR_COMISSAO
                    ' uses it; a seller without one uses Pr_Comissao_Vendedor only if it compares
                    ' above "0,00", and otherwise txt_PrComissao keeps its value. A non-seller
                    ' always gets Pr_Comissao_Vendedor. For example, PR_COMISSAO 5 for a seller
                    ' gives 5.
                    If Rst_Localizar.Fields("X_VENDEDOR").Value = True Then
                        If CDbl(Rst_Localizar.Fields("PR_COMISSAO").Value) > 0 Then
                            txt_PrComissao.Text = Rst_Localizar.Fields("PR_COMISSAO").Value
                        ElseIf Pr_Comissao_Vendedor > "0,00" Then ' Lê o Parâmetro
                            txt_PrComissao.Text = Pr_Comissao_Vendedor
                        End If
                    Else
                        txt_PrComissao.Text = Pr_Comissao_Vendedor
                    End If

                    ' Only a found technician fills the name label and clears the error mark.
                    lbl_Tecnico.Text = Rst_Localizar.Fields("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "")
                End If

                Rst_Localizar.Close()
                Rst_Localizar = Nothing
            Else
                lbl_Tecnico.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tecnico, "Código do Técnico é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Tecnico_Click(sender As Object, e As EventArgs) Handles btn_Tecnico.Click
        Try
            ' frm_Nome is set to this form's name before Centra_Pesquisa opens the entity lookup.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "")

            ' After the lookup call, a commission still showing exactly "0,00" is replaced by
            ' Pr_Comissao_Vendedor. Any other value is kept.
            If txt_PrComissao.Text = "0,00" Then
                txt_PrComissao.Text = Pr_Comissao_Vendedor
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_DtEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.GotFocus
        ComFocus(txt_DtEntrega, "Data de Entrega.", eTpCampo.Informa_Descricao)
    End Sub
    Private Sub txt_DtEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.LostFocus
        SemFocus(txt_DtEntrega, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_DtEntrega_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_DtEntrega.KeyPress
        ' Only characters that pass the Numeros filter reach the date field.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_DtEntrega_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtEntrega.Validating
        Try
            ' A blank date is accepted and clears the error mark. A non-blank date must pass
            ' Format_Data, whose result is read as a Boolean; False cancels the focus change.
            If Trim(txt_DtEntrega.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtEntrega, txt_DtEntrega.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "Dados Produto"
#Region "OBS"
    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        ComFocus(txt_OBS, "Informações Adicionais do Produto.", eTpCampo.Informa_Descricao)
    End Sub
    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown
        ' Keys pressed with exactly Ctrl held are ignored here.
        If e.Modifiers <> Keys.Control Then
            ' Enter asks for confirmation first. vbDefaultButton2 makes No the default answer, so
            ' pressing Enter twice does not save.
            If e.KeyCode = 13 Then ' ENTER
                Dim Resp As MsgBoxResult = MsgBox("Confirma Gravar o Item?", vbQuestion + MsgBoxStyle.YesNo + vbDefaultButton2, My.Application.Info.Title)

                If Resp = MsgBoxResult.Yes Then
                    ' A numeric order number means an existing order is being changed. Changes are
                    ' refused when TBL_PDV links a fiscal coupon to it through CD_DAV_OS.
                    If IsNumeric(ed_Ordem.Text) Then ' Alteração
                        Dim NR_CUPOM_FISCAL As String = ""
                        NR_CUPOM_FISCAL = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV_OS = " & ed_Ordem.Text, "", "", False)
                        If IsNumeric(NR_CUPOM_FISCAL) Then
                            MsgBox("Existe Cupom Fiscal Vinculado a Ordem Atual! Impossível Alterar." & vbNewLine &
                                   "Cupom Fiscal Nr.: " & NR_CUPOM_FISCAL, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            If IsNumeric(ed_Ordem.Text) Then
                                ' Before leaving, the order is reloaded through Localizar so the
                                ' form shows what is stored.
                                Codigo_Pesquisado = ed_Ordem.Text
                                Localizar()
                            End If
                            Exit Sub
                        End If
                    End If

                    ' Gravar(0) saves only after a Yes answer and, for an existing order, only
                    ' when no fiscal coupon is linked.
                    Gravar(0)
                End If
            ElseIf e.KeyCode = Cd_Campo_Pesq Then
                ' The search key opens the identification-code lookup only when a numeric product
                ' is set.
                If IsNumeric(txt_Produto.Text) Then
                    frm_Nome = Me.Name
                    Centra_Pesquisa(frm_PesqMateriais_Codigos_Identificacao, "frm_Materiais_Codigos_Identificacao")
                End If
            End If
        End If
    End Sub
#End Region

#Region "txt_Marca"
    Private Sub txt_Marca_GotFocus(sender As Object, e As EventArgs) Handles txt_Marca.GotFocus
        ComFocus(txt_Marca, "Código da Marca.", eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_Marca_LostFocus(sender As Object, e As EventArgs) Handles txt_Marca.LostFocus
        SemFocus(txt_Marca, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_Marca_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Marca.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Marca_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Marca.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Marca_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Marca_Validating(sender As Object, e As CancelEventArgs) Handles txt_Marca.Validating
        Try
            ' Like the technician code, the brand code is not looked up while it equals
            ' txt_DescCampo.
            If txt_Marca.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Marca.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Marca."
                Application.DoEvents()

                Dim Rst_Localizar As New ADODB.Recordset

                With Rst_Localizar
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Dim Strsql As String
                ' Only brands with X_ATIVO = 1 match, so a code that exists but is inactive is
                ' reported as not found.
                Strsql = "SELECT DS_MARCA" &
                         " FROM DBO.TBL_MATERIAIS_MARCA" &
                         " WHERE" &
                         " CD_MARCA = " & txt_Marca.Text &
                         " AND (X_ATIVO = 1)"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Localizar, Strsql)
                Strsql = String.Empty

                If Rst_Localizar.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "Nenhum Registro com este Código")
                    ' As with the technician, cancelling keeps focus in the field until an active
                    ' brand code is entered.
                    e.Cancel = True
                Else
                    lbl_Marca.Text = Rst_Localizar.Fields("DS_MARCA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "")
                End If

                Rst_Localizar.Close()
                Rst_Localizar = Nothing
            Else
                ' Unlike the technician code, a blank or non-numeric brand is accepted: the label
                ' and the error mark are cleared, with no required-field message.
                lbl_Marca.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Marca_Click(sender As Object, e As EventArgs) Handles btn_Marca.Click
        Try
            ' The "_Marca" suffix makes frm_Nome differ from the plain form name that the
            ' technician and notes lookups set.
            frm_Nome = Me.Name & "_Marca"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Marca")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "txt_Modelo"
    Private Sub txt_Modelo_GotFocus(sender As Object, e As EventArgs) Handles txt_Modelo.GotFocus
        ComFocus(txt_Modelo, "Código do Modelo.", eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_Modelo_LostFocus(sender As Object, e As EventArgs) Handles txt_Modelo.LostFocus
        SemFocus(txt_Modelo, eTpCampo.Numerico_Positivo)
    End Sub
    Private Sub txt_Modelo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Modelo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Modelo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Modelo.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' The search key in the model field opens its lookup through btn_Model_Click, as
                ' the brand field does through btn_Marca_Click.
                btn_Modelo_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                         "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#End Region
End Class
