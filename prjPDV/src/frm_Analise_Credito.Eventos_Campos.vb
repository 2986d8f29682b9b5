' Holds the event handlers of the credit-analysis form for the partner, asset, bank-account,
' reference and inquiry fields. Most handlers pass each text box to the shared helpers ComFocus,
' SemFocus, Letras and Numeros with a fixed hint or argument. The partner save handler reads the
' edit fields and either updates the row whose ID is in lbl_IDSocio or inserts a new row through a
' parameterized command, then reloads the partner grid. lbl_IDSocio is the shared state that links
' the two: dgv_Socios_CellClick fills it and the edit fields from the clicked row, and the save
' handler reads it to choose between update and insert. Other handlers look up a bank name by its
' Bacen code while the field validates, and load a tab's grid the first time that tab is clicked
' while its grid is empty.
Imports System.Data.SqlClient

Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

#Region "Sócios"

    ''' <summary>
    ''' Saves the partner shown in the edit fields. A numeric lbl_IDSocio updates that row through a
    ''' locked recordset, and any other value inserts a new row. In both cases Carrega_Grid_Socios
    ''' then reloads the grid. Any exception, including a failed CDbl or CDate conversion of the
    ''' typed text, jumps to the catch and is passed to Trata_Erros, so the grid is not reloaded and
    ''' nothing is written.
    ''' </summary>
    Private Sub btn_Salva_Socio_Click(sender As Object, e As EventArgs) Handles btn_Salva_Socio.Click
        Try

            'TRATAR OS CAMPOS OBRIGATÓRIOS
            If Trim(txt_Nome_Socio.Text) = "" Then txt_Nome_Socio.Text = "NÃO INFORMADO"
            ' These placeholders, together with the name default above, are written back into the
            ' text boxes themselves. The user sees them after saving, and the conversions further
            ' down (CDbl on the cotas, CDate on the date) get "0" or the server date to work on
            ' instead of blank text.
            If Trim(txt_Cargo_Socio.Text) = "" Then txt_Cargo_Socio.Text = "NÃO INFORMADO"
            If Trim(txt_CNPJ_Socio.Text) = "" Then txt_CNPJ_Socio.Text = "000.000.000-00"
            If Trim(txt_Cotas_Socio.Text) = "" Then txt_Cotas_Socio.Text = "0"
            ' The date default is the result of Busca_DataHora_Servidor(1) assigned as text. On
            ' update it must then pass IsDate, and on insert it goes straight through CDate.
            If Trim(txt_DtSociedade_Socio.Text) = "" Then txt_DtSociedade_Socio.Text = Busca_DataHora_Servidor(1)

            ' The status text is set and DoEvents is called so the label repaints before the
            ' database work below holds the UI thread.
            frm_Principal.st_Status.Text = "Aguarde... Gravando Sócios."
            Application.DoEvents()

            ' This test alone picks the branch. dgv_Socios_CellClick sets the label from the grid,
            ' or blanks it for a null ID, and a blank or non-numeric label sends the save down the
            ' insert branch.
            If IsNumeric(lbl_IDSocio.Text) Then

                Dim RsSocio As ADODB.Recordset
                RsSocio = New ADODB.Recordset
                With RsSocio
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes ADO report the real RecordCount after Open. With
                    ' a server-side cursor the count can come back as -1, which would fail the ">
                    ' 0" test and skip the update.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    'Abro o Recordset
                    Dim Sql As String
                    ' The ID goes through CLng and an invariant-culture ToString, so only a plain
                    ' integer reaches the SQL text. For example, a label of "12.5" passes
                    ' IsNumeric, CLng rounds it to 12, and the query reads WHERE (CD_ID = 12).
                    Sql = "SELECT * FROM DBO.TBL_ANALISE_CREDITO_SOCIOS WHERE (CD_ID = " & CLng(lbl_IDSocio.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
                    ' A dynamic cursor with pessimistic locking lets the fields of the fetched row
                    ' be assigned and written back by the Update call further down.
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
                    Sql = String.Empty

                    'Se encontrar algum registro atualizo os valores!
                    If .RecordCount > 0 Then
                        ' Only the updating-user column receives the current user on update.
                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                        .Fields("DS_SOCIO").Value = txt_Nome_Socio.Text
                        .Fields("DS_CARGO").Value = txt_Cargo_Socio.Text
                        .Fields("NR_CPFCNPJ").Value = txt_CNPJ_Socio.Text
                        ' CDbl parses with the current culture. After the default above, blank
                        ' cotas arrive here as "0" and are stored as 0.
                        .Fields("NR_COTAS").Value = CDbl(txt_Cotas_Socio.Text)
                        ' The update branch stores the date only when the text parses as a date
                        ' and otherwise writes NULL. The insert branch instead passes the text
                        ' through CDate unconditionally.
                        If IsDate(txt_DtSociedade_Socio.Text) Then
                            .Fields("DT_SOCIEDADE").Value = txt_DtSociedade_Socio.Text
                        Else
                            .Fields("DT_SOCIEDADE").Value = DBNull.Value
                        End If
                        ' A blank observation becomes NULL on update. The insert branch sends the
                        ' text as typed, with a parameter size of at least 1.
                        If Not Trim(txt_OBS_Socio.Text) = "" Then
                            .Fields("DS_OBS").Value = txt_OBS_Socio.Text
                        Else
                            .Fields("DS_OBS").Value = DBNull.Value
                        End If
                        ' DT_ATUALIZACAO takes the value of Busca_DataHora_Servidor(4).
                        ' CD_ENTIDADE and CD_USUARIO are not touched on update, so the values set
                        ' at insert remain.
                        .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                        .Update()
                    End If
                    ' Close runs whether or not a row matched. With zero rows nothing is written
                    ' and no message is shown, and the flow goes on to reload the grid.
                    .Close()

                End With
                RsSocio = Nothing

            Else
                ' Insert path: the values are bound to "?" placeholders by position, so the order
                ' of the Append calls below must match the column list in CommandText one for one.
                Dim CmdSocio As New ADODB.Command
                With CmdSocio
                    .ActiveConnection = CnBanco
                    ' DT_SOCIEDADE arrives as text, and SQL Server turns it into DATETIME with
                    ' CONVERT style 102. The other eight placeholders are assigned to their
                    ' columns as sent.
                    .CommandText = "INSERT INTO DBO.TBL_ANALISE_CREDITO_SOCIOS " &
                                         "(    " & _
                                         "CD_ENTIDADE, " & _
                                         "CD_USUARIO, " & _
                                         "CD_USUARIOAT, " & _
                                         "DS_SOCIO, " & _
                                         "DS_CARGO, " & _
                                         "DS_OBS, " & _
                                         "DT_SOCIEDADE, " & _
                                         "NR_CPFCNPJ, " & _
                                         "NR_COTAS" & _
                                         ")" & _
                                         "VALUES " & _
                                         "(?, ?, ?, ?, ?, ?, CONVERT(DATETIME, ?, 102), ?, ?)"
                    ' adVarWChar parameters need a positive size, so Math.Max raises a zero length
                    ' to 1. For example, "NÃO INFORMADO" has 13 characters and gets size 13, while
                    ' a blank label still gets size 1.
                    .Parameters.Append(.CreateParameter("CD_ENTIDADE", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(lbl_Cod.Text)), lbl_Cod.Text))
                    ' The current user code is sent as text and stored in both CD_USUARIO and
                    ' CD_USUARIOAT, so a new row starts with the same creator and updater.
                    .Parameters.Append(.CreateParameter("CD_USUARIO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(Codigo_Usuario))), CStr(Codigo_Usuario)))
                    .Parameters.Append(.CreateParameter("CD_USUARIOAT", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(CStr(Codigo_Usuario))), CStr(Codigo_Usuario)))
                    .Parameters.Append(.CreateParameter("DS_SOCIO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_Nome_Socio.Text)), txt_Nome_Socio.Text))
                    .Parameters.Append(.CreateParameter("DS_CARGO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_Cargo_Socio.Text)), txt_Cargo_Socio.Text))
                    ' Observations are not defaulted above, so this is the parameter most likely
                    ' to be blank, and the Math.Max floor keeps its size at 1.
                    .Parameters.Append(.CreateParameter("DS_OBS", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_OBS_Socio.Text)), txt_OBS_Socio.Text))
                    ' CDate reads the text with the current culture and Format rewrites it as
                    ' yyyy-MM-dd. That is always exactly 10 characters, which matches the fixed
                    ' size 10 and the style-102 CONVERT in the SQL.
                    .Parameters.Append(.CreateParameter("DT_SOCIEDADE", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 10, Format(CDate(txt_DtSociedade_Socio.Text), "yyyy-MM-dd")))
                    .Parameters.Append(.CreateParameter("NR_CPFCNPJ", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_CNPJ_Socio.Text)), txt_CNPJ_Socio.Text))
                    ' adDouble is a fixed-size type, so the size argument is left empty.
                    .Parameters.Append(.CreateParameter("NR_COTAS", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , CDbl(txt_Cotas_Socio.Text)))
                    .Execute()
                End With
                CmdSocio = Nothing
            End If
            ' The reload runs after both branches, so the grid reflects the saved values whichever
            ' path was taken.
            Carrega_Grid_Socios()
        Catch ex As Exception
            ' The message sent to Trata_Erros ends with the name of the failing method, obtained
            ' through reflection, along with the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtConsulta_GotFocus(sender As Object, e As EventArgs) Handles txt_DtConsulta.GotFocus
        ComFocus(txt_DtConsulta, "Data de Consulta.", 0)
    End Sub

    Private Sub txt_DtConsulta_LostFocus(sender As Object, e As EventArgs) Handles txt_DtConsulta.LostFocus
        SemFocus(txt_DtConsulta, 1)
    End Sub

    Private Sub txt_DtConsulta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtConsulta.KeyPress
        ' The typed character is passed to Numeros as its integer code, and the code that Numeros
        ' returns is turned back into the character the text box receives.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A blank date is accepted without any check. Otherwise Format_Data decides, and a False
    ''' result cancels validation so the focus stays in this field.
    ''' </summary>
    Private Sub txt_DtConsulta_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtConsulta.Validating
        Try
            If Trim(txt_DtConsulta.Text) = "" Then Exit Sub
            If Not Format_Data(txt_DtConsulta, txt_DtConsulta.Text) Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Nome_Socio_GotFocus(sender As Object, e As EventArgs) Handles txt_Nome_Socio.GotFocus
        ComFocus(txt_Nome_Socio, "Nome do Sócio.", 0)
    End Sub

    Private Sub txt_Nome_Socio_LostFocus(sender As Object, e As EventArgs) Handles txt_Nome_Socio.LostFocus
        SemFocus(txt_Nome_Socio, 1)
    End Sub

    Private Sub txt_Nome_Socio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Nome_Socio.KeyPress
        ' Letras takes and returns the character directly, while Numeros works on character codes
        ' converted back and forth.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Cargo_Socio_GotFocus(sender As Object, e As EventArgs) Handles txt_Cargo_Socio.GotFocus
        ComFocus(txt_Cargo_Socio, "Cargo do Sócio na Empresa.", 0)
    End Sub

    Private Sub txt_Cargo_Socio_LostFocus(sender As Object, e As EventArgs) Handles txt_Cargo_Socio.LostFocus
        SemFocus(txt_Cargo_Socio, 1)
    End Sub

    Private Sub txt_Cargo_Socio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cargo_Socio.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_CNPJ_Socio_GotFocus(sender As Object, e As EventArgs) Handles txt_CNPJ_Socio.GotFocus
        ComFocus(txt_CNPJ_Socio, "CPF/CNPJ do Sócio.", 0)
    End Sub

    Private Sub txt_CNPJ_Socio_LostFocus(sender As Object, e As EventArgs) Handles txt_CNPJ_Socio.LostFocus
        SemFocus(txt_CNPJ_Socio, 1)
    End Sub

    Private Sub txt_Cotas_Socio_GotFocus(sender As Object, e As EventArgs) Handles txt_Cotas_Socio.GotFocus
        ComFocus(txt_Cotas_Socio, "Cotas do Sócio.", 0)
    End Sub

    Private Sub txt_Cotas_Socio_LostFocus(sender As Object, e As EventArgs) Handles txt_Cotas_Socio.LostFocus
        SemFocus(txt_Cotas_Socio, 1)
    End Sub

    Private Sub txt_Cotas_Socio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cotas_Socio.KeyPress
        ' Cotas use the same Numeros filter as the date and phone fields before CDbl reads them at
        ' save time.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

#End Region
#Region "Bens / Propriedades"

    Private Sub txt_Endereco_Bem_GotFocus(sender As Object, e As EventArgs) Handles txt_Endereco_Bem.GotFocus
        ComFocus(txt_Endereco_Bem, "Data de Constituição da Empresa.", 0)
    End Sub

    Private Sub txt_Endereco_Bem_LostFocus(sender As Object, e As EventArgs) Handles txt_Endereco_Bem.LostFocus
        SemFocus(txt_Endereco_Bem, 1)
    End Sub

    Private Sub txt_Endereco_Bem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Endereco_Bem.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

#End Region
#Region "Contas Bancárias"


    Private Sub txt_DtAbertura_Conta_GotFocus(sender As Object, e As EventArgs) Handles txt_DtAbertura_Conta.GotFocus
        ComFocus(txt_DtAbertura_Conta, "Data de Abertura da Conta.", 0)
    End Sub

    Private Sub txt_DtAbertura_Conta_LostFocus(sender As Object, e As EventArgs) Handles txt_DtAbertura_Conta.LostFocus
        SemFocus(txt_DtAbertura_Conta, 1)
    End Sub

    Private Sub txt_DtAbertura_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtAbertura_Conta.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Unlike the inquiry date, a blank value here also calls Provider_Erro with an empty message
    ''' for this field. That is the same call made after a successful Bacen lookup.
    ''' </summary>
    Private Sub txt_DtAbertura_Conta_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtAbertura_Conta.Validating
        Try
            If Not Trim(txt_DtAbertura_Conta.Text) = "" Then
                If Not Format_Data(txt_DtAbertura_Conta, txt_DtAbertura_Conta.Text) Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtAbertura_Conta, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Conta_GotFocus(sender As Object, e As EventArgs) Handles txt_Conta.GotFocus
        ComFocus(txt_Conta, "Número da Conta Bancária.", 0)
    End Sub

    Private Sub txt_Conta_LostFocus(sender As Object, e As EventArgs) Handles txt_Conta.LostFocus
        SemFocus(txt_Conta, 1)
    End Sub

    Private Sub txt_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Conta.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Telefone_Conta_GotFocus(sender As Object, e As EventArgs) Handles txt_Telefone_Conta.GotFocus
        ComFocus(txt_Telefone_Conta, "Telefone da Agência Bancária.", 0)
    End Sub

    Private Sub txt_Telefone_Conta_LostFocus(sender As Object, e As EventArgs) Handles txt_Telefone_Conta.LostFocus
        SemFocus(txt_Telefone_Conta, 1)
    End Sub

    Private Sub txt_Telefone_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Telefone_Conta.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Gerente_Conta_GotFocus(sender As Object, e As EventArgs) Handles txt_Gerente_Conta.GotFocus
        ComFocus(txt_Gerente_Conta, "Data de Constituição da Empresa.", 0)
    End Sub

    Private Sub txt_Gerente_Conta_LostFocus(sender As Object, e As EventArgs) Handles txt_Gerente_Conta.LostFocus
        SemFocus(txt_Gerente_Conta, 1)
    End Sub

    Private Sub txt_Gerente_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Gerente_Conta.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

#End Region
#Region "Referências Comerciais"

    Private Sub txt_Nome_Referencia_GotFocus(sender As Object, e As EventArgs) Handles txt_Nome_Referencia.GotFocus
        ComFocus(txt_Nome_Referencia, "Nome da Referência Comercial.", 0)
    End Sub

    Private Sub txt_Nome_Referencia_LostFocus(sender As Object, e As EventArgs) Handles txt_Nome_Referencia.LostFocus
        SemFocus(txt_Nome_Referencia, 1)
    End Sub

    Private Sub txt_Nome_Referencia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Nome_Referencia.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Empresa_Referencia_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa_Referencia.GotFocus
        ComFocus(txt_Empresa_Referencia, "Nome da Empresa de Referência.", 0)
    End Sub

    Private Sub txt_Empresa_Referencia_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa_Referencia.LostFocus
        SemFocus(txt_Empresa_Referencia, 1)
    End Sub

    Private Sub txt_Empresa_Referencia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa_Referencia.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Telefone_Referencia_GotFocus(sender As Object, e As EventArgs) Handles txt_Telefone_Referencia.GotFocus
        ComFocus(txt_Telefone_Referencia, "Telefone da Referência Comercial.", 0)
    End Sub

    Private Sub txt_Telefone_Referencia_LostFocus(sender As Object, e As EventArgs) Handles txt_Telefone_Referencia.LostFocus
        SemFocus(txt_Telefone_Referencia, 1)
    End Sub

    Private Sub txt_Telefone_Referencia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Telefone_Referencia.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_OBS_Referencia_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS_Referencia.GotFocus
        ComFocus(txt_OBS_Referencia, "Observações sobre a Referência.", 0)
    End Sub

    Private Sub txt_OBS_Referencia_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS_Referencia.LostFocus
        SemFocus(txt_OBS_Referencia, 1)
    End Sub

    Private Sub txt_OBS_Referencia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_OBS_Referencia.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

#End Region
#Region "Consultas"

    Private Sub txt_OBS_Socio_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS_Socio.GotFocus
        ComFocus(txt_OBS_Socio, "Observações sobre os Sócios.", 0)
    End Sub

    Private Sub txt_OBS_Socio_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS_Socio.LostFocus
        SemFocus(txt_OBS_Socio, 1)
    End Sub

    Private Sub txt_OBS_Socio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_OBS_Socio.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_OBSConsulta_GotFocus(sender As Object, e As EventArgs) Handles txt_OBSConsulta.GotFocus
        ComFocus(txt_OBSConsulta, "Observações sobre a Consulta.", 0)
    End Sub

    Private Sub txt_OBSConsulta_LostFocus(sender As Object, e As EventArgs) Handles txt_OBSConsulta.LostFocus
        SemFocus(txt_OBSConsulta, 1)
    End Sub

    Private Sub txt_OBSConsulta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_OBSConsulta.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_OBS_Conta_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS_Conta.GotFocus
        ComFocus(txt_OBS_Conta, "Observações sobre a Conta.", 0)
    End Sub

    Private Sub txt_OBS_Conta_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS_Conta.LostFocus
        SemFocus(txt_OBS_Conta, 1)
    End Sub

    Private Sub txt_OBS_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_OBS_Conta.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_ResultadoConsulta_GotFocus(sender As Object, e As EventArgs) Handles txt_ResultadoConsulta.GotFocus
        ComFocus(txt_ResultadoConsulta, "Resultado da Consulta ao Órgão.", 0)
    End Sub

    Private Sub txt_ResultadoConsulta_LostFocus(sender As Object, e As EventArgs) Handles txt_ResultadoConsulta.LostFocus
        SemFocus(txt_ResultadoConsulta, 1)
    End Sub

    Private Sub txt_ResultadoConsulta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_ResultadoConsulta.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Agencia_Conta_GotFocus(sender As Object, e As EventArgs) Handles txt_Agencia_Conta.GotFocus
        ComFocus(txt_Agencia_Conta, "Código da Agência Bancária.", 0)
    End Sub

    Private Sub txt_Agencia_Conta_LostFocus(sender As Object, e As EventArgs) Handles txt_Agencia_Conta.LostFocus
        SemFocus(txt_Agencia_Conta, 1)
    End Sub

    Private Sub txt_Agencia_Conta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Agencia_Conta.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Bacen_GotFocus(sender As Object, e As EventArgs) Handles txt_Bacen.GotFocus
        ' The last ComFocus argument is 1 for this field, where every other field in this file
        ' passes 0.
        ComFocus(txt_Bacen, "Código do Banco Central.", 1)
    End Sub

    Private Sub txt_Bacen_LostFocus(sender As Object, e As EventArgs) Handles txt_Bacen.LostFocus
        SemFocus(txt_Bacen, 1)
    End Sub

    ''' <summary>
    ''' A key matching Cd_Campo_Pesq opens the same search as the button by calling its click
    ''' handler directly. The KeyEventArgs is accepted as the EventArgs it expects.
    ''' </summary>
    Private Sub txt_Bacen_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Bacen.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Bacen_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Bacen_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Bacen.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Bacen_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Bacen.Validating
        Try
            ' When the text equals txt_DescCampo, the lookup is skipped and the bank label and
            ' error state are left as they are.
            If txt_Bacen.Text = txt_DescCampo Then Exit Sub

            ' Non-numeric text, blank included, takes the Else branch below. It clears the bank
            ' name and the error and does not cancel, so leaving the field empty is allowed.
            If IsNumeric(txt_Bacen.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Bacen."
                Application.DoEvents()


                Dim Rst As ADODB.Recordset
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    'Abro o Recordset
                    Dim Sql As String
                    ' The code is normalized through CLng before it enters the SQL. For example,
                    ' "001" becomes 1 and the query reads CD_BACEN = 1.
                    Sql = "SELECT DS_BANCO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_BACEN WHERE CD_BACEN = " & CLng(txt_Bacen.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)
                    ' Rst is opened through Abrir_RecordSet with this method's name and the form
                    ' name along with the SQL, instead of calling Open directly as the partner
                    ' save does.
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' An unknown code shows the message on the field and cancels validation, so
                    ' the focus cannot leave until a known code or non-numeric text is entered.
                    ' lbl_Bacen keeps whatever it showed before.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        ' Only the first returned row is read for the bank description shown next
                        ' to the code.
                        lbl_Bacen.Text = .Fields("DS_BANCO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "")
                    End If
                    .Close()
                End With
                Rst = Nothing

            Else
                'Caso não algum valor informado!
                lbl_Bacen.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Bacen, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Bacen_Click(sender As Object, e As EventArgs) Handles btn_Bacen.Click
        Try
            ' This form's name is stored in the shared frm_Nome before Centra_Pesquisa is called
            ' with the Bacen search form and an empty string.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFinanceiro_Conta_Corrente_Bacen, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each grid is loaded only when its tab is selected and the grid has no rows, so a grid that
    ''' is already filled is not refreshed by switching tabs. Tabs are matched by caption text, so
    ''' renaming a tab page stops its grid from loading here.
    ''' </summary>
    Private Sub tab_Acessos_Click(sender As Object, e As EventArgs) Handles tab_Acessos.Click
        If dgv_Socios.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Sócios" Then
            Call Carrega_Grid_Socios()
        End If
        If dgv_Bens.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Bens / Propriedades" Then
            Call Carrega_Grid_Bens()
        End If
        If dgv_Contas.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Contas Bancárias" Then
            Call Carrega_Grid_Contas()
        End If
        If dgv_Referencias.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Referências Comerciais" Then
            Call Carrega_Grid_Referencias()
        End If
        If dgv_Consultas.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Consultas" Then
            Call Carrega_Grid_Consultas()
        End If
        If dgv_Historico_Alteracoes.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Histórico Alterações Limite" Then
            Call Carrega_Grid_Historico()
        End If
        If dgv_Garantia.RowCount <= 0 And tab_Acessos.SelectedTab.Text = "Garantias" Then
            Call Carrega_Grid_Garantia()
        End If
    End Sub

    ''' <summary>
    ''' Copies the clicked partner row into the edit fields and turns each null cell into blank
    ''' text. Setting lbl_IDSocio makes the next save update this row, while a null ID leaves it
    ''' blank, which leads to an insert.
    ''' </summary>
    Private Sub dgv_Socios_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_Socios.CellClick
        If dgv_Socios.RowCount > 0 Then
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("CD_ID_SOCIO").Value) Then lbl_IDSocio.Text = dgv_Socios.CurrentRow.Cells("CD_ID_SOCIO").Value Else lbl_IDSocio.Text = ""
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("DS_SOCIO").Value) Then txt_Nome_Socio.Text = dgv_Socios.CurrentRow.Cells("DS_SOCIO").Value Else txt_Nome_Socio.Text = ""
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("DS_CARGO").Value) Then txt_Cargo_Socio.Text = dgv_Socios.CurrentRow.Cells("DS_CARGO").Value Else txt_Cargo_Socio.Text = ""
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("NR_CPFCNPJ").Value) Then txt_CNPJ_Socio.Text = dgv_Socios.CurrentRow.Cells("NR_CPFCNPJ").Value Else txt_CNPJ_Socio.Text = ""
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("NR_COTAS").Value) Then txt_Cotas_Socio.Text = dgv_Socios.CurrentRow.Cells("NR_COTAS").Value Else txt_Cotas_Socio.Text = ""
            ' The date is shown as dd/MM/yyyy. On save it goes back through IsDate or CDate, which
            ' read it with the current culture.
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("DT_SOCIEDADE_SOCIO").Value) Then txt_DtSociedade_Socio.Text = Format(CDate(dgv_Socios.CurrentRow.Cells("DT_SOCIEDADE_SOCIO").Value), "dd/MM/yyyy") Else txt_DtSociedade_Socio.Text = ""
            If Not IsDBNull(dgv_Socios.CurrentRow.Cells("DS_OBS_SOCIO").Value) Then txt_OBS_Socio.Text = dgv_Socios.CurrentRow.Cells("DS_OBS_SOCIO").Value Else txt_OBS_Socio.Text = ""
            ' The focus moves to the name field so editing starts at the first partner field after
            ' a row is picked.
            txt_Nome_Socio.Focus()
        End If
    End Sub

#End Region

End Class
