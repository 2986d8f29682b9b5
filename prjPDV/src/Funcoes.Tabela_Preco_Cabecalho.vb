' Looks up a product's unit price in a price table, falling back step by step from the most
' specific row to the product's register price, and converts a found price by a currency quote. It
' also loads NF-e settings into a DataSet and holds small text and code helpers.
' Get_Tabela_Preco_Cabecalho_Lcto builds its queries with Codigo_Sql for the code literals. It
' then passes a found price by reference to Get_Cotacao_Moeda_Tabela_Preco, which multiplies it in
' place. The price and configuration queries run on the shared ConexaoBd.CnBanco connection, are
' limited by the global Codigo_Empresa and Codigo_Filial, and report progress on
' frm_Principal.st_Status. The database helpers catch errors, send them to Trata_Erros, and return
' or keep a fallback value.
Imports Pririro
Imports System.Text
Imports System.Reflection
Imports Mivorio.Empresarial
Imports System.Threading.Thread
Imports Mivorio.Empresarial.BD.Entities
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Utilitarios.Constantes
Imports System.ComponentModel.DataAnnotations
Imports Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial
Imports System.Data.OleDb
Imports Mivorio.Empresarial.DBO
Partial Module Funcoes

    ''' <summary>
    ''' Turns a code into a SQL integer literal by parsing the trimmed text as a Long and writing it
    ''' back, so " 42 " gives "42". Empty text, decimal text such as "4.5", a value beyond the Long
    ''' range, or non-numeric text gives the literal NULL.
    ''' </summary>
    Private Function Codigo_Sql(ByVal valor As String) As String
        Dim numero As Long
        If Long.TryParse(Trim(valor), numero) Then
            Return CStr(numero)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Keeps only ASCII letters, spaces and hyphens by testing each character on its own against
    ''' the pattern, so "São-Paulo 1" becomes "So-Paulo ", with the accented letter and the digit
    ''' dropped. The argument must not be Nothing, as ToCharArray is called on it directly.
    ''' </summary>
    Public Function Remove_Caracteres_Especiais(ByVal valor As String) As String
        Dim sb As New StringBuilder

        For Each c In valor.ToCharArray()
            If Text.RegularExpressions.Regex.IsMatch(c.ToString, "^[a-zA-Z -]+$?") Then
                sb.Append(c)
            End If
        Next

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Returns the product's unit price as text. The price is Vl_Unitario_Cadastro unless a table
    ''' row with a positive VL_UNITARIO is found. Cod_Tabela is ByRef, so the branches without a
    ''' numeric currency write the found row's table code back to the caller. A non-numeric material
    ''' or register price returns "0,00" at once.
    ''' </summary>
    Public Function Get_Tabela_Preco_Cabecalho_Lcto(ByVal Cd_Material As String,
                                                    ByVal Vl_Unitario_Cadastro As String,
                                                    ByRef Cod_Tabela As String,
                                                    ByVal Cod_Forma_Pagamento As String,
                                                    ByVal Dt_Emissao As String,
                                                    Optional ByVal Cd_Moeda As String = "",
                                                    Optional ByVal Cd_Carteira As String = "",
                                                    Optional ByVal Cd_cliente As String = "") As String
        Try

            If Not IsNumeric(Cd_Material) Then
                Return "0,00"
            End If

            If Not IsNumeric(Vl_Unitario_Cadastro) Then
                Return "0,00"
            End If

            Dim Rst6 As New ADODB.Recordset
            Dim Sql As String = ""
            ' Vl_Produto starts as the register price. So any path that finds no usable row
            ' returns it unchanged, including one where the found row's price is zero or less.
            Dim Vl_Produto As String = Vl_Unitario_Cadastro

            Dim Cd_Tabela_Preco_Pdf As String = String.Empty

            ' Only when both a wallet and a customer are given does the customer's own CD_MOEDA
            ' replace the Cd_Moeda argument, and a DBNull CD_MOEDA keeps the argument. Whether the
            ' resulting currency is numeric decides which of the two query cascades below runs.
            If Trim(Cd_Carteira) <> "" AndAlso Trim(Cd_cliente) <> "" Then

                Dim RsFinanceiro As New ADODB.Recordset

                With RsFinanceiro
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                Sql = "SELECT CD_MOEDA FROM dbo.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Codigo_Sql(Cd_cliente)

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", RsFinanceiro, Sql)

                Sql = String.Empty

                If RsFinanceiro.RecordCount > 0 Then

                    If Not IsDBNull(RsFinanceiro("CD_MOEDA").Value) Then
                        Cd_Moeda = RsFinanceiro("CD_MOEDA").Value
                    End If

                End If

            End If 'cd carteira

            With Rst6
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' VERIFICA SE AS MOEDAS NAO FORAM LIBERADAS

            If Not IsNumeric(Cd_Moeda) Then

                ' Without a numeric currency, a numeric payment method starts a four-step cascade,
                ' and the first query that returns any row ends the search. The steps are payment
                ' method with wallet, payment method with no wallet, a third query chosen by
                ' caller, and finally the row with neither. A positive row price replaces both the
                ' price and Cod_Tabela, and is converted by the row's own CD_MOEDA when that is
                ' numeric.
                If IsNumeric(Cod_Forma_Pagamento) Then

                    If Rst6.State = 1 Then Rst6.Close()
                    ' When frm_Chamou is "frm_Pre_Venda_Itens", this first step matches the
                    ' payment method alone. Other callers also require CD_CARTEIRA to equal the
                    ' wallet code.
                    If frm_Chamou = "frm_Pre_Venda_Itens" Then
                        Sql = "SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ")"  'bNotas
                    Else
                        Sql = "SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ") AND (CD_CARTEIRA  = " & Codigo_Sql(Cd_Carteira) & ")"  ' Controle
                    End If

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                    Sql = String.Empty

                    ' With several matching rows and no ORDER BY, the first row returned is used.
                    ' A matching row whose price is zero or less still ends the cascade, and the
                    ' register price is kept.
                    If Rst6.RecordCount > 0 Then

                        If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                            Vl_Produto = Rst6("VL_UNITARIO").Value
                            Cod_Tabela = Rst6("CD_TABELA_PRECO").Value
                            If IsNumeric(Rst6("CD_MOEDA").Value) Then
                                Call Get_Cotacao_Moeda_Tabela_Preco(Rst6("CD_MOEDA").Value, Dt_Emissao, Vl_Produto)
                            End If
                        End If

                    Else 'Não Encontrou Produtos com a Carteira e Forma de Pagamento

                        If Rst6.State = 1 Then Rst6.Close()
                        Sql = "SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ")  AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ") AND (CD_CARTEIRA IS NULL) "

                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                        Sql = String.Empty

                        If Rst6.RecordCount > 0 Then

                            If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                                Vl_Produto = Rst6("VL_UNITARIO").Value
                                Cod_Tabela = Rst6("CD_TABELA_PRECO").Value
                                If IsNumeric(Rst6("CD_MOEDA").Value) Then
                                    Call Get_Cotacao_Moeda_Tabela_Preco(Rst6("CD_MOEDA").Value, Dt_Emissao, Vl_Produto)
                                End If
                            End If

                        Else ' não Encontrou produto com a Forma de Pagamento

                            If Rst6.State = 1 Then Rst6.Close()
                            ' This third step tests frm_Nome rather than frm_Chamou.
                            ' "frm_Pre_Venda_Itens" takes any row of the table for the product,
                            ' whatever its payment method or wallet. Other callers take a row with
                            ' no payment method for the given wallet.
                            If frm_Nome = "frm_Pre_Venda_Itens" Then
                                Sql = "SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ")  AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ")"
                            Else
                                Sql = "SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ")  AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_FORMA_PAGAMENTO IS NULL ) AND (CD_CARTEIRA = " & Codigo_Sql(Cd_Carteira) & ") "  'bNotas  ' Controle

                            End If

                            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                            Sql = String.Empty

                            If Rst6.RecordCount > 0 Then

                                If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                                    Vl_Produto = Rst6("VL_UNITARIO").Value
                                    Cod_Tabela = Rst6("CD_TABELA_PRECO").Value
                                    If IsNumeric(Rst6("CD_MOEDA").Value) Then
                                        Call Get_Cotacao_Moeda_Tabela_Preco(Rst6("CD_MOEDA").Value, Dt_Emissao, Vl_Produto)
                                    End If
                                End If

                            Else

                                If Rst6.State = 1 Then Rst6.Close()
                                Sql = "SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ")  AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ")  AND (CD_CARTEIRA IS NULL) AND (CD_FORMA_PAGAMENTO IS NULL)" 'BNotas

                                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                                Sql = String.Empty

                                If Rst6.RecordCount > 0 Then

                                    If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                                        Vl_Produto = Rst6("VL_UNITARIO").Value
                                        Cod_Tabela = Rst6("CD_TABELA_PRECO").Value
                                        If IsNumeric(Rst6("CD_MOEDA").Value) Then
                                            Call Get_Cotacao_Moeda_Tabela_Preco(Rst6("CD_MOEDA").Value, Dt_Emissao, Vl_Produto)
                                        End If
                                    End If

                                Else

                                    Vl_Produto = Vl_Unitario_Cadastro

                                End If

                            End If

                        End If

                    End If

                Else

                    ' With no numeric payment method, any row of the table for the product is
                    ' taken. This branch applies no currency conversion, because CD_MOEDA is not
                    ' even selected.
                    If Rst6.State = 1 Then Rst6.Close()
                    Sql = "SELECT CD_TABELA_PRECO, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ") AND (CD_MATERIAL = " & Cd_Material & ")"

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                    Sql = String.Empty

                    If Rst6.RecordCount > 0 Then

                        If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                            Vl_Produto = Rst6("VL_UNITARIO").Value
                            Cod_Tabela = Rst6("CD_TABELA_PRECO").Value
                        End If

                    Else

                        Vl_Produto = Vl_Unitario_Cadastro

                    End If

                End If

            Else

                ' With a numeric currency, the cascade is payment method with wallet, payment
                ' method with no wallet, no payment method, then neither. Callers other than
                ' "frm_Pre_Venda_Itens" also filter on CD_MOEDA and on the wallet code, while the
                ' pre-sale caller filters on neither. These queries do not select CD_TABELA_PRECO,
                ' so Cod_Tabela is left as it was passed in.
                If Rst6.State = 1 Then Rst6.Close()
                If frm_Chamou = "frm_Pre_Venda_Itens" Then
                    Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ")  AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ")"
                Else
                    Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_MOEDA = " & Codigo_Sql(Cd_Moeda) & ")  AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ") AND (CD_CARTEIRA = " & Codigo_Sql(Cd_Carteira) & ")" ' Controle
                End If

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                Sql = String.Empty


                If Rst6.RecordCount > 0 Then

                    If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                        Vl_Produto = Rst6("VL_UNITARIO").Value
                        ' The price is converted by the Cd_Moeda in hand, not by a currency read
                        ' from the row. For example, a row price of 10 with a latest quote of 5.2
                        ' returns 52.
                        Get_Cotacao_Moeda_Tabela_Preco(Cd_Moeda, Dt_Emissao, Vl_Produto)
                    End If

                Else

                    If Rst6.State = 1 Then Rst6.Close()
                    If frm_Chamou = "frm_Pre_Venda_Itens" Then
                        Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ")  AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ") AND (CD_CARTEIRA IS NULL)"
                    Else
                        Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_MOEDA = " & Codigo_Sql(Cd_Moeda) & ")  AND (CD_FORMA_PAGAMENTO = " & Codigo_Sql(Cod_Forma_Pagamento) & ") AND (CD_CARTEIRA IS NULL)" ' Controle
                    End If

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                    Sql = String.Empty

                    If Rst6.RecordCount > 0 Then

                        If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                            Vl_Produto = Rst6("VL_UNITARIO").Value
                            Get_Cotacao_Moeda_Tabela_Preco(Cd_Moeda, Dt_Emissao, Vl_Produto)
                        End If

                    Else

                        If Rst6.State = 1 Then Rst6.Close()
                        If frm_Chamou = "frm_Pre_Venda_Itens" Then
                            Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ")  AND (CD_FORMA_PAGAMENTO IS NULL)"
                        Else
                            Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_MOEDA = " & Codigo_Sql(Cd_Moeda) & ")  AND (CD_CARTEIRA = " & Codigo_Sql(Cd_Carteira) & ") AND (CD_FORMA_PAGAMENTO IS NULL)" ' Controle
                        End If

                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                        Sql = String.Empty

                        If Rst6.RecordCount > 0 Then

                            If CDbl(Rst6("VL_UNITARIO").Value) > 0 Then
                                Vl_Produto = Rst6("VL_UNITARIO").Value
                                Get_Cotacao_Moeda_Tabela_Preco(Cd_Moeda, Dt_Emissao, Vl_Produto)
                            End If

                        Else

                            If Rst6.State = 1 Then Rst6.Close()
                            If frm_Chamou = "frm_Pre_Venda_Itens" Then
                                Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_CARTEIRA IS NULL) AND (CD_FORMA_PAGAMENTO IS NULL)"
                            Else
                                Sql = "SELECT CD_FORMA_PAGAMENTO, CD_CARTEIRA, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_FILIAL = " & CStr(Codigo_Filial) & ") AND (CD_EMPRESA = " & CStr(Codigo_Empresa) & ")  AND (CD_TABELA_PRECO = " & Codigo_Sql(Cod_Tabela) & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (CD_MOEDA = " & Codigo_Sql(Cd_Moeda) & ") AND (CD_CARTEIRA IS NULL) AND (CD_FORMA_PAGAMENTO IS NULL)" ' Controle
                            End If

                            Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Rst6, Sql)

                            Sql = String.Empty

                            If (Rst6.RecordCount > 0) Then
                                If (CDbl(Rst6("VL_UNITARIO").Value) > 0) Then
                                    Vl_Produto = Rst6("VL_UNITARIO").Value
                                    Get_Cotacao_Moeda_Tabela_Preco(Cd_Moeda, Dt_Emissao, Vl_Produto)
                                End If
                            End If
                        End If
                    End If
                End If

            End If

            Rst6.Close()

            Rst6 = Nothing

            Return Vl_Produto

        Catch Ex As Exception

            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

            ' On any error the register price is returned and any price found so far is dropped.
            ' Cod_Tabela keeps whatever value was already written back.
            Return Vl_Unitario_Cadastro

        End Try


    End Function

    ''' <summary>
    ''' Multiplies Vl_Unitario in place by the currency's positive quote with the latest DT_COTACAO.
    ''' Dt_Emissao only has to be a valid date and does not filter the query, so the latest quote is
    ''' used whatever the issue date. A non-numeric currency, an invalid date, a lookup that returns
    ''' Nothing, or an error all leave the value as it was.
    ''' </summary>
    Public Sub Get_Cotacao_Moeda_Tabela_Preco(ByVal Cod_Moeda As String,
                                              ByVal Dt_Emissao As String,
                                              ByRef Vl_Unitario As String)
        Try

            ' busca ultima  cotaçao da moeda 

            If Not IsNumeric(Cod_Moeda) Then

                Exit Sub

            End If

            If Not IsDate(Dt_Emissao) Then

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cotação da Moeda."

            Dim cotacao As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT TOP 1 VL_COTACAO FROM DBO.TBL_FINANCEIRO_MOEDAS_COTACAO WHERE VL_COTACAO > 0 AND CD_MOEDA = " + Cod_Moeda + " ORDER BY DT_COTACAO DESC")

            If IsNothing(cotacao) = False Then

                ' VL_COTACAO is read late-bound from the returned object. The product goes back
                ' into the String by implicit conversion, so it uses the current culture's decimal
                ' separator, and 52.5 becomes "52,5" under a comma culture.
                Vl_Unitario = CDbl(Vl_Unitario) * cotacao.VL_COTACAO

            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch Ex As Exception

            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Loads the NF-e event-reception flag for the current company and branch into a DataSet table
    ''' named "TBL_NFE_CONFIGURACOES". It opens an ADO Recordset and copies it with
    ''' OleDbDataAdapter.Fill. On error the DataSet is returned as it stands, possibly with no
    ''' table.
    ''' </summary>
    Public Function Get_Configuracoes_NFE() As DataSet

        Dim Ds_Cf As New DataSet

        Dim Rst13 As New ADODB.Recordset

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações NFE."

            Dim Sql As String = ""

            Sql = "SELECT X_RECEPCAO_NFE_EVENTOS FROM DBO.TBL_NFE_CONFIGURACOES WHERE CD_EMPRESA = " & CStr(Codigo_Empresa) & " AND CD_FILIAL = " & CStr(Codigo_Filial)

            With Rst13

                .ActiveConnection = ConexaoBd.CnBanco

                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The open is retried as long as Get_DeadLock returns True for the error. A False
                ' result ends the loop without retrying.
                Do While True

                    Try

                        ' 2 and 1 are the ADO values for a dynamic cursor and a read-only lock.
                        .Open(Sql, , 2, 1)

                        Exit Do

                    Catch Ex As Exception

                        If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Ex.Message & vbNewLine & "Comando: " & Sql) Then

                            Exit Do

                        End If

                    End Try

                Loop

            End With

            Sql = String.Empty

            Dim da13 As New OleDb.OleDbDataAdapter

            ' This OleDbDataAdapter.Fill overload takes an ADO Recordset and copies its rows into
            ' the named DataSet table.
            da13.Fill(Ds_Cf, Rst13, "TBL_NFE_CONFIGURACOES")

            If Rst13.State = 1 Then Rst13.Close()

            Rst13 = Nothing

            Sql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return Ds_Cf

        Catch Ex As Exception

            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

            Return Ds_Cf

        End Try

    End Function

    ''' <summary>
    ''' Maps the value to a collection index. "9", after trimming, gives 5, and any other value goes
    ''' through CInt, so 1 gives 1. Non-numeric text makes CInt throw, and nothing here catches it.
    ''' </summary>
    Public Function Get_Index_Colecao_Nr_Ind_Pres(ByVal Nr_Ind_Pres) As Integer

        If Trim(CStr(Nr_Ind_Pres)) = "9" Then

            Return 5

        Else

            Return CInt(Nr_Ind_Pres)

        End If

    End Function

End Module
