' Writes a pipe-delimited text file of invoice records for every row of the dgv_Nota grid, reading
' each note's data from the database through ADO recordsets on CnBanco. Gerar_arquivo_NFP first
' writes a type-10 header from the company and the date text boxes. For each row it writes a
' type-20 line, and for notes whose CD_STATUS is 2 also type-30 product lines and one type-40, 50
' and 60 line each, then ends with a type-90 trailer of counts. Rows whose DS_ORIGEM is NFV read
' the faturamento views and tables keyed by CD_LANCAMENTO, and all other rows read the
' outras-notas views and emitidas tables keyed by CD_NOTA. The recordsets and counters are locals
' reused across rows, so each query closes its recordset before reopening it, and each counter
' must move with the lines of its type.
Imports System.Reflection

Partial Public Class frm_Exportar_Nota_Paulista
    Inherits System.Windows.Forms.Form

#Region "Geração Arquivo TXT"
    ''' <summary>
    ''' Caminho is the full output path. The whole export runs in one pass over the grid, and every
    ''' return path closes the writer: the normal end, the Catch, and the early Exit Sub when a
    ''' service note's emitter has no IM.
    ''' </summary>
    Private Sub Gerar_arquivo_NFP(ByVal Caminho As String)
        ' Append is False, so an existing file at Caminho is overwritten. Encoding.UTF8 makes
        ' StreamWriter put a byte-order mark before the first line. The writer is created before
        ' the Try, so an exception from opening the path reaches the caller instead of
        ' Trata_Erros.
        Dim objStreamWriter As New System.IO.StreamWriter(Caminho, False, System.Text.Encoding.UTF8)

        Try
            ' Busca holds each SQL text only until its Open call and is cleared right after, so a
            ' stale query never carries over to the next lookup.
            Dim Busca As String = String.Empty

            Dim vEmpresa, CD_LANCAMENTO As Integer
            Dim NR_CNPJCPF_Empresa As String = String.Empty
            Dim vLinha As String = String.Empty
            ' Exportado keeps the header's CD_STATUS for the current note. Only the value 2 leads
            ' to the type-30 to 60 records being written, and the same test decides "I" or "C" in
            ' the type-20 line.
            Dim Exportado As Integer

            ' These five counters count the lines written per record type, and the type-90 trailer
            ' prints them. Each counter is incremented right next to the WriteLine of its own
            ' record, so adding or skipping a line of some type means changing its counter at the
            ' same place.
            Dim contador_registro_20 = 0
            Dim contador_registro_30 = 0
            Dim contador_registro_40 = 0
            Dim contador_registro_50 = 0
            Dim contador_registro_60 = 0

            ' TP_PRODUTO receives the DS_NATUREZA chosen for each note. It is reset before every
            ' lookup so that a previous note's text cannot leak into the next type-20 line.
            Dim TP_PRODUTO As String = String.Empty

            ' Every recordset here uses a client-side cursor. That makes RecordCount return the
            ' real number of rows, which the code tests against zero before MoveFirst; with a
            ' server-side cursor RecordCount can be -1. Only the connection and cursor location
            ' are set now, and each Open below supplies its own query.
            Dim Rst As New ADODB.Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Natureza As New ADODB.Recordset
            With Rst_Natureza
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_CFOP As New ADODB.Recordset
            Dim DS_CFOP As String = String.Empty

            With Rst_CFOP
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Produtos As New ADODB.Recordset
            With Rst_Produtos
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Total As New ADODB.Recordset
            With Rst_Total
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Transporte As New ADODB.Recordset
            With Rst_Transporte
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Financeiro As New ADODB.Recordset
            With Rst_Financeiro
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim DS_Parcelas As String = String.Empty

            Dim Rst_Emitente As New ADODB.Recordset
            With Rst_Emitente
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Destinatario As New ADODB.Recordset
            With Rst_Destinatario
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim Rst_Mensagens As New ADODB.Recordset
            With Rst_Mensagens
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' Observacao and Mensagem are cleared for each status-2 note before being rebuilt from
            ' that note's observation and messages.
            Dim Observacao As String = String.Empty
            Dim Mensagem As String = String.Empty

            ' Val turns the company text into a number and stops at the first non-numeric
            ' character, so "12a" gives 12 and empty text gives 0. vEmpresa is the CD_ENTIDADE of
            ' that company, and the second lookup reads that entity's NR_CPFCNPJ for the header.
            vEmpresa = Busca_Campo_Tabela("frm_Exportar_NotaPaulista", "CD_ENTIDADE", "TBL_EMPRESAS", "CD_EMPRESA = " & Val(txt_Empresa.Text), "")
            NR_CNPJCPF_Empresa = Busca_Campo_Tabela("frm_Exportar_NotaPaulista", "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & vEmpresa, "")

            ' The type-10 header holds the fixed "1,00", the company document, then the start and
            ' end dates exactly as typed in the text boxes. There is no pipe after the final date.
            vLinha = "10|"
            vLinha = vLinha & "1,00" & "|"
            ' The nested Replace calls remove dots, slashes and hyphens, so "12.345/6-7" is
            ' written as "1234567".
            vLinha = vLinha & Replace(Replace(Replace(NR_CNPJCPF_Empresa, ".", ""), "/", ""), "-", "") & "|"
            vLinha = vLinha & txt_DtInicial.Text & "|"
            vLinha = vLinha & txt_DtFinal.Text

            objStreamWriter.WriteLine(vLinha)

            ' Every grid row is exported, whether it is selected or not. The CD_LANCAMENTO cell
            ' supplies the key, which is used as CD_LANCAMENTO in the NFV branch and as CD_NOTA in
            ' the other branch.
            For i As Integer = 0 To dgv_Nota.RowCount - 1
                CD_LANCAMENTO = dgv_Nota.Rows(i).Cells("CD_LANCAMENTO").Value

                ' Trim lets " NFV " count as NFV. Any other origin text, including an empty cell,
                ' takes the Else branch with the outras-notas sources.
                If Trim(dgv_Nota.Rows(i).Cells("DS_ORIGEM").Value) = "NFV" Then
                    ' State 1 is adStateOpen. An open ADO recordset must be closed before Open is
                    ' called on it again, so every reuse below starts with this check.
                    If Rst.State = 1 Then Rst.Close()
                    Busca = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_CABECALHO WHERE CD_LANCAMENTO = " & CD_LANCAMENTO

                    ' If the view returns no row for this key, the Fields reads below raise an ADO
                    ' error. The Catch then ends the export, and the file keeps only the lines
                    ' written so far.
                    Rst.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    Busca = String.Empty

                    'CABECALHO DA NOTA
                    vLinha = "20|"
                    ' Status 2 writes "I" followed by an empty reason field. Any other status
                    ' writes "C" followed by DS_MOTIVO_CANCELAMENTO, or by an empty field when
                    ' that column is null.
                    If Rst.Fields("CD_STATUS").Value = 2 Then
                        vLinha = vLinha & "I|"
                    Else
                        vLinha = vLinha & "C|"
                    End If

                    If Rst.Fields("CD_STATUS").Value = 2 Then
                        vLinha = vLinha & "|"
                    Else
                        If Not IsDBNull(Rst.Fields("DS_MOTIVO_CANCELAMENTO").Value) Then
                            vLinha = vLinha & Rst.Fields("DS_MOTIVO_CANCELAMENTO").Value & "|"
                        Else
                            vLinha = vLinha & "|"
                        End If
                    End If

                    Exportado = Rst.Fields("CD_STATUS").Value

                    TP_PRODUTO = String.Empty
                    If Rst_Natureza.State = 1 Then Rst_Natureza.Close()
                    ' Grouping by CFOP and nature and sorting by row count puts the most frequent
                    ' pair first, and only the first row's DS_NATUREZA is used. For example, three
                    ' items sharing one pair and one item with another pair give the three-item
                    ' pair. Ties have no defined order.
                    Busca = "SELECT DS_NATUREZA FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO & " GROUP BY DS_CFOP, DS_NATUREZA ORDER BY COUNT(DS_NATUREZA) DESC"
                    Rst_Natureza.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    Busca = String.Empty

                    ' When the note has no item rows, the same ranking is read from the services
                    ' table instead. If that table also has no rows, the field read below fails
                    ' and the Catch ends the export.
                    If Rst_Natureza.RecordCount <= 0 Then
                        If Rst_Natureza.State = 1 Then Rst_Natureza.Close()
                        Busca = "SELECT DS_NATUREZA FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO & " GROUP BY DS_CFOP, DS_NATUREZA ORDER BY COUNT(DS_NATUREZA) DESC"
                        Rst_Natureza.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty
                    End If

                    ' Mid keeps at most the first 60 characters. The non-blank cleanup then trims
                    ' the text, collapses runs of spaces to one, removes pipes so they cannot
                    ' split the field, and passes the result through TirarAcento.
                    TP_PRODUTO = Mid(Rst_Natureza.Fields("DS_NATUREZA").Value, 1, 60)

                    If Trim(TP_PRODUTO) <> "" Then
                        TP_PRODUTO = Trim(System.Text.RegularExpressions.Regex.Replace(TP_PRODUTO, " +", " "))
                        TP_PRODUTO = Replace(TP_PRODUTO, "|", "")
                        TP_PRODUTO = TirarAcento(TP_PRODUTO)
                    End If

                    ' Mid caps the field at 60 characters again after the cleanup. serie and nNF
                    ' follow it, written with default string conversion.
                    vLinha = vLinha & Mid(TP_PRODUTO, 1, 60) & "|"
                    vLinha = vLinha & Rst.Fields("serie").Value & "|"
                    vLinha = vLinha & Rst.Fields("nNF").Value & "|"
                    ' CDate converts dEmi, and the format writes day and month first with zero
                    ' padding and the hours in 24-hour form. For example, 5 March at 2:07:09 pm is
                    ' written as 05/03, then the year, then 14:07:09.
                    vLinha = vLinha & Format(CDate(Rst.Fields("dEmi").Value), "dd/MM/yyyy HH:mm:ss") & "|"

                    ' dSaiEnt is optional. Any value that IsDate rejects, including null, leaves
                    ' the field empty while keeping its pipe.
                    If IsDate(Rst.Fields("dSaiEnt").Value) Then
                        vLinha = vLinha & Format(CDate(Rst.Fields("dSaiEnt").Value), "dd/MM/yyyy HH:mm:ss") & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If

                    vLinha = vLinha & Rst.Fields("tpNF").Value & "|"

                    DS_CFOP = String.Empty
                    If Rst_CFOP.State = 1 Then Rst_CFOP.Close()
                    ' The CFOP uses the same most-frequent ranking as the nature, but groups by
                    ' DS_CFOP alone, and it falls back to the services table in the same way.
                    Busca = "SELECT DS_CFOP FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO & " GROUP BY DS_CFOP ORDER BY COUNT(DS_CFOP) DESC"
                    Rst_CFOP.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                    Busca = String.Empty

                    If Rst_CFOP.RecordCount <= 0 Then
                        If Rst_CFOP.State = 1 Then Rst_CFOP.Close()
                        Busca = "SELECT DS_CFOP FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO & " GROUP BY DS_CFOP ORDER BY COUNT(DS_CFOP) DESC"
                        Rst_CFOP.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty
                    End If

                    ' The CFOP is cut to 60 characters, its spaces are collapsed and trimmed, and
                    ' its dots and pipes are removed, so "5.102" is written as "5102". Unlike the
                    ' nature, it gets no blank test and no TirarAcento.
                    DS_CFOP = Mid(Rst_CFOP.Fields("DS_CFOP").Value, 1, 60)
                    DS_CFOP = Trim(System.Text.RegularExpressions.Regex.Replace(DS_CFOP, " +", " "))

                    DS_CFOP = Replace(DS_CFOP, ".", "")
                    DS_CFOP = Replace(DS_CFOP, "|", "")

                    ' The value is already copied into DS_CFOP, so the rows are released here, and
                    ' the next note reopens the recordset.
                    Rst_CFOP.Close()

                    vLinha = vLinha & DS_CFOP & "|"

                    If Rst_Emitente.State = 1 Then Rst_Emitente.Close()
                    Busca = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_EMITENTE WHERE CD_LANCAMENTO = " & CD_LANCAMENTO

                    Rst_Emitente.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                    Busca = String.Empty

                    ' The emitter's IEST is written with slashes, hyphens and dots removed. A null
                    ' value gives an empty field.
                    If Not IsDBNull(Rst_Emitente.Fields("IEST").Value) Then
                        Dim TextoTemp As String = Replace(Rst_Emitente.Fields("IEST").Value, "/", "")
                        TextoTemp = Replace(TextoTemp, "-", "")
                        TextoTemp = Replace(TextoTemp, ".", "")
                        vLinha = vLinha & TextoTemp & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If

                    ' The IM field is filled only when the note has rows in
                    ' SEL_NFE_FATURAMENTO_SERVICOS. If IM is then null, the user gets a warning
                    ' and the writer is closed before Exit Sub. No trailer is written, so the file
                    ' holds only the lines before this note. An IM that is empty but not null
                    ' gives an empty field.
                    If Busca_Count("SEL_NFE_FATURAMENTO_SERVICOS", "CD_LANCAMENTO = " & CD_LANCAMENTO) > 0 Then
                        If IsDBNull(Rst_Emitente.Fields("IM").Value) Then
                            MsgBox("Número da Inscrição Municipal não informada no Cadastro do Emitente!" & vbNewLine &
                                   "Verifique o Cadastro do Emitente.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objStreamWriter.Close()
                            Exit Sub
                        Else
                            If Len(Rst_Emitente.Fields("IM").Value) > 0 Then
                                vLinha = vLinha & Rst_Emitente.Fields("IM").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If
                        End If
                    Else
                        vLinha = vLinha & "|"
                    End If

                    If Rst_Destinatario.State = 1 Then Rst_Destinatario.Close()
                    Busca = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_DESTINATARIO WHERE CD_LANCAMENTO = " & CD_LANCAMENTO

                    Rst_Destinatario.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                    Busca = String.Empty

                    ' The recipient's CNPJ is stripped of dots, slashes and hyphens before the UF
                    ' test. When UF is "EX", an empty field is written in its place.
                    Dim TextoTemp1 As String = Replace(Rst_Destinatario.Fields("CNPJ").Value, ".", "")
                    TextoTemp1 = Replace(TextoTemp1, "/", "")
                    TextoTemp1 = Replace(TextoTemp1, "-", "")

                    If Rst_Destinatario.Fields("UF").Value <> "EX" Then
                        vLinha = vLinha & TextoTemp1 & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If
                    ' Name, street, number, complement, district, city and country are each cut to
                    ' 60 characters. In this block only xCpl and fone are checked for null.
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xNome").Value, 1, 60) & "|"
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xLgr").Value, 1, 60) & "|"
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("nro").Value, 1, 60) & "|"
                    If Not IsDBNull(Rst_Destinatario.Fields("xCpl").Value) Then
                        vLinha = vLinha & Mid(Rst_Destinatario.Fields("xCpl").Value, 1, 60) & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xBairro").Value, 1, 60) & "|"

                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xMun").Value, 1, 60) & "|"

                    ' UF keeps two characters. The CEP loses its hyphen, so "01234-567" is written
                    ' as "01234567".
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("UF").Value, 1, 2) & "|"

                    vLinha = vLinha & Replace(Rst_Destinatario.Fields("CEP").Value, "-", "") & "|"
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xPais").Value, 1, 60) & "|"
                    If Not IsDBNull(Rst_Destinatario.Fields("fone").Value) Then
                        vLinha = vLinha & Replace(Rst_Destinatario.Fields("fone").Value, "-", "") & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If

                    ' IE is the last field of the type-20 line. It is stripped of slashes, hyphens
                    ' and dots, and no pipe follows it.
                    Dim TextoTemp2 As String = Replace(Rst_Destinatario.Fields("IE").Value, "/", "")
                    TextoTemp2 = Replace(TextoTemp2, "-", "")
                    TextoTemp2 = Replace(TextoTemp2, ".", "")
                    vLinha = vLinha & TextoTemp2

                    Rst_Destinatario.Close()

                    ' The type-20 counter and WriteLine run for every note, whatever its status.
                    ' On a run that finishes, the type-20 count therefore equals the number of
                    ' grid rows.
                    contador_registro_20 += 1

                    objStreamWriter.WriteLine(vLinha)

                    ' Only status-2 notes get detail records. For any other status, the type-20
                    ' line is the note's only output.
                    If Exportado = 2 Then
                        'registro 30
                        If Rst_Produtos.State = 1 Then Rst_Produtos.Close()
                        ' Each product row becomes one type-30 line. The columns are listed in the
                        ' order they are written.
                        Busca = "SELECT cProd, xProd, NCM, uCom, qCom, vUnCom, vProd, orig, CST, pICMS, pIPI, vIPI FROM DBO.SEL_NFE_FATURAMENTO_PRODUTOS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO

                        Rst_Produtos.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                        Busca = String.Empty

                        ' The client-side cursor makes this zero test reliable. A note with no
                        ' products writes no type-30 line and adds nothing to its counter.
                        If Rst_Produtos.RecordCount > 0 Then
                            Rst_Produtos.MoveFirst()

                            While Not Rst_Produtos.EOF
                                vLinha = "30|"
                                vLinha = vLinha & Rst_Produtos.Fields("cProd").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("xProd").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("NCM").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("uCom").Value & "|"
                                ' qCom and vUnCom are forced to four decimals, so 2.5 becomes
                                ' 2.5000, using the decimal separator of the current culture.
                                ' vProd, pICMS, pIPI and vIPI use default conversion, so their
                                ' text follows the stored value and the culture.
                                vLinha = vLinha & Format(CDbl(Rst_Produtos.Fields("qCom").Value), "0.0000") & "|"
                                vLinha = vLinha & Format(CDbl(Rst_Produtos.Fields("vUnCom").Value), "0.0000") & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("vProd").Value & "|"
                                ' orig and CST are joined with no separator into a single field,
                                ' so "0" and "00" give "000".
                                vLinha = vLinha & Rst_Produtos.Fields("orig").Value & Rst_Produtos.Fields("CST").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("pICMS").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("pIPI").Value & "|"
                                ' vIPI ends the type-30 line, and no pipe follows it.
                                vLinha = vLinha & Rst_Produtos.Fields("vIPI").Value

                                contador_registro_30 += 1

                                objStreamWriter.WriteLine(vLinha)

                                Rst_Produtos.MoveNext()
                            End While
                        End If

                        'registro 40 totais produtos
                        If Rst_Total.State = 1 Then Rst_Total.Close()
                        ' Only the first row of the totals view is used. If the view returns
                        ' nothing, neither the type-40 line nor its count is written.
                        Busca = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_TOTAIS_PRODUTOS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO
                        Rst_Total.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Total.RecordCount > 0 Then
                            Rst_Total.MoveFirst()

                            vLinha = "40|"
                            vLinha = vLinha & Rst_Total.Fields("vBC").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vICMS").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vBCST").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vST").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vProd").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vFrete").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vSeg").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vDesc").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vIPI").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vOutro").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vNF").Value & "|"
                            ' These three appends follow the pipe after vNF and add three empty
                            ' fields, so the line ends with four pipes in a row.
                            vLinha = vLinha & "|"
                            vLinha = vLinha & "|"
                            vLinha = vLinha & "|"

                            contador_registro_40 += 1

                            objStreamWriter.WriteLine(vLinha)

                        End If

                        'registro 50 informacoes sobre o transporte
                        If Rst_Transporte.State = 1 Then Rst_Transporte.Close()
                        ' The type-50 line is built from the first transport row only, and only
                        ' when such a row exists. Every field except modFrete and the weights is
                        ' written as an empty field when it is null.
                        Busca = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_TRANSPORTE WHERE CD_LANCAMENTO = " & CD_LANCAMENTO
                        Rst_Transporte.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Transporte.RecordCount > 0 Then
                            Rst_Transporte.MoveFirst()

                            vLinha = "50|"

                            ' modFrete is appended without a null check, unlike the fields after
                            ' it.
                            vLinha = vLinha & Rst_Transporte.Fields("modFrete").Value & "|"

                            ' The carrier CNPJ loses its dots, slashes and hyphens, the same
                            ' cleanup used for the recipient.
                            If Not IsDBNull(Rst_Transporte.Fields("CNPJ").Value) Then
                                Dim TextoTemp3 As String = Replace(Rst_Transporte.Fields("CNPJ").Value, ".", "")
                                TextoTemp3 = Replace(TextoTemp3, "/", "")
                                TextoTemp3 = Replace(TextoTemp3, "-", "")

                                vLinha = vLinha & TextoTemp3 & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("xNome").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("xNome").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("IE").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("IE").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("xEnder").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("xEnder").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("xMun").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("xMun").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("UF").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("UF").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("placa_veiculo").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("placa_veiculo").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("uf_veiculo").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("uf_veiculo").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("qVol").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("qVol").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("esp").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("esp").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("marca").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("marca").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("nVol").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("nVol").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            ' The net weight is written only when it is numeric and above zero. A
                            ' zero, null or non-numeric pesoL leaves an empty field.
                            If IsNumeric(Rst_Transporte.Fields("pesoL").Value) AndAlso CDbl(Rst_Transporte.Fields("pesoL").Value) > 0 Then
                                vLinha = vLinha & Rst_Transporte.Fields("pesoL").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            ' When pesoB is not a positive number, nothing at all is appended, so
                            ' the line ends with the pipe that follows the net weight.
                            If IsNumeric(Rst_Transporte.Fields("pesoB").Value) AndAlso CDbl(Rst_Transporte.Fields("pesoB").Value) > 0 Then
                                ' Gross weight is the last field of record 50, so no pipe follows it.
                                vLinha = vLinha & Rst_Transporte.Fields("pesoB").Value
                            End If

                            contador_registro_50 += 1

                            objStreamWriter.WriteLine(vLinha)

                        End If

                        'registro 60 informacoes sobre cobranca
                        DS_Parcelas = String.Empty

                        ' The installments are gathered into one field. Each row contributes "Nro:
                        ' ", nDup, " Venc.: ", dVenc, " Valor: " and vDup. A note with no
                        ' installment rows leaves the field empty.
                        If Rst_Financeiro.State = 1 Then Rst_Financeiro.Close()
                        Busca = "SELECT * FROM DBO.SEL_NFE_FATURAMENTO_PARCELAS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO
                        Rst_Financeiro.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Financeiro.RecordCount > 0 Then
                            Rst_Financeiro.MoveFirst()

                            While Not Rst_Financeiro.EOF
                                DS_Parcelas = Trim(DS_Parcelas) & "Nro: " & Rst_Financeiro.Fields("nDup").Value & " Venc.: " & Rst_Financeiro.Fields("dVenc").Value & " Valor: " & Rst_Financeiro.Fields("vDup").Value & " "
                                Rst_Financeiro.MoveNext()
                            End While
                        End If

                        Mensagem = String.Empty
                        Observacao = String.Empty

                        ' Each DS_MENSAGEM is appended after a single space, so the text always
                        ' starts with a space before the cleanup below.
                        If Rst_Mensagens.State = 1 Then Rst_Mensagens.Close()
                        Busca = "SELECT DS_MENSAGEM FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS WHERE CD_LANCAMENTO = " & CD_LANCAMENTO
                        Rst_Mensagens.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Mensagens.RecordCount > 0 Then
                            Rst_Mensagens.MoveFirst()

                            While Not Rst_Mensagens.EOF
                                Mensagem &= " " & Rst_Mensagens.Fields("DS_MENSAGEM").Value
                                Rst_Mensagens.MoveNext()
                            End While

                            ' Observacao was cleared just above, so this test depends on Mensagem
                            ' alone. When there is text, runs of spaces collapse to one and the
                            ' text is trimmed. Line breaks become spaces and semicolons become
                            ' hyphens.
                            If Trim(Observacao) <> "" Or Trim(Mensagem) <> "" Then

                                Mensagem = Trim(System.Text.RegularExpressions.Regex.Replace(Mensagem, " +", " "))
                                Mensagem = Replace(Mensagem, vbNewLine, " ")
                                Mensagem = Replace(Mensagem, ";", "-")
                            End If
                        End If

                        ' Close runs even when no message matched, and in that case Mensagem stays
                        ' empty.
                        Rst_Mensagens.Close()

                        ' The note's DS_OBS gets the same space, line-break and semicolon cleanup
                        ' as the messages.
                        Observacao = Busca_Campo_Tabela("frm_Exportar_NotaPaulista", "DS_OBS", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & CD_LANCAMENTO, "")
                        Observacao = Trim(System.Text.RegularExpressions.Regex.Replace(Observacao, " +", " "))
                        Observacao = Replace(Observacao, vbNewLine, " ")
                        Observacao = Replace(Observacao, ";", "-")

                        ' A type-60 line is written for every status-2 note, even when the
                        ' installments, messages and observation are all empty, which gives
                        ' "60||". Messages are cut to 256 characters. The observation, cut to
                        ' 5000, is the last field and has no pipe after it.
                        vLinha = "60|"
                        vLinha = vLinha & DS_Parcelas & "|"
                        vLinha = vLinha & Mid(Mensagem, 1, 256) & "|"
                        If Trim(Observacao) <> "" Then
                            vLinha = vLinha & Mid(Observacao, 1, 5000)
                        End If

                        contador_registro_60 += 1

                        objStreamWriter.WriteLine(vLinha)

                    End If 'fim do  If Exportado = 2

                    ' Only rows handled in the NFV branch are deselected here. Rows handled by the
                    ' Else branch keep their selection.
                    dgv_Nota.Rows(i).Selected = False

                Else 'trata as outras notas
                    ' This branch writes the same record layout as the NFV branch. Its sources are
                    ' the outras-notas views and the TBL_NOTAS_EMITIDAS tables, all filtered by
                    ' CD_NOTA.
                    If Rst.State = 1 Then Rst.Close()

                    Busca = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_CABECALHO WHERE CD_NOTA = " & CD_LANCAMENTO

                    Rst.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                    Busca = String.Empty

                    'CABECALHO DA NOTA
                    vLinha = "20|"
                    ' The status handling matches the NFV branch: "I" with an empty reason for
                    ' status 2, otherwise "C" with the cancellation reason or an empty field.
                    If Rst.Fields("CD_STATUS").Value = 2 Then
                        vLinha = vLinha & "I|"
                    Else
                        vLinha = vLinha & "C|"
                    End If

                    If Rst.Fields("CD_STATUS").Value = 2 Then
                        vLinha = vLinha & "|"
                    Else
                        If Not IsDBNull(Rst.Fields("DS_MOTIVO_CANCELAMENTO").Value) Then
                            vLinha = vLinha & Rst.Fields("DS_MOTIVO_CANCELAMENTO").Value & "|"
                        Else
                            vLinha = vLinha & "|"
                        End If
                    End If

                    Exportado = Rst.Fields("CD_STATUS").Value

                    TP_PRODUTO = String.Empty
                    If Rst_Natureza.State = 1 Then Rst_Natureza.Close()
                    ' The nature ranking here reads only TBL_NOTAS_EMITIDAS_ITENS and has no
                    ' second table to try. A note without items makes the field read fail, and the
                    ' Catch ends the export.
                    Busca = "SELECT DS_NATUREZA FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & CD_LANCAMENTO & " GROUP BY DS_CFOP, DS_NATUREZA ORDER BY COUNT(DS_NATUREZA) DESC"
                    Rst_Natureza.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    Busca = String.Empty

                    ' Here the cleanup runs without a blank test, and the recordset is closed as
                    ' soon as the text is copied.
                    TP_PRODUTO = Mid(Rst_Natureza.Fields("DS_NATUREZA").Value, 1, 60)
                    TP_PRODUTO = Trim(System.Text.RegularExpressions.Regex.Replace(TP_PRODUTO, " +", " "))
                    TP_PRODUTO = Replace(TP_PRODUTO, "|", "")
                    TP_PRODUTO = TirarAcento(TP_PRODUTO)

                    Rst_Natureza.Close()

                    vLinha = vLinha & Mid(TP_PRODUTO, 1, 60) & "|"
                    vLinha = vLinha & Rst.Fields("serie").Value & "|"
                    vLinha = vLinha & Rst.Fields("nNF").Value & "|"
                    vLinha = vLinha & Format(CDate(Rst.Fields("dEmi").Value), "dd/MM/yyyy HH:mm:ss") & "|"

                    If IsDate(Rst.Fields("dSaiEnt").Value) Then
                        vLinha = vLinha & Format(CDate(Rst.Fields("dSaiEnt").Value), "dd/MM/yyyy HH:mm:ss") & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If

                    vLinha = vLinha & Rst.Fields("tpNF").Value & "|"

                    DS_CFOP = String.Empty
                    If Rst_CFOP.State = 1 Then Rst_CFOP.Close()
                    ' The CFOP uses the same ranking over TBL_NOTAS_EMITIDAS_ITENS, with no
                    ' fallback, followed by the same truncation and removal of dots and pipes.
                    Busca = "SELECT DS_CFOP FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & CD_LANCAMENTO & " GROUP BY DS_CFOP ORDER BY COUNT(DS_CFOP) DESC"
                    Rst_CFOP.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    Busca = String.Empty

                    DS_CFOP = Mid(Rst_CFOP.Fields("DS_CFOP").Value, 1, 60)
                    DS_CFOP = Trim(System.Text.RegularExpressions.Regex.Replace(DS_CFOP, " +", " "))
                    DS_CFOP = Replace(DS_CFOP, ".", "")
                    DS_CFOP = Replace(DS_CFOP, "|", "")

                    Rst_CFOP.Close()

                    vLinha = vLinha & DS_CFOP & "|"

                    If Rst_Emitente.State = 1 Then Rst_Emitente.Close()
                    Busca = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_EMITENTE WHERE CD_NOTA = " & CD_LANCAMENTO

                    Rst_Emitente.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                    Busca = String.Empty

                    ' The emitter's IEST comes from the outras-notas emitter view and gets the
                    ' same cleanup as in the NFV branch.
                    If Not IsDBNull(Rst_Emitente.Fields("IEST").Value) Then
                        Dim TextoTemp As String = Replace(Rst_Emitente.Fields("IEST").Value, "/", "")
                        TextoTemp = Replace(TextoTemp, "-", "")
                        TextoTemp = Replace(TextoTemp, ".", "")
                        vLinha = vLinha & TextoTemp & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If

                    ' The IM field is always written empty for these notes, and no services check
                    ' is made.
                    vLinha = vLinha & "|"

                    If Rst_Destinatario.State = 1 Then Rst_Destinatario.Close()
                    Busca = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_DESTINATARIO WHERE CD_NOTA = " & CD_LANCAMENTO

                    Rst_Destinatario.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                    Busca = String.Empty

                    ' The recipient fields follow the NFV branch rules: CNPJ blank when UF is
                    ' "EX", text cut to 60 characters, and UF cut to two.
                    Dim TextoTemp1 As String = Replace(Rst_Destinatario.Fields("CNPJ").Value, ".", "")
                    TextoTemp1 = Replace(TextoTemp1, "/", "")
                    TextoTemp1 = Replace(TextoTemp1, "-", "")

                    If Rst_Destinatario.Fields("UF").Value <> "EX" Then
                        vLinha = vLinha & TextoTemp1 & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xNome").Value, 1, 60) & "|"
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xLgr").Value, 1, 60) & "|"
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("nro").Value, 1, 60) & "|"
                    If Not IsDBNull(Rst_Destinatario.Fields("xCpl").Value) Then
                        vLinha = vLinha & Mid(Rst_Destinatario.Fields("xCpl").Value, 1, 60) & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xBairro").Value, 1, 60) & "|"

                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xMun").Value, 1, 60) & "|"

                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("UF").Value, 1, 2) & "|"

                    vLinha = vLinha & Replace(Rst_Destinatario.Fields("CEP").Value, "-", "") & "|"
                    vLinha = vLinha & Mid(Rst_Destinatario.Fields("xPais").Value, 1, 60) & "|"
                    If Not IsDBNull(Rst_Destinatario.Fields("fone").Value) Then
                        vLinha = vLinha & Replace(Rst_Destinatario.Fields("fone").Value, "-", "") & "|"
                    Else
                        vLinha = vLinha & "|"
                    End If

                    Dim TextoTemp2 As String = Replace(Rst_Destinatario.Fields("IE").Value, "/", "")
                    TextoTemp2 = Replace(TextoTemp2, "-", "")
                    TextoTemp2 = Replace(TextoTemp2, ".", "")
                    vLinha = vLinha & TextoTemp2

                    Rst_Destinatario.Close()

                    ' As in the NFV branch, every note adds one type-20 line before the status
                    ' test.
                    contador_registro_20 += 1

                    objStreamWriter.WriteLine(vLinha)

                    If Exportado = 2 Then
                        'registro 30
                        If Rst_Produtos.State = 1 Then Rst_Produtos.Close()
                        ' Type-30 lines come from SEL_NFE_OUTRAS_NOTAS_PRODUTOS, with the same
                        ' columns and formatting as the NFV branch.
                        Busca = "SELECT cProd, xProd, NCM, uCom, qCom, vUnCom, vProd, orig, CST, pICMS, pIPI, vIPI FROM DBO.SEL_NFE_OUTRAS_NOTAS_PRODUTOS WHERE CD_NOTA = " & CD_LANCAMENTO

                        Rst_Produtos.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                        Busca = String.Empty

                        If Rst_Produtos.RecordCount > 0 Then
                            Rst_Produtos.MoveFirst()

                            While Not Rst_Produtos.EOF
                                vLinha = "30|"
                                vLinha = vLinha & Rst_Produtos.Fields("cProd").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("xProd").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("NCM").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("uCom").Value & "|"
                                vLinha = vLinha & Format(CDbl(Rst_Produtos.Fields("qCom").Value), "0.0000") & "|"
                                vLinha = vLinha & Format(CDbl(Rst_Produtos.Fields("vUnCom").Value), "0.0000") & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("vProd").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("orig").Value & Rst_Produtos.Fields("CST").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("pICMS").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("pIPI").Value & "|"
                                vLinha = vLinha & Rst_Produtos.Fields("vIPI").Value

                                contador_registro_30 += 1

                                objStreamWriter.WriteLine(vLinha)

                                Rst_Produtos.MoveNext()
                            End While
                        End If

                        'registro 40 totais produtos
                        If Rst_Total.State = 1 Then Rst_Total.Close()
                        ' The totals use the first row of the outras-notas totals view and end
                        ' with the same four pipes.
                        Busca = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_TOTAIS_PRODUTOS WHERE CD_NOTA = " & CD_LANCAMENTO
                        Rst_Total.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Total.RecordCount > 0 Then
                            Rst_Total.MoveFirst()

                            vLinha = "40|"
                            vLinha = vLinha & Rst_Total.Fields("vBC").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vICMS").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vBCST").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vST").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vProd").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vFrete").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vSeg").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vDesc").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vIPI").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vOutro").Value & "|"
                            vLinha = vLinha & Rst_Total.Fields("vNF").Value & "|"
                            vLinha = vLinha & "|"
                            vLinha = vLinha & "|"
                            vLinha = vLinha & "|"

                            contador_registro_40 += 1

                            objStreamWriter.WriteLine(vLinha)

                        End If

                        'registro 50 informacoes sobre o transporte
                        If Rst_Transporte.State = 1 Then Rst_Transporte.Close()
                        ' The transport record follows the NFV rules: empty fields for nulls, and
                        ' weights only when they are positive numbers.
                        Busca = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_TRANSPORTE WHERE CD_NOTA = " & CD_LANCAMENTO
                        Rst_Transporte.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Transporte.RecordCount > 0 Then
                            Rst_Transporte.MoveFirst()

                            vLinha = "50|"

                            vLinha = vLinha & Rst_Transporte.Fields("modFrete").Value & "|"

                            If Not IsDBNull(Rst_Transporte.Fields("CNPJ").Value) Then
                                Dim TextoTemp3 As String = Replace(Rst_Transporte.Fields("CNPJ").Value, ".", "")
                                TextoTemp3 = Replace(TextoTemp3, "/", "")
                                TextoTemp3 = Replace(TextoTemp3, "-", "")

                                vLinha = vLinha & TextoTemp3 & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("xNome").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("xNome").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("IE").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("IE").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("xEnder").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("xEnder").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("xMun").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("xMun").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("UF").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("UF").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("placa_veiculo").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("placa_veiculo").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("uf_veiculo").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("uf_veiculo").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("qVol").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("qVol").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("esp").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("esp").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("marca").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("marca").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If Not IsDBNull(Rst_Transporte.Fields("nVol").Value) Then
                                vLinha = vLinha & Rst_Transporte.Fields("nVol").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            If IsNumeric(Rst_Transporte.Fields("pesoL").Value) AndAlso CDbl(Rst_Transporte.Fields("pesoL").Value) > 0 Then
                                vLinha = vLinha & Rst_Transporte.Fields("pesoL").Value & "|"
                            Else
                                vLinha = vLinha & "|"
                            End If

                            ' Without a positive gross weight, the line ends with the pipe after
                            ' the net weight.
                            If IsNumeric(Rst_Transporte.Fields("pesoB").Value) AndAlso CDbl(Rst_Transporte.Fields("pesoB").Value) > 0 Then
                                vLinha = vLinha & Rst_Transporte.Fields("pesoB").Value
                            End If

                            contador_registro_50 += 1

                            objStreamWriter.WriteLine(vLinha)

                        End If

                        'registro 60 informacoes sobre cobranca
                        DS_Parcelas = String.Empty

                        If Rst_Financeiro.State = 1 Then Rst_Financeiro.Close()
                        ' The installment text is built the same way, from
                        ' SEL_NFE_OUTRAS_NOTAS_PARCELAS.
                        Busca = "SELECT * FROM DBO.SEL_NFE_OUTRAS_NOTAS_PARCELAS WHERE CD_NOTA = " & CD_LANCAMENTO
                        Rst_Financeiro.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Financeiro.RecordCount > 0 Then
                            Rst_Financeiro.MoveFirst()

                            While Not Rst_Financeiro.EOF
                                DS_Parcelas = Trim(DS_Parcelas) & "Nro: " & Rst_Financeiro.Fields("nDup").Value & " Venc.: " & Rst_Financeiro.Fields("dVenc").Value & " Valor: " & Rst_Financeiro.Fields("vDup").Value & " "
                                Rst_Financeiro.MoveNext()
                            End While
                        End If

                        Mensagem = String.Empty
                        Observacao = String.Empty

                        If Rst_Mensagens.State = 1 Then Rst_Mensagens.Close()
                        ' Messages come from TBL_NOTAS_EMITIDAS_MENSAGENS and go through the same
                        ' joining and cleanup.
                        Busca = "SELECT DS_MENSAGEM FROM DBO.TBL_NOTAS_EMITIDAS_MENSAGENS WHERE CD_NOTA = " & CD_LANCAMENTO
                        Rst_Mensagens.Open(Busca, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                        Busca = String.Empty

                        If Rst_Mensagens.RecordCount > 0 Then
                            Rst_Mensagens.MoveFirst()

                            While Not Rst_Mensagens.EOF
                                Mensagem &= " " & Rst_Mensagens.Fields("DS_MENSAGEM").Value
                                Rst_Mensagens.MoveNext()
                            End While

                            If Trim(Observacao) <> "" Or Trim(Mensagem) <> "" Then

                                Mensagem = Trim(System.Text.RegularExpressions.Regex.Replace(Mensagem, " +", " "))
                                Mensagem = Replace(Mensagem, vbNewLine, " ")
                                Mensagem = Replace(Mensagem, ";", "-")
                            End If
                        End If

                        Rst_Mensagens.Close()

                        ' The observation is read from DS_OBS of TBL_NOTAS_EMITIDAS and cleaned
                        ' like the messages.
                        Observacao = Busca_Campo_Tabela("frm_Exportar_NotaPaulista", "DS_OBS", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & CD_LANCAMENTO, "")
                        Observacao = Trim(System.Text.RegularExpressions.Regex.Replace(Observacao, " +", " "))
                        Observacao = Replace(Observacao, vbNewLine, " ")
                        Observacao = Replace(Observacao, ";", "-")

                        ' This type-60 line has the same layout and limits: installments, messages
                        ' cut to 256, and the observation cut to 5000 when it is not blank.
                        vLinha = "60|"
                        vLinha = vLinha & DS_Parcelas & "|"
                        vLinha = vLinha & Mid(Mensagem, 1, 256) & "|"
                        If Trim(Observacao) <> "" Then
                            vLinha = vLinha & Mid(Observacao, 1, 5000)
                        End If

                        contador_registro_60 += 1

                        objStreamWriter.WriteLine(vLinha)

                    End If 'fim do  If Exportado = 2

                End If

            Next

            'registro 90 fim do arquivo
            vLinha = "90|"
            ' "#####00000" pads each count to at least five digits, so 7 becomes "00007" while
            ' 123456 stays "123456". The trailer lists counts for types 20, 30, 40, 50 and 60 in
            ' that order and has no pipe at the end.
            vLinha = vLinha & Format(CDbl(contador_registro_20), "#####00000") & "|"
            vLinha = vLinha & Format(CDbl(contador_registro_30), "#####00000") & "|"
            vLinha = vLinha & Format(CDbl(contador_registro_40), "#####00000") & "|"
            vLinha = vLinha & Format(CDbl(contador_registro_50), "#####00000") & "|"
            vLinha = vLinha & Format(CDbl(contador_registro_60), "#####00000")
            objStreamWriter.WriteLine(vLinha)

            ' Closing flushes the buffered text to disk. Without it, the last lines, including the
            ' trailer, could be missing from the file.
            objStreamWriter.Close()

        Catch ex As Exception

            ' The writer is closed so that the partial file is released. This path writes no
            ' trailer. Trata_Erros receives the exception message with the current method's name,
            ' taken through reflection, and the form's Name.
            objStreamWriter.Close()

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod.Name, Name)

        End Try

    End Sub
#End Region

End Class
