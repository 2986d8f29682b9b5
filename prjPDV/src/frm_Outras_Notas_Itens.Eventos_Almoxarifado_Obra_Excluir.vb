' Looks up the warehouse (almoxarifado) and work (obra) codes typed on the item form, shows the
' matching description in the label beside each field, and handles the lookup buttons, focus and
' keystroke filtering for these fields. Both Validating handlers query the shared connection
' CnBanco through a client-side recordset, pass the typed code through Codigo_Numerico, and report
' through Provider_Erro, cancelling validation when no row matches. The lookup buttons set
' frm_Nome to a suffix specific to each lookup before Centra_Pesquisa opens a search form. Any
' exception is passed to Trata_Erros with the handler's name.
Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty field gets the error message but e.Cancel stays False, so focus can still leave it.
    ''' Non-numeric text clears the label and the error without cancelling or querying.
    ''' </summary>
    Private Sub txt_Almoxarifado_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Almoxarifado.Validating
        Try
            If txt_Almoxarifado.Text = "" Then
                Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Almoxarifado, "Código do Almoxarifado é Obrigatório.")
                lbl_Almoxarifado.Text = ""
            Else
                ' When the text equals txt_DescCampo, it returns before any query and leaves the
                ' label and error indicator as they were.
                If txt_Almoxarifado.Text = txt_DescCampo Then Return
                If IsNumeric(txt_Almoxarifado.Text) Then
                    prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Almoxarifado."
                    ' DoEvents lets the status text paint before the blocking query runs.
                    Application.DoEvents()
                    Dim R_Almoxarifado As New ADODB.Recordset

                    Dim Sql As String = ""

                    ' Define Cursor Client Side 
                    With R_Almoxarifado
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                        ' Only rows for the current company and branch with X_PERMITE_VENDER = 1
                        ' match, so a valid code from another branch still gets the "no record"
                        ' error. For example, "007" is sent as 7.
                        Sql = "SELECT DS_ALMOXARIFADO FROM DBO.TBL_MATERIAIS_ALMOXARIFADO WHERE CD_ALMOXARIFADO = " & Codigo_Numerico(txt_Almoxarifado.Text) & " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ") AND (X_PERMITE_VENDER = 1)"

                        Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, R_Almoxarifado, Sql)

                        Sql = String.Empty

                        ' RecordCount gives a real count here because the cursor is client-side.
                        If .RecordCount = 0 Then
                            Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Almoxarifado, "Nenhum Registro Encontrado com este Código.")
                            ' Cancelling keeps focus in the field until a matching code is typed.
                            e.Cancel = True
                        Else
                            lbl_Almoxarifado.Text = .Fields("DS_ALMOXARIFADO").Value
                            ' After a successful lookup, an empty message is passed in place of
                            ' the earlier error text.
                            Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Almoxarifado, "")
                        End If
                        .Close()
                        R_Almoxarifado = Nothing
                    End With
                Else
                    lbl_Almoxarifado.Text = ""
                    Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Almoxarifado, "")
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Almoxarifado_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Almoxarifado.Click
        Try
            ' The "_Almoxarifado" suffix is set before the search opens, and it differs from the
            ' "_Obras" suffix used by the work lookup.
            frm_Nome = Name & "_Almoxarifado"
            Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, "")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Atualizar_Natureza_Estoque_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Atualizar_Natureza_Estoque.Click
    End Sub

    Private Sub txt_NrFCI_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrFCI.GotFocus
        ComFocus(txt_NrFCI, "Número Ficha de Conteúdo de Importação.", 0)
    End Sub

    Private Sub txt_NrFCI_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrFCI.KeyPress
        ' Letras returns the character that replaces the typed key.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrFCI_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrFCI.LostFocus
        SemFocus(txt_NrFCI, 1)
    End Sub

    Private Sub txt_Obra_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.GotFocus
        ComFocus(txt_Obra, "Código do Obra.", 1)
    End Sub

    Private Sub txt_Obra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.LostFocus
        SemFocus(txt_Obra, 1)
    End Sub

    Private Sub txt_Obra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Obra.KeyPress
        ' The key's character code goes to Numeros, and its result is turned back into the
        ' character that is actually entered.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Obra_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Obra.KeyDown
        Try
            ' The search key defined by Cd_Campo_Pesq opens the same search as the button, and the
            ' KeyEventArgs is passed on as plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then Call btn_Obra_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Obra_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Obra.Validating
        Try
            ' Unlike the warehouse field, empty text is not flagged: IsNumeric("") is False, so
            ' the label and the error are simply cleared.
            If txt_Obra.Text = txt_DescCampo Then Return
            If IsNumeric(txt_Obra.Text) Then
                Dim Sql As String
                prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Pesquisando Obra."
                Application.DoEvents()
                Dim R_Obra As New ADODB.Recordset

                ' Define Cursor Client Side
                With R_Obra
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                ' This query has no company or branch filter, so any work code in the table
                ' matches.
                Sql = "SELECT DS_OBRA FROM DBO.TBL_OBRAS WHERE CD_OBRA = " & Codigo_Numerico(txt_Obra.Text)

                ' The open is retried while Get_DeadLock returns True. The loop ends on success; when
                ' Get_DeadLock returns False the validation is cancelled and the sub returns.
                Do
                    Try
                        R_Obra.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        ' Get_DeadLock decides whether to retry. If it returns False, validation
                        ' is cancelled without any message being set through Provider_Erro.
                        If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, ex.Message + vbNewLine + "Comando: " + Sql) Then
                            e.Cancel = True
                            Return
                        End If
                    End Try
                Loop

                Sql = String.Empty

                ' RecordCount is reliable because CursorLocation was set to client-side before
                ' Open.
                If R_Obra.RecordCount = 0 Then
                    Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Obra, "Nenhum Regisro com este Código")
                    e.Cancel = True
                Else
                    lbl_Obra.Text = R_Obra.Fields("DS_OBRA").Value
                    Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Obra, "")
                End If
                R_Obra.Close()
                R_Obra = Nothing
            Else
                lbl_Obra.Text = ""
                Call Provider_Erro(prj_PDV.frm_Principal.ErrorProvider, txt_Obra, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Obra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Obra.Click
        Try
            frm_Nome = Name & "_Obras"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Obras")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Replicar_Adicoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Replicar_Adicoes.Click
    End Sub

    Private Sub btn_Controle_Exportacao_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Controle_Exportacao_Item.Click
    End Sub

    Private Sub btn_Excluir_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir_Item.Click
        Try
            ' Busca_Descricao_Tecla turns the Cd_Excluir key code into a SendKeys key name wrapped
            ' in braces, so clicking the button acts like pressing that key in the focused
            ' control.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Excluir_Multiplos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir_Multiplos.Click
    End Sub

    ''' <summary>
    ''' CDec parses the text with the current culture, and ToString writes it back with the
    ''' invariant culture, so the SQL gets a period as the decimal separator and no grouping. For
    ''' example, "0012" becomes "12". Only the text of a number reaches the SQL string. Non-numeric
    ''' input throws, which is why both callers test IsNumeric first.
    ''' </summary>
    Private Function Codigo_Numerico(ByVal Texto As String) As String
        Return CDec(Texto).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
