' Shows stock balances per lot for a product and hands the chosen lot back to the form that opened
' this one. Load prepares the grid and the branch and company boxes, and records the caller's name
' in frm_Chamou_Local. Shown copies the product from the caller and, if that code is numeric, runs
' Get_Estoque. Get_Estoque builds a filter from the company, branch, lot and product boxes, totals
' entries minus exits per lot from SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES, and binds the result to the
' grid and navigator. Enter or a double click calls Selecionar, which writes the lot into the
' caller and closes this form. Each code box is checked against the database by its own Validating
' handler, and a search is refused while the error provider still marks any box.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms
Imports ADODB

Public Class frm_Consulta_Estoque_Lotes
    Dim TbPermissoes As New ADODB.Recordset          'Tabela de Menus Recordset

    ''' <summary>
    ''' Filled by Get_Estoque through Set_Data_Pesquisa under the table name
    ''' SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES. It is cleared before each fill, and Bs_Estoque_Filiais
    ''' binds it to both dgv_Estoque and nav_Bar.
    ''' </summary>
    Dim Ds_Estoque_Filiais As New DataSet
    Dim Ds_Estoque_Empresas As New DataSet
    ''' <summary>
    ''' Loaded from NR_TIPO_EMPRESA of the logged company by Carrega_Configuracoes_Empresa.
    ''' </summary>
    Dim Cod_Tipo_Empresa As Long
    ''' <summary>
    ''' Holds the text returned by the CD_MATERIAL_FRACIONADO lookup. The product validation and the
    ''' product search button reset it to an empty string.
    ''' </summary>
    Dim Cod_Fracionado As String
    ''' <summary>
    ''' Copy of frm_Nome taken at Load. The search buttons later set frm_Nome to this form's own
    ''' name, so Selecionar uses this copy to keep writing to the form that opened the query.
    ''' </summary>
    Dim frm_Chamou_Local As String

    'Sources de dados
    Dim Bs_Estoque_Filiais As New BindingSource
    Dim Bs_Estoque_Empresas As New BindingSource

    ''' <summary>
    ''' Reads the logged company's row (Codigo_Empresa) from TBL_EMPRESAS and keeps NR_TIPO_EMPRESA
    ''' in Cod_Tipo_Empresa. Any failure goes to Trata_Erros together with the method name.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            ' AJUSTO QUERY PARA RECORDSET
            Dim TbCFG As New ADODB.Recordset
            With TbCFG
                .ActiveConnection = CnBanco
                ' A client-side cursor lets ADO report RecordCount after opening. The validation
                ' handlers below set up their recordsets the same way before testing RecordCount =
                ' 0.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' MONTA SQL DO RECORDSET
            Dim Sql As String
            Sql = "SELECT" & _
                  " NR_TIPO_EMPRESA," & _
                  " X_USA_CONTROLE_LOTES," & _
                  " X_USA_TIPO_EMBALAGEM," & _
                  " X_NATUREZA_ESTOQUE_USUARIO" & _
                  " FROM DBO.TBL_EMPRESAS" & _
                  " WHERE CD_EMPRESA = " & Codigo_Empresa

            ' CARREGAR A PESQUISA
            Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbCFG, Sql)
            Sql = String.Empty

            ' If the query returns no row, reading the field raises an error. The Catch passes it
            ' to Trata_Erros, and Cod_Tipo_Empresa keeps its previous value.
            Cod_Tipo_Empresa = TbCFG.Fields("NR_TIPO_EMPRESA").Value

            ' feixando o objeto 
            TbCFG.Close()
            TbCFG = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the toolbar pictures by position from the image list on frm_Principal. nav_Bar is
    ''' given the same list, so both draw from one shared set.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            'BARRA DE FERRAMENTAS
            Me.nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images.Item(7)
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images.Item(3)
            Me.btn_Limpar.Image = frm_Principal.img_Menus.Images.Item(23)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images.Item(9)
            Me.btn_Baixar.Image = frm_Principal.img_Menus.Images.Item(11)
            Me.btn_Estoque_Fracionado.Image = frm_Principal.img_Menus.Images.Item(20)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the current grid row back to the caller named in frm_Chamou_Local. If the grid is
    ''' empty or no caller was recorded, it returns early and the form stays open. For a caller name
    ''' that no Case matches, nothing is copied, but the form still closes.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Estoque.RowCount <= 0 Then
                Exit Sub
            End If

            If Trim(frm_Chamou_Local) = "" Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Selecionando Dados."
            Application.DoEvents()

            'ALIMENTO CAMPOS NO FORMULÁRIO
            Select Case frm_Chamou_Local
                Case "frm_Notas_Faturamento_Itens"
                    ' The code goes into the caller's text box and the description into its label.
                    ' The grid must contain columns named CD_LOTE and DS_LOTE for these lookups to
                    ' work.
                    frm_Notas_Faturamento_Itens.txt_Lote.Text = dgv_Estoque.CurrentRow.Cells.Item("CD_LOTE").Value
                    frm_Notas_Faturamento_Itens.lbl_Lote.Text = dgv_Estoque.CurrentRow.Cells.Item("DS_LOTE").Value
                    ' The observation text is appended to, not replaced, so each selection adds to
                    ' it again. Example: DS_LOTE "L7", CD_SAFRA 22, DS_SAFRA null and DS_ESPECIE
                    ' "Soja" give "Lote: L7 Safra: 22 Espécie: Soja".
                    frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & "Lote: " & dgv_Estoque.CurrentRow.Cells.Item("DS_LOTE").Value
                    ' IsDBNull decides each piece, so an empty cell contributes nothing, not even
                    ' its label text.
                    frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("CD_SAFRA").Value), "", " Safra: " & dgv_Estoque.CurrentRow.Cells.Item("CD_SAFRA").Value)
                    frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_SAFRA").Value), "", " " & dgv_Estoque.CurrentRow.Cells.Item("DS_SAFRA").Value)
                    frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_ESPECIE").Value), "", " Espécie: " & dgv_Estoque.CurrentRow.Cells.Item("DS_ESPECIE").Value)
                    frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_PENEIRA").Value), "", " Peneira: " & dgv_Estoque.CurrentRow.Cells.Item("DS_PENEIRA").Value)
                    frm_Notas_Faturamento_Itens.txt_OBS.Text = frm_Notas_Faturamento_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_CERTIFICADO").Value), "", " Certificado: " & dgv_Estoque.CurrentRow.Cells.Item("DS_CERTIFICADO").Value)

                    ' Passes an empty message for the caller's lot box once it has been filled
                    ' from the grid.
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Lote, "")
                    ' Queues a Tab keystroke with SendKeys, which acts on whichever window is
                    ' active when it is processed.
                    SendKeys.Send("{TAB}")
                Case "frm_Outras_Notas_Itens"
                    frm_Outras_Notas_Itens.txt_Lote.Text = dgv_Estoque.CurrentRow.Cells.Item("CD_LOTE").Value
                    frm_Outras_Notas_Itens.lbl_Lote.Text = dgv_Estoque.CurrentRow.Cells.Item("DS_LOTE").Value
                    frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & "Lote: " & dgv_Estoque.CurrentRow.Cells.Item("DS_LOTE").Value
                    frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("CD_SAFRA").Value), "", " Safra: " & dgv_Estoque.CurrentRow.Cells.Item("CD_SAFRA").Value)
                    frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_SAFRA").Value), "", " " & dgv_Estoque.CurrentRow.Cells.Item("DS_SAFRA").Value)
                    frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_ESPECIE").Value), "", " Espécie: " & dgv_Estoque.CurrentRow.Cells.Item("DS_ESPECIE").Value)
                    frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_PENEIRA").Value), "", " Peneira: " & dgv_Estoque.CurrentRow.Cells.Item("DS_PENEIRA").Value)
                    frm_Outras_Notas_Itens.txt_OBS.Text = frm_Outras_Notas_Itens.txt_OBS.Text & IIf(IsDBNull(dgv_Estoque.CurrentRow.Cells.Item("DS_CERTIFICADO").Value), "", " Certificado: " & dgv_Estoque.CurrentRow.Cells.Item("DS_CERTIFICADO").Value)

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas_Itens.txt_Lote, "")
                    SendKeys.Send("{TAB}")
                ' Budgets receive only the lot code and description: no observation text and no
                ' Tab keystroke.
                Case "frm_Orcamentos_Itens"
                    frm_Orcamentos_Itens.txt_Lote.Text = dgv_Estoque.CurrentRow.Cells.Item("CD_LOTE").Value
                    frm_Orcamentos_Itens.lbl_Lote.Text = dgv_Estoque.CurrentRow.Cells.Item("DS_LOTE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Itens.txt_Lote, "")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Searches lot stock. Either a numeric product code or a numeric lot code is required. If
    ''' neither is given, an error is placed on the product box, and the Verifica_ErrorProvider
    ''' check then stops the search, shows a message and moves focus to the flagged box.
    ''' </summary>
    Private Sub Get_Estoque()
        Try
            If Not IsNumeric(Me.txt_Produto.Text) And Not IsNumeric(Me.txt_Lote.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Código do Produto é Obrigatório.")
            End If

            ' This check covers every box on the form. An error left behind by a failed Validating
            ' handler also blocks the search.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            'FILTRO, SOMENTE PRODUTOS.
            Dim SQL_Aux As String = String.Empty
            ' Base condition that keeps only material rows. Each numeric box adds one AND clause.
            ' Example: company 1, branch 2, product 150, empty lot box and filter option 1 produce
            ' "(CD_MATERIAL > 0) AND (CD_EMPRESA = 1) AND (CD_FILIAL = 2) AND (CD_MATERIAL = 150)
            ' AND (CD_MATERIAL_LOTE = 150)".
            SQL_Aux = "(CD_MATERIAL > 0)"
            If IsNumeric(txt_Empresa.Text) Then
                SQL_Aux = SQL_Aux & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            End If
            If IsNumeric(txt_Filial.Text) Then
                SQL_Aux = SQL_Aux & " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            End If
            If IsNumeric(txt_Lote.Text) Then
                SQL_Aux = SQL_Aux & " AND (CD_LOTE = " & txt_Lote.Text & ")"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendas do Material."
            Application.DoEvents()

            'FILTRO PELO MATERIAL 
            If IsNumeric(txt_Produto.Text) Then
                SQL_Aux = SQL_Aux & " AND (CD_MATERIAL = " & txt_Produto.Text & ")"

                ' The second filter option also requires CD_MATERIAL_LOTE to equal the product
                ' code, on top of CD_MATERIAL.
                If Me.cmb_Filtro_Produto_Lote.SelectedIndex = 1 Then
                    SQL_Aux = SQL_Aux & " AND (CD_MATERIAL_LOTE = " & txt_Produto.Text & ")"
                End If
            End If

            ' DECLARO OS RECORDSET QUE SERÃO USADOS 
            Dim TbLotes As New ADODB.Recordset

            Loading_Inicia()
            ' Clearing first keeps rows from an earlier search from mixing with the new result.
            ' The filter is reset before the grid is rebound.
            Ds_Estoque_Filiais.Clear()
            Bs_Estoque_Filiais.Filter = ""
            ' Stock per row is the sum of entries minus the sum of exits. Rows are grouped by the
            ' lot together with all its descriptive columns, branch and company, so the same lot
            ' in two branches gives two rows. Example: entries 100 and 30 with one exit of 45 give
            ' NR_ESTOQUE 85.
            Set_Data_Pesquisa("SELECT SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE, CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL, DT_VENCIMENTO, DT_FABRICACAO, CD_GRUPO, VL_MINIMO_VENDA, NR_LOTE_ORIGINAL, DS_FORNECEDOR, VL_VENDA, CD_FILIAL, CD_EMPRESA, CD_SAFRA, DS_SAFRA, DS_ESPECIE, DS_PENEIRA, DS_CERTIFICADO FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES WHERE (" & SQL_Aux & ")" & _
                              " GROUP BY CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL, DT_VENCIMENTO, DT_FABRICACAO, CD_GRUPO, VL_MINIMO_VENDA, NR_LOTE_ORIGINAL, DS_FORNECEDOR, VL_VENDA, CD_FILIAL, CD_EMPRESA, CD_SAFRA, DS_SAFRA, DS_ESPECIE, DS_PENEIRA, DS_CERTIFICADO", _
                              Ds_Estoque_Filiais, "SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES", 0L)
            Bs_Estoque_Filiais.DataSource = Ds_Estoque_Filiais
            Bs_Estoque_Filiais.DataMember = Ds_Estoque_Filiais.Tables("SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES").TableName
            nav_Bar.BindingSource = Bs_Estoque_Filiais

            ' Option 0 hides rows whose balance is zero or negative. The filter acts on the
            ' BindingSource, so those rows stay in the DataSet. Changing the option takes effect
            ' only at the next search.
            If Me.cmb_Sem_Estoque.SelectedIndex = 0 Then
                Bs_Estoque_Filiais.Filter = "(NR_ESTOQUE > 0)"
            End If
            dgv_Estoque.DataSource = Bs_Estoque_Filiais
            Loading_Fim()

            Dim Qt_Filial As String = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            ' FOCO NO W2_Produto
            If Me.txt_Produto.Enabled = True Then
                Me.txt_Produto.Focus()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Aligns the headers of the date, price and stock columns. These column names must exist in
    ''' the grid's designer columns, and Selecionar reads its cells by the same names.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            Me.dgv_Estoque.Columns.Item("DT_VENCIMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Estoque.Columns.Item("DT_FABRICACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Estoque.Columns.Item("VL_MINIMO_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            Me.dgv_Estoque.Columns.Item("VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            Me.dgv_Estoque.Columns.Item("NR_ESTOQUE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Set during Load, before the first binding. The grid then shows only its designer
            ' columns and adds none for the other fields of the query.
            dgv_Estoque.AutoGenerateColumns = False
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#Region "METODOS FORMULARIO"
    ''' <summary>
    ''' Handles the configurable shortcut keys Cd_Pesquisar, Cd_InfoTab and Cd_Sair, plus Enter for
    ''' selection. Holding Shift skips every branch. The toolbar buttons reach this handler by
    ''' sending the same keys.
    ''' </summary>
    Private Sub frm_Consulta_Estoque_Lotes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            'PESQUISA CONFORME BOTÃO CONFIGURADO
            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Get_Estoque()
            End If

            'INFORMAÇÃO DE TABELAS
            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                ' Exits right after showing table information, so the checks that follow are
                ' skipped for this key.
                Informacao_Tabelas(Me, "", "SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES")
                Exit Sub
            End If

            'FECHAR FORMULÁRIO
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If

            'SELECIONAR
            If e.KeyCode = Windows.Forms.Keys.Enter And e.Shift = False Then
                e.Handled = False
                ' Enter picks the current grid row. This also happens when Enter is pressed in a
                ' text box.
                Selecionar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Consulta_Estoque_Lotes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            'TECLA ENTER FAZ TAB
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Alinha_Header turns off column generation before any binding, and the
    ''' caller's name is copied before any search button can overwrite frm_Nome.
    ''' </summary>
    Private Sub frm_Consulta_Estoque_Lotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dicas_BarraMenu(Me, Me.nav_Bar)                                     'DESCRIÇÃO DOS BOTÕES NA BARRA DE MENU
            Call Alinha_Header()
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            Call Carrega_Configuracoes_Empresa()

            frm_Chamou_Local = Variaveis.frm_Nome

            ' The Validating handlers are called directly to fill the branch and company labels at
            ' opening. The shared CancelEventArgs is not checked afterwards, so a code that is not
            ' found does not stop the load.
            Dim eCancel As New CancelEventArgs
            Me.txt_Filial.Text = Codigo_Filial
            txt_Filial_Validating(Me, eCancel)
            Me.txt_Empresa.Text = Codigo_Empresa
            txt_Empresa_Validating(Me, eCancel)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after Load, once the form is visible. It reads the caller from frm_Nome itself, copies
    ''' that form's product code and label, and refills the branch and company with the logged
    ''' codes.
    ''' </summary>
    Private Sub frm_Consulta_Estoque_Lotes_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Carrega_Configuracoes_Formulario(Me)

            Select Case frm_Nome
                Case "frm_Notas_Faturamento_Itens"
                    Me.txt_Produto.Text = frm_Notas_Faturamento_Itens.txt_Produto.Text
                    Me.lbl_Produto.Text = frm_Notas_Faturamento_Itens.lbl_Produto.Text
                Case "frm_Outras_Notas_Itens"
                    Me.txt_Produto.Text = frm_Outras_Notas_Itens.txt_Produto.Text
                    Me.lbl_Produto.Text = frm_Outras_Notas_Itens.lbl_Produto.Text
                Case "frm_Orcamentos_Itens"
                    Me.txt_Produto.Text = frm_Orcamentos_Itens.txt_Produto.Text
                    Me.lbl_Produto.Text = frm_Orcamentos_Itens.lbl_Produto.Text
            End Select

            'BUSCO DADOS FILIAL
            frm_Principal.st_Status.Text = "Aguarde... Buscando Filial."
            Application.DoEvents()
            Me.txt_Filial.Text = Codigo_Filial
            If IsNumeric(Me.txt_Filial.Text) Then
                ' Unlike txt_Filial_Validating, this lookup filters by CD_FILIAL alone and does
                ' not also filter by company.
                Me.lbl_Filial.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Me.txt_Filial.Text, "", "", False)
            End If

            'BUSCO DADOS EMPRESA
            frm_Principal.st_Status.Text = "Aguarde... Buscando Empresa."
            Application.DoEvents()
            Me.txt_Empresa.Text = Codigo_Empresa
            If IsNumeric(Me.txt_Empresa.Text) Then
                Me.lbl_Empresa.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Me.txt_Empresa.Text, "", "", False)
            End If

            ' When the caller already had a numeric product, the stock is listed without the user
            ' having to press anything.
            If IsNumeric(Me.txt_Produto.Text) Then
                Call Get_Estoque()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#Region "PESQUISAR/BAIXAR/SELECIONAR/LIMPAR/SAIR CLICK"
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Sends the configured search key as its description in braces, the SendKeys form for
            ' named keys, so the click runs the same path as the shortcut in the form's KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Uses the same route as the search button, but with the exit key, which closes the
            ' form through KeyDown.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Type_Cast receives the whole form.
    ''' </summary>
    Private Sub btn_Limpar_Click(sender As Object, e As EventArgs) Handles btn_Limpar.Click
        Try
            Call Type_Cast(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Estoque_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Estoque.DoubleClick
        ' A double click selects the row just as Enter does.
        Call Selecionar()
    End Sub
#End Region

    ''' <summary>
    ''' Changing the stock option does not search again. It only returns focus to the product box,
    ''' so the new option applies at the next search.
    ''' </summary>
    Private Sub cmb_Sem_Estoque_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Sem_Estoque.SelectedIndexChanged
        If Me.txt_Produto.Enabled = True Then
            Me.txt_Produto.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Replaces the product with its CD_MATERIAL_FRACIONADO, when that value is numeric, and lists
    ''' that product's stock instead. If the product code is not numeric, nothing happens. If the
    ''' lookup returns no numeric code, the product and grid stay as they were.
    ''' </summary>
    Private Sub btn_Estoque_Fracionado_Click(sender As Object, e As EventArgs) Handles btn_Estoque_Fracionado.Click
        Try
            'BUSCO CAMPO CD_MATERIAL_FRACIONADO SE EXISTIR CARREGO IDENTICO AO SOLICITADO ACIMA.
            If IsNumeric(Me.txt_Produto.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Produto Fracionado."
                Application.DoEvents()

                Cod_Fracionado = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "CD_MATERIAL_FRACIONADO", "TBL_MATERIAIS", "CD_MATERIAL = " & Me.txt_Produto.Text, "", "", False)

                If IsNumeric(Cod_Fracionado) Then
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto Fracionado."
                    Application.DoEvents()

                    ' txt_DescCampo is set to the new code, so when the product box next validates
                    ' with that same text, txt_Produto_Validating exits at once instead of
                    ' querying and searching again.
                    txt_DescCampo = Cod_Fracionado
                    Me.txt_Produto.Text = Cod_Fracionado
                    ' The suffix on the label marks that the grid now shows the fractioned
                    ' product.
                    Me.lbl_Produto.Text = Busca_Campo_Tabela(MethodBase.GetCurrentMethod.Name, Me.Name, "DS_MATERIAL", "TBL_MATERIAIS", "CD_MATERIAL = " & Cod_Fracionado, "", "", False) & " [ ESTOQUE PRODUTO FRACIONADO ]"

                    Call Get_Estoque()
                End If

                frm_Principal.st_Status.Text = "Pronto."
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "CAMPO FILIAL"
    Private Sub txt_Filial_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        ' On focus, the branch box passes its hint text to ComFocus; the matching LostFocus calls
        ' SemFocus.
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub
    Private Sub txt_Filial_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub
    Private Sub txt_Filial_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        ' The typed character is passed to NumerosP as a code, and the code it returns becomes the
        ' character entered.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Filial_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            'ABRE O CAMPO DE PESQUISA DA FILIAL
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the branch code against TBL_EMPRESAS_FILIAIS for the logged company (Codigo_Empresa),
    ''' not for the code in txt_Empresa. The check is skipped when the text equals
    ''' Variaveis.txt_DescCampo.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            'Verifica se o TEXT foi alterado e não é igual a variável txt_DescCampo
            If txt_Filial.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Filial.Text) Then
                'BUSCA FILIAL DO USUARIO LOGADO

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                'DECLARO RECORDSET A SER USADO
                Dim TbFilial As New ADODB.Recordset
                With TbFilial
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Sql As String
                ' Example: branch 3 with logged company 1 gives "... WHERE CD_FILIAL = 3 AND
                ' CD_EMPRESA = 1".
                Sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & CStr(Codigo_Empresa)
                'CARREGA FILIAL NR_FILIAL
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbFilial, Sql)
                Sql = String.Empty

                ' When no row is found, the error is shown and Cancel keeps focus in the box. When
                ' a row is found, its description goes to the label.
                If TbFilial.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Nenhum Registo com este Código")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = TbFilial.Fields("DS_FILIAL").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
                End If

                ' fechar o objeto 
                TbFilial.Close()
                TbFilial = Nothing
            Else
                ' An empty or non-numeric branch is allowed: the label is cleared, and Get_Estoque
                ' then adds no branch clause.
                lbl_Filial.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Stores this form's name in frm_Nome before Centra_Pesquisa opens the branch search form.
    ''' This is why Load keeps its own copy of the caller's name.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try
            'CHAMA O FORMULARIO COM GRID DE PESQUISA 
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#Region "CAMPO EMPRESA"
    Private Sub txt_Empresa_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub
    Private Sub txt_Empresa_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        SemFocus(txt_Empresa, 1)
    End Sub
    Private Sub txt_Empresa_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' The company box passes key codes through Numeros, while the branch box uses NumerosP.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Empresa_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            'ABRE O CAMPO DE PESQUISA DA EMPRESA
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the branch check, but it looks up TBL_EMPRESAS by the typed code alone. When
    ''' no row is found, it sets Cancel so focus stays in the box.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            'Verifica se o TEXT foi alterado e não é igual a variável txt_DescCampo
            If txt_Empresa.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Empresa.Text) Then
                'BUSCA EMPRESA DIGITADA

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                'DECLARO RECORDSET A SER USADO
                Dim TbEmpresa As New ADODB.Recordset
                With TbEmpresa
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Sql As String
                Sql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                'CARREGA EMPRESA NR_EMPRESA
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbEmpresa, Sql)
                Sql = String.Empty

                If TbEmpresa.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = TbEmpresa.Fields("DS_EMPRESA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "")
                End If

                ' fechar o objeto 
                TbEmpresa.Close()
                TbEmpresa = Nothing
            Else
                lbl_Empresa.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Like the branch button, it stores this form's name in frm_Nome before opening the company
    ''' search.
    ''' </summary>
    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click
        Try
            'CHAMA O FORMULARIO COM GRID DE PESQUISA 
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#Region "CAMPO PRODUTO"
    Private Sub txt_Produto_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Produto.GotFocus
        ' The product box passes 0 to ComFocus, while the branch and company boxes pass 1.
        ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub
    Private Sub txt_Produto_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Produto.LostFocus
        SemFocus(txt_Produto, 1)
    End Sub
    Private Sub txt_Produto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            'ABRE O CAMPO DE PESQUISA DO PRODUTO INFORMADO
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Produto_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Produto_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' The product box filters characters through Letras instead of the numeric filters, so
        ' non-numeric text can reach Validating and open the material search there.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    ''' <summary>
    ''' A valid numeric code fills the label and starts Get_Estoque at once, so leaving the box
    ''' after typing a code lists its stock. An unknown code sets Cancel and keeps focus in the box.
    ''' </summary>
    Private Sub txt_Produto_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating
        Try
            'Verifica se o TEXT foi alterado e não é igual a variável txt_DescCampo
            If txt_Produto.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Produto.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto."
                Application.DoEvents()

                ' DECLARO RECORDSET A SER USADO
                Dim TbProduto As New ADODB.Recordset
                With TbProduto
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Sql As String
                Sql = "SELECT DS_MATERIAL, DS_ABREVIATURA, AL_IPI FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & Me.txt_Produto.Text
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbProduto, Sql)
                Sql = String.Empty

                If TbProduto.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Produto, "Nenhum Produto com este Código.")
                    e.Cancel = True
                Else
                    Me.lbl_Produto.Text = TbProduto.Fields("DS_MATERIAL").Value
                    ' Empty messages are passed for both the product and lot boxes before
                    ' searching, because Get_Estoque will not run while Verifica_ErrorProvider
                    ' reports an error on the form.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
                    Call Get_Estoque()
                End If

                ' fechar o objeto 
                TbProduto.Close()
                TbProduto = Nothing
            ElseIf Me.txt_Produto.Text <> "" Then
                ' CHAMA O FORMULARIO COM GRID DE PESQUISA //'
                frm_Nome = Me.Name
                ' Text that is not numeric opens the material search. If the box is still not
                ' numeric afterwards, the box and label are cleared so the search does not use the
                ' text.
                Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")

                ' CASO NÃO SELECIONE RECOLOCA O FOCO
                If Not IsNumeric(Me.txt_Produto.Text) Then
                    Me.txt_Produto.Text = ""
                    Me.lbl_Produto.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                End If
            Else
                Me.lbl_Produto.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
            End If

            ' Reached after every path except the early exit and an exception, so the fractioned
            ' code from an earlier lookup does not carry over.
            Cod_Fracionado = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Produto_Click(sender As System.Object, e As System.EventArgs) Handles btn_Produto.Click
        Try
            'CHAMA O FORMULARIO COM GRID DE PESQUISA 
            frm_Nome = Me.Name
            ' Opens the material search the same way the Validating handler does, and also resets
            ' Cod_Fracionado.
            Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais")
            Cod_Fracionado = ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
#Region "CAMPO LOTE"
    Private Sub txt_Lote_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Lote.GotFocus
        ComFocus(txt_Lote, "Código do Lote.", 0)
    End Sub
    Private Sub txt_Lote_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Lote.LostFocus
        SemFocus(txt_Lote, 1)
    End Sub
    Private Sub txt_Lote_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Lote.KeyDown
        Try
            'ABRE O CAMPO DE PESQUISA DO Lote INFORMADO
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Lote_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Lote_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Lote.KeyPress
        ' Uses the same Numeros filter as the company box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Checks the lot code against SEL_LOTES but does not start a search. An unknown code sets
    ''' Cancel and keeps focus in the box.
    ''' </summary>
    Private Sub txt_Lote_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Lote.Validating
        Try
            'Verifica se o TEXT foi alterado e não é igual a variável txt_DescCampo
            If txt_Lote.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Lote.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lote."
                Application.DoEvents()

                ' DECLARO RECORDSET A SER USADO
                Dim TbLote As New ADODB.Recordset
                With TbLote
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                Dim Sql As String
                Sql = "SELECT DS_LOTE FROM DBO.SEL_LOTES WHERE CD_LOTE = " & txt_Lote.Text
                Abrir_RecordSet(MethodBase.GetCurrentMethod.Name, Me.Name, TbLote, Sql)
                Sql = String.Empty

                If TbLote.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "Nenhum Registro Encontrado com este Código.")
                    e.Cancel = True
                Else
                    lbl_Lote.Text = TbLote.Fields("DS_LOTE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
                    ' An empty message is also passed for the product box, since Get_Estoque
                    ' accepts a numeric lot in place of a product code.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
                End If

                ' fechar o objeto 
                TbLote.Close()
                TbLote = Nothing
            Else
                lbl_Lote.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Lote, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Stores this form's name in frm_Nome before Centra_Pesquisa opens the lot search form.
    ''' </summary>
    Private Sub btn_Lote_Click(sender As System.Object, e As System.EventArgs) Handles btn_Lote.Click
        Try
            'CHAMA O FORMULARIO COM GRID DE PESQUISA 
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqLotes, "frm_Lotes")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region
End Class
