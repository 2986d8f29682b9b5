' Creates a standalone receivable for a TEF card payment and loads the PDV printer's settings into
' form-level state. Gera_Financeiro_Avulso_TEF takes the payment form from the shared
' Ds_Forma_Pagamento_Avulso text. It copies an existing receivable header and one of its
' installments under the TEF entity, and reads each new key with Busca_Identity right after its
' insert. It then deducts the administrator's fee and sets the installment's due date.
' Busca_Impressora finds the printer row by code or by serial, copies its settings into form
' fields and library variables, and returns the printer code. Both methods send errors to
' Trata_Erros instead of throwing.
Imports System.Drawing.Printing
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Console
Imports Pririro.Fiscal
Imports Pririro
Imports nMivorio_NFe.RotinasNFe.Rotinas
Imports CrystalDecisions.Shared
Imports System.Drawing.Drawing2D
Imports Mivorio.Empresarial.Entities.Administrativo.Enumeradores
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.ControlesUsuario
Imports DirectShowLib
Imports System.Data.SqlClient
Imports nMivorio_NFe.RotinasNFe
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Armazenamento
Imports System.Reflection
Imports System.Threading.Thread
Imports Mivorio.Empresarial.Bibliotecas.StringExtensoes
Imports System.Math
Imports SummaryDataGrid
Imports Mivorio.Empresarial.Entities.Administrativo
Imports Mivorio.Empresarial.Entities.Faturamento.Enumeradores
Imports Mivorio.Empresarial.Entities.Administrativo.Empresa
Imports Mivorio.Empresarial.Entities.PDV
Imports nMivorio_NFCe.RotinasNFCe
Imports nMivorio_SAT_CFe.Rotinas
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Entities.Financeiro
Imports Mivorio.Empresarial.Entities.Financeiro.Parametros
Imports Mivorio.SuporteOnline
Imports nMivorio.Tools.Validacoes
Imports System.Data.OleDb
Imports System.Security
Imports System.Security.SecurableObject
Imports System.ServiceProcess
Imports nMivorio.SATCFe.Rotinas

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cd_Lancamento names the source receivable header and Cod_ID_Parcela the CD_ID of the source
    ''' installment. Vl_Pagamento_TEF_Avulso is the gross amount as text. Observacao is stored in
    ''' DS_OBS after a fixed prefix. codigoContaContabilEntidade is replaced by the TEF entity's
    ''' account before it is used. Rows inserted before an exception are not removed by this method.
    ''' </summary>
    Private Sub Gera_Financeiro_Avulso_TEF(ByVal Cd_Lancamento As String, ByVal Cod_ID_Parcela As String, ByVal Cod_Conta_Corrente As String, ByVal Vl_Pagamento_TEF_Avulso As String, ByVal Observacao As String, ByVal codigoContaContabilEntidade As Integer, ByVal numeroDocumento As String)
        Try
            Dim Rst_Forma_Pagamento As Recordset
            Rst_Forma_Pagamento = New Recordset
            With Rst_Forma_Pagamento
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Dim Rst_Lancamento_Financeiro_Dias_Prazo As Recordset
            Rst_Lancamento_Financeiro_Dias_Prazo = New Recordset
            Dim Rst_Forma_Pagamento_Dias As New Recordset
            Dim Cd_Cliente As String = String.Empty
            Dim Dt_Vencimento As Date
            Dim Num_Prc As String = 0
            Dim Sql As String = String.Empty
            Dim Cd_Titulo_ARec As Integer
            Dim Cd_Titulo_ARec_Prc As Integer
            Dim Pr_Administradora_TEF As Double
            Dim Rst_FormaPagamento As Recordset
            Rst_FormaPagamento = New Recordset
            ' The server date-time is the base for the due date, while the emission and launch
            ' dates come from Dt_Servidor_Login.
            Dim localDataCaixa As DateTime = Busca_DataHora_Servidor(1)
            ' Cd_Forma_Pagamento is the text before the first "-" of the shared description, so
            ' "12-Cartão" gives 12.
            Cd_Forma_Pagamento = Split(Ds_Forma_Pagamento_Avulso, "-")(0)
            ' If any of these CLng conversions fails, control jumps to the Catch block before any
            ' row is written.
            Dim codigoFormaPagamento As Long = CLng(Cd_Forma_Pagamento)
            Dim codigoLancamento As Long = CLng(Cd_Lancamento)
            Dim codigoParcela As Long = CLng(Cod_ID_Parcela)
            If Rst_Forma_Pagamento.State = 1 Then
                Rst_Forma_Pagamento.Close()
            End If
            ' This reads the entity that becomes the new title's client and an optional wallet
            ' that overrides the copied one.
            Sql = "SELECT CD_ENTIDADE_TEF, CD_CARTEIRA_PDV FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = " & codigoFormaPagamento & ")"
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Forma_Pagamento, Sql)
            Sql = ""
            ' When the payment form has no row, nothing is generated and only the recordset is
            ' closed.
            If Rst_Forma_Pagamento.RecordCount > 0 AndAlso IsNumeric(Cd_Forma_Pagamento) Then
                ' The new title belongs to the card entity, not to the customer on the source
                ' title.
                Cd_Cliente = Rst_Forma_Pagamento.Fields("CD_ENTIDADE_TEF").Value
                st_Status.Text = "Aguarde... Gerando Cabeçalho Financeiro Avulso TEF."
                ' A numeric CD_CARTEIRA_PDV replaces the wallet. Otherwise the wallet is copied
                ' from the source title's CD_CARTEIRA.
                If IsNumeric(Rst_Forma_Pagamento.Fields("CD_CARTEIRA_PDV").Value) Then
                    ' INSERT…SELECT copies the source header and overrides client, wallet, payment
                    ' form, users, both dates (yyMMdd) and the origin, which is set to 39. Single
                    ' quotes in Observacao are doubled so the SQL literal stays intact.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER ( CD_EMPRESA, CD_FILIAL,     CD_CLIENTE,          CD_PDV, CD_CARTEIRA,     CD_FORMA_PAGAMENTO,         CD_USUARIO,             CD_USUARIOAT,            DT_EMISSAO,                                           DT_LANCAMENTO,                                   NR_PARCELAS, CD_ORIGEM_DADOS, NR_DOCUMENTO, CD_VENDEDOR, DS_ESPECIE, VL_TITULO, CD_FUNCIONARIO, CD_CONVENIO, DS_OBS) SELECT                                        CD_EMPRESA, CD_FILIAL, " & Cd_Cliente & ", CD_PDV, " & Rst_Forma_Pagamento.Fields("CD_CARTEIRA_PDV").Value & ", " & codigoFormaPagamento & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', NR_PARCELAS, 39,              NR_DOCUMENTO, CD_VENDEDOR, DS_ESPECIE, VL_TITULO, CD_FUNCIONARIO, CD_CONVENIO,  '" + "Gerado a Partir do(s) Lançamento(s): " + Replace(Observacao, "'", "''") + "' FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & codigoLancamento)
                Else
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER ( CD_EMPRESA, CD_FILIAL,     CD_CLIENTE,          CD_PDV, CD_CARTEIRA,     CD_FORMA_PAGAMENTO,         CD_USUARIO,             CD_USUARIOAT,            DT_EMISSAO,                                           DT_LANCAMENTO,                                   NR_PARCELAS, CD_ORIGEM_DADOS, NR_DOCUMENTO, CD_VENDEDOR, DS_ESPECIE, VL_TITULO, CD_FUNCIONARIO, CD_CONVENIO, DS_OBS) SELECT                                        CD_EMPRESA, CD_FILIAL, " & Cd_Cliente & ", CD_PDV, CD_CARTEIRA, " & codigoFormaPagamento & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "', NR_PARCELAS, 39,              NR_DOCUMENTO, CD_VENDEDOR, DS_ESPECIE, VL_TITULO, CD_FUNCIONARIO, CD_CONVENIO,  '" + "Gerado a Partir do(s) Lançamento(s): " + Replace(Observacao, "'", "''") + "' FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & codigoLancamento)

                End If
                ' The header key has to be read right after its insert, because the installment
                ' insert below stores it as CD_LANCAMENTO.
                Cd_Titulo_ARec = Busca_Identity("TBL_FINANCEIRO_TITULOS_ARECEBER")
                st_Status.Text = "Aguarde... Gerando Parcela Financeiro Avulso TEF."
                If IsNumeric(Rst_Forma_Pagamento.Fields("CD_CARTEIRA_PDV").Value) Then
                    ' Value and number are copied from the source installment, and the due date
                    ' starts as the login date. The update further down rewrites both value and
                    ' date.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (    CD_LANCAMENTO,                  CD_USUARIO,             CD_USUARIOAT,       VL_PARCELA, NR_PARCELA, CD_CARTEIRA,      DT_VENCIMENTO) SELECT                                                " & Cd_Titulo_ARec & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", VL_PARCELA, NR_PARCELA, " & Rst_Forma_Pagamento.Fields("CD_CARTEIRA_PDV").Value & ", '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "' FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_ID = " & codigoParcela)
                Else
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS (    CD_LANCAMENTO,                  CD_USUARIO,             CD_USUARIOAT,       VL_PARCELA, NR_PARCELA, CD_CARTEIRA,      DT_VENCIMENTO) SELECT                                                " & Cd_Titulo_ARec & ", " & Codigo_Usuario & ", " & Codigo_Usuario & ", VL_PARCELA, NR_PARCELA, CD_CARTEIRA, '" & Format(CDate(Dt_Servidor_Login), "yyMMdd") & "' FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_ID = " & codigoParcela)
                End If
                ' The new header key is passed with the Adiantamento payment type once both rows
                ' exist.
                AtualizarCodigoCaixa(TipoPagamento.Adiantamento, Cd_Titulo_ARec)

                ' This key is the installment that the final UPDATE targets.
                Cd_Titulo_ARec_Prc = Busca_Identity("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS")
                With Rst_FormaPagamento
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With
                If Rst_FormaPagamento.State = 1 Then
                    Rst_FormaPagamento.Close()
                End If
                ' This second lookup reads the fee percentage and the default due day from the
                ' view, filtering on the same payment form code.
                Sql = "SELECT PR_ADMINISTRADORA_TEF, CD_FORMA_PAGAMENTO, NR_DIA_PADRAO_VENCIMENTO  FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO WHERE CD_FORMA_PAGAMENTO = '" & codigoFormaPagamento & "'"
                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_FormaPagamento, Sql)
                Sql = ""
                If Rst_FormaPagamento.RecordCount > 0 Then
                    ' A fee is charged only when the percentage is above zero. With 2.5 on 200,
                    ' the fee is 2.5 × 200 / 100 = 5.
                    If CDbl(Rst_FormaPagamento.Fields("PR_ADMINISTRADORA_TEF").Value) > 0 Then
                        Pr_Administradora_TEF = ((Rst_FormaPagamento.Fields("PR_ADMINISTRADORA_TEF").Value * CDbl(Vl_Pagamento_TEF_Avulso)) / 100)

                        ' The accounting account passed on to the fee entry is the TEF entity's,
                        ' whatever the caller supplied.
                        codigoContaContabilEntidade = BuscarContaContabilCliente(CInt(Cd_Cliente))

                        ' The fee is recorded as its own entry against the TEF entity, with the
                        ' caller's document number.
                        GerarFinanceiroTarifaTef(Pr_Administradora_TEF, Cd_Cliente, codigoContaContabilEntidade, numeroDocumento)

                        ' This nets the fee out of the amount, so 200 becomes 195. The header
                        ' value is then overwritten, with the decimal comma turned into a dot for
                        ' SQL, so "195,5" becomes "195.5".
                        Vl_Pagamento_TEF_Avulso = Vl_Pagamento_TEF_Avulso - Pr_Administradora_TEF
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE TBL_FINANCEIRO_TITULOS_ARECEBER SET VL_TITULO = " & Replace(Vl_Pagamento_TEF_Avulso, ",", ".") & " WHERE CD_LANCAMENTO = " & Cd_Titulo_ARec)
                    End If
                    ' A round trip through Double puts the amount into one numeric text form
                    ' whether or not a fee was taken.
                    Vl_Pagamento_TEF_Avulso = CStr(CDbl(Vl_Pagamento_TEF_Avulso))
                    With Rst_Forma_Pagamento_Dias
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient
                    End With
                    If Rst_Forma_Pagamento_Dias.State = 1 Then
                        Rst_Forma_Pagamento_Dias.Close()
                    End If
                    Sql = "SELECT CD_ITEM, NR_DIAS FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DIAS WHERE (CD_FORMA_PAGAMENTO = " & codigoFormaPagamento & ")"
                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Forma_Pagamento_Dias, Sql)
                    Sql = ""
                    st_Status.Text = "Aguarde... Calculando Data Vencimento Parcelas."
                    ' SE EXISTIR INFORMAÇÃO NA TABELA FORMAS DE PAGAMENTOS DIAS..
                    If Rst_Forma_Pagamento_Dias.RecordCount > 0 Then
                        ' Only the first NR_DIAS row is read. With caixa date 10/03 and 30 days,
                        ' the due date is 09/04.
                        Dt_Vencimento = localDataCaixa.AddDays(Rst_Forma_Pagamento_Dias.Fields("Nr_Dias").Value)
                        ' A positive NR_DIA_PADRAO_VENCIMENTO moves the date to that day of its
                        ' own month. Blank or non-numeric values count as 0, which keeps the
                        ' computed date.
                        Num_Prc = Rst_FormaPagamento.Fields("NR_DIA_PADRAO_VENCIMENTO").Value
                        If Not IsNumeric(Num_Prc) Then : Num_Prc = 0 : End If
                        If Num_Prc > 0 Then
                            ' February goes to the 28th. Other months clamp the day to the month's
                            ' length, so day 31 in April gives the 30th.
                            If Month(Dt_Vencimento) = 2 Then
                                Dt_Vencimento = ("28" & "/" & Month(Dt_Vencimento) & "/" & Year(Dt_Vencimento))
                            Else
                                Dt_Vencimento = New Date(Year(Dt_Vencimento), Month(Dt_Vencimento), Math.Min(CInt(Num_Prc), Date.DaysInMonth(Year(Dt_Vencimento), Month(Dt_Vencimento))))
                            End If
                        End If
                        ' The installment gets the net amount and the due date. The date is sent
                        ' as yyyy/MM/dd and converted with style 102.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET VL_PARCELA = " & Replace(Vl_Pagamento_TEF_Avulso, ",", ".") & ", DT_VENCIMENTO = CONVERT(DATETIME, '" & Format(Dt_Vencimento, "yyyy/MM/dd") & "',102) WHERE CD_ID = " & Cd_Titulo_ARec_Prc)
                    Else
                        ' With no day rows for this payment form, the due date defaults to 30 days
                        ' after the caixa date. The same default-day adjustment follows.
                        Dt_Vencimento = localDataCaixa.AddDays(30)
                        Num_Prc = Rst_FormaPagamento.Fields("NR_DIA_PADRAO_VENCIMENTO").Value
                        If Not IsNumeric(Num_Prc) Then : Num_Prc = 0 : End If
                        If Num_Prc > 0 Then
                            If Month(Dt_Vencimento) = 2 Then
                                Dt_Vencimento = ("28" & "/" & Month(Dt_Vencimento) & "/" & Year(Dt_Vencimento))
                            Else
                                Dt_Vencimento = New Date(Year(Dt_Vencimento), Month(Dt_Vencimento), Math.Min(CInt(Num_Prc), Date.DaysInMonth(Year(Dt_Vencimento), Month(Dt_Vencimento))))
                            End If
                        End If
                        ' This is the same installment update as the branch above, using the
                        ' 30-day date.
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET VL_PARCELA = " & Replace(Vl_Pagamento_TEF_Avulso, ",", ".") & ", DT_VENCIMENTO = CONVERT(DATETIME, '" & Format(Dt_Vencimento, "yyyy/MM/dd") & "',102) WHERE CD_ID = " & Cd_Titulo_ARec_Prc)
                    End If
                    ' The day recordset is closed only inside this branch, where it was opened.
                    Rst_Forma_Pagamento_Dias.Close()
                    Rst_Forma_Pagamento_Dias = Nothing
                End If
                Rst_FormaPagamento.Close()
                Rst_FormaPagamento = Nothing
            End If
            ' The first recordset is closed on every path that does not throw, since it was opened
            ' before the first test.
            Rst_Forma_Pagamento.Close()
            Rst_Forma_Pagamento = Nothing
            Sql = Nothing
            Cd_Titulo_ARec = 0
            Cd_Titulo_ARec_Prc = 0
            Num_Prc = Nothing
            Cd_Cliente = Nothing
            localDataCaixa = Nothing
            Dt_Vencimento = Nothing
        Catch ex As Exception
            ' The message carries the method name. Any exception in this method ends here, so
            ' callers get no error back.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the printer's CD_IMPRESSORA and fills the printer-related form fields. Returns 0
    ''' when no row matches or when an error occurs, so callers cannot tell those two cases apart.
    ''' </summary>
    Private Function Busca_Impressora(ByVal Ds_NumeroSerie As String) As Long
        Try
            Dim Nr_Impressora As Long = 0
            st_Status.Text = "Aguarde.. Verificando Série da Impressora."
            ' montando a sql com o parametro switch
            Dim sqlImpressora = "SELECT * FROM DBO.TBL_PDV_IMPRESSORAS WITH (NOLOCK) WHERE" &
            If(Funcoes.Contains(Codigo_Modelo_Impressora, {ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe}), " CD_IMPRESSORA = " & Nr_Codigo_Impressora_PDV, " NR_SERIE = '" & Trim(Mid(Ds_NumeroSerie, 1, 20)).Replace("'", "''") & "'")

            Dim impressora = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(sqlImpressora)

            If impressora IsNot Nothing Then
                Cd_Impressora = impressora.CD_IMPRESSORA
                ' The module library's printer too, which the rounding and truncation menus and the Z reductions' transmission read.
                jalneMex.Variaveis.Codigo_Impressora = Cd_Impressora
                ' The CPF prompt threshold is stored both here and in ValorSolicitarCPFConsumidor
                ' below.
                Vl_Solicitar_CPF = impressora.VL_SOLICITAR_CPF_CONSUMIDOR
                Nr_Codigo_Nacional_ECF = impressora.DS_CODIGO_NACIONAL_ECF
                X_Solicita_CPF_Abertura_Cupom = impressora.X_SOLICITA_CPF_ABERTURA_CUPOM

                X_Solicita_CPF_Fechamento_Cupom = impressora.X_SOLICITA_CPF_FECHAMENTO_CUPOM

                ValorSolicitarCPFConsumidor = impressora.VL_SOLICITAR_CPF_CONSUMIDOR

                Ds_Pesquisa_Produto = impressora.CD_PESQUISA_PRODUTO

                X_Limite_Credito_PDV = impressora.X_MOSTRA_LIMITE_CREDITO

                Vl_Solicitar_Sangria = impressora.VL_SALDO_VENDA_DIA

                ' Decimal places and the rounding/truncation indicator go into the shared
                ' Variaveis, not into form fields.
                Variaveis.NumeroCasasDecimaisQuantidade = impressora.NR_CASAS_DECIMAIS_QUANTIDADE
                Variaveis.NumeroCasasDecimaisValorUnitario = impressora.NR_CASAS_DECIMAIS_VALOR_UNITARIO
                Variaveis.IndicadorArredondamentoTruncamento = impressora.NR_ARREDONDAR_TRUNCAR

                ' The sangria threshold becomes "0" when the column is not numeric, and a Double
                ' otherwise.
                If Not IsNumeric(Vl_Solicitar_Sangria) Then
                    Vl_Solicitar_Sangria = "0"
                Else
                    Vl_Solicitar_Sangria = CDbl(Vl_Solicitar_Sangria)
                End If

                ' A series that is missing or not numeric is stored as 0. The SAT series below
                ' follows the same rule.
                If (IsNumeric(impressora.CD_SERIE_NFCE)) Then
                    Cd_Serie_NFCe = impressora.CD_SERIE_NFCE
                Else
                    Cd_Serie_NFCe = 0
                End If

                If (IsNumeric(impressora.CD_SERIE_SAT_CFE)) Then
                    Cd_Serie_SAT_CFe = impressora.CD_SERIE_SAT_CFE
                Else
                    Cd_Serie_SAT_CFe = 0
                End If
                ' A null promotional text becomes an empty string, so later concatenation sees a
                ' value.
                If impressora.DS_TEXTO_PROMOCIONAL IsNot Nothing Then
                    Ds_Msg_Promocional = impressora.DS_TEXTO_PROMOCIONAL
                Else
                    Ds_Msg_Promocional = ""
                End If
                ' When no product search shortcut is configured, "CTRL + F5" is used.
                If impressora.DS_TECLA_ATALHO_PESQUISA_PRODUTO IsNot Nothing Then
                    Ds_Tecla_Atalho_Produto = impressora.DS_TECLA_ATALHO_PESQUISA_PRODUTO
                Else
                    Ds_Tecla_Atalho_Produto = "CTRL + F5"
                End If
                ' For the fiscal-document models, the row was found by code rather than serial, so
                ' the manufacturing number comes from the row's NR_SERIE. A null serial leaves the
                ' previous value.
                If Funcoes.Contains(Codigo_Modelo_Impressora, {ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe}) Then
                    If impressora.NR_SERIE IsNot Nothing Then
                        Nr_Fabricacao = impressora.NR_SERIE
                    End If
                End If

                ' The search label is refreshed only after every field from this row is loaded.
                DefinirLabelPesquisa()
                Nr_Impressora = Cd_Impressora
            Else
                Nr_Impressora = 0
            End If
            Return Nr_Impressora
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
            ' An error returns 0, the same value as "not found", after it has been reported.
            Return 0
        End Try
    End Function

End Class
