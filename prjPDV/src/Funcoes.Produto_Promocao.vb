' Looks up the promotional unit price of a product for a given date and payment method, and
' gathers the figures behind a customer's credit balance. Get_Produto_Promocao searches the
' SEL_MATERIAIS_PROMOCAO view first by the product's subgroup and, only when that finds nothing,
' by the product code. Recordset filters then pick a row for the payment method, falling back to a
' row with no payment method. The chosen price goes into the caller's text control and ByRef
' outputs, with an optional prompt before it is accepted. Get_Saldo_Limite_Credito fills one
' DataSet with three result tables. Both functions update the main form's status bar and pass
' exceptions to Trata_Erros instead of rethrowing.
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports ADODB
Imports Pririro
Imports BemaFiscal
Imports NFe.Classes
Imports nMivorio.Configuracoes
Imports nMivorio.Configuracoes.PDV
Imports Mivorio.Empresarial.BD.BD
Imports Mivorio.Empresarial.Entities
Imports Mivorio.SuporteOnline
Imports Mivorio.TEF
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.ContextoSQL
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities.Conexoes
Imports Mivorio.Empresarial.Bibliotecas.Mensagens
Imports Mivorio.Empresarial.Design.ViewModels
Imports System.Linq
Imports Mivorio.Empresarial.Design
Imports Mivorio.ViaCep
Imports Mivorio.Empresarial.DBO

Partial Module Funcoes
    ''' <summary>
    ''' Returns the unit price text held by txt_Unitario after the lookup: the promotional value
    ''' when one applies and is accepted, otherwise the original text. X_Mostrar_Mensagem decides
    ''' whether the price is written and a message box shown. X_Campo_Adicional forces the price
    ''' into the control and sends the promotion end date back through Ds_Mensagem. The ByRef
    ''' outputs report whether a promotion applied and its maximum discount.
    ''' </summary>
    Public Function Get_Produto_Promocao(Formulario As Form, X_Campo_Adicional As Boolean, Cod_Produto As String, Cod_FrPagamento As String, Dt_Promocao As String, txt_Unitario As Control, ByRef X_Produto_Promocao As Boolean, ByRef Ds_Mensagem As String, ByRef Pr_Desconto_Maximo As String, X_Mostrar_Mensagem As Boolean, Optional ByRef Promocao As Promocao = Nothing) As String

        Dim Rst_Promocao As Recordset = Nothing

        Try

            ' Cleared first so the caller receives a Promocao object only when the end of the
            ' method still has X_Produto_Promocao set to True.
            Promocao = Nothing

            Dim x_Codigo_Promocao As String = ""
            Dim x_Data_Fim As String = ""
            Dim x_Data_Inicio As String = ""
            Dim x_Percentual_Maximo As Decimal = 0

            ' With the NFC-e printer model, only promotions with no minimum quantity (NULL or 0)
            ' are considered. For other models the extra condition is empty.
            Dim x_Filtro As String = If(Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Nfce, "AND (NR_QUANTIDADE_MINIMA IS NULL OR NR_QUANTIDADE_MINIMA = 0)", "")

            ' Defaults returned by the early exits below: no promotion, discount "0" and an empty
            ' message.
            X_Produto_Promocao = False
            Pr_Desconto_Maximo = "0"

            Ds_Mensagem = ""

            ' A non-numeric price is replaced with 0 before anything else. The early returns below
            ' can therefore hand back "0" instead of the caller's text.
            If IsNumeric(txt_Unitario.Text) = False Then
                txt_Unitario.Text = 0
            End If

            If Not IsDate(Dt_Promocao) Then
                Return txt_Unitario.Text
            End If

            If Not IsNumeric(Cod_Produto) Then
                Return txt_Unitario.Text
            End If

            If Not IsNumeric(Cod_FrPagamento) Then
                Return txt_Unitario.Text
            End If

            ' Original price kept so it can be put back if the user declines the promotional value
            ' in the prompt near the end.
            Dim Str_Unitario = txt_Unitario.Text

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando SubGrupo do Produto."

            ' The subgroup code returned here is concatenated straight into the first promotion
            ' query's WHERE clause.
            Dim c_Produto_Subgrupo = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT CD_SUBGRUPO FROM TBL_MATERIAIS WHERE CD_MATERIAL ={Cod_Produto}")

            Dim X_DtPromocao = CDate(Dt_Promocao)

            Dim X_DtMes As Date = Convert.ToDateTime("01/" & X_DtPromocao.ToString("MM/yyyy"))

            Dim X_DtMesAnterior As Date = X_DtMes.AddMonths(1)

            Dim X_DtFinal As Date = X_DtMesAnterior.AddDays(-1)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto Promoção."

            Dim Dt_Pesquisa As String = ""

            Dim X_Dia As String

            X_Dia = Format(X_DtMes, "dd/MM/yyyy")
            X_Dia = Format(DatePart(DateInterval.Day, X_DtFinal), "00") & "/" & X_DtPromocao.ToString("MM/yyyy")

            Rst_Promocao = New Recordset
            Dim Ds_Comando As String = ""

            With Rst_Promocao
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Subgroup-level search. The promotion date is formatted as yyMMdd and compared
                ' with DT_INICIO and DT_FIM, so a row matches when start <= date <= end, both ends
                ' inclusive. A NULL company or branch makes the row apply to every company or
                ' branch.
                Ds_Comando = "SELECT CD_NOME_PROMOCAO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_SUBGRUPO, DS_SUBGRUPO, DT_INICIO, DT_FIM, PR_MAXIMO_DESCONTO, VL_PROMOCIONAL FROM DBO.SEL_MATERIAIS_PROMOCAO WHERE " & _
                             "(CD_SUBGRUPO = " & c_Produto_Subgrupo & ") AND (DT_INICIO <= '" & Format(CDate(Dt_Promocao), "yyMMdd") & "' AND DT_FIM >= '" & Format(CDate(Dt_Promocao), "yyMMdd") & "')" & _
                             String.Format("AND (CD_EMPRESA IS NULL OR CD_EMPRESA = {0}) AND (CD_FILIAL IS NULL OR CD_FILIAL = {1}) {2}", Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, x_Filtro)


' Retry point: the Open is repeated for as long as Get_DeadLock returns True for the failure. When
' it returns False, the inner Try is left without the recordset being opened.
Try_Produto_Promocao_Novamente4:
                Try
                    .Open(Ds_Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Catch ex As Exception
                    If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, txt_Unitario.FindForm.Name, ex.Message & vbNewLine & "Comando: " & Ds_Comando) Then
                        GoTo Try_Produto_Promocao_Novamente4
                    Else
                        Exit Try
                    End If
                End Try
                Ds_Comando = String.Empty

                ' Any subgroup match settles the lookup. The product-level query in the Else
                ' branch runs only when the subgroup query returns no rows.
                If .RecordCount > 0 Then

                    ' A row for the exact payment method is preferred. After filtering, the
                    ' current record is the first match, and its values are used.
                    .Filter = "CD_FORMA_PAGAMENTO = " & Cod_FrPagamento
                    If .RecordCount > 0 Then

                        ' Only a positive promotional price is applied. A matching row with a zero
                        ' price leaves every output at its default and does not fall back to the
                        ' payment-independent row.
                        If CDbl(.Fields("VL_PROMOCIONAL").Value) > 0 Then

                            If X_Mostrar_Mensagem Then
                                ' The price is written immediately. If the user later answers No
                                ' to the prompt, it is restored from Str_Unitario.
                                txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                            End If
                            ' DBNull becomes "0" so the string output always holds a value.
                            Pr_Desconto_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, "0")

                            X_Produto_Promocao = True

                            ' Besides being shown to the user, a non-empty Ds_Mensagem is what
                            ' later triggers the message box.
                            Ds_Mensagem = "PRODUTO EM PROMOÇÃO PARA A FORMA DE PAGAMENTO" & vbNewLine & vbNewLine & "Período da Promoção:" & vbNewLine & "Início: " & Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy") & "   " & "Fim: " & Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy") & vbNewLine & vbNewLine & "Forma de Pagamento:" & vbNewLine & .Fields("CD_FORMA_PAGAMENTO").Value & " - " & .Fields("DS_FORMA_PAGAMENTO").Value
                            x_Data_Fim = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                            x_Data_Inicio = Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy")
                            ' The promotion code is copied only when numeric. Otherwise the
                            ' Promocao object gets an empty code.
                            If IsNumeric(.Fields("CD_NOME_PROMOCAO").Value) Then
                                x_Codigo_Promocao = .Fields("CD_NOME_PROMOCAO").Value
                            End If
                            x_Percentual_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, 0)

                            ' Additional-field mode writes the price whatever X_Mostrar_Mensagem
                            ' says, and keeps the end date to return through Ds_Mensagem.
                            If X_Campo_Adicional Then
                                Dt_Pesquisa = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                            End If
                        End If
                    Else

                        ' The filter is cleared and then set to rows whose CD_FORMA_PAGAMENTO is
                        ' NULL, meaning promotions valid for any payment method. The message for
                        ' this case omits the payment method.
                        .Filter = String.Empty
                        .Filter = "CD_FORMA_PAGAMENTO = NULL"
                        If .RecordCount > 0 Then
                            If CDbl(.Fields("VL_PROMOCIONAL").Value) > 0 Then
                                If X_Mostrar_Mensagem Then
                                    txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                                End If
                                Pr_Desconto_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, "0")

                                X_Produto_Promocao = True

                                Ds_Mensagem = "PRODUTO EM PROMOÇÃO" & vbNewLine & vbNewLine & "Período da Promoção:" & vbNewLine & "Início: " & Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy") & "   " & "Fim: " & Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                x_Data_Fim = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                x_Data_Inicio = Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy")
                                If IsNumeric(.Fields("CD_NOME_PROMOCAO").Value) Then
                                    x_Codigo_Promocao = .Fields("CD_NOME_PROMOCAO").Value
                                End If
                                x_Percentual_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, 0)

                                If X_Campo_Adicional Then
                                    Dt_Pesquisa = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                    txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                                End If

                            End If
                        End If
                    End If
                Else

                    ' State 1 is adStateOpen. The same Recordset object is closed before being
                    ' reused for the product-level query.
                    If .State = 1 Then .Close()

                    ' Product-level search with the same columns and the same date, company,
                    ' branch and NFC-e conditions, keyed by CD_MATERIAL instead of the subgroup.
                    Ds_Comando = "SELECT CD_NOME_PROMOCAO, CD_FORMA_PAGAMENTO, DS_FORMA_PAGAMENTO, CD_SUBGRUPO, DS_SUBGRUPO, DT_INICIO, DT_FIM, PR_MAXIMO_DESCONTO, VL_PROMOCIONAL FROM DBO.SEL_MATERIAIS_PROMOCAO WHERE " & _
                             "(CD_MATERIAL = " & Cod_Produto & ") AND (DT_INICIO <= '" & Format(CDate(Dt_Promocao), "yyMMdd") & "' AND DT_FIM >= '" & Format(CDate(Dt_Promocao), "yyMMdd") & "')" & _
                             String.Format("AND (CD_EMPRESA IS NULL OR CD_EMPRESA = {0}) AND (CD_FILIAL IS NULL OR CD_FILIAL = {1}) {2}", Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial, x_Filtro)

' Same retry rule as the first query, with its own label.
Try_Produto_Promocao_Novamente5:
                    Try
                        .Open(Ds_Comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod().Name, txt_Unitario.FindForm.Name, ex.Message & vbNewLine & "Comando: " & Ds_Comando) Then
                            GoTo Try_Produto_Promocao_Novamente5
                        Else
                            Exit Try
                        End If
                    End Try
                    Ds_Comando = String.Empty

                    If .RecordCount > 0 Then

                        .Filter = String.Empty
                        ' As at the subgroup level, a row for the exact payment method is tried
                        ' first.
                        .Filter = "CD_FORMA_PAGAMENTO = " & Cod_FrPagamento
                        If .RecordCount > 0 Then
                            If CDbl(.Fields("VL_PROMOCIONAL").Value) > 0 Then

                                If X_Mostrar_Mensagem Then
                                    txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                                End If
                                Pr_Desconto_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, "0")

                                X_Produto_Promocao = True

                                Ds_Mensagem = "PRODUTO EM PROMOÇÃO PARA A FORMA DE PAGAMENTO" & vbNewLine & vbNewLine & "Período da Promoção:" & vbNewLine & "Início: " & Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy") & "   " & "Fim: " & Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy") & vbNewLine & vbNewLine & "Forma de Pagamento:" & vbNewLine & .Fields("CD_FORMA_PAGAMENTO").Value & " - " & .Fields("DS_FORMA_PAGAMENTO").Value
                                x_Data_Fim = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                x_Data_Inicio = Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy")
                                If IsNumeric(.Fields("CD_NOME_PROMOCAO").Value) Then
                                    x_Codigo_Promocao = .Fields("CD_NOME_PROMOCAO").Value
                                End If
                                x_Percentual_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, 0)

                                If X_Campo_Adicional Then
                                    Dt_Pesquisa = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                    txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                                End If
                            End If
                        Else

                            .Filter = String.Empty
                            ' The fallback here also requires CD_SUBGRUPO to be NULL. Only product
                            ' rows not tied to a subgroup and not tied to a payment method
                            ' qualify.
                            .Filter = "CD_SUBGRUPO = NULL AND CD_FORMA_PAGAMENTO = NULL"
                            If .RecordCount > 0 Then
                                If CDbl(.Fields("VL_PROMOCIONAL").Value) > 0 Then

                                    If X_Mostrar_Mensagem Then
                                        txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                                    End If
                                    Pr_Desconto_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, "0")

                                    X_Produto_Promocao = True

                                    Ds_Mensagem = "PRODUTO EM PROMOÇÃO" & vbNewLine & vbNewLine & "Período da Promoção:" & vbNewLine & "Início: " & Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy") & "   " & "Fim: " & Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                    x_Data_Fim = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                    x_Data_Inicio = Format(CDate(.Fields("DT_INICIO").Value), "dd/MM/yyyy")
                                    If IsNumeric(.Fields("CD_NOME_PROMOCAO").Value) Then
                                        x_Codigo_Promocao = .Fields("CD_NOME_PROMOCAO").Value
                                    End If
                                    x_Percentual_Maximo = If(Not IsDBNull(.Fields("PR_MAXIMO_DESCONTO").Value), .Fields("PR_MAXIMO_DESCONTO").Value, 0)

                                    If X_Campo_Adicional Then
                                        Dt_Pesquisa = Format(CDate(.Fields("DT_FIM").Value), "dd/MM/yyyy")
                                        txt_Unitario.Text = .Fields("VL_PROMOCIONAL").Value
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Reached on every non-exception path, whichever level or filter matched.
                .Close()
            End With
            Rst_Promocao = Nothing

            frm_Principal.st_Status.Text = "Pronto."

            ' In silent mode Ds_Mensagem carries data, not a message. It holds the promotion end
            ' date as dd/MM/yyyy when additional-field mode found a promotion, and is empty
            ' otherwise.
            If X_Mostrar_Mensagem = False Then
                If IsDate(Dt_Pesquisa) And X_Campo_Adicional = True Then
                    Ds_Mensagem = Dt_Pesquisa
                Else
                    Ds_Mensagem = ""
                End If
            Else
                ' The message is non-empty only when a promotion was applied. Without
                ' X_Utilizar_Valor_Promocao the promotional price is kept and the user is only
                ' informed.
                If Trim(Ds_Mensagem) <> "" Then
                    If Variaveis.X_Utilizar_Valor_Promocao = False Then
                        MsgBox(Ds_Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                    Else
                        ' The Yes/No prompt defaults to No. Answering No restores the original
                        ' price, zeroes the discount (stored as "0") and clears the flag, so no
                        ' Promocao object is built.
                        If MsgBox(Ds_Mensagem & vbNewLine & vbNewLine & "Utilizar Valor em Promoção?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then
                            Pr_Desconto_Maximo = 0
                            txt_Unitario.Text = Str_Unitario
                            X_Produto_Promocao = False
                        End If
                    End If

                End If
            End If

            ' The object is built from the values captured from the chosen row. It exists only
            ' when the promotion survived the prompt.
            If X_Produto_Promocao Then
                Promocao = New Promocao
                Promocao.CodigoPromocao = x_Codigo_Promocao
                Promocao.DataFim = x_Data_Fim
                Promocao.DataInicio = x_Data_Inicio
                Promocao.PercentualMaximo = x_Percentual_Maximo
            End If

        Catch ex As Exception
            ' On any error the open recordset is closed and the promotion flag is cleared.
            ' Ds_Mensagem is cleared only in silent mode, and the control's current text is still
            ' returned below.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, txt_Unitario.FindForm.Name, Nothing)
            If Rst_Promocao IsNot Nothing AndAlso Rst_Promocao.State = 1 Then Rst_Promocao.Close()

            If X_Mostrar_Mensagem = False Then
                Ds_Mensagem = ""
            End If
            X_Produto_Promocao = False
        End Try

        Return txt_Unitario.Text
    End Function
    ''' <summary>
    ''' Returns a DataSet with up to three tables for the customer.
    ''' SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS holds the sum of open installment balances.
    ''' SEL_FINANCEIRO_CHEQUES_RECEBIDOS holds the sum of unsettled cheques. TBL_ANALISE_CREDITO
    ''' holds the credit limit. A non-numeric code returns an empty DataSet with no query run.
    ''' </summary>
    Public Function Get_Saldo_Limite_Credito(Cod_Entidade As String) As DataSet

        Dim ds As New DataSet

        Try

            If IsNumeric(Cod_Entidade) = False Then
                Return ds
            End If

            Dim Ds_Filtro As String = ""
            Dim Dt_Servidor As String
            Dim Ds_Comando As String

            frm_Principal.st_Status.Text = "Aguarde... Buscando Data Atual Servidor - Saldo Limite Crédito."
            ' The server's date, not the local clock, is used in both date conditions below.
            Dt_Servidor = Busca_DataHora_Servidor(1)

            frm_Principal.st_Status.Text = "Aguarde... Carregando Saldo Limite Crédito."

            Ds_Comando = ""

            ' Paired with Loading_Fim both on success and in the Catch block.
            Call Loading_Inicia()

            Ds_Filtro = "(CD_CLIENTE = " & Cod_Entidade & ") AND (X_BOLETO_AGRUPADO = 0)"
            ' The "<= date OR > date" condition accepts every non-NULL due date. In effect it
            ' drops only rows with a NULL DT_VENCIMENTO, so overdue and future installments with a
            ' positive balance are both summed. Grouped boletos are excluded.
            Ds_Filtro = Ds_Filtro & " AND (DT_VENCIMENTO <= CONVERT(DATETIME, '" & Format(CDate(Dt_Servidor), "yyyy-MM-dd") & "', 102) OR DT_VENCIMENTO > CONVERT(DATETIME, '" & Format(CDate(Dt_Servidor), "yyyy-MM-dd") & "', 102)) AND VL_SALDO > 0"

            ' SUM produces a single row, whose VL_SALDO is NULL when no installment matches.
            Ds_Comando = "SELECT SUM(VL_SALDO) AS VL_SALDO FROM DBO.SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (" & Ds_Filtro & ")"

            Dim X_Odbc As New OleDb.OleDbDataAdapter(Ds_Comando, ConexaoBd.CnBanco.ConnectionString)
            X_Odbc.Fill(ds, "SEL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS")

            Ds_Comando = String.Empty

            Ds_Filtro = "(CD_CLIENTE = " & Cod_Entidade & ") AND (X_BAIXADO = 0)"
            ' Same date pattern on DT_BOMPARA. Every non-NULL date passes, so all unsettled
            ' cheques with a positive value are included.
            Ds_Filtro = Ds_Filtro & " AND (DT_BOMPARA <= CONVERT(DATETIME, '" & Format(CDate(Dt_Servidor), "yyyy-MM-dd") & "', 102) OR DT_BOMPARA > CONVERT(DATETIME, '" & Format(CDate(Dt_Servidor), "yyyy-MM-dd") & "', 102)) AND VL_CHEQUE > 0"

            ' Aliased as VL_SALDO so both sum tables expose the same column name.
            Ds_Comando = "SELECT SUM(VL_CHEQUE) AS VL_SALDO FROM DBO.SEL_FINANCEIRO_CHEQUES_RECEBIDOS WHERE (" & Ds_Filtro & ")"

            Dim X_Odbc10 As New OleDb.OleDbDataAdapter(Ds_Comando, ConexaoBd.CnBanco.ConnectionString)
            X_Odbc10.Fill(ds, "SEL_FINANCEIRO_CHEQUES_RECEBIDOS")

            Ds_Comando = String.Empty

            ' Yields zero rows when the entity has no credit analysis record. The caller must
            ' handle an empty TBL_ANALISE_CREDITO table.
            Ds_Comando = "SELECT VL_LIMITE FROM DBO.TBL_ANALISE_CREDITO WHERE (CD_ENTIDADE = " & Cod_Entidade & ")"

            Dim X_Odbc1 As New OleDb.OleDbDataAdapter(Ds_Comando, ConexaoBd.CnBanco.ConnectionString)
            X_Odbc1.Fill(ds, "TBL_ANALISE_CREDITO")

            Ds_Comando = String.Empty

            Call Loading_Fim()

            Ds_Comando = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

            Return ds

        Catch ex As Exception
            ' Returns whatever tables were filled before the failure, so the DataSet may be
            ' partial.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
            Call Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
            Return ds

        End Try

    End Function
End Module
