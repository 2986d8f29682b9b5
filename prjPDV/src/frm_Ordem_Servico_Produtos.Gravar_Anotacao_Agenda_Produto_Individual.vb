' Saves one agenda appointment per service-order item through an ADODB recordset, and wires the
' foreign-currency unit price box and the delete button. Gravar_Anotacao_Agenda_Produto_Individual
' reads order, item, product, client, technician, department and delivery-date fields from this
' form and from frm_Ordem_Servico, then inserts or updates the matching row. The currency handlers
' turn the typed amount into txt_VlUnitario through MoedaCliente and reformat the fields. The
' delete button simulates a keystroke instead of deleting directly.
Imports ADODB

Partial Public Class frm_Ordem_Servico_Produtos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only after Update succeeds, and False when Cod_Produto is not numeric or any
    ''' step throws. Cod_Produto is only checked here; the product written and searched comes from
    ''' txt_Produto.
    ''' </summary>
    Private Function Gravar_Anotacao_Agenda_Produto_Individual(ByVal Cod_Produto As String) As Boolean

        Dim Retorno As Boolean = False

        If IsNumeric(Cod_Produto) = False Then

            Return Retorno

        End If

        Dim Rst_Aux As Recordset = New Recordset
        Dim Msg_Sql As String

        Try

            frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação Agenda Individual por Produto."
            Application.DoEvents()

            Call Loading_Inicia()

            With Rst_Aux

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClientBatch

                ' CDec followed by an invariant-culture ToString keeps the decimal separator a dot
                ' whatever the machine's locale. Non-numeric order, product or item text makes
                ' CDec throw, which lands in the Catch block.
                Msg_Sql = "SELECT * FROM DBO.TBL_AGENDA_COMPROMISSOS WHERE (CD_ORDEM_SERVICO = " & CDec(ed_Ordem.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND (CD_MATERIAL = " & CDec(txt_Produto.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ") AND (CD_ITEM = " & CDec(ed_Item.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & "))"

                .Open(Msg_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                Msg_Sql = String.Empty

                ' No matching row means a new appointment, so the creator CD_USUARIO is set only
                ' on insert. CD_USUARIOAT below is overwritten on every save.
                If .RecordCount = 0 Then
                    .AddNew()
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                End If

                .Fields("CD_ITEM").Value = ed_Item.Text

                .Fields("CD_USUARIOAT").Value = Codigo_Usuario

                ' With a client filled in, the subject carries the client code and typed name, and
                ' CD_ENTIDADE gets the code only when it is numeric. Without a client, the subject
                ' has only the order number and CD_ENTIDADE takes the technician.
                If Trim(frm_Ordem_Servico.txt_Cliente.Text) <> "" Then
                    If Trim(frm_Ordem_Servico.txt_Cliente.Text) <> "" Then
                        .Fields("DS_ASSUNTO").Value = "Ordem de Serviço Nr.: " & ed_Ordem.Text & " Cliente: " & frm_Ordem_Servico.txt_Cliente.Text & " " & frm_Ordem_Servico.txt_Cliente_Digitado.Text

                        If IsNumeric(frm_Ordem_Servico.txt_Cliente.Text) = True Then
                            .Fields("CD_ENTIDADE").Value = frm_Ordem_Servico.txt_Cliente.Text
                        Else
                            .Fields("CD_ENTIDADE").Value = DBNull.Value
                        End If

                    End If
                Else
                    .Fields("DS_ASSUNTO").Value = "Ordem de Serviço Nr.: " & ed_Ordem.Text
                    .Fields("CD_ENTIDADE").Value = txt_Tecnico.Text
                End If

                .Fields("DS_LOCAL").Value = "NAO MENCIONADO"

                .Fields("DT_COMPROMISSO").Value = txt_DtEntrega.Text
                ' Start and end are both midnight, so the appointment is tied to the delivery date
                ' rather than a time slot.
                .Fields("HR_INICIAL").Value = "00:00:00"
                .Fields("HR_FINAL").Value = "00:00:00"
                .Fields("X_CONFIDENCIAL").Value = False
                .Fields("CD_MATERIAL").Value = txt_Produto.Text
                .Fields("CD_USUARIO_COMPROMISSO").Value = Codigo_Usuario

                If IsNumeric(txt_Departamento.Text) Then
                    .Fields("CD_DEPARTAMENTO").Value = txt_Departamento.Text
                Else
                    .Fields("CD_DEPARTAMENTO").Value = DBNull.Value
                End If

                .Fields("DS_OBS").Value = "Referente a Ordem de Serviço Nr.: " & ed_Ordem.Text & " Emissão : " & txt_DtEntrega.Text & " Produto: " & txt_Produto.Text & " " & lbl_Produto.Text

                .Fields("CD_ORDEM_SERVICO").Value = ed_Ordem.Text
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)

                .Update()

                Retorno = True

                .Close()

                Rst_Aux = Nothing

            End With

        Catch ex As Exception

            ' A pending AddNew or edit is cancelled before Close so the recordset is not closed
            ' mid-edit. The error goes to Trata_Erros with this method's name.
            If Rst_Aux IsNot Nothing AndAlso Rst_Aux.State = CInt(ObjectStateEnum.adStateOpen) Then
                If Rst_Aux.EditMode <> EditModeEnum.adEditNone Then Rst_Aux.CancelUpdate()
                Rst_Aux.Close()
            End If
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)

        End Try

        Return Retorno

    End Function

    Private Sub txt_Vl_Unitario_Moeda_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Vl_Unitario_Moeda.GotFocus
        Call ComFocus(txt_Vl_Unitario_Moeda, "Valor Unitário em Moeda.", 0)
    End Sub

    Private Sub txt_Vl_Unitario_Moeda_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vl_Unitario_Moeda.KeyPress
        ' NumerosD receives the typed character code and the box's current text, and the code it
        ' returns replaces the keystroke.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Vl_Unitario_Moeda_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Vl_Unitario_Moeda.LostFocus
        Call SemFocus(txt_Vl_Unitario_Moeda, 1)
    End Sub

    Private Sub txt_Vl_Unitario_Moeda_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Vl_Unitario_Moeda.Validating

        Try

            ' Conversion is skipped while the box still holds the txt_DescCampo text.
            If txt_Vl_Unitario_Moeda.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Vl_Unitario_Moeda.Text) Then

                ' The amount goes through CDbl, then CDec, before MoedaCliente converts it.
                ' Non-numeric input leaves txt_VlUnitario unchanged, but Formata_Campos still
                ' runs.
                txt_VlUnitario.Text = CType(MoedaCliente.CalcularValorUnitarioItem(CDec(CDbl(txt_Vl_Unitario_Moeda.Text))), String)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vl_Unitario_Moeda, "")

            End If

            Call Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Excluir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Excluir.Click

        Try

            ' The braces make SendKeys treat the returned description as a named key, so deletion
            ' runs through whatever handles that key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name, Nothing)

        End Try

    End Sub

End Class
