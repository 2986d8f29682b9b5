' Turns receivable installments into bank slips and prints them, and supplies the bank-specific
' keys, barcodes and lookups that this work needs. Gerar_Boleto_Bancario drives the run:
' LimparTemporaria empties the user's TMP_BOLETOS rows, VerificarOrigem picks the installment
' query for the calling screen, each installment gets a consecutive nosso número and a barcode,
' and Executar_Comando_Boleto writes the results. The report then reads those TMP_BOLETOS rows
' through a formula on the current user. For BRB, ChaveBRB (with NossoNumeroBRB) builds the
' 25-digit key that CodigoBarrasBRB places into the barcode, and LinhaDigitavelBRB slices that
' barcode back into the typeable line. ChaveJPMorgan and CodigoBarrasJPMorgan do the same for
' JPMorgan.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Text
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Resources
Imports Mivorio.Empresarial.Negocios
Imports nMivorio.Utils.Extensoes
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Constantes
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.BD

Partial Public Class Boleto

    ''' <summary>
    ''' Reads the convênio's remittance-key flag as a Byte. The convênio code is spliced into the
    ''' SQL text without quotes, so it must be a numeric code.
    ''' </summary>
    Private Function VerificarGerarChaveArquivoRemessa(convenio As String) As Byte
        Return retornarValorConsulta(Of Byte)(String.Format("SELECT X_GERAR_CHAVE_NFE_ARQUIVO_REMESSA FROM TBL_FINANCEIRO_BOLETOS_CONVENIOS WHERE CD_CONVENIO = {0}", convenio), 0, False)
    End Function

    ''' <summary>
    ''' The parameter is compared with CD_CARTEIRA, not with a bank number. The result is the BACEN
    ''' code of the convênio's correspondent bank.
    ''' </summary>
    Public Function BuscarBancoCorrespondente(banco As String) As String
        Dim strSql As New StringBuilder

        strSql.AppendLine("SELECT TBL_FINANCEIRO_CONTA_CORRENTE_BACEN.CD_BACEN FROM TBL_FINANCEIRO_BOLETOS_CONVENIOS ")
        strSql.AppendLine("INNER JOIN TBL_FINANCEIRO_CONTA_CORRENTE_BACEN ")
        strSql.AppendLine("ON TBL_FINANCEIRO_CONTA_CORRENTE_BACEN.CD_BACEN = TBL_FINANCEIRO_BOLETOS_CONVENIOS.CD_BANCO_CORRESPONDENTE")
        ' The inner join means a convênio whose correspondent bank has no row in the BACEN table
        ' gives no result.
        strSql.AppendLine(String.Format("WHERE TBL_FINANCEIRO_BOLETOS_CONVENIOS.CD_CARTEIRA = {0}", banco))

        Return retornarValorConsulta(Of String)(strSql.ToString, Nothing, False)
    End Function

    ''' <summary>
    ''' Maps the calling screen's Tag to a SELECT over the installment view. Filtro is appended
    ''' directly after the WHERE condition and before any ORDER BY, so it must start with its own "
    ''' AND …". An unknown Tag leaves strSql empty.
    ''' </summary>
    Private Function VerificarOrigem(Tag As String, CdLancamento As Long, Optional NrParcela As Integer = 0, Optional Filtro As String = "") As String

        Try

            Dim strSql As String = ""

            Select Case Tag
                ' Invoice screens filter by CD_NOTA_FATURAMENTO and financial screens by
                ' CD_LANCAMENTO. Only some branches add ORDER BY NR_PARCELA. In the others the
                ' database decides the row order, and that order is also the order in which
                ' Gerar_Boleto_Bancario hands out nosso números.
                Case "frm_Notas_Faturamento_Dinamico_Fatura"
                    'Notas baixadas pela fatura (Agrupamento - Relatório Dinâmico)
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_NOTA_FATURAMENTO = " & CdLancamento & Filtro

                Case "frm_Pedidos_Faturamento_Agrupado" 'Tela de Agrupamento de Pedidos (Faturamento)
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_NOTA_FATURAMENTO = " & CdLancamento & Filtro

                Case "frm_Notas_Faturamento"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_NOTA_FATURAMENTO = " & CdLancamento & Filtro & " ORDER BY NR_PARCELA ASC"

                Case "frm_Notas_Faturamento_NFSe"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_NOTA_FATURAMENTO = " & CdLancamento & Filtro

                Case "frm_Financeiro_Titulos_AReceber"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_LANCAMENTO = " & CdLancamento & Filtro & " ORDER BY NR_PARCELA ASC"

                Case "frm_Financeiro_GNRE"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_LANCAMENTO = " & CdLancamento & Filtro

                ' These branches select a single installment. With NrParcela left at its default
                ' of 0, they match only an installment numbered 0.
                Case "frm_Financeiro_Boletos_Impressao_Coletiva",
                        "frm_Notas_Faturamento_Dinamico",
                        "frm_Email"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_LANCAMENTO = " & CdLancamento & " AND NR_PARCELA = " & NrParcela & Filtro

                Case "frm_Financeiro_Agrupamento_Fatura"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_LANCAMENTO = " & CdLancamento & " AND NR_PARCELA = " & NrParcela & Filtro

                Case "frm_Financeiro_Renegociacao"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_LANCAMENTO = " & CdLancamento & " AND NR_PARCELA = " & NrParcela & Filtro

                Case "frm_CTe", "frmCteDinamico"
                    strSql = "SELECT * FROM SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_LANCAMENTO = " & CdLancamento & " AND NR_PARCELA = " & NrParcela & Filtro

                ' Here CdLancamento carries an issued-note code, compared with CD_NOTA_EMITIDA.
                Case "frm_Outras_Notas"
                    strSql = "SELECT * FROM DBO.SRE_FINANCEIRO_BOLETOS_PARCELAS WHERE CD_NOTA_EMITIDA = " & CdLancamento & Filtro & " ORDER BY NR_PARCELA ASC"
            End Select

            Return strSql

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Translates a Banco do Nordeste CNAB return occurrence code into its description, or returns
    ''' "" when the code is unknown.
    ''' </summary>
    Public Function GetOcorrenciaBancoNordeste(NumeroServico As String) As String

        ' The table is rebuilt on every call. Keys are two-character strings, so a lookup must use
        ' the zero-padded form.
        Dim Ocorrencias As New Dictionary(Of String, String)
        Dim Ocorrencia As String = ""

        ' Trimming lets codes read from fixed-width return records still match the keys.
        NumeroServico = NumeroServico.Trim

        'banco do nordeste
        'Retorno CNAB – Registro de Detalhes:
        Ocorrencias.Add("02", "Entrada Confirmada")
        Ocorrencias.Add("04", "Alteração")
        Ocorrencias.Add("06", "Liquidação Normal")
        Ocorrencias.Add("07", "Pagamento por Conta")
        Ocorrencias.Add("08", "Pagamento por Cartório")
        Ocorrencias.Add("09", "Baixa Simples")
        Ocorrencias.Add("10", "Devolvido - Protestado")
        Ocorrencias.Add("11", "Em ser")
        Ocorrencias.Add("12", "Abatimento Concedido")
        Ocorrencias.Add("13", "Abatimento Cancelado.")
        Ocorrencias.Add("14", "Vencimento Alterado")
        Ocorrencias.Add("15", "Baixa Automática")
        Ocorrencias.Add("18", "Alteração Depositária")
        Ocorrencias.Add("19", "Confirmação de Protesto")
        Ocorrencias.Add("20", "Confirmação de Sustar-Protesto")
        Ocorrencias.Add("21", "Alteração Informações de Controle da Empresa ")
        Ocorrencias.Add("22", "Alteração ""Seu Número""")
        Ocorrencias.Add("51", "Entrada Rejeitada")


        ' Codes above 51 are shifted down by 50: "52" becomes "02" and "72" becomes "22", while
        ' "51" stays. Only shifted codes are padded, so a plain "2" is not found and returns "".
        If ToLong(NumeroServico, 0L) > 51L Then NumeroServico = (ToLong(NumeroServico, 0L) - 50L).ToString.PadLeft(2, "0")


        If Ocorrencias.TryGetValue(NumeroServico, Ocorrencia) Then
            Return Ocorrencia
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Deletes the user's TMP_BOLETOS rows before a new run. The report filters on CD_USUARIO, so
    ''' leftover rows would print again. DoEvents lets the status label repaint before the delete
    ''' blocks the UI thread.
    ''' </summary>
    Private Sub LimparTemporaria(Tag As String, Codigo_Usuario As Long)

        Try

            Select Case Tag
                Case "frm_CTe" 'Conhecimento de Transporte Eletrônico
                    'Limpando Tabela Temporária
                    st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    CnBanco.Execute("DELETE FROM DBO.TMP_BOLETOS WHERE CD_USUARIO = " & Codigo_Usuario)


                Case "frm_Notas_Faturamento_Dinamico_Fatura", 'Notas baixadas pela fatura (Agrupamento - Relatório Dinâmico)
                        "frm_Pedidos_Faturamento_Agrupado" 'Tela de Agrupamento de Pedidos (Faturamento)
                    'Limpando Tabela Temporária
                    st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    CnBanco.Execute("DELETE FROM DBO.TMP_BOLETOS WHERE CD_USUARIO = " & Codigo_Usuario)


                Case "frm_Notas_Faturamento"
                    'Limpando Tabela Temporária
                    st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    CnBanco.Execute("DELETE FROM DBO.TMP_BOLETOS WHERE CD_USUARIO = " & Codigo_Usuario)


                Case "frm_Notas_Faturamento_NFSe"
                    'Limpando Tabela Temporária
                    st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    CnBanco.Execute("DELETE FROM DBO.TMP_BOLETOS WHERE CD_USUARIO = " & Codigo_Usuario)


                Case "frm_Financeiro_Titulos_AReceber"
                    'Limpando Tabela Temporária
                    st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    CnBanco.Execute("DELETE FROM DBO.TMP_BOLETOS WHERE CD_USUARIO = " & Codigo_Usuario)


                Case "frm_Financeiro_GNRE"
                    'Limpando Tabela Temporária
                    st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
                    Application.DoEvents()

                    CnBanco.Execute("DELETE FROM DBO.TMP_BOLETOS WHERE CD_USUARIO = " & Codigo_Usuario)


                ' These tags, like any tag not listed, leave earlier rows in place. The report
                ' then also shows slips from earlier calls for the same user.
                Case "frm_Financeiro_Boletos_Impressao_Coletiva",
                        "frm_Notas_Faturamento_Dinamico",
                        "frm_Email",
                        "frm_Financeiro_Agrupamento_Fatura"
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub


    ''' <summary>
    ''' Issues the convênio's slips for the installments that Tag's screen names (VerificarOrigem):
    ''' from Nr_Nosso_Numero on, each installment takes the next nosso número, its bank's barcode
    ''' and typeable line (Banco Inter here, the others through BoletoFactory), a row of the user's
    ''' TMP_BOLETOS and the barcode in its installment. Installments without balance are skipped
    ''' unless the financial settings generate them. With X_Atualizar_Nosso_Numero the convênio
    ''' keeps the next free number. The slip report then runs for the calling screen (frm_Chamou)
    ''' through Centra_Relatorio_Adicional. Nr_Vias, X_Reimpressao, X_Email and X_Remessa are the
    ''' caller's options that this path does not read.
    ''' </summary>
    Public Sub Gerar_Boleto_Bancario(ByVal Cod_Convenio As String, ByVal Nr_Nosso_Numero As String, ByVal Nr_Vias As Integer,
                                     ByVal X_Atualizar_Nosso_Numero As Boolean, ByVal X_Reimpressao As Boolean, ByVal Tag As String,
                                     ByVal CdLancamento As Long, ByVal NrParcela As Integer, ByVal X_Email As Boolean,
                                     ByVal X_Remessa As Boolean, ByVal Filtro As String)
        Dim TbBoleto As New ADODB.Recordset
        Dim TbParcelas As New ADODB.Recordset
        Try
            ' Clearing runs before the convênio is checked, so a missing convênio still leaves the
            ' user's temporary rows emptied.
            LimparTemporaria(Tag, Codigo_Usuario)

            st_Status.Text = "Aguarde... Buscando Dados do Convênio."
            Application.DoEvents()
            TbBoleto = Executar_Comando_Boleto("SELECT * FROM DBO.TBL_FINANCEIRO_BOLETOS_CONVENIOS WHERE CD_CONVENIO = ?", Cod_Convenio)
            If TbBoleto.RecordCount <= 0 Then
                MsgBox("Convênio do Boleto não Localizado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            TbParcelas.ActiveConnection = CnBanco
            TbParcelas.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Client-side, read-only cursor over the installments. An empty query from an unknown
            ' Tag makes Open throw, which lands in the catch.
            TbParcelas.Open(VerificarOrigem(Tag, CdLancamento, NrParcela, Filtro), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            ' Normalises the bank number to three digits, so 77 becomes "077" and selects the
            ' branch below.
            Dim Nr_Banco As String = Format(CDbl(TbBoleto.Fields("NR_BANCO").Value), "000")
            ' A non-numeric starting number makes CLng throw before any row is written.
            Dim Nr_Atual As Long = CLng(Nr_Nosso_Numero)
            Dim Nr_Gerados As Integer = 0

            Do While Not TbParcelas.EOF
                ' Installments with a balance of zero or less are skipped unless the financial
                ' setting allows them. Skipped installments consume no nosso número, so the
                ' generated slips carry consecutive numbers.
                If CDbl(TbParcelas.Fields("VL_SALDO").Value) > 0 OrElse X_Gera_Boleto_Saldo_Zero Then
                    st_Status.Text = "Aguarde... Gerando Boleto da Parcela " & CStr(TbParcelas.Fields("NR_PARCELA").Value) & "."
                    Application.DoEvents()

                    Dim Ds_CodBarras As String = "", Nr_CabNumerico As String = "", Nr_Nosso_Numero_DV As String = ""
                    ' Bank 077 takes its own path, given the convênio and both recordsets at their
                    ' current rows. Every other bank number goes through BoletoFactory.
                    If Nr_Banco = "077" Then
                        GerarDadosBancoInter(Ds_CodBarras, Nr_CabNumerico, Nr_Nosso_Numero_DV, Cod_Convenio, CStr(Nr_Atual), TbBoleto, TbParcelas)
                    Else
                        Dim Banco As Boletos.IBanco = Boletos.BoletoFactory.ObterBanco(Nr_Banco, TbBoleto.Fields("NR_COOPERATIVA").Value)
                        Banco.Boleto.NossoNumero = CStr(Nr_Atual)
                        Banco.Boleto.NrAgencia = CStr(TbBoleto.Fields("NR_AGENCIA").Value)
                        Banco.Boleto.ContaCorrente = CStr(TbBoleto.Fields("NR_CONTA_CORRENTE").Value)
                        Banco.Boleto.NrConvenio = Cod_Convenio
                        ' The bank object receives the due date as yyyy-MM-dd text and the balance
                        ' as the slip value. A slip allowed with a zero balance therefore carries
                        ' the value 0.
                        Banco.Boleto.DataVencimento = CDate(TbParcelas.Fields("DT_VENCIMENTO").Value).ToString("yyyy-MM-dd")
                        Banco.Boleto.ValorTitulo = CDec(TbParcelas.Fields("VL_SALDO").Value)
                        Banco.ProcessarBoleto()
                        Ds_CodBarras = Banco.Boleto.CodigoDeBarras
                        Nr_CabNumerico = Banco.Boleto.LinhaDigitavel
                        Nr_Nosso_Numero_DV = Banco.Boleto.DvNossoNumero
                    End If

                    ' One row per generated slip, tagged with the user so the report formula can
                    ' find it. The nosso número is stored without its check digit, which goes in
                    ' its own column.
                    Executar_Comando_Boleto("INSERT INTO DBO.TMP_BOLETOS (CD_USUARIO, CD_CONVENIO, CD_LANCAMENTO, NR_PARCELA, DT_VENCIMENTO, VL_SALDO, NR_NOSSO_NUMERO, NR_NOSSO_NUMERO_DV, DS_CODBARRAS, NR_CABNUMERICO) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                            Codigo_Usuario, Cod_Convenio, TbParcelas.Fields("CD_LANCAMENTO").Value, TbParcelas.Fields("NR_PARCELA").Value,
                                            TbParcelas.Fields("DT_VENCIMENTO").Value, TbParcelas.Fields("VL_SALDO").Value, Nr_Atual, Nr_Nosso_Numero_DV, Ds_CodBarras, Nr_CabNumerico)
                    ' Every run overwrites the installment's stored barcode, including reprints.
                    Executar_Comando_Boleto("UPDATE DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS SET NR_CODIGO_BARRAS = ? WHERE CD_LANCAMENTO = ? AND NR_PARCELA = ?",
                                            Ds_CodBarras, TbParcelas.Fields("CD_LANCAMENTO").Value, TbParcelas.Fields("NR_PARCELA").Value)
                    ' The number advances only after both writes. An exception inside the loop
                    ' jumps to the catch: rows already inserted stay, and the convênio counter is
                    ' not updated.
                    Nr_Atual += 1
                    Nr_Gerados += 1
                End If
                TbParcelas.MoveNext()
            Loop

            ' With nothing generated, the method returns before touching the convênio counter or
            ' opening the report.
            If Nr_Gerados = 0 Then
                MsgBox("Nenhuma Parcela Encontrada para Geração do Boleto.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' Nr_Atual is already one past the last number used. For example, a start of 100 with
            ' three slips uses 100, 101 and 102 and stores 103.
            If X_Atualizar_Nosso_Numero Then
                Executar_Comando_Boleto("UPDATE DBO.TBL_FINANCEIRO_BOLETOS_CONVENIOS SET NR_NOSSO_NUMERO_INI = ? WHERE CD_CONVENIO = ?", Nr_Atual, Cod_Convenio)
            End If

            ' Both values are class-level state set just before the report call. The formula
            ' limits the report to this user's TMP_BOLETOS rows.
            Ds_Formula_Relatorio = "{TMP_BOLETOS.CD_USUARIO} = " & Codigo_Usuario
            Cod_Faturamento = CdLancamento
            Centra_Relatorio_Adicional("rpt_Financeiro_Boletos.rpt", "Boleto Bancário", "Boleto Bancário")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
            ' Closes the installment recordset whether the loop finished, exited early or failed.
            If TbParcelas.State = ADODB.ObjectStateEnum.adStateOpen Then TbParcelas.Close()
        End Try
    End Sub

    ''' <summary>Runs sql with its ? markers bound to valores, in order, on the open connection.</summary>
    Private Function Executar_Comando_Boleto(ByVal sql As String, ByVal ParamArray valores() As Object) As ADODB.Recordset
        ' Values in the ParamArray go to Command.Execute's Parameters argument. Their count must
        ' match the ? markers. For INSERT and UPDATE, callers discard the returned recordset.
        Dim Comando As New ADODB.Command
        Comando.ActiveConnection = CnBanco
        Comando.CommandText = sql
        Return Comando.Execute(, valores)
    End Function


#Region " Objetivo: Calcular a Linha Digitável e Código de Barras "

    'Objetivo: Calcular a Linha Digitável e Código de Barras 
    'Prepara os dados para montar o código de barras
    Public Function CodigoBarrasBRB(Banco As String, Moeda As String, FatorVencimento As String, Valor As String, Chave As String) As String
        ' Returns the 44-digit BRB barcode, or "" after reporting an error.
        Try

            ' Bank 3 + currency 1 + factor 4 + value 10 + key 25 gives 43 digits. Dashes and
            ' spaces are stripped, so the formatted output of ChaveBRB can be passed as it is.
            Dim DsCodBarras As String = Banco & Moeda & CalcularFatorVencimento(FatorVencimento) & Valor & Chave.Trim.Replace("-", "").Replace(" ", "")
            ' The check digit is computed over all 43 digits, with the fixed code "070" as the
            ' bank argument.
            Dim DV As String = CN_DV(DsCodBarras, "070", True, 9)

            ' Insert at zero-based index 4 puts the digit in position 5, giving the final 44
            ' digits.
            DsCodBarras = DsCodBarras.Insert(4, DV)

            Return DsCodBarras

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

    'Calcula a linha digitável
    Public Function LinhaDigitavelBRB(Banco As String, Moeda As String, FatorVencimento As String, Valor As String, DsCodBarras As String) As String
        ' The fields are sliced from a finished barcode, so DsCodBarras must already hold its
        ' check digit at position 5.
        Try

            Dim StrCodBarra As String

            ' Positions 20–44 are the 25-digit key. Its first five digits join bank and currency:
            ' 3 + 1 + 5 = 9 digits, and the DV makes 10.
            Dim Campo1 As String = Banco & Moeda & Mid$(DsCodBarras, 20, 5)
            Dim DV1 As String = DV_Linha_Digitavel(Campo1)
            Campo1 = Campo1 + DV1

            ' The next ten key digits plus a DV make 11, and the third field repeats this with
            ' positions 35–44.
            Dim Campo2 As String = Mid$(DsCodBarras, 25, 10)
            Dim DV2 As String = DV_Linha_Digitavel(Campo2)
            Campo2 = Campo2 + DV2

            Dim Campo3 As String = Mid$(DsCodBarras, 35, 10)
            Dim DV3 As String = DV_Linha_Digitavel(Campo3)
            Campo3 = Campo3 + DV3

            ' Campo4 is the barcode check digit itself, which carries no extra DV.
            Dim Campo4 As String = Mid$(DsCodBarras, 5, 1)
            Campo4 = Campo4

            ' Factor 4 + value 10 give the 14-digit last group.
            Dim Campo5 As String = CalcularFatorVencimento(FatorVencimento)
            Campo5 = Campo5 & Valor

            StrCodBarra = Campo1 + Campo2 + Campo3 + Campo4 + Campo5

            ' The mask expects 47 digits split 10, 11, 11, 1 and 14, matching the fields built
            ' above.
            Dim mskLinhaDigitavel As New MaskedTextProvider("99999\.99999 99999\.999999 99999\.999999 9 99999999999999")
            mskLinhaDigitavel.[Set](StrCodBarra)

            StrCodBarra = mskLinhaDigitavel.ToString

            Return StrCodBarra

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try
    End Function

#End Region

#Region "NR Chave Bancária"

    'Número da Chave para BRB
    Public Function ChaveBRB(CodigoConvenio As String, NossoNumero As String)

        Dim StrChave As String
        Dim DV As String
        Dim DVGeral As String

        ' The key uses the current account linked to the convênio. The code is spliced into the
        ' SQL text, so it must be numeric.
        Dim CodContaCorrente As Integer = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_CONTA_CORRENTE FROM TBL_FINANCEIRO_BOLETOS_CONVENIOS WHERE CD_CONVENIO = {0}", CodigoConvenio), 0, False)

        Dim ADORecordset As New ADODB.Recordset
        Try

            Dim SQL As New StringBuilder

            With ADORecordset
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL.Append("SELECT NR_AGENCIA, NR_CONTACORRENTE, NR_CONTACORRENTE_DV FROM TBL_FINANCEIRO_CONTA_CORRENTE ")
                SQL.Append(String.Format("WHERE CD_CONTA_CORRENTE = {0}", CodContaCorrente))
                .Open(SQL.ToString, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL.Clear()

                ' Builds "000 - " + agency (3) + "- " + account with its DV (7) + nosso número (7)
                ' + "070". Without separators that is 3 + 3 + 7 + 7 + 3 = 23 digits. Padding never
                ' truncates, so longer values lengthen the key.
                StrChave = String.Format("000 - {0}- {1}{2}070", CType(.Fields("NR_AGENCIA").Value, Object).ToString.PadLeft(3, "0"), (CType(.Fields("NR_CONTACORRENTE").Value, Object).ToString + CType(.Fields("NR_CONTACORRENTE_DV").Value, Object).ToString).PadLeft(7, "0"), NossoNumeroBRB(CodigoConvenio, NossoNumero))

                ' The first check digit is Modulo_10 over the 23 separator-free digits.
                DV = Modulo_10(StrChave.Trim.Replace("-", "").Replace(" ", ""))
                StrChave = String.Format("{0}{1}", StrChave, DV)

                Dim ChaveDV As String = StrChave.Trim.Replace("-", "").Replace(" ", "")
                ' The second check digit is Modulo11BRB over the 24 digits that include the first.
                DVGeral = Modulo11BRB(ChaveDV, "")
                ' Replaces the last character with the last character of ChaveDV as it stands
                ' after Modulo11BRB, then appends DVGeral, giving 25 digits. The separators stay
                ' in the returned text, and CodigoBarrasBRB strips them.
                StrChave = String.Format("{0}{1}{2}", StrChave.Remove(StrChave.Length - 1), ChaveDV.Substring(ChaveDV.Length - 1), DVGeral)

                Return StrChave

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        Finally
            ' Runs after the Return inside With as well, so the recordset is closed on success and
            ' on failure.
            If ADORecordset.State = ADODB.ObjectStateEnum.adStateOpen Then ADORecordset.Close()
            ADORecordset = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Prefixes the convênio's collection modality, which is 1 when null, to the nosso número as
    ''' formatted by Preencher to width 6. This gives the 7 characters ChaveBRB expects. After an
    ''' error it returns "", which makes the key shorter.
    ''' </summary>
    Private Function NossoNumeroBRB(CodigoConvenio As String, NossoNumeroOriginal As String)
        Dim ADORecordset As New ADODB.Recordset
        Try

            Dim SQL As New StringBuilder

            With ADORecordset
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL.Append("SELECT ISNULL(NR_MODALIDADE_COBRANCA,1) AS NR_MODALIDADE_COBRANCA FROM TBL_FINANCEIRO_BOLETOS_CONVENIOS ")
                SQL.Append(String.Format("WHERE CD_CONVENIO = {0}", CodigoConvenio))
                .Open(SQL.ToString, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL.Clear()

                Return String.Format("{0}{1}", .Fields("NR_MODALIDADE_COBRANCA").Value, nMivorio.Tools.Utilidades.Preencher(NossoNumeroOriginal, 6, False, False))

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        Finally
            If ADORecordset.State = ADODB.ObjectStateEnum.adStateOpen Then ADORecordset.Close()
            ADORecordset = Nothing
        End Try
    End Function

#End Region

#Region "NR Chave Bancária "


    'Número da Chave para JPMorgan
    Public Function ChaveJPMorgan(CodigoConvenio As String, NossoNumero As String)
        ' Agency 4 + account with its DV 10 + nosso número 11 give the 25-digit free field. For
        ' example, agency "12" becomes "0012". PadLeft never truncates, so longer values make the
        ' key longer than 25.
        Dim StrChave As New StringBuilder

        Dim CodContaCorrente As Integer = retornarValorConsulta(Of Integer)(String.Format("SELECT CD_CONTA_CORRENTE FROM TBL_FINANCEIRO_BOLETOS_CONVENIOS WHERE CD_CONVENIO = {0}", CodigoConvenio), 0, False)
        Dim ADORecordset As New ADODB.Recordset

        Try

            Dim SQL As New StringBuilder

            With ADORecordset
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL.Append("SELECT NR_AGENCIA, NR_CONTACORRENTE, NR_CONTACORRENTE_DV FROM TBL_FINANCEIRO_CONTA_CORRENTE ")
                SQL.Append(String.Format("WHERE CD_CONTA_CORRENTE = {0}", CodContaCorrente))
                .Open(SQL.ToString, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL.Clear()

                StrChave.Append(CType(.Fields("NR_AGENCIA").Value, Object).ToString.PadLeft(4, CChar("0")))
                StrChave.Append((CType(.Fields("NR_CONTACORRENTE").Value, Object).ToString + CType(.Fields("NR_CONTACORRENTE_DV").Value, Object).ToString).PadLeft(10, CChar("0")))
                StrChave.Append(NossoNumero.PadLeft(11, CChar("0")))

                Return StrChave.ToString

            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        Finally
            If ADORecordset.State = ADODB.ObjectStateEnum.adStateOpen Then ADORecordset.Close()
            ADORecordset = Nothing
        End Try
    End Function

#End Region

#Region " Objetivo: Calcular a Linha Digitável e Código de Barras "


    'Objetivo: Calcular a Linha Digitável e Código de Barras 
    'Prepara os dados para montar o código de barras
    Public Function CodigoBarrasJPMorgan(Banco As String, Moeda As String, FatorVencimento As String, Valor As String, Chave As String) As String

        Try

            ' Same 43-digit layout as BRB, with the 25-digit key stripped of dashes and spaces.
            Dim DsCodBarras As String = Banco & Moeda & CalcularFatorVencimento(FatorVencimento) & Valor & Chave.Trim.Replace("-", "").Replace(" ", "")
            ' Unlike BRB, the bank parameter itself is passed as CN_DV's second argument.
            Dim DV As String = CN_DV(DsCodBarras, Banco, True, 9)

            ' The check digit is inserted at zero-based index 4, which is position 5 of the
            ' 44-digit barcode.
            DsCodBarras = DsCodBarras.Insert(4, DV)

            Return DsCodBarras

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Return ""
        End Try

    End Function

#End Region

End Class
