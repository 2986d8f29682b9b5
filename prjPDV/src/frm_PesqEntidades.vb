''' <summary>
''' Looks up parties in the database view SEL_ENTIDADES and hands the chosen row back to whichever
''' form opened this one. The caller is known only through the shared strings frm_Nome and
''' frm_Chamou: Shown copies frm_Nome into frm_Chamou, presets the field and match-mode combos from
''' Codigo_Campo and X_Metodo, and for two callers fills in the typed text and searches at once.
''' Pesquisar turns the chosen field, the match mode and caller-specific flag filters into one WHERE
''' clause, then binds the result to the grid and the navigator through one BindingSource.
''' Selecionar writes the grid's current row into the caller's controls or into shared variables and
''' closes the form, after which FormClosed clears both caller strings. Caller names are matched as
''' exact strings in Shown, Pesquisar and Selecionar, so a new caller has to be added with the same
''' spelling in every Select Case that should treat it.
''' </summary>
Public Class frm_PesqEntidades
    ''' <summary>
    ''' Starts False and is only ever set to True, in Shown, when the calling form's entity box
    ''' holds text that is neither numeric nor blank; Shown then runs Pesquisar straight away
    ''' instead of waiting for the user.
    ''' </summary>
    Private X_Pesquisa_Nome_Digitado As Boolean = False

    '---------------------------------------------------------------------------------------------------------
    Private Sub Carrega_Imagens()
        '---------------------------------------------------------------------------------------------------------
        Try
            ' The navigator borrows the main form's image list, and the buttons below take fixed
            ' positions 3, 7, 11 and 9 from it, so those positions must exist in img_Menus; an
            ' index past the end throws and the Catch below shows the error text in a message box
            ' instead of going through Trata_Erros.
            Nav_Bar.ImageList = prj_PDV.frm_Principal.img_Menus

            btn_Pesquisar.Image = prj_PDV.frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = prj_PDV.frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = prj_PDV.frm_Principal.img_Menus.Images(11)
            btn_Sair.Image = prj_PDV.frm_Principal.img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub Pesquisar()
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Falls back to frm_Nome when frm_Chamou is empty so that the caller-specific Select
            ' Case blocks further down still see a caller name; if both are empty, the query falls
            ' into the Case Else branches and is filtered only by the active flag.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim lSQL As String
            Dim TxtSQL As String = String.Empty
            Dim Ds_Pesquisa As New DataSet
            Dim BS_Pesquisa As New BindingSource

            ' The result of Get_Texto_Pesquisa decides whether a query runs at all; when it is not
            ' True the method leaves before touching the grid, so the previous results and status
            ' text stay as they were.
            If Not Get_Texto_Pesquisa(txt_Texto, False) = True Then
                Exit Sub
            End If

            ' Base predicate that every later clause extends with " AND ...", so no branch has to
            ' know whether it is the first condition; it also keeps code 0 and negative codes out
            ' of every result.
            lSQL = "(CD_ENTIDADE > 0)"

            ' Blank text skips the field condition entirely and jumps to the caller filters, so an
            ' empty search lists every entity the caller's flags allow, ordered by code.
            If Trim(txt_Texto.Text) = "" Then
                GoTo Pesquisas__
            End If


            ' cmb_Campos positions map to columns as 0 code, 1 name, 2 CPF/CNPJ, 3 trade name, 4
            ' address, 5 group, the same order as the hints in txt_Texto_GotFocus; any other index
            ' adds no field condition and the search behaves as if the text were blank.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Val reads the leading number of the text, so "12a" searches code 12 and
                    ' "abc" gives 0, which the CD_ENTIDADE > 0 base predicate can never match, so
                    ' nothing is found.
                    lSQL += " AND (CD_ENTIDADE =" & Val(txt_Texto.Text) & ")"
                Case 1
                    ' cmb_Metodo position 0 is a prefix match and any other position a contains
                    ' match; typing SILVA gives DS_ENTIDADE Like 'SILVA%' or Like '%SILVA%'.
                    ' Single quotes are doubled so that a name with an apostrophe, such as
                    ' D'AVILA, becomes D''AVILA inside the SQL literal.
                    If cmb_Metodo.SelectedIndex = 0 Then
                        lSQL += " AND (DS_ENTIDADE Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        lSQL += " AND (DS_ENTIDADE Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 2
                    ' Exact equality, whatever cmb_Metodo says. The stored value is passed through
                    ' dbo.LIMPAR_CNPJ_ALFANUMERICO while the typed text is not, so a row matches
                    ' only when the text equals that function's output for the stored number.
                    lSQL += " AND (dbo.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" + Replace(txt_Texto.Text, "'", "''") + "')"
                Case 3
                    If cmb_Metodo.SelectedIndex = 0 Then
                        ' Trade name, address and group below repeat the name pattern: prefix
                        ' match for method 0, contains match otherwise, with apostrophes doubled.
                        lSQL += " AND (DS_FANTASIA Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        lSQL += " AND (DS_FANTASIA Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 4
                    If cmb_Metodo.SelectedIndex = 0 Then
                        lSQL += " AND (DS_ENDERECO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        lSQL += " AND (DS_ENDERECO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
                Case 5
                    If cmb_Metodo.SelectedIndex = 0 Then
                        lSQL += " AND (DS_GRUPO Like '" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    Else
                        lSQL += " AND (DS_GRUPO Like '%" + Replace(txt_Texto.Text, "'", "''") + "%')"
                    End If
            End Select

' Reached either after the field condition or directly from the GoTo above when the text is blank;
' everything from here on is driven by the caller, not by what was typed.
Pesquisas__:
            ' The caller name picks the role flag that a row must carry: suppliers X_FORNECEDOR,
            ' transporters X_TRANSPORTADOR, customers X_CLIENTE, sellers X_VENDEDOR. A caller not
            ' listed, such as frm_Funcionario, gets only X_ATIVO = 1 here. Example:
            ' frm_Informar_CPF with blank text yields (CD_ENTIDADE > 0) AND (X_CLIENTE = 1) at
            ' this point.
            Select Case frm_Chamou
                Case "frm_Fornecedor", "frm_Financeiro_Baixa_Titulos_Dados_Gerar_Agrupamento_CP"
                    lSQL += " AND (X_FORNECEDOR = 1)"
                Case "frm_Transportador", "frm_Orcamentos_Balcao_Transportador", "frmIdentificadorPresenca_Transportador"
                    lSQL += " AND (X_TRANSPORTADOR = 1)"
                Case "frm_Principal_Cliente", "frm_Mesclar_Dav_Cliente", "frm_Adiantamento_TEF", "frm_Orcamentos_Balcao_Cliente", "frm_Notas_Faturamento_Cliente", "frm_Pedidos_Cliente", "frm_Orcamentos_Cliente", "frm_Ordem_Servico_Simplificado_Cliente", "frm_Ordem_Servico_Cliente", "frm_Informar_CPF", "frm_Vendas_Identificadas_CPF_CNPJ"
                    lSQL += " AND (X_CLIENTE = 1)"
                ' The Case list continues on the next line through the implicit line continuation
                ' after the comma; all these seller-picking callers share the X_VENDEDOR filter.
                Case "frm_Vendedor", "frm_Principal_Vendedor", "frm_Mesclar_Dav_Vendedor", "frm_Mesclar_PreVenda_Vendedor", "frm_Clientes_Vendedor", "frm_Clientes_Simplificado_Vendedor", "frm_Orcamentos_Balcao_Vendedor", "frm_Orcamentos_Balcao_Vendedor_Indicador_Venda",
                     "frm_Clientes_Vendedor_Indicador_Venda", "frm_Orcamentos_Vendedor_Indicador_Venda", "frm_Ordem_Servico_Vendedor_Indicador_Venda", "frm_Notas_Faturamento_Vendedor_Indicador_Venda"
                    lSQL += " AND (X_VENDEDOR = 1)"
                Case "frm_Pre_Venda"
                    ' Pre-sale callers need both flags, so an inactive customer never shows up
                    ' there.
                    lSQL += " AND (X_ATIVO = 1) AND (X_CLIENTE = 1)"
                Case Else
                    lSQL += " AND (X_ATIVO = 1)"
            End Select

            ' Only this caller is limited by branch. DS_FILIAIS_ACESSO NULL means the party is
            ' open to every branch. Otherwise the branch code must equal the field or appear in
            ' its semicolon list. Example: with Codigo_Filial 2, "1;2;3" matches through ';1;2;3;' LIKE '%;2;%'.
            Select Case frm_Chamou
                Case "frm_Orcamentos_Balcao_Vendedor"
                    lSQL += " AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')"
                    lSQL += " AND (X_VENDEDOR = 1)"
            End Select

            ' Adds the active flag for every caller except the four listed. For frm_Fornecedor and
            ' frm_Vendedor this leaves inactive rows visible, since their first filter was only
            ' the role flag; frm_Clientes and frm_Clientes_Empresa_Convenio already received
            ' X_ATIVO = 1 from the Case Else above. Example: frm_Fornecedor with blank text ends
            ' as (CD_ENTIDADE > 0) AND (X_FORNECEDOR = 1).
            Select Case frm_Chamou
                Case "frm_Fornecedor", "frm_Clientes", "frm_Vendedor", "frm_Clientes_Empresa_Convenio"

                Case Else
                    lSQL += " AND (X_ATIVO = 1)"
            End Select


            ' Only this caller gets the text returned by Get_Filtro_Entidade_Filial(Me), appended
            ' with no connector of its own, so whatever it returns is placed directly after the
            ' last clause inside the WHERE parentheses.
            Select Case frm_Chamou
                Case "frm_Orcamentos_Balcao_Cliente"
                    lSQL &= Get_Filtro_Entidade_Filial(Me)
            End Select


            ' In contains mode the whole filter built so far is handed to Monta_Filtro_Like
            ' together with the text box, and its return replaces lSQL entirely, so this step has
            ' to stay after every other clause. It checks SelectedIndex only, not whether
            ' cmb_Metodo is enabled.
            If cmb_Metodo.SelectedIndex = 1 Then
                lSQL = Monta_Filtro_Like(lSQL, txt_Texto)
            End If

            ' The CASE turns X_FATURAMENTO_BLOQUEADO into 'Não' for 0 and 'Sim' for any other
            ' value, NULL included, because a NULL never equals 0 and falls to ELSE; Selecionar
            ' compares against that 'Sim'. Selecionar reads cells by these column names, so a
            ' column dropped from this list breaks the matching lookup there.
            TxtSQL = "SELECT CD_ENTIDADE, DS_ENTIDADE, CD_CONVENIO, DS_FANTASIA, NR_CPFCNPJ, NR_IE, DS_ENDERECO, DS_CIDADE, DS_UF, NR_TELEFONE, NR_DDD, DS_OBS, DS_GRUPO, CASE X_FATURAMENTO_BLOQUEADO WHEN 0 then 'Não' ELSE 'Sim' END AS X_FATURAMENTO_BLOQUEADO, X_ATIVO_EXTENSO, DS_BAIRRO, PR_COMISSAO FROM DBO.SEL_ENTIDADES WHERE (" & lSQL & ") ORDER BY CD_ENTIDADE"


            ' Set before the query so the status bar shows progress; it is put back to "Pronto."
            ' only after the grid is bound.
            sta_Info.Text = "Aguarde... Pesquisando Dados."

            Loading_Inicia()
            ' Set_Data_Pesquisa fills Ds_Pesquisa under the table name SEL_ENTIDADES, and the
            ' binding below looks the table up by that same name, so the two strings have to
            ' agree.
            Set_Data_Pesquisa(TxtSQL, Ds_Pesquisa, "SEL_ENTIDADES", 0)

            '-------------------------------------
            '-- DEFINE QUAIS COLUNAS TERÃO DADOS --
            '-------------------------------------

            BS_Pesquisa.DataSource = Ds_Pesquisa
            ' A new BindingSource is made on every search and shared by the navigator and the
            ' grid, so moving with the navigator moves the grid's CurrentRow, which is the row
            ' Selecionar reads.
            BS_Pesquisa.DataMember = Ds_Pesquisa.Tables("SEL_ENTIDADES").TableName
            Nav_Bar.BindingSource = BS_Pesquisa
            dgv_Pesquisa.DataSource = BS_Pesquisa

            ' With no rows the user gets an information box and focus stays where it was;
            ' otherwise focus goes to the grid so a following Enter reaches dgv_Pesquisa_KeyDown
            ' and selects the highlighted row.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & _
                       "Verifique seus Critérios de Pesquisa.", _
                MsgBoxStyle.Information, My.Application.Info.Title)

            Else

                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            lSQL = String.Empty
            TxtSQL = String.Empty
            sta_Info.Text = "Pronto."
        Catch ex As Exception
            ' Every handler in this form reports errors the same way: the exception message plus
            ' the name of the running method, sent to Trata_Erros with the form's Name.
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub dgv_Pesquisa_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
        '---------------------------------------------------------------------------------------------------------
        Try
            ' CellFormatting runs for each cell as it is painted. A "Sim" in this column turns
            ' only that cell red, drawing the eye to parties whose billing is blocked.
            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_FATURAMENTO_BLOQUEADO_EXTENSO" Then
                If e.Value IsNot Nothing Then
                    If e.Value.ToString() = "Sim" Then
                        e.CellStyle.BackColor = Color.Red
                    End If
                End If
            End If
            ' Here the colour goes on the whole row's DefaultCellStyle, so one "Não" in
            ' X_ATIVO_EXTENSO paints every cell of an inactive entity red; nothing in this handler
            ' sets the row back to another colour.
            If dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_ATIVO_EXTENSO" Then
                If e.Value IsNot Nothing Then
                    If e.Value.ToString() = "Não" Then
                        dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Red
                    End If
                End If
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub Selecionar()
        '---------------------------------------------------------------------------------------------------------
        Try
            ' With an empty grid there is no CurrentRow to read, so the method returns and the
            ' form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."
            ' DoEvents lets the status label repaint before the caller's controls are filled.
            Application.DoEvents()

            ' The caller name decides where the current row goes. The first five cases only store
            ' the code in Codigo_Pesquisado, which is not cleared on close, for the caller to read
            ' afterwards. Most others write the code into the caller's txt_ box and the name into
            ' its lbl_ label, clear the error mark with Provider_Erro(..., "") and send a TAB
            ' keystroke to the active application. A caller with no matching case gets nothing
            ' written, yet the form still closes.
            Select Case frm_Chamou
                Case "frm_Clientes", "frm_Clientes_Simplificado"
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value)

                Case "frm_Transportador"
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value)

                Case "frm_Fornecedor"
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value)

                Case "frm_Vendedor"
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value)

                Case "frm_Funcionario"
                    Codigo_Pesquisado = CLng(dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value)

                Case "frm_Principal_Cliente"
                    ' Compares with the 'Sim' produced by the CASE in Pesquisar. A blocked
                    ' customer gets a critical message with its notes and the method leaves before
                    ' Me.Close, so the search stays open and another row can be chosen.
                    If dgv_Pesquisa.CurrentRow.Cells("X_FATURAMENTO_BLOQUEADO").Value = "Sim" Then
                        MsgBox("Faturamento Bloqueado para este Cliente." & vbNewLine & dgv_Pesquisa.CurrentRow.Cells("DS_OBS").Value, MsgBoxStyle.Critical, My.Application.Info.Title)
                        Exit Sub
                    Else
                        ' For an unblocked customer the notes in DS_OBS are shown first, but only
                        ' when the cell is not DBNull, so an empty note raises no message.
                        If IsDBNull(dgv_Pesquisa.CurrentRow.Cells("DS_OBS").Value) Then
                        Else
                            MsgBox(dgv_Pesquisa.CurrentRow.Cells("DS_OBS").Value, MsgBoxStyle.Information, My.Application.Info.Title)
                        End If
                    End If

                    ' Besides the code and name on frm_Principal, this case sets
                    ' SelecionouRegistroPesquisa and stores the CPF/CNPJ and UF in the shared
                    ' variables Nr_CNPJ_Termina_Venda_Cupom and DS_UF_Entidade, and empties
                    ' lbl_Convenio.
                    SelecionouRegistroPesquisa = True
                    frm_Principal.txt_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Principal.lbl_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    Nr_CNPJ_Termina_Venda_Cupom = dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    DS_UF_Entidade = dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    frm_Principal.lbl_Convenio.Text = ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Principal.txt_Cliente, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Clientes_Simplificado_Vendedor"
                    frm_Clientes_Simplificado.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Clientes_Simplificado.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes_Simplificado.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_SATCFe_Gerenciamento_Arquivo_XML"
                    frm_SATCFe_Gerenciamento_Arquivo_XML.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_SATCFe_Gerenciamento_Arquivo_XML.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_SATCFe_Gerenciamento_Arquivo_XML.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Entidades_Pessoas_Autorizadas"
                    frm_Entidades_Pessoas_Autorizadas.txt_Pessoa_Autorizada.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Entidades_Pessoas_Autorizadas.lbl_Pessoa_Autorizada.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Entidades_Pessoas_Autorizadas.txt_Pessoa_Autorizada, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Principal_Vendedor"
                    frm_Principal.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Principal.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Principal.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Financeiro_Baixa_Titulos"
                    frm_Financeiro_Baixa_Titulos.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Financeiro_Baixa_Titulos.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Mesclar_PreVenda"
                    frm_Mesclar_PreVenda.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Mesclar_PreVenda.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Mesclar_PreVenda.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Mesclar_PreVenda_Vendedor"
                    frm_Mesclar_PreVenda.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Mesclar_PreVenda.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Mesclar_PreVenda.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Mesclar_Dav_Cliente"
                    frm_Mesclar_Dav.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Mesclar_Dav.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Mesclar_Dav.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Mesclar_Dav_Vendedor"
                    frm_Mesclar_Dav.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Mesclar_Dav.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Mesclar_Dav.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Historico_Clientes_Resumido_Historico_Resumido"
                    frm_Historico_Clientes_Resumido.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Historico_Clientes_Resumido.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Historico_Clientes_Resumido.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Cliente"
                    frm_Ordem_Servico.txt_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    ' The name goes both into txt_Cliente_Digitado and into the label, which is
                    ' then extended. Example: name LOJA A, CNPJ 111, IE 222, city CAMPINAS, UF SP
                    ' gives "LOJA A  CNPJ: 111  INSC. ESTADUAL: 222  -  CAMPINAS/SP". Since &
                    ' binds looser than +, each line is (label + caption) & value, all string
                    ' concatenation. This case sends no TAB.
                    frm_Ordem_Servico.txt_Cliente_Digitado.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    frm_Ordem_Servico.lbl_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    frm_Ordem_Servico.lbl_Cliente.Text = frm_Ordem_Servico.lbl_Cliente.Text + "  CNPJ: " & dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Ordem_Servico.lbl_Cliente.Text = frm_Ordem_Servico.lbl_Cliente.Text + "  INSC. ESTADUAL: " & dgv_Pesquisa.CurrentRow.Cells("NR_IE").Value
                    frm_Ordem_Servico.lbl_Cliente.Text = frm_Ordem_Servico.lbl_Cliente.Text + "  -  " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value
                    frm_Ordem_Servico.lbl_Cliente.Text = frm_Ordem_Servico.lbl_Cliente.Text + "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Cliente, "")

                Case "frm_Notas_Faturamento_Itens_Venda_Ordem"
                    frm_Notas_Faturamento_Itens.txt_Entidade_Venda_Ordem.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento_Itens.lbl_Entidade_Venda_Ordem.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Entidade_Venda_Ordem, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Outras_Notas_Transportador_Redespacho"
                    frm_Outras_Notas.txt_Transportador_Redespacho.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Outras_Notas.lbl_Transportador_Redespacho.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_Transportador_Redespacho, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Clientes_Vendedor_Indicador_Venda"
                    frm_Clientes.txt_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Clientes.lbl_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Vendedor_Indicador_Venda, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_Vendedor_Indicador_Venda"
                    frm_Orcamentos.txt_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos.lbl_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Vendedor_Indicador_Venda, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Transportador_Redespacho"
                    frm_Notas_Faturamento.txt_Transportador_Redespacho.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento.lbl_Transportador_Redespacho.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Transportador_Redespacho, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Vendedor"
                    frm_Ordem_Servico.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Ordem_Servico.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Cliente"
                    frm_Notas_Faturamento.txt_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento.lbl_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    ' Same label layout as the service-order customer: name, CNPJ, IE, then " -
                    ' city/UF"; no TAB is sent.
                    frm_Notas_Faturamento.lbl_Cliente.Text = frm_Notas_Faturamento.lbl_Cliente.Text + "  CNPJ: " & dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Notas_Faturamento.lbl_Cliente.Text = frm_Notas_Faturamento.lbl_Cliente.Text + "  INSC. ESTADUAL: " & dgv_Pesquisa.CurrentRow.Cells("NR_IE").Value
                    frm_Notas_Faturamento.lbl_Cliente.Text = frm_Notas_Faturamento.lbl_Cliente.Text + "  -  " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value
                    frm_Notas_Faturamento.lbl_Cliente.Text = frm_Notas_Faturamento.lbl_Cliente.Text + "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Cliente, "")

                Case "frm_Notas_Faturamento_Itens"
                    frm_Notas_Faturamento_Itens.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento_Itens.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    ' The commission is copied only when it is above zero, so a seller with 0
                    ' leaves whatever commission the item form already holds.
                    If CDbl(dgv_Pesquisa.CurrentRow.Cells("PR_COMISSAO").Value) > 0 Then
                        frm_Notas_Faturamento_Itens.txt_PrComissao.Text = dgv_Pesquisa.CurrentRow.Cells("PR_COMISSAO").Value
                    End If


                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Vendedor_Indicador_Venda"
                    frm_Notas_Faturamento.txt_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento.lbl_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Vendedor_Indicador_Venda, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Vendedor_Indicador_Venda"
                    frm_Ordem_Servico.txt_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Ordem_Servico.lbl_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Vendedor_Indicador_Venda, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Transportador"
                    frm_Notas_Faturamento.txt_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento.lbl_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Transportador, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Outras_Notas_Entidade"
                    frm_Outras_Notas.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Outras_Notas.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    ' Outras_Notas entity label uses the same name, CNPJ, IE and city/UF layout;
                    ' focus is not moved.
                    frm_Outras_Notas.lbl_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text + "  CNPJ: " & dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Outras_Notas.lbl_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text + "  INSC. ESTADUAL: " & dgv_Pesquisa.CurrentRow.Cells("NR_IE").Value
                    frm_Outras_Notas.lbl_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text + "  -  " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value
                    frm_Outras_Notas.lbl_Entidade.Text = frm_Outras_Notas.lbl_Entidade.Text + "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_Entidade, "")

                Case "frm_Outras_Notas_Itens"
                    frm_Outras_Notas_Itens.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Outras_Notas_Itens.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas_Itens.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Outras_Notas_Transportador"
                    frm_Outras_Notas.txt_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Outras_Notas.lbl_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_Transportador, "")

                    SendKeys.Send("{TAB}")


                Case "frm_Orcamentos_Cliente"
                    frm_Orcamentos.txt_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos.txt_Cliente_Digitado.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    frm_Orcamentos.lbl_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    ' Besides the label layout used by the other customer callers, this case also
                    ' puts the name into txt_Cliente_Digitado and into txt_Atencao.
                    frm_Orcamentos.lbl_Cliente.Text = frm_Orcamentos.lbl_Cliente.Text + "  CNPJ: " & dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Orcamentos.lbl_Cliente.Text = frm_Orcamentos.lbl_Cliente.Text + "  INSC. ESTADUAL: " & dgv_Pesquisa.CurrentRow.Cells("NR_IE").Value
                    frm_Orcamentos.lbl_Cliente.Text = frm_Orcamentos.lbl_Cliente.Text + "  -  " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value
                    frm_Orcamentos.lbl_Cliente.Text = frm_Orcamentos.lbl_Cliente.Text + "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value
                    frm_Orcamentos.txt_Atencao.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Cliente, "")

                ' The Balcão callers in this and the next three cases fill their fields and clear
                ' the error mark but send no TAB.
                Case "frm_Orcamentos_Balcao_Cliente"
                    frm_Orcamentos_Balcao.txt_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value

                    frm_Orcamentos_Balcao.lbl_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    frm_Orcamentos_Balcao.lbl_Cliente.Text = frm_Orcamentos_Balcao.lbl_Cliente.Text + "  CNPJ: " & dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Orcamentos_Balcao.lbl_Cliente.Text = frm_Orcamentos_Balcao.lbl_Cliente.Text + "  INSC. ESTADUAL: " & dgv_Pesquisa.CurrentRow.Cells("NR_IE").Value
                    frm_Orcamentos_Balcao.lbl_Cliente.Text = frm_Orcamentos_Balcao.lbl_Cliente.Text + "  -  " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value
                    frm_Orcamentos_Balcao.lbl_Cliente.Text = frm_Orcamentos_Balcao.lbl_Cliente.Text + "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Cliente, "")

                Case "frm_Orcamentos_Balcao_Vendedor_Indicador_Venda"
                    frm_Orcamentos_Balcao.txt_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos_Balcao.lbl_Vendedor_Indicador_Venda.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Vendedor_Indicador_Venda, "")

                Case "frm_Orcamentos_Balcao_Vendedor"
                    frm_Orcamentos_Balcao.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos_Balcao.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Vendedor, "")

                Case "frm_Orcamentos_Balcao_Transportador"
                    frm_Orcamentos_Balcao.txt_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos_Balcao.lbl_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Transportador, "")

                Case "frm_Orcamentos_Vendedor"
                    frm_Orcamentos.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_Transportador"
                    frm_Orcamentos.txt_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Orcamentos.lbl_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Transportador, "")

                    SendKeys.Send("{TAB}")

                ' The plain frm_Outras_Notas caller is handled as a transporter pick, writing the
                ' same two controls as frm_Outras_Notas_Transportador.
                Case "frm_Outras_Notas"
                    frm_Outras_Notas.txt_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Outras_Notas.lbl_Transportador.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_Transportador, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Produtos"
                    frm_Ordem_Servico_Produtos.txt_Tecnico.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Ordem_Servico_Produtos.lbl_Tecnico.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_Tecnico, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Servicos"
                    frm_Ordem_Servico_Servicos.txt_Tecnico.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Ordem_Servico_Servicos.lbl_Tecnico.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Servicos.txt_Tecnico, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Pre_Venda"
                    frm_Pre_Venda.txt_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value

                    frm_Pre_Venda.lbl_Cliente.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    ' Pre-sale customer label, same name, CNPJ, IE and city/UF layout; no TAB.
                    frm_Pre_Venda.lbl_Cliente.Text = frm_Pre_Venda.lbl_Cliente.Text + "  CNPJ: " & dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Pre_Venda.lbl_Cliente.Text = frm_Pre_Venda.lbl_Cliente.Text + "  INSC. ESTADUAL: " & dgv_Pesquisa.CurrentRow.Cells("NR_IE").Value
                    frm_Pre_Venda.lbl_Cliente.Text = frm_Pre_Venda.lbl_Cliente.Text + "  -  " & dgv_Pesquisa.CurrentRow.Cells("DS_CIDADE").Value
                    frm_Pre_Venda.lbl_Cliente.Text = frm_Pre_Venda.lbl_Cliente.Text + "/" & dgv_Pesquisa.CurrentRow.Cells("DS_UF").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda.txt_Cliente, "")

                Case "frm_Pre_Venda_Vendedor"
                    frm_Pre_Venda.txt_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Pre_Venda.lbl_Vendedor.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda.txt_Vendedor, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Clientes_Empresa_Convenio"
                    frm_Clientes.txt_Empresa_Convenio.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Clientes.lbl_Empresa_Convenio.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Empresa_Convenio, "")

                    SendKeys.Send("{TAB}")

                Case "frm_PesqFinanceiro_Baixa_Titulos"
                    frm_PesqFinanceiro_Baixa_Titulos.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_PesqFinanceiro_Baixa_Titulos.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_PesqFinanceiro_Baixa_Titulos.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_NFCe_Gerenciamento_Arquivo_XML"
                    frm_NFCe_Gerenciamento_Arquivo_XML.txt_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_NFCe_Gerenciamento_Arquivo_XML.lbl_Entidade.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_NFCe_Gerenciamento_Arquivo_XML.txt_Entidade, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Informar_CPF"
                    ' This case fills frm_Informar_CPF with the document, name and address rather
                    ' than the code, and builds a Dados_Importar_Cupom on frm_Principal from
                    ' document, name, address joined to the district with one space, code, the
                    ' literal "INFORMAR_CPF" and False. Example: address RUA 1 and district CENTRO
                    ' give "RUA 1 CENTRO".
                    frm_Informar_CPF.txt_NrCNPJ.Text = dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    frm_Informar_CPF.txt_Nome.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value
                    frm_Informar_CPF.txt_Endereco.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO").Value

                    frm_Principal.Dados_Lancamento_Importar = New Dados_Importar_Cupom(dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value, dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value, (dgv_Pesquisa.CurrentRow.Cells("DS_ENDERECO").Value & " " & dgv_Pesquisa.CurrentRow.Cells("DS_BAIRRO").Value), dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value, "INFORMAR_CPF", False)

                    SendKeys.Send("{TAB}")

                Case "frm_Vendas_Identificadas_CPF_CNPJ"
                    ' Only the CPF/CNPJ is handed back here; the entity code is not written
                    ' anywhere.
                    frm_Vendas_Identificadas_CPF_CNPJ.txt_CPFCNPJ.Text = dgv_Pesquisa.CurrentRow.Cells("NR_CPFCNPJ").Value
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Vendas_Identificadas_CPF_CNPJ.txt_CPFCNPJ, "")
                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Tomador_Frete"
                    frm_Notas_Faturamento.txt_tomador_Frete.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Notas_Faturamento.lbl_tomador_Frete.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_tomador_Frete, "")

                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Terceiro"
                    frm_Ordem_Servico.txt_Terceiro.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frm_Ordem_Servico.lbl_Terceiro.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Terceiro, "")

                    SendKeys.Send("{TAB}")
                Case "frmIdentificadorPresenca_Transportador"
                    frmIdentificadorPresenca.txtTransportador.Text = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
                    frmIdentificadorPresenca.lblTransportador.Text = dgv_Pesquisa.CurrentRow.Cells("DS_ENTIDADE").Value

                    Provider_Erro(frm_Principal.ErrorProvider, frmIdentificadorPresenca.txtTransportador, "")

                    SendKeys.Send("{TAB}")
            End Select

            ' Reached by every case except the blocked customer; closing fires FormClosed, which
            ' empties frm_Nome and frm_Chamou, so anything the caller needs has to be in its
            ' controls or shared variables by now.
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub Multi_Selecao()
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Same empty-grid guard as Selecionar: with no rows the form stays open.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            sta_Info.Text = "Aguarde... Selecionando Dados."
            Application.DoEvents()

            Select Case frm_Chamou
                Case ""

            End Select
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------------------
    Private Sub Alinha_Header()
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Column positions 0 and 5 refer to the grid's designer columns. Turning
            ' AutoGenerateColumns off from Load, before any search binds data, means the grid
            ' shows only its designer columns, so the names that Selecionar and CellFormatting
            ' look up must exist as designer columns.
            dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.AutoGenerateColumns = False


        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        '---------------------------------------------------------------------------------------------------------
        Try
            ' ComFocus is called on entry; the hint in st_Pesquisa follows the same field order as
            ' the Select Case in Pesquisar, so a reorder of cmb_Campos items needs both updated.
            ComFocus(txt_Texto, "", 0)
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código da Entidade."
                Case 1
                    st_Pesquisa.Text = "Nome da Entidade."
                Case 2
                    st_Pesquisa.Text = "Número do CNPJ/CPF."
                Case 3
                    st_Pesquisa.Text = "Nome Fantasia."
                Case 4
                    st_Pesquisa.Text = "Endereço da Entidade."
                Case 5
                    st_Pesquisa.Text = "Grupo da Entidade."
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub frm_PesqEntidades_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Resetting both shared strings keeps a later open of this form from inheriting the
            ' previous caller's filters and return targets; callers are expected to set frm_Nome
            ' again before showing it.
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub frm_PesqEntidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Enter (13) is marked handled and Escape (27) closes the form, which also runs the
            ' FormClosed reset. KeyDown is raised before KeyPress, so marking Enter handled here
            ' does not stop the Enter handling in txt_Texto_KeyDown or dgv_Pesquisa_KeyDown.
            Dim Ky As Integer = Asc(e.KeyChar)

            Select Case Ky
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Enter in the search box runs the query; typing alone never searches.
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        '---------------------------------------------------------------------------------------------------------
        Try

            ' Characters typed into the box go through Numeros for the code field and through
            ' Letras for name, CPF/CNPJ and trade name; address (4) and group (5) get no
            ' conversion, so any character can be typed there.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

                Case 1, 2, 3
                    e.KeyChar = Letras(e.KeyChar)

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Switching between prefix and contains re-runs the search, but only when there is
            ' text to search for.
            If Trim(txt_Texto.Text) = "" Then
            Else
                Pesquisar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        '---------------------------------------------------------------------------------------------------------
        Try

            ' Code search is an exact numeric match, so the method combo is disabled for it. Any
            ' field change empties the text and focuses the box, which runs txt_Texto_GotFocus and
            ' refreshes the hint.
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        '---------------------------------------------------------------------------------------------------------
        Try
            ' SemFocus is the counterpart of the ComFocus call made when the box gains focus.
            SemFocus(txt_Texto, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub frm_PesqEntidades_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------------------------------------------------
        Alinha_Header()
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub frm_PesqEntidades_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Runs after Load has already set up the grid columns; images and form settings are
            ' applied before the caller name is read, and frm_Chamou must be set before anything
            ' below tests it.
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            frm_Chamou = frm_Nome
            ' Codigo_Campo and X_Metodo come from shared variables; a value outside a combo's item
            ' range throws, the Catch reports it and the rest of Shown, including the automatic
            ' search, is skipped.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = X_Metodo

            Select Case frm_Chamou
                Case "frm_Financeiro_Baixa_Titulos"
                    ' Numeric or blank text in the caller's entity box keeps the default field and
                    ' method with no automatic search. Anything else is taken as a typed name:
                    ' field becomes name (1) and method contains (1) before the text is copied,
                    ' because changing the field empties txt_Texto. Example: "SILVA" ends up as a
                    ' contains search on DS_ENTIDADE; "123" opens an empty list.
                    If IsNumeric(frm_Financeiro_Baixa_Titulos.txt_Entidade.Text) OrElse Trim(frm_Financeiro_Baixa_Titulos.txt_Entidade.Text) = "" Then

                    Else
                        X_Pesquisa_Nome_Digitado = True
                        cmb_Campos.SelectedIndex = 1
                        cmb_Metodo.SelectedIndex = 1
                        txt_Texto.Text = frm_Financeiro_Baixa_Titulos.txt_Entidade.Text
                    End If

                Case "frm_Ordem_Servico_Terceiro"

                    ' Same rule as above for the service-order third party, written as two negated
                    ' tests.
                    If Not IsNumeric(frm_Ordem_Servico.txt_Terceiro.Text) AndAlso Not Trim(frm_Ordem_Servico.txt_Terceiro.Text) = "" Then
                        X_Pesquisa_Nome_Digitado = True
                        cmb_Campos.SelectedIndex = 1
                        cmb_Metodo.SelectedIndex = 1
                        txt_Texto.Text = frm_Ordem_Servico.txt_Terceiro.Text
                    End If


            End Select

            ' Runs the search only when one of the cases above put a typed name into the box.
            If X_Pesquisa_Nome_Digitado Then
                Pesquisar()
            End If


        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)

        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub btn_Pesquisar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        '---------------------------------------------------------------------------------------------------------
        Try
            Pesquisar()

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub btn_MultiSelecao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        '---------------------------------------------------------------------------------------------------------
        Try
            ' This toolbar button runs the same single-row Selecionar as a double-click or Enter
            ' on the grid.
            Selecionar()

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        '---------------------------------------------------------------------------------------------------------
        Try
            ' Closing through this button also runs the FormClosed reset of frm_Nome and
            ' frm_Chamou, and nothing is handed back to the caller.
            Me.Close()

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        '---------------------------------------------------------------------------------------------------------
        Selecionar()
    End Sub
    '---------------------------------------------------------------------------------------------------------
    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        '---------------------------------------------------------------------------------------------------------
        Try

            ' Enter on the grid picks the current row, the same as a double-click; with an empty
            ' grid Selecionar returns and the form stays open.
            If e.KeyCode = Keys.Enter Then
                Selecionar()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message() & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub
End Class
