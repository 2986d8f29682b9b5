' Runs a cash-register closing for one printer and one movement date. The user counts notes and
' coins per denomination and types a value for each payment form, and the form shows the
' difference from the day's sales. Generating then stores the closing and prints a management
' report on the fiscal printer. Carrega_Dados_Padrao picks the mode: with no stored closing for
' that date and printer, this user's work rows are rebuilt and can be edited; otherwise the stored
' closing is shown read-only. Grid edits reach the work rows through Atualiza_Moeda and
' Atualiza_Forma_Pagamento, Atualiza_Totais recomputes the labels, and btn_Gerar_Click copies the
' work rows into TBL_PDV_FECHAMENTO_CAIXA before printing and deleting them.
Imports ADODB

Public Class frm_Fechamento_Caixa
    'Permisões de Acesso
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Data chain for the coin grid. Carrega_Grid_Moedas clears this DataSet and has a new adapter
    ''' fill it into a table named DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA, whichever source it queried.
    ''' That table is then bound through Bs_Caixa_Moeda to dgv_Caixa_Moeda.
    ''' </summary>
    Dim Ds_Caixa_Moeda As New DataSet
    Dim Bs_Caixa_Moeda As New BindingSource
    ''' <summary>
    ''' Replaced on every coin load and used only for Fill; nothing is written back through it.
    ''' </summary>
    Dim Dt_Adapter_Caixa_Moeda As OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Same chain for the payment-form grid, filled by Carrega_Grid_Forma_Pagamento under the same
    ''' table name.
    ''' </summary>
    Dim Ds_Caixa_Forma_Pagamento As New DataSet
    Dim Bs_Caixa_Forma_Pagamento As New BindingSource
    Dim Dt_Adapter_Caixa_Forma_Pagamento As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' True while a closing may still be generated: the grids then read this user's work rows and
    ''' accept edits. Carrega_Dados_Padrao sets it True, and sets it False when a closing already
    ''' exists for the printer and movement date. Both grid loads then read the stored closing, and
    ''' btn_Gerar is disabled.
    ''' </summary>
    Dim X_Gerar As Boolean = False

    ''' <summary>
    ''' Takes the navigator and button images from the shared image list on frm_Principal. A failure
    ''' stops the remaining assignments and is shown in a message box; the form still loads.
    ''' </summary>
    Private Sub Carrega_Imagens()
        'Botões Navegação
        Try
            Me.nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Limpar.Image = frm_Principal.img_Menus.Images(23)
            Me.btn_Gerar.Image = frm_Principal.img_Menus.Images(20)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Reads this form's permission row for the logged user through Abrir_RecordSet. When insert,
    ''' delete and alter are all False, it appends " - SOMENTE LEITURA" to the title; no control is
    ''' disabled here. With no matching row, reading Fields at end of file raises, and Trata_Erros
    ''' reports it.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try
            ' Se o Usuário Não Tiver Permissão Selecionado Como Somente Leitura
            '..................................................................
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status bar repaint before the query holds the UI thread; the other
            ' status updates in this form pair with DoEvents for the same reason.
            Application.DoEvents()
            ' Abre a Conexão com o Banco
            '...........................
            With TbPermissoes
                .ActiveConnection = ConexaoBd.CnBanco
                ' Define que o Tipo de Cursor Vai Ser Client-Side, Ideal Para Trabalhar Desconectado do Banco
                '..........................................................................................
                .CursorLocation = CursorLocationEnum.adUseClient
                Dim strSql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" & Me.Name & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ")"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbPermissoes, strSql)
                strSql = String.Empty

                ' Verifica se o Usuário Não Possui Permissões de Acesso
                '......................................................
                If TbPermissoes.Fields("X_INCLUIR").Value = False And TbPermissoes.Fields("X_EXCLUIR").Value = False And TbPermissoes.Fields("X_ALTERAR").Value = False Then
                    Me.Text &= " - SOMENTE LEITURA"
                End If
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' Entry point for Pesquisar, from both the button and the shortcut. The order matters: the
    ''' mode is settled first, the work rows are rebuilt next, and only then are the grids loaded.
    ''' Both loads branch on X_Gerar, and the payment load inserts the sales totals only when it is
    ''' True.
    ''' </summary>
    Private Sub Carrega_Dados_Padrao()
        Try
            ' Generation mode is assumed first and editing re-enabled. Moving from a date that has
            ' a closing to one that has none therefore makes the grids editable again.
            X_Gerar = True
            btn_Gerar.Enabled = True
            dgv_Caixa_Moeda.ReadOnly = False
            dgv_Caixa_Forma_Pagamento.ReadOnly = False

            ' An invalid movement date is only flagged here. The ErrorProvider check below is what
            ' stops the load, and every query that follows reads the date through CDate.
            If Not IsDate(txt_DtMovimento.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtMovimento, "A Data de Movimento é Obrigatório.")
            End If
            'Verifica Existencia de Campos Não Validados
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos Que Ainda Não Foram Válidados. Favor Corrigir!", vbCritical + vbOKOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            ' The closing is looked up by printer and by DT_LANCAMENTO equal to the movement date
            ' at midnight, the value btn_Gerar_Click stores. Any matching row switches to
            ' consultation mode, and the load continues to show it.
            If Busca_Count("TBL_PDV_FECHAMENTO_CAIXA", "CD_IMPRESSORA = " & Cd_Impressora & " AND (DT_LANCAMENTO = CONVERT(DATETIME, '" & Format(CDate(txt_DtMovimento.Text), "yyyy-MM-dd") & "', 102))") > 0 Then
                MsgBox("Fechamento de Caixa Desta Data Já Foi Efetuado!" & vbNewLine & "Fechamento Disponível Somente Para Consulta.", vbInformation + vbOKOnly, My.Application.Info.Title)
                btn_Gerar.Enabled = False
                X_Gerar = False
                dgv_Caixa_Moeda.ReadOnly = True
                dgv_Caixa_Forma_Pagamento.ReadOnly = True
            End If

            frm_Principal.st_Status.Text = "Aguarde... Carregando Dados Padrão."
            Application.DoEvents()

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária Fechamento de Caixa."
            Application.DoEvents()
            ' This user's work rows are emptied before the rows are rebuilt, in
            ' consultation mode as well.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA WHERE CD_USUARIO = " & Codigo_Usuario)
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_PDV_FECHAMENTO_CAIXA WHERE CD_USUARIO = " & Codigo_Usuario)

            ' Twelve denomination rows, from 0.01 to 100.00, are added with CD_FORMA_PAGAMENTO 0
            ' and the face value in DS_FORMA_PAGAMENTO. The coin grid casts that value to
            ' DECIMAL(18,2), and the coin edit handler multiplies it by the counted quantity.
            ' Adding a denomination means adding one more of these statements.
            frm_Principal.st_Status.Text = "Aguarde... Inserindo Moedas."
            Application.DoEvents()
            '----------------------------------------------------------------------
            'MOEDAS
            '----------------------------------------------------------------------
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ", 0, 0.01, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 0.05, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 0.10, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 0.25, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 0.50, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 1.00, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 2.00, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 5.00, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 10.00, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 20.00, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 50.00, GETDATE())")
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO) VALUES (" & Codigo_Usuario & ",0, 100.00, GETDATE())")
            ' Coins load first, then payment forms. The payment load gets X_Gerar as its insert
            ' switch, so consultation mode adds no sales totals to the work rows.
            Carrega_Grid_Moedas()
            Carrega_Grid_Forma_Pagamento(X_Gerar)

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the coin grid. In consultation mode it reads stored rows with X_MOEDA = 1 for the
    ''' movement date and printer; while generating, it reads this user's work rows with X_MOEDA =
    ''' 1.
    ''' </summary>
    Private Sub Carrega_Grid_Moedas()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando dados das Moedas."
            Application.DoEvents()
            Dim strSQL As String = ""
            Loading_Inicia()

            ' Clear removes the rows but keeps the table and its columns, so the Fill below starts
            ' from an empty table, not on top of the previous load.
            Ds_Caixa_Moeda.Clear()
            'limpamos o grid
            dgv_Caixa_Moeda.DataSource = Nothing

            If X_Gerar = False Then
                ' The denomination is cast to DECIMAL(18,2) so it arrives as a number, e.g. 0.25
                ' rather than text. The stored closing is matched on DT_LANCAMENTO equal to the
                ' movement date at midnight.
                strSQL = "SELECT CD_ID, CD_FORMA_PAGAMENTO, CAST(DS_FORMA_PAGAMENTO AS DECIMAL(18,2)) AS DS_FORMA_PAGAMENTO, DT_LANCAMENTO, VL_TOTAL, VL_TOTAL_DIGITADO, VL_TOTAL_CANCELADO, " & _
                         "VL_TOTAL_DESCONTO, VL_TOTAL_ACRESCIMO, X_MOEDA, VL_TOTAL_TROCO, NR_QUANTIDADE " & _
                         "FROM DBO.TBL_PDV_FECHAMENTO_CAIXA " & _
                         "WHERE X_MOEDA = 1 AND (DT_LANCAMENTO = CONVERT(DATETIME, '" & Format(CDate(txt_DtMovimento.Text), "yyyy-MM-dd") & "', 102)) AND CD_IMPRESSORA = " & Cd_Impressora
            Else
                ' In generation mode the coin rows are filtered only by user, with no date or
                ' printer. The rows for this user are the ones Carrega_Dados_Padrao has just
                ' rebuilt.
                strSQL = "SELECT CD_ID, CD_FORMA_PAGAMENTO, CAST(DS_FORMA_PAGAMENTO AS DECIMAL(18,2)) AS DS_FORMA_PAGAMENTO, DT_LANCAMENTO, VL_TOTAL, VL_TOTAL_DIGITADO, VL_TOTAL_CANCELADO, " & _
                         "VL_TOTAL_DESCONTO, VL_TOTAL_ACRESCIMO, X_MOEDA, VL_TOTAL_TROCO, NR_QUANTIDADE " & _
                         "FROM DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA " & _
                         "WHERE X_MOEDA = 1 AND CD_USUARIO = " & Codigo_Usuario
            End If
            ' The adapter builds its own OleDb connection from the ADO connection string instead
            ' of using CnBanco; the ADO statements in this form run on CnBanco.
            Dt_Adapter_Caixa_Moeda = New OleDb.OleDbDataAdapter(strSQL, ConexaoBd.CnBanco.ConnectionString)
            Dt_Adapter_Caixa_Moeda.Fill(Ds_Caixa_Moeda, "DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA")

            Bs_Caixa_Moeda.DataSource = Ds_Caixa_Moeda
            Bs_Caixa_Moeda.DataMember = Ds_Caixa_Moeda.Tables("DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA").TableName
            ' nav_Bar points at the coin rows only until the payment load repoints it, which
            ' Carrega_Dados_Padrao runs right after.
            nav_Bar.BindingSource = Bs_Caixa_Moeda
            dgv_Caixa_Moeda.DataSource = Bs_Caixa_Moeda

            Loading_Fim()
            strSQL = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' When X_Inserir is True, copies the day's net sales per payment form into this user's work
    ''' rows. It then reloads the payment grid, summing VL_TOTAL per payment type, description and
    ''' typed value, from the stored closing or the work rows depending on X_Gerar. Only
    ''' Carrega_Dados_Padrao passes True, and only in generation mode; every reload after an edit
    ''' passes False.
    ''' </summary>
    Private Sub Carrega_Grid_Forma_Pagamento(ByVal X_Inserir As Boolean)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando dados do Detalhamento."
            Application.DoEvents()
            Dim strSQL As String = ""
            Loading_Inicia()

            Ds_Caixa_Forma_Pagamento.Clear()
            'limpamos o grid
            dgv_Caixa_Forma_Pagamento.DataSource = Nothing

            Dim X_Where As String = String.Empty
            ' Sales rows count when they belong to this printer, have no CD_REDUCAO_Z and have
            ' CD_STATUS 2. With a valid movement date they are also limited to that whole day,
            ' from 00:00:00.000 to 23:59:59.000; without one, no date limit is added.
            X_Where = " CD_IMPRESSORA = " & Cd_Impressora & " AND CD_REDUCAO_Z IS NULL AND CD_STATUS = 2"
            If IsDate(txt_DtMovimento.Text) Then
                X_Where &= " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtMovimento.Text), "yyyy-MM-dd 00:00:00.000") & "', 102)" & _
                               " AND CONVERT(DATETIME, '" & Format(CDate(txt_DtMovimento.Text), "yyyy-MM-dd 23:59:59.000") & "', 102))"
            End If

            If X_Inserir = True Then
                ' Each inserted row holds the net received, SUM(VL_TOTAL) - SUM(VL_TROCO): sales
                ' of 100,00 and 50,00 with 20,00 given as change insert 130,00. Because
                ' DT_LANCAMENTO is also grouped, one payment form can yield several rows, and the
                ' grid query below adds them up again. X_MOEDA is written as 0 and
                ' VL_TOTAL_DIGITADO is left unset.
                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_PDV_FECHAMENTO_CAIXA(CD_USUARIO, " & _
                                          "           CD_TIPO_PAGAMENTO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, X_MOEDA, DT_LANCAMENTO, VL_TOTAL) " & _
                                          "SELECT " & Codigo_Usuario & ", CD_TIPO_PAGAMENTO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, 0, " & _
                                          "      GETDATE(), " & _
                                          "    SUM(VL_TOTAL) - SUM(VL_TROCO) " & _
                                          "FROM DBO.SRE_PDV_FECHAMENTO_CAIXA " & _
                                          "WHERE " & X_Where & _
                                          " GROUP BY CD_TIPO_PAGAMENTO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, DT_LANCAMENTO")
            End If

            If X_Gerar = False Then
                ' VL_TOTAL_DIGITADO is part of the grouping, so all rows of one description show
                ' as a single line only while they carry the same typed value.
                strSQL = "SELECT CD_TIPO_PAGAMENTO, DS_FORMA_PAGAMENTO, SUM(VL_TOTAL) AS VL_TOTAL, VL_TOTAL_DIGITADO " & _
                         "FROM DBO.TBL_PDV_FECHAMENTO_CAIXA " & _
                         "WHERE (DT_LANCAMENTO = CONVERT(DATETIME, '" & Format(CDate(txt_DtMovimento.Text), "yyyy-MM-dd") & "', 102)) " & _
                         "AND X_MOEDA = 0 AND CD_IMPRESSORA = " & Cd_Impressora & _
                         " GROUP BY CD_TIPO_PAGAMENTO, DS_FORMA_PAGAMENTO, VL_TOTAL_DIGITADO ORDER BY DS_FORMA_PAGAMENTO"
            Else
                ' The generation query reads this user's work rows with no date or printer filter,
                ' in the same grouping and order as the stored one.
                strSQL = "SELECT CD_TIPO_PAGAMENTO, DS_FORMA_PAGAMENTO, SUM(VL_TOTAL) AS VL_TOTAL, VL_TOTAL_DIGITADO " & _
                         "FROM DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA " & _
                         "WHERE CD_USUARIO = " & Codigo_Usuario & " AND X_MOEDA = 0" & _
                         " GROUP BY CD_TIPO_PAGAMENTO, DS_FORMA_PAGAMENTO, VL_TOTAL_DIGITADO ORDER BY DS_FORMA_PAGAMENTO"
            End If

            ' The table name given to Fill only labels the DataSet table; the BindingSource below
            ' selects the table by that name.
            Dt_Adapter_Caixa_Forma_Pagamento = New OleDb.OleDbDataAdapter(strSQL, ConexaoBd.CnBanco.ConnectionString)
            Dt_Adapter_Caixa_Forma_Pagamento.Fill(Ds_Caixa_Forma_Pagamento, "DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA")

            Bs_Caixa_Forma_Pagamento.DataSource = Ds_Caixa_Forma_Pagamento
            Bs_Caixa_Forma_Pagamento.DataMember = Ds_Caixa_Forma_Pagamento.Tables("DBO.SRE_TMP_PDV_FECHAMENTO_CAIXA").TableName
            nav_Bar.BindingSource = Bs_Caixa_Forma_Pagamento
            dgv_Caixa_Forma_Pagamento.DataSource = Bs_Caixa_Forma_Pagamento

            ' Payment type 0 rows are locked. Atualiza_Moeda writes the coin total into the type-0
            ' work row, so that row's typed value comes from the coin grid, not from the keyboard.
            For i As Long = 0 To dgv_Caixa_Forma_Pagamento.RowCount - 1
                If dgv_Caixa_Forma_Pagamento.Rows(i).Cells("CD_TIPO_PAGAMENTO_DETALHAMENTO").Value = 0 Then
                    dgv_Caixa_Forma_Pagamento.Rows(i).ReadOnly = True
                End If
            Next

            Loading_Fim()
            strSQL = String.Empty
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the edited coin row as quantity times denomination, sends every coin row to the
    ''' work rows and refreshes the labels. A null or non-numeric quantity or denomination counts as
    ''' 0, so that row's value becomes 0. Example: quantity 4 on the 0.25 row gives 1,00.
    ''' </summary>
    Private Sub dgv_Caixa_Moeda_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_Caixa_Moeda.CellEndEdit
        Try
            Dim Vl_Quant As String = ""
            Dim Vl_Atual As String = ""

            ' A null cell becomes the text "0"; the numeric checks below then catch anything else
            ' that is not a number.
            If IsDBNull(dgv_Caixa_Moeda.CurrentRow.Cells("NR_QUANTIDADE").Value) = False Then
                Vl_Quant = dgv_Caixa_Moeda.CurrentRow.Cells("NR_QUANTIDADE").Value
            Else
                Vl_Quant = "0"
            End If

            If IsDBNull(dgv_Caixa_Moeda.CurrentRow.Cells("DS_FORMA_PAGAMENTO").Value) = False Then
                Vl_Atual = dgv_Caixa_Moeda.CurrentRow.Cells("DS_FORMA_PAGAMENTO").Value
            Else
                Vl_Atual = "0"
            End If

            If Not IsNumeric(Vl_Quant) Then
                Vl_Quant = 0
            End If
            ' Replacing a decimal point with a comma before CDbl reads the denomination correctly
            ' under a culture with a comma decimal separator, which the comma-formatted labels in
            ' this form also assume.
            If Not IsNumeric(Vl_Atual) Then
                Vl_Atual = 0
            End If

            'Seta o valor na Grid
            dgv_Caixa_Moeda.CurrentRow.Cells("VL_TOTAL_DIGITADO").Value = CDbl(Vl_Quant) * CDbl(Replace(Vl_Atual, ".", ","))
            ' Atualiza_Moeda ends by reloading the payment grid, so Atualiza_Totais reads a cash
            ' row that already holds the new coin total.
            Atualiza_Moeda()
            Atualiza_Totais()

            If dgv_Caixa_Moeda.Columns("NR_QUANTIDADE").Visible = True Then
                ' The current cell goes back to the quantity of the first row, not to the row
                ' after the edited one.
                dgv_Caixa_Moeda.CurrentCell = dgv_Caixa_Moeda.Item("NR_QUANTIDADE", 0)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Normalises a typed payment value to two decimals with a comma, e.g. 12,5 becomes 12,50.
    ''' Blank or non-numeric input becomes 0,00. The work rows and labels are then updated after the
    ''' event returns.
    ''' </summary>
    Private Sub dgv_Caixa_Forma_Pagamento_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_Caixa_Forma_Pagamento.CellEndEdit
        Try
            Dim Vl_Atual As String = ""

            If IsDBNull(dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value) = False Then
                Vl_Atual = dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value
            Else
                Vl_Atual = "0,00"
            End If

            If Not IsNumeric(Vl_Atual) Then
                Vl_Atual = 0
            End If

            dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value = Replace(Format(CDbl(Vl_Atual), "##0.00"), ".", ",")

            ' The grid, which Atualiza_Totais binds again, moves its current cell on after this event
            ' when Enter ended the edit: the totals follow once it has. Sair and Limpar end the edit
            ' by unbinding the grid: then there is nothing to total.
            BeginInvoke(New MethodInvoker(Sub()
                                              If dgv_Caixa_Forma_Pagamento.DataSource Is Nothing Then Exit Sub
                                              ' Atualiza_Forma_Pagamento already ends with
                                              ' Atualiza_Totais; the call after it recomputes the
                                              ' labels again from the grid.
                                              Atualiza_Forma_Pagamento()
                                              Atualiza_Totais()

                                              If dgv_Caixa_Forma_Pagamento.Columns("VL_TOTAL_DIGITADO_DETALHAMENTO").Visible = True Then
                                                  ' As in the coin grid, the current cell returns to
                                                  ' the first row's typed value.
                                                  dgv_Caixa_Forma_Pagamento.CurrentCell = dgv_Caixa_Forma_Pagamento.Item("VL_TOTAL_DIGITADO_DETALHAMENTO", 0)
                                              End If
                                          End Sub))
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Handling DataError stops the grid from showing its default error dialog for a value it
    ''' cannot convert or commit.
    ''' </summary>
    Private Sub dgv_Caixa_Moeda_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgv_Caixa_Moeda.DataError
    End Sub

    ''' <summary>
    ''' Same for the payment grid.
    ''' </summary>
    Private Sub dgv_Caixa_Forma_Pagamento_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgv_Caixa_Forma_Pagamento.DataError
    End Sub

    ''' <summary>
    ''' The grid may reuse one editing control for several cells. Removing the key filter first, and
    ''' attaching it only for column index 1, keeps it from being attached twice or staying on
    ''' another column.
    ''' </summary>
    Private Sub dgv_Caixa_Moeda_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgv_Caixa_Moeda.EditingControlShowing
        RemoveHandler e.Control.KeyPress, AddressOf Grid_Numeros_Integer
        If CType(sender, DataGridView).CurrentCell.ColumnIndex = 1 Then
            AddHandler e.Control.KeyPress, AddressOf Grid_Numeros_Integer
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the payment grid, again only for column index 1.
    ''' </summary>
    Private Sub dgv_Caixa_Forma_Pagamento_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgv_Caixa_Forma_Pagamento.EditingControlShowing
        RemoveHandler e.Control.KeyPress, AddressOf Grid_Numeros_Integer
        If CType(sender, DataGridView).CurrentCell.ColumnIndex = 1 Then
            AddHandler e.Control.KeyPress, AddressOf Grid_Numeros_Integer
        End If
    End Sub

    ''' <summary>
    ''' Writes the coin count into the work rows. The type-0 payment row's typed value is rebuilt as
    ''' the sum of every coin row's value, and each coin row, found by CD_ID, gets its own value and
    ''' quantity. Example: 4 × 0,25 and 2 × 10,00 leave 21.00 on the cash row. Values pass through
    ''' CDbl and have the comma changed to a point, which the SQL literal needs.
    ''' </summary>
    Private Sub Atualiza_Moeda()
        Try
            ' Zeroing first makes the loop below a fresh sum, so counts from earlier edits are not
            ' added again.
            ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = 0 WHERE CD_TIPO_PAGAMENTO = 0 AND X_MOEDA = 0 AND CD_USUARIO  = " & Codigo_Usuario)
            For i As Integer = 0 To dgv_Caixa_Moeda.RowCount - 1
                If Not IsDBNull(dgv_Caixa_Moeda.Rows(i).Cells("NR_QUANTIDADE").Value) Then
                    ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = VL_TOTAL_DIGITADO + " & Replace(CDbl(dgv_Caixa_Moeda.Rows(i).Cells("VL_TOTAL_DIGITADO").Value), ",", ".") & " WHERE CD_TIPO_PAGAMENTO = 0 AND X_MOEDA = 0 AND CD_USUARIO  = " & Codigo_Usuario)
                    ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = " & Replace(CDbl(dgv_Caixa_Moeda.Rows(i).Cells("VL_TOTAL_DIGITADO").Value), ",", ".") & ", NR_QUANTIDADE = " & Replace(CDbl(dgv_Caixa_Moeda.Rows(i).Cells("NR_QUANTIDADE").Value), ",", ".") & " WHERE CD_ID = " & dgv_Caixa_Moeda.Rows(i).Cells("CD_ID").Value & " AND X_MOEDA = 1 AND CD_USUARIO  = " & Codigo_Usuario)
                Else
                    ' A null quantity is set to 0 in the grid, so the update below writes a number
                    ' for it.
                    dgv_Caixa_Moeda.Rows(i).Cells("NR_QUANTIDADE").Value = 0
                    ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = VL_TOTAL_DIGITADO + " & Replace(CDbl(dgv_Caixa_Moeda.Rows(i).Cells("VL_TOTAL_DIGITADO").Value), ",", ".") & " WHERE CD_TIPO_PAGAMENTO = 0 AND X_MOEDA = 0 AND CD_USUARIO  = " & Codigo_Usuario)
                    ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = " & Replace(CDbl(dgv_Caixa_Moeda.Rows(i).Cells("VL_TOTAL_DIGITADO").Value), ",", ".") & ", NR_QUANTIDADE = " & Replace(CDbl(dgv_Caixa_Moeda.Rows(i).Cells("NR_QUANTIDADE").Value), ",", ".") & " WHERE CD_ID = " & dgv_Caixa_Moeda.Rows(i).Cells("CD_ID").Value & " AND X_MOEDA = 1 AND CD_USUARIO  = " & Codigo_Usuario)
                End If
            Next
            ' Reloading without insert shows the new coin total on the cash row.
            Carrega_Grid_Forma_Pagamento(False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the typed payment values back into the work rows, matched by description. All payment
    ''' rows, the type-0 cash row included, are zeroed first and then get the grid value, so the
    ''' cash row gets back the coin total it shows.
    ''' </summary>
    Private Sub Atualiza_Forma_Pagamento()
        Try
            ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = 0 WHERE X_MOEDA = 0 AND CD_USUARIO  = " & Codigo_Usuario)
            For i As Integer = 0 To dgv_Caixa_Forma_Pagamento.RowCount - 1
                ' Every work row with this description gets the same amount, which keeps them on
                ' one grid line after the reload. A quote in the description is doubled so it
                ' cannot end the SQL literal.
                ConexaoBd.CnBanco.Execute("UPDATE TMP_PDV_FECHAMENTO_CAIXA SET VL_TOTAL_DIGITADO = VL_TOTAL_DIGITADO + " & Replace(CDbl(dgv_Caixa_Forma_Pagamento.Rows(i).Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value), ",", ".") & " WHERE X_MOEDA = 0 AND DS_FORMA_PAGAMENTO = '" & Replace(dgv_Caixa_Forma_Pagamento.Rows(i).Cells("DS_FORMA_PAGAMENTO_DETALHAMENTO").Value & "", "'", "''") & "' AND CD_USUARIO  = " & Codigo_Usuario)
            Next
            Atualiza_Totais()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the labels from the payment grid. Total is the sum of VL_TOTAL, Digitado is the sum of
    ''' typed values, and Diferenca is Digitado minus Total, so 145,00 typed against 150,00 sold
    ''' shows -5,00. The labels hold comma text and are read back with CDbl on every pass.
    ''' </summary>
    Private Sub Atualiza_Totais()
        Try
            lbl_Vl_Total.Text = "0,00"
            lbl_Vl_Total_Digitado.Text = "0,00"
            lbl_Vl_Diferenca.Text = "0,00"

            ' With two or more rows, all of them are added; each pass also reloads the payment
            ' grid from the work rows without inserting.
            If dgv_Caixa_Forma_Pagamento.RowCount > 1 Then
                For i As Integer = 0 To dgv_Caixa_Forma_Pagamento.RowCount - 1
                    ' Format with ##0.00, then a point changed to a comma: a running 1234.5 shows
                    ' as 1234,50, with no thousands separator.
                    lbl_Vl_Total.Text = Replace(Format(CDbl(lbl_Vl_Total.Text) + CDbl(dgv_Caixa_Forma_Pagamento.Rows(i).Cells("VL_TOTAL_DETALHAMENTO").Value), "##0.00"), ".", ",")
                    lbl_Vl_Total_Digitado.Text = Replace(Format(CDbl(lbl_Vl_Total_Digitado.Text) + CDbl(dgv_Caixa_Forma_Pagamento.Rows(i).Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value), "##0.00"), ".", ",")
                    lbl_Vl_Diferenca.Text = Replace(Format(CDbl(lbl_Vl_Total_Digitado.Text) - CDbl(lbl_Vl_Total.Text), "##0.00"), ".", ",")
                    Carrega_Grid_Forma_Pagamento(False)
                Next
            Else
                ' With a single row its own values are shown, and a null cell is shown as 0,00.
                If IsDBNull(dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DETALHAMENTO").Value) = False Then
                    lbl_Vl_Total.Text = Replace(Format(CDbl(dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DETALHAMENTO").Value), "##0.00"), ".", ",")
                Else
                    lbl_Vl_Total.Text = "0,00"
                End If

                If IsDBNull(dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value) = False Then
                    lbl_Vl_Total_Digitado.Text = Replace(Format(CDbl(dgv_Caixa_Forma_Pagamento.CurrentRow.Cells("VL_TOTAL_DIGITADO_DETALHAMENTO").Value), "##0.00"), ".", ",")
                Else
                    lbl_Vl_Total_Digitado.Text = "0,00"
                End If

                lbl_Vl_Diferenca.Text = Replace(Format(CDbl(lbl_Vl_Total_Digitado.Text) - CDbl(lbl_Vl_Total.Text), "##0.00"), ".", ",")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the three labels to 0,00; Load and Limpar call it before any totals exist.
    ''' </summary>
    Private Sub Formata_Campos()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            lbl_Vl_Total.Text = "0,00"
            lbl_Vl_Total_Digitado.Text = "0,00"
            lbl_Vl_Diferenca.Text = "0,00"


            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub Alinha_Header()
        ' Metodo que alinha o header dos grids.
        Try
            'MOEDAS
            '-------------------------------------------------------------------------
            dgv_Caixa_Moeda.Columns("DS_FORMA_PAGAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Caixa_Moeda.Columns("NR_QUANTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Caixa_Moeda.Columns("VL_TOTAL_DIGITADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Turning off AutoGenerateColumns before any binding means only the grid's own columns
            ' are filled. Query columns with no matching grid column are not added.
            dgv_Caixa_Moeda.AutoGenerateColumns = False
            '-------------------------------------------------------------------------
            'DETALHAMENTO
            '-------------------------------------------------------------------------
            dgv_Caixa_Forma_Pagamento.Columns("DS_FORMA_PAGAMENTO_DETALHAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Caixa_Forma_Pagamento.Columns("VL_TOTAL_DETALHAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Caixa_Forma_Pagamento.Columns("VL_TOTAL_DIGITADO_DETALHAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Caixa_Forma_Pagamento.AutoGenerateColumns = False
            '-------------------------------------------------------------------------

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub Limpar()
        Try
            ' Removes only this user's work rows, unbinds both grids and re-enables generation. A count
            ' or value still in edit is taken first, while its rows are there to total.
            dgv_Caixa_Moeda.EndEdit()
            dgv_Caixa_Forma_Pagamento.EndEdit()
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_PDV_FECHAMENTO_CAIXA WHERE CD_USUARIO = " & Codigo_Usuario)

            dgv_Caixa_Moeda.DataSource = Nothing
            dgv_Caixa_Forma_Pagamento.DataSource = Nothing
            ' Only btn_Gerar is re-enabled here; X_Gerar and the grids' read-only state keep their
            ' values until the next load.
            btn_Gerar.Enabled = True

            txt_DtFechamento.Focus()

            Application.DoEvents()
            Type_Cast(Me)
            Formata_Campos()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtFechamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFechamento.GotFocus
        Try
            ComFocus(txt_DtFechamento, "Data para o Fechamento do Caixa.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtFechamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFechamento.LostFocus
        Try
            SemFocus(txt_DtFechamento, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_txt_DtFechamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFechamento.KeyPress
        ' Enter becomes Tab so the user moves to the next field; each key, Enter included, is then
        ' replaced by the character Numeros returns for its code.
        If e.KeyChar = Chr(13) Then SendKeys.Send("{TAB}")
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_DtFechamento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFechamento.Validating
        ' Irá primeiramente verificar se o campo está vazio, se estiver 
        ' vazio ele passará o set de Erro. Senão passará para a Function 
        ' de cálculo, esta function ao perceber que o campo está 
        ' vazio emitirá novamente o foco e não permitirá o avanço.
        Try
            If Trim(txt_DtFechamento.Text) <> "" Then
                If Format_Data(txt_DtFechamento, txt_DtFechamento.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' An empty closing date is only flagged and Cancel stays False, so focus may
                ' leave. btn_Gerar_Click stops on the flag through Verifica_ErrorProvider.
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtFechamento, "Data de Fechamento é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The movement date drives every grid query, the existence check and the DT_LANCAMENTO written
    ''' by btn_Gerar_Click.
    ''' </summary>
    Private Sub txt_DtMovimento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtMovimento.GotFocus
        ComFocus(txt_DtMovimento, "Data Movimento.", 0)
    End Sub

    Private Sub txt_DtMovimento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtMovimento.LostFocus
        SemFocus(txt_DtMovimento, 1)
    End Sub

    ''' <summary>
    ''' Same key handling as the closing date.
    ''' </summary>
    Private Sub txt_DtMovimento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtMovimento.KeyPress
        If e.KeyChar = Chr(13) Then SendKeys.Send("{TAB}")
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_DtMovimento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtMovimento.Validating
        ' Irá primeiramente verificar se o campo está vazio, se estiver 
        ' vazio ele passará o set de Erro. Senão passará para a Function 
        ' de cálculo, esta function ao perceber que o campo está 
        ' vazio emitirá novamente o foco e não permitirá o avanço.
        Try
            If Trim(txt_DtMovimento.Text) <> "" Then
                If Format_Data(txt_DtMovimento, txt_DtMovimento.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' Flagged only; Carrega_Dados_Padrao stops on it through Verifica_ErrorProvider.
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtMovimento, "Data de Movimento é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts. Each branch acts and exits, so a key press starts at most one action.
    ''' Cd_Pesquisar, Cd_Cancelar and Cd_InfoTab act only without Shift; Cd_Sair acts with or
    ''' without Shift, and Escape only without.
    ''' </summary>
    Private Sub frm_Fechamento_Caixa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            'Pesquisa
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                ' frm_Nome is set to this form before the load; btn_Pesquisar_Click does not set
                ' it.
                frm_Nome = Me.Name
                Carrega_Dados_Padrao()
                Exit Sub
            End If

            'Cancelar
            If e.KeyCode = Cd_Cancelar And e.Shift = False Then
                e.Handled = False
                If txt_DtFechamento.Enabled = True Then txt_DtFechamento.Focus()
                Type_Cast(Me)
                ' Cancel unbinds both grids and then clears through Limpar, which deletes the work
                ' rows and zeroes the labels.
                dgv_Caixa_Moeda.DataSource = Nothing
                dgv_Caixa_Forma_Pagamento.DataSource = Nothing
                Limpar()
                Exit Sub
            End If

            'Informação Tabela
            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Informacao_Tabelas receives this form together with the table name and the view
                ' name.
                Informacao_Tabelas(Me, "TBL_PDV_FECHAMENTO_CAIXA", "SEL_PDV_FECHAMENTO_CAIXA")
                Exit Sub
            End If

            'Sair
            If e.KeyCode = Cd_Sair Or (e.KeyCode = Keys.Escape And e.Shift = False) Then
                ' The user's work rows are removed before the form closes, so a closing not yet
                ' generated is lost. A count or value still in edit is taken first.
                dgv_Caixa_Moeda.EndEdit()
                dgv_Caixa_Forma_Pagamento.EndEdit()
                ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_PDV_FECHAMENTO_CAIXA WHERE CD_USUARIO = " & Codigo_Usuario)
                dgv_Caixa_Moeda.DataSource = Nothing
                dgv_Caixa_Forma_Pagamento.DataSource = Nothing
                e.Handled = False
                ' Close runs the normal closing sequence, whereas btn_Sair_Click disposes the form
                ' directly.
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Fechamento_Caixa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Setup order: title suffix, shared configuration, images, and grid headers, which also turn
    ''' off column generation before any binding. The labels are then zeroed and focus goes to the
    ''' closing date. No data loads until Pesquisar is used.
    ''' </summary>
    Private Sub frm_Fechamento_Caixa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
            ' When frm_Principal has a standard message, it is appended in parentheses to the
            ' title.
            Me.Text = String.Format("{0} ({1})", Me.Text, frm_Principal.mensagemPadraoPafNFCe)
        End If

        Carrega_Configuracoes_Formulario(Me)
        Carrega_Imagens()
        Alinha_Header()
        Formata_Campos()
        txt_DtFechamento.Focus()
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Same load as the Pesquisar shortcut, without setting frm_Nome.
            Carrega_Dados_Padrao()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' As with the exit key, the user's work rows are removed before the form goes away, once
            ' a count or value still in edit is taken.
            dgv_Caixa_Moeda.EndEdit()
            dgv_Caixa_Forma_Pagamento.EndEdit()
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_PDV_FECHAMENTO_CAIXA WHERE CD_USUARIO = " & Codigo_Usuario)
            dgv_Caixa_Moeda.DataSource = Nothing
            dgv_Caixa_Forma_Pagamento.DataSource = Nothing
            ' Disposing the form closes it and releases it at once.
            Me.Dispose()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Limpar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Limpar.Click
        Try
            Limpar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the closing once the closing date is valid, both grids have rows and the user
    ''' confirms. Each work row of this user is copied into TBL_PDV_FECHAMENTO_CAIXA with the
    ''' closing date, movement date, printer and server time. The receipt is then printed and the
    ''' work rows deleted. With either grid empty, nothing happens and no message is shown.
    ''' </summary>
    Private Sub btn_Gerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Gerar.Click
        Try
            'VERIFICAÇÃO INICIAL -------------------------------------------------------
            If Not IsDate(txt_DtFechamento.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtFechamento, "A Data de Fechamento é Obrigatório.")
            End If
            'Verifica Existencia de Campos Não Validados
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos Que Ainda Não Foram Válidados. Favor Corrigir!", vbCritical + vbOKOnly, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If
            '----------------------------------------------------------------------------
            If dgv_Caixa_Moeda.RowCount > 0 Then
                If dgv_Caixa_Forma_Pagamento.RowCount > 0 Then
                    If MsgBox("CONFIRMA O FECHAMENTO DE CAIXA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        frm_Principal.st_Status.Text = "Aguarde... Gerando Fechamento de Caixa."
                        Application.DoEvents()
                        ' DT_FECHAMENTO takes the closing date and DT_LANCAMENTO the movement
                        ' date. The existence check in Carrega_Dados_Padrao and the consultation
                        ' queries look up DT_LANCAMENTO by the movement date.
                        ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_PDV_FECHAMENTO_CAIXA(CD_USUARIO, " & _
                                                  "            CD_USUARIOAT, " & _
                                                  "            CD_TIPO_PAGAMENTO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, " & _
                                                  "            DT_FECHAMENTO, " & _
                                                  "            DT_LANCAMENTO, " & _
                                                  "            NR_QUANTIDADE, VL_TOTAL, VL_TOTAL_DIGITADO, X_MOEDA, CD_IMPRESSORA, DT_ATUALIZACAO) " & _
                                                  "SELECT " & Codigo_Usuario & ", " & Codigo_Usuario & ", CD_TIPO_PAGAMENTO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, " & _
                                                  "CONVERT(DATETIME, '" & Format(CDate(txt_DtFechamento.Text), "yyyy-MM-dd") & "', 102), " & _
                                                  "CONVERT(DATETIME, '" & Format(CDate(txt_DtMovimento.Text), "yyyy-MM-dd") & "', 102), " & _
                                                  "    NR_QUANTIDADE, VL_TOTAL, VL_TOTAL_DIGITADO, X_MOEDA, " & Cd_Impressora & ", GETDATE() " & _
                                                  "    FROM DBO.TMP_PDV_FECHAMENTO_CAIXA " & _
                                                  "WHERE CD_USUARIO = " & Codigo_Usuario)
                    Else
                        ' Declining keeps the work rows, so the count can still be edited and
                        ' generated later.
                        txt_DtFechamento.Focus()
                        frm_Principal.st_Status.Text = "Fechamento de Caixa Cancelado."
                        Application.DoEvents()
                        Exit Sub
                    End If

                    ' Printing runs only after the INSERT has returned, because
                    ' Impressao_Fechamento_Caixa reads the rows just stored, by closing date, user
                    ' and printer.
                    MsgBox("Fechamento de Caixa Gerado Com Sucesso.", vbInformation + vbOKOnly, My.Application.Info.Title)
                    frm_Principal.st_Status.Text = "Fechamento de Caixa Gerado Com Sucesso."
                    Application.DoEvents()

                    frm_Principal.st_Status.Text = "Aguarde... Preparando Impressão Fechamento de Caixa."
                    Application.DoEvents()
                    Impressao_Fechamento_Caixa()
                    frm_Principal.st_Status.Text = "Impressão Fechamento de Caixa Efetuada Com Sucesso."
                    Application.DoEvents()

                    frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    ' Work rows are deleted after printing; the grids keep showing what was loaded
                    ' until the next load or clear.
                    ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_PDV_FECHAMENTO_CAIXA WHERE CD_USUARIO = " & Codigo_Usuario)
                    frm_Principal.st_Status.Text = "Pronto."
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, reads this user's stored coin rows and payment rows for the closing date
    ''' and printer that have no CD_REDUCAO_Z. It lays them out as a 48-column text receipt in five
    ''' blocks and sends them to the fiscal printer through the driver branch for
    ''' Codigo_Modelo_Impressora. Nothing prints unless at least one coin row is found.
    ''' </summary>
    Private Sub Impressao_Fechamento_Caixa()
        Try
            Dim X_Moeda As String = ""
            Dim X_Data As String = ""

            Dim Data As String = CStr(Busca_DataHora_Servidor(4))
            frm_Principal.st_Status.Text = "AGUARDE... PESQUISANDO DADOS DO LANÇAMENTO [FECHAMENTO CAIXA]."
            Application.DoEvents()

            ' Running totals kept as text: each addition converts to a number through CDbl and is
            ' stored back as text, relying on the comma-decimal culture the form uses.
            Dim vl_Dinheiro As String = "0,00"
            Dim vl_Cartao As String = "0,00"
            'Busca a Data do Servidor
            X_Data = Format(Busca_DataHora_Servidor(1), "dd/MM/yyyy")

            Dim X_Pagamentos = String.Empty
            Dim X_Cabecalho2 = String.Empty
            Dim X_Cabecalho1 = String.Empty
            Dim X_Rodape = String.Empty

            Dim Rst_Moeda As New Recordset
            Rst_Moeda.ActiveConnection = ConexaoBd.CnBanco
            Rst_Moeda.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Dim strSQL As String = ""
            ' If the user declines, no query runs and the method only resets the status labels.
            If MsgBox("CONFIRMA A IMPRESSÃO DO RELATÓRIO" & vbNewLine & vbNewLine & "DO COMPROVANTE DE FECHAMENTO DE CAIXA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                With Rst_Moeda
                    ' Fecha o RecordSet Montado Caso o Mesmo Encontre-se Aberto
                    If .State = 1 Then .Close()

                    ' Coin rows (X_MOEDA = 1) are read first; the payment rows are read only when
                    ' this query returns any.
                    strSQL = "SELECT " & _
                             "CD_USUARIO, DS_FORMA_PAGAMENTO, DT_FECHAMENTO, DT_LANCAMENTO, NR_QUANTIDADE, VL_TOTAL, VL_TOTAL_DIGITADO, X_MOEDA " & _
                             "FROM DBO.SEL_PDV_FECHAMENTO_CAIXA " & _
                             "WHERE CD_IMPRESSORA = " & Cd_Impressora & " AND CD_REDUCAO_Z IS NULL AND X_MOEDA = 1 AND CD_USUARIO = " & Codigo_Usuario & " AND " & _
                             "(DT_FECHAMENTO = CONVERT(DATETIME, '" & Format(CDate(txt_DtFechamento.Text), "yyyy-MM-dd") & "', 102))"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Moeda, strSQL)
                    strSQL = String.Empty

                    ' RecordCount gives the row count here because the cursor is client-side.
                    If .RecordCount > 0 Then
                        Dim Rst_Detalhe As New Recordset
                        Rst_Detalhe.ActiveConnection = ConexaoBd.CnBanco
                        Rst_Detalhe.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                        With Rst_Detalhe
                            ' Fecha o RecordSet Montado Caso o Mesmo Encontre-se Aberto
                            If .State = 1 Then .Close()

                            strSQL = "SELECT " & _
                                     "CD_USUARIO, DS_FORMA_PAGAMENTO, DT_FECHAMENTO, DT_LANCAMENTO, NR_QUANTIDADE, VL_TOTAL, VL_TOTAL_DIGITADO, X_MOEDA " & _
                                     "FROM DBO.SEL_PDV_FECHAMENTO_CAIXA " & _
                                     "WHERE CD_IMPRESSORA = " & Cd_Impressora & " AND CD_REDUCAO_Z IS NULL AND X_MOEDA = 0 AND CD_USUARIO = " & Codigo_Usuario & " AND " & _
                                     "(DT_FECHAMENTO = CONVERT(DATETIME, '" & Format(CDate(txt_DtFechamento.Text), "yyyy-MM-dd") & "', 102))"
                            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, "", Rst_Detalhe, strSQL)
                            strSQL = String.Empty

                            ' Each receipt line is 48 characters: a border is + and 46 dashes and
                            ' +, and a header line is a bar, a 17-character label, a field padded
                            ' to 29, and a bar, 1 + 17 + 29 + 1 = 48.
                            X_Cabecalho1 &= "+----------------------------------------------+" & vbNewLine
                            X_Cabecalho1 &= "|      COMPROVANTE DE FECHAMENTO DE CAIXA      |" & vbNewLine
                            X_Cabecalho1 &= "+----------------------------------------------+" & vbNewLine
                            ' Mid caps each value before padding: the closing date keeps at most
                            ' 28 characters, the branch, company and register codes 3, and the
                            ' user name 25, so the right bar stays in column 48.
                            X_Cabecalho1 &= "|DATA FECHAMENTO: " & String.Format("{0,-29}", Mid(txt_DtFechamento.Text, 1, 28)) & "|" & vbNewLine
                            X_Cabecalho1 &= "|FILIAL.........: " & String.Format("{0,-29}", Mid(Codigo_Filial, 1, 3)) & "|" & vbNewLine
                            X_Cabecalho1 &= "|EMPRESA........: " & String.Format("{0,-29}", Mid(Codigo_Empresa, 1, 3)) & "|" & vbNewLine
                            X_Cabecalho1 &= "|CAIXA..........: " & String.Format("{0,-29}", Mid(Nr_Caixa_ECF, 1, 3)) & "|" & vbNewLine
                            X_Cabecalho1 &= "|USUARIO........: " & String.Format("{0,-29}", Mid(frm_Principal.st_Usuario.Text, 1, 25)) & "|" & vbNewLine
                            X_Cabecalho1 &= "+----------------------------------------------+" & vbNewLine
                            X_Cabecalho1 &= "|  NOTAS/MOEDAS    QUANTIDADE       SUBTOTAL R$|" & vbNewLine
                            X_Cabecalho1 &= "+----------------------------------------------+" & vbNewLine

                            If Rst_Moeda.RecordCount > 0 Then
                                While Not Rst_Moeda.EOF = True
                                    ' Coin line: bar, denomination right-aligned in 10, space,
                                    ' quantity with two decimals in 17, space, counted value in
                                    ' 17, bar, so 1 + 10 + 1 + 17 + 1 + 17 + 1 = 48.
                                    X_Moeda &= ("|" & String.Format("{0,10}", Mid(CStr(Rst_Moeda.Fields("DS_FORMA_PAGAMENTO").Value), 1, 10)) & " ")
                                    X_Moeda &= (String.Format("{0,17}", Mid(Format(CDbl(Rst_Moeda.Fields("NR_QUANTIDADE").Value), "0.00"), 1, 17)) & " ")
                                    X_Moeda &= (String.Format("{0,17}", Mid(Format(CDbl(Rst_Moeda.Fields("VL_TOTAL_DIGITADO").Value), "#,###0.00"), 1, 17)) & "|" & vbNewLine)
                                    X_Moeda &= "+----------------------------------------------+" & vbNewLine
                                    ' The coin total adds VL_TOTAL, not the VL_TOTAL_DIGITADO
                                    ' printed on the line.
                                    vl_Dinheiro = CDbl(vl_Dinheiro + Rst_Moeda.Fields("VL_TOTAL").Value)
                                    Rst_Moeda.MoveNext()
                                End While
                            End If

                            ' The starred band is a blank separator between the coin block and the
                            ' payment block.
                            X_Cabecalho2 &= "+**********************************************+" & vbNewLine
                            X_Cabecalho2 &= "|                                              |" & vbNewLine
                            X_Cabecalho2 &= "+**********************************************+" & vbNewLine
                            X_Cabecalho2 &= "|    MEIO/PAGTO           VALOR    VALOR INF.R$|" & vbNewLine
                            X_Cabecalho2 &= "+----------------------------------------------+" & vbNewLine

                            If Rst_Detalhe.RecordCount > 0 Then
                                While Not Rst_Detalhe.EOF = True
                                    ' Payment line: description left-aligned in 15, sale value in
                                    ' 15, typed value in 14, with bars and spaces adding up to 48
                                    ' again.
                                    X_Pagamentos &= ("|" & String.Format("{0,-15}", Mid(CStr(Rst_Detalhe.Fields("DS_FORMA_PAGAMENTO").Value), 1, 15)) & " ")
                                    X_Pagamentos &= (String.Format("{0,15}", Mid(Format(CDbl(Rst_Detalhe.Fields("VL_TOTAL").Value), "#,###0.00"), 1, 15)) & " ")
                                    X_Pagamentos &= (String.Format("{0,14}", Mid(Format(CDbl(Rst_Detalhe.Fields("VL_TOTAL_DIGITADO").Value), "#,###0.00"), 1, 14)) & "|" & vbNewLine)
                                    X_Pagamentos &= "+----------------------------------------------+" & vbNewLine
                                    ' This total adds VL_TOTAL of every payment row, the cash row
                                    ' included.
                                    vl_Cartao = CDbl(vl_Cartao + Rst_Detalhe.Fields("VL_TOTAL").Value)
                                    Rst_Detalhe.MoveNext()
                                End While
                            End If

                            ' TOTAL GERAL is the coin total plus the payment total. The label part
                            ' takes 19 characters with its bar, so the value gets 28 and the line
                            ' stays 48.
                            X_Rodape &= "|TOTAL GERAL R$..: " & String.Format("{0,-28}", Mid(Format(CDbl(vl_Dinheiro) + CDbl(vl_Cartao), "#,###0.00"), 1, 28)) & "|" & vbNewLine
                            X_Rodape &= "+----------------------------------------------+" & vbNewLine
                            X_Rodape &= "" & vbNewLine
                            X_Rodape &= "|OBS...:_______________________________________|" & vbNewLine
                            X_Rodape &= "" & vbNewLine
                            X_Rodape &= "+----------------------------------------------+" & vbNewLine
                            X_Rodape &= "" & vbNewLine
                            X_Rodape &= "|ASS...:_______________________________________|" & vbNewLine
                            X_Rodape &= "|CAIXA                                         |" & vbNewLine
                            X_Rodape &= "" & vbNewLine
                            X_Rodape &= "+----------------------------------------------+" & vbNewLine
                            X_Rodape &= "" & vbNewLine
                            X_Rodape &= "|ASS...:_______________________________________|" & vbNewLine
                            X_Rodape &= "|SUPERVISOR                                    |" & vbNewLine
                            X_Rodape &= "" & vbNewLine
                            X_Rodape &= "+----------------------------------------------+" & vbNewLine
                            ' The date line shows the server date fetched above as dd/MM/yyyy, cut
                            ' to 10 characters and padded to 38.
                            X_Rodape &= "|DATA..: " & String.Format("{0,-38}", Mid(X_Data, 1, 10)) & "|" & vbNewLine
                            X_Rodape &= "+----------------------------------------------+" & vbNewLine
                            X_Rodape &= vbNewLine

                            ' Each model uses its own driver. Daruma, Elgin, Sweda and Pririro FI
                            ' report success with 1; Epson reports success with 0.
                            Select Case Codigo_Modelo_Impressora
                                ' Each printing branch follows the same sequence: open a
                                ' management report, print the blocks in order (header, coins,
                                ' second header, payments, footer), then close the report. A model
                                ' with no Case here prints nothing, and the method ends normally.
                                Case ModeloImpressora.Pririro 'Pririro
                                    '------------------------------------------------------------------
                                    'ECF
                                    '------------------------------------------------------------------
                                    Dim ecf = Global.Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()
                                    'Se uma impressao nao fiscal estiver aberta, finaliza-a
                                    If ecf.OperacaoNaoFiscal.Status.GerencialAberto Then
                                        ecf.OperacaoNaoFiscal.Relatorio.Fechar()
                                    End If

                                    ' Manda-la imprimir (relatorio gerencial)
                                    ecf.OperacaoNaoFiscal.AbrirGerencial()

                                    ' Linha de CABECALHO
                                    ecf.OperacaoNaoFiscal.Relatorio.Imprimir(X_Cabecalho1)

                                    ' Linha COLUNAS ESPECIFICAS DA OPERACAO
                                    ecf.OperacaoNaoFiscal.Relatorio.Imprimir(X_Moeda)

                                    ' Linha COLUNAS PADRAO    
                                    ecf.OperacaoNaoFiscal.Relatorio.Imprimir(X_Cabecalho2)

                                    ' Linha OPERACOES NAO FISCAIS
                                    ecf.OperacaoNaoFiscal.Relatorio.Imprimir(X_Pagamentos)

                                    ' Linha TOTAIS
                                    ecf.OperacaoNaoFiscal.Relatorio.Imprimir(X_Rodape)

                                    ' Encerrar o relatório gerencial
                                    ecf.OperacaoNaoFiscal.Relatorio.Fechar()

                                Case ModeloImpressora.Daruma 'Daruma
                                    Variaveis.iRetorno = iRGAbrir_ECF_Daruma("REL. GERENCIAL")
                                    Variaveis.iRetorno = iRGImprimirTexto_ECF_Daruma(X_Cabecalho1)
                                    Variaveis.iRetorno = iRGImprimirTexto_ECF_Daruma(X_Moeda)
                                    Variaveis.iRetorno = iRGImprimirTexto_ECF_Daruma(X_Cabecalho2)
                                    Variaveis.iRetorno = iRGImprimirTexto_ECF_Daruma(X_Pagamentos)
                                    Variaveis.iRetorno = iRGImprimirTexto_ECF_Daruma(X_Rodape)
                                    ' This check reads iRetorno as left by the footer call, the
                                    ' last of the five text calls.
                                    If Variaveis.iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                                    End If
                                    Variaveis.iRetorno = iRGFechar_ECF_Daruma 'Gerencial
                                    If Variaveis.iRetorno <> 1 Then
                                        DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                                    End If

                                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'FiscNet
                                    ' This driver takes named parameters. Before each command the
                                    ' list is cleared, the text is set as TextoLivre and the
                                    ' command is run, and iRetorno_FiscNet is checked after each
                                    ' command.
                                    FiscNet_Limpa_Parametros()
                                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "NomeGerencial", "REL. GERENCIAL", 7)
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "AbreGerencial")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_IniciaDriver: AbreGerencial", True)
                                    ' Linha CABECALHO RELATORIO
                                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", X_Cabecalho1, 7)
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_ExecutaComando: ImprimeTexto", True)
                                    ' Linha ESPECIFICA OPERACAO
                                    FiscNet_Limpa_Parametros()
                                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", X_Moeda, 7)
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_ExecutaComando: ImprimeTexto", True)
                                    ' Linha COLUNAS PADRAO
                                    FiscNet_Limpa_Parametros()
                                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", X_Cabecalho2, 7)
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_ExecutaComando: ImprimeTexto", True)
                                    ' Linha OPERACOES
                                    FiscNet_Limpa_Parametros()
                                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", X_Pagamentos, 7)
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_ExecutaComando: ImprimeTexto", True)
                                    ' Linha TOTAIS
                                    FiscNet_Limpa_Parametros()
                                    Call DLLG2_AdicionaParam(Variaveis.iRetorno_FiscNet, "TextoLivre", X_Rodape, 7)
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "ImprimeTexto")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_ExecutaComando: ImprimeTexto", True)
                                    ' Fecha Relatorio  
                                    FiscNet_Limpa_Parametros()
                                    ' EncerraDocumento ends the report that AbreGerencial opened.
                                    Call DLLG2_ExecutaComando(Variaveis.iRetorno_FiscNet, "EncerraDocumento")
                                    FiscNet_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - DLLG2_IniciaDriver: EncerraDocumento", True)

                                Case ModeloImpressora.Epson 'Epson
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")
                                    If Variaveis.iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                    End If
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(X_Cabecalho1)
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(X_Moeda)
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(X_Cabecalho2)
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(X_Pagamentos)
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(X_Rodape)
                                    If Variaveis.iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                    End If
                                    Variaveis.iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)
                                    If Variaveis.iRetorno <> 0 Then
                                        Epson_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                    End If

                                Case ModeloImpressora.ElginX5 'Elgin
                                    Variaveis.iRetorno = Elgin_AbreRelatorioGerencial()
                                    If Variaveis.iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - Elgin_AbreRelatorioGerencial")
                                    End If
                                    Variaveis.iRetorno = Elgin_RelatorioGerencial(X_Cabecalho1)
                                    Variaveis.iRetorno = Elgin_RelatorioGerencial(X_Moeda)
                                    Variaveis.iRetorno = Elgin_RelatorioGerencial(X_Cabecalho2)
                                    Variaveis.iRetorno = Elgin_RelatorioGerencial(X_Pagamentos)
                                    Variaveis.iRetorno = Elgin_RelatorioGerencial(X_Rodape)
                                    If Variaveis.iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - Elgin_RelatorioGerencial")
                                    End If
                                    Variaveis.iRetorno = Elgin_FechaRelatorioGerencial()
                                    If Variaveis.iRetorno <> 1 Then
                                        Elgin_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - Elgin_FechaRelatorioGerencial")
                                    End If
                                Case ModeloImpressora.Sweda 'Sweda
                                    Variaveis.iRetorno = ECF_AbreRelatorioGerencial()
                                    If Variaveis.iRetorno <> 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - ECF_AbreRelatorioGerencial")
                                    End If
                                    Variaveis.iRetorno = ECF_UsaRelatorioGerencialMFDTEF(X_Cabecalho1)
                                    Variaveis.iRetorno = ECF_UsaRelatorioGerencialMFDTEF(X_Moeda)
                                    Variaveis.iRetorno = ECF_UsaRelatorioGerencialMFDTEF(X_Cabecalho2)
                                    Variaveis.iRetorno = ECF_UsaRelatorioGerencialMFDTEF(X_Pagamentos)
                                    Variaveis.iRetorno = ECF_UsaRelatorioGerencialMFDTEF(X_Rodape)
                                    If Variaveis.iRetorno <> 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - ECF_UsaRelatorioGerencialMFDTEF")
                                    End If
                                    Variaveis.iRetorno = ECF_FechaRelatorioGerencial()
                                    If Variaveis.iRetorno <> 1 Then
                                        Sweda_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - ECF_FechaRelatorioGerencial")
                                    End If
                                Case ModeloImpressora.Nfce 'NFCe
                                    ' This model does not print the receipt. The user is told,
                                    ' both recordsets are closed and the method returns early, so
                                    ' the closing stays stored without a printed copy and
                                    ' lbl_Produto is left unchanged.
                                    frm_Principal.st_Status.Text = "Função Não Disponível Para NFCe."
                                    Application.DoEvents()
                                    MsgBox("Função Não Disponível Para NFCe.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    frm_Principal.st_Status.Text = "Pronto."
                                    Application.DoEvents()
                                    If Rst_Detalhe.State = 1 Then Rst_Detalhe.Close()
                                    If Rst_Moeda.State = 1 Then Rst_Moeda.Close()
                                    Exit Sub
                                Case ModeloImpressora.PririroUsb 'Pririro FI
                                    '-----------------------------------------------------------------------------------------------------
                                    Dim X_Retorno As String = "0"
                                    ' The report identifier passed to the open call is the one
                                    ' Get_Relatorio returns for that name.
                                    X_Retorno = Get_Relatorio("REL. GERENCIAL")
                                    Variaveis.iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(X_Retorno)
                                    If Variaveis.iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Imprimir DAV - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                    Variaveis.iRetorno = Pririro_FI_RelatorioGerencial(X_Cabecalho1)
                                    Variaveis.iRetorno = Pririro_FI_RelatorioGerencial(X_Moeda)
                                    Variaveis.iRetorno = Pririro_FI_RelatorioGerencial(X_Cabecalho2)
                                    Variaveis.iRetorno = Pririro_FI_RelatorioGerencial(X_Pagamentos)
                                    Variaveis.iRetorno = Pririro_FI_RelatorioGerencial(X_Rodape)
                                    If Variaveis.iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa- Pririro_FI_RelatorioGerencial", False)
                                    Variaveis.iRetorno = Pririro_FI_FechaRelatorioGerencial()
                                    If Variaveis.iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Impressao Comprovante Fechamento de Caixa - Pririro_FI_FechaRelatorioGerencial", False)
                                    '-----------------------------------------------------------------------------------------------------
                                Case ModeloImpressora.SatCfe 'SATCFe
                                    ' Same early return as the Nfce branch.
                                    frm_Principal.st_Status.Text = "Função Não Disponível Para SAT CFe."
                                    Application.DoEvents()
                                    MsgBox("Função Não Disponível Para SAT CFe.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                                    frm_Principal.st_Status.Text = "Pronto."
                                    Application.DoEvents()
                                    If Rst_Detalhe.State = 1 Then Rst_Detalhe.Close()
                                    If Rst_Moeda.State = 1 Then Rst_Moeda.Close()
                                    Exit Sub
                            End Select
                            ' Closed here for the branches that print; the early-return branches
                            ' close it themselves.
                            If Rst_Detalhe.State = 1 Then Rst_Detalhe.Close()
                        End With
                    End If
                End With
            End If
            ' Also runs when printing was declined or no coin row was found, so the status and
            ' product labels are reset in every case that does not return early.
            If Rst_Moeda.State = 1 Then Rst_Moeda.Close()
            Rst_Moeda = Nothing
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.lbl_Produto.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
End Class
