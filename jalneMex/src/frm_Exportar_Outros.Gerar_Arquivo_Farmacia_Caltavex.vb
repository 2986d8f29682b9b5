' Writes a fixed-width ASCII text file named Saidas.txt, in the folder typed on the form,
' describing the sales invoices of one company and branch over a date range, optionally for one
' client. After confirmation and field validation, it runs three ADO queries in turn over the
' shared connection CnBanco: invoices, invoice items and instalments. It writes one record per
' line, and each line opens with a six-digit sequence and a two-digit type code. One sequence
' counter runs across every record, and the invoice pass also builds the total that the closing
' type 99 line reports, along with the record counts. The invoice and item recordsets are each
' walked twice, first for their main records and then, after MoveFirst, for their discount
' records, so all records of one type come out as a block.
Imports System.Text
Imports System.IO
Imports System.Math
Imports ADODB
Imports nMivorio.Configuracoes

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Farmácia Caltavex"
    Private Sub Gerar_Arquivo_Farmacia_Caltavex()
        ' Answering No leaves any existing file untouched, because the writer is created only
        ' after this check.
        If MsgBox("Confirmar Gerar Arquivo?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = vbNo Then
            Exit Sub
        End If

        Dim TW As StreamWriter = Nothing
        Dim ArquivoGerar As String = "Saidas"
        ' The file name is fixed, so each run overwrites the previous Saidas.txt in the same
        ' folder; the folder text is used as typed, with one backslash appended.
        Dim Arquivo As String = txt_Caminho_Arquivo.Text & "\" & ArquivoGerar & ".txt"

        ' Running sum of VL_TOTAL over the invoice lines, held as a String and converted with CDbl
        ' on each addition and again for the trailer. It is summed unrounded, so it can differ
        ' from the sum of the rounded 02 fields: two invoices of 10.40 each print 10, while the
        ' trailer prints 21 from 20.80.
        Dim ValorTotal As String = 0

        ' Counts of written records of types 02 to 05, reported in the trailer; type 06 lines have
        ' no counter of their own.
        Dim TotalRegistrosTipo_02 As Long = 0
        Dim TotalRegistrosTipo_03 As Long = 0
        Dim TotalRegistrosTipo_04 As Long = 0
        Dim TotalRegistrosTipo_05 As Long = 0

        Dim DtsNotas As Recordset = Nothing
        Dim DtsItens As Recordset = Nothing
        Dim DtsParcelas As Recordset = Nothing

        Try

            ' Append False creates or truncates the file at once, before validation runs; with
            ' ASCII encoding any character outside that range is written as a question mark.
            TW = New StreamWriter(Arquivo, False, System.Text.Encoding.ASCII)

            ' A failing field is marked on ErrorProvider rather than stopping here, so all
            ' problems are collected and checked together below.
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            If Not IsNumeric(txt_Empresa.Text) Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If Not IsNumeric(txt_Filial.Text) Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

            ' The range comparison runs only when both texts parse as dates; otherwise the
            ' missing-date errors above already stand.
            If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
                If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                    Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
                End If
            End If

            ' When any error is marked, the writer is closed and the routine returns before any
            ' query runs, leaving the just-created file empty.
            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                TW.Close()
                Exit Sub
            End If

            DtsNotas = New Recordset
            DtsItens = New Recordset
            DtsParcelas = New Recordset

            Dim ComandoSql As String = ""
            Dim ChvEmpresa As String = ""

            ' Sequence shared by every line from header to trailer; it is incremented after each
            ' written line, so each line carries its own 1-based position. The six-zero pattern is
            ' only a minimum width: from 1000000 the field grows to seven digits and shifts the
            ' rest of the line.
            Dim Seq As Int64 = 1

            ' Start of this run, used for the elapsed time shown at the end.
            Dim StartTime As Date = Now

            ' Client-side cursors make RecordCount available right after Open, which sizes the
            ' progress bars and guards each block, and they allow MoveFirst for the second pass;
            ' with adUseClient, ADO supplies a static cursor whatever type is requested.
            DtsNotas.ActiveConnection = CnBanco
            DtsNotas.CursorLocation = CursorLocationEnum.adUseClient
            DtsItens.ActiveConnection = CnBanco
            DtsItens.CursorLocation = CursorLocationEnum.adUseClient
            DtsParcelas.ActiveConnection = CnBanco
            DtsParcelas.CursorLocation = CursorLocationEnum.adUseClient

            'NOTAS FISCAIS
            '---------------
            With DtsNotas
                ' Called at the start of each of the three queries, while Loading_Fim is called
                ' once, at the end of the normal path.
                Call Loading_Inicia()

                ' Always-true starting clause on the document number, so every later condition can
                ' simply be appended with AND.
                ChvEmpresa = "(NR_DOCUMENTO > 0)"

                ' By this point validation has passed, so both dates parse; they are sent as
                ' yyyy-MM-dd text with no time, so both BETWEEN bounds are midnight of their day.
                If IsDate(txt_DtInicial.Text) Then ChvEmpresa = ChvEmpresa & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                ' Company and branch are known to be numeric from the checks above; the client
                ' filter is added only when txt_Entidade holds a number, otherwise all clients are
                ' included.
                ChvEmpresa = ChvEmpresa & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                ChvEmpresa = ChvEmpresa & " AND (CD_FILIAL  = " & txt_Filial.Text & ")"
                If IsNumeric(txt_Entidade.Text) Then ChvEmpresa = ChvEmpresa & " AND (CD_CLIENTE = " & txt_Entidade.Text & ")"

                ComandoSql = "SELECT * FROM DBO.SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO WHERE (" & ChvEmpresa & ")"

                ' The same WHERE text is rebuilt for the item and instalment views below, so the
                ' three queries apply identical filters.
                .Open(ComandoSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ComandoSql = String.Empty

                ' With no invoices, neither the 01 header nor any 02 or 03 record is written, yet
                ' items and instalments are still queried and the trailer is still written.
                If .RecordCount > 0 Then
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    Dim CNPJ As String = ""
                    ' Read from the first row only, where the cursor sits right after Open; every
                    ' row shares the one CD_FILIAL filter. Dots, slashes and hyphens are stripped
                    ' before padding, so 12.345.678/0001-90 becomes 12345678000190.
                    Dim CNPJFilial As String = Replace(.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                    CNPJFilial = Replace(CNPJFilial, "/", "")
                    CNPJFilial = Replace(CNPJFilial, "-", "")

                    ' Header 01: sequence, type, branch CNPJ, and the value from
                    ' Funcoes.Busca_DataHora_Servidor(1) formatted as ddMMyyyy.
                    TW.Write(Format(Seq, "000000")) 'Sequencial registro
                    TW.Write("01")                  'Tipo Registro Header
                    TW.Write(CNPJFilial.PadLeft(14, "0"))
                    TW.Write(Format(Funcoes.Busca_DataHora_Servidor(1), "ddMMyyyy"))
                    TW.WriteLine()
                    Seq += 1

                    Do While Not .EOF
                        'Tipo 02 - Header Nota Fiscal - 02
                        '----------------------------------------
                        CNPJ = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                        ' Same mask stripping as for the branch; an 11-digit CPF such as
                        ' 123.456.789-01 pads to 00012345678901, while PadLeft never shortens a
                        ' value longer than 14 characters.
                        CNPJ = Replace(CNPJ, "/", "")
                        CNPJ = Replace(CNPJ, "-", "")

                        ' Invoice record 02. Every amount uses a 17-zero pattern with no decimal
                        ' point, so it is rounded to a whole number: 1234.56 is written as
                        ' 00000000000001235. VL_TOTAL appears in two positions, and one 17-zero
                        ' field is a constant.
                        TW.Write(Format(Seq, "000000"))                             'Sequencial Nota
                        TW.Write("02")                                              'Tipo Registro Nota
                        ' A document number above 999999 widens this field beyond six digits.
                        TW.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))            'Numero Nota
                        TW.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))      'Data Emissão
                        TW.Write(CNPJ.PadLeft(14, "0"))                                     'CPFCNPJCliente
                        TW.Write(Space(6))                                                  'Crm
                        TW.Write(Format(CDbl(.Fields("VL_TOTAL").Value), "00000000000000000"))    'Valor Total Nota
                        TW.Write(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "00000000000000000"))    'Valor Base ICMS
                        TW.Write(Format(CDbl(.Fields("Vl_ICMS").Value), "00000000000000000"))    'Valor ICMS
                        TW.Write(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "00000000000000000"))    'Valor Base ICMS Subst
                        TW.Write(Format(CDbl(.Fields("Vl_ICMS_SUBST").Value), "00000000000000000"))    'Valor ICMS Subst
                        TW.Write(Format(CDbl(.Fields("Vl_IPI").Value), "00000000000000000"))    'Valor IPI
                        TW.Write(Format(CDbl(.Fields("VL_PRODUTOS").Value), "00000000000000000"))    'Valor dos Produtos
                        TW.Write(Format(CDbl(.Fields("VL_TOTAL").Value), "00000000000000000"))    'Valor Total
                        TW.Write(Format(CDbl(.Fields("VL_DESCONTO").Value), "00000000000000000"))    'Valor dos Descontos
                        TW.Write("00000000000000000")
                        TW.Write(Format(CDbl(.Fields("CD_MODELO").Value), "000"))    'Código Modelo

                        TW.WriteLine()
                        Seq += 1
                        TotalRegistrosTipo_02 += 1

                        ProgressBar.Value += 1
                        ' Only this first pass adds to ValorTotal, so each invoice is counted once
                        ' in the trailer total.
                        ValorTotal = CDbl(ValorTotal) + CDbl(.Fields("VL_TOTAL").Value)
                        .MoveNext()
                    Loop

                    'Tipo 03 - Descontos da Nota - 03
                    '----------------------------------------
                    ProgressBar.Visible = True
                    ' Second pass over the same invoices: the bar is reset to the same maximum and
                    ' the cursor rewound. As a result, the 03 discount records follow all 02
                    ' records instead of sitting next to their invoice, matched only by number,
                    ' date and client CNPJ.
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    .MoveFirst()

                    Do While Not .EOF

                        ' Only invoices with a positive VL_DESCONTO produce a 03 line; zero or
                        ' negative discounts write nothing but still advance the bar.
                        If CDbl(.Fields("VL_DESCONTO").Value) > 0 Then
                            TW.Write(Format(Seq, "000000"))         'Sequencial Nota
                            TW.Write("03")                          'Tipo Registro Item
                            TW.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))       'Numero Nota
                            TW.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))       'Data Emissao
                            CNPJ = Replace(.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                            CNPJ = Replace(CNPJ, "/", "")
                            CNPJ = Replace(CNPJ, "-", "")
                            TW.Write(CNPJ.PadLeft(14, "0"))
                            TW.Write("D")                           'Tipo Registro Item
                            ' Fixed 15-character literal, DESCONTO followed by seven spaces, after
                            ' the single D marker.
                            TW.Write("DESCONTO       ")
                            TW.Write(Format(CDbl(.Fields("VL_DESCONTO").Value), "00000000000000000"))                         'Valor Desconto
                            TW.WriteLine()
                            Seq += 1
                            TotalRegistrosTipo_03 += 1
                        End If

                        ProgressBar.Value += 1
                        .MoveNext()
                    Loop
                End If
            End With

            'ITENS DA NOTA FISCAL
            '--------------------
            With DtsItens
                Call Loading_Inicia()

                ChvEmpresa = "(NR_DOCUMENTO > 0)"

                If IsDate(txt_DtInicial.Text) Then ChvEmpresa = ChvEmpresa & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                ChvEmpresa = ChvEmpresa & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                ChvEmpresa = ChvEmpresa & " AND (CD_FILIAL  = " & txt_Filial.Text & ")"
                If IsNumeric(txt_Entidade.Text) Then ChvEmpresa = ChvEmpresa & " AND (CD_CLIENTE = " & txt_Entidade.Text & ")"

                ComandoSql = "SELECT * FROM DBO.SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO_ITENS WHERE (" & ChvEmpresa & ")"

                .Open(ComandoSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ComandoSql = String.Empty

                ' With no item rows, no 04 or 05 record is written.
                If .RecordCount > 0 Then
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    Do While Not .EOF
                        'Tipo 04 - Itens do Documento - 04
                        '----------------------------------------
                        TW.Write(Format(Seq, "000000"))                             'Sequencial Nota
                        ' Item record 04, one per row of the items view, carrying the invoice
                        ' number and date as its link to the 02 record. Material and barcode codes
                        ' pass through CDbl, so a non-numeric barcode raises an error and ends the
                        ' export in the Catch.
                        TW.Write("04")                                              'Tipo Registro Item
                        TW.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))            'Numero Nota
                        TW.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))      'Data Emissao

                        TW.Write(Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000000000"))            'Código do Item

                        TW.Write(Format(CDbl(.Fields("CD_CODBARRA").Value), "00000000000000"))            'Código de Barras

                        If CDbl(.Fields("Al_ICMS").Value) > 0 Then
                            TW.Write("T")
                        Else
                            TW.Write("I")
                        End If

                        TW.Write(Format(CDbl(.Fields("Al_ICMS").Value), "00000"))             'Alíquota ICMS
                        ' Quantity is rounded to a whole number in ten digits, so 1.4 units is
                        ' written as 0000000001.
                        TW.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "0000000000"))             'Quantidade
                        ' VL_UNITARIO is written in three positions of this record, and the two
                        ' fields after this one are constant zeros.
                        TW.Write(Format(CDbl(.Fields("VL_UNITARIO").Value), "00000000000000000"))       'Preço Unitário
                        TW.Write("00000000000000000")       'Valor Despesa Acessório
                        TW.Write("00000000000000000")       'Valor Desconto
                        TW.Write(Format(CDbl(.Fields("VL_UNITARIO").Value), "00000000000000000"))       'Preço Unitário
                        TW.Write(Format(CDbl(.Fields("VL_TOTAL").Value), "00000000000000000"))       'Valor Total
                        TW.Write(Format(CDbl(.Fields("VL_UNITARIO").Value), "00000000000000000"))       'Preço Unitário
                        TW.Write(Format(CDbl(.Fields("Vl_ICMS_SUBST").Value), "00000000000000000"))       'Valor ICMS Subst
                        ' CFOP is written with dots removed and no padding, so its width depends
                        ' on the stored text: 5.102 becomes 5102.
                        TW.Write(Replace(.Fields("DS_CFOP").Value, ".", ""))       'CFOP
                        ' The margin is converted to a number before being written as 12 digits.
                        TW.Write(Format(CDbl(.Fields("AL_MARGEM_SUBST").Value), "000000000000"))       'Margem Subst

                        TW.Write(Format(CDbl(.Fields("VL_BASE_ICMS").Value), "00000000000000000"))       'Valor Base ICMS
                        TW.Write(Format(CDbl(.Fields("VL_BASE_ICMS_SUBST").Value), "00000000000000000"))       'Valor Base ICMS Subst
                        TW.Write(Format(CDbl(.Fields("VL_ICMS").Value), "00000000000000000"))       'Valor ICMS

                        ' The IPI rate is rounded to a whole number in seven digits.
                        TW.Write(Format(CDbl(.Fields("AL_IPI").Value), "0000000"))       'Alíquota IPI
                        TW.Write(Format(CDbl(.Fields("Vl_IPI").Value), "00000000000000000"))       'Valor IPI

                        TW.WriteLine()
                        Seq += 1
                        TotalRegistrosTipo_04 += 1

                        ProgressBar.Value += 1
                        .MoveNext()
                    Loop

                    'Tipo 05 - Descontos dos Itens - 05
                    '----------------------------------------
                    ProgressBar.Visible = True
                    ' Second pass over the items: 05 records come in a block after all 04 records,
                    ' one per item whose VL_DESCONTO_RATEADO is positive, identified by invoice
                    ' number, date, material and barcode.
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    .MoveFirst()

                    Do While Not .EOF

                        If CDbl(.Fields("VL_DESCONTO_RATEADO").Value) > 0 Then
                            TW.Write(Format(Seq, "000000"))         'Sequencial Nota
                            TW.Write("05")                          'Tipo Registro Item
                            TW.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))       'Numero Nota
                            TW.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))       'Data Emissao
                            TW.Write(Format(CDbl(.Fields("CD_MATERIAL").Value), "00000000000000"))    'Codigo do Produto
                            TW.Write(Format(CDbl(.Fields("CD_CODBARRA").Value), "00000000000000"))    'Codigo de Barras
                            TW.Write("D")                           'Tipo Registro Item
                            TW.Write("DESCONTO       ")
                            TW.Write(Format(CDbl(.Fields("VL_DESCONTO_RATEADO").Value), "00000000000000000"))                         'Valor Desconto
                            TW.WriteLine()
                            Seq += 1
                            TotalRegistrosTipo_05 += 1
                        End If

                        ProgressBar.Value += 1
                        .MoveNext()
                    Loop
                End If
            End With

            '-------------------------------------
            'PARCELAS
            '-------------------------------------
            With DtsParcelas
                Call Loading_Inicia()

                ChvEmpresa = "(NR_DOCUMENTO > 0)"

                If IsDate(txt_DtInicial.Text) Then ChvEmpresa = ChvEmpresa & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                ChvEmpresa = ChvEmpresa & " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                ChvEmpresa = ChvEmpresa & " AND (CD_FILIAL  = " & txt_Filial.Text & ")"
                If IsNumeric(txt_Entidade.Text) Then ChvEmpresa = ChvEmpresa & " AND (CD_CLIENTE = " & txt_Entidade.Text & ")"

                ComandoSql = "SELECT * FROM DBO.SEL_EXPORTAR_ITEC_SAIDAS_FATURAMENTO_PARCELAS WHERE (" & ChvEmpresa & ")"

                .Open(ComandoSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ComandoSql = String.Empty

                'Tipo 06 - Dados das Parcelas - 06
                '----------------------------------------
                If .RecordCount > 0 Then
                    ' Instalment record 06, one per row of the instalments view, with the
                    ' instalment number and its due date. These lines advance Seq, but they add to
                    ' no trailer count, and their values do not enter ValorTotal.
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    Do While Not .EOF
                        TW.Write(Format(Seq, "000000"))         'Sequencial Nota
                        TW.Write("06")                          'Tipo Registro Parcela
                        TW.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "000000"))                  'Numero Nota
                        TW.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))      'Data Emissao
                        ' A NR_PARCELA of 100 or more widens this two-digit field.
                        TW.Write(Format(CDbl(.Fields("NR_PARCELA").Value), "00"))       'Numero Parcela
                        TW.Write(Format(CDate(.Fields("DT_VENCIMENTO").Value), "ddMMyyyy"))         'Data Vencimento
                        TW.Write(Format(CDbl(.Fields("VL_PARCELA").Value), "00000000000000000"))         'Valor Parcela
                        TW.WriteLine()
                        Seq += 1

                        ProgressBar.Value += 1
                        .MoveNext()
                    Loop
                End If
            End With

            'Trailler - 99
            '----------------------------------------
            TW.Write(Format(Seq, "000000"))         'Sequencial do Movimento
            ' Trailer 99: its sequence is its own line number, for example 5 after a header, two
            ' invoices and one discount. It carries the rounded ValorTotal and the counts of types
            ' 02 to 05, each at least six digits.
            TW.Write("99")                          'Tipo do Registro
            TW.Write(Format(CDbl(ValorTotal), "00000000000000000"))    'Valor Total
            TW.Write(Format(CDbl(TotalRegistrosTipo_02), "000000"))    'Total Registros Tipo 02
            TW.Write(Format(CDbl(TotalRegistrosTipo_03), "000000"))    'Total Registros Tipo 03
            TW.Write(Format(CDbl(TotalRegistrosTipo_04), "000000"))    'Total Registros Tipo 04
            TW.Write(Format(CDbl(TotalRegistrosTipo_05), "000000"))    'Total Registros Tipo 05
            TW.WriteLine()

            Static EndTime As Date
            ' EndTime is a Static local, but it is overwritten with Now before its only use, so no
            ' value from an earlier call reaches the result.
            EndTime = Now
            Dim CalculatedTimeSpan As TimeSpan = EndTime.Subtract(StartTime)

            TreeView.Nodes.Add("Informações Arquivo Saída.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & ArquivoGerar & ".txt")
            ' TotalMinutes and TotalSeconds each express the whole interval, not minutes plus
            ' remaining seconds: a 90-second run shows 1.500000 minutos e 90.000000 segundos.
            TreeView.Nodes.Add("Tempo decorrido: " & CalculatedTimeSpan.TotalMinutes.ToString("0.000000") & " minutos e " & CalculatedTimeSpan.TotalSeconds.ToString("0.000000") & " segundos")
            ' RecordCount is read here, before DtsNotas is closed below; it counts the invoices
            ' returned, which equals the number of 02 records written.
            TreeView.Nodes.Add("Número de Notas Geradas: " & CStr(DtsNotas.RecordCount))
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' Resets the start time.
            StartTime = Now

            'Limpa Variaveis
            '--------------------------------------------------------------------------
            CalculatedTimeSpan = StartTime.Subtract(StartTime)
            CalculatedTimeSpan = Nothing

            ArquivoGerar = String.Empty
            Arquivo = String.Empty

            ValorTotal = 0

            Seq = 0
            TotalRegistrosTipo_05 = 0
            TotalRegistrosTipo_02 = 0
            TotalRegistrosTipo_04 = 0
            TotalRegistrosTipo_03 = 0

            ' Closing the writer flushes its buffer, so the file is complete on disk only after
            ' this line.
            TW.Close()

            ' State 1 is adStateOpen; Close is called only on open recordsets, because closing a
            ' closed ADO recordset raises an error.
            If DtsNotas.State = 1 Then DtsNotas.Close()
            DtsNotas = Nothing

            If DtsItens.State = 1 Then DtsItens.Close()
            DtsItens = Nothing

            If DtsParcelas.State = 1 Then DtsParcelas.Close()
            DtsParcelas = Nothing

            ProgressBar.Visible = False

            Call Loading_Fim()

        Catch ex As Exception
            ' The writer is closed here too, so lines written before the failure stay in the file.
            ' Each recordset is closed only if it was created and is open, since the failure can
            ' occur before the New or before Open.
            If TW IsNot Nothing Then TW.Close()
            TW = Nothing
            If DtsNotas IsNot Nothing AndAlso DtsNotas.State = 1 Then DtsNotas.Close()
            If DtsItens IsNot Nothing AndAlso DtsItens.State = 1 Then DtsItens.Close()
            If DtsParcelas IsNot Nothing AndAlso DtsParcelas.State = 1 Then DtsParcelas.Close()

            ' The exception message and the current method name are passed to Trata_Erros together
            ' with the form name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

End Class
