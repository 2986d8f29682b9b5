' Handles part of a counter-budget form: looking up package-type and budget-type codes, the cost
' and commission-percentage boxes that save an item, and several toolbar buttons. Code boxes are
' checked in Validating handlers that query the database through ADODB with a client-side cursor.
' Each handler writes the description to a label and marks the box through the main form's
' ErrorProvider, cancelling the focus change when no row matches. Search buttons store a marker in
' Variaveis.frm_Nome before opening frm_PesqPadrao. Saving an item runs in one order: format
' fields, ask for confirmation, refuse when the saved budget has a fiscal coupon or a printed
' document, then call Gravar_Itens.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Non-numeric text, including empty, clears the description label and the error mark and lets
    ''' focus leave. A numeric code with no row in SEL_TIPO_EMBALAGEM sets e.Cancel, so focus stays
    ''' in the box until the code is corrected.
    ''' </summary>
    Private Sub txt_Tipo_Embalagem_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tipo_Embalagem.Validating

        Try

            ' Text equal to Variaveis.txt_DescCampo skips the whole check, leaving the label and
            ' error mark as they were.
            If txt_Tipo_Embalagem.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tipo_Embalagem.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo de Embalagem."
                ' Lets the status text repaint before the query blocks the UI thread.
                Application.DoEvents()

                Dim Rst As New Recordset
                Dim Cmd As String

                With Rst

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Cmd = "SELECT DS_TIPO_EMBALAGEM " & _
                          "FROM DBO.SEL_TIPO_EMBALAGEM " & _
                          "WHERE CD_TIPO_EMBALAGEM = " & txt_Tipo_Embalagem.Text

                    ' The method and form names are passed along with Rst and Cmd, so the helper
                    ' can name the failing event in its error handling.
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst, Cmd)

                    Cmd = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Embalagem, "Nenhum Registro Encontrado com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Tipo_Embalagem.Text = .Fields("DS_TIPO_EMBALAGEM").Value
                        ' An empty message clears any earlier error mark on the box.
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Embalagem, "")
                    End If

                    .Close()

                End With

                Rst = Nothing

            Else
                lbl_Tipo_Embalagem.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Embalagem, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Tipo_Embalagem_Click(sender As Object, e As EventArgs) Handles btn_Tipo_Embalagem.Click

        Try

            ' The "_Tipo_Embalagem" suffix differs from the "_Tipo_Orcamento" suffix set by
            ' btn_Tipo_Orcamento_Click, so this value is what tells the two uses of the shared
            ' frm_PesqPadrao search apart. It must be set before the search opens.
            Variaveis.frm_Nome = Me.Name & "_Tipo_Embalagem"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Tipo_Embalagem")

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Imprimir_PreVisualizar_Comissoes_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_PreVisualizar_Comissoes.Click
        Call Relatorio(6)
    End Sub

    Private Sub btn_Importar_Lancamentos_Anteriores_Click(sender As Object, e As EventArgs) Handles btn_Importar_Lancamentos_Anteriores.Click
        Variaveis.frm_Nome = Me.Name
        Variaveis.Codigo_Pesquisado = 0
        If Variaveis.Codigo_Pesquisado > 0 Then
            Localizar()
        End If
    End Sub

    Private Sub txt_Atencao_GotFocus(sender As Object, e As EventArgs) Handles txt_Atencao.GotFocus
        Call ComFocus(txt_Atencao, "Atenção à.", 0)
    End Sub

    Private Sub txt_Atencao_LostFocus(sender As Object, e As EventArgs) Handles txt_Atencao.LostFocus
        Call SemFocus(txt_Atencao, 1)
    End Sub

    Private Sub btn_Importar_Doc_Click(sender As Object, e As EventArgs) Handles btn_Importar_Doc.Click
        ' Importing is offered only once lbl_Cod holds a numeric budget code; frm_Chamou is set
        ' first so the import form receives the caller's name.
        If IsNumeric(lbl_Cod.Text) Then
            Variaveis.frm_Chamou = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Importar_Arquivos)
        End If
    End Sub

    Private Sub txt_VlCusto_GotFocus(sender As Object, e As EventArgs) Handles txt_VlCusto.GotFocus
        Call ComFocus(txt_VlCusto, "Valor de Custo.", 0)
    End Sub

    Private Sub txt_VlCusto_LostFocus(sender As Object, e As EventArgs) Handles txt_VlCusto.LostFocus
        Call SemFocus(txt_VlCusto, 1)
    End Sub

    Private Sub txt_VlCusto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlCusto.KeyPress
        ' The typed character is replaced by whatever NumerosD returns for its code, which also
        ' receives the active control's current text.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlCusto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlCusto.KeyDown

        ' Enter saves from the cost box only when the commission box is hidden or disabled;
        ' otherwise the commission box's KeyDown does the saving.
        If Not (txt_PrComissao.Visible And txt_PrComissao.Enabled) Then
            If e.KeyCode = Keys.Enter Then

                ' Formatting runs before the confirmation, so fields are formatted even when the
                ' user answers No.
                Formata_Campos()

                If MsgBox("Confirma Gravar o Item?", vbQuestion + vbYesNo, My.Application.Info.Title) <> vbYes Then Exit Sub

                ' Only a budget that already has a numeric code in lbl_Cod is checked; a new one
                ' goes straight to Gravar_Itens.
                If IsNumeric(lbl_Cod.Text) Then

                    Dim Cupom_Nr As String = ""
                    ' Reads NR_CUPOM_FISCAL from TBL_PDV for the row whose CD_DAV equals this
                    ' budget code; a numeric result means a coupon is linked.
                    Cupom_Nr = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text)

                    If IsNumeric(Cupom_Nr) Then
                        MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Cupom_Nr, vbExclamation + vbOKOnly, My.Application.Info.Title)
                        If IsNumeric(lbl_Cod.Text) Then
                            ' Before leaving without saving, the budget is reloaded through
                            ' Localizar from Codigo_Pesquisado.
                            Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                            Localizar()
                        End If
                        Exit Sub
                    End If

                    ' Either document check returning True stops the save; both run only after the
                    ' coupon check has passed.
                    If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text) Then Exit Sub
                    If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text) Then Exit Sub

                End If

                Call Gravar_Itens()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Leaving the box reformats the fields, except when it still shows Variaveis.txt_DescCampo.
    ''' </summary>
    Private Sub txt_VlCusto_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlCusto.Validating

        Try

            If txt_VlCusto.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_PrComissao_GotFocus(sender As Object, e As EventArgs) Handles txt_PrComissao.GotFocus
        Call ComFocus(txt_PrComissao, "% de Comissão.", 0)
    End Sub

    Private Sub txt_PrComissao_LostFocus(sender As Object, e As EventArgs) Handles txt_PrComissao.LostFocus
        Call SemFocus(txt_PrComissao, 1)
    End Sub

    Private Sub txt_PrComissao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrComissao.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    ''' <summary>
    ''' Same save sequence as txt_VlCusto_KeyDown but without the visibility test, so Enter here
    ''' always reaches the confirmation.
    ''' </summary>
    Private Sub txt_PrComissao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_PrComissao.KeyDown

        If e.KeyCode = Keys.Enter Then

            Formata_Campos()

            If MsgBox("Confirma Gravar o Item?", vbQuestion + vbYesNo, My.Application.Info.Title) <> vbYes Then Exit Sub

            If IsNumeric(lbl_Cod.Text) Then

                Dim Cupom_Nr As String = ""
                Cupom_Nr = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text)

                If IsNumeric(Cupom_Nr) Then
                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbCrLf & "Cupom Fiscal Nr.: " & Cupom_Nr, vbExclamation + vbOKOnly, My.Application.Info.Title)
                    If IsNumeric(lbl_Cod.Text) Then
                        Variaveis.Codigo_Pesquisado = lbl_Cod.Text
                        Localizar()
                    End If
                    Exit Sub
                End If

                If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text) Then Exit Sub
                If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text) Then Exit Sub

            End If

            Call Gravar_Itens()

        End If

    End Sub

    Private Sub txt_PrComissao_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrComissao.Validating

        Try

            If txt_PrComissao.Text = Variaveis.txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Custo_Item_Selecionado.Click

        Try

            If Not IsNumeric(lbl_ID.Text) Then Exit Sub

            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text) Then Exit Sub
            If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text) Then Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Tipo_Orcamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Orcamento.GotFocus
        Call ComFocus(txt_Tipo_Orcamento, "Código do Tipo de Orçamento.", 1)
    End Sub

    Private Sub txt_Tipo_Orcamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Orcamento.LostFocus
        Call SemFocus(txt_Tipo_Orcamento, 1)
    End Sub

    Private Sub txt_Tipo_Orcamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tipo_Orcamento.KeyPress
        ' Numeros receives only the key code, without the current text that NumerosD gets for the
        ' value boxes.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_Orcamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo_Orcamento.KeyDown
        Try
            ' The key stored in Variaveis.Cd_Campo_Pesq opens the same search as
            ' btn_Tipo_Orcamento, passing the KeyEventArgs on as the EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Tipo_Orcamento_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as the package-type check, but the recordset is opened here with a deadlock retry
    ''' loop, and the freight value is also copied.
    ''' </summary>
    Private Sub txt_Tipo_Orcamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tipo_Orcamento.Validating

        Try

            If txt_Tipo_Orcamento.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tipo_Orcamento.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo Orçamento."
                Application.DoEvents()

                Dim Cmd As String

                Dim Rst As New Recordset

                With Rst

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Cmd = "SELECT DS_TIPO_ORCAMENTO, VL_FRETE FROM DBO.TBL_TIPO_ORCAMENTO WHERE CD_TIPO_ORCAMENTO = " + txt_Tipo_Orcamento.Text

                    ' Open is retried until it succeeds or Get_DeadLock returns False for the
                    ' error. In the second case the loop ends with Rst unopened and the reads
                    ' below still run on it, so any resulting error goes to the outer Catch.
                    While True
                        Try
                            .Open(Cmd, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit While
                        Catch ex As Exception
                            If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, ex.Message + vbCrLf + "Comando: " + Cmd) = False Then Exit While
                        End Try
                    End While

                    Cmd = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Tipo_Orcamento.Text = .Fields("DS_TIPO_ORCAMENTO").Value
                        ' Freight is copied only when positive: a VL_FRETE of 15 sets txt_VlFrete
                        ' to "15", while 0 leaves whatever freight was already in the box.
                        If CDbl(.Fields("VL_FRETE").Value) > 0 Then
                            txt_VlFrete.Text = .Fields("VL_FRETE").Value
                        End If
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "")
                    End If

                    .Close()

                End With

                Rst = Nothing

            Else
                lbl_Tipo_Orcamento.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Tipo_Orcamento_Click(sender As Object, e As EventArgs) Handles btn_Tipo_Orcamento.Click

        Try

            ' This marker, set before the search opens, is what distinguishes the budget-type
            ' lookup in frm_PesqPadrao.
            Variaveis.frm_Nome = Me.Name & "_Tipo_Orcamento"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Tipo_Orcamento")

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Sums VL_CUSTO_FINAL times NR_QUANTIDADE over every item of the budget in txt_Codigo; Val
    ''' turns empty text into 0, and the ORDER BY does not change the total.
    ''' </summary>
    Private Function Calcula_Custo_Item() As String

        ' Declared as String but used as a number: each += converts the text, adds the product,
        ' and stores the result back as text, which is what the function returns.
        Dim VL_CUSTO_ITEM As String = 0

        Dim Rst As New Recordset

        Try

            Dim Cmd As String = String.Empty

            With Rst

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                If .State = 1 Then .Close()

                Cmd = " SELECT VL_CUSTO_FINAL, NR_QUANTIDADE FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Val(txt_Codigo.Text) & " ORDER BY CD_ITEM"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst, Cmd)

                If .RecordCount > 0 Then
                    While .EOF = False
                        ' Dots are turned into commas before the multiplication converts the text.
                        ' Under a comma-decimal culture, "2.50" and "3" give 2.5 × 3 = 7.5, which
                        ' is added to the total.
                        VL_CUSTO_ITEM += Replace(.Fields("VL_CUSTO_FINAL").Value, ".", ",") * Replace(.Fields("NR_QUANTIDADE").Value, ".", ",")
                        .MoveNext()
                    End While
                End If

            End With

            Rst.Close()
            Rst = Nothing

        Catch ex As Exception
            ' On error the recordset is closed if still open, and the partial total gathered
            ' before the error is still returned.
            If Rst IsNot Nothing AndAlso Rst.State = 1 Then Rst.Close()
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

        Return VL_CUSTO_ITEM

    End Function

    ''' <summary>
    ''' Requires a numeric budget code and at least one row in dgv_Detalhamento.
    ''' Carregar_Estoque_Orcamento_TMP runs before frm_Chamou is set to this form.
    ''' </summary>
    Private Sub btn_Consulta_Estoque_Produtos_Click(sender As Object, e As EventArgs) Handles btn_Consulta_Estoque_Produtos.Click

        Try

            If Not IsNumeric(txt_Codigo.Text) Then Exit Sub

            If dgv_Detalhamento.RowCount > 0 Then
                Call Carregar_Estoque_Orcamento_TMP()
                Variaveis.frm_Chamou = Me.Name
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
