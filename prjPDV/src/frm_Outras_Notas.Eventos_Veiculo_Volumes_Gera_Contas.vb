' Handles the vehicle, volume, weight, departure-time and NF-e purpose fields of the other-notes
' form, plus the report buttons and the two routines that turn a saved note into receivable or
' payable titles. Every action that needs a stored note first checks that lbl_Cod holds a numeric
' note code, and the financial routines build all their SQL from that code. Vehicle lookup depends
' on txt_Transportador already holding a numeric carrier code, because the query filters by it.
' Lookups and inserts share the global CnBanco connection and report progress in frm_Principal's
' status bar and ErrorProvider. Each financial routine inserts a header, reads back its
' CD_LANCAMENTO, then inserts one installment row per note installment.
Imports prj_PDV.Funcoes
Imports prj_PDV.Procedures
Imports prj_PDV.ConexaoBd
Imports prj_PDV.Biblioteca
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Evento Campos"

#Region "VEICULO"

    'DESFOCANDO DO CAMPO VEICULO
    Private Sub txt_Veiculo_LostFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.LostFocus
        'LIMPANDO CAMPO CASO ESTEJA SEM FOCO
        SemFocus(txt_Veiculo, 1)
    End Sub

    'SOMENTE NUMEROS
    Private Sub txt_Veiculo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Veiculo.KeyPress
        ' Replaces the typed key with whatever character code Funcoes.Numeros returns for it, so
        ' the box receives the filtered character rather than the raw key.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    'PESQUISA PERSONALIZADA
    Private Sub txt_Veiculo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Veiculo.KeyDown
        Try

            ' The configured search key opens the same lookup as the button; the KeyEventArgs is
            ' passed on as plain EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Veiculo_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the vehicle code against the chosen carrier; an unknown code cancels validation so
    ''' focus stays in the box, while a blank or non-numeric entry is accepted and clears the
    ''' description.
    ''' </summary>
    Private Sub txt_Veiculo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Veiculo.Validating
        Try
            'SE ANTES DO CLICK NO BOTÃO OCORRER UM VALIDATING O SISTEMA NÃO ENTRARA NO QUE DE FATO FOI SOLICITADO!
            If Me.txt_Veiculo.Text = Variaveis.txt_DescCampo Then Exit Sub
            ' A carrier is required because the query below filters on CD_TRANSPORTADOR; both
            ' vehicle fields are cleared and validation is not cancelled, so the user can still
            ' leave the box.
            If Not IsNumeric(Me.txt_Transportador.Text) Then
                MsgBox("O Transportador deve ser Informado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Me.txt_Veiculo.Text = ""
                Me.lbl_Veiculo.Text = ""

                Exit Sub
            End If

            If IsNumeric(Me.txt_Veiculo.Text) Then
                ' The status text is set and DoEvents lets it repaint before the blocking query
                ' runs.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Veículo."
                Application.DoEvents()
                Dim temp As Recordset = New ADODB.Recordset
                With temp
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real number of rows, which
                    ' the zero-row test below relies on; a server-side forward-only cursor reports
                    ' -1.
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Strsql As String

                ' Both texts have passed IsNumeric, so CLng succeeds; only an active vehicle of
                ' that carrier matches, e.g. vehicle 7 is found only if it belongs to the carrier
                ' typed in txt_Transportador.
                Strsql = "SELECT DS_VEICULO FROM DBO.TBL_ENTIDADES_VEICULOS WHERE CD_VEICULO = " & CLng(Me.txt_Veiculo.Text) &
                         " AND (CD_TRANSPORTADOR = " & CLng(Me.txt_Transportador.Text) & ")" &
                         " AND (X_ATIVO = 1)"

                Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp, Strsql)
                Strsql = String.Empty

                ' No match shows the error icon and sets e.Cancel, keeping focus in the vehicle
                ' box until a valid code is entered.
                If temp.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Veiculo, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    ' The description of the first returned row is shown next to the code and any
                    ' earlier error icon is cleared.
                    Me.lbl_Veiculo.Text = temp.Fields("DS_VEICULO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Veiculo, "")
                End If
                ' The recordset is closed and released on both branches before leaving.
                temp.Close()
                temp = Nothing


            Else
                ' A blank or non-numeric code leaves the vehicle unset: description and error icon
                ' are cleared without cancelling.
                Me.lbl_Veiculo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Veiculo, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    'BOTÃO DO VEICULO
    Private Sub btn_Veiculo_Click(sender As Object, e As EventArgs) Handles btn_Veiculo.Click
        Try
            ' Same carrier precondition as in validation; the search is not opened without a
            ' numeric carrier code.
            If Not IsNumeric(Me.txt_Transportador.Text) Then
                MsgBox("O Transportador deve ser Informado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The shared Variaveis.frm_Nome is set to this form's name before the search form is
            ' opened.
            Variaveis.frm_Nome = Me.Name

            ' Opens frm_PesqTransportador_Veiculos through Centra_Pesquisa, identified by the
            ' given string key.
            Centra_Pesquisa(frm_PesqTransportador_Veiculos, "frm_Transportador_Veiculos")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


#End Region

#Region "QUANTIDADE VOLUMES"

    Private Sub txt_QtdeVolumes_GotFocus(sender As Object, e As EventArgs) Handles txt_QtdeVolumes.GotFocus
        ' Shows the hint text for the field through ComFocus with mode 0; the LostFocus handler
        ' passes 1 to SemFocus.
        ComFocus(txt_QtdeVolumes, "Quantidade de Volumes.", 0)
    End Sub

    Private Sub txt_QtdeVolumes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_QtdeVolumes.KeyPress
        ' NumerosD receives both the key code and the active control's current text, which during
        ' KeyPress is this box, so the filter can take what is already typed into account.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_QtdeVolumes_LostFocus(sender As Object, e As EventArgs) Handles txt_QtdeVolumes.LostFocus
        'LIMPANDO CAMPO CASO ESTEJA SEM FOCO
        SemFocus(txt_QtdeVolumes, 1)
    End Sub

    'AO TERMINAR A DIGITAÇÃO DOS ITENS NO PROCESSO DE VISUALIZAÇÃO
    Private Sub txt_QtdeVolumes_Validating(sender As Object, e As CancelEventArgs) Handles txt_QtdeVolumes.Validating

        ' Leaving the volume count reformats the form's fields; validation is never cancelled
        ' here.
        Formata_Campos()

    End Sub


#End Region

#Region "NRPESO LIQUIDO"

    Private Sub txt_NrPeso_Liquido_GotFocus(sender As Object, e As EventArgs) Handles txt_NrPeso_Liquido.GotFocus
        ComFocus(txt_NrPeso_Liquido, "Peso Liquido.", 0)
    End Sub

    Private Sub txt_NrPeso_Liquido_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrPeso_Liquido.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_NrPeso_Liquido_LostFocus(sender As Object, e As EventArgs) Handles txt_NrPeso_Liquido.LostFocus
        'LIMPANDO CAMPO CASO ESTEJA SEM FOCO
        SemFocus(txt_NrPeso_Liquido, 1)
    End Sub

    'AO TERMINAR A DIGITAÇÃO DOS ITENS NO PROCESSO DE VISUALIZAÇÃO
    Private Sub txt_NrPeso_Liquido_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrPeso_Liquido.Validating

        ' Same reformatting as for the volume count when the net weight is left.
        Formata_Campos()

    End Sub

#End Region

#Region "NRPESO BRUTO"

    Private Sub txt_NrPeso_Bruto_GotFocus(sender As Object, e As EventArgs) Handles txt_NrPeso_Bruto.GotFocus
        ComFocus(txt_NrPeso_Bruto, "Peso Bruto.", 0)
    End Sub

    Private Sub txt_NrPeso_Bruto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrPeso_Bruto.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_NrPeso_Bruto_LostFocus(sender As Object, e As EventArgs) Handles txt_NrPeso_Bruto.LostFocus
        'LIMPANDO CAMPO CASO ESTEJA SEM FOCO
        SemFocus(txt_NrPeso_Bruto, 1)
    End Sub

    'AO TERMINAR A DIGITAÇÃO DOS ITENS NO PROCESSO DE VISUALIZAÇÃO
    Private Sub txt_NrPeso_Bruto_Validating(sender As Object, e As CancelEventArgs) Handles txt_NrPeso_Bruto.Validating

        ' Same reformatting when the gross weight is left.
        Formata_Campos()

    End Sub

#End Region

#Region "BOTÃO IMPORTAR DOCUMENTOS"

    Private Sub btn_Importar_Doc_Click(sender As Object, e As EventArgs) Handles btn_Importar_Doc.Click
        ' Import is only offered for a note with a numeric code; the caller name is stored in
        ' Variaveis.frm_Chamou before the import form opens.
        If IsNumeric(lbl_Cod.Text) Then
            Variaveis.frm_Chamou = Me.Name
            Procedures.Centra_Detalhamento(frm_Importar_Arquivos, 0)
        End If
    End Sub

#End Region

#Region "HORA SAIDA"

    ''' <summary>
    ''' Hint text for the departure time, with the same ComFocus mode as the weight fields.
    ''' </summary>
    Private Sub txt_Hora_Saida_GotFocus(sender As Object, e As EventArgs) Handles txt_Hora_Saida.GotFocus
        ComFocus(txt_Hora_Saida, "Hora de Saida.", 0)
    End Sub

    Private Sub txt_Hora_Saida_LostFocus(sender As Object, e As EventArgs) Handles txt_Hora_Saida.LostFocus
        'LIMPANDO CAMPO CASO ESTEJA SEM FOCO
        SemFocus(txt_Hora_Saida, 1)
    End Sub

    Private Sub txt_Hora_Saida_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Hora_Saida.KeyPress
        'CHAMA FUNÇÃO DE NUMEROS
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    'AO TERMINAR A DIGITAÇÃO DA HORA
    Private Sub txt_Hora_Saida_Validating(sender As Object, e As CancelEventArgs) Handles txt_Hora_Saida.Validating
        Try

            'FUNÇÃO QUE VERIFICA SE A HORA É VÁLIDA
            If Trim(txt_Hora_Saida.Text) <> "" Then
                ' Format_Hora receives the box and its text; a False result cancels validation so
                ' focus stays until a valid time is typed. A blank time skips this check and is
                ' accepted.
                If Not Format_Hora(txt_Hora_Saida, txt_Hora_Saida.Text) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "BOTÃO VISUALIZAR DANFE"

    Private Sub btn_VisualizarDanfe_Click(sender As Object, e As EventArgs) Handles btn_VisualizarDanfe.Click
        Try
            ' Without a numeric note code there is nothing to print, so the click is ignored
            ' silently.
            If Not IsNumeric(lbl_Cod.Text) Then
                Exit Sub
            End If

            ' Relatorio_Danfe is called with False for the on-screen view.
            Relatorio_Danfe(False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "BOTÃO VISUALIZAR NF"

    Private Sub btn_VisualizarNF_Click(sender As Object, e As EventArgs) Handles btn_VisualizarNF.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Exit Sub
            End If

            ' Relatorio is called with 0 for the note view.
            Relatorio(0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "GERAR CONTAS A RECEBER"
    ''' <summary>
    ''' Returns True when receivable titles for the note already exist or were just created, and
    ''' False after Trata_Erros has reported an exception. An existing header ends the routine
    ''' early, so repeated calls add no second header or installments.
    ''' </summary>
    Private Function Gera_Contas_AReceber() As Boolean
        Try
            '------------------------------------------------------------------------------------------------------------
            'GERAR TITULOS A RECEBER
            '------------------------------------------------------------------------------------------------------------
            Dim cd_lancamento As Long
            Dim temp As Recordset = New ADODB.Recordset
            With temp
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With


            Dim Strsql As String

            ' The header is looked up by CD_NOTA_EMITIDA, the note code taken from lbl_Cod.
            Strsql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA  = " & Me.lbl_Cod.Text
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp, Strsql)
            Strsql = String.Empty
            ' A header already linked to this note ends the routine with success and no further
            ' writes.
            If temp.RecordCount > 0 Then 'SE JÁ Existir, sair do processo
                temp.Close()
                temp = Nothing
                Return True
            End If

            ' After the early return this branch is always taken.
            If temp.RecordCount = 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho Titulos a Receber."
                Application.DoEvents()
                ' INSERT ... SELECT copies one header from
                ' SEL_GERA_TITULOS_ARECEBER_NOTAS_EMITIDAS: CD_ENTIDADE becomes CD_CLIENTE,
                ' CD_NOTA becomes CD_NOTA_EMITIDA, DT_EMISSAO fills both the emission and entry
                ' dates, VL_TOTAL becomes VL_TITULO, and CD_ORIGEM_DADOS is the fixed value 15. If
                ' the view has no row for the note, nothing is inserted.
                CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER(CD_EMPRESA, CD_FILIAL, CD_CLIENTE, " &
                                                                            " CD_VENDEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_NOTA_EMITIDA, CD_ORIGEM_DADOS, CD_USUARIO, CD_USUARIOAT, DT_EMISSAO, " &
                                                                            "DT_LANCAMENTO, NR_PARCELAS, DS_OBS, NR_DOCUMENTO, VL_TITULO,  " &
                                                                            " DS_ESPECIE) " &
                                "SELECT " &
                "	    		       		             CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_VENDEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_NOTA,         15," &
                "              CD_USUARIO, CD_USUARIOAT, DT_EMISSAO, DT_EMISSAO, " &
                "   NR_PARCELAS, DS_OBS, NR_DOCUMENTO, VL_TOTAL, " &
                "   DS_ESPECIE " &
    " FROM DBO.SEL_GERA_TITULOS_ARECEBER_NOTAS_EMITIDAS" &
    " WHERE CD_NOTA = " & Me.lbl_Cod.Text)
            End If
            temp.Close()
            temp = Nothing
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código Gerado pelo Cabeçalho."
            Application.DoEvents()

            Dim temp1 As Recordset = New ADODB.Recordset
            With temp1
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Re-reads the header by note code to get the CD_LANCAMENTO the database assigned,
            ' which links every installment below.
            Strsql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER  WHERE CD_NOTA_EMITIDA  = " & Me.lbl_Cod.Text
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp1, Strsql)
            Strsql = String.Empty
            ' With no header found the key falls back to 0.
            If temp1.RecordCount = 0 Then
                cd_lancamento = 0
            Else
                ' Takes the key from the first row returned.
                cd_lancamento = temp1.Fields("CD_LANCAMENTO").Value
            End If
            temp1.Close()
            temp1 = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''PARCELAS''''''''''''''''''''''''''''''''''''''''''''''''''''''
            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas do Titulos a Receber."
            Application.DoEvents()

            Dim temp2 As Recordset = New ADODB.Recordset
            With temp2
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' The installments to copy come from the note's own installment table, one insert per
            ' row, e.g. three note installments produce three title installments.
            Strsql = "SELECT CD_NOTA, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS  WHERE CD_NOTA  = " & Me.lbl_Cod.Text
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp2, Strsql)
            Strsql = String.Empty
            ' A note without installments leaves only the header.
            If temp2.RecordCount > 0 Then
                Do While Not temp2.EOF
                    ' Each statement runs in the caller's transaction. If one insert fails, the
                    ' caller rolls back the header and earlier installments. The due date is sent
                    ' as yyyy-MM-dd with CONVERT style 102, so the Windows date format is never
                    ' used. The comma is swapped for a dot so a value shown as 1234,56 under a
                    ' comma-decimal culture reaches SQL as
                    ' 1234.56. CLng on txt_Carteira throws when the box is empty or not numeric,
                    ' and that ends in the catch with False.
                    CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS(CD_LANCAMENTO, " &
                                      "                       NR_PARCELA, " &
                                       "                       CD_USUARIO, " &
                                       "            CD_USUARIOAT," &
                                       "            CD_CARTEIRA," &
                                      "              DT_VENCIMENTO, " &
                                       "                                                                                                    VL_PARCELA) VALUES " &
                                       "                                                  (" & cd_lancamento & " , " &
                                       temp2.Fields("NR_PARCELA").Value & ", " &
                                       Codigo_Usuario & ", " &
                                       Codigo_Usuario & ", " &
                                       CLng(Me.txt_Carteira.Text) & ", " &
                                       "CONVERT(DATETIME, '" & Format(CDate(temp2.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                       Replace(temp2.Fields("VL_PARCELA").Value, ",", ".") & ")")
                    ' Advancing the cursor is what ends the loop at EOF; without it the same
                    ' installment would be inserted forever.
                    temp2.MoveNext()
                Loop
            End If
            temp2.Close()
            temp2 = Nothing

            frm_Principal.st_Status.Text = "Pronto. Titulos Gerados com Sucesso."
            ' The local key is reset and success is returned after all installments are written.
            cd_lancamento = 0
            Return True

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            ' False tells the caller the titles were not fully generated; the message has already
            ' been shown by Trata_Erros.
            Return False
        End Try
    End Function

#End Region

#Region "GERAR CONTAS A PAGAR"
    ''' <summary>
    ''' Payable counterpart of the receivable routine: same early return when a header exists, same
    ''' header, re-read and installment steps, and the same True/False contract.
    ''' </summary>
    Private Function Gera_Contas_APagar() As Boolean
        Try
            '------------------------------------------------------------------------------------------------------------
            'GERAR TITULOS A PAGAR
            '------------------------------------------------------------------------------------------------------------
            Dim cd_lancamento As Long
            Dim temp As Recordset = New ADODB.Recordset
            With temp
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            Dim Strsql As String = ""
            ' The existence check uses the payable table, keyed on the same note code.
            Strsql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_NOTA_EMITIDA  = " & Me.lbl_Cod.Text
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp, Strsql)
            Strsql = String.Empty
            ' An existing payable header ends the routine with success and no writes.
            If temp.RecordCount > 0 Then 'SE JÁ Existir, sair do processo
                temp.Close()
                temp = Nothing
                Return True
            End If

            If temp.RecordCount = 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Gerando Cabeçalho Titulos a Pagar."
                Application.DoEvents()
                ' Copies the header from SEL_GERA_TITULOS_APAGAR_NOTAS_EMITIDAS; CD_ENTIDADE
                ' becomes CD_FORNECEDOR, no seller column is filled, and CD_ORIGEM_DADOS is again
                ' the fixed value 15.
                CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR(CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_NOTA_EMITIDA, CD_ORIGEM_DADOS, CD_USUARIO, CD_USUARIOAT, DT_EMISSAO, " &
                                                                            "DT_LANCAMENTO, NR_PARCELAS, DS_OBS, NR_DOCUMENTO, VL_TITULO,  " &
                                                                            " DS_ESPECIE) " &
                                "SELECT " &
               "	    		       		           CD_EMPRESA, CD_FILIAL, CD_ENTIDADE,   CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_NOTA,         15," &
                "              CD_USUARIO, CD_USUARIOAT, DT_EMISSAO, DT_EMISSAO, " &
                "   NR_PARCELAS, DS_OBS, NR_DOCUMENTO, VL_TOTAL, " &
                "   DS_ESPECIE " &
    " FROM DBO.SEL_GERA_TITULOS_APAGAR_NOTAS_EMITIDAS" &
    " WHERE CD_NOTA = " & Me.lbl_Cod.Text)
            End If

            temp.Close()
            temp = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código Gerado pelo Cabeçalho."
            Application.DoEvents()

            Dim temp1 As Recordset = New ADODB.Recordset
            With temp1
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Re-reads the generated CD_LANCAMENTO so the installments can reference the new
            ' header.
            Strsql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR  WHERE CD_NOTA_EMITIDA  = " & Me.lbl_Cod.Text
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp1, Strsql)
            Strsql = String.Empty
            ' With no header found the key falls back to 0.
            If temp1.RecordCount = 0 Then
                cd_lancamento = 0
            Else
                cd_lancamento = temp1.Fields("CD_LANCAMENTO").Value
            End If
            temp1.Close()
            temp1 = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''PARCELAS''''''''''''''''''''''''''''''''''''''''''''''''''''''
            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas do Titulos a Pagar."
            Application.DoEvents()

            Dim temp2 As Recordset = New ADODB.Recordset
            With temp2
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Installments come from the same note installment table as receivables.
            Strsql = "SELECT CD_NOTA, NR_PARCELA, DT_VENCIMENTO, VL_PARCELA FROM DBO.TBL_NOTAS_EMITIDAS_PARCELAS  WHERE CD_NOTA  = " & Me.lbl_Cod.Text
            Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, temp2, Strsql)
            Strsql = String.Empty

            If temp2.RecordCount > 0 Then
                Do While Not temp2.EOF
                    ' Same date and decimal-separator handling as in receivables. A failure midway
                    ' makes the caller roll back what was already written.
                    CnBanco.Execute("INSERT INTO DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS(CD_LANCAMENTO, " &
                                      "                       NR_PARCELA, " &
                                       "                       CD_USUARIO, " &
                                       "            CD_USUARIOAT," &
                                      "              DT_VENCIMENTO, " &
                                       "                                                                                                    VL_PARCELA) VALUES " &
                                       "                                                (" & cd_lancamento & " , " &
                                       temp2.Fields("NR_PARCELA").Value & ", " &
                                       Codigo_Usuario & ", " &
                                       Codigo_Usuario & ", " &
                                       "CONVERT(DATETIME, '" & Format(CDate(temp2.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " &
                                       Replace(temp2.Fields("VL_PARCELA").Value, ",", ".") & ")")
                    ' Advances to the next installment; the loop stops at EOF.
                    temp2.MoveNext()
                Loop
            End If
            temp2.Close()
            temp2 = Nothing

            frm_Principal.st_Status.Text = "Pronto. Titulos Gerados com Sucesso."
            cd_lancamento = 0
            ' Success is returned once every installment has been inserted.
            Return True


        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            ' False reports failure to the caller after the error message.
            Return False
        End Try

    End Function

#End Region

#End Region

#Region "Eventos Objeto"

#Region "FINALIDADE DE EMISSÂO DA NOTA"

    Private Sub txt_Finalidade_NFe_GotFocus(sender As Object, e As EventArgs) Handles txt_Finalidade_NFe.GotFocus
        ' Hint text for the NF-e purpose code, shown through ComFocus with mode 1.
        Call Procedures.ComFocus(Me.txt_Finalidade_NFe, "Código da Finalidade da NF-e.", 1)
    End Sub

    Private Sub txt_Finalidade_NFe_LostFocus(sender As Object, e As EventArgs) Handles txt_Finalidade_NFe.LostFocus
        Call Procedures.SemFocus(Me.txt_Finalidade_NFe, 1)
    End Sub

    Private Sub txt_Finalidade_NFe_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Finalidade_NFe.KeyDown
        'O PREENCHIMENTO DESTE CAMPO É OBRIGATÓRIO E ONDE CHAMAREMOS A PESQUISA!
        Try
            ' The configured search key triggers the purpose search button's handler.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Finalidade_NFe_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_Finalidade_NFe_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Finalidade_NFe.KeyPress
        ' Same key filtering through Funcoes.Numeros as the vehicle code.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    'AO TERMINAR A DIGITAÇÃO
    Private Sub txt_Finalidade_NFe_Validating(sender As Object, e As CancelEventArgs) Handles txt_Finalidade_NFe.Validating
        ' The purpose is checked without ever setting e.Cancel: problems are flagged with the
        ' error icon and the box is cleared, so focus can still leave.
        Try
            'NÃO NUMÉRICO, A FINALIDADE É OBRIGATÓRIA!
            If Not IsNumeric(txt_Finalidade_NFe.Text) Then
                ' An empty or non-numeric purpose is marked as required and both code and
                ' description are cleared.
                Provider_Erro(frm_Principal.ErrorProvider, txt_Finalidade_NFe, "Finalidade da NF-e é Obrigatória.")

                'LIMPANDO DADOS
                txt_Finalidade_NFe.Text = ""
                lbl_Finalidade_NFe.Text = ""
                Exit Sub
            End If

            'VERIFICANDO CASO ESTEJA DIGITANDO UMA FINALIDADE DE NOTA INEXISTENTE
            If IsNumeric(txt_Finalidade_NFe.Text) Then
                'CASO O VALOR INFORMADO NÃO ESTEJA DENTRO DOS NÚMEROS ( 1,2,3 OU 4 ) NA FUNÇÃO, FAREMOS O CARA A DIGITAR OUTRO VALOR!
                Select Case txt_Finalidade_NFe.Text
                    ' The text is compared with the integers 1 to 4 after numeric conversion, so
                    ' "2" matches while "5" falls to the Else branch; matching values continue
                    ' below.
                    Case 1, 2, 3, 4
                    Case Else
                        ' A code outside 1 to 4 is flagged invalid and both fields are cleared.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Finalidade_NFe, "Finalidade da NF-e INVÁLIDA!.")

                        'LIMPANDO DADOS
                        txt_Finalidade_NFe.Text = ""
                        lbl_Finalidade_NFe.Text = ""

                        Exit Sub
                End Select
            End If

            'SE ANTES DO CLICK NO BOTÃO OCORRER UM VALIDATING O SISTEMA NÃO ENTRARA NO QUE DE FATO FOI SOLICITADO!
            If txt_Finalidade_NFe.Text = Variaveis.txt_DescCampo Then Exit Sub

            ' The description comes from Funcoes.Get_Finalidade_NFe for the code already limited
            ' to 1 to 4.
            lbl_Finalidade_NFe.Text = Funcoes.Get_Finalidade_NFe(CLng(txt_Finalidade_NFe.Text))

            ' A valid purpose clears any earlier error icon on the box.
            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Finalidade_NFe, "")


        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

#End Region

#End Region

End Class
