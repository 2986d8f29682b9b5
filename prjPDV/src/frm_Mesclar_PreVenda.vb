' Merges open pre-sales for one client into a single new pre-sale. A search fills the upper grid
' with pre-sales that are open, not yet merged and have a positive total. Each double-click copies
' one pre-sale's items into a per-user staging table, TMP_PDV_PRE_VENDA_MESCLADA, keyed by
' CD_USUARIO, and reloads the lower grid. Nr_Mesclagem counts those picks; generation needs at
' least two, then writes a new header plus renumbered items, flags the sources as merged and
' empties the staging rows inside one transaction. The staging rows are also deleted on Load, by
' the clear button and by a new search when the user confirms, and Nr_Mesclagem returns to 0 on
' the last two.
Imports Conexao.ConexaoBanco
Imports Conexao.Configuracoes.Variaveis
Imports ADODB
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Reflection
Imports System.Object
Imports System.ComponentModel
Imports Conexao.Configuracoes
Imports Mivorio.Empresarial.DBO

Public Class frm_Mesclar_PreVenda

    ''' <summary>
    ''' Opened in Get_Permissao_User and kept open for the life of the form; FormClosed closes it
    ''' only when its State is 1, the ADO open state.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    Private Ds_Notas As New DataSet
    Private Bs_Notas As New BindingSource
    Private Dt_Adapter_Notas As OleDbDataAdapter
    ''' <summary>
    ''' Reused by every staging-grid reload; Carrega_Grid_Novas_PreVendas clears it before each fill
    ''' so rows do not pile up across reloads.
    ''' </summary>
    Private Ds_Novas_PreVenda As New DataSet
    Private Bs_Novas_PreVenda As New BindingSource
    Private Dt_Adapter_Novas_PreVenda As OleDbDataAdapter
    Private Linha_Atual As Integer
    ''' <summary>
    ''' Number of pre-sales added to staging since the last reset, not a count of items. Each
    ''' successful double-click adds 1, the clear button and a confirmed new search set it back to
    ''' 0, and btn_Ratear_Click refuses to run below 2. Cancelling a staged item leaves it
    ''' unchanged.
    ''' </summary>
    Private Nr_Mesclagem As Long = 0

    ''' <summary>
    ''' Takes each toolbar icon by position from the main form's shared image list. An index outside
    ''' the list raises, the message box shows the error, and the buttons after the failing line
    ''' keep no image.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            '-------------------------------------------------------------------
            'Carrega os icones da barra de menu
            nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Limpar.Image = frm_Principal.img_Menus.Images(23)
            btn_Ratear.Image = frm_Principal.img_Menus.Images(20)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            '-------------------------------------------------------------------
            btn_Todos.Image = frm_Principal.img_Menus.Images(58)
            btn_Nenhum.Image = frm_Principal.img_Menus.Images(17)
            '-------------------------------------------------------------------
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the current user's permission row for this form, matched by form name and user code.
    ''' The only visible effect is the caption suffix. The Function has no Return, so it yields the
    ''' Byte default of 0, and Load ignores the value.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = CnBanco
                ' 3 is the ADO client-side cursor, which makes RecordCount and field reads
                ' available after the recordset opens.
                .CursorLocation = 3

                Dim SqlPermissao As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " & _
                                             "WHERE (DS_NOMEFORM = '" & Me.Name & "') " & _
                                               "AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, SqlPermissao)
                SqlPermissao = String.Empty

                '------------------------------------------------
                'Verifica se usuário Tem Permissão de Somente Leitura
                If (TbPermissoes.Fields("X_INCLUIR").Value = False) And _
                   (TbPermissoes.Fields("X_EXCLUIR").Value = False) And _
                   (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If
                '------------------------------------------------
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the lower grid from the current user's staging rows. The query aliases the source
    ''' pre-sale code, description and total so they do not clash with the item grid's columns. It
    ''' moves the real cancel flag to X_ITEM_CANCELADO and puts the literal 'Cancelar' under
    ''' X_CANCELADO, so the column watched by dgv_Nova_PreVenda_CellContentClick shows a label while
    ''' the flag drives the row colour.
    ''' </summary>
    Private Sub Carrega_Grid_Novas_PreVendas()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando dados para Nova Pré-Venda."
            Application.DoEvents()

            Dim Sql_select_novas_pre_vendas As String = ""

            Loading_Inicia()


            ' The dataset is cleared and the grid unbound before the new fill, so the grid never
            ' shows old and new staging rows together.
            Ds_Novas_PreVenda.Clear()
            dgv_Nova_PreVenda.DataSource = Nothing

            Sql_select_novas_pre_vendas = "SELECT CD_PRE_VENDA AS CD_PRE_VENDA_ORIGEM, CD_USUARIO, CD_ITEM, CD_PRODUTO, DS_PRODUTO AS DS_PRODUTO_NOVA_PRE_VENDA, CD_TABELA_PRECO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL AS VL_TOTAL_ITEM_NOVA, " &
            "PR_DESCONTO, VL_DESCONTO, PR_ACRESCIMO, VL_ACRESCIMO, X_CANCELADO AS X_ITEM_CANCELADO, 'Cancelar' AS X_CANCELADO FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WITH(NOLOCK) WHERE CD_USUARIO = " & Codigo_Usuario
            ' The adapter opens its own connection from CnBanco's connection string instead of
            ' using CnBanco itself.
            Dt_Adapter_Novas_PreVenda = New OleDbDataAdapter(Sql_select_novas_pre_vendas, CnBanco.ConnectionString)
            Dt_Adapter_Novas_PreVenda.Fill(Ds_Novas_PreVenda, "DBO.TMP_PDV_PRE_VENDA_MESCLADA")
            Bs_Novas_PreVenda.DataSource = Ds_Novas_PreVenda
            Bs_Novas_PreVenda.DataMember = Ds_Novas_PreVenda.Tables("DBO.TMP_PDV_PRE_VENDA_MESCLADA").TableName

            ' nav_Bar is rebound by each of the three grid loaders, so it follows whichever list
            ' was loaded last.
            nav_Bar.BindingSource = Bs_Novas_PreVenda
            dgv_Nova_PreVenda.DataSource = Bs_Novas_PreVenda

            ' varro cada registro a pesquisa para verificar qual item foi cancelado
            For i As Long = 0 To dgv_Nova_PreVenda.RowCount - 1

                If dgv_Nova_PreVenda.Rows(i).Cells("X_ITEM_CANCELADO").Value = True Then
                    dgv_Nova_PreVenda.Rows(i).DefaultCellStyle.BackColor = Color.MistyRose
                End If
            Next

            Loading_Fim()

            Sql_select_novas_pre_vendas = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Public search entry point, reached from the search button and from the search shortcut in
    ''' the form's KeyDown. It refuses to run without a numeric client code or while any control
    ''' still has an ErrorProvider message. It then builds the WHERE text from the filled boxes and
    ''' binds the result to the upper grid.
    ''' </summary>
    Public Sub Pesquisa_Pre_Vendas()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Pré-Venda."
            Application.DoEvents()

            '----------------------------------------------------------------------------
            'Valida o Codigo do Cliente
            If Not IsNumeric(txt_Entidade.Text) Then
                MsgBox("O Código do Cliente é Obrigatório", MsgBoxStyle.Information, My.Application.Info.Title)
                txt_Entidade.Focus()
                Exit Sub
            End If

            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Critical, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            '----------------------------------------------------------------------------
            Dim Ds_Pre_Venda As New DataSet
            Dim Bs_Pre_Venda As New BindingSource
            Dim Filtro As String
            Dim Dt_Adapter As OleDbDataAdapter
            Dim SQL_Pre_Venda As String

            ' The base filter excludes pre-sales with X_PRE_VENDA_MESCLADA set. btn_Ratear_Click
            ' sets that flag on every source, so a pre-sale already merged never shows up in a
            ' later search.
            Filtro = "(CD_PRE_VENDA > 0) AND (CD_STATUS = 1) AND (X_PRE_VENDA_MESCLADA = 0) AND (VL_TOTAL > 0)"

            '----------------------------------------------------------------------------
            'Monta Clausula Where
            '----------------------------------------------------------------------------
            'Valida os Campos DE/ATE
            If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then Filtro = Filtro & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " & "CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            ' The range is added only when the final number is filled. Validating on the initial
            ' box copies its value into the final one, so typing only 150 gives BETWEEN 150 AND
            ' 150. A non-numeric initial box makes CLng raise, and the search ends in the catch
            ' block.
            If Trim(txt_NrDocumento_Final.Text) <> "" Then Filtro = Filtro & " AND (CD_PRE_VENDA BETWEEN " & CLng(txt_NrDocumento_Inicial.Text) & " AND " & CLng(txt_NrDocumento_Final.Text) & ")"
            ' Always true here because of the earlier check, so every search is limited to one
            ' client.
            If IsNumeric(txt_Entidade.Text) Then Filtro = Filtro & " AND (CD_CLIENTE = " & txt_Entidade.Text & ")"
            If IsNumeric(txt_Vendedor.Text) Then Filtro = Filtro & " AND (CD_VENDEDOR = " & txt_Vendedor.Text & ")"

            ' em toda nova pesqisa eu limpo as pre-vendas a serem geradas
            If dgv_Nova_PreVenda.RowCount > 0 Then
                If MsgBox("Limpar as Pré-Vendas a serem Geradas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    frm_Principal.st_Status.Text = "Aguarde... Limpando."
                    Application.DoEvents()

                    Nr_Mesclagem = 0

                    CnBanco.Execute("DELETE FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WHERE CD_USUARIO = " & Codigo_Usuario)

                    frm_Principal.st_Status.Text = "Pronto."

                    ' Only the binding is dropped here; Ds_Novas_PreVenda keeps its rows until
                    ' Carrega_Grid_Novas_PreVendas clears it on the next pick.
                    dgv_Nova_PreVenda.DataSource = Nothing

                End If

            End If

            ' The branch and company limit depends on the user code being non-zero, not on the
            ' branch or company codes themselves.
            If Codigo_Usuario <> 0 Then Filtro = Filtro & " AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"

            '-------------------------------------------------------------------------
            SQL_Pre_Venda = "SELECT CD_PRE_VENDA, DS_CLIENTE, CD_STATUS, DS_VENDEDOR, DT_EMISSAO, VL_TOTAL_GERAL, CD_VENDEDOR, CD_CLIENTE " &
                             "FROM DBO.SEL_PDV_PRE_VENDA WITH (NOLOCK) " & _
                             "WHERE (" & Filtro & ") ORDER BY DT_EMISSAO DESC"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()
            Loading_Inicia()

            ' A new dataset and binding source are built for every search, replacing the previous
            ' ones bound to the grid.
            Dt_Adapter = New OleDbDataAdapter(SQL_Pre_Venda, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Pre_Venda, "SEL_PDV_PRE_VENDA")
            Bs_Pre_Venda.DataSource = Ds_Pre_Venda
            Bs_Pre_Venda.DataMember = Ds_Pre_Venda.Tables("SEL_PDV_PRE_VENDA").TableName

            nav_Bar.BindingSource = Bs_Pre_Venda
            ' Binding can raise SelectionChanged, which reloads the item grid through
            ' Pesquisar_Itens_PreVenda for the newly current row.
            dgv_PreVenda.DataSource = Bs_Pre_Venda

            ' An empty result only informs the user; the empty list stays bound, and the staging
            ' grid is not touched.
            If dgv_PreVenda.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & _
                               Chr(13) & "Verifique seus Critérios de Pesquisa.", _
                               MsgBoxStyle.Information, My.Application.Info.Title)

            Else
                dgv_PreVenda.Focus()

            End If

            Loading_Fim()

            Filtro = String.Empty
            SQL_Pre_Venda = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Column alignment uses fixed designer indices, so inserting or reordering a designer column
    ''' shifts every alignment after it. AutoGenerateColumns is turned off so later bindings fill
    ''' the designer columns and do not append a generated column for each query field.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_PreVenda.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Nr. Pre-Venda
            dgv_PreVenda.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Status
            dgv_PreVenda.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft '-> Codigo Cliente
            dgv_PreVenda.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft '-> Cliente
            dgv_PreVenda.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Codigo Vendedor
            dgv_PreVenda.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft '-> Vendedor
            dgv_PreVenda.Columns(6).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft '-> Dt. Emissão
            dgv_PreVenda.Columns(7).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> Total Geral
            dgv_PreVenda.AutoGenerateColumns = False

            dgv_PreVenda_Itens.AutoGenerateColumns = False
            dgv_PreVenda_Itens.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> Quantidade
            dgv_PreVenda_Itens.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> Unitário
            dgv_PreVenda_Itens.Columns(6).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> Total Item
            dgv_PreVenda_Itens.Columns(7).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> % Desconto
            dgv_PreVenda_Itens.Columns(8).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> Valor Desconto
            dgv_PreVenda_Itens.Columns(9).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> % Acréscimo
            dgv_PreVenda_Itens.Columns(10).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight '-> Valor Acréscimo


            dgv_Nova_PreVenda.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Nr. Pre-Venda Origem
            dgv_Nova_PreVenda.Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Item
            dgv_Nova_PreVenda.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Cod Produto
            dgv_Nova_PreVenda.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Descricao Produto
            dgv_Nova_PreVenda.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Quantidade
            dgv_Nova_PreVenda.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter '-> Unitário
            dgv_Nova_PreVenda.AutoGenerateColumns = False

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared globals frm_Nome and frm_Chamou, which the lookup buttons and
    ''' Pesquisar_Itens_PreVenda set, so later forms do not see this one as their caller. Staged
    ''' rows are left in the table; Load deletes them the next time the form opens.
    ''' </summary>
    Private Sub frm_Mesclar_PreVenda_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            '----------------------------------------------------------------------
            'Finaliza as Variaveis Public com Nome e Origem do Formulario
            frm_Nome = String.Empty
            frm_Chamou = String.Empty

            If TbPermissoes.State = 1 Then TbPermissoes.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Shortcut keys come from configurable codes. Comparing e.Shift with 0 means the shortcut acts
    ''' only when Shift is not held. The table-info shortcut names both the final merged table and
    ''' its staging table, then exits so no other shortcut is checked.
    ''' </summary>
    Private Sub frm_Mesclar_PreVenda_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False
                Pesquisa_Pre_Vendas()
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False
                Informacao_Tabelas(Me, "TBL_PDV_PRE_VENDA_MESCLADA", "TMP_PDV_PRE_VENDA_MESCLADA")
                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Every key press on the form passes through the shared Enter_Tab helper with the form and the
    ''' event.
    ''' </summary>
    Private Sub frm_Mesclar_PreVenda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Order matters: permissions set the caption suffix first, headers are aligned while the
    ''' designer columns exist and before any binding, and the saved form settings are applied after
    ''' the images. Deleting this user's staging rows means each opening starts with an empty merge
    ''' and matches Nr_Mesclagem's initial 0.
    ''' </summary>
    Private Sub frm_Mesclar_PreVenda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '--------------------------------------------------------------------------------------------------------------------
            Linha_Atual = 999
            '--------------------------------------------------------------------------------------------------------------------
            Get_Permissao_User()
            Dicas_BarraMenu(Me, nav_Bar)
            Alinha_Header()
            '--------------------------------------------------------------------------------------------------------------------
            'Carrega Imagens da ToolBar
            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            CnBanco.Execute("DELETE FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WHERE CD_USUARIO = " & Codigo_Usuario)

            dgv_PreVenda_Itens.DataSource = Nothing
            dgv_Nova_PreVenda.DataSource = Nothing
            dgv_PreVenda.DataSource = Nothing

            ' Adds the main form's message in parentheses, so a caption T with message M becomes
            ' "T (M)".
            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then

                Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The focus handlers pass a hint text and a mode number to the shared ComFocus and SemFocus
    ''' helpers; the client box uses mode 1 on focus, while the date and document boxes use 0.
    ''' </summary>
    Private Sub txt_Entidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.GotFocus
        Try
            ComFocus(txt_Entidade, "Código do Cliente.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Entidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.LostFocus
        Try
            SemFocus(txt_Entidade, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Client, vendor and document-number boxes filter keys through NumerosP while the date boxes
    ''' use Numeros; each handler replaces the typed character with the helper's result.
    ''' </summary>
    Private Sub txt_Entidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))

    End Sub

    ''' <summary>
    ''' The configured lookup key runs the same code as the lookup button beside the box.
    ''' </summary>
    Private Sub txt_Entidade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Entidade_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a numeric code among entities flagged as clients. If nothing is found, it sets an
    ''' ErrorProvider message and cancels, which keeps focus in the box; a match shows the name.
    ''' Non-numeric or empty text clears both the label and the error, so the box validates, but the
    ''' search and the merge then refuse to run.
    ''' </summary>
    Private Sub txt_Entidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If txt_Entidade.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Entidade.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()
                '-----------------------------------------------------------------
                'Pesquisa Codigo da Entidade
                Dim TbCliente As New ADODB.Recordset, SqlPesqCliente As String
                With TbCliente
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    SqlPesqCliente = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE X_CLIENTE = 1 AND CD_ENTIDADE = " & txt_Entidade.Text
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbCliente, SqlPesqCliente)
                    SqlPesqCliente = String.Empty
                    '-----------------------------------------------------------------

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhum Cliente com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                    End If

                    .Close()

                End With
                TbCliente = Nothing

                frm_Principal.st_Status.Text = "Pronto."
            Else
                lbl_Entidade.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' frm_Nome is set to this form's name before the lookup opens, so the shared lookup form can
    ''' tell which caller to fill; the vendor button adds a suffix to tell the two lookups apart.
    ''' </summary>
    Private Sub btn_Entidade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        Try
            ComFocus(txt_DtInicial, "Data Inicial.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Try
            SemFocus(txt_DtInicial, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' When the format helper accepts the date, it is copied into the final box, which makes a
    ''' one-day range the default. Clearing the initial box also clears the final one, and that
    ''' drops the date filter, because the search needs both boxes to hold dates.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) <> "" Then
                If Format_Data(txt_DtInicial, txt_DtInicial.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        Try
            ComFocus(txt_DtFinal, "Data Final.", 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        Try
            SemFocus(txt_DtFinal, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A final date earlier than the initial one gets an ErrorProvider message but does not cancel,
    ''' so focus can leave. Pesquisa_Pre_Vendas then blocks through Verifica_ErrorProvider. For
    ''' example, a final date one day before the initial is flagged, and an equal date passes.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) <> "" Then
                If Format_Data(txt_DtFinal, txt_DtFinal.Text) = False Then
                    e.Cancel = True
                Else
                    If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    End If
                End If
            Else
                ' This branch runs only for blank text, where IsDate is False, so emptying the
                ' final box refills it from the initial one.
                If IsDate(txt_DtFinal.Text) = False Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Inicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        Try
            ComFocus(txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        Try
            SemFocus(txt_NrDocumento_Inicial, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.GotFocus
        Try
            ComFocus(txt_NrDocumento_Final, "Número do Documento Final.", 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.LostFocus
        Try
            SemFocus(txt_NrDocumento_Final, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the saved form settings a second time once the form is displayed; Load has already
    ''' applied them once.
    ''' </summary>
    Private Sub frm_Compras_Distribuicao_Frete_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Carrega_Configuracoes_Formulario(Me)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisa_Pre_Vendas()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closing goes through a simulated keystroke: the configured exit key is sent by name, and the
    ''' form's KeyDown handler catches it and calls Close.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the staged pre-sale counter and deletes the current user's staging rows.
    ''' </summary>
    Private Sub btn_Limpar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Limpar.Click
        Try
            Application.DoEvents()

            CnBanco.Execute("DELETE FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WHERE CD_USUARIO = " & Codigo_Usuario)

            Nr_Mesclagem = 0
            ' Unbinding only hides the rows; the dataset is cleared on the next staging reload.
            dgv_Nova_PreVenda.DataSource = Nothing

            Type_Cast(Me)
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Each validation of the initial number overwrites the final number, so a final value typed
    ''' before the initial one is lost.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        Try
            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

            Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Inicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_NrDocumento_Final, "")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the merged pre-sale. It needs a numeric client, at least two picks counted in
    ''' Nr_Mesclagem, and a non-empty staging grid. With one pick the counter is 1 and a warning
    ''' stops the merge. All writes happen between Transacao_Iniciar and Transacao_Finalizar, and
    ''' any exception goes to Transacao_Cancelar.
    ''' </summary>
    Private Sub btn_Ratear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ratear.Click
        Try
            If Not IsNumeric(txt_Entidade.Text) Then
                MsgBox("O Código do Cliente é Obrigatório", MsgBoxStyle.Information, My.Application.Info.Title)
                txt_Entidade.Focus()
                Exit Sub
            End If

            If Nr_Mesclagem < 2 Then
                MsgBox("Para Mesclagem deve ser Selecionado Duas ou Mais Pré-Vendas!", _
                       MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If dgv_Nova_PreVenda.RowCount <= 0 Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Gerando Nova Pré-Venda."
            Application.DoEvents()

            '----------------------------------------------------------------------
            'verifica início de nova transação
            If Not Transacao_Iniciar(Me) Then Exit Sub
            '----------------------------------------------------------------------

            Dim cd_pre_venda_nova As String

            ' Inserts the header and takes its generated key as a string, which the item inserts,
            ' the message and the import form use. The vendor comes from txt_Vendedor, filled by
            ' the last double-click; an empty box makes CLng raise and the transaction is
            ' cancelled. Carteira, payment form and status are fixed at 1, and DT_EMISSAO is the
            ' server date formatted as yyMMdd.
            cd_pre_venda_nova =
            RepositorioBaseEmpresarial.ObterInstancia.Inserir(
            "INSERT INTO DBO.TBL_PDV_PRE_VENDA" &
            "(CD_VENDEDOR              ,       " & _
            "CD_USUARIO,              " & _
            "CD_USUARIOAT,          " & _
            "CD_IMPRESSORA,                   " & _
            "CD_CLIENTE, " & _
            "CD_CARTEIRA, " & _
            "CD_FORMA_PAGAMENTO, " & _
            "CD_STATUS,         " & _
            "DT_EMISSAO,                                        " & _
            "DT_CADASTRO, " & _
            "DT_ATUALIZACAO, " & _
            "DS_OBSERVACOES,          " & _
            "CD_EMPRESA,            " & _
            "CD_FILIAL)" & _
            "VALUES" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  (" & CLng(txt_Vendedor.Text) & " ," & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Cd_Impressora & " ," & txt_Entidade.Text & ",           1,                  1,        1,    '" & Format(Busca_DataHora_Servidor(1), "yyMMdd") & "', GETDATE(),   GETDATE(),     'Pre-Venda Mesclada', " & Codigo_Empresa & ", " & Codigo_Filial &
            ")")

            ' Items are renumbered from 1 across all staged rows, whatever their source. For
            ' example, source A with items 1 and 2 and source B with item 1 become items 1, 2 and
            ' 3.
            Dim Cd_item As Long = 0
            Dim cd_pre_venda As Long

            Dim Tb_Recordset_New_PreVenda_info As New ADODB.Recordset, sql As String
            With Tb_Recordset_New_PreVenda_info
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                ' The query has no ORDER BY, so the new item numbers follow the order in which the
                ' server returns the staging rows.
                sql = "SELECT CD_ID, CD_PRE_VENDA FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WHERE CD_USUARIO = " & Codigo_Usuario
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Recordset_New_PreVenda_info, sql)
                sql = String.Empty

                If .RecordCount > 0 Then
                    cd_pre_venda = 0
                    ' The global Cd_Pre_Venda_Mesclada collects source codes, each followed by a
                    ' semicolon.
                    Cd_Pre_Venda_Mesclada = ""

                    Do While Not .EOF

                        ' This runs once per staged item, so a source with three items gets the
                        ' same update three times with the same end result; afterwards the base
                        ' search filter hides it.
                        CnBanco.Execute("UPDATE DBO.TBL_PDV_PRE_VENDA SET X_PRE_VENDA_MESCLADA = 1 WHERE CD_PRE_VENDA = " & .Fields("CD_PRE_VENDA").Value)

                        ' se for gerado apenas um pre-venda novamente, ou seja 2 pre-vendas num mesmo rateio,
                        If cd_pre_venda <> .Fields("CD_PRE_VENDA").Value Then
                            Cd_Pre_Venda_Mesclada = Cd_Pre_Venda_Mesclada & .Fields("CD_PRE_VENDA").Value & ";"
                        End If

                        Cd_item = Cd_item + 1

                        ' Copies exactly one staging row, addressed by CD_ID, under the new key
                        ' and the running item number. CD_USUARIO fills both user columns.
                        ' X_CANCELADO is copied as well, so items cancelled in the grid reach the
                        ' new pre-sale flagged rather than left out.
                        CnBanco.Execute("INSERT INTO DBO.TBL_PDV_PRE_VENDA_ITENS" &
                        "(CD_PRE_VENDA,          " & _
                        "CD_ITEM,     " & _
                        "CD_PRODUTO, " & _
                        "CD_TABELA_PRECO, " & _
                        "CD_USUARIO, " & _
                        "CD_USUARIOAT, " & _
                        "DT_CADASTRO, " & _
                        "DT_ATUALIZACAO, " & _
                        "NR_QUANTIDADE, " & _
                        "VL_UNITARIO, " & _
                        "VL_TOTAL, " & _
                        "PR_DESCONTO, " & _
                        "VL_DESCONTO, " & _
                        "PR_ACRESCIMO, " & _
                        "VL_ACRESCIMO, " & _
                        "X_CANCELADO)" & _
                        "SELECT" & vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "        " & cd_pre_venda_nova & ", " & Cd_item & ", " & _
                        "CD_PRODUTO, " & _
                        "CD_TABELA_PRECO, " & _
                        "CD_USUARIO, " & _
                        "CD_USUARIO, " & _
                        "GETDATE(),    " & _
                        "GETDATE(),       " & _
                        "NR_QUANTIDADE, " & _
                        "VL_UNITARIO, " & _
                        "VL_TOTAL, " & _
                        "PR_DESCONTO, " & _
                        "VL_DESCONTO, " & _
                        "PR_ACRESCIMO, " & _
                        "VL_ACRESCIMO, " & _
                        "X_CANCELADO " & _
                        "FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WHERE CD_ID = " & .Fields("CD_ID").Value)

                        ' Remembered so that the next row can tell whether its source code is new.
                        cd_pre_venda = .Fields("CD_PRE_VENDA").Value

                        .MoveNext()

                    Loop

                End If

                .Close()

            End With
            Tb_Recordset_New_PreVenda_info = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' The staging rows are deleted before the commit, so they are removed only if the new
            ' pre-sale is committed too.
            CnBanco.Execute("DELETE FROM DBO.TMP_PDV_PRE_VENDA_MESCLADA WHERE CD_USUARIO = " & Codigo_Usuario)

            ' finaliza a transação atual
            If Not Transacao_Finalizar(Me) Then Exit Sub

            MsgBox("Nova Pré-Venda Gerada Com Sucesso. Código Gerado: " & cd_pre_venda_nova, _
                                      MsgBoxStyle.Information, My.Application.Info.Title)

            ' Closing does not stop this method, so the new code is still handed to the import
            ' form's code box after the form closes.
            Me.Close()

            frm_Importar_Pre_Venda.txt_Codigo.Text = cd_pre_venda_nova

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' The rollback has its own Try, so a failure while cancelling cannot hide the original
            ' error reported next.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try

            Trata_Erros(ex.Message & vbCrLf & _
                  "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Stages the current pre-sale. It first loads that pre-sale's vendor into txt_Vendedor and its
    ''' label, so the vendor on the merged header is the one from the last pre-sale picked. A
    ''' pre-sale already present in staging is refused, and Nr_Mesclagem is left unchanged.
    ''' </summary>
    Private Sub dgv_PreVenda_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgv_PreVenda.DoubleClick
        Try

            If dgv_PreVenda.RowCount <= 0 Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Gerando."
            Application.DoEvents()

            Dim nr_pre_venda As String

            ' This WHERE fragment is reused for the vendor lookup and for the item copy below.
            nr_pre_venda = "CD_PRE_VENDA = " & dgv_PreVenda.CurrentRow.Cells("CD_PRE_VENDA").Value

            txt_Vendedor.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_VENDEDOR", "TBL_PDV_PRE_VENDA", nr_pre_venda, "", "", False)
            lbl_Vendedor.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ENTIDADE", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Vendedor.Text, "", "", False)

            ' no duplo click eu verifico se a pré-venda já está selecionada para a nova pre-venda
            ' caso esteja eu não processo, caso contrario
            ' adiciono os itens na tabela temporária
            frm_Principal.st_Status.Text = "Aguarde... Verificando Pré-Venda já foi Selecionada."
            Application.DoEvents()
            ' The count filters by pre-sale code only, not by CD_USUARIO, so a pre-sale staged by
            ' any user is refused here.
            If Busca_Count("TMP_PDV_PRE_VENDA_MESCLADA", "CD_PRE_VENDA = " & dgv_PreVenda.CurrentRow.Cells("CD_PRE_VENDA").Value) > 0 Then
                MsgBox("PRÉ-VENDA JÁ SELECIONADA PARA MESCLAGEM!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Copies every item of the chosen pre-sale from the items view into staging under the
            ' current user, cancelled items included with their flag. CD_ID is not supplied here;
            ' btn_Ratear_Click later reads it to address each staged row.
            CnBanco.Execute("INSERT INTO dbo.TMP_PDV_PRE_VENDA_MESCLADA" & _
                    "(CD_PRE_VENDA,     " & _
                    "CD_USUARIO,         " & _
                    "CD_ITEM, " & _
                    "CD_PRODUTO, " & _
                    "CD_TABELA_PRECO, " & _
                    "NR_QUANTIDADE, " & _
                    "VL_UNITARIO, " & _
                    "VL_TOTAL, " & _
                    "PR_DESCONTO, " & _
                    "VL_DESCONTO, " & _
                    "PR_ACRESCIMO, " & _
                    "VL_ACRESCIMO, " & _
                    "X_CANCELADO, " & _
                    "DS_PRODUTO)" & _
                    "SELECT                                     " & _
                                            "CD_PRE_VENDA, " & Codigo_Usuario & ", " & _
                                            "CD_ITEM, " & _
                                            "CD_PRODUTO, " & _
                                            "CD_TABELA_PRECO, " & _
                                            "NR_QUANTIDADE, " & _
                                            "VL_UNITARIO, " & _
                                            "VL_TOTAL, " & _
                                            "PR_DESCONTO, " & _
                                            "VL_DESCONTO, " & _
                                            "PR_ACRESCIMO, " & _
                                            "VL_ACRESCIMO, " & _
                                            "X_CANCELADO, " & _
                                            "DS_PRODUTO FROM DBO.SEL_PDV_PRE_VENDA_ITENS WHERE " & nr_pre_venda)

            Carrega_Grid_Novas_PreVendas()

            ' The counter rises after the insert even if the reload above failed, because
            ' Carrega_Grid_Novas_PreVendas handles its own errors and does not rethrow.
            Nr_Mesclagem = Nr_Mesclagem + 1

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                            "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every selection change, including while a new list is bound. With no current row,
    ''' CD_PRE_VENDA = 0 returns an empty item list. Cells(0) is CD_PRE_VENDA by designer order.
    ''' </summary>
    Private Sub Pesquisar_Itens_PreVenda()
        Try

            ' The caller name is filled from frm_Nome only when it is empty, so an existing value
            ' is kept.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            '----------------------------------------------------------------------------------------------------
            'Realiza Pesquisa dos Itens da Pré-Venda
            '----------------------------------------------------------------------------------------------------
            Dim Ds_Itens_Produtos As New DataSet
            Dim Bs_Itens_Produtos As New BindingSource
            Dim sql As String
            Dim Filtro As String
            Dim Dt_Adapter As OleDbDataAdapter

            ' The grid is unbound before the query, so a failed fill leaves it empty instead of
            ' showing the previous pre-sale's items.
            dgv_PreVenda_Itens.DataSource = Nothing

            If dgv_PreVenda.CurrentRow Is Nothing Then
                Filtro = "(CD_PRE_VENDA = 0)"
            Else
                Filtro = "(CD_PRE_VENDA = " & dgv_PreVenda.CurrentRow.Cells(0).Value & ")"
            End If

            ' The aliases CD_PRE_VENDA_ITEM and VL_TOTAL_ITEM keep these names apart from the
            ' staging grid's CD_PRE_VENDA_ORIGEM and VL_TOTAL_ITEM_NOVA, and items are listed in
            ' item order.
            sql = "SELECT CD_PRE_VENDA AS CD_PRE_VENDA_ITEM, CD_ITEM, CD_PRODUTO, DS_PRODUTO, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL AS VL_TOTAL_ITEM, VL_DESCONTO, PR_DESCONTO, PR_ACRESCIMO, VL_ACRESCIMO " & _
                  "FROM DBO.SEL_PDV_PRE_VENDA_ITENS WITH (NOLOCK) " & _
                  "WHERE (" & Filtro & ") ORDER BY CD_ITEM"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."
            Loading_Inicia()

            Dt_Adapter = New OleDbDataAdapter(sql, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Itens_Produtos, "SEL_PDV_PRE_VENDA_ITENS")
            Bs_Itens_Produtos.DataSource = Ds_Itens_Produtos
            Bs_Itens_Produtos.DataMember = Ds_Itens_Produtos.Tables("SEL_PDV_PRE_VENDA_ITENS").TableName

            nav_Bar.BindingSource = Bs_Itens_Produtos
            dgv_PreVenda_Itens.DataSource = Bs_Itens_Produtos

            Loading_Fim()

            Filtro = String.Empty
            sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor.GotFocus
        Try
            ComFocus(txt_Vendedor, "Código do Cliente.", 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor.LostFocus
        Try
            SemFocus(txt_Vendedor, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Vendedor_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only entities flagged as vendors, with extra filter text from
    ''' Get_Filtro_Entidade_Filial added to the WHERE clause. An unknown code clears the name label,
    ''' sets the error and cancels. A non-numeric value passes and clears the label, which later
    ''' makes the merge header's CLng on the vendor box raise.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor.Validating
        Try
            If txt_Vendedor.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Vendedor.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()
                '-----------------------------------------------------------------
                'Pesquisa Codigo da Entidade
                Dim TbFornecedor As New ADODB.Recordset, SqlPesqFornecedor As String
                With TbFornecedor
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    SqlPesqFornecedor = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE X_VENDEDOR = 1 AND CD_ENTIDADE = " & txt_Vendedor.Text & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbFornecedor, SqlPesqFornecedor)
                    SqlPesqFornecedor = String.Empty
                    '-----------------------------------------------------------------

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        lbl_Vendedor.Text = ""
                        e.Cancel = True
                    Else
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    End If

                    .Close()

                End With
                TbFornecedor = Nothing

                frm_Principal.st_Status.Text = "Pronto."

            Else
                lbl_Vendedor.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The "_Vendedor" suffix on frm_Nome lets the shared lookup form tell a vendor lookup from the
    ''' client lookup started by this same form.
    ''' </summary>
    Private Sub btn_Vendedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Vendedor.Click
        Try
            frm_Nome = Me.Name & "_Vendedor"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Mesclar_DAV")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Ignores header clicks, where an index is -1, and acts only on the X_CANCELADO column, using
    ''' CurrentRow for the row. After confirmation, it flags the staged item by source pre-sale and
    ''' item number, which points to one staged row because a pre-sale can be staged only once. The
    ''' row is painted directly instead of reloaded, there is no path here to undo the cancel, and
    ''' Nr_Mesclagem does not change.
    ''' </summary>
    Private Sub dgv_Nova_PreVenda_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_Nova_PreVenda.CellContentClick
        Try
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub

            If dgv_Nova_PreVenda.Columns(e.ColumnIndex).Name = "X_CANCELADO" Then

                If MsgBox("Confirma Cancelar Item: " & dgv_Nova_PreVenda.CurrentRow.Cells("DS_PRODUTO_NOVA_PRE_VENDA").Value & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                frm_Principal.st_Status.Text = "Aguarde... Excluindo Referência."
                Application.DoEvents()

                CnBanco.Execute("UPDATE DBO.TMP_PDV_PRE_VENDA_MESCLADA SET X_CANCELADO = 1 WHERE CD_PRE_VENDA = " & dgv_Nova_PreVenda.CurrentRow.Cells("CD_PRE_VENDA_ORIGEM").Value & " AND CD_ITEM = " & dgv_Nova_PreVenda.CurrentRow.Cells("CD_ITEM").Value)

                dgv_Nova_PreVenda.CurrentRow.DefaultCellStyle.BackColor = Color.MistyRose

            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & _
                        "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every selection change runs a new item query, including changes caused by rebinding the
    ''' search grid.
    ''' </summary>
    Private Sub dgv_PreVenda_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgv_PreVenda.SelectionChanged
        Pesquisar_Itens_PreVenda()
    End Sub
End Class
