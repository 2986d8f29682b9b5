' Handles part of the quote form: it opens the price-table search, filters keys and handles focus
' for the weight, volume and other-values boxes, creates an agenda appointment tied to the current
' quote, and checks that every quote item is allowed for the chosen txt_Carteira and payment
' method. The quote code in lbl_Cod drives all database work, and the agenda button and both check
' functions do nothing with the database unless that code is numeric. The weight and volume boxes
' share one pattern: ComFocus on entry, NumerosD filtering keystrokes, SemFocus on exit and
' Formata_Campos on Validating. The two check functions read the quote's items and test each
' material. They collect every failure into one message and flag the matching text box through the
' main form's ErrorProvider.
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Before opening the price-table search, stores a prefix of this form's name in the shared
    ''' frm_Nome, then hands frm_PesqTabela_Preco to Centra_Pesquisa. Any exception goes to
    ''' Trata_Erros with the method name appended.
    ''' </summary>
    Private Sub btn_Tabela_Preco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tabela_Preco.Click
        Try
            ' Mid keeps at most the first 17 characters. A 14-character name such as
            ' frm_Orcamentos passes through whole, and only longer names are cut.
            frm_Nome = Mid(Me.Name, 1, 17)
            Centra_Pesquisa(frm_PesqTabela_Preco, "frm_Tabela_Precos")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' In the net weight box, ComFocus gets its caption and 0 on entry, SemFocus gets 1 on exit,
    ''' and Formata_Campos runs on Validating. The gross weight and volumes boxes below repeat this
    ''' pattern exactly.
    ''' </summary>
    Private Sub txt_NrPeso_Liquido_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Liquido.GotFocus
        Call ComFocus(Me.txt_NrPeso_Liquido, "Peso Liquido.", 0)
    End Sub
    Private Sub txt_NrPeso_Liquido_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeso_Liquido.KeyPress
        ' The typed character's code and the focused box's current text go to NumerosD, and the
        ' code it returns replaces the key, so NumerosD alone decides what character reaches the
        ' box.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrPeso_Liquido_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Liquido.LostFocus
        Call SemFocus(Me.txt_NrPeso_Liquido, 1)
    End Sub
    Private Sub txt_NrPeso_Liquido_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPeso_Liquido.Validating
        ' Runs on every Validating of this box before focus leaves. e.Cancel is never set here, so
        ' validation never holds the user in the field.
        Formata_Campos()
    End Sub

    Private Sub txt_NrPeso_Bruto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Bruto.GotFocus
        Call ComFocus(Me.txt_NrPeso_Bruto, "Peso Bruto.", 0)
    End Sub
    Private Sub txt_NrPeso_Bruto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeso_Bruto.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrPeso_Bruto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPeso_Bruto.LostFocus
        Call SemFocus(Me.txt_NrPeso_Bruto, 1)
    End Sub
    Private Sub txt_NrPeso_Bruto_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrPeso_Bruto.Validating
        Formata_Campos()
    End Sub

    Private Sub txt_NrVolumes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrVolumes.GotFocus
        Call ComFocus(Me.txt_NrVolumes, "Quantidade de Volumes.", 0)
    End Sub
    Private Sub txt_NrVolumes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrVolumes.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_NrVolumes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrVolumes.LostFocus
        Call SemFocus(Me.txt_NrVolumes, 1)
    End Sub
    Private Sub txt_NrVolumes_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrVolumes.Validating
        Formata_Campos()
    End Sub

    ''' <summary>
    ''' ComFocus gets the caption for other values with the same 0 argument as the weight boxes.
    ''' </summary>
    Private Sub txt_VlOutras_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlOutras.GotFocus
        Call ComFocus(Me.txt_VlOutras, "Outros Valores.", 0)
    End Sub

    ''' <summary>
    ''' Creates an agenda appointment for the current quote when the quote code is numeric and a
    ''' return date is filled in. Otherwise nothing is written and no message is shown.
    ''' </summary>
    Private Sub btn_Nova_Anotacao_Agenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Nova_Anotacao_Agenda.Click
        Try
        If IsNumeric(Me.lbl_Cod.Text) Then
            If Trim(Me.txt_DtRetorno.Text) <> "" Then
                Dim x_Departamento_Usuario As String = ""
                ' Looks up the logged-in user's department code in the users table. The result
                ' decides below whether CD_DEPARTAMENTO gets a value or DBNull.
                x_Departamento_Usuario = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_DEPARTAMENTO", "DBO.TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)
                Dim x_Select As String = ""
                Dim x_Retorno As String = ""
                Dim X_RsOrc As New ADODB.Recordset
                X_RsOrc.ActiveConnection = CnBanco
                X_RsOrc.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' This query gives the recordset the table's columns for AddNew. Matching rows are
                ' not edited; only the appended row is filled and written by Update.
                x_Select = "SELECT * FROM DBO.TBL_AGENDA_COMPROMISSOS WHERE (CD_COMPROMISSO = 0)"
                X_RsOrc.Open(x_Select, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                x_Select = String.Empty
                X_RsOrc.AddNew()
                X_RsOrc.Fields("CD_USUARIO").Value = Codigo_Usuario
                X_RsOrc.Fields("CD_USUARIOAT").Value = Codigo_Usuario
                ' The subject and the notes both carry the quote code, and the notes add the
                ' emission date on a second line.
                X_RsOrc.Fields("DS_ASSUNTO").Value = "Referente ao Orçamento Nr.: " & Me.lbl_Cod.Text
                X_RsOrc.Fields("DS_LOCAL").Value = "NAO MENCIONADO"
                X_RsOrc.Fields("DT_COMPROMISSO").Value = Me.txt_DtRetorno.Text
                ' The start and end times are both midnight, so the appointment has a date but no
                ' time span.
                X_RsOrc.Fields("HR_INICIAL").Value = "00:00:00"
                X_RsOrc.Fields("HR_FINAL").Value = "00:00:00"
                X_RsOrc.Fields("X_CONFIDENCIAL").Value = 0
                X_RsOrc.Fields("CD_USUARIO_COMPROMISSO").Value = Codigo_Usuario
                X_RsOrc.Fields("CD_ENTIDADE").Value = Me.txt_Cliente.Text
                If Not IsDBNull(x_Departamento_Usuario) Then
                    ' A numeric department code is stored as it is, and any non-numeric result is
                    ' written as DBNull.
                    If IsNumeric(x_Departamento_Usuario) Then
                        X_RsOrc.Fields("CD_DEPARTAMENTO").Value = x_Departamento_Usuario
                    Else
                        X_RsOrc.Fields("CD_DEPARTAMENTO").Value = System.DBNull.Value
                    End If
                End If
                X_RsOrc.Fields("DS_OBS").Value = "Referente ao Orçamento Nr.: " & Me.lbl_Cod.Text & (ControlChars.NewLine & ("Emissão : " & Me.txt_DtEmissao.Text))
                X_RsOrc.Fields("CD_ORCAMENTO").Value = Me.lbl_Cod.Text
                X_RsOrc.Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                X_RsOrc.Update()
                ' Read after Update so the confirmation can show the code stored for the new row.
                ' If it is not numeric, the row is still saved but no message appears.
                x_Retorno = X_RsOrc.Fields("CD_COMPROMISSO").Value
                X_RsOrc.Close()
                X_RsOrc = Nothing
                If IsNumeric(x_Retorno) Then
                    MsgBox("Anotação na Agenda de Compromissos Código " & x_Retorno & ", Gerada com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
                End If
            End If
        End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when at least one item of the quote is not authorised for the txt_Carteira
    ''' value, so True means failure. When lbl_Cod is not numeric, the function ends without a
    ''' Return and VB yields the Boolean default, False.
    ''' </summary>
    Private Function Verificar_Itens_Autorizados_Carteira() As Boolean
        Try
            If IsNumeric(Me.lbl_Cod.Text) Then
                Dim X_Err As Boolean = False
                Call Busca_DataHora_Servidor(1)
                Dim x_Erro As String = "Carteira não autorizada para materiais na lista." & ControlChars.NewLine
                Dim Dt_Mat As New ADODB.Recordset
                Dim X_SQl As String = ""
                ' Lets pending window messages run before the query takes the UI thread.
                Application.DoEvents()
                With Dt_Mat
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Reads every item row of this quote with its item number, material code and
                    ' description, because the test needs the material and the error line needs
                    ' all three.
                    X_SQl = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL " &
                            " FROM DBO.TBL_ORCAMENTOS_ITENS" &
                            " WHERE CD_ORCAMENTO = " & Me.lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Dt_Mat, X_SQl)
                    X_SQl = String.Empty
                    ' With a client-side cursor, RecordCount is the real row count, so a quote
                    ' with no items skips the loop and returns False.
                    If .RecordCount > 0 Then
                        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        Do While Not .EOF
                            ' Every item is tested rather than stopping at the first failure, so
                            ' the message lists all offending items. For example, two failing
                            ' materials give the header line plus two " Item: ..." lines.
                            If Not X_Carteira_Autorizada_Material(Me, .Fields("CD_MATERIAL").Value, Me.txt_Carteira.Text) Then
                                x_Erro += " Item: " & .Fields("CD_ITEM").Value & " Cód Material: " & .Fields("CD_MATERIAL").Value & " Material: " & .Fields("DS_MATERIAL").Value & ControlChars.NewLine
                                X_Err = True
                            End If
                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    Dt_Mat = Nothing
                End With
                ' On failure, the user sees the full list and txt_Carteira gets an error marker
                ' through the main form's ErrorProvider.
                If X_Err Then
                    MsgBox(x_Erro, MsgBoxStyle.Information, My.Application.Info.Title)
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Carteira, "Carteira não autorizada para materiais na lista.")
                End If
                Return X_Err
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same procedure as the txt_Carteira check, but tests each material against
    ''' txt_FrPagto with X_Forma_Pagamento_Autorizada_Material. True again means at least one item
    ''' failed, and a non-numeric quote code gives False.
    ''' </summary>
    Private Function Verificar_Itens_Autorizados_Fr_Pgto() As Boolean
        Try
            If IsNumeric(Me.lbl_Cod.Text) Then
                Dim X_Err As Boolean = False
                Call Busca_DataHora_Servidor(1)
                Dim x_Erro As String = "Forma de Pagamento não autorizada para materiais na lista." & ControlChars.NewLine
                Dim Dt_Mat As New ADODB.Recordset
                Dim X_SQl As String = ""
                Application.DoEvents()
                With Dt_Mat
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    X_SQl = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL " &
                            " FROM DBO.TBL_ORCAMENTOS_ITENS" &
                            " WHERE CD_ORCAMENTO = " & Me.lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Dt_Mat, X_SQl)
                    X_SQl = String.Empty
                    If .RecordCount > 0 Then
                        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        Do While Not .EOF
                            ' Failures accumulate line by line under the payment-method header in
                            ' x_Erro.
                            If Not X_Forma_Pagamento_Autorizada_Material(Me, .Fields("CD_MATERIAL").Value, Me.txt_FrPagto.Text) Then
                                x_Erro += " Item: " & .Fields("CD_ITEM").Value & " Cód Material: " & .Fields("CD_MATERIAL").Value & " Material: " & .Fields("DS_MATERIAL").Value & ControlChars.NewLine
                                X_Err = True
                            End If
                            .MoveNext()
                        Loop
                    End If
                    .Close()
                    Dt_Mat = Nothing
                End With
                If X_Err Then
                    MsgBox(x_Erro, MsgBoxStyle.Information, My.Application.Info.Title)
                    ' The marker goes on txt_FrPagto here, which points the user at the payment
                    ' field instead of txt_Carteira.
                    Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_FrPagto, "Forma de Pagamento não autorizada para materiais na lista.")
                End If
                Return X_Err
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

End Class
