Imports System.Data.DataTable
Imports System.Data.SqlClient


Partial Public Class frm_Notas_Faturamento_Parcelas
    Inherits System.Windows.Forms.Form

#Region "Variaveis Locais"
    Private Gerando_Parcelas As Boolean = False
#End Region

    ''' <summary>
    ''' This builds one installment per typed interval. It stops when the grid already has rows, so
    ''' it never regenerates over existing installments. The base is the document total plus
    ''' contract materials. Retentions, surcharge, discount and PIS/COFINS are applied in that
    ''' order, then IPI, ICMS ST and freight are moved to installment 1.
    ''' </summary>
    Private Sub Gerar_Parcelas_Digitadas()
        Dim Valor_Total As Double
        Dim Percent_Primeira_Parcela As Double
        Dim Valor_Retencoes As String
        Dim Valor_Parcela As Double
        Dim Valor_Diferenca_Parcelas As Double
        Dim Valor_Ajuste_Parcela As Double
        Dim SplitText() As String
        Dim Linhas As String = ""
        Dim X_Desconta_Retencoes, X_Desconta_Retencoes_Apenas_Pis_E_Cofins_Parcelas, X_Frete_Primeira_Parcela As Boolean

        Try
            '[verifica se ja foram geradas parcelas]
            If dgv_Detalhamento.RowCount > 0 Then Exit Sub

            '[verifica entrada forma pagamento, porque no servico ela fica desabilitada]
            If Not IsNumeric(ed_FrPagto.Text) Then Exit Sub

            '[verificar valor t total]
            Valor_Total = CDbl(Dados_Cabecalho.Vl_Total.Text) + CDbl(Dados_Cabecalho.Vl_Total_Materiais_Contrato.Text)
            ' A zero total stops generation before any configuration is read.
            If (Valor_Total = 0) Then
                MsgBox("Valor Total Igual a Zero.", MsgBoxStyle.Critical, My.Application.Info.Title)

                Exit Sub
            End If

            '[buscar percentual de entrada no cadastro das formas de pagamento]
            Percent_Primeira_Parcela = 0
            Valor_Retencoes = ""
            '[verifica se tem que reduzir valores retidos e icms du do total da parcela]
            X_Desconta_Retencoes = False
            X_Desconta_Retencoes_Apenas_Pis_E_Cofins_Parcelas = False
            X_Frete_Primeira_Parcela = False

            '[verifica resultado do despacho]
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Entidade."
            ' DoEvents lets the status text repaint during the lookups, and other form events can
            ' run meanwhile.
            System.Windows.Forms.Application.DoEvents()

            '[verifica se desconta retencoes e icms st]
            Dim X_Desconta_Retencoes_Total_NF As Boolean = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_DESCONTA_RETENCAO_TOTAL_NF",
                                                                                  "TBL_ENTIDADES", "CD_ENTIDADE = " & Dados_Cabecalho.Cod_Entidade.Text, "", "", False)

            '[busca informacoes da forma pagamento, por causa dos cheques e dos cartoes]
            st_Status.Text = "Aguarde... Buscando Informações Forma Pagamento."
            System.Windows.Forms.Application.DoEvents()

            Dim Vl_Adicional_Parcela As String = "" : Dim PR_Adicional As String = "" : Dim Pr_Entrada As String = ""
            Dim X_Gerar_Ipi_Primeira_Parcela, X_Gerar_Icms_St_Primeira_Parcela, X_Gerar_Diferenca_Primeira_Parcela As Boolean

            '[zera variaveis]
            X_Gerar_Ipi_Primeira_Parcela = False
            X_Gerar_Icms_St_Primeira_Parcela = False
            X_Gerar_Diferenca_Primeira_Parcela = False

            '[verifica resultado do despacho da forma de pagamento]
            st_Status.Text = "Aguarde... Verificando Método Títulos Vencidos Fim Semana."
            System.Windows.Forms.Application.DoEvents()

            Dim X_Metodo_Titulos_Vencidos_Fim_Semana As String = Funcoes.Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_METODO_TITULOS_VENCIDO_FIM_SEMANA",
                                                                                                 "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & ed_FrPagto.Text, "", "", False)
            If Not IsNumeric(X_Metodo_Titulos_Vencidos_Fim_Semana) Then X_Metodo_Titulos_Vencidos_Fim_Semana = "0"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações da Forma de Pagamento."
            System.Windows.Forms.Application.DoEvents()

            Dim Rst_FrPagto As New ADODB.Recordset
            With Rst_FrPagto
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                '[abrir tabela]
                Dim Instrucao_Sql As String = "SELECT " &
                                                    "X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS, " &
                                                    "X_DESCONTA_FRETE_PARCELAS, " &
                                                    "X_FRETE_PRIMEIRA_PARCELA, " &
                                                    "VL_ADICIONAL_PARCELAS, " &
                                                    "PR_ADICIONAL_PARCELAS, " &
                                                    "X_ICMSST_PRIMEIRA_PARCELA, " &
                                                    "X_IPI_PRIMEIRA_PARCELA, " &
                                                    "X_ENTRADA_PERCENTUAL, " &
                                                    "X_DESCONTA_RETENCAO_PARCELAS, " &
                                                    "X_GERAR_DIFERENCA_PRIMEIRA_PARCELA " &
                                              "FROM " &
                                                    "DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO " &
                                                "WHERE " &
                                                    "(CD_FORMA_PAGAMENTO = " & ed_FrPagto.Text & ")"
                ' When the payment form has no row, every flag stays False. The additional value
                ' and percentage then default to zero below.
                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_FrPagto, Instrucao_Sql)
                Instrucao_Sql = String.Empty

                '[verifica resultado do despacho]
                If .RecordCount > 0 Then
                    '[guarda valor adicional parcela]
                    Vl_Adicional_Parcela = .Fields("VL_ADICIONAL_PARCELAS").Value

                    '[guarda percentual de adicional]
                    PR_Adicional = .Fields("PR_ADICIONAL_PARCELAS").Value

                    '[guarda configuracao de ipi primeira parcela]
                    X_Gerar_Ipi_Primeira_Parcela = .Fields("X_IPI_PRIMEIRA_PARCELA").Value

                    '[guarda configuracao de icms st primeira parcela]
                    X_Gerar_Icms_St_Primeira_Parcela = .Fields("X_ICMSST_PRIMEIRA_PARCELA").Value

                    '[guarda percentual de entrada que possa ter no depido]
                    Pr_Entrada = .Fields("X_ENTRADA_PERCENTUAL").Value

                    '[verifica se tem que reduzir valores retidos e icms do do total da parcela]
                    X_Desconta_Retencoes = .Fields("X_DESCONTA_RETENCAO_PARCELAS").Value
                    X_Desconta_Retencoes_Apenas_Pis_E_Cofins_Parcelas = .Fields("X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS").Value
                    X_Frete_Primeira_Parcela = .Fields("X_FRETE_PRIMEIRA_PARCELA").Value
                    X_Gerar_Diferenca_Primeira_Parcela = .Fields("X_GERAR_DIFERENCA_PRIMEIRA_PARCELA").Value
                End If
                '[fechar recordset]
                Rst_FrPagto.Close()
                Rst_FrPagto = Nothing
            End With


            '[verifica se tem que reduzir retencoes]
            If (Not X_Desconta_Retencoes_Total_NF And X_Desconta_Retencoes = True) Then
                Valor_Retencoes = Dados_Cabecalho.Vl_Retencoes.Text
            End If
            If Not IsNumeric(Valor_Retencoes) Then Valor_Retencoes = "0"

            '[reduzir valor total das retencoes]
            If (Valor_Total > 0) Then
                Valor_Total = Valor_Total - CDbl(Valor_Retencoes)
            End If

            '[verifica se tem adicional]
            If Not IsNumeric(Vl_Adicional_Parcela) Then Vl_Adicional_Parcela = "0"

            '[verifica se tem percentual adicional]
            If Not IsNumeric(PR_Adicional) Then PR_Adicional = "0"

            '[verifica se tem que somar percentual]
            If CDbl(PR_Adicional) > 0 Then
                ' The surcharge percentage applies to the total after retentions. For example,
                ' 1000.00 with 2 gives 1020.00.
                Valor_Total = Valor_Total + (Valor_Total * CDbl(PR_Adicional) / 100)
            End If


            '[verifica se tem que reduzir valor do desconto financeiro ]
            If X_Deduzir_Desconto_Financeiro AndAlso CDbl(Dados_Cabecalho.Pr_Desconto_Financeiro.Text) > 0 Then
                ' The financial discount percentage applies after the surcharge. For example,
                ' 1020.00 with 5 gives 969.00. PIS/COFINS deducted below are taken at full value,
                ' not scaled by these percentages.
                Valor_Total = Valor_Total - ((Valor_Total * CDbl(Dados_Cabecalho.Pr_Desconto_Financeiro.Text)) / 100)
            End If

            '[verifica se tem que reduzir pis e cofins]
            If (Not X_Desconta_Retencoes_Total_NF And X_Desconta_Retencoes = False) Then
                '[verifica se tem que reduzir apenas pis e cofins]
                If X_Desconta_Retencoes_Apenas_Pis_E_Cofins_Parcelas = True Then
                    ' A positive product retention value is used as it is. Otherwise PIS and
                    ' COFINS are summed from the invoice items of this entry.
                    If CDbl(Dados_Cabecalho.Vl_Retencoes_Produtos.Text) > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis/Cofins Retido."
                        System.Windows.Forms.Application.DoEvents()

                        Valor_Total = Valor_Total - CDbl(Dados_Cabecalho.Vl_Retencoes_Produtos.Text)
                    Else
                        '[pesquisa valor pis retido no documento]
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Pis Retido."
                        System.Windows.Forms.Application.DoEvents()

                        Dim Vl_Pis_Retido As String = Sum_Campo_Tabela("VL_PIS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Dados_Cabecalho.Cod_Lancamento.Text)
                        If Not IsNumeric(Vl_Pis_Retido) Then Vl_Pis_Retido = "0"

                        '[pesquisa valor cofins retido no documento]
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Cofins Retido."
                        System.Windows.Forms.Application.DoEvents()

                        Dim Vl_Cofins_Retido As String = Sum_Campo_Tabela("VL_COFINS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Dados_Cabecalho.Cod_Lancamento.Text)
                        If Not IsNumeric(Vl_Cofins_Retido) Then Vl_Cofins_Retido = "0"

                        Valor_Total = Valor_Total - CDbl(Vl_Pis_Retido)
                        Valor_Total = Valor_Total - CDbl(Vl_Cofins_Retido)
                    End If
                End If
            End If

            '[verifica se tem percentual mascara]
            If Not IsNumeric(Replace(txt_Intervalos_Pagamento.Text, "/", "")) Then
                MsgBox("Intervalos para Geração das Parcelas Inválido!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
                If txt_Intervalos_Pagamento.Enabled Then txt_Intervalos_Pagamento.Focus()

                Exit Sub
            End If

            '[pesquisa nro de parcelas]
            SplitText = Split(txt_Intervalos_Pagamento.Text, "/")

            '[verifica numero de linhas]
            If SplitText.Length > 1 Then
                '[verifica se tem que reduzir valores ipi da primeira parcela]
                If X_Gerar_Ipi_Primeira_Parcela = True And Dados_Cabecalho.Vl_IPI.Text > 0 Then
                    Valor_Total = Valor_Total - CDbl(Dados_Cabecalho.Vl_IPI.Text)
                End If

                '[verifica se tem que reduzir valor do icms st da primeira parcela]
                If X_Gerar_Icms_St_Primeira_Parcela = True And CDbl(Dados_Cabecalho.Vl_ICMS_ST.Text) > 0 Then
                    Valor_Total = Valor_Total - CDbl(Dados_Cabecalho.Vl_ICMS_ST.Text)
                End If

                '[verifica se tem que reduzir valor do frete da primeira parcela]
                If X_Frete_Primeira_Parcela = True And CDbl(Dados_Cabecalho.Vl_Frete.Text) > 0 Then
                    Valor_Total = Valor_Total - CDbl(Dados_Cabecalho.Vl_Frete.Text)
                End If
            End If

            '[verificar se tem percentual de entrada semente primeira parcela]
            If Pr_Entrada = "" Then Pr_Entrada = "False"
            If CBool(Pr_Entrada) Then
                ' The entry percentage is asked for only when the payment form enables it.
                ' Installment 1 is that percentage of the total.
                Dim Texto_Entrada As String = InputBox("Digite o Percentual de Entrada : ", "Percentual de Entrada: ", "")
                If Not IsNumeric(Texto_Entrada) Then
                    MsgBox("Percentual de Entrada Inválido!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Exit Sub
                Else
                    Percent_Primeira_Parcela = Format(CDbl(Texto_Entrada), "Standard")

                    '[calcula parcela 1]
                    Valor_Parcela = (Valor_Total * (Format(Percent_Primeira_Parcela, "Standard") / 100))
                    Valor_Parcela = Format(Valor_Parcela, "Standard")
                End If
            Else
                '[recalcula primeira parcela para identificar centavos]
                If (Valor_Total > 0) Then
                    ' Each installment is the total divided by the number of intervals, cut to
                    ' cents, and the leftover cents are kept apart. For example, 100.00 over
                    ' "30/60/90" gives 33.33 each and a difference of 0.01.
                    Valor_Parcela = Truncate(Valor_Total / SplitText.Length, 2)
                    ' This keeps the text up to two digits after the comma of the "Standard" form,
                    ' so it relies on a culture whose decimal separator is a comma. It cuts the
                    ' value to cents rather than rounding it.
                    Valor_Parcela = Strings.Left(Valor_Parcela, InStr(1, Format(Valor_Parcela, "Standard"), ",") + 2)
                    Valor_Diferenca_Parcelas = Format(Valor_Total - (Valor_Parcela * SplitText.Length), "0.00")
                End If
            End If

            '[verifica se tem que gerar parcela]
            If Valor_Parcela > 0 Then
                '[zera variavel]
                Dim Dt_Vencimento_Calculado As String = ""

                '[executa loop para gerar parcelas financeiras]
                For i As Integer = 0 To SplitText.Length - 1
                    '[atualiza status]
                    st_Status.Text = "Aguarde... Gerando Parcelas."
                    System.Windows.Forms.Application.DoEvents()

                    '[verifica se tem que ajustar valor parcela 1 por ajuste de percentual de entrada]
                    If CBool(Pr_Entrada) = True Then
                        ' With an entry percentage, installment 1 is the percentage of the total.
                        ' At i = 1 the rest is split over the remaining intervals, and the
                        ' leftover cents go to installment 2 only. For example, 1000.00 at 30%
                        ' with four intervals gives 300.00, then 233.34 and 233.33 twice.
                        If i = 1 Then
                            If Valor_Total > 0 Then
                                ' Valor_Total is reduced in place here, so from the second pass on
                                ' it holds the remainder and no longer the document total.
                                Valor_Total = Valor_Total - Valor_Parcela

                                '[recalcula primeira parcela para identificar centavos]
                                Valor_Parcela = Truncate(Valor_Total / (SplitText.Length - 1), 2)
                                Valor_Parcela = Strings.Left(Valor_Parcela, InStr(1, Format(Valor_Parcela, "Standard"), ",") + 2)
                            End If
                            Valor_Ajuste_Parcela = Format(Valor_Total - (Valor_Parcela * (SplitText.Length - 1)), "0.00")
                        Else
                            Valor_Ajuste_Parcela = 0
                        End If
                    Else
                        ' Without an entry percentage, the cent difference is handed to
                        ' CalcularValorAjusteParcela with the 1-based installment number and the
                        ' payment form flag. That call decides how much of the difference this
                        ' installment receives.
                        Valor_Ajuste_Parcela = CalcularValorAjusteParcela(Valor_Diferenca_Parcelas, i + 1, X_Gerar_Diferenca_Primeira_Parcela)
                    End If

                    '[verifica mascara inserida pelo operador]
                    Dt_Vencimento_Calculado = CDate(Dados_Cabecalho.Dt_Emissao.Text).AddDays(SplitText(i))

                    '[atribui novo prazo para o titulo ser pago]
                    Calcula_Vencimento_Titulo_Fim_Semana(Me, X_Metodo_Titulos_Vencidos_Fim_Semana, ed_FrPagto.Text, Dt_Vencimento_Calculado)

                    '[verifica se e para inserir valor na moeda ou no real]
                    If IsDate(Linhas) Then
                        ' Linhas holds the previous due date. If the weekend shift lands on the
                        ' same day, the date moves one month forward. It is empty on the first
                        ' pass, so installment 1 is never moved.
                        If CDate(Dt_Vencimento_Calculado) = CDate(Linhas) Then
                            Dt_Vencimento_Calculado = CDate(Dt_Vencimento_Calculado).AddMonths(1)
                        End If
                    End If

                    ' In a foreign currency, the currency amount is the installment divided by the
                    ' quotation. For example, 500.00 at 5.0 gives 100.00.
                    If IsNumeric(Dados_Cabecalho.Cod_Moeda.Text) And Dados_Cabecalho.Vl_Cotacao.Text > 0 Then
                        '[verificar definir numeros de parcelas (em meses)]
                        Executar_Comando("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS " &
                                            "(CD_LANCAMENTO, CD_USUARIO, CD_USUARIOAT, CD_CARTEIRA, NR_PARCELA, DT_ATUALIZACAO, DT_VENCIMENTO, VL_PARCELA, VL_PARCELA_MOEDA) " &
                                        "VALUES " &
                                            "(?, " &
                                                CODIGO_USUARIO & ", " &
                                                CODIGO_USUARIO & ", " &
                                                "?, " &
                                                CStr(i + 1) & ", " &
                                            "CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " &
                                            "CONVERT(DATETIME, '" & Format(CDate(Dt_Vencimento_Calculado), "yyyy/MM/dd") & "',102), " &
                                                "?, ?)",
                                         ed_Lancamento.Text,
                                         Dados_Cabecalho.Cod_Carteira.Text,
                                         CDbl(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcela)),
                                         CDbl((Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcela)) / CDbl(Dados_Cabecalho.Vl_Cotacao.Text)))
                    Else
                        '[verificar definir numeros de parcelas (em meses)]
                        Executar_Comando("INSERT INTO TBL_NOTAS_FATURAMENTO_PARCELAS " &
                                            "(CD_LANCAMENTO, CD_USUARIO, CD_USUARIOAT, CD_CARTEIRA, NR_PARCELA, DT_ATUALIZACAO, DT_VENCIMENTO, VL_PARCELA) " &
                                        "VALUES " &
                                            "(?, " &
                                                CODIGO_USUARIO & ", " &
                                                CODIGO_USUARIO & ", " &
                                                "?, " &
                                                CStr(i + 1) & ", " &
                                            "CONVERT(DATETIME, '" & Format(Busca_DataHora_Servidor(4), "yyyy/MM/dd HH:mm:ss") & "',102), " &
                                            "CONVERT(DATETIME, '" & Format(CDate(Dt_Vencimento_Calculado), "yyyy/MM/dd") & "',102), " &
                                                "?)",
                                         ed_Lancamento.Text,
                                         Dados_Cabecalho.Cod_Carteira.Text,
                                         CDbl(Valor_Parcela + Valor_Ajuste_Parcela + CDbl(Vl_Adicional_Parcela)))
                    End If
                    '[atualiza status]
                    st_Status.Text = "Aguarde... Gravando Intervalo Vencimentos."
                    System.Windows.Forms.Application.DoEvents()

                    '[verificar definir numeros de parcelas (em meses)]
                    Executar_Comando("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET DS_INTERVALOS_VENCIMENTOS = ? WHERE CD_LANCAMENTO = ? AND NR_PARCELA = " & CStr(i + 1),
                                     txt_Intervalos_Pagamento.Text, ed_Lancamento.Text)

                    '[guardar ultima data vncto]
                    Linhas = Dt_Vencimento_Calculado
                Next

                ' IPI, ICMS ST and freight are added back to installment 1 under the same
                ' conditions that took them out of the base before the split. Both sets of
                ' conditions must stay identical or the installments stop summing to the document.
                If SplitText.Length > 1 Then
                    '[verifica se somar valor do ipi total apenas no primeira parcela]
                    If X_Gerar_Ipi_Primeira_Parcela = True And Dados_Cabecalho.Vl_IPI.Text > 0 Then
                        '[atualiza status]
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando IPI Total]."
                        System.Windows.Forms.Application.DoEvents()

                        '[atualizar a primeira parcela, acrescentando valor ipi se for o caso]
                        Executar_Comando("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + ? WHERE CD_LANCAMENTO = ? AND NR_PARCELA = 1",
                                         CDbl(Dados_Cabecalho.Vl_IPI.Text), ed_Lancamento.Text)
                    End If

                    '[verifica se somar valor do icms st total apenas no primeira parcela]
                    If X_Gerar_Icms_St_Primeira_Parcela = True And CDbl(Dados_Cabecalho.Vl_ICMS_ST.Text) > 0 Then
                        '[atualiza status]
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando ICMS ST Total]."
                        System.Windows.Forms.Application.DoEvents()

                        '[atualizar a primeira parcela, acrescentando valor icms st se for o caso]
                        Executar_Comando("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + ? WHERE CD_LANCAMENTO = ? AND NR_PARCELA = 1",
                                         CDbl(Dados_Cabecalho.Vl_ICMS_ST.Text), ed_Lancamento.Text)
                    End If

                    '[verifica se somar valor do frete primeira parcela]
                    If X_Frete_Primeira_Parcela = True And CDbl(Dados_Cabecalho.Vl_Frete.Text) > 0 Then
                        '[atualiza status]
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Primeira Parcela [Somando Frete]."
                        System.Windows.Forms.Application.DoEvents()

                        '[atualizar a primeira parcela, acrescentando valor frete]
                        Executar_Comando("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS SET VL_PARCELA = VL_PARCELA + ? WHERE CD_LANCAMENTO = ? AND NR_PARCELA = 1",
                                         CDbl(Dados_Cabecalho.Vl_Frete.Text), ed_Lancamento.Text)
                    End If
                End If
            Else
                '[aviso de valor da parcela]
                MsgBox("Documento sem Valor Financeiro.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            '[zerar variaveis]
            Valor_Parcela = 0 : Valor_Diferenca_Parcelas = 0 : Valor_Ajuste_Parcela = 0

            '[recarrega totais]
            Carrega_Totais_Parcelas()

            '[atualiza status]
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The values bind to the "?" marks in the order given. Doubles go as adDouble and anything
    ''' else as text with a size of at least 1, so an empty string still gets a valid length.
    ''' </summary>
    Private Sub Executar_Comando(Instrucao_Sql As String, ParamArray Valores() As Object)
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = CnBanco
        Cmd.CommandText = Instrucao_Sql
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        For Each Valor As Object In Valores
            If TypeOf Valor Is Double Then
                Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Valor))
            Else
                Dim Texto As String = CStr(Valor)
                Cmd.Parameters.Append(Cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Texto)), Texto))
            End If
        Next
        Cmd.Execute()
    End Sub

    ''' <summary>
    ''' Typed intervals need confirmation and use the typed path. An empty field uses the normal
    ''' generation.
    ''' </summary>
    Private Sub btn_GerarParcelas_Click(sender As System.Object, e As System.EventArgs) Handles btn_GerarParcelas.Click
        If Gerando_Parcelas Then Exit Sub
        Gerando_Parcelas = True
        Try
            '[informacao de percentual de divisao para a primeira parcela]
            If Trim(txt_Intervalos_Pagamento.Text) <> "" Then
                If MsgBox("As Parcelas Financeiras Serão Geradas de Acordo com os Intervalos Informados!" & vbNewLine &
                          "Confirma Gerar Parcelas mesmo Assim?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                    Gerar_Parcelas_Digitadas()
                End If
            Else
                Gerar_Parcelas_Normal()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            Gerando_Parcelas = False
        End Try
    End Sub

    ''' <summary>
    ''' This saves the scroll position and the current row before Localizar and restores both
    ''' afterwards, so the grid does not jump.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As System.Object, e As System.EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                '[atualiza variaveis]
                iTopRow = .FirstDisplayedScrollingRowIndex

                '[zera codigo pesquisado]
                If (dgv_Detalhamento.RowCount <= 0) Then Exit Sub

                '[pega codigo do lancamento]
                Codigo_Pesquisado = CLng(dgv_Detalhamento.CurrentRow.Cells("NR_PARCELA").Value)

                '[verifica linha atual]
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index

                '[localiza registro]
                Localizar()

                '[recarrega linhas do grid]
                .FirstDisplayedScrollingRowIndex = iTopRow

                '[leva foco da primeira coluna]
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The trade bill prints only for a numeric document number with status "2".
    ''' </summary>
    Private Sub btn_Duplicata_Click(sender As System.Object, e As System.EventArgs) Handles btn_Duplicata.Click
        Try
            '[verifica se nota ja foi faturada]
            If Not IsNumeric(Dados_Cabecalho.Nr_Documento.Text) Or Dados_Cabecalho.Cod_Status.Text <> "2" Then
                MsgBox("Lançamento Atual ainda não foi Faturado. Processo não pode ser Realizado.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Application.Info.Title)

                Exit Sub
            End If

            '[chama rotina para emitir duplicatas]
            Relatorio_Duplicata()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Historico_Alteracoes_Click(sender As System.Object, e As System.EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

    Private Sub txt_Carteira_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira.GotFocus
        '[chama rotina de foco]
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira.LostFocus
        '[chama rotina de foco]
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        '[chama rotina que aceita apenas numeros]
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            '[verifica se tecla de pesquisa]
            If e.KeyCode = Cd_Campo_Pesq Then
                '[chama rotina de pesquisa de apoio]
                Call btn_Carteira_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
