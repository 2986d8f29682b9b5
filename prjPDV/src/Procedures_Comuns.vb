''' <summary>
''' The screen helpers every form of the PDV calls: field focus and error marks, the wait
''' indicator, and opening search and detail windows. They work on this program's Variaveis and
''' frm_Principal (status bar, ErrorProvider), like the same helpers of jalneMex do on its own.
''' </summary>
Partial Module Procedures

    Private formularioAguarde As frm_Aguarde_Processamento

    ''' <summary>
    ''' Shows Mensagem beside Campo (an empty message clears the mark) and keeps it in
    ''' txt_DescCampo, or the field's text when it is cleared.
    ''' </summary>
    Public Sub Provider_Erro(ByVal Provider As ErrorProvider, ByVal Campo As Control, Optional ByVal Mensagem As String = "")

        Try

            Provider.SetIconAlignment(Campo, ErrorIconAlignment.MiddleLeft)
            Provider.SetError(Campo, Mensagem)

            If Mensagem <> "" Then
                Variaveis.txt_DescCampo = Mensagem
            Else
                Variaveis.txt_DescCampo = Campo.Text
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Highlights the field that takes focus and keeps its text in txt_DescCampo, so that the
    ''' Validating handlers skip a value that did not change. Comando 1 adds the search key to the
    ''' status text.
    ''' </summary>
    Public Sub ComFocus(ByVal Campo As Control, ByVal Info As String, Optional ByVal Comando As Integer = 0)

        Try

            Variaveis.txt_DescCampo = Campo.Text
            Campo.BackColor = System.Drawing.Color.Lavender

            Select Case Comando
                Case 0
                    frm_Principal.st_Status.Text = Info
                Case 1
                    frm_Principal.st_Status.Text = Info & " - " & Funcoes.Busca_Descricao_Tecla(Variaveis.Cd_Campo_Pesq) & " p/ Pesquisar."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the focus colour (Tipo 1 combo, 2 text box) and collapses runs of spaces in the text.
    ''' </summary>
    Public Sub SemFocus(ByVal Campo As Control, Optional ByVal Tipo As Byte = 2)

        Try

            Select Case Tipo
                Case 1, 2
                    Campo.BackColor = System.Drawing.Color.White
            End Select

            Campo.Text = Trim(System.Text.RegularExpressions.Regex.Replace(Campo.Text, " +", " "))

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the focus on the text box with an error mark that comes first in tab order.
    ''' </summary>
    Public Sub Seta_Foco_Erro(ByVal Provider As ErrorProvider, ByVal Formulario As Form)

        Try

            Dim lTabIndex As Long = 9999

            For Each Campo As Control In Formulario.Controls
                If TypeOf Campo Is TextBox AndAlso Provider.GetError(Campo) <> "" AndAlso Campo.TabIndex < lTabIndex Then
                    Campo.Focus()
                    lTabIndex = Campo.TabIndex
                End If
            Next

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the wait window and the busy indicator until Loading_Fim; each call pairs with one
    ''' Loading_Fim.
    ''' </summary>
    Public Sub Loading_Inicia()

        Try

            Try
                Variaveis.Loading.LoadingCircleControl.Active = True
            Catch
            End Try

            Cursor.Current = Cursors.WaitCursor

            If formularioAguarde Is Nothing OrElse formularioAguarde.IsDisposed Then formularioAguarde = New frm_Aguarde_Processamento
            formularioAguarde.Loading.LoadingCircleControl.Active = True
            formularioAguarde.ShowInTaskbar = False
            formularioAguarde.Show()

            Application.DoEvents()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    Public Sub Loading_Fim()

        Try

            Try
                Variaveis.Loading.LoadingCircleControl.Active = False
            Catch
            End Try

            Cursor.Current = Cursors.Default

            If formularioAguarde IsNot Nothing Then
                formularioAguarde.Close()
                formularioAguarde.Dispose()
                formularioAguarde = Nothing
            End If

            Application.DoEvents()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a search window maximized and modal. The user's permission row for Nome_Formulario
    ''' says whether the window is kept (hidden) with its results for the next search
    ''' (X_OCULTA_PESQUISA) and which field and method it searches by (Codigo_Campo, X_Metodo).
    ''' </summary>
    Public Sub Centra_Pesquisa(ByVal Formulario_Abrir As Form, Optional ByVal Nome_Formulario As String = "")

        Try

            Variaveis.Ds_OrderBy = ""

            With Formulario_Abrir
                .ShowInTaskbar = False
                .MinimizeBox = False
                .WindowState = FormWindowState.Maximized
                .AutoScroll = True
                .KeyPreview = True
            End With

            Dim X_Ocultar As Boolean = False

            If Nome_Formulario <> "" Then

                Dim Rst As New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario_Abrir.Name, Rst,
                                    "SELECT P.X_OCULTA_PESQUISA, P.X_METODO, P.CD_CAMPO FROM DBO.TBL_USUARIOS_PERMISSOES P " &
                                    "INNER JOIN DBO.TBL_FORMULARIOS F ON P.CD_FORMULARIO = F.CD_FORMULARIO " &
                                    "WHERE P.CD_CODUSUARIO = " & Variaveis.Codigo_Usuario & " AND F.DS_NOMEFORM = '" & Replace(Nome_Formulario, "'", "''") & "'")
                    If .State = 1 Then
                        If .RecordCount > 0 Then
                            X_Ocultar = Not IsDBNull(.Fields("X_OCULTA_PESQUISA").Value) AndAlso CBool(.Fields("X_OCULTA_PESQUISA").Value)
                            If Not IsDBNull(.Fields("CD_CAMPO").Value) Then Variaveis.Codigo_Campo = .Fields("CD_CAMPO").Value
                            If Not IsDBNull(.Fields("X_METODO").Value) Then Variaveis.X_Metodo = .Fields("X_METODO").Value
                        End If
                        .Close()
                    End If
                End With

            End If

            ' Mono paints no text in a row lower than 18 pixels (the search grids' 16, and their items' and services').
            For Each Grade As DataGridView In {"dgv_Pesquisa", "dgv_Pesquisa_Itens", "dgv_Pesquisa_Servico"}.SelectMany(Function(Nome) Formulario_Abrir.Controls.Find(Nome, True))
                If Grade.RowTemplate.Height < 18 Then Grade.RowTemplate.Height = 18
            Next

            Formulario_Abrir.ShowDialog()
            Variaveis.Ds_OrderBy = ""

            If Not X_Ocultar Then Formulario_Abrir.Dispose()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a dialog window modal at its own size, and disposes it once closed.
    ''' </summary>
    Public Sub Centra_Pesquisa_Sem_Maximizar(ByVal Formulario As Form)

        ' Mono's ShowDialog disables the other windows and enables them again only in the dialog's
        ' FormClosed, which a window that disposes itself never raises. One that disposes itself as
        ' it loads also stays the UI thread's context (Application.MWFThread, which .NET lacks), to
        ' which menus attach and Application.Exit posts its quit.
        Dim Habilitadas As Form() = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Enabled).ToArray()
        Dim Tipo_Thread As Type = GetType(Application).GetNestedType("MWFThread", Reflection.BindingFlags.NonPublic)
        Dim Thread_Atual As Object = Tipo_Thread?.GetProperty("Current", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        Dim Contexto As Reflection.PropertyInfo = Tipo_Thread?.GetProperty("Context", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Dim Contexto_Anterior As Object = Contexto?.GetValue(Thread_Atual)

        Try

            With Formulario
                .ShowInTaskbar = False
                .MinimizeBox = False
                .AutoScroll = True
                .KeyPreview = True
                .StartPosition = FormStartPosition.CenterScreen
            End With

            Formulario.ShowDialog()
            Formulario.Dispose()

        Catch ex As ObjectDisposedException When Formulario.IsDisposed
            ' A window that disposes itself as it loads (frm_Configuracoes_Impressao, when the
            ' user's profile already chose) or in its own button is done; Mono's ShowDialog then throws.
            Contexto?.SetValue(Thread_Atual, Contexto_Anterior)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Finally
            For Each Janela As Form In Habilitadas
                If Not Janela.IsDisposed Then Janela.Enabled = True
            Next
        End Try

    End Sub

    ''' <summary>
    ''' Opens a detail window modal and maximized; Cod_Modulo is the module the window belongs to.
    ''' </summary>
    Public Sub Centra_Detalhamento(ByVal Formulario As Form, Optional ByVal Cod_Modulo As Long = 0)
        Formulario.WindowState = FormWindowState.Maximized
        Centra_Detalhamento_Sem_Maximizar(Formulario, Cod_Modulo)
    End Sub

    Public Sub Centra_Detalhamento_Sem_Maximizar(ByVal Formulario As Form, Optional ByVal Cod_Modulo As Long = 0)

        ' As in Centra_Pesquisa_Sem_Maximizar: a window that disposes itself (frm_Fechamento_Caixa's
        ' exit) never raises the FormClosed in which Mono enables the other windows again.
        Dim Habilitadas As Form() = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Enabled).ToArray()

        Try

            With Formulario
                .ShowInTaskbar = False
                .MinimizeBox = False
                .AutoScroll = True
                .KeyPreview = True
            End With

            Formulario.ShowDialog()
            Formulario.Dispose()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Finally
            For Each Janela As Form In Habilitadas
                If Not Janela.IsDisposed Then Janela.Enabled = True
            Next
        End Try

    End Sub

    ''' <summary>
    ''' Opens a registration window if the user may use it (TBL permission row with X_ACESSO).
    ''' </summary>
    Public Sub CentraMDIFilho(ByVal Form_Pai As Form, ByVal Form_Filho As Form, Optional ByVal Cod_Modulo As Long = 0)
        If Verifica_Acesso_Formulario(Form_Filho) Then
            Form_Filho.ShowInTaskbar = False
            Form_Filho.KeyPreview = True
            Form_Filho.StartPosition = FormStartPosition.CenterScreen
            Form_Filho.Show(Form_Pai)
        End If
    End Sub

    Public Sub CentraMDIFilho_Modal(ByVal Form_Filho As Form, Optional ByVal Cod_Modulo As Long = 0)
        If Verifica_Acesso_Formulario(Form_Filho) Then
            Centra_Detalhamento_Sem_Maximizar(Form_Filho, Cod_Modulo)
        End If
    End Sub

    Private Function Verifica_Acesso_Formulario(ByVal Formulario As Form) As Boolean

        Try

            Dim TbPermissoes As ADODB.Recordset = Nothing
            Get_Permissao_Usuario(TbPermissoes, Formulario)

            If TbPermissoes.RecordCount = 0 Then
                MsgBox("PROGRAMA NÃO CADASTRADO." & vbCrLf & vbCrLf & "Nome da Tela: " & Formulario.Text & vbCrLf & "Nome do Programa: " & Formulario.Name, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                TbPermissoes.Close()
                Return False
            ElseIf TbPermissoes.Fields("X_ACESSO").Value = False Then
                MsgBox("USUÁRIO SEM PERMISSÃO DE ACESSO A ESSE PROGRAMA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                TbPermissoes.Close()
                Return False
            End If

            TbPermissoes.Close()
            frm_Principal.st_Status.Text = "Pronto."
            Return True

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the rows of Tabela whose Campo holds Valor (passed as a parameter).
    ''' </summary>
    Public Sub Deleta_RegTabela(ByVal Tabela As String, ByVal Campo As String, ByVal Valor As Object)

        Try

            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "DELETE FROM " & Tabela & " WHERE " & Campo & " = ?"
            Cmd.Parameters.Append(Cmd.CreateParameter("Valor", If(IsNumeric(Valor), ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adVarChar), ADODB.ParameterDirectionEnum.adParamInput, 255, Valor))
            Cmd.Execute()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the rows of Tabela that Filtro (the caller's WHERE clause) selects.
    ''' </summary>
    Public Sub Deleta_Dados(ByVal Tabela As String, ByVal Filtro As String)

        Try
            CnBanco.Execute("DELETE FROM " & Tabela & " WHERE " & Filtro)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears and formats the form's fields in tab order (nMivorio's Configuracao) and removes
    ''' every error mark.
    ''' </summary>
    Public Sub Type_Cast(ByVal F As Form)
        Try
            Cursor.Current = Cursors.WaitCursor
            frm_Principal.st_Status.Text = "Aguarde... Limpando Campos."
            Application.DoEvents()

            Dim Controles = From Ctrl In nMivorio.Configuracoes.Configuracao.Obter_Controles(Of Control)(F) Order By Ctrl.TabIndex Select Ctrl
            nMivorio.Configuracoes.Configuracao.Formatar_Controles(Controles.ToList)
            frm_Principal.ErrorProvider.Clear()

            frm_Principal.st_Status.Text = "Pronto."
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, F.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Form set-up every screen runs on load: keys reach the form first, Print Screen leaves no
    ''' image of it on the clipboard, and its fields start cleared.
    ''' </summary>
    Public Sub Carrega_Configuracoes_Formulario(ByVal Formulario As Form)
        Try
            Formulario.KeyPreview = True
            AddHandler Formulario.KeyUp, AddressOf Formulario_KeyUp
            Type_Cast(Formulario)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    Private Sub Formulario_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Snapshot Then Clipboard.SetText(My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' Snapshot of the form's fields for the change log (Grava_Vetor_Dados_Tela): 501 entries of
    ''' "value" &amp; "Separa_Nome_Campo" &amp; "field name", the record's key field (txt_Codigo,
    ''' lbl_Cod or lbl_ID) first, then the input fields in tab order.
    ''' </summary>
    Public Function Carrega_Vetor_Dados_Tela(ByVal Formulario As Form) As String()

        Dim Vetor(500) As String

        Try

            Dim Campos = (From Campo In nMivorio.Configuracoes.Configuracao.Obter_Controles(Of Control)(Formulario)
                          Where TypeOf Campo Is TextBoxBase OrElse TypeOf Campo Is ComboBox OrElse TypeOf Campo Is CheckBox OrElse
                                TypeOf Campo Is RadioButton OrElse TypeOf Campo Is DateTimePicker OrElse
                                Campo.Name = "lbl_Cod" OrElse Campo.Name = "lbl_ID"
                          Order By If(Campo.Name = "txt_Codigo" OrElse Campo.Name = "lbl_Cod" OrElse Campo.Name = "lbl_ID", 0, 1), Campo.TabIndex
                          Select Campo).ToList

            For I As Integer = 0 To Math.Min(Campos.Count, Vetor.Length) - 1
                Dim Valor As String
                If TypeOf Campos(I) Is CheckBox Then
                    Valor = CType(Campos(I), CheckBox).Checked.ToString
                ElseIf TypeOf Campos(I) Is RadioButton Then
                    Valor = CType(Campos(I), RadioButton).Checked.ToString
                Else
                    Valor = Campos(I).Text
                End If
                Vetor(I) = Valor & "Separa_Nome_Campo" & Campos(I).Name
            Next

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try

        Return Vetor

    End Function

End Module
