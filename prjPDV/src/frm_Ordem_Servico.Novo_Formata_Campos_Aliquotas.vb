' Partial form code for a service order that resets the screen for a new record, normalises the
' numeric and formatted text boxes, loads the currency rate for the issue date, and resolves INSS,
' IRRF, CSLL and ICMS rates and ICMS reduction from the database. Novo and Get_Cotacao_Moeda both
' rely on Formata_Campos, which replaces non-numeric text with defaults before any CDbl or Convert
' call reads those boxes. The tax lookups store results in the form-level Aliquota_* fields or
' return them as strings. Each procedure updates frm_Principal's status bar and sends any
' exception to Trata_Erros with its own method name.
Imports ADODB
Imports BemaFiscal.MFD
Imports cfe
Imports cfe.Comum
Imports cfe.Responsavel
Imports jalneMex
Imports TalneTix.NFe.Estruturas
Imports TalneTix.NFe.Estruturas.Servicos.Tomador
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports TalneTix.Design
Imports TalneTix.Design.Views
Imports TalneTix.Design.Utils
Imports TalneTix.Design.ViewModels
Imports System.Data
Imports cfe.Item

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Procedimentos"

    ''' <summary>
    ''' Comando 0 is the guarded path: it stops when btn_Novo is disabled and, when btn_Editar is
    ''' disabled, offers to save the current record through Gravar(0) first. Comando 2 closes
    ''' TbOrdem_Servico if it is open.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try

            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            ' Lets the status text repaint before the work starts.
            Application.DoEvents()

            If Comando = 0 Then

                If btn_Novo.Enabled = False Then Exit Sub
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Gravar(0) ' GRAVAR "DADOS AQUI"
                End If
            End If

            If Comando = 2 Then
                ' ADODB State 1 is adStateOpen, so Close is only called on an open recordset.
                If TbOrdem_Servico.State = 1 Then TbOrdem_Servico.Close()
            End If

            ' Formata_Campos must run after Type_Cast so that the defaults below are written into
            ' the boxes for the new record.
            Call Type_Cast(Me)

            Call Formata_Campos()
            Call Controla_Botoes(1)
            Call Busca_Forma_Carteira_Padrao()

            ' Replaces the customer currency object so that no value from the previous record
            ' carries over.
            MoedaCliente = New Financeiro.Moedas.Moeda

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Formata_Campos()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            ' Every box read later by CDbl, Convert.ToInt32 or a numeric comparison gets a numeric
            ' default first; otherwise the conversions below would throw and drop to Trata_Erros.
            If Not IsNumeric(ed_NrItens.Text) Then ed_NrItens.Text = 0
            If Not IsNumeric(ed_VlTotalNF.Text) Then ed_VlTotalNF.Text = 0

            If Not IsNumeric(txt_Quilometragem.Text) Then txt_Quilometragem.Text = 0

            If Not IsNumeric(txt_VlDesconto.Text) Then txt_VlDesconto.Text = 0
            If Not IsNumeric(txt_PrDesconto.Text) Then txt_PrDesconto.Text = 0
            If Not IsNumeric(ed_VlDesconto_Itens.Text) Then ed_VlDesconto_Itens.Text = 0
            If Not IsNumeric(ed_VlDesconto_Servicos.Text) Then ed_VlDesconto_Servicos.Text = 0

            If Not IsNumeric(ed_VlProdutos.Text) Then ed_VlProdutos.Text = 0
            If Not IsNumeric(ed_VlServicos.Text) Then ed_VlServicos.Text = 0

            If Not IsNumeric(txt_VlFrete_NF.Text) Then txt_VlFrete_NF.Text = 0

            If Not IsNumeric(txt_Nr_Atracacao.Text) Then txt_Nr_Atracacao.Text = 0
            If Not IsNumeric(txt_Berco.Text) Then txt_Berco.Text = 0
            If Not IsNumeric(txt_LOA.Text) Then txt_LOA.Text = 0
            If Not IsNumeric(txt_IMO.Text) Then txt_IMO.Text = 0

            If Not IsNumeric(txt_Carregado.Text) Then txt_Carregado.Text = 0
            If Not IsNumeric(txt_Descarregado.Text) Then txt_Descarregado.Text = 0

            ' The rate defaults to 1 rather than 0, so that a missing rate leaves amounts
            ' unchanged instead of zeroing them.
            If Not IsNumeric(txt_VlCotacao.Text) Then txt_VlCotacao.Text = 1

            ed_VlProdutos.Text = Format(ed_VlProdutos.Text, "Standard")
            ed_VlServicos.Text = Format(ed_VlServicos.Text, "Standard")
            ed_VlDesconto_Itens.Text = Format(ed_VlDesconto_Itens.Text, "Standard")
            ed_VlDesconto_Servicos.Text = Format(ed_VlDesconto_Servicos.Text, "Standard")

            ' Rounds to a whole number, e.g. 1500.6 becomes "1501".
            txt_Quilometragem.Text = Format(CDbl(txt_Quilometragem.Text), "#0")

            txt_VlDesconto.Text = Format(txt_VlDesconto.Text, "Standard")
            txt_PrDesconto.Text = Format(txt_PrDesconto.Text, "Standard")

            ed_VlTotalNF.Text = Format(ed_VlTotalNF.Text, "Standard")

            txt_VlFrete_NF.Text = Format(txt_VlFrete_NF.Text, "Standard")

            ' Zero-pads the mooring number to five digits, e.g. "42" becomes "00042". The berth is
            ' padded to two digits ("7" becomes "07") and IMO to ten. Convert.ToInt32 throws if
            ' the text holds decimals or exceeds the Int32 range.
            txt_Nr_Atracacao.Text = String.Format("{0:00000}", If(Not String.IsNullOrEmpty(txt_Nr_Atracacao.Text), Convert.ToInt32(txt_Nr_Atracacao.Text), 0))
            txt_Berco.Text = String.Format("{0:00}", If(Not String.IsNullOrEmpty(txt_Berco.Text), Convert.ToInt32(txt_Berco.Text), 0))
            txt_LOA.Text = Format(txt_LOA.Text, "Standard")
            txt_IMO.Text = String.Format("{0:0000000000}", If(Not String.IsNullOrEmpty(txt_IMO.Text), Convert.ToInt32(txt_IMO.Text), 0))

            ' Loaded and unloaded quantities are shown with three decimals, e.g. 1234.5 becomes
            ' 1234.500 with the current culture's separators.
            txt_Carregado.Text = FormatNumber(CDbl(txt_Carregado.Text), 3)
            txt_Descarregado.Text = FormatNumber(CDbl(txt_Descarregado.Text), 3)

            ' The rate always shows four decimals, e.g. 5.25 becomes 5.2500.
            txt_VlCotacao.Text = Format(CDbl(txt_VlCotacao.Text), "#,####0.0000")

            ' When a registered customer is mandatory, the free-text customer box is disabled.
            If X_Cliente_Obrigatorio = True Then
                txt_Cliente_Digitado.Enabled = False
            Else
                txt_Cliente_Digitado.Enabled = True
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the currency code is numeric and the issue date parses; otherwise the current
    ''' rate is left as it is.
    ''' </summary>
    Private Sub Get_Cotacao_Moeda()
        Try
            If Not IsNumeric(txt_Moeda.Text) Then Exit Sub
            If Not IsDate(txt_DtEmissao.Text) Then Exit Sub

            ' Normalises the boxes before the lookup, so that the rate box holds a number even if
            ' the query fails.
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cotação da Moeda."
            Application.DoEvents()

            ' The count checks for any rate row for the currency on any date. The value itself is
            ' then read for the issue date only, compared as yyyy-MM-dd text (SQL Server style
            ' 23).
            If Busca_Count("TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & txt_Moeda.Text & " ") > 0 Then
                txt_VlCotacao.Text = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "VL_COTACAO", "TBL_FINANCEIRO_MOEDAS_COTACAO", "CD_MOEDA = " & txt_Moeda.Text & " AND CONVERT(VARCHAR, DT_COTACAO, 23) = CONVERT(VARCHAR, '" & Format(CDate(txt_DtEmissao.Text), "yyyy-MM-dd") & "', 102)", "", "", False)
            Else
                ' A currency with no rate rows at all is treated as 1:1.
                txt_VlCotacao.Text = 1
            End If

            ' Reformats the rate to four decimals. If the lookup returned non-numeric text, this
            ' call also resets the rate to 1.
            Call Formata_Campos()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the products total is zero or negative. The VB comparison converts the
    ''' text to a number. If an exception occurs, the function returns the Boolean default, False.
    ''' </summary>
    Private Function Verifica_Itens() As Boolean
        Try

            If ed_VlProdutos.Text <= 0 Then
                Verifica_Itens = True
            Else
                Verifica_Itens = False
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Rates are resolved in two steps. TBL_CME flags decide whether INSS, IRRF and CSLL apply to
    ''' the operation; the company's TBL_IMPOSTOS row supplies the default percentages. For INSS and
    ''' IRRF, a positive per-service percentage from Get_Configuracoes_Materiais_Servicos replaces
    ''' the company value. For example, with X_INSS set, a company rate of 11 and a service PR_INSS
    ''' of 3.5, the result is 3.5; with a service PR_INSS of 0, it is 11.
    ''' </summary>
    Private Sub Get_Aliquota_Impostos(ByVal Cd_CME As String, ByVal Cd_Servico As String)
        Try

            Dim x_INSS As Boolean = False
            Dim x_IRRF As Boolean = False
            Dim x_CSLL As Boolean = False

            ' INSS and IRRF are cleared up front, so an exception in a later query leaves them at
            ' 0.
            Aliquota_INSS = 0
            Aliquota_IRRF = 0

            Dim TbOperacao_Nota As New Recordset

            With TbOperacao_Nota
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Dim SQL As String = "SELECT X_CSLL, X_INSS, X_IRRF FROM DBO.TBL_CME WHERE CD_CME = " & Cd_CME
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbOperacao_Nota, SQL)
                SQL = String.Empty

                ' An operation code with no TBL_CME row applies none of the three taxes.
                If .RecordCount > 0 Then
                    x_INSS = .Fields("X_INSS").Value
                    x_CSLL = .Fields("X_CSLL").Value
                    x_IRRF = .Fields("X_IRRF").Value
                Else
                    x_INSS = False
                    x_IRRF = False
                    x_CSLL = False
                End If

                .Close()
            End With

            TbOperacao_Nota = Nothing

            Dim TbConfiguracoes_Impostos As New Recordset

            With TbConfiguracoes_Impostos
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Dim SQL As String = "SELECT PR_INSS_SERVICO, PR_IRRF_SERVICO, PR_CSSL_SERVICO FROM DBO.TBL_IMPOSTOS WHERE CD_EMPRESA = " & Codigo_Empresa
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, TbConfiguracoes_Impostos, SQL)
                SQL = String.Empty

                ' Without a tax configuration row for the company, all three rates are 0 whatever
                ' the flags say.
                If .RecordCount > 0 Then

                    Dim Dt_Configuracoes_Materiais = New DataSet
                    Dt_Configuracoes_Materiais = Funcoes.Get_Configuracoes_Materiais_Servicos(Cd_Servico)

                    If x_INSS = False Then
                        Aliquota_INSS = 0
                    Else
                        Aliquota_INSS = .Fields("PR_INSS_SERVICO").Value
                        ' The service override applies only when a table with at least one row
                        ' came back and its first row's percentage is above zero.
                        If Dt_Configuracoes_Materiais.Tables.Count > 0 AndAlso Dt_Configuracoes_Materiais.Tables(0).Rows.Count > 0 AndAlso CDbl(Dt_Configuracoes_Materiais.Tables(0).Rows(0).Item("PR_INSS").ToString) > 0 Then
                            Aliquota_INSS = Dt_Configuracoes_Materiais.Tables(0).Rows(0).Item("PR_INSS").ToString
                        End If
                    End If
                    If x_IRRF = False Then
                        Aliquota_IRRF = 0
                    Else
                        Aliquota_IRRF = .Fields("PR_IRRF_SERVICO").Value
                        If Dt_Configuracoes_Materiais.Tables.Count > 0 AndAlso Dt_Configuracoes_Materiais.Tables(0).Rows.Count > 0 AndAlso CDbl(Dt_Configuracoes_Materiais.Tables(0).Rows(0).Item("PR_IRRF").ToString) > 0 Then
                            Aliquota_IRRF = Dt_Configuracoes_Materiais.Tables(0).Rows(0).Item("PR_IRRF").ToString
                        End If
                    End If
                    If x_CSLL = False Then
                        Aliquota_CSLL = 0
                    Else
                        ' CSLL has no per-service override and always comes from the company
                        ' setting.
                        Aliquota_CSLL = .Fields("PR_CSSL_SERVICO").Value
                    End If
                Else
                    Aliquota_CSLL = 0
                    Aliquota_INSS = 0
                    Aliquota_IRRF = 0
                End If


                .Close()
            End With

            TbConfiguracoes_Impostos = Nothing

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the product's NR_PERCENTUAL_RED_ICMS, or the Pr_Reducao_ICMS passed in when no
    ''' active, non-service material matches. The product is looked up by material code, barcode or
    ''' identification code.
    ''' </summary>
    Private Function Validar_Reducao(Cod_Produto As String, Pr_Reducao_ICMS As String) As String

        Try

            Dim Rst As New Recordset
            With Rst

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The branch filter accepts materials with no branch, an exact match, or the
                ' branch inside a semicolon list at its start, middle or end. For example, branch
                ' 2 matches "2", "2;5", "1;2;3" and "1;2", but not "12".
                Dim SQL As String = "SELECT NR_PERCENTUAL_RED_ICMS " &
                                    "FROM DBO.SEL_MATERIAIS " &
                                    "WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & Sql_Numero(Cod_Produto) & " OR CD_CODBARRA = " & Sql_Texto(Cod_Produto) & " OR CD_IDENTIFICACAO = " & Sql_Texto(Cod_Produto) & ") " &
                                    "AND (X_ATIVO = 1) " &
                                    "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, SQL)
                SQL = String.Empty

                ' When the linked identification search is enabled and nothing matched, the query
                ' is repeated with extra conditions from Get_Materiais_Codigo_Identificacao
                ' appended inside the OR group.
                If X_Pesquisa_Cod_Identificacao_Vinculado = True AndAlso .RecordCount = 0 Then
                    ' The recordset is closed before it is reopened with the second query.
                    If .State = 1 Then .Close()
                    SQL = "SELECT NR_PERCENTUAL_RED_ICMS " &
                          "FROM DBO.SEL_MATERIAIS " &
                          "WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & Sql_Numero(Cod_Produto) & " OR CD_CODBARRA = " & Sql_Texto(Cod_Produto) & " OR CD_IDENTIFICACAO = " & Sql_Texto(Cod_Produto) & Funcoes.Get_Materiais_Codigo_Identificacao(Cod_Produto, False, "") & ") " &
                          "AND (X_ATIVO = 1) " &
                          "AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, SQL)
                    SQL = String.Empty
                End If

                If .RecordCount > 0 Then
                    Pr_Reducao_ICMS = .Fields("NR_PERCENTUAL_RED_ICMS").Value
                End If

                .Close()

            End With

            Rst = Nothing

            ' The parameter is ByVal, so the caller's variable is unchanged and the result comes
            ' only through the return value.
            Validar_Reducao = Pr_Reducao_ICMS

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Validar_Reducao = Pr_Reducao_ICMS
        End Try

    End Function

    ''' <summary>
    ''' The material's in-state rate AL_ICMS_DENTRO_UF is used when Verifica_UF_Filial_Entidade
    ''' returns True. A passed-in positive rate is kept when it returns False. Any non-positive
    ''' result falls back to the order views, and non-numeric results become 0.
    ''' </summary>
    Private Function Get_Aliquota_ICMS(Cod_Produto As String, Aliquota_ICMS As String) As String
        Try

            Dim Isento As Long = 0

            Call Application.DoEvents()

            ' Isento is 0 when the customer's NR_IE is exactly "ISENTO" and 1 for any other value.
            ' It decides between the views' out-of-state (AL_ICMS_FORA) and in-state
            ' (AL_ICMS_DENTRO) columns.
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Sql_Numero(txt_Cliente.Text), "", "", False) = "ISENTO" Then
                Isento = 0
            Else
                Isento = 1
            End If

            If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Cliente.Text) = True Then

                Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO_UF", "TBL_MATERIAIS", "CD_MATERIAL = " & Sql_Numero(Cod_Produto), "", "", False)

                ' Compares the lookup text with 0 through VB's late conversion. A zero or negative
                ' material rate falls through to the order-level rates keyed by lbl_Cod.
                If Aliquota_ICMS <= 0 Then

                    If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Cliente.Text) = True Then

                        Call Application.DoEvents()

                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)

                    ElseIf Isento = 1 Then

                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)

                    Else

                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)

                    End If

                End If

            Else

                If Aliquota_ICMS <= 0 Then
                    If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Cliente.Text) = True Then
                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)
                    ElseIf Isento = 1 Then
                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)
                    Else
                        Aliquota_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False)
                    End If
                End If

            End If

            ' Guarantees a numeric string for callers even when every lookup returned empty or
            ' non-numeric text.
            If Not IsNumeric(Aliquota_ICMS) Then Aliquota_ICMS = 0

            Get_Aliquota_ICMS = Aliquota_ICMS

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            ' On error, the value received or already read is returned instead of raising.
            Get_Aliquota_ICMS = Aliquota_ICMS
        End Try
    End Function

    ''' <summary>
    ''' Wraps text in single quotes and doubles any embedded quote, e.g. D'AGUA becomes 'D''AGUA',
    ''' so the value stays one SQL string literal.
    ''' </summary>
    Private Function Sql_Texto(ByVal Valor As String) As String
        Return "'" & Replace(Valor, "'", "''") & "'"
    End Function

    Private Function Sql_Numero(ByVal Valor As String) As String
        ' Passes only strings of ASCII digits, at least one. Anything else, including empty,
        ' Nothing or "789A", becomes NULL; under SQL Server's default ANSI_NULLS, an "= NULL"
        ' comparison matches no row, so only the text comparisons can match.
        If Valor IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(Valor, "\A[0-9]+\z") Then Return Valor
        Return "NULL"
    End Function

#End Region

End Class
