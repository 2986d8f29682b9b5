' Prints a payment booklet (carnê) and a debt-confession copy for receivable entries. Entries are
' chosen either by an entry code or by the point-of-sale number shown on frm_Principal. Gera_Carne
' reads the entries from the SEL_PDV_GERAR_CARNE view and asks the operator to confirm each one
' flagged X_CARNE. For each confirmed entry it loads the installments from the receivable-parcels
' table and builds six text blocks: header, installment table and footer for the booklet, then the
' same three for the confession. These go, in that order, to the printer driver chosen by
' Codigo_Modelo_Impressora, or the Nfce, SatCfe and MfeCfe models open a report layout instead. It
' then closes both recordsets, calls frm_Principal.Grava_Demais_Documentos with "RG" and resets
' the status labels; any exception goes to Trata_Erros.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Net.Configuration
Imports System.Transactions
Imports System.Windows.Forms.Design
Imports Mivorio.Empresarial.BD
Imports Mivorio.SuporteOnline
Imports Mivorio.ViaCep


Partial Module Procedures

    ''' <summary>
    ''' Cod_Lancamento is optional. When it is numeric it selects one entry; when it is blank or not
    ''' numeric, the entries come from the PDV number shown in frm_Principal.st_PDV. The parameter
    ''' is overwritten inside the loop with each confirmed row's code, and later steps read that
    ''' value.
    ''' </summary>
    Public Sub Gera_Carne(Optional ByVal Cod_Lancamento As String = "")

        Try

            ' Customer and sale fields copied from the current entry row. Most are plain strings,
            ' so a null in any field without its own IsDBNull check fails the conversion and lands
            ' in the Catch block.
            Dim Nr_Cpf_Cgc_Cliente As String = ""
            Dim Nr_Documento As String = ""

            Dim Cd_Cliente As String = "" 'ID DO CLIENTE
            Dim Ds_Cliente As String = "" 'RAZAO SOCIAL

            Dim Cd_Vendedor As String = "" 'ID DO VENDEDOR CONFORME RECEBEU DA PRINCIPAL
            Dim Ds_Vendedor As String = "" 'NOME DO VENDEDOR


            Dim Ds_Cidade_Cliente As String = ""
            Dim Ds_UF_Cliente As String = ""
            Dim Ds_Endereco_Cliente As String = ""
            Dim Nr_CEP_Cliente As String = ""


            ' Holds the entry's VL_TITULO as text. It is printed unchanged in both footers and in
            ' the confession sentence, so it is never computed from the installments.
            Dim Vl_Total_Carne As String = CStr(0)

            ' Despite its name, this string holds the footer of the first copy: the closing
            ' border, the purchase total and blank lines.
            Dim Ds_Estoque_Produzido As String = ""

            ' The two tables are built separately, one per copy, even though both use the same row
            ' format.
            Dim Str_Parc_Moedas As String = ""
            Dim Ds_Cabec_Confissao_Divida As String = ""

            Dim Ds_Cabec_Parc_Moedas_Conf_Divida As String = ""
            Dim Ds_Rodape_Confissao_Divida As String = ""

            Dim Ds_Forma_Pagamento_ECF As String = ""
            Dim Ds_Comprador As String = ""

            Dim Cd_Comprador As String = ""
            Dim Ds_Extrato As String = ""

            ' The status bar message is shown before the queries run and is replaced with
            ' "Pronto." only when the method ends without an exception.
            frm_Principal.st_Status.Text = "AGUARDE... PESQUISANDO DADOS DO LANÇAMENTO [CARNÊ]."


            ' Two recordsets share the same connection. The outer one walks the entries and the
            ' inner one is reopened for each confirmed entry to read that entry's installments.
            Dim Rst_Financeiro_Carne As New ADODB.Recordset
            Dim Rst_Financeiro_TAR As New ADODB.Recordset


            ' The server time is fetched once, so every confession printed in one call shows the
            ' same emission date. The text must be parseable by CDate, because it is formatted
            ' with dd/MM/yyyy further down.
            Dim Ds_Hora As String = Busca_DataHora_Servidor(4)
            ' Despite its name, this variable holds the running installment number as text so that
            ' PadLeft can be applied to it.
            Dim Ds_DataHora As String = String.Empty

            Dim Dt_Vencimento As String = String.Empty
            Dim Vl_Parcela As String = String.Empty


            ' A client-side cursor is set so that RecordCount returns the real row count, which
            ' the empty check and the "n/total" installment labels both rely on.
            Rst_Financeiro_Carne.ActiveConnection = CnBanco
            Rst_Financeiro_Carne.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Rst_Financeiro_TAR.ActiveConnection = CnBanco
            Rst_Financeiro_TAR.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Dim SQL As String = ""

            With Rst_Financeiro_Carne

                ' A numeric entry code takes priority over the PDV number. Both SELECTs return the
                ' same columns, so the loop below handles either result in the same way.
                If IsNumeric(Cod_Lancamento) Then
                    SQL = "SELECT CD_LANCAMENTO, " &
                          "CD_ENTIDADE_COMPRADORA, " &
                          "DS_ENTIDADE_COMPRADORA, " &
                          "CD_VENDEDOR, " &
                          "CD_FORMA_PAGAMENTO, " &
                          "NR_CPFCNPJ_CLIENTE, " &
                          "CD_CLIENTE, " &
                          "DS_CLIENTE, " &
                          "DS_VENDEDOR, " &
                          "DS_FORMA_PAGAMENTO_ECF, " &
                          "X_CARNE, " &
                          "NR_DOCUMENTO, " &
                          "NR_CEP_CLIENTE, " &
                          "DS_CIDADE_CLIENTE, " &
                          "VL_TITULO, " &
                          "DS_UF_CLIENTE, " &
                          "DS_ENDERECO_CLIENTE, " &
                          "DS_FORMA_PAGAMENTO " &
                          "FROM DBO.SEL_PDV_GERAR_CARNE " &
                          "WHERE CD_LANCAMENTO = " & Cod_Lancamento

                ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then
                    ' The PDV query can return several entries for the same point of sale. Each
                    ' one is offered to the operator in turn.
                    SQL = "SELECT CD_LANCAMENTO, " &
                          "CD_ENTIDADE_COMPRADORA, " &
                          "DS_ENTIDADE_COMPRADORA, " &
                          "CD_VENDEDOR, " &
                          "CD_FORMA_PAGAMENTO, " &
                          "NR_CPFCNPJ_CLIENTE, " &
                          "CD_CLIENTE, " &
                          "DS_CLIENTE, " &
                          "DS_VENDEDOR,  " &
                          "DS_FORMA_PAGAMENTO_ECF, " &
                          "X_CARNE, " &
                          "NR_DOCUMENTO, " &
                          "NR_CEP_CLIENTE, " &
                          "DS_CIDADE_CLIENTE, " &
                          "VL_TITULO, " &
                          "DS_UF_CLIENTE, " &
                          "DS_ENDERECO_CLIENTE, " &
                          "DS_FORMA_PAGAMENTO " &
                          "FROM DBO.SEL_PDV_GERAR_CARNE " &
                          "WHERE CD_PDV = " & frm_Principal.st_PDV.Text

                End If

                ' SQL stays empty when neither the code nor the PDV number is numeric. In that
                ' case nothing is queried, no message is shown, and execution goes straight to the
                ' cleanup and document-recording steps.
                If Trim(SQL) <> "" Then

                    ' The current method's name is passed along with the recordset and the query
                    ' text.
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Financeiro_Carne, SQL)

                    ' SQL is cleared right after use so the variable can be reused for the
                    ' installment query.
                    SQL = String.Empty

                    ' With no rows the ElseIf below may warn the operator. With rows, every entry
                    ' is visited whether or not it gets printed.
                    If .RecordCount > 0 Then

                        ' One pass per entry. Rows without X_CARNE, or where the operator answers
                        ' No or Cancel, are skipped without printing, and the loop moves on to the
                        ' next entry.
                        Do While Not .EOF

                            ' AndAlso ensures the confirmation box appears only for rows flagged
                            ' X_CARNE. The prompt shows the payment form and VL_TITULO, and only a
                            ' Yes answer proceeds; Cancel has the same effect as No.
                            If .Fields("X_CARNE").Value = True AndAlso MsgBox("Confirma Impressão Do Carnê?" & vbCrLf & vbCrLf &
                                                                     "Forma De Pagamento: " & .Fields("DS_FORMA_PAGAMENTO").Value & vbCrLf &
                                                                     "Valor: " & .Fields("VL_TITULO").Value, MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, My.Application.Info.Title) = MsgBoxResult.Yes Then
                                ' The module-level GerouCarne flag is raised as soon as the
                                ' operator confirms, before any printing is attempted.
                                GerouCarne = True

                                ' Overwriting the parameter with the row's code makes both the
                                ' installment query and the later report filter use the confirmed
                                ' entry.
                                Cod_Lancamento = .Fields("CD_LANCAMENTO").Value
                                Nr_Cpf_Cgc_Cliente = .Fields("NR_CPFCNPJ_CLIENTE").Value
                                Cd_Cliente = .Fields("CD_CLIENTE").Value
                                Ds_Cliente = .Fields("DS_CLIENTE").Value


                                ' A missing seller code prints as "0" and a missing seller name
                                ' prints as "Não Informado", so the seller line is always filled.
                                If Not IsDBNull(.Fields("CD_VENDEDOR").Value) Then
                                    Cd_Vendedor = .Fields("CD_VENDEDOR").Value
                                Else
                                    Cd_Vendedor = "0"
                                End If

                                If Not IsDBNull(.Fields("DS_VENDEDOR").Value) Then
                                    Ds_Vendedor = .Fields("DS_VENDEDOR").Value
                                Else
                                    Ds_Vendedor = "Não Informado"
                                End If


                                Ds_Cidade_Cliente = .Fields("DS_CIDADE_CLIENTE").Value
                                Ds_UF_Cliente = .Fields("DS_UF_CLIENTE").Value
                                Ds_Endereco_Cliente = .Fields("DS_ENDERECO_CLIENTE").Value
                                Nr_CEP_Cliente = .Fields("NR_CEP_CLIENTE").Value

                                ' The total is taken from the entry (VL_TITULO), not summed from
                                ' the installments, so both footers show whatever the view
                                ' returns.
                                Vl_Total_Carne = .Fields("VL_TITULO").Value
                                Nr_Documento = .Fields("NR_DOCUMENTO").Value
                                Ds_Forma_Pagamento_ECF = .Fields("DS_FORMA_PAGAMENTO_ECF").Value

                                ' The buyer is copied only when its code is numeric. Otherwise
                                ' Cd_Comprador keeps its earlier value, and the buyer lines below
                                ' are printed only when that value is numeric.
                                If IsNumeric(.Fields("CD_ENTIDADE_COMPRADORA").Value) Then
                                    Cd_Comprador = .Fields("CD_ENTIDADE_COMPRADORA").Value
                                    Ds_Comprador = .Fields("DS_ENTIDADE_COMPRADORA").Value
                                End If

                                ' TITULOS A RECEBER

                                With Rst_Financeiro_TAR

                                    ' The same installment recordset object is reused for every
                                    ' confirmed entry, so it is closed first if a previous entry
                                    ' left it open (State 1 means open).
                                    If .State = 1 Then .Close()

                                    ' Loads every installment of the confirmed entry. The row
                                    ' order is whatever the table returns, because the query has
                                    ' no ORDER BY.
                                    SQL = "SELECT * FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS" & _
                                          " WHERE CD_LANCAMENTO = " + Cod_Lancamento

                                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Financeiro_TAR, SQL)

                                    SQL = String.Empty

                                    ' An entry with no installments prints nothing. The outer loop
                                    ' then continues with the next entry.
                                    If .RecordCount > 0 Then

                                        ' The installment number starts at 1 and increases per
                                        ' row. It is printed together with RecordCount, for
                                        ' example "1/3", "2/3" and "3/3" for three installments.
                                        Dim CONT_PARCELA As Long = 1

                                        ' All six blocks are cleared here so that a second
                                        ' confirmed entry in the same call does not repeat the
                                        ' first entry's text.
                                        Ds_Extrato = ""
                                        Str_Parc_Moedas = ""
                                        Ds_Estoque_Produzido = ""
                                        Ds_Cabec_Confissao_Divida = ""
                                        Ds_Cabec_Parc_Moedas_Conf_Divida = ""
                                        Ds_Rodape_Confissao_Divida = ""

                                        'Cabeçalho do cupom
                                        'configurado para impressora de 40 colunas
                                        'primeira via
                                        Ds_Extrato = Ds_Extrato & "CARNE DE PAGAMENTO" + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "" + vbCrLf

                                        ' Header lines use a 14-character label, for example
                                        ' "CUPOM FISCAL: ", followed by the value. The values are
                                        ' not truncated, so long addresses or names make lines
                                        ' longer.
                                        Ds_Extrato = Ds_Extrato & "CUPOM FISCAL: " + Nr_Documento + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "CLIENTE.....: " + Cd_Cliente + "-" + Ds_Cliente + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "CPF/CNPJ....: " + Nr_Cpf_Cgc_Cliente + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "ENDERECO....: " + Ds_Endereco_Cliente + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "CIDADE......: " + Ds_Cidade_Cliente + "-" + Ds_UF_Cliente + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "CEP.........: " + Nr_CEP_Cliente + vbCrLf
                                        Ds_Extrato = Ds_Extrato & "PAGAMENTO...: " + Ds_Forma_Pagamento_ECF + vbCrLf
                                        ' Mid keeps at most the first 25 characters of the seller
                                        ' name. For example, a 30-character name loses its last 5
                                        ' characters, while the code and dash are printed in full.
                                        Ds_Extrato = Ds_Extrato & "VENDEDOR....: " + Cd_Vendedor + "-" & Mid(Ds_Vendedor, 1, 25) + vbCrLf

                                        ' The buyer line appears only when a numeric buyer code
                                        ' was read, so sales without a buying entity omit it.
                                        If IsNumeric(Cd_Comprador) Then
                                            Ds_Extrato = Ds_Extrato & "COMPRADOR...: " + Cd_Comprador + "-" & Mid(Ds_Comprador, 1, 25) + vbCrLf
                                        End If


                                        ' The border and column header are each 48 characters
                                        ' wide: 1 + 46 + 1. The installment rows below match this
                                        ' width when the installment count has a single digit.
                                        Ds_Extrato = Ds_Extrato & "+----------------------------------------------+" & vbCrLf
                                        Ds_Extrato = Ds_Extrato & "|  PARCELA  |    VENCIMENTO    |     VALOR     |" & vbCrLf
                                        Ds_Extrato = Ds_Extrato & "+----------------------------------------------+" & vbCrLf

                                        ' First pass over the installments, building the booklet's
                                        ' table.
                                        Do While Not .EOF

                                            ' Implicit conversion turns the Long counter into text
                                            ' so it can be padded.
                                            Ds_DataHora = CONT_PARCELA
                                            ' The due date is reformatted to dd/MM/yyyy, which is
                                            ' 10 characters. Padding to 16 adds 6 leading spaces.
                                            Dt_Vencimento = Format(CDate(.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy")
                                            ' The installment value is taken as the field converts
                                            ' to text, with no number format applied.
                                            Vl_Parcela = .Fields("VL_PARCELA").Value

                                            ' Row layout: "|" + counter padded to 8 + "/" + total
                                            ' + " | " + date padded to 16 + " | " + value padded
                                            ' to 14 + "|". Example: installment 2 of 3 starts "|
                                            ' 2/3 | ", and a value of "150" is preceded by 11
                                            ' spaces. With a one-digit total the row is
                                            ' 1+8+1+1+3+16+3+14+1 = 48 characters.
                                            Str_Parc_Moedas = Str_Parc_Moedas & "|" & Ds_DataHora.PadLeft(8, " ") & "/" & .RecordCount & " | " & Dt_Vencimento.PadLeft(16, " ") & " | " & Vl_Parcela.PadLeft(14, " ") + "|" + vbCrLf
                                            '----------------------------------------------------------

                                            CONT_PARCELA = CONT_PARCELA + 1

                                            ' MoveNext moves along the installment recordset,
                                            ' because the inner With makes the dot refer to
                                            ' Rst_Financeiro_TAR.
                                            .MoveNext()

                                        Loop

                                        'Rodapé do cupom
                                        Ds_Estoque_Produzido = Ds_Estoque_Produzido & "+----------------------------------------------+" & vbCrLf
                                        ' The footer repeats the entry total, so it can differ
                                        ' from the sum of the listed installments if the data
                                        ' disagree.
                                        Ds_Estoque_Produzido = Ds_Estoque_Produzido & "TOTAL DA COMPRA R$: " & Vl_Total_Carne & vbCrLf
                                        Ds_Estoque_Produzido = Ds_Estoque_Produzido & "------------------------------------------------" & vbCrLf
                                        Ds_Estoque_Produzido = Ds_Estoque_Produzido & "" & vbCrLf
                                        Ds_Estoque_Produzido = Ds_Estoque_Produzido & "" & vbCrLf

                                        'Cabeçalho do cupom
                                        'configurado para impressora de 40 colunas
                                        'segunda via
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "+----------------------------------------------+" & vbCrLf
                                        ' The title line is 48 characters: "|" (1) + "CONFISSAO DE
                                        ' DIVIDA" (19) + 8 spaces + "EMISSAO: " (9) + a
                                        ' 10-character date + "|" (1). This width holds only
                                        ' because the date is always formatted as dd/MM/yyyy.
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "|CONFISSAO DE DIVIDA        EMISSAO: " & Format(CDate(Ds_Hora), "dd/MM/yyyy") & "|" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "+----------------------------------------------+" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "" & vbCrLf
                                        ' The confession wording uses the customer name, document
                                        ' number and total without padding or truncation, so long
                                        ' values wrap according to the printer.
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "EU " & Ds_Cliente & ", INSCRITO SOB O" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "CPF/CNPJ: " + Nr_Cpf_Cgc_Cliente + " REALIZEI COMPRAS" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "NO VALOR TOTAL DE R$: " & Vl_Total_Carne & " CONFORME O" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "CUPOM FISCAL NUMERO " & Nr_Documento & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "RECONHECO E PAGAREI, AS PARCELAS NO VENCIMENTO, " & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "CONFORME O SEU VALOR DESCRIMINADO ABAIXO:" & vbCrLf

                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "+----------------------------------------------+" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "|  PARCELA  |    VENCIMENTO    |     VALOR     |" & vbCrLf
                                        Ds_Cabec_Confissao_Divida = Ds_Cabec_Confissao_Divida & "+----------------------------------------------+" & vbCrLf

                                        Ds_DataHora = "" 'Zerando para carrega-la novamente, pois vai usar.
                                        ' The counter is reset and the recordset rewound so the
                                        ' second copy numbers the same installments from 1 again.
                                        ' Without the rewind, this loop would start at EOF and the
                                        ' confession table would be empty.
                                        CONT_PARCELA = 1

                                        '***************************************************
                                        .MoveFirst()

                                        ' Second pass, identical to the first, building the
                                        ' confession copy's table.
                                        Do While Not .EOF

                                            '-----------------------------------------------------------------------------
                                            Ds_DataHora = CONT_PARCELA
                                            Dt_Vencimento = Format(CDate(.Fields("DT_VENCIMENTO").Value), "dd/MM/yyyy")
                                            Vl_Parcela = .Fields("VL_PARCELA").Value

                                            ' The same 48-character row format as the booklet
                                            ' table, written into the confession copy's own
                                            ' buffer.
                                            Ds_Cabec_Parc_Moedas_Conf_Divida = Ds_Cabec_Parc_Moedas_Conf_Divida & "|" & Ds_DataHora.PadLeft(8, " ") & "/" & .RecordCount & " | " & Dt_Vencimento.PadLeft(16, " ") & " | " & Vl_Parcela.PadLeft(14, " ") + "|" + vbCrLf
                                            '----------------------------------------------------------

                                            CONT_PARCELA = CONT_PARCELA + 1

                                            ' Advances the installment recordset. When this loop
                                            ' finishes it is at EOF again.
                                            .MoveNext()

                                        Loop

                                        'Rodapé do cupom
                                        'segunda_via
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "+----------------------------------------------+" & vbCrLf
                                        ' The confession footer repeats the total and the seller,
                                        ' then adds the buyer when one is known, followed by a
                                        ' signature line and the customer's name and CPF/CNPJ.
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "TOTAL DA COMPRA R$: " & Vl_Total_Carne & vbCrLf
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "------------------------------------------------" & vbCrLf
                                        ' Same 25-character limit on the seller name as in the
                                        ' booklet header.
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida + "VENDEDOR....: " + Cd_Vendedor + "-" & Mid(Ds_Vendedor, 1, 25) + vbCrLf

                                        ' Same numeric check as in the booklet header, so the
                                        ' buyer line appears on both copies or on neither.
                                        If IsNumeric(Cd_Comprador) Then
                                            Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida + "COMPRADOR...: " + Cd_Comprador + "-" & Mid(Ds_Comprador, 1, 25) + vbCrLf
                                        End If

                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "" & vbCrLf
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "" & vbCrLf
                                        ' The signature line is followed by the customer's name
                                        ' and document, identifying who signs.
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "ASS:____________________________________________" + vbCrLf
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "CLIENTE.: " + Ds_Cliente + vbCrLf
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "CPF/CNPJ: " + Nr_Cpf_Cgc_Cliente + vbCrLf
                                        Ds_Rodape_Confissao_Divida = Ds_Rodape_Confissao_Divida & "" & vbCrLf

                                        ' The configured printer model chooses the output path.
                                        ' The six blocks are always sent in the same order:
                                        ' booklet header, table and footer, then confession
                                        ' header, table and footer. A model not listed in any Case
                                        ' prints nothing, but the method still continues to
                                        ' cleanup.
                                        Select Case Codigo_Modelo_Impressora

                                            Case ModeloImpressora.Pririro

                                                ' This path goes through the ImpressoraFiscal object
                                                ' returned by Construir, and none of its calls have
                                                ' their results checked here.
                                                Dim Acbr As Pririro.Fiscal.ECF.ImpressoraFiscal

                                                Acbr = Pririro.Fiscal.ECF.ImpressoraFiscal.Construir()

                                                ' Rewinds the installment recordset. The printing
                                                ' below reads only the prebuilt strings.
                                                .MoveFirst()

                                                ' Any managerial report still open is closed first,
                                                ' so that AbrirGerencial can start a new one.
                                                If Acbr.OperacaoNaoFiscal.Status.GerencialAberto Then

                                                    Acbr.OperacaoNaoFiscal.Relatorio.Fechar()

                                                End If

                                                Acbr.OperacaoNaoFiscal.AbrirGerencial()
                                                Acbr.OperacaoNaoFiscal.Relatorio.Imprimir(Ds_Extrato)
                                                Acbr.OperacaoNaoFiscal.Relatorio.Imprimir(Str_Parc_Moedas)
                                                Acbr.OperacaoNaoFiscal.Relatorio.Imprimir(Ds_Estoque_Produzido)
                                                ' The paper cut between the two copies goes through
                                                ' the module-level Pririro_FI_AcionaGuilhotinaMFD
                                                ' function, not through the Acbr object. Its result
                                                ' is stored in iRetorno but never checked.
                                                iRetorno = Pririro_FI_AcionaGuilhotinaMFD(0)
                                                Acbr.OperacaoNaoFiscal.Relatorio.Imprimir(Ds_Cabec_Confissao_Divida)
                                                Acbr.OperacaoNaoFiscal.Relatorio.Imprimir(Ds_Cabec_Parc_Moedas_Conf_Divida)
                                                Acbr.OperacaoNaoFiscal.Relatorio.Imprimir(Ds_Rodape_Confissao_Divida)
                                                ' Closing the report ends the document. If an
                                                ' earlier call throws, the report is not closed here
                                                ' and execution jumps to the Catch block.
                                                Acbr.OperacaoNaoFiscal.Relatorio.Fechar()

                                            ' For Daruma, success is 1. iRetorno is overwritten by
                                            ' every call, so only the result of the last text
                                            ' block, and then the result of the close, are
                                            ' checked.
                                            Case ModeloImpressora.Daruma 'Daruma
                                                .MoveFirst()

                                                Dim sRet As String


                                                ' "REL. GERENCIAL" is passed as the name of the
                                                ' managerial report to open.
                                                sRet = "REL. GERENCIAL"
                                                iRetorno = Daruma_ECF_FrameWork.iRGAbrir_ECF_Daruma(sRet)

                                                iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Ds_Extrato)

                                                iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Str_Parc_Moedas)

                                                iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Ds_Estoque_Produzido)

                                                ' The integer 1 is assigned to a String, so the
                                                ' paper-cut call receives the text "1".
                                                sRet = 1
                                                iRetorno = Daruma_ECF_FrameWork.eAcionarGuilhotina_ECF_Daruma(sRet)

                                                iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Ds_Cabec_Confissao_Divida)

                                                iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Ds_Cabec_Parc_Moedas_Conf_Divida)

                                                iRetorno = Daruma_ECF_FrameWork.iRGImprimirTexto_ECF_Daruma(Ds_Rodape_Confissao_Divida)

                                                ' An empty Then branch means success takes no
                                                ' action. Any other value is passed to the
                                                ' framework's own return-message routine.
                                                If iRetorno = 1 Then
                                                Else
                                                    Call Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                End If

                                                'fecha o relatório gerencial
                                                iRetorno = Daruma_ECF_FrameWork.iRGFechar_ECF_Daruma()

                                                ' The result of the close is checked separately, so
                                                ' a failed close is reported even when printing
                                                ' succeeded.
                                                If iRetorno = 1 Then
                                                Else
                                                    Call Daruma_ECF_FrameWork.DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                                                End If

                                            ' Urano and the Elgin Fiscnet standard share one
                                            ' driver. Each command consumes the parameters added
                                            ' before it, which is why every text block is added
                                            ' immediately before its own "ImprimeTexto".
                                            Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet 'Urano
                                                .MoveFirst()

                                                ' Parameters left over from an earlier command are
                                                ' cleared first, so AbreGerencial sees only
                                                ' NomeGerencial.
                                                Call FiscNet_Limpa_Parametros()

                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "NomeGerencial",
                                                                         "REL. GERENCIAL",
                                                                         7)

                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "AbreGerencial")
                                                ' Passing True to the check routine is done for the
                                                ' open, the last print and the close. The
                                                ' intermediate ImprimeTexto calls are not checked
                                                ' individually.
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gerar Carne - DLLG2_IniciaDriver: AbreGerencial", True)

                                                'Imprime Coisas aqui
                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "TextoLivre",
                                                                         Ds_Extrato,
                                                                         7)

                                                ' The header block is printed as free text. This
                                                ' path has no paper cut between the copies.
                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "TextoLivre",
                                                                         Str_Parc_Moedas,
                                                                         7)

                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "TextoLivre",
                                                                         Ds_Estoque_Produzido,
                                                                         7)
                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "TextoLivre",
                                                                         Ds_Cabec_Confissao_Divida,
                                                                         7)
                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "TextoLivre",
                                                                         Ds_Cabec_Parc_Moedas_Conf_Divida,
                                                                         7)
                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")

                                                Call DLLG2_AdicionaParam(iRetorno_FiscNet,
                                                                         "TextoLivre",
                                                                         Ds_Rodape_Confissao_Divida,
                                                                         7)
                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "ImprimeTexto")
                                                ' Only the last ImprimeTexto, the confession footer,
                                                ' is checked here.
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gerar Carne - DLLG2_ExecutaComando: ImprimeTexto", True)

                                                ' EncerraDocumento closes the managerial report
                                                ' opened by AbreGerencial.
                                                Call DLLG2_ExecutaComando(iRetorno_FiscNet, "EncerraDocumento")
                                                Call FiscNet_Verifica_iRetorno_Impressora("Gerar Carne - DLLG2_IniciaDriver: EncerraDocumento", True)

                                            Case ModeloImpressora.Epson 'Epson

                                                ' Rewinds the installment recordset. As in the other
                                                ' branches, only the built strings are used below.
                                                .MoveFirst()

                                                ' Epson reports success as 0, unlike Daruma, Elgin,
                                                ' Sweda and Pririro, which use 1.
                                                iRetorno = EPSON_NaoFiscal_Abrir_Relatorio_Gerencial("1")

                                                If iRetorno = 0 Then
                                                Else
                                                    Epson_Verifica_iRetorno_Impressora("Gera Carne - EPSON_NaoFiscal_Abrir_Relatorio_Gerencial")
                                                End If

                                                ' Each block is sent as one multi-line call. Only
                                                ' the result of the last call, the confession
                                                ' footer, reaches the check below.
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Ds_Extrato)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Str_Parc_Moedas)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Ds_Estoque_Produzido)
                                                ' The paper is cut between the booklet and the
                                                ' confession so the two copies come out separately.
                                                iRetorno = EPSON_Impressora_Cortar_Papel()
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Ds_Cabec_Confissao_Divida)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Ds_Cabec_Parc_Moedas_Conf_Divida)
                                                iRetorno = EPSON_NaoFiscal_Imprimir_LinhaEX(Ds_Rodape_Confissao_Divida)

                                                If iRetorno = 0 Then
                                                Else
                                                    Epson_Verifica_iRetorno_Impressora("GERA CARNE - EPSON_NaoFiscal_Imprimir_LinhaEX")
                                                End If

                                                ' The close result is checked on its own after the
                                                ' text results.
                                                iRetorno = EPSON_NaoFiscal_Fechar_Relatorio_Gerencial(True)

                                                If iRetorno = 0 Then
                                                Else
                                                    Epson_Verifica_iRetorno_Impressora("GERA CARNE - EPSON_NAOFISCAL_FECHAR_RELATORIO_GERENCIAL")
                                                End If

                                            ' The Elgin X5 path uses 1 for success and sends all
                                            ' six blocks with no paper cut between copies.
                                            Case ModeloImpressora.ElginX5 'Elgin

                                                .MoveFirst()

                                                iRetorno = Elgin_AbreRelatorioGerencial()

                                                If iRetorno = 1 Then
                                                Else
                                                    Elgin_Verifica_iRetorno_Impressora("Gera Carne - Elgin_AbreRelatorioGerencial")
                                                End If

                                                ' Only the last iRetorno, from the confession
                                                ' footer, is checked after these six calls.
                                                iRetorno = Elgin_RelatorioGerencial(Ds_Extrato)
                                                iRetorno = Elgin_RelatorioGerencial(Str_Parc_Moedas)
                                                iRetorno = Elgin_RelatorioGerencial(Ds_Estoque_Produzido)
                                                iRetorno = Elgin_RelatorioGerencial(Ds_Cabec_Confissao_Divida)
                                                iRetorno = Elgin_RelatorioGerencial(Ds_Cabec_Parc_Moedas_Conf_Divida)
                                                iRetorno = Elgin_RelatorioGerencial(Ds_Rodape_Confissao_Divida)


                                                If iRetorno = 1 Then
                                                Else
                                                    Elgin_Verifica_iRetorno_Impressora("Gera Carne - Elgin_RelatorioGerencial")
                                                End If

                                                ' Closing the managerial report ends the document.
                                                iRetorno = Elgin_FechaRelatorioGerencial()

                                                If iRetorno = 1 Then
                                                Else
                                                    Call Elgin_Verifica_iRetorno_Impressora("Gera Carne - Elgin_FechaRelatorioGerencial")
                                                End If

                                            ' Sweda also uses 1 for success. It has the same open,
                                            ' six prints, check of the last result, and close
                                            ' sequence, with no paper cut.
                                            Case ModeloImpressora.Sweda 'Sweda

                                                .MoveFirst()

                                                iRetorno = ECF_AbreRelatorioGerencial()

                                                If iRetorno = 1 Then
                                                Else
                                                    Call Sweda_Verifica_iRetorno_Impressora("Gera Carne - ECF_AbreRelatorioGerencial")
                                                End If

                                                ' Each block goes through
                                                ' ECF_UsaRelatorioGerencialMFDTEF in the fixed
                                                ' order. Intermediate results are overwritten before
                                                ' any check.
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Ds_Extrato)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Str_Parc_Moedas)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Ds_Estoque_Produzido)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Ds_Cabec_Confissao_Divida)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Ds_Cabec_Parc_Moedas_Conf_Divida)
                                                iRetorno = ECF_UsaRelatorioGerencialMFDTEF(Ds_Rodape_Confissao_Divida)

                                                If iRetorno = 1 Then
                                                Else
                                                    Call Sweda_Verifica_iRetorno_Impressora("Gera Carne - ECF_UsaRelatorioGerencialMFDTEF")
                                                End If

                                                ' The close result is checked separately from the
                                                ' printing.
                                                iRetorno = ECF_FechaRelatorioGerencial()

                                                If iRetorno = 1 Then
                                                Else
                                                    Call Sweda_Verifica_iRetorno_Impressora("Gera Carne - ECF_FechaRelatorioGerencial")
                                                End If

                                            ' For these document models nothing built above is
                                            ' sent to a printer. Instead, the print-settings form
                                            ' is opened and a report layout filtered to the entry
                                            ' is rendered.
                                            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                                Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

                                                ' frm_Chamou tells the shared print-settings form
                                                ' and report code which caller is active.
                                                frm_Chamou = "frm_Carne"

                                                ' Cod_Lancamento was overwritten with the confirmed
                                                ' row's code, so a numeric value makes the filter
                                                ' select that entry. The PDV filter is used only
                                                ' when that code is not numeric.
                                                If IsNumeric(Cod_Lancamento) Then
                                                    Ds_Formula_Relatorio = "{SEL_PDV_GERAR_CARNE.CD_LANCAMENTO} = " & Cod_Lancamento
                                                ElseIf IsNumeric(frm_Principal.st_PDV.Text) Then
                                                    Ds_Formula_Relatorio = "{SEL_PDV_GERAR_CARNE.CD_PDV} = " & frm_Principal.st_PDV.Text
                                                End If

                                                ' The layout rel_Carne_PDV.lay is rendered using the
                                                ' filter held in the module-level
                                                ' Ds_Formula_Relatorio.
                                                Call Centra_Relatorio("rel_Carne_PDV.lay", "Carnê.", "Carnê", True, 0)

                                            ' The USB Pririro path uses 1 for success and cuts the
                                            ' paper between the two copies, like the object-based
                                            ' Pririro path.
                                            Case ModeloImpressora.PririroUsb 'Pririro Não fiscal e fiscal

                                                .MoveFirst()

                                                Dim RelGer As String = "0"
                                                ' The managerial report name is translated into the
                                                ' value that the Pririro open call expects.
                                                RelGer = Get_Relatorio("REL. GERENCIAL")

                                                ' The report is opened with the translated value. A
                                                ' failure is reported with False as the second
                                                ' argument and does not stop the printing that
                                                ' follows.
                                                iRetorno = Pririro_FI_AbreRelatorioGerencialMFD(RelGer)

                                                If iRetorno = 1 Then
                                                Else
                                                    Call Pririro_Verifica_iRetorno_Impressora("Gera Carne - Pririro_FI_AbreRelatorioGerencialMFD", False)
                                                End If

                                                iRetorno = Pririro_FI_RelatorioGerencial(Ds_Extrato)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Str_Parc_Moedas)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Ds_Estoque_Produzido)
                                                ' The cut result is overwritten by the next print
                                                ' before any check.
                                                iRetorno = Pririro_FI_AcionaGuilhotinaMFD(0)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Ds_Cabec_Confissao_Divida)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Ds_Cabec_Parc_Moedas_Conf_Divida)
                                                iRetorno = Pririro_FI_RelatorioGerencial(Ds_Rodape_Confissao_Divida)

                                                ' Only the confession footer's result is checked
                                                ' after the six prints.
                                                If iRetorno = 1 Then
                                                Else
                                                    Call Pririro_Verifica_iRetorno_Impressora("Gera Carne - Pririro_FI_RelatorioGerencial", False)
                                                End If

                                                ' The close result is checked separately.
                                                iRetorno = Pririro_FI_FechaRelatorioGerencial()

                                                If iRetorno = 1 Then
                                                Else
                                                    Call Pririro_Verifica_iRetorno_Impressora("Gera Carne - Pririro_FI_FechaRelatorioGerencial", False)
                                                End If

                                        End Select

                                    End If

                                End With

                            End If

                            ' After the inner With ends, the dot again refers to the entry
                            ' recordset, so this advances to the next entry whether or not the
                            ' current one was printed.
                            .MoveNext()

                        Loop


                    ElseIf IsNumeric(Cod_Lancamento) Or Trim(Cod_Lancamento) = "" Then

                        ' Reached only when the query returned no rows and the code was numeric or
                        ' blank. A blank code here means the PDV query found nothing.
                        MsgBox("Lançamento não Localizado no Contas a Receber." & vbCrLf & "Não é possivel realizar a Emissão do Carnê!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        'MOSTRA MSG DE CODIGO INVALIDO SE DIGITOU UM CODIGO NÃO EXISTENTE
                        Cod_Lancamento = ""
                        ' Clears the local values after the not-found message.
                        Nr_Cpf_Cgc_Cliente = ""

                    End If

                End If

            End With

            ' Both recordsets are closed only if open, then released. This happens only on the
            ' normal path; the Catch block does not close them.
            If Rst_Financeiro_TAR.State = 1 Then Rst_Financeiro_TAR.Close()
            Rst_Financeiro_TAR = Nothing

            If Rst_Financeiro_Carne.State = 1 Then Rst_Financeiro_Carne.Close()
            Rst_Financeiro_Carne = Nothing

            ' Runs after every call that does not throw, even when nothing was found, nothing was
            ' confirmed, or the printer model had no Case.
            Call frm_Principal.Grava_Demais_Documentos("RG", "", "", False, "", "", "", "")

            ' Both labels are reset only on success. After an exception they keep the "AGUARDE..."
            ' message.
            frm_Principal.st_Status.Text = "Pronto."
            frm_Principal.lbl_Produto.Text = "Pronto."

        Catch ex As Exception

            ' Every failure, including a DBNull conversion, a bad date in CDate or a driver
            ' exception, is reported with the current method's name. Any printing already sent
            ' stays on paper.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)

        End Try

    End Sub


End Module
