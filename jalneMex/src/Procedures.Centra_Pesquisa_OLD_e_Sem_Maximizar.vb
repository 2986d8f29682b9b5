' Opens search and configuration forms as modal dialogs after giving them a common setup. The
' setup hides each form from the taskbar, removes the minimize box, turns on scrolling and key
' preview, and adds a column-settings button to each BindingNavigator found directly inside a
' Panel. Centra_Pesquisa_OLD also maximizes the form, loads the user's permission row for it and
' decides after closing whether to dispose it, while Centra_Pesquisa_Sem_Maximizar keeps the
' window size and always disposes. The click handlers and the MDI routine store a form name in the
' shared frm_Nome, then open a configuration form through Centra_Pesquisa_Sem_Maximizar.
Imports System.Windows.Forms
Imports ADODB

Partial Public Module Procedures

    ''' <summary>
    ''' Nome_Formulario must match DS_NOMEFORM in TBL_FORMULARIOS for the permission lookup to find
    ''' a row, and the call returns only after the form has been closed.
    ''' </summary>
    Public Sub Centra_Pesquisa_OLD(ByVal Formulario_Abrir As Form, ByVal Nome_Formulario As String)

        Try

            Dim Oculta_Pesquisa As Boolean

            frm_Chamou = ""

            ' Define algumas características do formulário...
            With Formulario_Abrir
                .ShowInTaskbar = False
                .MinimizeBox = False
                .WindowState = FormWindowState.Maximized
                .AutoScroll = True
                .KeyPreview = True

                ' Verificar se já existe uma Tool Bar no Binding Navigator.
                ' Fornecedor,Transportadora,Cliente,Vendedor,Regioes,Moeda,Tipos/Formas de Embalagem 

                For Each objeto As Object In .Controls

                    ' TypeName gives the exact runtime class name, so only plain Panel controls
                    ' that are direct children of the form are searched, and only their direct
                    ' children are tested for a BindingNavigator. Objeto_Painel is typed Object,
                    ' so Items is reached through late binding.
                    If TypeName(objeto) = "Panel" Then

                        For Each Objeto_Painel As Object In objeto.Controls

                            If TypeName(Objeto_Painel) = "BindingNavigator" Then

                                ' Criando um objeto da ToolStripButton
                                btn_Colunas_Grid = New ToolStripButton

                                ' btn_Colunas_Grid is the field named in the Handles clause of
                                ' btn_Colunas_Grid_Click, so assigning a new button to it puts
                                ' that Click handler on the new instance.
                                With btn_Colunas_Grid
                                    .Name = "btn_Configura_Coluna_Grid"
                                    .ToolTipText = "Configurar Visualização das Colunas"
                                    .Image = img_Menus.Images(113)
                                End With

                                ' Para verificar se já existe um btn com o mesmo nome para não duplicar
                                For I As Integer = 0 To Objeto_Painel.Items.Count - 1

                                    ' Removes a button left from an earlier opening of the same
                                    ' form instance, so the navigator keeps a single
                                    ' column-settings button.
                                    If Objeto_Painel.Items(I).Name = "btn_Configura_Coluna_Grid" Then
                                        Objeto_Painel.Items.RemoveByKey("btn_Configura_Coluna_Grid")
                                    End If

                                Next

                                Objeto_Painel.Items.Add(btn_Colunas_Grid)

                                ' Runs once for each BindingNavigator found, after its button has
                                ' been added.
                                Configura_Colunas_Pesquisa(Formulario_Abrir)

                            End If

                        Next

                    End If

                Next

            End With

            ' Esta parte pega os direitos do usuários na tela de pesquisas
            Dim RS As New Recordset
            Dim SQL As String

            RS.ActiveConnection = CnBanco
            RS.CursorLocation = CursorLocationEnum.adUseClient

            ' The user code is joined into the text as it is, while every single quote in the form
            ' name is doubled so the name stays inside the string literal.
            SQL = "SELECT dbo.TBL_USUARIOS_PERMISSOES.X_OCULTA_PESQUISA, " & _
                         "dbo.TBL_USUARIOS_PERMISSOES.X_METODO, " & _
                         "dbo.TBL_USUARIOS_PERMISSOES.CD_CAMPO " & _
                  "FROM dbo.TBL_USUARIOS_PERMISSOES INNER JOIN " & _
                         "dbo.TBL_FORMULARIOS ON " & _
                         "dbo.TBL_USUARIOS_PERMISSOES.CD_FORMULARIO = dbo.TBL_FORMULARIOS.CD_FORMULARIO " & _
                  "WHERE (dbo.TBL_USUARIOS_PERMISSOES.CD_CODUSUARIO = " & Codigo_Usuario & ") AND " & _
                        "(dbo.TBL_FORMULARIOS.DS_NOMEFORM = '" & Replace(Nome_Formulario, "'", "''") & "')"

            RS.Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            SQL = String.Empty

            ' The client-side cursor gives a real RecordCount, and only the first row is read.
            ' With no row, Oculta_Pesquisa stays False, and Codigo_Campo and X_Metodo keep
            ' whatever values they held before.
            If RS.RecordCount > 0 Then
                Oculta_Pesquisa = RS.Fields.Item("X_OCULTA_PESQUISA").Value
                Codigo_Campo = RS.Fields.Item("CD_CAMPO").Value
                X_Metodo = RS.Fields.Item("X_METODO").Value
            End If

            RS.Close()
            RS = Nothing

            ' Execution stops here until the user closes the form, so the checks below run only
            ' after closing.
            Formulario_Abrir.ShowDialog()

            Select Case Nome_Formulario

                ' For these form names the permission value is overridden, so the form is always
                ' disposed after it closes.
                Case "frm_Clientes", "frm_Fornecedor", "frm_Transportador", "frm_Vendedor"

                    Oculta_Pesquisa = False

                Case "frm_Regiao", "frm_Financeiro_Moedas", "frm_Carteira", "frm_Atividade_Federal", _
                     "frm_Configuracoes_Importar_Folha_Pagamento", "frm_Importar_Folha_Pagamento", "frm_Usuarios", _
                     "frm_Tipo_Embalagem", "frm_Status", "frm_PDV_Impressoras_Modelo", "frm_Origem", "frm_Mensagem", _
                     "frm_Materiais_Unidade", "frm_Materiais_Tipos", "frm_Materiais_Modelo", "frm_Materiais_Genero", _
                     "frm_Materiais_Formas_Dispositivo_Peso", "frm_Materiais_Formas", "frm_Materiais_Classificacao", _
                     "frm_Materiais_Marca", "frm_Formularios_Modulos", "frm_Entidades_Grupos"

                    Oculta_Pesquisa = False

            End Select

            ' Terminando...
            If Oculta_Pesquisa = False Then
                ' A form whose row had X_OCULTA_PESQUISA true and whose name is in neither list is
                ' left undisposed, so the same instance can be shown again.
                Formulario_Abrir.Dispose()
            End If

        Catch Err As Exception
            ' The message carries this method's name so the report shows where the exception was
            ' raised.
            Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same setup as Centra_Pesquisa_OLD but leaves WindowState as it is and makes no
    ''' permission query.
    ''' </summary>
    Public Sub Centra_Pesquisa_Sem_Maximizar(ByVal Formulario As Form)

        Try

            With Formulario
                .ShowInTaskbar = False
                .MinimizeBox = False
                .AutoScroll = True
                .KeyPreview = True

                For Each Objeto As Object In .Controls

                    If TypeName(Objeto) = "Panel" Then

                        For Each Objeto_Painel As Object In Objeto.Controls

                            If TypeName(Objeto_Painel) = "BindingNavigator" Then

                                ' Criando um objeto da ToolStripButton
                                btn_Colunas_Grid = New ToolStripButton

                                With btn_Colunas_Grid
                                    .Name = "btn_Configura_Coluna_Grid"
                                    .ToolTipText = "Configurar Visualização das Colunas"
                                    .Image = img_Menus.Images(113)
                                End With

                                ' Para verificar se já existe um btn com o mesmo nome para não duplicar
                                For I As Integer = 0 To Objeto_Painel.Items.Count - 1

                                    If Objeto_Painel.Items(I).Name = "btn_Configura_Coluna_Grid" Then
                                        Objeto_Painel.Items.RemoveByKey("btn_Configura_Coluna_Grid")
                                    End If

                                Next

                                Objeto_Painel.Items.Add(btn_Colunas_Grid)

                                Configura_Colunas_Pesquisa(Formulario)

                            End If

                        Next

                    End If

                Next
            End With

            Formulario.ShowDialog()
            ' The form is disposed every time its dialog closes.
            Formulario.Dispose()

        Catch Err As Exception
            Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "")
        End Try

    End Sub

    Private Sub btn_Configura_Campos_MDI()

        Try

            ' If no MDI child is active, ActiveMdiChild is Nothing, and the resulting exception
            ' goes to Trata_Erros without opening the configuration form.
            frm_Nome = frm_Pai.ActiveMdiChild.Name

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracao_Campos)

        Catch Err As Exception
            Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "")
        End Try

    End Sub

    Private Sub btn_Colunas_Grid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Colunas_Grid.Click

        Try

            ' The search form's name is stored before the configuration dialog opens, so frm_Nome
            ' holds that name for as long as the modal dialog runs.
            frm_Nome = Formulario_Pesquisa.Name

            Centra_Pesquisa_Sem_Maximizar(frm_Usuarios_Configuracao_Pesquisas)

        Catch Err As Exception
            Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "")
        End Try

    End Sub

    Private Sub btn_Colunas_Grid_Normal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Colunas_Grid_Normal.Click

        Try

            ' Follows the same flow as btn_Colunas_Grid_Click but opens the grid configuration
            ' form instead.
            frm_Nome = Formulario_Pesquisa.Name

            Centra_Pesquisa_Sem_Maximizar(frm_Usuarios_Configuracao_Grid)

        Catch Err As Exception
            Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name(), "")
        End Try

    End Sub

End Module
