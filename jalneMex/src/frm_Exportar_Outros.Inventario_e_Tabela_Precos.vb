' Validates the unit, book-order number and summary-account fields of an export form, and writes
' two text exports: a fixed-width inventory file and a semicolon-separated price table. The unit
' and account validators look codes up through the shared CnBanco connection, show the matching
' description in a label, and cancel validation when no row is found. The search buttons set the
' shared frm_Nome before opening a lookup form. Gerar_Inventario first refills the user's rows in
' TMP_INVENTARIO with stock and cost as of txt_DtInicial, then reads them back through
' SRE_TMP_INVENTARIO, so the delete and insert must run before that read. The exports turn typed
' branch, company and filter codes into integer literals through Codigo_Sql before concatenating
' them into SQL.
Imports System.IO
Imports ADODB
Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Validacao Dados Unidade"

    ''' <summary>
    ''' Leaving the unit field with a numeric code looks it up in TBL_MATERIAIS_UNIDADE. No match
    ''' sets an error and cancels validation, so focus stays in the box, while a match shows
    ''' DS_UNIDADE in lbl_Unidade. Text equal to txt_DescCampo is skipped, and any non-numeric text,
    ''' including empty, just clears the label and the error.
    ''' </summary>
    Private Sub txt_Unidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Unidade.Validating
        Try
            If txt_Unidade.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Unidade.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Unidade."
                ' DoEvents lets the status message repaint before the blocking query runs.
                System.Windows.Forms.Application.DoEvents()
                Dim RsUnidade As New Recordset
                Dim StSql As String
                With RsUnidade
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseServer
                    StSql = "SELECT DS_UNIDADE FROM DBO.TBL_MATERIAIS_UNIDADE WHERE CD_UNIDADE = " & txt_Unidade.Text
                    Call Abrir_RecordSet(RsUnidade, StSql)
                    StSql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(ErrorProvider, txt_Unidade, "Nenhuma Unidade com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Unidade.Text = .Fields("DS_UNIDADE").Value
                        Provider_Erro(ErrorProvider, txt_Unidade, "")
                    End If
                    .Close()
                    RsUnidade = Nothing
                End With
            Else
                lbl_Unidade.Text = ""
                Provider_Erro(ErrorProvider, txt_Unidade, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Unidade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Unidade.Click
        Try

            ' frm_Nome is assigned before Centra_Pesquisa runs, so during the search it holds this
            ' form's name plus _Unidade. The account field uses other suffixes for the same shared
            ' variable.
            frm_Nome = Me.Name & "_Unidade"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Materiais_Unidade", False)

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Funções para Importação GRUPO INICIAL SUS"

    Private Sub txt_Nr_Ordem_Livro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Nr_Ordem_Livro.GotFocus
        Call ComFocus(txt_Nr_Ordem_Livro, "Número Ordem Livro.", 0)
    End Sub

    Private Sub txt_Nr_Ordem_Livro_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Nr_Ordem_Livro.LostFocus
        Call SemFocus(txt_Nr_Ordem_Livro, 1)
    End Sub

    Private Sub txt_Nr_Ordem_Livro_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Nr_Ordem_Livro.KeyPress
        ' Each typed character goes through Numeros as its character code, and the returned code
        ' replaces the key, so Numeros decides what reaches the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Nr_Ordem_Livro_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Nr_Ordem_Livro.Validating
        Try
            ' Clear removes the errors on every control of this ErrorProvider, not only this box.
            ' An empty value gets the required-field error but e.Cancel stays False, so focus can
            ' still leave.
            ErrorProvider.Clear()
            If txt_Nr_Ordem_Livro.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Nr_Ordem_Livro, "Número Ordem Livro é Obrigatório.")
                Exit Sub
            End If
            If txt_Nr_Ordem_Livro.Text = txt_DescCampo Then
                Exit Sub
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Funções para Importação DIPJ"

    Private Sub txt_Conta_Escrit_Resumida_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Conta_Escrit_Resumida.GotFocus
        Call ComFocus(txt_Conta_Escrit_Resumida, "Código da Conta Escrituração Resumida.", 1)
    End Sub

    Private Sub txt_Conta_Escrit_Resumida_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Conta_Escrit_Resumida.LostFocus
        Call SemFocus(txt_Conta_Escrit_Resumida, 1)
    End Sub

    Private Sub txt_Conta_Escrit_Resumida_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Escrit_Resumida.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same lookup as the button; the
            ' KeyEventArgs is passed on as the click's EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Conta_Escrit_Resumida_Click(sender, e)
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Conta_Escrit_Resumida_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Escrit_Resumida.KeyPress
        e.KeyChar = Letras(e.KeyChar, True)
    End Sub

    ''' <summary>
    ''' Numeric text is looked up among the active (X_ATIVO = 1), type 0 accounts of Codigo_Empresa:
    ''' a miss cancels validation and a hit shows DS_CLASSIFICACAO. Other non-empty text opens the
    ''' account search instead, and empty text clears the label and the error.
    ''' </summary>
    Private Sub txt_Conta_Escrit_Resumida_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Escrit_Resumida.Validating
        Try
            If txt_Conta_Escrit_Resumida.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Conta_Escrit_Resumida.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Conta Escrituração Resumida."
                System.Windows.Forms.Application.DoEvents()
                Dim Rs As New Recordset
                Dim Sql As String
                With Rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseServer
                    Sql = "SELECT * FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA = " & txt_Conta_Escrit_Resumida.Text & " AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (X_TIPO = 0) AND (X_ATIVO = 1)"
                    Call Abrir_RecordSet(Rs, Sql)
                    Sql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(ErrorProvider, txt_Conta_Escrit_Resumida, "Nenhuma Conta com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Conta_Escrit_Resumida.Text = .Fields("DS_CLASSIFICACAO").Value
                        Provider_Erro(ErrorProvider, txt_Conta_Escrit_Resumida, "")
                    End If
                    .Close()
                    Rs = Nothing
                End With
            ElseIf txt_Conta_Escrit_Resumida.Text <> "" Then
                ' Here frm_Nome ends in _Debito, while the button opens the same search with
                ' _Resumida.
                frm_Nome = Me.Name & "_Debito"
                Call Centra_Pesquisa(frm_PesqContabil_Plano_Contas, "", False)
                ' Checked once Centra_Pesquisa returns: if the box still holds non-numeric text,
                ' it is cleared with its label and error, so no free text is left after
                ' validation.
                If IsNumeric(txt_Conta_Escrit_Resumida.Text) = False Then
                    txt_Conta_Escrit_Resumida.Text = ""
                    lbl_Conta_Escrit_Resumida.Text = ""
                    Provider_Erro(ErrorProvider, txt_Conta_Escrit_Resumida, "")
                End If
            Else
                lbl_Conta_Escrit_Resumida.Text = ""
                Provider_Erro(ErrorProvider, txt_Conta_Escrit_Resumida, "")
            End If
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Conta_Escrit_Resumida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Conta_Escrit_Resumida.Click
        Try
            frm_Nome = Me.Name & "_Resumida"
            ' Both frm_Nome and frm_Importar_SITEF.txt_Empresa are set before Centra_Pesquisa, so
            ' they already hold this form's values when the search starts.
            frm_Importar_SITEF.txt_Empresa.Text = txt_Empresa.Text
            Call Centra_Pesquisa(frm_PesqContabil_Plano_Contas, "", False)
        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Turns a typed code into an integer literal for SQL. The text is trimmed and parsed as a
    ''' Long, so " 0042 " becomes "42" and "-5" stays "-5". Empty or non-integer text (such as "1.5"
    ''' or "abc") and values outside the Long range throw, and the exception reaches the caller's
    ''' Catch, which ends the export.
    ''' </summary>
    Private Function Codigo_Sql(ByVal Texto As String) As String
        Return Long.Parse(Trim(Texto)).ToString()
    End Function

    ''' <summary>
    ''' Builds an OR list for one column from semicolon-separated codes: Filtro_Codigos("CD_GRUPO",
    ''' "3; 7") gives "CD_GRUPO = 3 OR CD_GRUPO = 7". Each piece goes through Codigo_Sql, so an
    ''' empty piece, for example from a trailing ";", throws instead of adding a term.
    ''' </summary>
    Private Function Filtro_Codigos(ByVal Coluna As String, ByVal Codigos As String) As String
        Dim Partes As New List(Of String)
        For Each Codigo As String In Split(Codigos, ";")
            Partes.Add(Coluna & " = " & Codigo_Sql(Codigo))
        Next
        Return String.Join(" OR ", Partes)
    End Function

    ''' <summary>
    ''' Writes Inventario.txt into txt_Caminho_Arquivo, replacing any earlier file, with one
    ''' fixed-width line per item of the chosen company and branch whose stock on txt_DtInicial is
    ''' above zero.
    ''' </summary>
    Private Sub Gerar_Inventario()
        Dim NomeArquivo As String = "Inventario"

        Dim Caminho As String = txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt"

        If System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        Dim RsSped As New Recordset
        ' The writer is created before Try so that the Catch can close it. ASCII encoding writes
        ' any non-ASCII character, such as an accented letter, as '?'.
        Dim Arquivo As New StreamWriter(Caminho, False, System.Text.Encoding.ASCII)
        Try
            Dim StSql As String = String.Empty
            Dim Interacao As Integer = 0
            Dim StCampo As String = String.Empty
            Dim StDataNaoValida As String = String.Empty
            Dim StDescricao As String = String.Empty
            Dim StValor As String = String.Empty


            ' ------------------------------------------------------------------------------------
            ' EXCLUINDO DADOS DA TABELA TEMPORÁRIA
            ' ------------------------------------------------------------------------------------
            st_Status.Text = "Aguarde... Limpando Inventário Estoque Inicial."
            System.Windows.Forms.Application.DoEvents()

            Dim st As String
            ' Only the current user's rows are deleted; rows with other CD_USUARIO values stay in
            ' TMP_INVENTARIO.
            st = "DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")"
            Call CnBanco.Execute(st)
            ' ------------------------------------------------------------------------------------
            ' INCLUINDO DADOS NA TABELA PARA ORDENAR CORRETAMENTE A ORDEM DOS ITENS.
            ' ------------------------------------------------------------------------------------
            st = "INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO,         CD_EMPRESA, CD_MATERIAL, CD_FILIAL, " &
                 "CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, " &
                 "NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL,       VL_CUSTO_MEDIO, " &
                 "NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)" &
                 "SELECT                      " & Codigo_Usuario & ", CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, " &
                 "DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, " &
                 "NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_DISPONIVEL,  VL_CUSTO_MEDIO, " &
                 "ISNULL((SELECT TOP 1 NR_SALDO       FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE   WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) " &
                 "AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) " &
                 "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " &
                 "AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), " &
                 "ISNULL((SELECT TOP 1 VL_UNITARIO    FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO     WHERE (CD_ORIGEM = 1) " &
                 "AND (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) " &
                 "AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) " &
                 "AND (DT_LANCAMENTO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102)) " &
                 "AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0)" &
                 "FROM DBO.SEL_MATERIAIS_ESTOQUE " &
                 "WHERE (CD_FILIAL = " & Codigo_Sql(txt_Filial.Text) & " AND CD_EMPRESA = " & Codigo_Sql(txt_Empresa.Text) & " AND CD_MATERIAL > 0)"
            ' The insert stores each item's position as of txt_DtInicial, taken from the kardex
            ' entry with the highest CD_CONTADOR above zero dated on or before that day. The
            ' balance comes from the stock kardex and the unit cost from the cost kardex
            ' (CD_ORIGEM = 1), each 0 through ISNULL when no entry exists. CDate throws on an
            ' invalid date, which ends the export in the Catch.
            Call CnBanco.Execute(st)

            ' The company's NR_CODIGO_PRODUTO_NFE decides which product code goes into each line:
            ' 1 means CD_IDENTIFICACAO from TBL_MATERIAIS, and any other value means CD_MATERIAL.
            Interacao = Busca_Campo_Tabela(Me.Name, "NR_CODIGO_PRODUTO_NFE", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Sql(txt_Empresa.Text), "")

            With RsSped
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseServer
                ' State 1 is ADO's open state; the recordset is closed first if it is already
                ' open.
                If .State = 1 Then .Close()
                ' Reads back the rows just inserted for this user, branch and company, dropping
                ' items whose stock on the date is zero or negative.
                StSql = "SELECT * FROM DBO.SRE_TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_FILIAL = " & Codigo_Sql(txt_Filial.Text) & ") AND (CD_EMPRESA = " & Codigo_Sql(txt_Empresa.Text) & ") AND (NR_ESTOQUE_POSICAO > 0) "
                .Open(StSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                If RsSped.RecordCount > 0 Then

                    ProgressBar.Visible = True
                    Do While RsSped.EOF = False

                        ' PadLeft and PadRight never cut text, so every width here is a minimum. A
                        ' line with no overlong field is 362 characters: date 8, two MMyy periods
                        ' of 4, code 20, ownership 1, blanks 36, quantity 21, unit cost 17, total
                        ' 17, blanks 77, description 80, group 4, NCM 10, blanks 30, unit 3 and
                        ' group name 30.
                        Arquivo.Write(Format(CDate(txt_DtInicial.Text), "ddMMyyyy"))
                        Arquivo.Write(Format(CDate(txt_DtInicial.Text), "MMyy"))
                        Arquivo.Write(Format(CDate(txt_DtInicial.Text), "MMyy"))

                        If Interacao = 1 Then
                            StCampo = Busca_Campo_Tabela(Me.Name, "CD_IDENTIFICACAO", "TBL_MATERIAIS", "CD_MATERIAL = " & RsSped.Fields("CD_MATERIAL").Value, "")
                        Else
                            StCampo = RsSped.Fields("CD_MATERIAL").Value
                        End If
                        Arquivo.Write(StCampo.PadRight(20, " "))
                        ' NR_INDICADOR_PROPRIEDADE values 0, 1 and 2 are written as 1, 2 and 3,
                        ' any other number as 4, and a null or non-numeric value as 1.
                        If IsNumeric(RsSped.Fields("NR_INDICADOR_PROPRIEDADE").Value) = True Then
                            Select Case RsSped.Fields("NR_INDICADOR_PROPRIEDADE").Value
                                Case 0 : Arquivo.Write("1")
                                Case 1 : Arquivo.Write("2")
                                Case 2 : Arquivo.Write("3")
                                Case Else : Arquivo.Write("4")
                            End Select
                        Else
                            Arquivo.Write("1")
                        End If
                        Arquivo.Write(Space(14))
                        Arquivo.Write(Space(20))
                        Arquivo.Write(Space(2))

                        ' Replacing the comma forces a dot as decimal separator whatever the
                        ' culture: a quantity of 2.5 becomes "2.500000", right-aligned in 21
                        ' characters.
                        StValor = Replace(Format(CDbl(RsSped.Fields("NR_ESTOQUE_POSICAO").Value), "#0.000000"), ",", ".")
                        Arquivo.Write(StValor.PadLeft(21, " "))

                        ' Unit cost keeps four decimals, so 10.1234 is written as "10.1234",
                        ' right-aligned in 17 characters.
                        StValor = Replace(Format(CDbl(RsSped.Fields("VL_CUSTO_MEDIO_POSICAO").Value), "#0.0000"), ",", ".")
                        Arquivo.Write(StValor.PadLeft(17, " "))

                        ' The total is quantity times unit cost rounded to two decimals: 2.5 ×
                        ' 10.1234 = 25.3085, written as "25.31".
                        StValor = Replace(Format(CDbl(CStr(CDbl(RsSped.Fields("NR_ESTOQUE_POSICAO").Value) * CDbl(RsSped.Fields("VL_CUSTO_MEDIO_POSICAO").Value))), "#0.00"), ",", ".")
                        Arquivo.Write(StValor.PadLeft(17, " "))

                        Arquivo.Write(Space(17))
                        Arquivo.Write(Space(60))
                        StDescricao = Trim(RsSped.Fields("DS_MATERIAL").Value)
                        Arquivo.Write(StDescricao.PadRight(80, " "))

                        StValor = RsSped.Fields("CD_GRUPO").Value
                        ' The group code is zero-filled on the left, so 7 becomes "0007".
                        Arquivo.Write(StValor.PadLeft(4, "0"))

                        ' A null NCM is replaced by eight blanks; either value is then padded to
                        ' 10 characters.
                        If IsDBNull(RsSped.Fields("CD_NCM").Value) = False Then
                            StValor = RsSped.Fields("CD_NCM").Value
                        Else
                            StValor = Space(8)
                        End If

                        Arquivo.Write(StValor.PadRight(10, " "))
                        Arquivo.Write(Space(30))

                        ' Mid keeps at most the first three characters of the unit, so this field
                        ' never grows past 3.
                        StValor = Mid(RsSped.Fields("DS_UNIDADE").Value, 1, 3)
                        Arquivo.Write(StValor.PadRight(3, " "))

                        StValor = RsSped.Fields("DS_GRUPO").Value
                        Arquivo.Write(StValor.PadRight(30, " "))

                        Arquivo.WriteLine()
                        RsSped.MoveNext()
                    Loop
                End If
            End With

            If RsSped.State = 1 Then RsSped.Close()
            RsSped = Nothing

            Arquivo.Close()

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")
        Catch Ex As Exception
            ' On failure the recordset and writer are closed and the error reported. Lines already
            ' written stay in Inventario.txt, and no TreeView entries are added.
            If RsSped IsNot Nothing AndAlso RsSped.State = 1 Then RsSped.Close()
            Arquivo.Close()
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes TabelaPreco.txt into txt_Caminho_Arquivo, replacing any earlier file, with one line
    ''' per price-table item that passes the optional group, subgroup, product and brand filters.
    ''' </summary>
    Private Sub Gerar_Tabela_Precos()
        Dim NomeArquivo As String = "TabelaPreco"
        Dim Caminho As String = txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt"

        If System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
            System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        Dim Arquivo As New StreamWriter(Caminho, False, System.Text.Encoding.ASCII)

        Try
            Dim Rs As New Recordset
            Dim St As String
            Dim Sql As String
            Dim Campo As String
            ' Static values survive between calls. Inicio is set at the start of each call, so
            ' the time counts only this export.
            Dim Inicio As Date = Now
            Static Fim As Date
            Dim Tempo As TimeSpan

            With Rs
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseServer
            End With

            With Rs
                ' Each filled filter box adds an AND term built by Filtro_Codigos, whose codes are
                ' ORed inside it. Group "3;7" and brand "2" give (CD_MATERIAL >0) AND (CD_GRUPO =
                ' 3 OR CD_GRUPO = 7) AND (CD_MARCA = 2). Empty boxes add nothing, so with all of
                ' them empty every item with CD_MATERIAL above zero is exported.
                Campo = "(CD_MATERIAL >0)"
                If Trim$(txt_Grupo.Text) <> "" Then
                    Campo = Campo & " AND (" & Filtro_Codigos("CD_GRUPO", txt_Grupo.Text) & ")"
                End If
                If Trim$(txt_SubGrupo.Text) <> "" Then
                    Campo = Campo & " AND (" & Filtro_Codigos("CD_SUBGRUPO", txt_SubGrupo.Text) & ")"
                End If
                If Trim$(txt_Produto.Text) <> "" Then
                    Campo = Campo & " AND (" & Filtro_Codigos("CD_MATERIAL", txt_Produto.Text) & ")"
                End If
                If Trim$(txt_Marca.Text) <> "" Then
                    Campo = Campo & " AND (" & Filtro_Codigos("CD_MARCA", txt_Marca.Text) & ")"
                End If
                St = "SELECT CD_TABELA_PRECO, " &
                                                          "DS_TABELA_PRECO, " &
                                                          "CD_MATERIAL, " &
                                                          "DS_MATERIAL, " &
                                                          "DS_UNIDADE, " &
                                                          "DS_FORMA_PAGAMENTO, " &
                                                          "VL_UNITARIO " &
                            "FROM DBO.SEL_TABELA_PRECOS_ITENS " &
                            "WHERE " & Campo & " ORDER BY CD_TABELA_PRECO"

                ' Rows come ordered by CD_TABELA_PRECO, so each table's items sit together in the
                ' file.
                .Open(St, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                If Rs.RecordCount > 0 Then
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = Rs.RecordCount

                    st_Status.Text = "Aguarde... Gerando Registro B - Cadastro de Produtos."
                    System.Windows.Forms.Application.DoEvents()
                    Do While Rs.EOF = False
                        ' Each line is "TB" followed by seven fields, each closed by ";", so the
                        ' line ends in ";" before the newline. Text fields are written as stored,
                        ' without quoting.
                        Arquivo.Write("TB")
                        Arquivo.Write(";")
                        Arquivo.Write(Rs.Fields("CD_TABELA_PRECO").Value)
                        Arquivo.Write(";")
                        Arquivo.Write(Rs.Fields("DS_TABELA_PRECO").Value)
                        Arquivo.Write(";")
                        Arquivo.Write(Rs.Fields("CD_MATERIAL").Value)
                        Arquivo.Write(";")
                        Arquivo.Write(Rs.Fields("DS_MATERIAL").Value)
                        Arquivo.Write(";")
                        Arquivo.Write(Rs.Fields("DS_UNIDADE").Value)
                        Arquivo.Write(";")
                        Arquivo.Write(Rs.Fields("DS_FORMA_PAGAMENTO").Value)
                        Arquivo.Write(";")
                        ' The price keeps at least two integer digits and two decimals, with
                        ' separators from the current culture, unlike the dot forced in the
                        ' inventory file. For example, 5 gives 05.00 and 1234.5 gives 1,234.50
                        ' under a culture that groups thousands with a comma.
                        Arquivo.Write(Format(CDbl(Rs.Fields("VL_UNITARIO").Value), "##,##00.00"))
                        Arquivo.Write(";")
                        Arquivo.WriteLine()
                        Rs.MoveNext()
                    Loop
                End If
            End With

            Fim = Now
            Tempo = Fim.Subtract(Inicio)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & NomeArquivo & ".txt")
            ' TotalMinutes and TotalSeconds show the same span in two units, not minutes plus the
            ' remaining seconds: 90 seconds reads as 1.500000 minutos e 90.000000 segundos.
            TreeView.Nodes.Add("Tempo decorrido: " & Tempo.TotalMinutes.ToString("0.000000") & " minutos" & " e " & Tempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            Inicio = Now
            Tempo = Inicio.Subtract(Inicio)

            Tempo = Nothing
            NomeArquivo = String.Empty
            Caminho = String.Empty
            ' The file is closed only after the TreeView summary. Hiding the progress bar,
            ' Loading_Fim and the "Pronto." status run only on success; the Catch closes the file
            ' and reports the error but leaves those as they were.
            Arquivo.Close()
            If Rs.State = 1 Then Rs.Close()
            Rs = Nothing
            St = String.Empty
            Campo = String.Empty
            Sql = String.Empty
            ProgressBar.Visible = False
            Call Loading_Fim()

            st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

        Catch Ex As Exception
            Arquivo.Close()
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class
