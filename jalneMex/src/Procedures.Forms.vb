' Controls whether a child form may open, based on permission rows in the database, and registers
' forms the database does not know yet. CentraMDIFilho calls Get_Permissao_Usuario to load the
' form's permission row. When no row exists and a module code is given, it calls Verifica_Modulo
' and then reads the permissions again. Every lookup picks its view from two shared settings: a
' numeric Cod_Grupo_Usuario means group permissions (otherwise per-user), and
' X_Permissoes_Usuario_por_Filial adds company and branch keys. Only after access passes is the
' form attached to the MDI parent, given the field-configuration toolbar button and shown. The two
' grid handlers keep the filter state for dgv_Pesquisa.
Imports System.Reflection
Imports ADODB

Partial Module Procedures
#Region " Forms "

    ''' <summary>
    ''' Loads the permission rows that match the form's Name and the current group or user, and
    ''' marks the caption read-only when the first row grants none of insert, delete or change.
    ''' TbPermissoes is reassigned to a new recordset, so callers must read RecordCount and fields
    ''' from their variable after the call.
    ''' </summary>
    Sub Get_Permissao_Usuario(ByRef TbPermissoes As ADODB.Recordset, ByVal Formulario As Form)
        Try
            TbPermissoes = New ADODB.Recordset
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status label repaint before the query blocks the UI thread.
            Application.DoEvents()

            Dim Expressao As String = ""
            Dim validarSql As String = ""
            With TbPermissoes
                .ActiveConnection = CnBanco
                ' 3 is adUseClient. A client-side cursor fetches the whole result, so RecordCount
                ' below gives the real row count instead of -1.
                .CursorLocation = 3
                ' A numeric group code selects the group views. Otherwise the per-user views are
                ' used, keyed by Codigo_Usuario.
                If IsNumeric(Cod_Grupo_Usuario) Then
                    ' Single quotes in the form name are doubled so it stays one SQL literal:
                    ' frm_A'B becomes 'frm_A''B'. The group code is concatenated unquoted, which
                    ' is why it is only used after the IsNumeric check.
                    Expressao = "(DS_NOMEFORM = '" & Replace(Formulario.Name, "'", "''") & "') AND (CD_GRUPO = " & Cod_Grupo_Usuario & ")"
                    If TbPermissoes.State = 1 Then TbPermissoes.Close()
                    If X_Permissoes_Usuario_por_Filial = False Then
                        validarSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS_GRUPO WHERE " & Expressao
                    Else
                        ' Per-branch mode narrows the filter to the current company and branch and
                        ' switches to the _FILIAIS view.
                        Expressao = Expressao & " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
                        validarSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS_GRUPO_FILIAIS WHERE " & Expressao
                    End If
                    .Open(validarSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    validarSql = String.Empty
                    If .RecordCount > 0 Then
                        ' Only the first row is examined. The caption is changed only when all
                        ' three flags are False.
                        If TbPermissoes.Fields![X_INCLUIR].Value = False And TbPermissoes.Fields![X_EXCLUIR].Value = False And TbPermissoes.Fields![X_ALTERAR].Value = False Then
                            ' IndexOf returns -1 when the suffix is absent, so calling this again
                            ' on the same form does not append it twice.
                            If Formulario.Text.IndexOf(" - SOMENTE LEITURA") <= 0 Then Formulario.Text = Formulario.Text & " - SOMENTE LEITURA"
                        End If
                    End If
                Else
                    ' Same filter as the group branch, but keyed by user code. Codigo_Usuario is
                    ' concatenated unquoted as a number.
                    Expressao = "(DS_NOMEFORM = '" & Replace(Formulario.Name, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                    If .State = 1 Then .Close()
                    If X_Permissoes_Usuario_por_Filial = False Then
                        validarSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE " & Expressao
                    Else
                        Expressao = Expressao & " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
                        validarSql = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS_FILIAIS WHERE " & Expressao
                    End If
                    .Open(validarSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    validarSql = String.Empty
                    If .RecordCount > 0 Then
                        If TbPermissoes.Fields![X_INCLUIR].Value = False And TbPermissoes.Fields![X_EXCLUIR].Value = False And TbPermissoes.Fields![X_ALTERAR].Value = False Then
                            If Formulario.Text.IndexOf(" - SOMENTE LEITURA") <= 0 Then Formulario.Text = Formulario.Text & " - SOMENTE LEITURA"
                        End If
                    End If
                End If
            End With

        Catch Ex As Exception
            ' Errors are not rethrown. The caller continues with whatever state the recordset was
            ' left in.
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Makes sure the form has a TBL_FORMULARIOS row and permission rows. An unknown form is
    ''' inserted under Cod_Modulo, with the current user as creator and updater. A known form gets a
    ''' permission row for the group or user, or one row per company/branch in per-branch mode. In
    ''' either case it ends by granting all five flags to user code 0 for this form.
    ''' </summary>
    Sub Verifica_Modulo(ByVal Formulario As Form, ByVal Cod_Modulo As Long)
        Try
            Dim Codigo_Formulario As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Verificando Cadastro do Módulo."
            Application.DoEvents()

            ' The lookup result is handled as text. A non-numeric result means no form with this
            ' Name exists.
            Codigo_Formulario = Busca_Campo_Tabela("", "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = '" & Replace(Formulario.Name, "'", "''") & "'", "")

            If Not IsNumeric(Codigo_Formulario) Then
                frm_Principal.st_Status.Text = "Aguarde... Gravando Novo Módulo."
                Application.DoEvents()

                CnBanco.Execute("INSERT DBO.TBL_FORMULARIOS " & _
                                "(    CD_USUARIO,             CD_USUARIOAT,           CD_MODULO,           " & _
                                "DS_FORMULARIO,             DS_NOMEFORM,          DT_CADASTRO, DT_ATUALIZACAO) " & _
                                "VALUES                     " & _
                                "(" & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cod_Modulo & ", " & _
                                "'" & Replace(Formulario.Text, "'", "''") & "', '" & Replace(Formulario.Name, "'", "''") & "', GETDATE(),   GETDATE())", , -1)
                ' The new key replaces the empty lookup result, so the grant to user 0 at the end
                ' also runs for a freshly inserted form.
                Codigo_Formulario = Busca_Identity("TBL_FORMULARIOS")
            Else
                If Not X_Permissoes_Usuario_por_Filial Then
                    If IsNumeric(Cod_Grupo_Usuario) Then
                        frm_Principal.st_Status.Text = "Aguarde... Gravando Permissão Usuário."
                        Application.DoEvents()

                        CnBanco.Execute("INSERT INTO DBO.TBL_USUARIOS_GRUPO_PERMISSOES " & _
                                           "(CD_GRUPO, CD_FORMULARIO) " & _
                                           "VALUES (" & Cod_Grupo_Usuario & ", " & Codigo_Formulario & ")", , -1)
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Gravando Permissão Usuário."
                        Application.DoEvents()

                        CnBanco.Execute("INSERT INTO DBO.TBL_USUARIOS_PERMISSOES " & _
                                           "(CD_CODUSUARIO, CD_FORMULARIO) " & _
                                           "VALUES (" & Codigo_Usuario & ", " & Codigo_Formulario & ")", , -1)
                    End If
                Else
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filiais/Permissões."
                    Application.DoEvents()

                    ' Reads every company/branch pair so that one permission row is inserted per
                    ' pair.
                    Dim TbFiliais As New ADODB.Recordset
                    Dim Sql As String = ""
                    With TbFiliais
                        .ActiveConnection = CnBanco
                        .CursorLocation = 3
                        Sql = "SELECT CD_EMPRESA, CD_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS"
                        .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Sql = String.Empty

                        ' Finally closes the branch recordset even if an insert throws. The
                        ' exception then reaches the outer Catch.
                        Try
                        Do Until .EOF
                            frm_Principal.st_Status.Text = "Aguarde... Gravando Permissão Usuário/Filial."
                            Application.DoEvents()

                            If IsNumeric(Cod_Grupo_Usuario) Then
                                ' Values come from the current branch row. For example, group 5,
                                ' form 12, company 1 and branch 3 give VALUES (5, 12, 1, 3).
                                CnBanco.Execute("INSERT INTO DBO.TBL_USUARIOS_GRUPO_PERMISSOES_FILIAIS " & _
                                                "(CD_GRUPO, CD_FORMULARIO, CD_EMPRESA,  CD_FILIAL) " & _
                                                "VALUES (" & Cod_Grupo_Usuario & ", " & Codigo_Formulario & ", " & .Fields!CD_EMPRESA.Value & ", " & .Fields!CD_FILIAL.Value & ")", , -1)
                            Else
                                CnBanco.Execute("INSERT INTO DBO.TBL_USUARIOS_PERMISSOES_FILIAIS " & _
                                                "(CD_CODUSUARIO, CD_FORMULARIO, CD_EMPRESA,  CD_FILIAL) " & _
                                                "VALUES (" & Codigo_Usuario & ", " & Codigo_Formulario & ", " & .Fields!CD_EMPRESA.Value & ", " & .Fields!CD_FILIAL.Value & ")", , -1)
                            End If

                            ' Without MoveNext the loop would never reach EOF.
                            .MoveNext()
                        Loop

                        Finally
                            .Close()
                        End Try
                    End With
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Permissão USuário Master."
            Application.DoEvents()

            ' The grant is skipped when no numeric form key was obtained.
            If IsNumeric(Codigo_Formulario) Then
                If Not X_Permissoes_Usuario_por_Filial Then
                    ' Outside per-branch mode this updates every user-0 row for the form. The
                    ' branch variant touches only the current company and branch.
                    CnBanco.Execute("UPDATE DBO.TBL_USUARIOS_PERMISSOES " & _
                                    "SET X_ACESSO = 1, X_VISUALIZAR = 1, X_EXCLUIR = 1, X_ALTERAR = 1, X_INCLUIR = 1 " & _
                                    "WHERE CD_CODUSUARIO = 0 AND CD_FORMULARIO = " & Codigo_Formulario, , -1)
                Else
                    CnBanco.Execute("UPDATE DBO.TBL_USUARIOS_PERMISSOES_FILIAIS " & _
                                    "SET X_ACESSO = 1, X_VISUALIZAR = 1, X_EXCLUIR = 1, X_ALTERAR = 1, X_INCLUIR = 1 " & _
                                    "WHERE CD_CODUSUARIO = 0 AND CD_FORMULARIO = " & Codigo_Formulario & " AND " & _
                                    "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")", , -1)
                End If
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows Form_Filho as a maximized MDI child of Form_Pai, but only if the permission check
    ''' passes. Cod_Modulo defaults to 0, which disables auto-registration, so an unknown form then
    ''' only produces the not-registered messages.
    ''' </summary>
    Sub CentraMDIFilho(ByVal Form_Pai As Form, ByVal Form_Filho As Form, Optional ByVal Cod_Modulo As Long = 0)
        Try

            Set_Botao_Configura_Coluna_Grid(Form_Filho) 'Add o botão para abrir a tela onde configura os campos para serem exibidos pelo grid.

            st_Status.Text = "Aguarde... Verificando Permissões do Módulo."
            Application.DoEvents()

            ' Get_Permissao_Usuario assigns its own new recordset to this variable, so the checks
            ' below read the object it opened.
            Dim TbPermissoes As New ADODB.Recordset
            With TbPermissoes
                .ActiveConnection = CnBanco
                .CursorLocation = 3
                Call Get_Permissao_Usuario(TbPermissoes, Form_Filho)
                ' Zero rows means there is no permission entry for this form and group or user,
                ' within the current branch when per-branch mode is on.
                If TbPermissoes.RecordCount = 0 Then
                    If Cod_Modulo > 0 Then
                        ' After registering, the recordset is closed and the permissions are
                        ' queried again, so any rows just inserted are seen.
                        Call Verifica_Modulo(Form_Filho, Cod_Modulo)
                        If TbPermissoes.State = 1 Then TbPermissoes.Close()
                        Call Get_Permissao_Usuario(TbPermissoes, Form_Filho)
                        If TbPermissoes.RecordCount = 0 Then
                            MsgBox("PROGRAMA NÃO CADASTRADO." & vbCrLf & vbCrLf & "Nome da Tela: " & Form_Filho.Text & vbCrLf & "Nome do Programa: " & Form_Filho.Name, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            MsgBox("Deseja Cadastrar o Programa? " & Form_Filho.Text, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                            If TbPermissoes.State = 1 Then TbPermissoes.Close()
                            Exit Sub
                        ElseIf TbPermissoes.Fields![X_ACESSO].Value = False Then
                            MsgBox("USUÁRIO SEM PERMISSÃO DE ACESSO A ESSE PROGRAMA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            st_Status.Text = "Pronto."
                            Application.DoEvents()
                            If TbPermissoes.State = 1 Then TbPermissoes.Close()
                            Exit Sub
                        End If
                    Else
                        MsgBox("PROGRAMA NÃO CADASTRADO." & vbCrLf & vbCrLf & "Nome da Tela: " & Form_Filho.Text & vbCrLf & "Nome do Programa: " & Form_Filho.Name, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        MsgBox("Deseja Cadastrar o Programa? " & Form_Filho.Text, MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title)
                        If TbPermissoes.State = 1 Then TbPermissoes.Close()
                        Exit Sub
                    End If
                ElseIf TbPermissoes.Fields("X_ACESSO").Value = False Then
                    MsgBox("USUÁRIO SEM PERMISSÃO DE ACESSO A ESSE PROGRAMA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    st_Status.Text = "Pronto."
                    Application.DoEvents()
                    If TbPermissoes.State = 1 Then TbPermissoes.Close()
                    Exit Sub
                End If

                ' Reached only when access is granted. Every refusal above exits before the form
                ' is parented or shown.
                If TbPermissoes.State = 1 Then TbPermissoes.Close()
                TbPermissoes = Nothing
            End With

            Form_Filho.MdiParent = Form_Pai
            Form_Filho.AutoScroll = True
            ' KeyPreview lets the form receive key events before its focused control.
            Form_Filho.KeyPreview = True
            Form_Filho.WindowState = FormWindowState.Maximized

            Dim Controle As Object
            ' Controle is late-bound so Items can be used without a cast. Only top-level controls
            ' are visited.
            For Each Controle In Form_Filho.Controls
                ' TypeName compares the exact runtime type name. Derived strips such as MenuStrip
                ' or StatusStrip report their own names and are skipped.
                If TypeName(Controle) = "ToolStrip" Then
                    'Reflexiva Para Adicionar Um Botão à ToolBar
                    btn_Configura_Campos = New ToolStripButton
                    btn_Configura_Campos.Name = "btn_Configura_Campos"
                    btn_Configura_Campos.ToolTipText = "Configurar Visualização dos Campos"
                    btn_Configura_Campos.Image = img_Menus.Images(97)
                    Dim Value As Integer
                    ' Removes any earlier button with this name so that reopening the form does
                    ' not stack duplicate buttons.
                    For Value = 0 To Controle.Items.Count - 1
                        If Controle.Items(Value).Name = "btn_Configura_Campos" Then
                            Controle.Items.RemoveByKey("btn_Configura_Campos")
                        End If
                    Next

                    ' btn_Configura_Campos is a shared field, so each matching ToolStrip
                    ' overwrites the reference with its own new button.
                    AddHandler btn_Configura_Campos.Click, AddressOf btn_Configura_Campos_MDI

                    Controle.Items.Add(btn_Configura_Campos)

                    If Codigo_Usuario <> 0 Then 'Se o usuário for um usuário master não deve existir restrição visual de campos.
                        Try
                            frm_Principal.st_Status.Text = "Aguarde... Verificando se Usuário Habilita Campos."
                            Application.DoEvents()
                            If IsNumeric(Cod_Grupo_Usuario) Then
                                If Not X_Permissoes_Usuario_por_Filial Then
                                    ' The button is disabled when the permission flag is false. If
                                    ' the lookup returns text CBool cannot convert, the inner
                                    ' Catch swallows the exception and the button stays enabled.
                                    If Not CBool(Busca_Campo_Tabela("", "X_HABILITA_CAMPOS", "SEL_USUARIOS_GRUPO_PERMISSOES", "(DS_NOMEFORM = '" & Replace(Form_Filho.Name, "'", "''") & "') AND (CD_GRUPO = " & Cod_Grupo_Usuario & ")", "")) Then
                                        Controle.Items("btn_Configura_Campos").Enabled = False
                                    End If
                                Else
                                    If Not CBool(Busca_Campo_Tabela("", "X_HABILITA_CAMPOS", "SEL_USUARIOS_GRUPO_PERMISSOES_FILIAIS", "(DS_NOMEFORM = '" & Replace(Form_Filho.Name, "'", "''") & "') AND (CD_GRUPO = " & Cod_Grupo_Usuario & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")", "")) Then
                                        Controle.Items("btn_Configura_Campos").Enabled = False
                                    End If
                                End If
                            Else
                                If Not X_Permissoes_Usuario_por_Filial Then
                                    ' Per-user path, used when the group code is not numeric. It
                                    ' follows the same rule, keyed by Codigo_Usuario.
                                    If Not CBool(Busca_Campo_Tabela("", "X_HABILITA_CAMPOS", "SEL_PESQUISA_PERMISSOES_USUARIOS", "(DS_NOMEFORM = '" & Replace(Form_Filho.Name, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")", "")) Then
                                        Controle.Items("btn_Configura_Campos").Enabled = False
                                    End If
                                Else
                                    If Not CBool(Busca_Campo_Tabela("", "X_HABILITA_CAMPOS", "SEL_PESQUISA_PERMISSOES_USUARIOS_FILIAIS", "(DS_NOMEFORM = '" & Replace(Form_Filho.Name, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")", "")) Then
                                        Controle.Items("btn_Configura_Campos").Enabled = False
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                End If
            Next

            ' A minimized form is restored to Normal instead of calling Show again.
            If Form_Filho.WindowState = FormWindowState.Minimized Then
                Form_Filho.WindowState = FormWindowState.Normal
            Else
                Form_Filho.Show()
            End If
            ' Also reached when the form is already open, so the status bar always returns to
            ' Pronto after a successful pass.
            st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' While the add-filter button is checked, a header click stores the column's data property,
    ''' header text and value type in shared fields.
    ''' </summary>
    Private Sub dgv_Pesquisa_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        If btn_Adiciona_Filtro.Checked Then
            Ds_Nome_Campo = dgv_Pesquisa.Columns(e.ColumnIndex).DataPropertyName.ToString
            Ds_Label_Campo = dgv_Pesquisa.Columns(e.ColumnIndex).HeaderText

            If dgv_Pesquisa.RowCount > 0 Then
                ' The type is read only when rows exist. With an empty grid,
                ' Ds_Data_Type_Coluna_Grid keeps its previous value.
                Ds_Data_Type_Coluna_Grid = dgv_Pesquisa.Columns(e.ColumnIndex).ValueType.FullName
            End If

        End If
    End Sub
    ''' <summary>
    ''' Enables the add-filter button as soon as the grid has rows. It runs on every cell format, so
    ''' repeated enabling is harmless, and it never disables the button.
    ''' </summary>
    Private Sub dgv_Pesquisa_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
        Try
            ' Guards against formatting events that fire before the toolbar button exists.
            If btn_Adiciona_Filtro Is Nothing Then Exit Sub
            If dgv_Pesquisa.RowCount > 0 Then
                btn_Adiciona_Filtro.Enabled = True
            End If
        Catch Ex As Exception

        End Try
    End Sub
#End Region

End Module
