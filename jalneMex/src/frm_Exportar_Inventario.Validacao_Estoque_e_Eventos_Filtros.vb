' Runs the export screen: btn_Executar_Click checks the export type, the dates and the destination
' folder. It turns the folder into Ds_Caminho_Padrao and the dates into Dt_Inicial and Dt_Final,
' then calls one of twenty export routines chosen by the index of cmb_Tipo. Validacao_Estoque is
' the routine at index 19; it needs those three shared values to be set first, because it builds
' its output file name from them. The other handlers serve the company, branch, product and entity
' text boxes: they show and clear field prompts, turn Enter into Tab, open a search form on the
' search key, and check a typed code against the database while the control is validating. Each
' database access uses the shared connection CnBanco with client-side ADO recordsets, and every
' error is passed to Trata_Erros along with the current method name.
Imports System.IO

Imports ADODB

Imports System.Environment

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

#Region " Declarações Gerais / Includes "

#End Region

    ''' <summary>
    ''' Compares each stock row's NR_ESTOQUE_DISPONIVEL with the NR_SALDO of the kardex row that has
    ''' the highest CD_ID for the same company, branch and material. The first field of each output
    ''' line gives its kind: |0| for the header lines, |1| for a balance that differs, |2| for stock
    ''' with no kardex row, and |3| for the final totals.
    ''' </summary>
    Public Sub Validacao_Estoque()
        ' The writer and both recordsets are declared outside the Try so that the Catch block can
        ' close whichever of them were opened.
        Dim gravatxt As StreamWriter = Nothing
        Dim rst_Estoque As Recordset = Nothing
        Dim rst_Kardex As Recordset = Nothing
        Try
            Procedures.Loading_Inicia()
            ' Because the start time is Static, the variable lives across calls. It is still
            ' reassigned on each run, so the elapsed time covers only the current run.
            Static dtDataHora_Inicio_Exportacao As Date
            dtDataHora_Inicio_Exportacao = Now
            ' A Static initializer runs only once. The value is overwritten after the loop before
            ' it is read, so the value left over from a previous run is never used.
            Static dtDataHora_Final_Exportacao As Date = Nothing
            Dim tsTempo_Decorrido As TimeSpan = Nothing
            Dim Ds_SQL As String
            Dim Ds_Filtro As String
            Dim Ds_Criterio As String
            Dim Ds_Data As String

            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            ' -------------------------------------------------------------------------------- '
            ' --- Faz a Montagem dos Comando a Que será Enviado Para o Servidor de Dados --- '
            ' -------------------------------------------------------------------------------- '
            Ds_Filtro = String.Empty
            Ds_SQL = String.Empty
            Ds_Criterio = String.Empty

            ' Both counters are reset on every call. Each stock row processed adds exactly one to
            ' one of them.
            Dim total_ok As Decimal = 0
            Dim total_nok As Decimal = 0

            ' The filter is built one piece at a time. With both fields empty there is no WHERE
            ' clause, so every stock row is read. With company 1 and branch 3 the result is "
            ' WHERE (CD_EMPRESA =  1) AND (CD_FILIAL = 3)". CLng throws on non-numeric text, and
            ' that goes to the Catch block before any file is created.
            If Trim(txt_Empresa.Text).Length > 0 Then
                Ds_Filtro = " WHERE (CD_EMPRESA =  " & CLng(txt_Empresa.Text) & ")"
            End If

            If Trim(txt_Filial.Text).Length > 0 Then
                ' The branch condition opens the WHERE clause only when no company condition came
                ' before it; otherwise it is appended with AND.
                If Ds_Filtro = String.Empty Then
                    Ds_Filtro = " WHERE (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
                Else
                    Ds_Filtro = Ds_Filtro & " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"
                End If
            End If

            ' -------------------------------------------------------------------- '
            ' --- Atualiza a Variável Que Irá Guardar a Ultima Hora da Emissão --- '
            ' -------------------------------------------------------------------- '
            Ds_Data = Busca_DataHora_Servidor(1)
            ' The server timestamp has its slashes replaced so it can sit in a file name.
            ' btn_Executar_Click does the same to Dt_Inicial and Dt_Final.
            Ds_Data = Replace(Ds_Data, "/", "_")

            ' Ds_Caminho_Padrao already ends with a separator, so the name is the folder, a fixed
            ' prefix, the start date, "--", the end date, "___", the server timestamp and ".txt".
            Ds_Nome_Arquivo = Ds_Caminho_Padrao + "Diferenca_Estoque_KardexEstoque_" + Dt_Inicial + "--" + Dt_Final + "___" + Ds_Data + ".txt"
            ' A file left over with the same name is deleted so that the new report never carries
            ' old lines.
            If File.Exists(Ds_Nome_Arquivo) Then
                File.Delete(Ds_Nome_Arquivo)
            End If

            ' The file is created before any query runs. When no stock rows are found, it is
            ' closed while still empty and stays on disk.
            gravatxt = File.CreateText(Ds_Nome_Arquivo)
            ' Valida Estoque atual de Materiais
            ' Verificando Razão de Entrada e Saídas Confrontando Saldo Acumulado x Estoque
            rst_Estoque = New Recordset
            rst_Estoque.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount available right after Open. This method
            ' depends on that count for the progress bar maximum and for both emptiness checks.
            rst_Estoque.CursorLocation = CursorLocationEnum.adUseClient

            ' One kardex recordset is reused for the whole loop. It is opened and closed once for
            ' each stock row.
            rst_Kardex = New Recordset
            rst_Kardex.ActiveConnection = CnBanco
            rst_Kardex.CursorLocation = CursorLocationEnum.adUseClient

            Ds_SQL = "SELECT CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL FROM DBO.TBL_MATERIAIS_ESTOQUE " & Ds_Filtro & " ORDER BY CD_FILIAL"
            rst_Estoque.Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            ' The two header lines describe the layout of the |1| lines and of the |3| totals
            ' line. They are written only when at least one stock row exists.
            If rst_Estoque.RecordCount > 0 Then
                Progress_Bar.Maximum = rst_Estoque.RecordCount
                Ds_Criterio = "|0|1|CD_FILIAL|CD_MATERIAL|ESTOQUE_TABELA_MATERIAS_ESTOQUE|ESTOQUE_TABELA_KARDEX_ESTOQUE|CD_ID_KARDEX_ESTOQUE|DIFERENCA_ESTOQUE|"
                Ds_Criterio = Ds_Criterio & vbNewLine & "|0|3|REGISTROS OK| REGISTROS NAO OK|"
                gravatxt.WriteLine(Ds_Criterio)
            Else
                ' The empty path ends the loading indicator, shows a message, closes the empty
                ' file and exits. No TreeView summary is added in this case.
                rst_Estoque.Close()
                Procedures.Loading_Fim()
                MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")
                gravatxt.Close()
                Exit Sub
            End If
            ' The stock query is sorted by CD_FILIAL, so the mismatch lines come out grouped by
            ' branch.
            rst_Estoque.MoveFirst()
            Do While Not rst_Estoque.EOF
                ' Maximum was set to the row count, so one step per row leaves the bar full after
                ' the last row.
                Progress_Bar.Value += 1

                ' Pega o ultimo saldo do produto dentro do kardex
                Ds_SQL = " SELECT TOP 1 CD_FILIAL, CD_MATERIAL, NR_SALDO, CD_ID FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE WHERE " & _
                        " CD_FILIAL = " & rst_Estoque.Fields("CD_FILIAL").Value & _
                        " AND CD_EMPRESA =  " & rst_Estoque.Fields("CD_EMPRESA").Value & _
                        " AND CD_MATERIAL = " & rst_Estoque.Fields("CD_MATERIAL").Value & _
                        " ORDER BY CD_ID DESC "

                ' TOP 1 with ORDER BY CD_ID DESC picks the most recent kardex entry, and its
                ' NR_SALDO is taken as the running balance for the material.
                rst_Kardex.Open(Ds_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                If rst_Kardex.RecordCount > 0 Then
                    rst_Kardex.MoveFirst()
                    ' Equal values count as OK. With stock 10 and kardex balance 10 the row is OK.
                    ' With stock 10 and kardex balance 7, a |1| line is written whose last field
                    ' is 3.
                    If rst_Kardex.Fields("NR_SALDO").Value = rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value Then
                        total_ok += 1
                    Else
                        total_nok += 1

                        ' The fields of the |1| line follow the header order: branch, material,
                        ' stock quantity, kardex balance, kardex CD_ID, difference.
                        Ds_Criterio = "|1|"
                        Ds_Criterio = Ds_Criterio & rst_Kardex.Fields("CD_FILIAL").Value
                        Ds_Criterio = Ds_Criterio & "|"
                        Ds_Criterio = Ds_Criterio & rst_Kardex.Fields("CD_MATERIAL").Value
                        Ds_Criterio = Ds_Criterio & "|"
                        Ds_Criterio = Ds_Criterio & rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value

                        Ds_Criterio = Ds_Criterio & "|"
                        Ds_Criterio = Ds_Criterio & rst_Kardex.Fields("NR_SALDO").Value
                        Ds_Criterio = Ds_Criterio & "|"
                        Ds_Criterio = Ds_Criterio & rst_Kardex.Fields("CD_ID").Value
                        Ds_Criterio = Ds_Criterio & "|"
                        ' The difference is stock minus kardex, so it is negative when the kardex
                        ' balance is higher. For example, stock 4 and kardex 6 give -2.
                        Ds_Criterio = Ds_Criterio & (rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value - rst_Kardex.Fields("NR_SALDO").Value)
                        Ds_Criterio = Ds_Criterio & "|"
                        gravatxt.WriteLine(Ds_Criterio)
                    End If
                Else
                    ' A material with no kardex row counts as OK only when its stock is zero. Any
                    ' other quantity produces a |2| line with the material code, a fixed message
                    ' and the quantity. This line has no branch field and does not follow the
                    ' header layout.
                    If rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value = 0 Then
                        total_ok += 1
                    Else
                        total_nok += 1
                        ' Apresentar apenas os que possuem diferença (MATERIAIS sem ESTOQUE)

                        Ds_Criterio = "|2|"
                        Ds_Criterio = Ds_Criterio & rst_Estoque.Fields("CD_MATERIAL").Value
                        Ds_Criterio = Ds_Criterio & "|"
                        Ds_Criterio = Ds_Criterio & " MATERIAL NÃO ENCONTRADO NA TABELA DE KARDEX "
                        Ds_Criterio = Ds_Criterio & "|"
                        Ds_Criterio = Ds_Criterio & " QUANTIDADE NO ESTOQUE: " & rst_Estoque.Fields("NR_ESTOQUE_DISPONIVEL").Value & ""
                        gravatxt.WriteLine(Ds_Criterio)
                    End If

                End If
                ' The kardex recordset is closed on every pass so the same object can open the
                ' next material's query.
                rst_Kardex.Close()
                ' MoveNext is the only step that moves the loop toward EOF, so it must stay at the
                ' end of each pass.
                rst_Estoque.MoveNext()
            Loop

            rst_Estoque.Close()

            ' The totals line holds the OK count and the not-OK count. Their sum equals the number
            ' of stock rows read.
            Ds_Criterio = "|3|" & total_ok & "|" & total_nok & "|"
            gravatxt.WriteLine(Ds_Criterio)
            dtDataHora_Final_Exportacao = Now()
            ' The elapsed time also includes the time spent building the file name and running
            ' every query, because the start time was taken before the filter was built.
            tsTempo_Decorrido = dtDataHora_Final_Exportacao.Subtract(dtDataHora_Inicio_Exportacao)
            ' ------------------------- '
            ' --- Finaliza o Objeto --- '
            ' ------------------------- '
            Procedures.Loading_Fim()
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' MsgBox is modal, so these summary nodes appear in the TreeView only after the user
            ' closes the success message.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo)
            TreeView.Nodes.Add("Tempo decorrido: " & tsTempo_Decorrido.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")
            ' The writer is closed last, which flushes the buffered lines to disk. If an error
            ' happens before this point, the Catch block closes it instead.
            gravatxt.Close()

        Catch ex As Exception
            ' On error, a partly written file is kept on disk. Any recordset still open (State 1
            ' is the ADO open state) is closed, and the loading indicator is ended before the
            ' error is reported.
            If gravatxt IsNot Nothing Then
                gravatxt.Close()
            End If
            If rst_Kardex IsNot Nothing AndAlso rst_Kardex.State = 1 Then rst_Kardex.Close()
            If rst_Estoque IsNot Nothing AndAlso rst_Estoque.State = 1 Then rst_Estoque.Close()
            Procedures.Loading_Fim()
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Each failed check shows a message and returns before anything is exported. The folder check
    ''' comes last, so date problems are reported first.
    ''' </summary>
    Public Sub btn_Executar_Click(sender As System.Object, e As EventArgs) Handles btn_Executar.Click

        Try
            ' -------------------------------------------------------------------------- '
            ' --- Caso o Usuario Não Selecione Um Tipo de Saída Para o Sistema Gerar --- '
            ' -------------------------------------------------------------------------- '
            If cmb_Tipo.SelectedIndex < 0 Then
                ' A negative SelectedIndex means nothing is selected in the combo.
                MsgBox("Selecione a Exportação Que Deseja Realizar.", MsgBoxStyle.Information, "Mivorio Empresarial")
                Exit Sub
            End If

            ' ------------------------------------------------------------------- '
            ' --- Caso o Usuario Não Selecione um Dia Para o Sistema Exportar --- '
            ' ------------------------------------------------------------------- '
            If cmb_Tipo.SelectedIndex = 0 Then
                ' Type 0 only needs some text in the start date; the text does not have to parse
                ' as a date. Types 1 to 5 need both fields to hold valid dates. Type 6 and above
                ' skip this check entirely.
                If txt_DtInicial.Text = "" Then
                    MsgBox("Selecione Uma Data Para Gerar o Arquivo.", MsgBoxStyle.Information, "Mivorio Empressarial")
                    Exit Sub
                End If
            ElseIf cmb_Tipo.SelectedIndex >= 1 And cmb_Tipo.SelectedIndex <= 5 Then
                If Not (IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text)) Then
                    MsgBox("Selecione Uma Data Inicial e Final Para Gerar o Arquivo", MsgBoxStyle.Information, "Mivorio Empresarial")
                    Exit Sub
                End If
            End If

            ' ------------------------------------------------------------------------------------------------------- '
            ' --- Caso a Data Final Informada Seja Inferior Daca Inicial Selecionada, Gera Aviso e Limpa as Datas --- '
            ' ------------------------------------------------------------------------------------------------------- '
            If (IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text)) Then
                ' This check applies to every export type, but only when both fields parse as
                ' dates. A reversed range clears both fields, so the user has to enter them again.
                If (CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text)) Then
                    MsgBox("Data Final inferior à Data Inicial.", MsgBoxStyle.Information, "Mivorio Empresarial")
                    txt_DtFinal.Text = ""
                    txt_DtInicial.Text = ""
                    Exit Sub
                End If
            End If

            ' -------------------------------------------_----------------------------------- '
            ' --- Atualiza as Variaveis Que Contem as Datas No Formato SQL Corretamente --- '
            ' --------------------------------------------------------------------------- '
            Dt_Inicial = Replace(txt_DtInicial.Text, "/", "_")
            ' Dt_Inicial and Dt_Final keep the typed text with slashes replaced by underscores,
            ' and Validacao_Estoque puts them in its file name. For type 0 the end date may be
            ' empty, which leaves that part of the name blank.
            Dt_Final = Replace(txt_DtFinal.Text, "/", "_")

            ' ------------------------------------------------------------- '
            ' --- Caso o Usuário Não Informe o Caminho de Exportação do --- '
            ' --- Arquivo a Ser Gerado, Ocorre a Mensagem e Sai da Tela --- '
            ' ------------------------------------------------------------- '
            If Trim(txt_Caminho.Text) <> "" Then
                ' An existing folder is taken whether or not it holds files or ends with a
                ' separator.
                If Not Directory.Exists(txt_Caminho.Text) Then
                    ' A path that is not an existing folder stops the run before Ds_Caminho_Padrao
                    ' is changed, so it keeps the value from the previous run.
                    MsgBox("O Caminho de Destino é Inválido!", MsgBoxStyle.Critical, "Mivorio Empresarial")
                    Exit Sub
                Else
                    ' Ds_Caminho_Padrao is only assigned after this check, and every export builds
                    ' its file name from it, so it ends with one separator.
                    Ds_Caminho_Padrao = txt_Caminho.Text.TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar
                End If
            Else
                MsgBox(" Selecione um Caminho de Destino Para Salvar Seu Arquivo. ", MsgBoxStyle.Exclamation, "Mivorio Empresarial")
                Exit Sub
            End If

            ' Index 19 runs the stock check in this file. Any index outside 0 to 19 falls through
            ' and does nothing.
            Select Case cmb_Tipo.SelectedIndex
                Case 0
                    Call Inventario()
                Case 1
                    Call Mov_Kardex()
                Case 2
                    Call Faturamento_Documentos()
                Case 3
                    Call Contas_a_Pagar_Fornecedor()
                Case 4
                    Call Contas_a_Receber()
                Case 5
                    Call Extrato_Conta_Corrente()
                Case 6
                    Call Compras_Fornecedor()
                Case 7
                    Call Ordem_De_Compra_Produto()
                Case 8
                    Call Lancamentos_Contabeis_Data()
                Case 9
                    Call Relatorio_Fiscal_Entradas_Saidas()
                Case 10
                    Call Ressarcimento_ICMS()
                Case 11
                    Call Custos_Conta_Gerencial()
                Case 12
                    Call Centro_de_Custos()
                Case 13
                    Call Ordem_Producao_Produto()
                Case 14
                    Call Requisicao_Cliente()
                Case 15
                    Call Reducao_Z()
                Case 16
                    Call Cupom_Fiscal_Conferencia()
                Case 17
                    Call Kardex_Movimentacao_Almoxarifado()
                Case 18
                    Call Kardex_Lote()
                Case 19
                    Call Validacao_Estoque()
            End Select

        Catch ex As Exception
            ' This catches errors from the checks above and from any dispatched routine that does
            ' not catch its own. Validacao_Estoque handles its own errors and does not reach this
            ' block.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' The shared frm_Nome is set to this form's name before Centra_Pesquisa opens the materials
    ''' search form. The company and branch search buttons follow the same order.
    ''' </summary>
    Private Sub btn_Produto_Click(sender As Object, e As EventArgs) Handles btn_Produto.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqMateriais, "frm_Materiais", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Produto_GotFocus(sender As Object, e As EventArgs) Handles txt_Produto.GotFocus
        ' The product box passes 1 as the third argument, the same as the branch and entity boxes,
        ' while the company box passes 0.
        Call ComFocus(txt_Produto, "Código do Produto.", 1)
    End Sub

    Private Sub txt_Produto_LostFocus(sender As Object, e As EventArgs) Handles txt_Produto.LostFocus
        Call SemFocus(txt_Produto, 1)
    End Sub

    Private Sub txt_Produto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown
        Try
            ' Pressing the key stored in Cd_Campo_Pesq behaves the same as clicking the product
            ' search button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Produto_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Produto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        ' Enter is marked handled so the TextBox ignores it, and a Tab is sent in its place. Focus
        ' moves on, which in turn raises Validating.
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txt_Produto_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Produto.Validating
        Try

            ' No lookup runs when the text equals the shared txt_DescCampo. The company and branch
            ' handlers use the same test and describe it as the content being unchanged.
            If txt_Produto.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Non-numeric text, including an empty box, clears the description and the error
            ' marker without querying, and focus may leave the box.
            If IsNumeric(txt_Produto.Text) = True Then

                st_Status.Text = "Aguarde... Pesquisando Produto."
                ' DoEvents lets the status text repaint before the query blocks the UI thread.
                System.Windows.Forms.Application.DoEvents()
                Dim rst As ADODB.Recordset
                Dim strSQL As String
                rst = New ADODB.Recordset
                rst.ActiveConnection = CnBanco
                rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The product must be active and not a service. Its CD_FILIAL_MATERIAL must be
                ' NULL or must list Codigo_Filial in a semicolon list, either as the whole value
                ' or at the start, middle or end. For branch 5, the values "5", "5;7", "2;5;7" and
                ' "2;5" all match, but "15;7" does not.
                strSQL = "SELECT DS_MATERIAL FROM DBO.SEL_MATERIAIS WHERE (X_SERVICO = 0) AND " + _
                    "(CD_MATERIAL = " & txt_Produto.Text & ") AND (X_ATIVO = 1) AND " + _
                    "(CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " + _
                    "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                rst.Open(strSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                strSQL = String.Empty
                ' When nothing is found, the label is cleared, an error is shown next to the box,
                ' and e.Cancel keeps focus in the box until a valid code or non-numeric text is
                ' entered.
                If rst.RecordCount = 0 Then
                    lbl_Produto.Text = String.Empty
                    ' --------------------------------------------------------------------------------------------------------- '
                    ' --- Adiciona Erro Caso: Caso o Produto Selecionado Não Seja Encontrado Ou Não Exista no Base de Dados --- '
                    ' --------------------------------------------------------------------------------------------------------- '
                    Procedures.Provider_Erro(ErrorProvider, txt_Produto, "----.")
                    e.Cancel = True
                Else
                    ' A found product has its description copied to the label, and any earlier
                    ' error marker is cleared.
                    lbl_Produto.Text = rst.Fields("DS_MATERIAL").Value
                    Procedures.Provider_Erro(ErrorProvider, txt_Produto, "")
                End If
                ' ------------------------- '
                ' --- Finaliza o Objeto --- '
                ' ------------------------- '
                rst.Close()
                rst = Nothing

            Else
                lbl_Produto.Text = ""
                Procedures.Provider_Erro(ErrorProvider, txt_Produto, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub ed_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        ' ------------------------------------------------------------------- '
        ' --- Exibe o Foco No Botão Que Comanda a Pesquisa da Mensagem do --- '
        ' --- Campo, Habilita o Botão de Pesquisa e Exibe o Painel Para   --- '
        ' --- Digitação da Informação Solicitada Pelo Sistema.            --- '
        ' ------------------------------------------------------------------- '
        Call ComFocus(txt_Empresa, "Código da Empresa.", 0)
    End Sub

    Private Sub ed_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        ' ---------------------------------------------- '
        ' --- Apaga a Mensagem Solicitada ao Usuário --- '
        ' ---------------------------------------------- '
        Call SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub ed_Empresa_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub ed_Empresa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        ' ---------------------------------------------------------------------------------- '
        ' --- Chama a Tela de Pesquisa Quando o Usuário Clicar no Botão de Pesquisa ou F9 -- '
        ' ---------------------------------------------------------------------------------- '
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call Me.btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Looks the typed code up in TBL_EMPRESAS. In the non-numeric branch only the label is
    ''' cleared; an ErrorProvider message set earlier stays as it was.
    ''' </summary>
    Private Sub ed_Empresa_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try

            ' --------------------------------------------------------------------------------- '
            ' --- A Validação Somente Se Procede Caso o Seu Conteúdo Tenha Sido Modificado  --- '
            ' --------------------------------------------------------------------------------- '
            If txt_Empresa.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' --------------------------------------------------------------- '
            ' --- Caso Tenha Informações no Campo, Pesquisa a Sua Descrição ' 
            ' --------------------------------------------------------------- '
            If IsNumeric(txt_Empresa.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa."
                System.Windows.Forms.Application.DoEvents()
                Dim rst As ADODB.Recordset
                Dim strSQL As String
                ' -------------------------------------------------------------- '
                ' --- Realiza o Select na Tabela de Empresa Para Verificar o --- '
                ' --- Código Que Foi Informado Existe na Base de dados e     --- '
                ' --- Carrega as Informações Sobre a Empresa.                --- '
                ' -------------------------------------------------------------- '
                rst = New ADODB.Recordset
                rst.ActiveConnection = CnBanco
                rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The typed text goes into the query as it is; IsNumeric was already checked just
                ' above.
                strSQL = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                rst.Open(strSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                strSQL = String.Empty

                ' For an unknown company the label keeps whatever text it had, and e.Cancel holds
                ' focus in the box.
                If rst.RecordCount = 0 Then
                    ' ------------------------------------------------------------------------------------------------------- '
                    ' --- Adiciona Erro_Gestao Caso: Caso a Empresa Selecionada Não Seja Encontrada Ou Não Exista no Base de Dados --- '
                    ' ------------------------------------------------------------------------------------------------------- '
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "---.")
                    e.Cancel = True
                Else
                    ' The description is taken from the first returned row.
                    lbl_Empresa.Text = rst.Fields("DS_EMPRESA").Value
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If
                ' ------------------------- '
                ' --- Finaliza o Objeto --- '
                ' ------------------------- '
                rst.Close()
                rst = Nothing

            Else
                lbl_Empresa.Text = ""
            End If

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' The search form is opened only after frm_Nome has been set, the same as for the product and
    ''' branch buttons.
    ''' </summary>
    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click
        ' -------------------------------------------------------------------------------- '
        ' --- Carrega a tela de Pesquisa no Local de Possui o Ponto Que Foi Selecionado -- '
        ' -------------------------------------------------------------------------------- '
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub ed_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        ' ------------------------------------------------------------------- '
        ' --- Exibe o Foco No Botão Que Comanda a Pesquisa da Mensagem do --- '
        ' --- Campo, Habilita o Botão de Pesquisa e Exibe o Painel Para   --- '
        ' --- Digitação da Informação Solicitada Pelo Sistema.            --- '
        ' ------------------------------------------------------------------- '
        Call ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub ed_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        ' ---------------------------------------------- '
        ' --- Apaga a Mensagem Solicitada ao Usuário --- '
        ' ---------------------------------------------- '
        Call SemFocus(txt_Filial, 1)
    End Sub

    Private Sub ed_Filial_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub ed_Filial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        ' ---------------------------------------------------------------------------------- '
        ' --- Chama a Tela de Pesquisa Quando o Usuário Clicar no Botão de Pesquisa ou F9 -- '
        ' ---------------------------------------------------------------------------------- '
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call Me.btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Branch codes are checked together with a company. Changing txt_Empresa after the branch has
    ''' been accepted does not run this check again, because only the branch box's own Validating
    ''' event triggers it.
    ''' </summary>
    Private Sub ed_Filial_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            ' --------------------------------------------------------------------------------- '
            ' --- A Validação Somente Se Procede Caso o Seu Conteúdo Tenha Sido Modificado  --- '
            ' --------------------------------------------------------------------------------- '
            If txt_Filial.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' --------------------------------------------------------------- '
            ' --- Caso Tenha Informações no Campo, Pesquisa a Sua Descrição ' 
            ' --------------------------------------------------------------- '
            If IsNumeric(txt_Filial.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Filial."
                System.Windows.Forms.Application.DoEvents()
                Dim rst As ADODB.Recordset
                Dim strSQL As String
                rst = New ADODB.Recordset
                rst.ActiveConnection = CnBanco
                rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The branch is looked up under the code typed in txt_Empresa, or under
                ' Codigo_Empresa when no numeric company code was typed.
                strSQL = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " + txt_Filial.Text + " AND CD_EMPRESA = " & If(IsNumeric(txt_Empresa.Text), CStr(CLng(txt_Empresa.Text)), CStr(Codigo_Empresa))
                ' For example, branch 3 typed with company 2 queries CD_FILIAL = 3 AND CD_EMPRESA
                ' = 2. If the company box is empty, Codigo_Empresa is used instead.
                rst.Open(strSQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                strSQL = String.Empty

                ' An empty result means the branch does not exist under that company. The label
                ' keeps its previous text and focus stays in the box.
                If rst.RecordCount = 0 Then
                    ' ------------------------------------------------------------------------------------------------------- '
                    ' --- Adiciona Erro_Gestao Caso: Caso a Filial Selecionada Não Seja Encontrada Ou Não Exista no Base de Dados --- '
                    ' ------------------------------------------------------------------------------------------------------- '
                    Call Provider_Erro(ErrorProvider, txt_Filial, "-----.")
                    e.Cancel = True
                Else
                    ' Only DS_FILIAL is selected, so the label shows the branch description and
                    ' nothing else.
                    lbl_Filial.Text = rst.Fields("DS_FILIAL").Value
                    Call Provider_Erro(ErrorProvider, txt_Filial, "")
                End If
                ' ------------------------- '
                ' --- Finaliza o Objeto --- '
                ' ------------------------- '
                rst.Close()
                rst = Nothing

            Else
                lbl_Filial.Text = ""
            End If

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Like the other search buttons, this sets frm_Nome to this form before calling
    ''' Centra_Pesquisa, here with the branch search form.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        ' -------------------------------------------------------------------------------- '
        ' --- Carrega a tela de Pesquisa no Local de Possui o Ponto Que Foi Selecionado -- '
        ' -------------------------------------------------------------------------------- '
        Try
            Variaveis.frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The entity box has only focus and key handlers here. It has no Validating lookup, so its
    ''' code is not checked while the form is in use.
    ''' </summary>
    Public Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        ' ------------------------------------------------------------------- '
        ' --- Exibe o Foco No Botão Que Comanda a Pesquisa da Mensagem do --- '
        ' --- Campo, Habilita o Botão de Pesquisa e Exibe o Painel Para   --- '
        ' --- Digitação da Informação Solicitada Pelo Sistema.            --- '
        ' ------------------------------------------------------------------- '
        Call Procedures.ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    ''' <summary>
    ''' SemFocus gets the same second argument, 1, as the other boxes' LostFocus handlers.
    ''' </summary>
    Public Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        ' ---------------------------------------------- '
        ' --- Apaga a Mensagem Solicitada ao Usuário --- '
        ' ---------------------------------------------- '
        Call Procedures.SemFocus(txt_Entidade, 1)
    End Sub

    ''' <summary>
    ''' As in the other boxes, Enter is swallowed and turned into Tab so the user can move through
    ''' the fields with the keyboard.
    ''' </summary>
    Private Sub txt_Entidade_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

End Class
