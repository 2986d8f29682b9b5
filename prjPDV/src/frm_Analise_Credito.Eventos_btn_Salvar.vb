' Saves the credit-analysis child records (assets, guarantees, bureau consultations, bank accounts
' and references) from the form's edit fields, and checks the partnership date box as it is typed
' and left. Each save handler first fills blank fields with placeholder text or zero and shows a
' wait message. It then picks its path by the hidden ID label: a numeric ID, set when a grid row
' is clicked, opens that row in an ADO recordset and updates it. A blank ID, as left by the New
' buttons, sends an INSERT keyed by lbl_Cod. Every successful save reloads its grid, and any
' exception goes to Trata_Erros with the handler's name.
Imports System.ComponentModel

Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each typed character is replaced by the character whose code Funcoes.Numeros returns for the
    ''' typed code, so that function alone decides which keys reach the date box.
    ''' </summary>
    Private Sub txt_DtSociedade_Socio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtSociedade_Socio.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Setting e.Cancel keeps focus in the box until Funcoes.Format_Data accepts the text. A blank
    ''' box may lose focus, and Provider_Erro is called for it with an empty message instead.
    ''' </summary>
    Private Sub txt_DtSociedade_Socio_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtSociedade_Socio.Validating
        Try
            If Trim(txt_DtSociedade_Socio.Text) <> "" Then
                ' Format_Data receives the control as well as its text. Its result is read through
                ' CBool, which throws on a value it cannot convert, and the Catch below then
                ' reports that.
                If Not CBool(Funcoes.Format_Data(txt_DtSociedade_Socio, txt_DtSociedade_Socio.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtSociedade_Socio, "")
            End If
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Bem_Click(sender As Object, e As EventArgs) Handles btn_Salvar_Bem.Click
        Try
            ' Placeholders are written into the text boxes themselves, so the form shows the
            ' substituted values after saving. The zero also keeps CDbl below from failing on an
            ' empty string.
            If Trim(txt_Endereco_Bem.Text) = "" Then
                txt_Endereco_Bem.Text = "NÃO INFORMADO"
            End If
            If Trim(txt_Valor_Bem.Text) = "" Then
                txt_Valor_Bem.Text = "0"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Bens/Propriedades."
            Application.DoEvents()

            ' A numeric ID label means a row was loaded from dgv_Bens by a click, so that row is
            ' updated. A blank label, as left by btn_Novo_Bem, leads to an insert.
            If IsNumeric(lbl_IDBem.Text) = True Then
                Dim rs As New ADODB.Recordset
                rs.ActiveConnection = CnBanco
                ' CursorLocation 3 is the ADO client-side cursor, which makes RecordCount a real
                ' count. The 2, 2 passed to Open request a dynamic cursor with pessimistic locking
                ' so the row can be edited and written back by Update.
                rs.CursorLocation = 3
                Dim sSQL As String
                sSQL = "SELECT * FROM DBO.TBL_ANALISE_CREDITO_BENS WHERE (CD_ID = " & lbl_IDBem.Text & ")"
                rs.Open(sSQL, , 2, 2)
                sSQL = ""
                ' The Finally closes the recordset even when a field assignment throws, for
                ' example CDbl on text that is not a number. The exception still reaches the outer
                ' Catch, so the grid is then not reloaded.
                Try

                ' If the row no longer exists, nothing is written, yet the grid reload below still
                ' runs and shows the table as it now stands.
                If rs.RecordCount > 0 Then
                    rs.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    rs.Fields("DS_ENDERECO").Value = txt_Endereco_Bem.Text
                    rs.Fields("VL_BEM").Value = CDbl(txt_Valor_Bem.Text)
                    rs.Fields("DS_TIPO").Value = cmb_Tipo_Bem.Text
                    rs.Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    ' Optional fields are written only when they hold text, so clearing one in the
                    ' form keeps its stored value on update. The INSERT path always writes them,
                    ' as empty strings when blank.
                    If Trim(txt_Localidade.Text) <> "" Then
                        rs.Fields("DS_LOCALIDADE").Value = txt_Localidade.Text
                    End If
                    If Trim(txt_Observacoes.Text) <> "" Then
                        rs.Fields("DS_OBSERVACOES").Value = txt_Observacoes.Text
                    End If
                    If Trim(txt_NomePropriedade.Text) <> "" Then
                        rs.Fields("DS_NOME_PROPRIEDADE").Value = txt_NomePropriedade.Text
                    End If
                    rs.Update()
                End If
                Finally
                    rs.Close()
                End Try
                rs = Nothing
            Else
                ' Text values have single quotes doubled so they stay inside their SQL literals.
                ' The amount goes through CDbl and back to text, and any comma is then swapped for
                ' a dot. For example, under a comma-decimal culture "1500,5" parses to 1500.5,
                ' prints as "1500,5" and is sent as 1500.5.
                CnBanco.Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO_BENS (    CD_ENTIDADE,             CD_USUARIO,             CD_USUARIOAT,            DS_TIPO,                        DS_ENDERECO,                       VL_BEM,                                                  DS_LOCALIDADE,                 DS_OBSERVACOES, DS_NOME_PROPRIEDADE )VALUES                                   (" &
                                lbl_Cod.Text & ", " &
                                Codigo_Usuario & ", " &
                                Codigo_Usuario & ", '" &
                                Replace(cmb_Tipo_Bem.Text, "'", "''") & "', '" &
                                Replace(txt_Endereco_Bem.Text, "'", "''") & "', " &
                                Replace(CDbl(txt_Valor_Bem.Text), ",", ".") & ", '" &
                                Replace(txt_Localidade.Text, "'", "''") & "', '" &
                                Replace(txt_Observacoes.Text, "'", "''") & "', '" &
                                Replace(txt_NomePropriedade.Text, "'", "''") & "')")
            End If

            Call Carrega_Grid_Bens()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Garantia_Click(sender As Object, e As EventArgs) Handles btn_Salvar_Garantia.Click
        Try
            If Trim(txt_Garantia.Text) = "" Then
                txt_Garantia.Text = "NÃO INFORMADO"
            End If
            If Trim(txt_Garantia_Valor.Text) = "" Then
                txt_Garantia_Valor.Text = "0"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Garantias."
            Application.DoEvents()

            ' This follows the same flow as the asset save. Here every field, the observation
            ' included, is written on update, and the amount uses the same CDbl and comma-to-dot
            ' conversion on insert.
            If IsNumeric(lbl_IDGarantia.Text) = True Then
                Dim rs As New ADODB.Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = 3
                Dim sSQL As String
                sSQL = "SELECT * FROM DBO.TBL_ANALISE_CREDITO_GARANTIA WHERE (CD_ID = " & lbl_IDGarantia.Text & ")"
                rs.Open(sSQL, , 2, 2)
                sSQL = ""
                Try

                If rs.RecordCount > 0 Then
                    rs.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    rs.Fields("DS_GARANTIA").Value = txt_Garantia.Text
                    rs.Fields("VL_GARANTIA").Value = CDbl(txt_Garantia_Valor.Text)
                    rs.Fields("DS_TIPO").Value = cmb_Garantia_Tipo.Text
                    rs.Fields("DS_OBS").Value = txt_Garantia_OBS.Text
                    rs.Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    rs.Update()
                End If
                Finally
                    rs.Close()
                End Try
                rs = Nothing
            Else
                CnBanco.Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO_GARANTIA (    CD_ENTIDADE,             CD_USUARIO,             CD_USUARIOAT,            DS_TIPO,                             DS_GARANTIA,                    DS_OBS,                            VL_GARANTIA)VALUES                                       (" &
                                lbl_Cod.Text & ", " &
                                Codigo_Usuario & ", " &
                                Codigo_Usuario & ", '" &
                                Replace(cmb_Garantia_Tipo.Text, "'", "''") & "', '" &
                                Replace(txt_Garantia.Text, "'", "''") & "', '" &
                                Replace(txt_Garantia_OBS.Text, "'", "''") & "', " &
                                Replace(CDbl(txt_Garantia_Valor.Text), ",", ".") & ")")
            End If
            Call Carrega_Grid_Garantia()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Consulta_Click(sender As Object, e As EventArgs) Handles btn_Salvar_Consulta.Click
        Try
            ' Text that IsDate rejects, including an empty box, is replaced with the value from
            ' Funcoes.Busca_DataHora_Servidor(1) before either save path reads the date.
            If IsDate(txt_DtConsulta.Text) = False Then
                txt_DtConsulta.Text = Funcoes.Busca_DataHora_Servidor(1)
            End If
            If Trim(txt_ResultadoConsulta.Text) = "" Then
                txt_ResultadoConsulta.Text = "NÃO INFORMADO"
            End If
            If Trim(txt_OBSConsulta.Text) = "" Then
                txt_OBSConsulta.Text = "Nenhuma Observacao"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Consultas."
            Application.DoEvents()

            If IsNumeric(lbl_IDConsulta.Text) = True Then
                Dim rs As New ADODB.Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = 3
                Dim sSQL As String
                sSQL = "SELECT * FROM DBO.TBL_ANALISE_CREDITO_CONSULTAS WHERE (CD_ID = " & lbl_IDConsulta.Text & ")"
                rs.Open(sSQL, , 2, 2)
                sSQL = ""
                Try

                If rs.RecordCount > 0 Then
                    rs.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    ' On update the date text is handed to the field as it is, leaving the
                    ' conversion to ADO. The INSERT path instead parses it with CDate and sends a
                    ' yyyy-MM-dd literal.
                    rs.Fields("DT_CONSULTA").Value = txt_DtConsulta.Text
                    rs.Fields("DS_RESULTADO").Value = txt_ResultadoConsulta.Text
                    rs.Fields("DS_OBS").Value = txt_OBSConsulta.Text
                    rs.Fields("DS_ORGAO").Value = cmb_OrgaoConsulta.Text
                    rs.Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    rs.Update()
                End If
                Finally
                    rs.Close()
                End Try
                rs = Nothing
            Else
                CnBanco.Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO_CONSULTAS (    CD_ENTIDADE,             CD_USUARIO,             CD_USUARIOAT,            DS_RESULTADO,                            DS_ORGAO,                            DS_OBS,                            DT_CONSULTA)VALUES                                        (" &
                                lbl_Cod.Text & ", " &
                                Codigo_Usuario & ", " &
                                Codigo_Usuario & ", '" &
                                Replace(txt_ResultadoConsulta.Text, "'", "''") & "', '" &
                                Replace(cmb_OrgaoConsulta.Text, "'", "''") & "', '" &
                                Replace(txt_OBSConsulta.Text, "'", "''") & "', '" &
                                Format(CDate(txt_DtConsulta.Text), "yyyy-MM-dd") & "')")
            End If
            Call Carrega_Grid_Consultas()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Conta_Click(sender As Object, e As EventArgs) Handles btn_Salvar_Conta.Click
        Try
            ' A missing bank code and a missing opening date are marked on frm_Principal's shared
            ' ErrorProvider rather than given defaults. The other fields get placeholders.
            If IsNumeric(txt_Bacen.Text) = False Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "Código do Banco é Obrigatório.")
            End If
            If Trim(txt_Gerente_Conta.Text) = "" Then
                txt_Gerente_Conta.Text = "NÃO INFORMADO"
            End If
            If Trim(txt_Agencia_Conta.Text) = "" Then
                txt_Agencia_Conta.Text = "0"
            End If
            If Trim(txt_Conta.Text) = "" Then
                txt_Conta.Text = "0"
            End If
            If Trim(txt_Telefone_Conta.Text) = "" Then
                txt_Telefone_Conta.Text = "0"
            End If
            If IsDate(txt_DtAbertura_Conta.Text) = False Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtAbertura_Conta, "Data de Abertura é Obrigatório.")
            End If
            ' The check receives the whole form along with the ErrorProvider. When it returns True
            ' the handler exits before the wait message and before any database write, and the
            ' placeholders set above remain in the boxes.
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Contas Bancárias."
            Application.DoEvents()

            If IsNumeric(lbl_IDConta.Text) = True Then
                Dim rs As New ADODB.Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = 3
                Dim sSQL As String
                sSQL = "SELECT * FROM DBO.TBL_ANALISE_CREDITO_CONTAS WHERE (CD_ID = " & lbl_IDConta.Text & ")"
                rs.Open(sSQL, , 2, 2)
                sSQL = ""
                Try

                If rs.RecordCount > 0 Then
                    rs.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    rs.Fields("CD_BACEN").Value = txt_Bacen.Text
                    rs.Fields("DS_GERENTE").Value = txt_Gerente_Conta.Text
                    rs.Fields("NR_AGENCIA").Value = txt_Agencia_Conta.Text
                    rs.Fields("NR_CONTA").Value = txt_Conta.Text
                    rs.Fields("NR_TELEFONE").Value = txt_Telefone_Conta.Text
                    rs.Fields("DT_ABERTURA").Value = txt_DtAbertura_Conta.Text
                    rs.Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    ' A blank observation is stored as NULL on both the update and insert paths,
                    ' not as an empty string.
                    If Trim(txt_OBS_Conta.Text) <> "" Then
                        rs.Fields("DS_OBS").Value = txt_OBS_Conta.Text
                    Else
                        rs.Fields("DS_OBS").Value = DBNull.Value
                    End If

                    ' The combo's list position is stored as the DDA code, and
                    ' dgv_Contas_CellClick sets SelectedIndex directly from the stored value. So
                    ' the item order in cmb_Utiliza_DDA fixes what each stored number means, for
                    ' example 0 for the first item.
                    rs.Fields("X_UTILIZA_DDA").Value = cmb_Utiliza_DDA.SelectedIndex
                    rs.Update()
                End If
                Finally
                    rs.Close()
                End Try
                rs = Nothing
            Else
                ' CD_BACEN is joined without quotes, relying on the IsNumeric check above having
                ' held for txt_Bacen by this point. The opening date is parsed with CDate and sent
                ' as a yyyy-MM-dd literal.
                CnBanco.Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO_CONTAS (    CD_ENTIDADE,             CD_USUARIO,             CD_USUARIOAT,           CD_BACEN,                   DS_GERENTE,                          NR_AGENCIA,                          NR_CONTA,                    NR_TELEFONE,                          DT_ABERTURA,                                                    DS_OBS, X_UTILIZA_DDA)VALUES                                     (" &
                                lbl_Cod.Text & ", " &
                                Codigo_Usuario & ", " &
                                Codigo_Usuario & ", " &
                                txt_Bacen.Text & ", '" &
                                Replace(txt_Gerente_Conta.Text, "'", "''") & "', '" &
                                Replace(txt_Agencia_Conta.Text, "'", "''") & "', '" &
                                Replace(txt_Conta.Text, "'", "''") & "', '" &
                                Replace(txt_Telefone_Conta.Text, "'", "''") & "', '" &
                                Format(CDate(txt_DtAbertura_Conta.Text), "yyyy-MM-dd") & "', " &
                                If(Trim(txt_OBS_Conta.Text) <> "", "'" & Replace(txt_OBS_Conta.Text, "'", "''") & "'", "NULL") & ", " &
                                cmb_Utiliza_DDA.SelectedIndex & " )")
            End If
            Call Carrega_Grid_Contas()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Salvar_Referencia_Click(sender As Object, e As EventArgs) Handles btn_Salvar_Referencia.Click
        Try
            ' Every field gets a default when blank, so both paths write all four text columns
            ' with non-empty values.
            If Trim(txt_Nome_Referencia.Text) = "" Then
                txt_Nome_Referencia.Text = "NÃO INFORMADO"
            End If
            If Trim(txt_Empresa_Referencia.Text) = "" Then
                txt_Empresa_Referencia.Text = "NÃO INFORMADO"
            End If
            If Trim(txt_Telefone_Referencia.Text) = "" Then
                txt_Telefone_Referencia.Text = "0"
            End If
            If Trim(txt_OBS_Referencia.Text) = "" Then
                txt_OBS_Referencia.Text = "Nenhuma Observacao"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Referências."
            Application.DoEvents()

            ' This follows the asset save's choice between update and insert. Here the grid
            ' columns and the form fields map onto DS_NOME, DS_EMPRESA, NR_TELEFONE and DS_OBS in
            ' the table.
            If IsNumeric(lbl_IDReferencia.Text) = True Then
                Dim rs As New ADODB.Recordset
                rs.ActiveConnection = CnBanco
                rs.CursorLocation = 3
                Dim sSQL As String
                sSQL = "SELECT * FROM DBO.TBL_ANALISE_CREDITO_REFERENCIAS WHERE (CD_ID = " & lbl_IDReferencia.Text & ")"
                rs.Open(sSQL, , 2, 2)
                sSQL = ""
                Try

                If rs.RecordCount > 0 Then
                    rs.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    rs.Fields("DS_NOME").Value = txt_Nome_Referencia.Text
                    rs.Fields("DS_EMPRESA").Value = txt_Empresa_Referencia.Text
                    rs.Fields("NR_TELEFONE").Value = txt_Telefone_Referencia.Text
                    rs.Fields("DS_OBS").Value = txt_OBS_Referencia.Text
                    rs.Fields("DT_ATUALIZACAO").Value = Funcoes.Busca_DataHora_Servidor(4)

                    rs.Update()
                End If
                Finally
                    rs.Close()
                End Try
                rs = Nothing
            Else
                CnBanco.Execute("INSERT INTO DBO.TBL_ANALISE_CREDITO_REFERENCIAS (    CD_ENTIDADE,             CD_USUARIO,             CD_USUARIOAT,            DS_NOME,                               DS_EMPRESA,                               NR_TELEFONE,                               DS_OBS)VALUES                                          (" &
                                lbl_Cod.Text & ", " &
                                Codigo_Usuario & ", " &
                                Codigo_Usuario & ", '" &
                                Replace(txt_Nome_Referencia.Text, "'", "''") & "', '" &
                                Replace(txt_Empresa_Referencia.Text, "'", "''") & "', '" &
                                Replace(txt_Telefone_Referencia.Text, "'", "''") & "', '" &
                                Replace(txt_OBS_Referencia.Text, "'", "''") & "')")
            End If
            ' The grid is reloaded after either path, so a row that was just inserted appears in
            ' it. The edit fields keep the values that were saved.
            Call Carrega_Grid_Referencias()
        Catch es As Exception
            Call Trata_Erros(es.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
