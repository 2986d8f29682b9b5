' Shared helpers for the program's forms: status-bar feedback, an export log written both to a
' file and to a TreeView, per-user grid column visibility, chained search filters, resetting a
' form's controls, and central error handling with history and e-mail reporting. Errors caught
' elsewhere are passed to Trata_Erros, which picks a message by matching the error text, shows it,
' and then records it through Gravar_Historico_Erros. Module fields hold state shared by every
' form that calls in, such as the last search filter and the last form whose grids were
' configured. Most routines set st_Status and call Application.DoEvents so the label repaints
' before blocking work starts.
Partial Public Module Procedures

#Region "Declaração de Variáves"

    Private Nome_Formulario_MDI As String = ""
    Private Ds_Nome_Campo As String = ""
    Private Ds_Label_Campo As String = ""
    Private Ds_Data_Type_Coluna_Grid As String = ""

    ''' <summary>
    ''' These buttons are declared WithEvents so Handles clauses in the module can react to them.
    ''' btn_Adiciona_Filtro's Checked state decides whether Filtro_Binding_Source_Pesquisa chains
    ''' filters, and while it is Nothing filters never chain.
    ''' </summary>
    Private WithEvents btn_Colunas_Grid As ToolStripButton
    Private WithEvents btn_Colunas_Grid_Normal As ToolStripButton
    Private WithEvents btn_Configura_Campos As ToolStripButton
    Private WithEvents btn_Adiciona_Filtro As ToolStripButton
    Private WithEvents btn_Configura_Coluna_Grid_Grupo As ToolStripButton
    Private WithEvents btn_Configura_Combo_Filtro As ToolStripButton
    Private WithEvents btn_Ocultar_Pesquisa As ToolStripButton
    Private WithEvents btn_Configura_Atalhos As ToolStripButton
    Private WithEvents btn_Sair As ToolStripButton
    Private WithEvents btn_Visualizar_Permissoes As ToolStripButton
    Private WithEvents btn_Registro_Bloqueado_Edicao As ToolStripButton

    Private dgv_Pesquisa As DataGridView
    Private pnl_Filtros_Pesquisa As Panel
    Private txt_Texto_Pesquisa As TextBox
    Private Formulario_Pesquisa_Normal As Form
    Private Formulario_Chamou As Form
    Private Formulario_Abriu As Form
    Private Formulario_Permissoes As Form
    ''' <summary>
    ''' Set by Configura_Colunas_Grid_Normal to the form it last configured. Because it is a module
    ''' field, it is one value for the whole application rather than one per form.
    ''' </summary>
    Private Formulario_Pesquisa As Form

    Dim formularioAguarde As frm_Aguarde_Processamento
#End Region

#Region "Declaração de API's"

    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal process As IntPtr,
                                                                          ByVal minimumWorkingSetSize As Integer,
                                                                          ByVal maximumWorkingSetSize As Integer) As Integer

#End Region

    ''' <summary>
    ''' Asks the system to trim this process's working set after a long export or import. Where
    ''' the call is not available, nothing happens.
    ''' </summary>
    Public Sub Libera_Memoria()
        Try
            st_Status.Text = "Aguarde... Liberando Dados da Memória"
            ' DoEvents lets the status label repaint before the blocking system call runs.
            Application.DoEvents()

            ' Passing -1 for both sizes asks Windows to trim the working set instead of setting
            ' limits. Pages are read back in on demand, so the call does not discard any data.
            SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)

            st_Status.Text = "Pronto."
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes one entry of an export's log, in Log_Exportacao beside the program. X_Inicio
    ''' starts the file anew with the time of the run; otherwise the message, the method and the
    ''' times are appended, and an error (X_Erro) is also shown in the TreeView.
    ''' </summary>
    Public Sub Gravar_Log_Exportacao(ByVal X_Erro As Boolean, ByVal Ds_Arquivo As String, ByVal TreeView As TreeView, ByVal Ds_Mensagem As String,
                                     ByVal Ds_Metodo As String, ByVal Ds_Tempo As String, ByVal X_Inicio As Boolean)
        Try
            Dim Pasta As String = My.Application.Info.DirectoryPath & "\Log_Exportacao\"
            ' CreateDirectory does nothing if the folder already exists, so calling it on every
            ' entry is harmless.
            System.IO.Directory.CreateDirectory(Pasta)

            If X_Inicio Then
                ' WriteAllText replaces any earlier log with the same name, so each run's log
                ' starts with only its start time. When X_Inicio is set, the message arguments do
                ' not go to the file.
                System.IO.File.WriteAllText(Pasta & Ds_Arquivo, "Início: " & Now.ToString & vbCrLf)
            Else
                System.IO.File.AppendAllText(Pasta & Ds_Arquivo, If(X_Erro, "Erro: ", "") & Ds_Mensagem & vbCrLf &
                                             "Natureza do Evento: " & Ds_Metodo & vbCrLf & Ds_Tempo & vbCrLf)
            End If

            If X_Erro AndAlso TreeView IsNot Nothing Then
                ' The TreeView entry is shown even when X_Inicio is set, as long as X_Erro is
                ' true. It also tells the user where the log file is.
                Gravar_Mensagem_TreeView(TreeView, "Erro: " & Ds_Mensagem, False, "Natureza do Evento: " & Ds_Metodo, Ds_Tempo,
                                         "Local do Arquivo de Log: " & Pasta & Ds_Arquivo, True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies this user's stored column visibility (TBL_CONFIGURACOES_GRID, which
    ''' frm_Usuarios_Configuracao_Grid edits) to each grid placed on the form. A grid with no stored
    ''' rows first gets its visible columns recorded, all visible.
    ''' </summary>
    Private Sub Configura_Colunas_Grid_Normal(ByVal Formulario As System.Windows.Forms.Form)
        Try
            ' The form is remembered before any grid is touched, so it is set even if the query
            ' below fails.
            Formulario_Pesquisa = Formulario
            ' OfType only walks the form's direct Controls, so grids placed inside panels or tabs
            ' are not configured.
            For Each Grid As DataGridView In Formulario.Controls.OfType(Of DataGridView)()
                Dim Consulta As New ADODB.Command
                Consulta.ActiveConnection = CnBanco
                Consulta.CommandText = "SELECT CD_INDICE_COLUNA, X_VISIVEL FROM DBO.TBL_CONFIGURACOES_GRID WHERE (DS_FORM_PESQUISA = ?) AND (DS_NOME_GRID = ?) AND (CD_CODUSUARIO = ?)"
                Consulta.Parameters.Append(Consulta.CreateParameter("DS_FORM_PESQUISA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Formulario.Name))
                Consulta.Parameters.Append(Consulta.CreateParameter("DS_NOME_GRID", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Grid.Name))
                ' ADODB binds '?' markers by position, so the three parameters must be appended in
                ' the same order as the markers in the WHERE clause.
                Consulta.Parameters.Append(Consulta.CreateParameter("CD_CODUSUARIO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(Codigo_Usuario)))

                Dim Rs As New ADODB.Recordset
                ' A client-side static cursor is needed for RecordCount to return the real count.
                ' Other cursor types can report -1, which would skip both branches' intended
                ' paths.
                Rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Rs.Open(Consulta, CursorType:=ADODB.CursorTypeEnum.adOpenStatic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                ' On a first visit nothing is hidden: only the columns already visible get rows,
                ' all stored with X_VISIVEL = 1. Columns hidden at design time get no row and so
                ' keep their designed visibility on later visits.
                If Rs.RecordCount = 0 Then
                    For Each Coluna As DataGridViewColumn In Grid.Columns
                        If Coluna.Visible Then
                            Dim Inclusao As New ADODB.Command
                            Inclusao.ActiveConnection = CnBanco
                            Inclusao.CommandText = "INSERT INTO DBO.TBL_CONFIGURACOES_GRID (CD_CODUSUARIO, CD_INDICE_COLUNA, DS_FORM_PESQUISA, DS_COLUNA, DS_COLUNA_DATA_PROPERTY, X_VISIVEL, NR_COLUNAS, DS_COLUNA_HEADER, DS_NOME_GRID) VALUES (?, ?, ?, ?, ?, 1, ?, ?, ?)"
                            For Each Valor As Object In New Object() {CInt(Codigo_Usuario), Coluna.Index, Formulario.Name, Coluna.Name, Coluna.DataPropertyName, Grid.ColumnCount, Coluna.HeaderText, Grid.Name}
                                ' Each value's ADODB type is inferred from its .NET type.
                                ' Coluna.Index and Grid.ColumnCount go as adInteger, and the rest
                                ' go as adVarChar with size 255. The array order must match the
                                ' VALUES list, with X_VISIVEL fixed at 1 in the SQL.
                                Inclusao.Parameters.Append(Inclusao.CreateParameter("", If(TypeOf Valor Is Integer, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adVarChar), ADODB.ParameterDirectionEnum.adParamInput, 255, Valor))
                            Next
                            Inclusao.Execute()
                        End If
                    Next
                Else
                    Do While Not Rs.EOF
                        Dim Indice As Integer = CInt(Rs.Fields("CD_INDICE_COLUNA").Value)
                        ' The index guard skips stored rows that point past the grid's current
                        ' columns. For example, with 5 columns a stored index of 7 is ignored
                        ' instead of throwing.
                        If Indice < Grid.Columns.Count Then Grid.Columns(Indice).Visible = CBool(Rs.Fields("X_VISIVEL").Value)
                        Rs.MoveNext()
                    Loop
                End If
                ' If anything above throws, the loop stops and later grids on the form keep their
                ' designed visibility. Trata_Erros then receives the message with this method's
                ' name.
                Rs.Close()
            Next
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Module-wide, so one previous filter is shared by every search screen that calls
    ''' Filtro_Binding_Source_Pesquisa.
    ''' </summary>
    Private Ds_Filtro_Anterior As String = ""

    ''' <summary>
    ''' The filter a search screen runs: while "Filtro Múltiplo" (btn_Adiciona_Filtro) is checked,
    ''' the new filter is added to the previous one, so each search narrows the last; otherwise
    ''' it stands alone.
    ''' </summary>
    Public Function Filtro_Binding_Source_Pesquisa(ByVal Filtro As String) As String
        ' An empty previous filter skips the wrapping, so the first search never starts with "()
        ' AND".
        If btn_Adiciona_Filtro IsNot Nothing AndAlso btn_Adiciona_Filtro.Checked AndAlso Ds_Filtro_Anterior <> "" Then
            ' For example, a previous filter "A = 1" and a new filter "B = 2" give "(A = 1) AND (B
            ' = 2)". A third filter "C = 3" then gives "((A = 1) AND (B = 2)) AND (C = 3)".
            Filtro = "(" & Ds_Filtro_Anterior & ") AND (" & Filtro & ")"
        End If
        ' The result is stored even when chaining is off. Checking the button later therefore
        ' continues from the last search that actually ran.
        Ds_Filtro_Anterior = Filtro
        Return Filtro
    End Function

    ''' <summary>
    ''' Adds a message to an export's TreeView, with up to three detail lines under it; empty
    ''' lines are left out. X_Limpar clears the tree first.
    ''' </summary>
    Public Sub Gravar_Mensagem_TreeView(ByVal TreeView As TreeView, ByVal Ds_Mensagem As String, ByVal X_Limpar As Boolean,
                                        ByVal Ds_Linha1 As String, ByVal Ds_Linha2 As String, ByVal Ds_Linha3 As String, ByVal X_Expandir As Boolean)
        ' TreeView is used without a null check. Gravar_Log_Exportacao checks it before calling,
        ' but other callers must pass a real control.
        If X_Limpar Then TreeView.Nodes.Clear()

        Dim No As TreeNode = TreeView.Nodes.Add(Ds_Mensagem)
        ' Lines that are Nothing or "" are skipped, so callers can pass "" for unused detail
        ' slots.
        For Each Linha As String In {Ds_Linha1, Ds_Linha2, Ds_Linha3}
            If Not String.IsNullOrEmpty(Linha) Then No.Nodes.Add(Linha)
        Next
        If X_Expandir Then No.Expand()
        ' Repaints the tree during a long export, so each entry appears as soon as it is written.
        Application.DoEvents()
    End Sub


    Public Sub Type_Cast(ByVal F As System.Windows.Forms.Form)
        Try
            ' The wait cursor is reset only on success. On failure, Trata_Erros resets it to the
            ' default.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            st_Status.Text = "Aguarde... Limpando Campos."
            Application.DoEvents()

            Dim ListaControles = nMivorio.Configuracoes.Configuracao.Obter_Controles(Of Windows.Forms.Control)(F)
            ' Sorting by TabIndex hands the controls to Formatar_Controles in the form's tab
            ' order.
            Dim controles = (From ctrl In ListaControles Order By ctrl.TabIndex Select ctrl)
            nMivorio.Configuracoes.Configuracao.Formatar_Controles(controles.ToList)
            ' Clears any validation marks the shared ErrorProvider was showing.
            ErrorProvider.Clear()

            st_Status.Text = "Pronto."
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub Gravar_Historico_Erros(ByVal Erro As String, ByVal Ds_Formulario As String)
        Try

            ' Uses frm_Principal's status label by name, so it works even when called from another
            ' form's error path.
            frm_Principal.st_Status.Text = "Aguarde... Salvando Histórico de Inconsistências"
            Application.DoEvents()

            ' The row records the user code, form, error text, an empty extra-details field, the
            ' machine name and a fixed application tag. Single quotes are doubled in the form
            ' name, but removed from the error text.
            CnBanco.Execute("INSERT INTO DBO.TBL_HISTORICO_ERROS (" &
                         "    CD_USUARIO," &
                         "              DS_FORM," &
                         "                 DS_ERRO," &
                         "                      DS_ERRO_ADICIONAL," &
                         "      DS_TERMINAL," &
                         "            DS_APLICACAO)" &
                         " VALUES " &
                         "                                    (" & CStr(Codigo_Usuario) & "," &
                         " '" & Replace(Ds_Formulario, "'", "''") & "'," &
                         " '" & Replace(Erro, "'", "") & "'," &
                         " ''," &
                         "                 '" & My.Computer.Name & "'," &
                         " 'Arquivos')")

        Catch ex As Exception
        End Try
    End Sub

    Public Sub Trata_Erros(ByVal Erro As String, Optional ByVal Ds_Formulario As String = "")

        Try

            ' The cursor is reset first so the error dialogs below are not shown under a wait
            ' cursor left by the failing routine.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' Appends to whatever step the status bar was showing, so the user sees which step
            ' failed.
            frm_Principal.st_Status.Text = frm_Principal.st_Status.Text & " [ FALHOU ]"
            Application.DoEvents()

            ' Branches are tested in order and the first match wins. This one fires when
            ' characters 5 to 10 are "DELETE", meaning four characters precede it.
            If (Mid(Erro, 5, 6)) = "DELETE" Then

                Dim Tomador() As String = Split(Erro, "dbo.", , vbBinaryCompare)
                Dim Tomador2() As String = Split(Erro, ", column", , vbBinaryCompare)
                ' The related table's name is cut out of the error text. For example, with Erro =
                ' X"dbo.T", column: Tomador(0) is X" (length 2) and Tomador2(0) is X"dbo.T"
                ' (length 8). Mid(Erro, 2, 7) gives "dbo.T", and removing "dbo." leaves "T".
                Dim Tomador3 As String = Replace(Mid(Erro, Len(Tomador(0)), 1 + Len(Tomador2(0)) - Len(Tomador(0))), "dbo.", "")

                ' frm_Nome is set before each frm_Erros dialog, so the dialog can know which form
                ' raised the error.
                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = "Existem Informações Relacionadas com os Dados Atuais. " & vbNewLine & "Tabela Relacionada: " & Tomador3 & vbNewLine & vbNewLine & "IMPOSSÍVEL EXCLUIR." & vbNewLine & "BARRA STATUS: " & st_Status.Text
                frm_Erros.ShowDialog()

            ElseIf (Mid(Erro, 1, 6)) = "DELETE" Then

                Dim Tomador() As String = Split(Erro, "dbo.", , vbBinaryCompare)
                Dim Tomador2() As String = Split(Erro, ", column", , vbBinaryCompare)
                Dim Tomador3 As String = Replace(Mid(Erro, Len(Tomador(0)), 1 + Len(Tomador2(0)) - Len(Tomador(0))), "dbo.", "")

                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = "Existem Informações Relacionadas com os Dados Atuais. " & vbNewLine & "Tabela Relacionada: " & Tomador3 & vbNewLine & vbNewLine & "IMPOSSÍVEL EXCLUIR." & vbNewLine & "BARRA STATUS: " & st_Status.Text
                frm_Erros.ShowDialog()

            ElseIf (Mid(Erro, 1, 12)) = "SQLSERVER - " Then

                frm_Nome = Ds_Formulario
                ' Drops the 12-character "SQLSERVER - " prefix. For example, "SQLSERVER - Saldo
                ' insuficiente" shows "Saldo insuficiente". Mid stops at the end even though the
                ' requested length is longer.
                frm_Erros.txt_Erro.Text = Mid(Erro, 13, Len(Erro)) & vbNewLine & "BARRA STATUS: " & st_Status.Text
                frm_Erros.ShowDialog()

            ElseIf (Erro.IndexOf("CrystalDecisions.CrystalReports") >= 0) Then

                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = "RUN TIME CRYSTAL REPORTS NÃO ENCONTRADO!" _
                   & vbNewLine & Erro _
                   & vbNewLine & "BARRA STATUS: " & st_Status.Text
                frm_Erros.ShowDialog()

            ElseIf Erro.IndexOf("Erro geral de rede. Verifique a documentação da rede") >= 0 Then

                Try
                    MsgBox("Ocorreu um Erro na Conexão com o Servidor!" & vbNewLine & vbNewLine & "Clique em OK!" & vbNewLine & "Será Realizada uma Tentativa para Restaurar a Conexão.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Cursor.Current = Cursors.WaitCursor
                    st_Status.Text = "Aguarde... Tentando Refazer a Conexão."
                    Application.DoEvents()
                    ' The connection is closed before reopening, because Open on an already open
                    ' connection throws. If reopening fails, the inner Catch shows the original
                    ' error instead.
                    If CnBanco.State = ADODB.ObjectStateEnum.adStateOpen Then CnBanco.Close()
                    CnBanco.Open()
                    Cursor.Current = Cursors.Default
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    frm_Nome = Ds_Formulario
                    frm_Erros.txt_Erro.Text = Erro & vbNewLine & "BARRA STATUS: " & st_Status.Text
                    frm_Erros.ShowDialog()
                End Try

            ElseIf Erro.IndexOf("Falha de conexão") >= 0 Then

                Try
                    MsgBox("Ocorreu um Erro na Conexão com o Servidor!" & vbNewLine & vbNewLine & "Clique em OK!" & vbNewLine & "Será Realizada uma Tentativa para Restaurar a Conexão.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Cursor.Current = Cursors.WaitCursor
                    st_Status.Text = "Aguarde... Tentando Refazer a Conexão."
                    Application.DoEvents()
                    If CnBanco.State = ADODB.ObjectStateEnum.adStateOpen Then CnBanco.Close()
                    CnBanco.Open()
                    Cursor.Current = Cursors.Default
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    frm_Nome = Ds_Formulario
                    frm_Erros.txt_Erro.Text = Erro & vbNewLine & "BARRA STATUS: " & st_Status.Text
                    frm_Erros.ShowDialog()
                End Try

            ElseIf Erro.IndexOf("SelectedIndex") >= 0 Then

                ' Commando Propositalmente Não Preenchido.
                ' Situação Ocorre em Load de Formularios no PageLoad de Forms WebUserControl + WebTabControl

            ElseIf Erro.IndexOf("DISP_E_BADINDEX") >= 0 Then

                MsgBox("Fórmula Interna do Relatório não Encontrada!" & vbNewLine &
                            "O Relatório não poderá ser Exibido." & vbNewLine &
                            "Motivo: " & Erro & vbNewLine &
                            "Solução: Atualize os Relatórios Gráficos do Sistema." & vbNewLine & vbNewLine &
                            "Se o Erro Persistir Contate o Administrador do Sistema.",
                            MsgBoxStyle.Critical, My.Application.Info.Title)
                Cursor.Current = Cursors.Default

            ElseIf Mid(Erro, 1, 48) = "A linha não pode ser localizada para atualização" Then

                MsgBox("Os Dados do Lançamento Atual Foram Alterados!" & vbNewLine &
                            "Não é Possível Atualizar o Lançamento com os Dados Atuais." & vbNewLine &
                            "Motivo: " & Erro & vbNewLine &
                            "Solução: Localize e Abra o Lançamento Atual Novamente." & vbNewLine & vbNewLine &
                            "Se o Erro Persistir Contate o Administrador do Sistema.",
                            MsgBoxStyle.Critical, My.Application.Info.Title)
                Cursor.Current = Cursors.Default

            ElseIf Mid(Erro, 1, 26) = "ConnectionOpen (Connect())" Then

                MsgBox("O Servidor do Banco de Dados não foi Localizado!" & vbNewLine &
                            "Motivo: " & Erro & vbNewLine &
                            "Solução: Verifique as Configurações da Conexão com o Servidor." & vbNewLine & vbNewLine &
                            "Se o Erro Persistir Contate o Administrador do Sistema.",
                            MsgBoxStyle.Critical, My.Application.Info.Title)
                Cursor.Current = Cursors.Default

            ElseIf Mid(Erro, 1, 21) = "Login failed for user" Or
                   Mid(Erro, 1, 25) = "Falha de logon do usuário" Then

                MsgBox("Falha no Login do Usuário do Banco de Dados!" & vbNewLine &
                            "Motivo: " & Erro & vbNewLine &
                            "Solução: Verifique a Senha do Usuário do Banco de Dados." & vbNewLine & vbNewLine &
                            "Se o Erro Persistir Contate o Administrador do Sistema.",
                            MsgBoxStyle.Critical, My.Application.Info.Title)
                Cursor.Current = Cursors.Default

            Else
                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = Erro & vbNewLine & "BARRA STATUS: " & st_Status.Text
                frm_Erros.ShowDialog()
            End If

            ' Every branch reaches this call, including the silent SelectedIndex case, so each
            ' handled error gets a history row after any dialog closes.
            Call Gravar_Historico_Erros(Erro, Ds_Formulario)

            Ds_Formulario = String.Empty

        Catch ex As Exception

            ' If handling itself fails, the history gets Err.Description instead of the original
            ' text, and both messages are shown in a plain message box.
            Call Gravar_Historico_Erros(Err.Description, Ds_Formulario)

            MsgBox(String.Format("ERRO DESCONHECIDO: {0} | {1}", Err.Description, ex.Message))

        End Try

    End Sub

    Public Sub Enviar_Relatorio_Erro(ByVal Ds_Erro As String, ByVal Ds_Formulario As String)
        Try
            Dim emailFrom As String = "alertas@empresa.example"
            Dim HostEmail As String = "mail.empresa.example"
            Dim Senha As String = "SENHA_SMTP"
            Dim porta As Integer = 25
            Dim emailTo As String = "erros@empresa.example"

            Cursor.Current = Cursors.WaitCursor

            ' The client is built from the host and port set above. Credentials are attached
            ' later, just before sending.
            Dim SMTP As New System.Net.Mail.SmtpClient(HostEmail, porta)
            SMTP.EnableSsl = True ' Gmail utiliza conexão ssl, coloque false se seu servidor não utilizar.
            st_Status.Text = "Aguarde... Enviando Email."
            Application.DoEvents()
            Dim sendFrom As New System.Net.Mail.MailAddress(emailFrom, frm_Principal.st_Empresa.Text)
            Dim sendTo As New System.Net.Mail.MailAddress(emailTo, emailTo)
            Dim mensagem As New System.Net.Mail.MailMessage(sendFrom, sendTo)

            mensagem.Body = "DESCRIÇÃO DO ERRO"
            mensagem.Body += vbNewLine & "Versão : " & frm_Principal.st_Versao.Text
            ' The database version and the user's e-mail come from Busca_Campo_Tabela lookups. If
            ' either lookup throws, the outer Catch shows the error and no e-mail is sent.
            mensagem.Body += vbNewLine & "Versão Database: " & Busca_Campo_Tabela("", "DS_VERSAO", "TBL_CONFIGURACOES_SERVER_APP", "", "")
            mensagem.Body += vbNewLine & "Usuário: " & frm_Principal.st_Usuario.Text
            mensagem.Body += vbNewLine & "Email Usuário: " & Busca_Campo_Tabela("", "DS_EMAIL", "TBL_USUARIOS", "CD_CODUSUARIO = " & CStr(Codigo_Usuario), "")
            mensagem.Body += vbNewLine & "Form   : " & Ds_Formulario
            ' The date comes from the database server through Busca_DataHora_Servidor, not from
            ' the local clock.
            mensagem.Body += vbNewLine & "Data   : " & Busca_DataHora_Servidor(4) & vbNewLine & vbNewLine & vbNewLine & Ds_Erro
            mensagem.Body += vbNewLine & vbNewLine & vbNewLine & vbNewLine & vbNewLine & "Software - Mivorio Empresarial." & vbLf & "Fone (11)5555-0100"

            mensagem.Subject = "Relatorio de Erro"

            ' A screenshot saved beside the program is attached only if the file exists, so the
            ' report is still sent without it.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg") = True Then
                mensagem.Attachments.Add(New System.Net.Mail.Attachment(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg"))
            End If

            Dim cred As System.Net.NetworkCredential = New System.Net.NetworkCredential(emailFrom, Senha, "") 'copiado do parâmetro SMTP.Credentials
            SMTP.Credentials = cred

            ' The inner Try keeps a send failure from skipping the cleanup below. The user sees
            ' the failure message and the objects are still disposed.
            Try
                SMTP.Send(mensagem)

                MsgBox("Email Enviado com Sucesso!", vbInformation, My.Application.Info.Title)

            Catch ex As Exception
                Cursor.Current = Cursors.Default
                MsgBox(ex.Message, vbCritical, My.Application.Info.Title)
            End Try

            Cursor.Current = Cursors.Default
            ' Disposing the message also releases its attachment, which frees the screenshot file.
            mensagem.Dispose()
            mensagem = Nothing

            SMTP.Dispose()
            SMTP = Nothing

            Ds_Formulario = String.Empty

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message, vbCritical, My.Application.Info.Title)
        End Try
    End Sub

End Module
