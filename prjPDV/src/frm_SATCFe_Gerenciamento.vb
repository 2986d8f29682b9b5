' Searches the launches in the view SEL_PDV_PESQUISA_NFCE by status, date, number, customer and
' type, shows them in a grid, and starts actions on chosen rows: transmit, consult, cancel,
' delete, open the XML and reprint. Load prepares the form; Shown then checks x_Pendentes, and
' that box's CheckedChanged handler sets which action columns show and runs Carrega_Grid. Most
' later actions that change data also end by calling Carrega_Grid. The search, print, information
' and exit buttons send their function key, so KeyDown is where those actions run. Other forms get
' their work through the shared frm_Nome or frm_Chamou, set before they open, and batch
' transmission passes CD_PDV values through the public listaCupomTransmissao.
Imports BemaFiscal
Imports System.Management


''' <summary>
''' Holds the search state that is reused across searches and the list handed to the batch transmit
''' form.
''' </summary>
Public Class frm_SATCFe_Gerenciamento
    ''' <summary>
    ''' Kept at form level and opened once, in Get_Permissao_User_OLD, on the shared connection
    ''' CnBanco.
    ''' </summary>
    Dim TbPermissoes As New ADODB.RecordSet
    ''' <summary>
    ''' Ds_Pesquisa and Bs_Pesquisa live as long as the form. Each search clears and refills the
    ''' same DataSet and rebinds the same BindingSource, so the grid and the navigator keep one data
    ''' source.
    ''' </summary>
    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource
    ''' <summary>
    ''' A new adapter is created on every search. It is built from CnBanco's connection string, not
    ''' from the ADODB connection object.
    ''' </summary>
    Dim Dt_Adapter As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Icon for the BTN_XML column. Load reads it from an embedded resource, the close handler
    ''' drops it, and CellFormatting assigns it to each cell of that column.
    ''' </summary>
    Dim img_Xml As Image

    ''' <summary>
    ''' False while Carrega_Grid fills the grid; True once the fill and the empty-result check are
    ''' done.
    ''' </summary>
    Dim X_Pesquisou As Boolean = False

    ''' <summary>
    ''' Public so another form can read it. btnTransmitirTodas fills it with the CD_PDV of each grid
    ''' row before opening the batch transmit form, and the single-row transmit path empties it
    ''' first.
    ''' </summary>
    Public listaCupomTransmissao As New List(Of Integer)

    ''' <summary>
    ''' Reads the current user's permission row for this form, found by the form's Name and
    ''' Codigo_Usuario. If X_INCLUIR, X_EXCLUIR and X_ALTERAR are all False, a read-only suffix is
    ''' added to the title. Nothing else on the form is disabled here. If no row comes back, reading
    ''' Fields fails, the Catch hands the message to Trata_Erros, and the title stays as it was.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try
            ' DoEvents lets the status bar repaint before the query blocks the UI thread. The same
            ' pair appears before each slow step in this form.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = CnBanco
                ' CursorLocation 3 is the ADO client-side cursor, which gives a usable
                ' RecordCount. The other recordsets in this form use the same setting.
                .CursorLocation = 3

                Dim SQL As String = ""

                SQL = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"

                Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbPermissoes, SQL)

                SQL = String.Empty

                ' Only the first returned row is checked. Example: flags False, False, True leave
                ' the title unchanged, while all three False append the suffix.
                If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And _
                    TbPermissoes.Fields("X_ALTERAR").Value = False Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Gives the navigator and each toolbar button an icon from frm_Principal.img_Menus by fixed
    ''' index, so the result depends on that list's order. An index outside the list raises an
    ''' error, and the buttons after it get no image.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            nav_Bar.ImageList = frm_Principal.img_Menus

            With btn_Pesquisar
                .Image = frm_Principal.img_Menus.Images.Item(3)
            End With

            With btn_Imprimir
                .Image = frm_Principal.img_Menus.Images.Item(4)
            End With

            With btn_Ajuda
                .Image = frm_Principal.img_Menus.Images.Item(7)
            End With

            With btn_Informacao
                .Image = frm_Principal.img_Menus.Images.Item(8)
            End With

            With btn_Sair
                .Image = frm_Principal.img_Menus.Images.Item(9)
            End With

            With btn_Executar
                .Image = frm_Principal.img_Menus.Images.Item(20)
            End With

            With btn_Todos
                .Image = frm_Principal.img_Menus.Images.Item(58)
            End With

            With btn_Nenhum
                .Image = frm_Principal.img_Menus.Images.Item(17)
            End With

            '---------------------------------------------------------------------
            With btnTransmitirTodas
                .Image = frm_Principal.img_Menus.Images.Item(11)
            End With
            '---------------------------------------------------------------------

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reprints the document of the grid's current row, but only when its CD_STATUS_NFE_RETORNO is
    ''' 6000 or 7000, the same codes the Autorizadas and Canceladas filters use. Both branches build
    ''' the same options from the status, NR_TIPO_NFE and NR_CHAVE_NFE and pass them, with CD_PDV,
    ''' to Relatorio_DANFE_SATCFe. They differ only in the tag put in frm_Chamou. Any other status,
    ''' or a null one, gets a message and nothing is printed.
    ''' </summary>
    Private Sub Relatorio()
        Try
            ' A null status is turned away with its own message before any comparison with the two
            ' codes.
            If Not IsDBNull(dgv_Pesquisa.CurrentRow.Cells("CD_STATUS_NFE_RETORNO").Value) Then
                If dgv_Pesquisa.CurrentRow.Cells("CD_STATUS_NFE_RETORNO").Value = "6000" Then
                    ' frm_Chamou is set before the report call. It tags the call with this form's
                    ' name plus a suffix that differs between 6000 and 7000.
                    frm_Chamou = Me.Name & "_Reimpressao_Cupom_CFeSAT"

                    Dim opcoesDanfe As New Opcoes_Danfe(
                        dgv_Pesquisa.CurrentRow.Cells("CD_STATUS_NFE_RETORNO").Value,
                        dgv_Pesquisa.CurrentRow.Cells("NR_TIPO_NFE").Value,
                        dgv_Pesquisa.CurrentRow.Cells("NR_CHAVE_NFE").Value,
                        0)

                    Relatorio_DANFE_SATCFe(Me, dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value, opcoesDanfe)

                ElseIf dgv_Pesquisa.CurrentRow.Cells("CD_STATUS_NFE_RETORNO").Value = "7000" Then
                    frm_Chamou = Me.Name & "_Reimpressao_Cancelamento_CFeSAT"

                    Dim opcoesDanfe As New Opcoes_Danfe(
                        dgv_Pesquisa.CurrentRow.Cells("CD_STATUS_NFE_RETORNO").Value,
                        dgv_Pesquisa.CurrentRow.Cells("NR_TIPO_NFE").Value,
                        dgv_Pesquisa.CurrentRow.Cells("NR_CHAVE_NFE").Value,
                        0)

                    Relatorio_DANFE_SATCFe(Me, dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value, opcoesDanfe)

                Else
                    MsgBox("IMPRESSÃO NÃO PERMITIDA!" & vbNewLine & _
                           "CF-E DEVE ESTAR COM STATUS DE RETORNO AUTORIZADO/CANCELADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            Else
                MsgBox("IMPRESSÃO NÃO PERMITIDA" & vbNewLine & _
                       "CF-E NÃO CONTÉM STATUS DE RETORNO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                     "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a WHERE clause from the filters on screen, runs it against the view
    ''' SEL_PDV_PESQUISA_NFCE, and binds the result to the grid and the navigator. Each filter is
    ''' appended with AND, so filters only narrow the result. If two status boxes were checked at
    ''' once, their conditions would combine; for example, 6000 and 7000 together match no row.
    ''' </summary>
    Private Sub Carrega_Grid()
        Try
            Dim X_Filtro As String = ""
            Dim X_Sql As String = ""

            ' The base filter depends on the printer model. For ModeloImpressora.MfeCfe it limits
            ' rows to this printer, company and branch: printer 3, company 1 and branch 2 give
            ' (CD_IMPRESSORA = 3) AND (NR_CUPOM_FISCAL > 0) AND (CD_EMPRESA = 1) AND (CD_FILIAL =
            ' 2). Any other model filters on DS_ESPECIE_NF = 'SAT' and adds no printer, company or
            ' branch condition.
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                X_Filtro = $"(CD_IMPRESSORA = {Nr_Codigo_Impressora_PDV}) AND (NR_CUPOM_FISCAL > 0) AND (CD_EMPRESA = {Codigo_Empresa}) AND (CD_FILIAL = {Codigo_Filial})"
            Else
                X_Filtro = "(DS_ESPECIE_NF = 'SAT') AND (CD_PDV > 0) AND (NR_CUPOM_FISCAL > 0)"
            End If

            If x_Autorizadas.Checked = True Then
                X_Filtro = X_Filtro & " AND (CD_STATUS_NFE_RETORNO = 6000) "
            End If
            If x_Canceladas.Checked = True Then
                X_Filtro = X_Filtro & " AND (CD_STATUS_NFE_RETORNO = 7000)"
            End If

            ' Pending means the row has neither a key nor a return status yet.
            If x_Pendentes.Checked = True Then
                X_Filtro = X_Filtro & " AND (NR_CHAVE_NFE IS NULL) AND (CD_STATUS_NFE_RETORNO IS NULL)"
            End If

            ' In SQL, a comparison with NULL is never true, so rows with a NULL
            ' CD_STATUS_NFE_RETORNO are left out of this filter.
            If x_Rejeitada.Checked = True Then
                X_Filtro = X_Filtro & " AND (CD_STATUS_NFE_RETORNO <> 6000 AND CD_STATUS_NFE_RETORNO <> 7000)"
            End If

            ' The date filter is added only when both the initial and the final date are dates.
            If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then
                ' Equal dates cover that whole day, from its start up to the next day. Different dates
                ' use BETWEEN on both days. Both are formatted as yyyy-MM-dd, so the Windows date
                ' format does not reach the SQL text.
                If txt_DtFinal.Text.Equals(txt_DtInicial.Text) Then
                    X_Filtro = X_Filtro & " AND (DT_LANCAMENTO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND DT_LANCAMENTO < DATEADD(DAY, 1, CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)))"
                Else
                    X_Filtro = X_Filtro & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                End If
            End If

            ' The range is added only when the final number box has text. Val reads the leading
            ' number of each box, so an empty initial box becomes 0. Initial empty and final 150
            ' give BETWEEN 0 AND 150; initial 120 and final 150 give BETWEEN 120 AND 150. The
            ' initial box's Validating copies its value into the final box, so typing only the
            ' initial number searches that one number.
            If Not Trim(txt_NrDocumento_Final.Text) = "" Then
                X_Filtro = X_Filtro & " AND (NR_CUPOM_FISCAL BETWEEN " & CLng(Val(txt_NrDocumento_Inicial.Text)) & " AND " & CLng(Val(txt_NrDocumento_Final.Text)) & ")"
            End If

            ' The customer and type conditions are added only when their boxes hold numbers, and
            ' the text goes into the SQL as typed. A blank box adds no condition.
            If IsNumeric(txt_Entidade.Text) Then
                X_Filtro = X_Filtro & " AND (CD_CLIENTE  = " & txt_Entidade.Text & ")"
            End If

            If IsNumeric(txt_Tipo_CFeSAT.Text) Then
                X_Filtro = X_Filtro & " AND (NR_TIPO_NFE = " & txt_Tipo_CFeSAT.Text & ")"
            End If

            ' The whole filter sits inside one pair of parentheses, and rows are ordered by CD_PDV
            ' descending, so the highest CD_PDV is on top.
            X_Sql = "SELECT * FROM DBO.SEL_PDV_PESQUISA_NFCE WHERE (" & X_Filtro & ") ORDER BY CD_PDV DESC"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Loading_Inicia()

            X_Pesquisou = False

            ' Fill adds to an existing table of the same name. Clearing first keeps the previous
            ' search's rows from mixing with the new ones.
            Ds_Pesquisa.Clear()

            ' The adapter opens and closes its own OleDb connection from the connection string for
            ' the Fill.
            Dt_Adapter = New OleDb.OleDbDataAdapter(X_Sql, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Pesquisa, "DBO.SEL_PDV_PESQUISA_NFCE")

            Bs_Pesquisa.DataSource = Ds_Pesquisa
            ' The DataMember must be the same table name used in the Fill above.
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("DBO.SEL_PDV_PESQUISA_NFCE").TableName

            nav_Bar.BindingSource = Bs_Pesquisa
            dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' This overrides the X_CONSULTA visibility that the status box handlers set before
            ' calling here. For MfeCfe and SatCfe printers, the consult column is hidden after
            ' each search.
            If Codigo_Modelo_Impressora <> ModeloImpressora.MfeCfe AndAlso Codigo_Modelo_Impressora <> ModeloImpressora.SatCfe Then
                X_CONSULTA.Visible = True
            Else
                X_CONSULTA.Visible = False
            End If

            ' An empty result only shows a message. The previous rows were already cleared, so the
            ' grid stays empty.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & _
                       "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            X_Pesquisou = True

            Loading_Fim()

            ' Moves the binding back to the first row, which is the highest CD_PDV given the
            ' ordering.
            Bs_Pesquisa.MoveFirst()

            X_Filtro = String.Empty
            X_Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets header alignment for the designer-defined columns by name, then turns off
    ''' AutoGenerateColumns. Without that, binding Bs_Pesquisa in Carrega_Grid would add a column
    ''' for each field of the view. Every name must exist in the grid: a missing one raises an
    ''' error, the lines after it are skipped, and Trata_Erros reports it.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns("CD_PDV").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_CUPOM_FISCAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_STATUS_NFE_RETORNO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_STATUS_NFE_RETORNO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("NR_CHAVE_NFE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("VL_TOTAL_CUPOM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("X_GERAR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_TRANSMITIR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_CANCELAR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_CONSULTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("X_EXCLUIR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Libera_Form is called with the form before the image reference is dropped.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Libera_Form(Me)

            img_Xml = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the function keys held in the shared Cd_ variables; the toolbar buttons reach it
    ''' through SendKeys. Each branch requires Shift to be up. The information and print branches
    ''' return at once. The search and exit branches do not, so the later checks still run for the
    ''' same key; that has an effect only if two key codes are equal.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Pesquisar And e.Shift = 0 Then
                e.Handled = False

                Carrega_Grid()
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                e.Handled = False

                Informacao_Tabelas(Me, "", "")

                Exit Sub
            End If

            If e.KeyCode = Cd_Imprimir And e.Shift = 0 Then
                e.Handled = False

                Relatorio()

                Exit Sub
            End If

            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False

                Me.Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enter_Tab receives every key press of the form.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the search key so that KeyDown runs Carrega_Grid, giving the mouse and the keyboard
    ''' one code path. Busca_Descricao_Tecla turns the key code into the SendKeys name, which is
    ''' wrapped in braces here.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same routing as btn_Pesquisar, with the print key; KeyDown sends it to Relatorio.
    ''' </summary>
    Private Sub btn_Imprimir_Click(sender As System.Object, e As System.EventArgs) Handles btn_Imprimir.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Imprimir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As System.Object, e As System.EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same routing, with the information key; KeyDown calls Informacao_Tabelas.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As System.Object, e As System.EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same routing, with the exit key; KeyDown closes the form.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form in a fixed order inside one Try: permissions and title, toolbar hints and
    ''' icons, saved settings, focus helpers, column headers, the XML icon, and both dates set to
    ''' Dt_Servidor_Login. An exception stops the remaining steps. The grid is not loaded here.
    ''' Shown loads it after Load, by which time img_Xml exists for CellFormatting.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            Get_Permissao_User_OLD()

            Dicas_BarraMenu(Me, nav_Bar)

            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            Alinha_Header()

            ' The resource name must match the embedded resource in the prj_PDV assembly exactly.
            img_Xml = New Bitmap(GetEmbeddedResourceStream("prj_PDV.xml.png"))

            ' Starting both dates on the same day makes the first search use the single-day branch
            ' of the date filter in Carrega_Grid.
            txt_DtInicial.Text = Dt_Servidor_Login
            txt_DtFinal.Text = Dt_Servidor_Login

            ' Resets the shared Cd_Pdv_Recarregar_Venda to 0 each time this form loads.
            Cd_Pdv_Recarregar_Venda = 0
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each filter box calls ComFocus with its help text when it gains focus and SemFocus when it
    ''' loses it.
    ''' </summary>
    Private Sub txt_Entidade_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Entidade.GotFocus
        ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Entidade.LostFocus
        SemFocus(txt_Entidade, 1)
    End Sub

    ''' <summary>
    ''' The typed character is replaced by what NumerosP returns for its code, so NumerosP alone
    ''' decides which keys get through. The date boxes use Numeros instead.
    ''' </summary>
    Private Sub txt_Entidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The key in Cd_Campo_Pesq opens the entity search, the same as clicking btn_Entidade.
    ''' </summary>
    Private Sub txt_Entidade_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Entidade_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a numeric code in TBL_ENTIDADES and shows its description. An unknown code sets the
    ''' error provider and cancels validation, which keeps focus in the box. A non-numeric or blank
    ''' value clears the label and the error. Text equal to txt_DescCampo skips all of this. The
    ''' grid filter later uses the same number against CD_CLIENTE.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If txt_Entidade.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Entidade.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()

                Dim Rs As New ADODB.RecordSet
                Dim X_Ent As String

                With Rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    X_Ent = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Entidade.Text

                    Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rs, X_Ent)

                    X_Ent = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhuma Entidade com este Código.")
                        e.Cancel = True
                    Else
                        ' Only the first row's description is shown.
                        lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                    End If

                    .Close()

                    Rs = Nothing
                End With
            Else
                lbl_Entidade.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Stores this form's name in the shared frm_Nome, then opens frm_PesqEntidades through
    ''' Centra_Pesquisa.
    ''' </summary>
    Private Sub btn_Entidade_Click(sender As Object, e As System.EventArgs) Handles btn_Entidade.Click
        Try
            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Checks the final date. A bad format cancels validation, so focus stays in the box. A date
    ''' before the initial one shows an error but does not cancel, so focus can still leave. A blank
    ''' box takes the initial date's text, so leaving it empty searches a single day.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Not Trim(txt_DtFinal.Text) = "" Then
                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' IsDate on the initial box guards the CDate call. When the initial box is
                    ' blank, no comparison is made and both error marks are cleared.
                    If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")
                        Exit Sub
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                        Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    End If
                End If
            Else
                If Not IsDate(txt_DtFinal.Text) Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A valid initial date overwrites the final date with the same value, so changing the start
    ''' resets the range to one day. Clearing the initial date also clears the final one, which
    ''' turns the date filter off in Carrega_Grid. Both error marks are then cleared, unless the
    ''' format check failed and validation was cancelled first.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Not Trim(txt_DtInicial.Text) = "" Then
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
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
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Inicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ComFocus(txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(txt_NrDocumento_Inicial, 1)
    End Sub

    ''' <summary>
    ''' Copies the initial number into the final box unless the text equals txt_DescCampo. Example:
    ''' typing 150 here sets the final box to 150, so the search is BETWEEN 150 AND 150 until the
    ''' final box is edited.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        If txt_NrDocumento_Inicial.Text = txt_DescCampo Then
            Exit Sub
        End If

        txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(sender As Object, e As System.EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(txt_NrDocumento_Final, 1)
    End Sub

    ''' <summary>
    ''' Sets X_GERAR to 1 through the view for every row of the current user (CD_USUARIO =
    ''' Codigo_Usuario), not only the rows shown. The grid is then reloaded so the marks match the
    ''' database.
    ''' </summary>
    Private Sub btn_Todos_Click(sender As System.Object, e As System.EventArgs) Handles btn_Todos.Click
        Try
            frm_Principal.st_Status.Text = "Aguarde... Marcado Dados."
            Application.DoEvents()

            CnBanco.Execute("UPDATE DBO.SEL_PDV_PESQUISA_NFCE SET X_GERAR = 1 WHERE CD_USUARIO = " & Codigo_Usuario)

            Carrega_Grid()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btn_Todos_Click, with X_GERAR set to 0.
    ''' </summary>
    Private Sub btn_Nenhum_Click(sender As System.Object, e As System.EventArgs) Handles btn_Nenhum.Click
        Try
            frm_Principal.st_Status.Text = "Aguarde... Desmarcando Dados."
            Application.DoEvents()

            CnBanco.Execute("UPDATE DBO.SEL_PDV_PESQUISA_NFCE SET X_GERAR = 0 WHERE CD_USUARIO = " & Codigo_Usuario)

            Carrega_Grid()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the action of the clicked column for that row. Transmit, consult and cancel pass the
    ''' work to other forms, tagged through frm_Nome or frm_Chamou. Delete and the local cancel
    ''' change the database here. The XML column opens the stored XML. Most branches end with
    ''' Carrega_Grid so the grid shows the new status.
    ''' </summary>
    Private Sub dgv_Pesquisa_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_Pesquisa.CellContentClick
        Try

            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_TRANSMITIR" Then
                ' Empties the public list filled by btnTransmitirTodas before the single-row
                ' transmit form opens.
                listaCupomTransmissao.Clear()

                frm_Nome = Me.Name & "_Transmitir"

                Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)

                ' Reloads after the call returns, picking up any status written in the meantime.
                Carrega_Grid()

            ElseIf dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_CONSULTA" Then
                frm_Nome = Me.Name & "_Consultar"

                Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)

                Carrega_Grid()
            ElseIf dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_EXCLUIR" Then

                ' Deletion is allowed only for rows whose CD_STATUS is 4. After a Yes,
                ' Excluir_Lancamento removes the launch in one transaction. If it throws, the
                ' Catch below reports the error, and the success message and the reload are
                ' skipped.
                If dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_STATUS").Value = 4 Then
                    If MsgBox("CONFIRMA A EXCLUSÃO DO LANÇAMENTO " & dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value & " ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then

                        Excluir_Lancamento(dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value)

                        MsgBox("Documento excluído com sucesso!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        Carrega_Grid()
                    End If
                Else
                    MsgBox("Para exclusão, o documento deve estar cancelado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

            ElseIf dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_CANCELAR" Then
                ' There are three cancel paths. For the MfeCfe model, and for any row that already
                ' has an NR_CHAVE_NFE, the transmit form opens with the _Cancelar tag. A row
                ' without a key is cancelled only in the database, after credit authorization.
                If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                    Funcoes.retornarValorConsulta(Of DateTime)($"SELECT HR_LANCAMENTO FROM TBL_PDV WHERE CD_PDV = {dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value}", DateTime.Now, False)

                    frm_Nome = Me.Name & "_Cancelar"

                    Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)
                ElseIf Not IsDBNull(dgv_Pesquisa.Rows(e.RowIndex).Cells("NR_CHAVE_NFE").Value) Then
                    frm_Nome = Me.Name & "_Cancelar"

                    Centra_Pesquisa_Sem_Maximizar(frm_SATCFe_Transmitir)
                Else
                    frm_Chamou = Me.Name & "_Cancelar_Cupom"

                    ' frm_Autoriza_Credito opens with the _Cancelar_Cupom tag, and its result is
                    ' read from the shared X_Autorizou_Credito. On False the handler leaves before
                    ' any change and also skips the reload.
                    Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

                    If X_Autorizou_Credito = False Then
                        Exit Sub
                    End If


                    ' CANCELAR ITENS VÍNCULADOS AO CUPOM
                    Cancelar_Dados_Vinculados_Cupom(dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value, Me, False)

                    ' CANCELAR FINANCEIRO
                    Cancelar_Financeiro_Cupom(dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value, Me)

                    ' CANCELAR ESTOQUE
                    Cancelar_Estoque(dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value, Me)


                    '  EXCLUI O LANÇAMENTO DO CONTROLE DE CRÉDITO
                    frm_Principal.st_Status.Text = "Aguarde... Excluindo Lançamento Limite Crédito."
                    Application.DoEvents()

                    ' Runs after the linked-data, finance and stock cancels, as a direct DELETE on
                    ' CnBanco. If any step fails, the Catch reports it and the steps after it do
                    ' not run.
                    CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_PDV = " & dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value)

                    MsgBox("DOCUMENTO FOI CANCELADO APENAS NO SISTEMA!" & vbNewLine & vbNewLine & "NÚMERO DO DOCUMENTO CF-e NÃO FOI TRANSMITIDO!" & vbNewLine & "AJUSTE/INUTILIZE O NÚMERO DO DOCUMENTO PARA GERAÇÃO DOS PRÓXIMOS DOCUMENTOS.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
                ' Reached after all three cancel paths except a refused authorization, which left
                ' earlier.
                Carrega_Grid()
            ElseIf dgv_Pesquisa.Columns(e.ColumnIndex).Name = "BTN_XML" Then
                ' A null CD_PDV opens nothing. Otherwise the value is converted with CLng and
                ' passed to Abrir_XML_NFCe on a new nfe instance.
                If Not IsDBNull(dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value) Then
                    Dim nfe As New nfe

                    nfe.Abrir_XML_NFCe(CLng(dgv_Pesquisa.Rows(e.RowIndex).Cells("CD_PDV").Value), 0, True)
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                       "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Runs for each cell being painted. Every BTN_XML cell is given the XML icon. While the
    ''' rejected or pending filter is on, a row whose CD_STATUS is the number 4 gets a MistyRose
    ''' background. The check looks only at the CD_STATUS cell, but the color applies to the whole
    ''' row.
    ''' </summary>
    Private Sub dgv_Pesquisa_CellFormatting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
        If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "BTN_XML" Then
            dgv_Pesquisa.Rows(e.RowIndex).Cells("BTN_XML").Value = img_Xml
        End If

        ' COLORE DE VERMELHO OS LANÇAMENTOS CANCELADOS
        If x_Rejeitada.Checked OrElse x_Pendentes.Checked Then

            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "CD_STATUS" Then

                If Not e.Value Is Nothing Then

                    ' e.Value may be a number or text. IsNumeric followed by CDbl accepts both,
                    ' for example 4 or "4".
                    If IsNumeric(e.Value.ToString) Then
                        If CDbl(e.Value.ToString) = 4 Then
                            dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose
                        End If
                    End If

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' The four status box handlers share a pattern. Column visibility is set on every change,
    ''' including when a box is being cleared. The reload and the batch button state apply only when
    ''' the box becomes checked. Checking Autorizadas shows cancel and consult, hides transmit and
    ''' delete, and disables batch transmission; Carrega_Grid then sets X_CONSULTA again by printer
    ''' model.
    ''' </summary>
    Private Sub x_Autorizadas_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles x_Autorizadas.CheckedChanged
        dgv_Pesquisa.Columns("X_CANCELAR").Visible = True
        dgv_Pesquisa.Columns("X_CONSULTA").Visible = True
        dgv_Pesquisa.Columns("X_TRANSMITIR").Visible = False
        dgv_Pesquisa.Columns("X_EXCLUIR").Visible = False

        If x_Autorizadas.Checked Then
            Carrega_Grid()
        End If
        If x_Autorizadas.Checked Then
            btnTransmitirTodas.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Canceladas shows only consult among the four action columns and disables batch transmission.
    ''' </summary>
    Private Sub x_Canceladas_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles x_Canceladas.CheckedChanged
        dgv_Pesquisa.Columns("X_CANCELAR").Visible = False
        dgv_Pesquisa.Columns("X_CONSULTA").Visible = True
        dgv_Pesquisa.Columns("X_TRANSMITIR").Visible = False
        dgv_Pesquisa.Columns("X_EXCLUIR").Visible = False

        If x_Canceladas.Checked Then
            Carrega_Grid()
        End If
        If x_Canceladas.Checked Then
            btnTransmitirTodas.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Pendentes shows cancel, transmit and delete, hides consult, and enables batch transmission.
    ''' Shown checks this box, so it drives the form's first search.
    ''' </summary>
    Private Sub x_Pendentes_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles x_Pendentes.CheckedChanged
        dgv_Pesquisa.Columns("X_CANCELAR").Visible = True
        dgv_Pesquisa.Columns("X_CONSULTA").Visible = False
        dgv_Pesquisa.Columns("X_TRANSMITIR").Visible = True
        dgv_Pesquisa.Columns("X_EXCLUIR").Visible = True

        If x_Pendentes.Checked Then
            Carrega_Grid()
        End If
        If x_Pendentes.Checked Then
            btnTransmitirTodas.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rejeitada hides cancel, shows consult, transmit and delete, and enables batch transmission.
    ''' </summary>
    Private Sub x_Rejeitada_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles x_Rejeitada.CheckedChanged
        dgv_Pesquisa.Columns("X_CANCELAR").Visible = False
        dgv_Pesquisa.Columns("X_CONSULTA").Visible = True
        dgv_Pesquisa.Columns("X_TRANSMITIR").Visible = True
        dgv_Pesquisa.Columns("X_EXCLUIR").Visible = True

        If x_Rejeitada.Checked Then
            Carrega_Grid()
        End If

        If x_Rejeitada.Checked Then
            btnTransmitirTodas.Enabled = True
        End If
    End Sub

    Private Sub btn_Executar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Executar.Click

    End Sub

    ''' <summary>
    ''' Maximizes the form, then checks x_Pendentes so that its CheckedChanged handler runs the
    ''' first search. CheckedChanged fires only on an actual change, so a box already checked at
    ''' this point would start no search.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.WindowState = FormWindowState.Maximized
        x_Pendentes.Checked = True
    End Sub

    Private Sub txt_Tipo_CFeSAT_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo_CFeSAT.GotFocus
        ComFocus(txt_Tipo_CFeSAT, "Código do Tipo CF-e.", 1)
    End Sub

    Private Sub txt_Tipo_CFeSAT_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo_CFeSAT.LostFocus
        SemFocus(txt_Tipo_CFeSAT, 1)
    End Sub

    Private Sub txt_Tipo_CFeSAT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_CFeSAT.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_CFeSAT_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo_CFeSAT.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Tipo_CFeSAT_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a label for type codes 1 and 9. Any other number leaves the label as it was, and a
    ''' non-numeric value clears it. The grid filter uses whatever number was typed, whatever the
    ''' label shows.
    ''' </summary>
    Private Sub txt_Tipo_CFeSAT_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_CFeSAT.Validating
        Try
            If txt_Tipo_CFeSAT.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Tipo_CFeSAT.Text) Then
                If txt_Tipo_CFeSAT.Text = "1" Then
                    lbl_Tipo_CFeSAT.Text = "EMISSÃO NORMAL"
                End If
                If txt_Tipo_CFeSAT.Text = "9" Then
                    lbl_Tipo_CFeSAT.Text = "CONTINGÊNCIA CF-E SAT (VIA SITE)"
                End If
            Else
                lbl_Tipo_CFeSAT.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_CFeSAT, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the two type codes that txt_Tipo_CFeSAT_Validating has labels for.
    ''' </summary>
    Private Sub btn_Tipo_CFeSAT_Click(sender As Object, e As EventArgs) Handles btn_Tipo_CFeSAT.Click
        MsgBox("1-EMISSÃO NORMAL" & vbNewLine & "9-CONTINGÊNCIA CF-E SAT (VIA SITE)", MsgBoxStyle.Information, My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' Cancels the current row from the context menu. It works only while the rejected or pending
    ''' filter is on and the row is selected. It re-reads TBL_PDV, requiring CD_STATUS = 2 and this
    ''' form's Cd_Impressora, and after confirmation cancels linked data, finance and stock, then
    ''' reloads. Unlike the grid's cancel column, it asks for no credit authorization and deletes no
    ''' TBL_ENTIDADES_LIMITE_CREDITO rows.
    ''' </summary>
    Private Sub mnu_CancelarLancamentoSelecionado_Click(sender As Object, e As EventArgs) Handles mnu_CancelarLancamentoSelecionado.Click
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            If x_Rejeitada.Checked OrElse x_Pendentes.Checked Then
                ' CurrentRow can exist without being selected. In that case nothing happens and no
                ' message is shown.
                If dgv_Pesquisa.CurrentRow.Selected Then

                    If Not IsDBNull(dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value) Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lançamento PDV " & dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value
                        Application.DoEvents()

                        Dim rsCancelar As New ADODB.RecordSetClass
                        Dim X_Sq As String = ""

                        With rsCancelar
                            .ActiveConnection = CnBanco
                            .CursorLocation = 3

                            ' The database decides, not the grid. A row whose CD_STATUS is no
                            ' longer 2, or that belongs to another printer, returns nothing and
                            ' leads to the not-found message.
                            X_Sq = "SELECT CD_PDV FROM DBO.TBL_PDV WITH (NOLOCK) WHERE (CD_STATUS = 2) AND (CD_PDV = " & dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value & _
                                  ") AND (CD_IMPRESSORA = " & Cd_Impressora & ")"

                            ' Repeats the Open while Get_DeadLock returns True for the error;
                            ' False ends the loop.
                            Do
                                Try
                                    .Open(X_Sq, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                                    Exit Do
                                Catch ex As Exception
                                    If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message) = False Then
                                        Exit Do
                                    End If
                                End Try
                            Loop

                            X_Sq = String.Empty

                            If .RecordCount > 0 Then
                                If MsgBox("CONFIRMA O CANCELAMENTO DO LANÇAMENTO " & .Fields("CD_PDV").Value & " ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then

                                    frm_Principal.st_Status.Text = "Aguarde... Cancelando o Lançamento do PDV " & dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value
                                    Application.DoEvents()

                                    ' Linked data is cancelled with the grid's CD_PDV, and finance
                                    ' and stock with the value read back from TBL_PDV. The WHERE
                                    ' clause makes the two values equal.
                                    Cancelar_Dados_Vinculados_Cupom(dgv_Pesquisa.CurrentRow.Cells("CD_PDV").Value, Me, False)

                                    ' CANCELAR FINANCEIRO
                                    Cancelar_Financeiro_Cupom(.Fields("CD_PDV").Value, Me)

                                    ' CANCELAR ESTOQUE
                                    Cancelar_Estoque(.Fields("CD_PDV").Value, Me)

                                    frm_Principal.st_Status.Text = "Cancelamento Efetuado do PDV " & .Fields("CD_PDV").Value
                                    Application.DoEvents()

                                    Carrega_Grid()

                                    frm_Principal.st_Status.Text = "Pronto."
                                    Application.DoEvents()
                                End If
                            Else
                                MsgBox("Nenhum Lançamento Encontrado! Verifique.", MsgBoxStyle.Information, My.Application.Info.Title)
                                frm_Principal.st_Status.Text = "Nenhum Lançamento Encontrado! Verifique."
                                Application.DoEvents()
                            End If

                            .Close()
                        End With
                    End If
                End If
            Else
                MsgBox("Somente Lançamento Rejeitado e Pendente Poderá ser Cancelado! Verifique.", MsgBoxStyle.Information, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & _
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Removes a launch and all rows keyed by its CD_PDV, dependent tables first and TBL_PDV near
    ''' the end. The financial titles are handled after that. Any exception rolls back the deletes
    ''' and is passed on to the caller, which reports it.
    ''' </summary>
    Private Sub Excluir_Lancamento(CodigoExcluir As String)
        ' BeginTrans sits outside the Try, so if it fails the exception reaches the caller with no
        ' RollbackTrans. CodigoExcluir is concatenated into each DELETE and also converted with
        ' CInt for the cost service. Text that is not a number within Integer range makes CInt
        ' throw, and every delete made before that point is rolled back.
        CnBanco.BeginTrans()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Iniciando exclusão de lançamento."
            Application.DoEvents()

            ' EXCLUI OS DOCUMENTOS VINCULADO AO PDV
            CnBanco.Execute("DELETE FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE CD_PDV = " & CodigoExcluir)

            ' EXCLUI OS ITENS DE CONTROLE DE ENTREGA VINCULADO AO PDV
            CnBanco.Execute("DELETE FROM DBO.TBL_PDV_ITENS_CONTROLE_ENTREGA WHERE CD_PDV = " & CodigoExcluir)
            ' EXCLUI O LANÇAMENTO DO CONTROLE DE CRÉDITO
            CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_LIMITE_CREDITO WHERE CD_PDV = " & CodigoExcluir)
            ' EXCLUI OS LANÇAMENTOS DE CONTA CORRENTE DO PDV
            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_PDV = " & CodigoExcluir)

            ' EXCLUI AS FORMAS DE PAGAMENTOS INCLUÍDA NO PDV
            CnBanco.Execute("DELETE FROM DBO.TBL_PDV_FORMAS_PAGAMENTO_MULTIPLAS WHERE CD_PDV = " & CodigoExcluir)

            '---------------------------------------------------------------------------------------------------------------
            CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS_ITENS WHERE CD_PDV = " & CodigoExcluir)
            ' Referenced-coupon items are deleted before their header rows, the same child-first
            ' order used throughout this method.
            CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS WHERE CD_PDV = " & CodigoExcluir)

            ' DESABILITA O DELETE NA TBL_PDV_ITENS (SUBSTITUI A EXCLUSÃO EM CASCATA)
            CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS DISABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")

            ' The inner Finally re-enables the trigger even when the item delete fails, before the
            ' outer Catch rolls back.
            Try
                CnBanco.Execute("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV = " & CodigoExcluir)
            Finally
                ' HABILITA O DELETE NA TBL_PDV_ITENS (SUBSTITUI A EXCLUSÃO EM CASCATA)
                CnBanco.Execute("ALTER TABLE DBO.TBL_PDV_ITENS ENABLE TRIGGER TRG_TBL_PDV_ITENS_REGDELETAR")
            End Try

            ' The TBL_PDV row goes only after all the rows keyed by its CD_PDV above.
            CnBanco.Execute("DELETE FROM DBO.TBL_PDV WHERE CD_PDV = " & CodigoExcluir)

            ' ExcluirCustoMedio receives the code as an Integer along with the name frm_Principal.
            ' If it throws, the outer Catch rolls back the deletes made on CnBanco.
            Mivorio.Empresarial.Servico.CustoMedioVenda.ExcluirCustoMedio(CInt(CodigoExcluir), "frm_Principal")
            '---------------------------------------------------------------------------------------------------------------

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Financeiro."
            Application.DoEvents()

            ' localiza o vencimento do título
            Dim rsFin As ADODB.Recordset
            Dim X_Sql1 As String

            rsFin = New ADODB.RecordSet

            With rsFin
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                X_Sql1 = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & CodigoExcluir

                Abrir_RecordSet(Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rsFin, X_Sql1)

                X_Sql1 = String.Empty

                ' Only the first title's CD_LANCAMENTO is used to delete parcels. With no title,
                ' this step is skipped and the title DELETE below removes nothing.
                If .RecordCount > 0 Then
                    ' LOCALIZA O CÓDIGO DE VENCIMENTO DA PARCELA PARA EXCLUIR
                    CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO = " & .Fields("CD_LANCAMENTO").Value)
                End If

                .Close()

                rsFin = Nothing
            End With

            ' Runs after the parcels are removed, deleting the titles for this CD_PDV.
            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_PDV = " & CodigoExcluir)

            ' Commits only after the last DELETE; the status text that follows is set only on
            ' success.
            CnBanco.CommitTrans()

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' Throw with no argument passes on the original exception and its stack. The status
            ' bar keeps its last "Aguarde" text.
            CnBanco.RollbackTrans()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Collects the CD_PDV of each grid row into listaCupomTransmissao, opens frm_NFCe_Transmitir
    ''' with the _TransmitirMultiplos tag, then reloads. The list is rebuilt from the rows shown, so
    ''' the current filters decide what is sent. The pending and rejected handlers enable this
    ''' button and the other two disable it. Each value is converted to Integer on Add, so a null
    ''' CD_PDV makes Add fail.
    ''' </summary>
    Private Sub btnTransmitirTodas_Click(sender As Object, e As EventArgs) Handles btnTransmitirTodas.Click
        listaCupomTransmissao.Clear()

        Dim i As Integer = 0
        For i = 0 To dgv_Pesquisa.Rows.Count - 1 Step 1
            listaCupomTransmissao.Add(dgv_Pesquisa.Rows(i).Cells("CD_PDV").Value)
        Next

        ' An empty grid shows a message and opens nothing.
        If listaCupomTransmissao.Count > 0 Then
            frm_Nome = Me.Name & "_TransmitirMultiplos"
            Centra_Pesquisa_Sem_Maximizar(frm_NFCe_Transmitir)
            Carrega_Grid()
        Else
            MsgBox("Nenhuma nota pendente para transmissão", MsgBoxStyle.Information, "Atenção")
        End If

    End Sub

End Class
