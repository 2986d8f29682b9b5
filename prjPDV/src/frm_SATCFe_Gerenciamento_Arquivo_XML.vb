' Lets the user choose SAT or MFE fiscal coupons by date range, coupon number range and customer,
' copy them into a per-user temporary table, tick the ones to export and write their XML files
' into a distribution folder. Localizar builds a filter, clears this user's rows in
' TMP_SAT_DISTRIBUICAO, refills them from SEL_PDV_PESQUISA_NFCE and calls Carrega_Grid.
' Carrega_Grid reads the table back into Ds_Pesquisa and binds it through Bs_Pesquisa to the grid
' and navigator. Gerar_Arquivos writes the grid's X_GERAR ticks back to the table, reloads only
' ticked rows, empties the output folders, then selects each eligible row in turn and calls
' Gera_XML_Distribuicao. Codigo_Modelo_Impressora decides both the coupon filter and whether
' folders are named MFE or SAT.
Imports ADODB
Imports System.ComponentModel
Imports System.Data.OleDb

Public Class frm_SATCFe_Gerenciamento_Arquivo_XML

#Region "DECLARAÇÃO DE OBJETOS"
    ''' <summary>
    ''' Recordset for this user's permissions on this form; it is passed to Get_Permissao_Usuario at
    ''' load and reused by Get_Permissao_User_OLD.
    ''' </summary>
    Dim TbPermissoes As New ADODB.Recordset
    ''' <summary>
    ''' Holds a single table named literally "DBO.TMP_SAT_DISTRIBUICAO"; Carrega_Grid clears and
    ''' refills it, and Gerar_Arquivos checks HasChanges on it to detect unsaved ticks.
    ''' </summary>
    Dim Ds_Pesquisa As New DataSet 'Objeto para Receber os Dados.
    Dim Bs_Pesquisa As New BindingSource 'Objeto Para Manipular o Retorno(Conjunto de Dados).
    ''' <summary>
    ''' Replaced with a new adapter on every Carrega_Grid call, so it always carries the most recent
    ''' query; it stays Nothing until the grid is loaded once.
    ''' </summary>
    Dim Dt_Adapter As OleDbDataAdapter 'Objeto Para Conectar com o Banco.
#End Region

#Region "DECLARAÇÃO DE FUNÇÕES"
    ''' <summary>
    ''' Reads the permission row for this form name and the current user, and appends " - SOMENTE
    ''' LEITURA" to the window title when the include, delete and alter flags are all false.
    ''' </summary>
    Private Function Get_Permissao_User_OLD() As Byte
        Try 'Verifica se o usuário tem permissões de acesso neste formulário.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            Application.DoEvents()

            With TbPermissoes
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Dim _strSql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS " &
                                        "WHERE (DS_NOMEFORM = '" & Me.Name & "') AND " &
                                              "(CD_CODUSUARIO = " & Codigo_Usuario & ")"
                ' The recordset uses a client-side cursor, so the whole result is fetched before
                ' the flags below are read.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, _strSql)
                _strSql = String.Empty

                ' The bang syntax reads fields of the current row of TbPermissoes; any single true
                ' flag, for example X_INCLUIR true with the other two false, keeps the plain
                ' title.
                If !X_INCLUIR.Value = False And !X_EXCLUIR.Value = False And !X_ALTERAR.Value = False Then
                    Me.Text = Me.Text & " - SOMENTE LEITURA"
                End If
            End With
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' Shares frm_Principal's image list with the navigator and gives each toolbar button a fixed
    ''' entry from it, so every form using the same list shows the same icons.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try 'Carrega Imagens do Menu e da Barra de Ferramentas.
            nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            btn_Informacao.Image = frm_Principal.img_Menus.Images.Item(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            btn_Executar.Image = frm_Principal.img_Menus.Images.Item(20)
            btn_Todos.Image = frm_Principal.img_Menus.Images.Item(58)
            btn_Nenhum.Image = frm_Principal.img_Menus.Images.Item(17)
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds this user's rows of TMP_SAT_DISTRIBUICAO from the coupon view according to the
    ''' screen filters, then shows them in the grid.
    ''' </summary>
    Private Sub Localizar()
        Try 'Realiza Pesquisa de Dados.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Filtros."
            Application.DoEvents()

            Dim _strFiltro As String = ""
            ' MFE printers keep coupons with status 6000 only and do not check the species; any
            ' other model requires species 'SAT' and accepts status 6000 or 7000.
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                _strFiltro = "(CD_PDV > 0) AND (NR_CUPOM_FISCAL > 0) AND (CD_STATUS_NFE_RETORNO = 6000)"
            Else
                _strFiltro = "(DS_ESPECIE_NF = 'SAT') AND (CD_PDV > 0) AND (NR_CUPOM_FISCAL > 0) AND (CD_STATUS_NFE_RETORNO = 6000 OR CD_STATUS_NFE_RETORNO = 7000)"
            End If

            'Filtra Pela Data dos Documentos.
            If IsDate(Me.txt_DtInicial.Text) And IsDate(Me.txt_DtFinal.Text) Then
                ' Applied only when both date fields parse as dates; each date is formatted as
                ' yyyy-MM-dd and converted on the server, so the result does not depend on the
                ' client's regional date format. Both bounds are midnight of their day and BETWEEN
                ' includes them.
                _strFiltro = _strFiltro & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND " &
                                                                     "CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            End If

            'Filtra Pela Numeração dos Documentos.
            If Trim(Me.txt_NrDocumento_Inicial.Text) <> "" And Trim(Me.txt_NrDocumento_Final.Text) <> "" Then
                ' Needs both numbers; with only one filled no number filter is added. Example: 100
                ' and 120 append " AND (NR_CUPOM_FISCAL BETWEEN 100 AND 120)".
                _strFiltro = _strFiltro & " AND (NR_CUPOM_FISCAL BETWEEN " & CLng(Me.txt_NrDocumento_Inicial.Text) & " AND " & CLng(Me.txt_NrDocumento_Final.Text) & ")"
            End If

            'Filtra Pelo Código da Entidade Informada.
            If IsNumeric(txt_Entidade.Text) Then
                ' The entity code is placed into the filter as typed, only after IsNumeric accepts
                ' it.
                _strFiltro = _strFiltro & " AND (CD_CLIENTE  = " & Me.txt_Entidade.Text & ")"
            End If

            Loading_Inicia()

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Removes only this user's earlier rows, so other users' selections survive and a
            ' repeated search does not duplicate rows.
            CnBanco.Execute("DELETE FROM DBO.TMP_SAT_DISTRIBUICAO WHERE CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cupom de Venda."
            Application.DoEvents()
            Dim _strSQl As String
            ' The SELECT list feeds the INSERT columns by position: CD_PDV fills CD_LANCAMENTO,
            ' DS_ESPECIE_NF fills DS_ORIGEM, CD_CLIENTE fills CD_ENTIDADE, DT_CUPOM_FISCAL fills
            ' DT_EMISSAO, NR_CUPOM_FISCAL fills NR_DOCUMENTO and VL_TOTAL_CUPOM fills VL_TOTAL,
            ' while the user code goes in as a literal. For rows with CD_STATUS = 4 the IM_XML
            ' column receives the cancellation XML instead. Reordering either list shifts every
            ' later value into the wrong column.
            _strSQl = "INSERT INTO DBO.TMP_SAT_DISTRIBUICAO (CD_LANCAMENTO, " &
                                                           "CD_USUARIO, " &
                                                           "CD_FILIAL, " &
                                                           "CD_STATUS_NFE_RETORNO, " &
                                                           "DS_ORIGEM, " &
                                                           "DS_STATUS_NFE_RETORNO, " &
                                                           "NR_CHAVE_NFE, " &
                                                           "CD_ENTIDADE, " &
                                                           "DS_ENTIDADE, " &
                                                           "DT_EMISSAO, " &
                                                           "NR_DOCUMENTO, " &
                                                           "NR_RECIBO_NFE, " &
                                                           "NR_PROTOCOLO_NFE, " &
                                                           "DT_PROTOCOLO_NFE, " &
                                                           "VL_TOTAL, " &
                                                           "IM_XML_CANCELAMENTO, " &
                                                           "IM_XML, " &
                                                           "DS_CHAVE_CONSULTA_SAT)" &
                       "SELECT                                " &
                             "CD_PDV, " &
                             Codigo_Usuario & ", " &
                             "CD_FILIAL, " &
                             "CD_STATUS_NFE_RETORNO, " &
                             "DS_ESPECIE_NF, " &
                             "DS_STATUS_NFE_RETORNO, " &
                             "NR_CHAVE_NFE, " &
                             "CD_CLIENTE, " &
                             "DS_CLIENTE, " &
                             "DT_CUPOM_FISCAL, " &
                             "NR_CUPOM_FISCAL, " &
                             "NR_RECIBO_NFE, " &
                             "NR_PROTOCOLO_NFE, " &
                             "DT_PROTOCOLO_NFE, " &
                             "VL_TOTAL_CUPOM, " &
                             "IM_XML_CANCELAMENTO, " &
                             "CASE WHEN  CD_STATUS = 4 THEN " &
                             "IM_XML_CANCELAMENTO ELSE " &
                             "IM_XML END AS IM_XML, " &
                             "DS_CHAVE_CONSULTA_SAT " &
                       "FROM DBO.SEL_PDV_PESQUISA_NFCE " &
                       "WHERE (" & _strFiltro & ")"
            CnBanco.Execute(_strSQl)

            Loading_Fim()

            ' Called without arguments, so every filtered row is shown, ticked or not.
            Carrega_Grid()

            If Me.ActiveControl IsNot Nothing Then
                ' Stores the active field's text; the Validating handlers for the entity, initial
                ' date and initial number compare against it and do nothing when the text still
                ' matches.
                txt_DescCampo = Me.ActiveControl.Text
            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Loads this user's rows for the current branch into the grid, newest coupon number first;
    ''' with Somente_Gerar true only rows whose X_GERAR is 1 are loaded.
    ''' </summary>
    Private Sub Carrega_Grid(Optional Somente_Gerar As Boolean = False)
        Try 'Prepara DataSet e Amarra com a Grid para Exibir os Dados.
            Dim _Filtro As String = ""
            Dim _strSql As String = ""
            _Filtro = "(CD_FILIAL = " & Codigo_Filial & ") AND (CD_LANCAMENTO > 0) AND (CD_USUARIO = " & Codigo_Usuario & ")"
            If Somente_Gerar Then
                _Filtro = _Filtro & " AND (X_GERAR = 1)"
            End If
            _strSql = "SELECT * FROM DBO.TMP_SAT_DISTRIBUICAO WHERE (" & _Filtro & ") ORDER BY NR_DOCUMENTO DESC"
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados." : Application.DoEvents()
            Loading_Inicia()
            ' Clear removes rows but keeps the table, so Fill replaces earlier results instead of
            ' appending to them.
            Me.Ds_Pesquisa.Clear()
            ' The adapter opens its own OleDb connection from CnBanco's connection string,
            ' separate from the ADODB connection used for the INSERT and UPDATE statements.
            Dt_Adapter = New OleDbDataAdapter(_strSql, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Pesquisa, "DBO.TMP_SAT_DISTRIBUICAO")
            ' Fill created a DataTable whose name includes the dot, so that same literal is needed
            ' to find it for DataMember.
            Bs_Pesquisa.DataSource = Ds_Pesquisa : Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("DBO.TMP_SAT_DISTRIBUICAO").TableName
            nav_Bar.BindingSource = Bs_Pesquisa : dgv_Pesquisa.DataSource = Bs_Pesquisa
            ' An empty result shows a message; during Gerar_Arquivos this is the message seen when
            ' no row is ticked.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr &
                       "Verifique seus Critérios de Pesquisa.", vbOKOnly + vbInformation, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If
            Loading_Fim()
            ' Leaves the binding position on the first row, which is where the MoveNext loop in
            ' Gerar_Arquivos starts.
            Bs_Pesquisa.MoveFirst()
            _Filtro = String.Empty : _strSql = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the XML of every ticked coupon with status 6000 or 7000, replacing the contents of
    ''' the output folders each time it runs.
    ''' </summary>
    Private Sub Gerar_Arquivos()
        Try
            If Me.dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            Dim _Pasta As String = ""
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                _Pasta = "MFE"
            Else
                _Pasta = "SAT"
            End If

            ' An empty directory stops the export; a missing one is created before anything else
            ' happens.
            If Me.txt_Diretorio.Text <> "" Then
                If Not IO.Directory.Exists(Me.txt_Diretorio.Text) Then
                    IO.Directory.CreateDirectory(Me.txt_Diretorio.Text)
                End If
            Else
                MsgBox("Informe um Diretório para continuar com a Exportação!", vbOKOnly + vbInformation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Strips the "\SAT\Distribuicao" (or MFE) and "\Arquivos" parts to get the base
            ' folder. Example: "<base>\SAT\Distribuicao" gives "<base>"; a folder without those
            ' parts is used whole, and the outputs go to its own SAT or MFE\Distribuicao and
            ' Arquivos subfolders.
            Dim _Local As String = Replace(Replace(Me.txt_Diretorio.Text, String.Format("\{0}\Distribuicao", _Pasta), ""), "\Arquivos", "")
            Loading_Inicia()

            ' EndEdit commits a checkbox still being edited, so the click the user just made
            ' counts before the ticks are saved.
            If dgv_Pesquisa.IsCurrentCellDirty Or Ds_Pesquisa.HasChanges Then
                dgv_Pesquisa.EndEdit()
                Dim CmdBuilder As New OleDbCommandBuilder(Dt_Adapter)
                Dim MDt_Pesquisa As DataTable
                MDt_Pesquisa = Ds_Pesquisa.Tables(0).GetChanges()

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status de Geração dos Arquivos."
                Application.DoEvents()
                ' Every grid row, not only changed ones, has its X_GERAR written back by CD_ID and
                ' user; Convert.ToInt32 turns True and False into 1 and 0.
                For _intCont As Integer = 0 To dgv_Pesquisa.RowCount - 1
                    CnBanco.Execute("UPDATE DBO.TMP_SAT_DISTRIBUICAO SET X_GERAR = " & Convert.ToInt32(dgv_Pesquisa.Rows(_intCont).Cells("X_GERAR").Value) & " WHERE CD_ID = " & dgv_Pesquisa.Rows(_intCont).Cells("CD_ID").Value & " AND CD_USUARIO = " & Codigo_Usuario)
                Next
            End If

            ' Reload keeps only ticked rows, so from here the grid holds exactly the rows to
            ' export.
            Carrega_Grid(True)

            If Me.dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            ' The default button is No, so pressing Enter cancels.
            If MsgBox("Confirma Geração dos Arquivos?", vbYesNo + vbQuestion + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                Loading_Fim()
                Exit Sub
            End If

            ' Delete(True) removes the folder and everything in it; both folders are then
            ' recreated empty. If the chosen directory is this distribution folder, it is removed
            ' here and recreated below.
            If IO.Directory.Exists(_Local & String.Format("\{0}\Distribuicao", _Pasta)) Then
                Dim xDirInfo As New IO.DirectoryInfo(_Local & String.Format("\{0}\Distribuicao", _Pasta))
                xDirInfo.Delete(True)
            End If

            If IO.Directory.Exists(_Local & "\Arquivos") Then
                Dim xDirInfo As New IO.DirectoryInfo(_Local & "\Arquivos")
                xDirInfo.Delete(True)
            End If

            If Not IO.Directory.Exists(_Local & "\Arquivos") Then
                IO.Directory.CreateDirectory(_Local & "\Arquivos")
            End If

            If Not IO.Directory.Exists(_Local & String.Format("\{0}\Distribuicao", _Pasta)) Then
                IO.Directory.CreateDirectory(_Local & String.Format("\{0}\Distribuicao", _Pasta))
            End If

            'Gerando Arquivos das NF-e nas Pastas.
            For _intCont As Integer = 0 To dgv_Pesquisa.RowCount - 1
                frm_Principal.st_Status.Text = "Aguarde... Gerando Arquivos XML."
                Application.DoEvents()
                ' A row is exported only when ticked and its status cell is not null and equals
                ' 6000 or 7000; the cell is compared with the strings "6000" and "7000" through
                ' VB's implicit conversion.
                If dgv_Pesquisa.Rows(_intCont).Cells("X_GERAR").Value = True Then
                    If Not IsDBNull(Me.dgv_Pesquisa.Rows(_intCont).Cells("CD_STATUS_NFE_RETORNO").Value) Then
                        If Me.dgv_Pesquisa.Rows(_intCont).Cells("CD_STATUS_NFE_RETORNO").Value = "6000" Or Me.dgv_Pesquisa.Rows(_intCont).Cells("CD_STATUS_NFE_RETORNO").Value = "7000" Then
                            ' frm_Chamou is set to this form's name and the row is selected just
                            ' before Gera_XML_Distribuicao runs, then deselected, so only one row
                            ' is selected during each call.
                            frm_Chamou = Me.Name
                            dgv_Pesquisa.Rows(_intCont).Selected = True
                            Gera_XML_Distribuicao(False, _Local)
                            dgv_Pesquisa.Rows(_intCont).Selected = False
                            Application.DoEvents()
                        End If
                    End If
                End If
                ' Advances the binding position in step with the loop index, so the current record
                ' follows the row being processed.
                Bs_Pesquisa.MoveNext()
            Next

            Loading_Fim()
            ' Reports the distribution folder under the base path, not the text typed in the
            ' directory field.
            MsgBox("Arquivos Gerados com Sucesso no Diretório: " & vbNewLine & vbNewLine &
                    _Local & String.Format("\{0}\Distribuicao", _Pasta), vbOKOnly + vbInformation, My.Application.Info.Title)
            frm_Principal.st_Status.Text = "Pronto."
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Aligns header cells by column name; these names are looked up before any data is bound, so
    ''' each must exist as a grid column or the lookup fails into Trata_Erros.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            Me.dgv_Pesquisa.Columns("CD_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("NR_DOCUMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("DS_ORIGEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("CD_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("DS_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            Me.dgv_Pesquisa.Columns("CD_STATUS_NFE_RETORNO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.Columns("NR_CHAVE_NFE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            Me.dgv_Pesquisa.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            Me.dgv_Pesquisa.Columns("X_GERAR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Stops binding from adding a column for every table field, so only the columns
            ' already defined on the grid are shown.
            Me.dgv_Pesquisa.AutoGenerateColumns = False
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "ROTINAS DO FORMULÁRIO"
    ''' <summary>
    ''' Hands the form to Libera_Form when it closes.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_Arquivo_XML_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Libera_Form(Me)
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Central handler for shortcuts; the toolbar buttons reach it through SendKeys. Each shortcut
    ''' fires only without Shift.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_Arquivo_XML_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Search is tested in its own If, so the table-info and exit tests that follow are
            ' still evaluated for the same key.
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then 'PESQUISAR ()
                e.Handled = False
                Localizar()
            End If
            If e.KeyCode = Cd_InfoTab And e.Shift = False Then  'INFORMAÇÕES SOBRE AS TABELAS 'CTRL+P ()
                e.Handled = False
                Informacao_Tabelas(Me, "TMP_SAT_DISTRIBUICAO", "")
            ElseIf e.KeyCode = Cd_Sair And e.Shift = False Then 'SAIR 'ESC
                e.Handled = False
                Me.Close()
            End If
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Enter_Tab receives every key press of the form.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_Arquivo_XML_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "ROTINAS DOS MENUS DE ACESSO RÁPIDO"
    ''' <summary>
    ''' Sends the search shortcut's key name wrapped in braces, which is SendKeys syntax, so a click
    ''' takes the same path as the key in KeyDown.
    ''' </summary>
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the help shortcut the same way as the other toolbar buttons.
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "ROTINAS DO MENU SUPERIOR"
#End Region

#Region "ROTINAS DE CARGA DO FORMULÁRIO"
    ''' <summary>
    ''' Loads permissions, navigator tips, images, saved settings and the focus helper, sets the
    ''' default export folder under the application path for the current printer model, then aligns
    ''' the grid headers.
    ''' </summary>
    Private Sub frm_SATCFe_Gerenciamento_Arquivo_XML_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try 'Abertura de Formulário.
            Get_Permissao_Usuario(TbPermissoes, Me) : Dicas_BarraMenu(Me, nav_Bar) : Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me) : Cria_TxtFoco(Me)
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                Me.txt_Diretorio.Text = My.Application.Info.DirectoryPath & "\MFE\Distribuicao"
            Else
                Me.txt_Diretorio.Text = My.Application.Info.DirectoryPath & "\SAT\Distribuicao"
            End If
            Alinha_Header()
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "ROTINAS DO CAMPOS DO TEXTBOX"

#Region "txt_Entidade"
    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Try
            ' ComFocus receives the field and its description each time it gains focus.
            ComFocus(txt_Entidade, "Código da Entidade.", 1)
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Try
            SemFocus(Me.txt_Entidade, 1)
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The typed character is replaced by whatever NumerosP returns for its code.
    ''' </summary>
    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            ' The search-field key opens the same entity search as the button.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Entidade_Click(sender, e)
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' An unchanged text skips the check. A numeric code is looked up in TBL_ENTIDADES; no match
    ''' shows an error and cancels, so focus stays in the field, and a match shows the entity name
    ''' in the label. Non-numeric text, including empty, clears the label and the error.
    ''' </summary>
    Private Sub txt_Entidade_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Entidade.Validating
        Try 'Validando Campo.
            If Me.txt_Entidade.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(Me.txt_Entidade.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade." : Application.DoEvents()
                Dim _strSql As String
                Dim RsEntidade As New ADODB.Recordset
                With RsEntidade
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    _strSql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Me.txt_Entidade.Text
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RsEntidade, _strSql)
                    _strSql = String.Empty
                    ' RecordCount is available here because the recordset uses a client-side
                    ' cursor.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Entidade, "Nenhuma Entidade com este Código.")
                        e.Cancel = True
                    Else
                        Me.lbl_Entidade.Text = !DS_ENTIDADE.Value
                        Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Entidade, "")
                    End If
                    .Close()
                End With
                RsEntidade = Nothing
            Else
                Me.lbl_Entidade.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Entidade, "")
            End If
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "btn_Entidade"
    ''' <summary>
    ''' frm_Nome is set to this form's name before the entity search window is opened.
    ''' </summary>
    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try 'Pesquisar Entidades.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "txt_DtFinal"
    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A non-empty value must pass Format_Data or focus is kept. An end date before the start date
    ''' shows an error without cancelling, so the user can still leave the field. An empty end date
    ''' is filled with the start date.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try 'Validando Campo.
            If Trim(txt_DtFinal.Text) <> "" Then
                If Not CBool(Format_Data(Me.txt_DtFinal, Me.txt_DtFinal.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
                If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")
                Else
                    ' Clears the error on both date fields, because an earlier range error may
                    ' have been attached to either one.
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtInicial, "")
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtFinal, "")
                End If
            Else
                If Not IsDate(Me.txt_DtFinal.Text) Then
                    Me.txt_DtFinal.Text = Me.txt_DtInicial.Text
                End If
            End If
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "txt_DtInicial"
    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A valid start date is copied into the end date, giving a one-day range by default; clearing
    ''' the start date also clears the end date.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try 'Validando Campo.
            ' An unchanged value keeps the end date as it is, instead of overwriting it with the
            ' start date again.
            If txt_DtInicial.Text = txt_DescCampo Then Exit Sub

            If Trim(txt_DtInicial.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtInicial, txt_DtInicial.Text)) Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' Runs only after Format_Data has accepted the start date, so the end date
                ' receives a value that already passed that check.
                txt_DtFinal.Text = txt_DtInicial.Text
            Else
                txt_DtFinal.Text = ""
            End If

            'Limpa Msg de Erro.
            Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtInicial, "")
            Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtFinal, "")
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

#Region "txt_Diretorio"
    Private Sub txt_Diretorio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Diretorio.GotFocus
        ComFocus(txt_Diretorio, "Diretorio para Salvar os Arquivos.", 0)
    End Sub

    Private Sub txt_Diretorio_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Diretorio.LostFocus
        SemFocus(txt_Diretorio, 1)
    End Sub
#End Region

#Region "txt_NrDocumento_Inicial"
    Private Sub txt_NrDocumento_Inicial_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ComFocus(Me.txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(Me.txt_NrDocumento_Inicial, 1)
    End Sub

    ''' <summary>
    ''' Copies the start number into the end number, so entering 150 alone searches coupon 150 only;
    ''' an unchanged value leaves the end number alone.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        If txt_NrDocumento_Inicial.Text = txt_DescCampo Then Exit Sub
        ' The end number can still be changed afterwards to widen the range.
        txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text
    End Sub
#End Region

#Region "txt_NrDocumento_Final"
    Private Sub txt_NrDocumento_Final_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(Me.txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(Me.txt_NrDocumento_Final, 1)
    End Sub
#End Region

#End Region

#Region "BOTÕES DO FORMULÁRIO"
    ''' <summary>
    ''' Cancelling the folder dialog resets the field to the default folder for the printer model
    ''' instead of keeping the previous text.
    ''' </summary>
    Private Sub btn_Abrir_Diretorio_Click(sender As Object, e As EventArgs) Handles btn_Abrir_Diretorio.Click
        Try 'Localiza o diretório para armazenar o arquivo.
            Dim _Dialog As New FolderBrowserDialog

            If _Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txt_Diretorio.Text = _Dialog.SelectedPath
            Else
                If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then
                    Me.txt_Diretorio.Text = My.Application.Info.DirectoryPath & "\MFE\Distribuicao"
                Else
                    Me.txt_Diretorio.Text = My.Application.Info.DirectoryPath & "\SAT\Distribuicao"
                End If
            End If
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the export over the rows currently loaded in the grid.
    ''' </summary>
    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        'Gerar Arquivos com Base no Filtro Selecionado.
        Gerar_Arquivos()
    End Sub

    ''' <summary>
    ''' Ticks all of this user's rows directly in the table and reloads the grid, so grid edits not
    ''' yet saved are replaced.
    ''' </summary>
    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click
        Try
            frm_Principal.st_Status.Text = "Aguarde... Marcado Dados."
            Application.DoEvents()
            CnBanco.Execute("UPDATE DBO.TMP_SAT_DISTRIBUICAO SET X_GERAR = 1 WHERE CD_USUARIO = " & Codigo_Usuario)
            Carrega_Grid()
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Unticks all of this user's rows directly in the table and reloads the grid, replacing grid
    ''' edits not yet saved.
    ''' </summary>
    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click
        Try
            frm_Principal.st_Status.Text = "Aguarde... Desmarcando Dados."
            Application.DoEvents()
            CnBanco.Execute("UPDATE DBO.TMP_SAT_DISTRIBUICAO SET X_GERAR = 0 WHERE CD_USUARIO = " & Codigo_Usuario)
            Carrega_Grid()
        Catch Exec As Exception
            Trata_Erros(Exec.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

End Class
