' Handles the events of the equipment service-order form's data entry boxes: prompts when a box
' gains focus, keystroke filtering, and checks made when the user leaves a box. Each box gets a
' GotFocus call to ComFocus with a prompt text and a LostFocus call to SemFocus. KeyPress handlers
' pass every typed character through Numeros, NumerosD or Letras, and the box receives whatever
' character comes back. Validating handlers check dates with Format_Data and hours with
' Format_Hora, or look brand and model codes up through the shared connection ConexaoBd.CnBanco,
' and report problems on frm_Principal.ErrorProvider. Every caught exception goes to Trata_Erros
' with the message and the handler's name.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class frm_Ordem_Servico_Equipamentos

    '-------------------------------------------------------'
    '--- DADOS DAS FERRAMENTAS - ANTIGO DADOS TÉCNICOS  ----'
    '-------------------------------------------------------'
    Private Sub txt_Marca_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Marca.Validating
        Try
            ' When the box still holds the value kept in Variaveis.txt_DescCampo, the handler
            ' returns at once: no lookup runs, and the label and error mark stay as they were.
            If txt_Marca.Text = Variaveis.txt_DescCampo Then Exit Sub
            ' Only numeric text reaches the query, because the code is spliced straight into the
            ' SQL text. Empty or non-numeric text goes to the Else branch, which clears the
            ' description and the error mark without cancelling.
            If IsNumeric(txt_Marca.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Marca."
                ' DoEvents lets the status bar repaint with the waiting message before the
                ' database call blocks the UI thread.
                Application.DoEvents()
                Dim rst As New ADODB.Recordset
                Dim strQuery As String
                With rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor gives ADO an exact RecordCount, and the zero test below
                    ' depends on it. A server-side cursor can report -1, which would not equal 0,
                    ' so an unknown code would be read as found.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' Only active brands (X_ATIVO = 1) count as found. For example, typing 12 for a
                ' brand row whose X_ATIVO is 0 gives zero records and the "not found" error, just
                ' as a code with no row would.
                strQuery = "SELECT DS_MARCA " & _
                                       "FROM DBO.TBL_MATERIAIS_MARCA " & _
                                       "WHERE CD_MARCA = " & txt_Marca.Text & " AND " & _
                                       "(X_ATIVO = 1)"
                ' The current method name and the form name go to Abrir_RecordSet with the query,
                ' so the opening of the recordset is tied to this handler and form.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, strQuery)
                strQuery = String.Empty
                If rst.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "Nenhum Registro com este Código")
                    ' Setting Cancel keeps focus in the brand box until a valid code is typed or
                    ' the text is changed to something non-numeric.
                    e.Cancel = True
                Else
                    ' Only the first row's DS_MARCA is shown. The label is updated only on a hit;
                    ' on a miss it keeps its previous text.
                    lbl_Marca.Text = rst("DS_MARCA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "")
                End If
                ' The recordset is closed only on the normal path; if an exception is raised after
                ' it opens, control goes to the Catch block.
                Call rst.Close()
                rst = Nothing
            Else
                ' Clearing the label here stops a description from an earlier valid code staying
                ' on screen after the code is erased.
                lbl_Marca.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Marca, "")
            End If
        Catch ex As Exception
            ' Exceptions are not re-thrown and Cancel is not set, so after an error the user can
            ' still leave the box.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Marca_Click(sender As System.Object, e As System.EventArgs) Handles btn_Marca.Click
        Try
            ' The requesting field is stored in the shared Variaveis.frm_Nome as the form name
            ' plus "_Marca" before the search opens, so anything reading it during the search sees
            ' this field. Setting it after the call would leave the previous requester's name in
            ' place while the search runs.
            Variaveis.frm_Nome = Me.Name & "_Marca"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Marca")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Modelo_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Modelo.GotFocus
        ' The prompt text goes to ComFocus with flag 1. The date and hour boxes below pass 0,
        ' while every LostFocus handler in this file passes 1 to SemFocus.
        Call ComFocus(txt_Modelo, "Código do Modelo.", 1)
    End Sub
    Private Sub txt_Modelo_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Modelo.LostFocus
        Call SemFocus(txt_Modelo, 1)
    End Sub
    Private Sub txt_Modelo_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Modelo.KeyPress
        ' The character becomes its code (typing '5' passes 53), goes through Numeros, and the
        ' returned value becomes the character the box receives. Whatever Numeros decides for a
        ' key is therefore final for that keystroke.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Modelo_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Modelo.KeyDown
        Try
            ' Pressing the key whose code equals Cd_Campo_Pesq runs the model search button's
            ' handler directly. The KeyEventArgs is passed on as its EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Modelo_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Modelo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Modelo.Validating
        Try
            ' Same flow as the brand lookup: skip when the box holds Variaveis.txt_DescCampo,
            ' query only numeric codes, otherwise clear the label and error.
            If txt_Modelo.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Modelo.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Modelo."
                Application.DoEvents()
                Dim rst As New ADODB.Recordset
                Dim strQuery As String
                With rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' Unlike the brand query, this one has no X_ATIVO filter, so any existing model
                ' row is accepted whatever its status.
                strQuery = "SELECT DS_MODELO " & _
                                       "FROM DBO.TBL_MATERIAIS_MODELO " & _
                                       "WHERE CD_MODELO = " & txt_Modelo.Text
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rst, strQuery)
                strQuery = String.Empty
                ' RecordCount is exact here because of the client-side cursor set above. A miss
                ' marks the box and cancels, so focus stays until a known model code is entered.
                If rst.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Modelo, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_Modelo.Text = rst("DS_MODELO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Modelo, "")
                End If
                Call rst.Close()
                rst = Nothing
            Else
                lbl_Modelo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Modelo, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Modelo_Click(sender As System.Object, e As System.EventArgs) Handles btn_Modelo.Click
        Try
            ' Follows the brand search's pattern, with the suffix "_Modelo" identifying this field
            ' through Variaveis.frm_Nome before frm_PesqPadrao is opened.
            Variaveis.frm_Nome = Me.Name & "_Modelo"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Modelo")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtEntrega_GotFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.GotFocus
        Call ComFocus(txt_DtEntrega, "Data de Entrega.", 0)
    End Sub
    Private Sub txt_DtEntrega_LostFocus(sender As Object, e As EventArgs) Handles txt_DtEntrega.LostFocus
        Call SemFocus(txt_DtEntrega, 1)
    End Sub
    Private Sub txt_DtEntrega_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_DtEntrega_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtEntrega.Validating
        Try
            ' The delivery date is the only required field in this file. An exactly empty box gets
            ' the error mark, but the handler exits without setting Cancel, so the user may still
            ' leave it.
            If txt_DtEntrega.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtEntrega, "A Data de Entrega é Obrigatório.")
                Exit Sub
            Else
                ' Whitespace-only text passes the first test because it is not "", and then fails
                ' this one. For example "   " gets neither the required-field error nor date
                ' formatting.
                If Trim(txt_DtEntrega.Text) <> "" Then
                    ' Format_Data receives the box and its text and returns False when the value
                    ' is rejected. Only then is focus kept in the box by cancelling.
                    If Not Format_Data(txt_DtEntrega, txt_DtEntrega.Text) Then e.Cancel = True : Exit Sub
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_DtGarantia_GotFocus(sender As Object, e As EventArgs) Handles txt_DtGarantia.GotFocus
        Call ComFocus(txt_DtGarantia, "Data de Garantia.", 0)
    End Sub
    Private Sub txt_DtGarantia_LostFocus(sender As Object, e As EventArgs) Handles txt_DtGarantia.LostFocus
        Call SemFocus(txt_DtGarantia, 1)
    End Sub
    Private Sub txt_DtGarantia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtGarantia.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_DtGarantia_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtGarantia.Validating
        Try
            ' The warranty date is optional: blank or whitespace-only text is accepted with no
            ' check. Any other text must pass Format_Data or focus stays in the box.
            If Trim(txt_DtGarantia.Text) <> "" Then
                If Not Format_Data(txt_DtGarantia, txt_DtGarantia.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_HrEntrega_GotFocus(sender As Object, e As System.EventArgs) Handles txt_HrEntrega.GotFocus
        Call ComFocus(txt_HrEntrega, "Hora para Entrega.", 0)
    End Sub
    Private Sub txt_HrEntrega_LostFocus(sender As Object, e As System.EventArgs) Handles txt_HrEntrega.LostFocus
        Call SemFocus(txt_HrEntrega, 1)
    End Sub
    Private Sub txt_HrEntrega_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_HrEntrega.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Hour boxes follow the date pattern with Format_Hora in place of Format_Data: blank is
    ''' allowed, and a rejected value cancels the focus change.
    ''' </summary>
    Private Sub txt_HrEntrega_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_HrEntrega.Validating
        Try
            If Trim(txt_HrEntrega.Text) <> "" Then
                If Not Format_Hora(txt_HrEntrega, txt_HrEntrega.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Calado_Chegada_GotFocus(sender As Object, e As EventArgs) Handles txt_Calado_Chegada.GotFocus
        Call ComFocus(txt_Calado_Chegada, "Armazem de Destino.", 1)
    End Sub
    Private Sub txt_Calado_Chegada_LostFocus(sender As Object, e As EventArgs) Handles txt_Calado_Chegada.LostFocus
        Call SemFocus(txt_Calado_Chegada, 1)
    End Sub
    Private Sub txt_Calado_Chegada_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Calado_Chegada.KeyPress
        ' Text boxes such as the draught fields use Letras, which takes and returns the character
        ' itself rather than a numeric key code.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Calado_Saida_GotFocus(sender As Object, e As EventArgs) Handles txt_Calado_Saida.GotFocus
        Call ComFocus(txt_Calado_Saida, "Armazem de Destino.", 1)
    End Sub
    Private Sub txt_Calado_Saida_LostFocus(sender As Object, e As EventArgs) Handles txt_Calado_Saida.LostFocus
        Call SemFocus(txt_Calado_Saida, 1)
    End Sub
    Private Sub txt_Calado_Saida_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Calado_Saida.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Hr_Chegada_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Hr_Chegada.GotFocus
        Call ComFocus(txt_Hr_Chegada, "Hora para Entrega.", 0)
    End Sub
    Private Sub txt_Hr_Chegada_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Hr_Chegada.LostFocus
        Call SemFocus(txt_Hr_Chegada, 1)
    End Sub
    Private Sub txt_Hr_Chegada_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Hr_Chegada.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Hr_Chegada_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Hr_Chegada.Validating
        Try
            If Trim(txt_Hr_Chegada.Text) <> "" Then
                ' Each hour is checked on its own, and nothing here combines it with the matching
                ' date box.
                If Not Format_Hora(txt_Hr_Chegada, txt_Hr_Chegada.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Dt_Atracacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Dt_Atracacao.GotFocus
        Call ComFocus(txt_Dt_Atracacao, "Data de Garantia.", 0)
    End Sub
    Private Sub txt_Dt_Atracacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Dt_Atracacao.LostFocus
        Call SemFocus(txt_Dt_Atracacao, 1)
    End Sub
    Private Sub txt_Dt_Atracacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Dt_Atracacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Dt_Atracacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Dt_Atracacao.Validating
        Try
            If Trim(txt_Dt_Atracacao.Text) <> "" Then
                ' Berthing date is optional, like the warranty date: only non-blank text goes
                ' through Format_Data.
                If Not Format_Data(txt_Dt_Atracacao, txt_Dt_Atracacao.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Hr_Atracacao_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Hr_Atracacao.GotFocus
        Call ComFocus(txt_Hr_Atracacao, "Hora da Atracação.", 0)
    End Sub
    Private Sub txt_Hr_Atracacao_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Hr_Atracacao.LostFocus
        Call SemFocus(txt_Hr_Atracacao, 1)
    End Sub
    Private Sub txt_Hr_Atracacao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Hr_Atracacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Hr_Atracacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Hr_Atracacao.Validating
        Try
            If Trim(txt_Hr_Atracacao.Text) <> "" Then
                If Not Format_Hora(txt_Hr_Atracacao, txt_Hr_Atracacao.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Dt_Desatracacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Dt_Desatracacao.GotFocus
        Call ComFocus(txt_Dt_Desatracacao, "Data de Garantia.", 0)
    End Sub
    Private Sub txt_Dt_Desatracacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Dt_Desatracacao.LostFocus
        Call SemFocus(txt_Dt_Desatracacao, 1)
    End Sub
    Private Sub txt_Dt_Desatracacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Dt_Desatracacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Dt_Desatracacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Dt_Desatracacao.Validating
        Try
            If Trim(txt_Dt_Desatracacao.Text) <> "" Then
                ' Unberthing date and hour are validated independently of the berthing pair;
                ' nothing in these handlers compares the two moments.
                If Not Format_Data(txt_Dt_Desatracacao, txt_Dt_Desatracacao.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Hr_Desatracacao_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Hr_Desatracacao.GotFocus
        Call ComFocus(txt_Hr_Desatracacao, "Hora para Entrega.", 0)
    End Sub
    Private Sub txt_Hr_Desatracacao_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Hr_Desatracacao.LostFocus
        Call SemFocus(txt_Hr_Desatracacao, 1)
    End Sub
    Private Sub txt_Hr_Desatracacao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Hr_Desatracacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Hr_Desatracacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Hr_Desatracacao.Validating
        Try
            If Trim(txt_Hr_Desatracacao.Text) <> "" Then
                If Not Format_Hora(txt_Hr_Desatracacao, txt_Hr_Desatracacao.Text) Then e.Cancel = True : Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Nr_Qtd_Pesagem_GotFocus(sender As Object, e As EventArgs) Handles txt_Nr_Qtd_Pesagem.GotFocus
        Call ComFocus(txt_Nr_Qtd_Pesagem, "Quantidade de Pesagem.", 1)
    End Sub
    Private Sub txt_Nr_Qtd_Pesagem_LostFocus(sender As Object, e As EventArgs) Handles txt_Nr_Qtd_Pesagem.LostFocus
        Call SemFocus(txt_Nr_Qtd_Pesagem, 1)
    End Sub
    Private Sub txt_Nr_Qtd_Pesagem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Nr_Qtd_Pesagem.KeyPress
        ' The weighing count only filters keystrokes and has no Validating handler, so whatever
        ' the filter lets through is kept when focus leaves.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Peso_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Peso.GotFocus
        Call ComFocus(txt_Peso, "Peso.", 1)
    End Sub
    Private Sub txt_Peso_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Peso.LostFocus
        Call SemFocus(txt_Peso, 1)
    End Sub
    Private Sub txt_Peso_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Peso.KeyPress
        ' Unlike the other numeric boxes, NumerosD also gets the current text of the focused
        ' control, which during this box's KeyPress is the weight box. The decision for a key can
        ' therefore depend on what is already typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_Peso_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Peso.Validating
        Try
            If txt_Peso.Text = Variaveis.txt_DescCampo Then Exit Sub
            ' Returns first when the box holds Variaveis.txt_DescCampo. Otherwise the weight is
            ' passed on to Formata_Campos, and Cancel is never set, so this box never keeps focus.
            Call Formata_Campos()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Armazem_Origem_GotFocus(sender As Object, e As EventArgs) Handles txt_Armazem_Origem.GotFocus
        Call ComFocus(txt_Armazem_Origem, "Armazem de Origem.", 1)
    End Sub
    Private Sub txt_Armazem_Origem_LostFocus(sender As Object, e As EventArgs) Handles txt_Armazem_Origem.LostFocus
        Call SemFocus(txt_Armazem_Origem, 1)
    End Sub
    Private Sub txt_Armazem_Origem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Armazem_Origem.KeyPress
        ' The origin and destination warehouse boxes and the ship-owner box all filter through
        ' Letras and have no validation, so their text is kept as typed.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Armazem_Destimo_GotFocus(sender As Object, e As EventArgs) Handles txt_Armazem_Destimo.GotFocus
        Call ComFocus(txt_Armazem_Destimo, "Armazem de Destino.", 1)
    End Sub
    Private Sub txt_Armazem_Destimo_LostFocus(sender As Object, e As EventArgs) Handles txt_Armazem_Destimo.LostFocus
        Call SemFocus(txt_Armazem_Destimo, 1)
    End Sub
    Private Sub txt_Armazem_Destimo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Armazem_Destimo.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Armador_GotFocus(sender As Object, e As EventArgs) Handles txt_Armador.GotFocus
        Call ComFocus(txt_Armador, "Armazem de Destino.", 1)
    End Sub
    Private Sub txt_Armador_LostFocus(sender As Object, e As EventArgs) Handles txt_Armador.LostFocus
        Call SemFocus(txt_Armador, 1)
    End Sub
    Private Sub txt_Armador_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Armador.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Remocoes_GotFocus(sender As Object, e As EventArgs) Handles txt_Remocoes.GotFocus
        Call ComFocus(txt_Remocoes, "Remoções.", 1)
    End Sub
    Private Sub txt_Remocoes_LostFocus(sender As Object, e As EventArgs) Handles txt_Remocoes.LostFocus
        Call SemFocus(txt_Remocoes, 1)
    End Sub
    Private Sub txt_Remocoes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Remocoes.KeyPress
        ' Removals and transshipment counts only get the numeric key filter; no range or empty
        ' check is made when focus leaves.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Transbordo_Na_Carga_GotFocus(sender As Object, e As EventArgs) Handles txt_Transbordo_Na_Carga.GotFocus
        Call ComFocus(txt_Transbordo_Na_Carga, "Transbordo na Carga.", 1)
    End Sub
    Private Sub txt_Transbordo_Na_Carga_LostFocus(sender As Object, e As EventArgs) Handles txt_Transbordo_Na_Carga.LostFocus
        Call SemFocus(txt_Transbordo_Na_Carga, 1)
    End Sub
    Private Sub txt_Transbordo_Na_Carga_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Transbordo_Na_Carga.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    '------------------------------------------------------'
    '--- DADOS TÉCNICOS DA MÁQUINA/EQUIPAMENTOS    ----'
    '------------------------------------------------------'
    Private Sub txt_Eletronico_Marca_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Marca.GotFocus
        ' The technical-data boxes in this section have only focus handlers, with no key filter or
        ' Validating handler, so any typed text is accepted.
        Call ComFocus(txt_Eletronico_Marca, "Marca.", 0)
    End Sub

    Private Sub txt_Eletronico_Marca_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Marca.LostFocus
        Call SemFocus(txt_Eletronico_Marca, 1)
    End Sub

    Private Sub txt_Eletronico_Modelo_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Modelo.GotFocus
        Call ComFocus(txt_Eletronico_Modelo, "Modelo.", 0)
    End Sub

    Private Sub txt_Eletronico_Modelo_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Modelo.LostFocus
        Call SemFocus(txt_Eletronico_Modelo, 1)
    End Sub

    Private Sub txt_Eletronico_Potencia_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Potencia.GotFocus
        Call ComFocus(txt_Eletronico_Potencia, "Potência.", 0)
    End Sub

    Private Sub txt_Eletronico_Potencia_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Potencia.LostFocus
        Call SemFocus(txt_Eletronico_Potencia, 1)
    End Sub

    Private Sub txt_Eletronico_RPM_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_RPM.GotFocus
        Call ComFocus(txt_Eletronico_RPM, "RPM.", 0)
    End Sub

    Private Sub txt_Eletronico_RPM_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_RPM.LostFocus
        Call SemFocus(txt_Eletronico_RPM, 1)
    End Sub

    Private Sub txt_Eletronico_Tensao_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Tensao.GotFocus
        Call ComFocus(txt_Eletronico_Tensao, "Tensão.", 0)
    End Sub

    Private Sub txt_Eletronico_Tensao_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Tensao.LostFocus
        Call SemFocus(txt_Eletronico_Tensao, 1)
    End Sub

    Private Sub txt_Eletronico_Setor_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Setor.GotFocus
        Call ComFocus(txt_Eletronico_Setor, "Setor.", 0)
    End Sub

    Private Sub txt_Eletronico_Setor_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Setor.LostFocus
        Call SemFocus(txt_Eletronico_Setor, 1)
    End Sub

    Private Sub txt_Eletronico_NroSerie_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_NroSerie.GotFocus
        ' Serial number uses the same focus pair as the other technical boxes; its text is
        ' free-form with no format check here.
        Call ComFocus(txt_Eletronico_NroSerie, "Nro de Série.", 0)
    End Sub

    Private Sub txt_Eletronico_NroSerie_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_NroSerie.LostFocus
        Call SemFocus(txt_Eletronico_NroSerie, 1)
    End Sub

    Private Sub txt_Eletronico_Corrente_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Corrente.GotFocus
        Call ComFocus(txt_Eletronico_Corrente, "Corrente.", 0)
    End Sub

    Private Sub txt_Eletronico_Corrente_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Corrente.LostFocus
        Call SemFocus(txt_Eletronico_Corrente, 1)
    End Sub

    Private Sub txt_Eletronico_Defeito_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Defeito.GotFocus
        Call ComFocus(txt_Eletronico_Defeito, "Defeito.", 0)
    End Sub

    Private Sub txt_Eletronico_Defeito_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Defeito.LostFocus
        Call SemFocus(txt_Eletronico_Defeito, 1)
    End Sub

    Private Sub txt_Eletronico_Solucao_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Solucao.GotFocus
        Call ComFocus(txt_Eletronico_Solucao, "Solução.", 0)
    End Sub

    Private Sub txt_Eletronico_Solucao_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_Solucao.LostFocus
        Call SemFocus(txt_Eletronico_Solucao, 1)
    End Sub

    Private Sub txt_Eletronico_TesteAVazio_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_TesteAVazio.GotFocus
        Call ComFocus(txt_Eletronico_TesteAVazio, "Teste A Vazio.", 0)
    End Sub

    Private Sub txt_Eletronico_TesteAVazio_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_TesteAVazio.LostFocus
        Call SemFocus(txt_Eletronico_TesteAVazio, 1)
    End Sub

    Private Sub txt_Eletronico_IsolacaoBOBMassa_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_IsolacaoBOBMassa.GotFocus
        Call ComFocus(txt_Eletronico_IsolacaoBOBMassa, "Isolação BOB/MASSA.", 0)
    End Sub

    Private Sub txt_Eletronico_IsolacaoBOBMassa_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_IsolacaoBOBMassa.LostFocus
        Call SemFocus(txt_Eletronico_IsolacaoBOBMassa, 1)
    End Sub

    Private Sub txt_Eletronico_IsolacaoBOBBOB_GotFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_IsolacaoBOBBOB.GotFocus
        ' The insulation readings are free text here, so any unit or format typed is kept
        ' unchanged.
        Call ComFocus(txt_Eletronico_IsolacaoBOBBOB, "Isolação BOB/BOB.", 0)
    End Sub

    Private Sub txt_Eletronico_IsolacaoBOBBOB_LostFocus(sender As Object, e As EventArgs) Handles txt_Eletronico_IsolacaoBOBBOB.LostFocus
        Call SemFocus(txt_Eletronico_IsolacaoBOBBOB, 1)
    End Sub

End Class
