' Exports point-of-sale receipt records for one company and branch over a date range into a
' semicolon-separated text file that is rebuilt on every run. Control runs in two passes over
' database views. The first pass reads receipt headers ordered by CD_LANCAMENTO and writes a C
' line for each header. Right after each C line it writes that receipt's D lines and, when the
' company's export configuration allows it, its F item lines. The second pass reads reduction-Z
' rows for the same filters and writes a J line for each, followed by its K rate lines. The status
' label, progress bar and TreeView report progress, and any exception closes the file and goes to
' Trata_Erros.
Imports System.IO
Imports System.Text
Imports ADODB

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

#Region "SUB-ROTINAS"

    ''' <summary>
    ''' Reads the path, dates, company and branch straight from the form's text boxes and runs every
    ''' query through the shared CnBanco connection. Its results are the text file and the TreeView
    ''' summary; it returns no value.
    ''' </summary>
    Private Sub Gerar_Arquivo_Saidas_Cupom_Fiscal()
        ' The fixed name lists the record letters this routine writes (C, D, F, J, K).
        Dim st_Arquivo As String = "Saidas_Cupons_Fiscais_C_D_F_J_K"
        Dim st_Diretorio As String = txt_Caminho_Arquivo.Text & "\" & st_Arquivo & ".txt"

        ' The folder is created before the inputs are validated, so it exists even when validation
        ' later stops the export.
        If Not IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
            IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' Verificar Data Inicial Não Nula e Inteira
        If IsDate(txt_DtInicial.Text) = False Then
            ' A failed check flags its control and then carries on, so every bad field is marked
            ' before the single Verifica_ErrorProvider test below decides whether to stop.
            Call Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        ' Verificar Data Final Não Nula e Inteira
        If IsDate(txt_DtFinal.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        ' Verificar Empresa Não Nula e Inteira
        If IsNumeric(txt_Empresa.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        ' Verificar Filial Não Nula e Inteira
        If IsNumeric(txt_Filial.Text) = False Then
            Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' The comparison only runs when both texts parse as dates, so CDate never sees invalid
        ' text. For example, an initial date later than the final date flags the initial-date box.
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
            Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
        End If

        ' When any field is flagged, the routine shows the warning, moves focus to the first error
        ' and returns before the file is opened. An invalid form therefore leaves the previous
        ' export file untouched.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Return
        Else
            Call Loading_Inicia()
        End If

        ' False overwrites the file on every run. Encoding.Default is the system ANSI code page.
        ' The file is opened inside the Try, so a failure to open it is handled by the Catch
        ' below.
        Dim objArquivoSaidas As StreamWriter = Nothing

        Try
            ' The writer is closed explicitly near the end and in the Catch, because nothing else
            ' disposes it.
            objArquivoSaidas = New StreamWriter(st_Diretorio, False, Encoding.Default)
            ' There is one Recordset per view. The detail, item and rate recordsets are closed and
            ' reopened for each parent row.
            Dim rs_cupom_fiscal_cabecalho As ADODB.Recordset = New ADODB.Recordset
            Dim rs_cupom_fiscal_detalhe As ADODB.Recordset = New ADODB.Recordset
            Dim rs_cupom_fiscal_detalhe_itens As ADODB.Recordset = New ADODB.Recordset
            Dim rs_redZ As ADODB.Recordset = New ADODB.Recordset
            Dim rs_redZ_Aliquotas As ADODB.Recordset = New ADODB.Recordset
            Dim st_sql As String = ""
            Dim st_where As String = ""
            ' These per-line values are written as text. Each is reset to 0 after its line or
            ' receipt, so one line's figures never carry into the next.
            Dim IntBaseICMS As String = 0
            Dim IntIsentasICMS As String = 0
            Dim IntIcmsSubsTributaria As String = 0
            Dim IntBaseICMSSubsTributaria As String = 0
            Dim IntBaseICMS_PDV As String = 0
            Dim IntIsentasICMS_PDV As String = 0
            Dim IntIPIIsentas_PDV As String = 0
            Dim IntBaseIPI_PDV As String = 0
            Dim st_DS_CPF_CNPJ As String = ""
            Dim st_DS_CPF_CNPJ_Empresa As String = ""
            Dim st_Reducao_Z As String = ""

            ' The start time is taken at the beginning of every call.
            Dim dt_InicioImportacao As Date = Now
            ' Static keeps this value between calls, but it is assigned at the end of the run
            ' before it is read, so only the current run's end time is used.
            Static dt_TerminoImportacao As Date
            Dim ts_TempoDecorrido As TimeSpan

            rs_cupom_fiscal_cabecalho.ActiveConnection = CnBanco
            ' 3 is adUseClient. A client-side cursor fetches the whole result, which makes
            ' RecordCount reliable for the progress bar maximum and the final count.
            rs_cupom_fiscal_cabecalho.CursorLocation = 3

            rs_cupom_fiscal_detalhe.ActiveConnection = CnBanco
            rs_cupom_fiscal_detalhe.CursorLocation = 3

            rs_cupom_fiscal_detalhe_itens.ActiveConnection = CnBanco
            rs_cupom_fiscal_detalhe_itens.CursorLocation = 3

            rs_redZ.ActiveConnection = CnBanco
            rs_redZ.CursorLocation = 3

            rs_redZ_Aliquotas.ActiveConnection = CnBanco
            rs_redZ_Aliquotas.CursorLocation = 3

            ' In SQL, a NULL NR_DOCUMENTO also fails the <> '' test, so headers with a blank or
            ' missing document number are both left out.
            st_where = "(NR_DOCUMENTO <> '')"
            ' These values are inserted as raw numbers from text boxes that passed the IsNumeric
            ' checks above.
            st_where += " AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
            st_where += " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            ' Converting DT_EMISSAO to DATE drops its time part, so every receipt on both the
            ' initial and final days is included.
            st_where += " AND (CONVERT(DATE, DT_EMISSAO, 102) BETWEEN CONVERT(DATE, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATE, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            If rs_cupom_fiscal_cabecalho.State = ObjectStateEnum.adStateOpen Then
                rs_cupom_fiscal_cabecalho.Close()
            End If

            ' Ordering by CD_LANCAMENTO fixes the order of the C groups in the file; each group's
            ' D and F lines follow its own C line.
            st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV WHERE " & "(" & st_where & ")" & " ORDER BY CD_LANCAMENTO"
            rs_cupom_fiscal_cabecalho.Open(st_sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            st_sql = String.Empty

            ' With no headers the first pass is skipped entirely, but the reduction-Z pass below
            ' still runs and the file is still created.
            If rs_cupom_fiscal_cabecalho.RecordCount > 0 Then
                Me.ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs_cupom_fiscal_cabecalho.RecordCount

                Do While rs_cupom_fiscal_cabecalho.EOF = False
                    st_Status.Text = "Aguarde... Cupom Fiscal - Cabeçalho."
                    ' DoEvents lets the form repaint the status text and progress bar while this
                    ' long loop runs on the UI thread.
                    Call Application.DoEvents()

                    ' Dots, dashes and slashes are removed so the document is written as digits
                    ' only. For example, "12.345.678/0001-99" becomes "12345678000199".
                    st_DS_CPF_CNPJ = Replace(rs_cupom_fiscal_cabecalho.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", "")
                    st_DS_CPF_CNPJ = Replace(st_DS_CPF_CNPJ, "-", "")
                    st_DS_CPF_CNPJ = Replace(st_DS_CPF_CNPJ, "/", "")

                    st_DS_CPF_CNPJ_Empresa = Replace(rs_cupom_fiscal_cabecalho.Fields("NR_CPFCNPJ_FILIAL").Value, ".", "")
                    st_DS_CPF_CNPJ_Empresa = Replace(st_DS_CPF_CNPJ_Empresa, "-", "")
                    st_DS_CPF_CNPJ_Empresa = Replace(st_DS_CPF_CNPJ_Empresa, "/", "")

                    ' When the header has no IPI base, the whole receipt total goes into the
                    ' substitution-base column. Otherwise that column stays 0.
                    If rs_cupom_fiscal_cabecalho.Fields("VL_BASE_IPI").Value = 0 Then
                        IntBaseICMSSubsTributaria = rs_cupom_fiscal_cabecalho.Fields("VL_TOTAL_CUPOM").Value
                    Else
                        IntIcmsSubsTributaria = 0
                    End If

                    ' The C line is positional: fields are joined by ";" in a fixed order, so
                    ' adding or removing a Write shifts every later column for the reader of this
                    ' file.
                    objArquivoSaidas.Write("C")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(st_DS_CPF_CNPJ_Empresa)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(st_DS_CPF_CNPJ)
                    objArquivoSaidas.Write(";")
                    ' The document number is written twice, filling two consecutive columns with
                    ' the same value.
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("NR_DOCUMENTO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("NR_DOCUMENTO").Value)
                    objArquivoSaidas.Write(";")
                    ' The species "NF/NFE" is shortened to "NF"; any other species is written
                    ' unchanged.
                    If rs_cupom_fiscal_cabecalho.Fields("DS_ESPECIE_NF").Value = "NF/NFE" Then
                        objArquivoSaidas.Write("NF")
                        objArquivoSaidas.Write(";")
                    Else
                        objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("DS_ESPECIE_NF").Value)
                        objArquivoSaidas.Write(";")
                    End If
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("CD_MODELO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("") 'Sub série
                    objArquivoSaidas.Write(";")
                    ' The emission date is written as dd/MM/yyyy, even though the SQL filters use
                    ' yyyy-MM-dd.
                    objArquivoSaidas.Write(Format(CDate(rs_cupom_fiscal_cabecalho.Fields("DT_EMISSAO").Value), "dd/MM/yyyy"))
                    objArquivoSaidas.Write(";")
                    ' Raw field values are written through TextWriter.Write(Object), which formats
                    ' numbers with the writer's format provider. The current culture therefore
                    ' decides the decimal separator.
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("VL_TOTAL_CUPOM").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(IntIcmsSubsTributaria)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(IntBaseICMSSubsTributaria)
                    objArquivoSaidas.Write(";")
                    ' A customer state registration of exactly "ISENTO" gives "0"; any other value
                    ' gives "1".
                    objArquivoSaidas.Write(IIf(rs_cupom_fiscal_cabecalho.Fields("NR_IE_CLIENTE").Value = "ISENTO", "0", "1"))
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("DS_UF_ORIGEM").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("DS_CIDADE_ORIGEM").Value)
                    objArquivoSaidas.Write(";")
                    ' Semicolons inside the observation are turned into "-" so free text cannot
                    ' split the line into extra columns.
                    objArquivoSaidas.Write(Replace(rs_cupom_fiscal_cabecalho.Fields("DS_OBS").Value, ";", "-"))
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("CD_SINTEGRA").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("P")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("CD_FRETE").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(" ")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("N") 'ST
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("N") 'CUMULATIVO
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(" ")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("VL_DESCONTO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("1")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write("0")
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_cupom_fiscal_cabecalho.Fields("CD_TIPO_PAGAMENTO").Value)
                    ' Every record ends with WriteLine, so each record occupies exactly one line
                    ' of the file.
                    objArquivoSaidas.WriteLine()
                    'Fim Cabeçalho Cupom Fiscal - C

                    IntBaseICMSSubsTributaria = 0
                    ' Together with the line above, this clears the substitution values so the
                    ' next header starts from 0 instead of inheriting this receipt's total.
                    IntIcmsSubsTributaria = 0

                    'Início Itens Cupom Fiscal - D
                    If rs_cupom_fiscal_detalhe.State = ObjectStateEnum.adStateOpen Then
                        ' The same Recordset object is reused for every header, so it has to be
                        ' closed before it is opened with the next CD_LANCAMENTO.
                        rs_cupom_fiscal_detalhe.Close()
                    End If

                    ' D lines are tied to the current header through its CD_LANCAMENTO.
                    st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP WHERE " & "(CD_LANCAMENTO = " & rs_cupom_fiscal_cabecalho.Fields("CD_LANCAMENTO").Value & ")"
                    rs_cupom_fiscal_detalhe.Open(st_sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    If rs_cupom_fiscal_detalhe.RecordCount > 0 Then

                        Do While rs_cupom_fiscal_detalhe.EOF = False
                            st_Status.Text = "Aguarde... Cupom Fiscal D."
                            Call Application.DoEvents()

                            ' The D key is the CFOP with its dots removed, followed by an
                            ' accounting extension chosen by payment type. For example, "5.102"
                            ' becomes "5102", and spaces are stripped from the result afterwards.
                            st_Reducao_Z = Replace(rs_cupom_fiscal_detalhe.Fields("DS_CFOP").Value, ".", "")

                            ' Type 0 uses the cash extension, and types 1 and 2 use the general
                            ' extension. Any other type adds nothing, leaving only the CFOP
                            ' digits.
                            Select Case rs_cupom_fiscal_detalhe.Fields("CD_TIPO_PAGAMENTO").Value
                                Case 0
                                    st_Reducao_Z &= rs_cupom_fiscal_detalhe.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value
                                Case 1
                                    st_Reducao_Z &= rs_cupom_fiscal_detalhe.Fields("DS_EXTENSAO_CONTABIL").Value
                                Case 2
                                    st_Reducao_Z &= rs_cupom_fiscal_detalhe.Fields("DS_EXTENSAO_CONTABIL").Value
                            End Select

                            st_Reducao_Z = Replace(st_Reducao_Z, " ", "")

                            ' When the ICMS base equals the accounting value, both difference
                            ' columns are 0.
                            If rs_cupom_fiscal_detalhe.Fields("VL_BASE_ICMS").Value = rs_cupom_fiscal_detalhe.Fields("VL_CONTABIL").Value Then
                                IntBaseICMS = 0
                                IntIsentasICMS = 0
                            End If

                            ' A difference is reported in only one column. For example, with
                            ' VL_CONTABIL 100 and VL_BASE_ICMS 60, CD_INTF_BASE_ICMS = 1 puts 40
                            ' in the base-difference column, and any other flag puts 40 in the
                            ' exempt column.
                            If rs_cupom_fiscal_detalhe.Fields("VL_BASE_ICMS").Value <> rs_cupom_fiscal_detalhe.Fields("VL_CONTABIL").Value Then
                                If rs_cupom_fiscal_detalhe.Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                    IntBaseICMS = rs_cupom_fiscal_detalhe.Fields("VL_CONTABIL").Value - rs_cupom_fiscal_detalhe.Fields("VL_BASE_ICMS").Value
                                    IntIsentasICMS = 0
                                Else
                                    IntIsentasICMS = rs_cupom_fiscal_detalhe.Fields("VL_CONTABIL").Value - rs_cupom_fiscal_detalhe.Fields("VL_BASE_ICMS").Value
                                    IntBaseICMS = 0
                                End If
                            End If

                            objArquivoSaidas.Write("D")
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(st_Reducao_Z)
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write("1")
                            objArquivoSaidas.Write(";")
                            ' A zero accounting value is written as a bare "0" below instead of a
                            ' formatted number.
                            Dim IntValContabil_PDV As Object = If(rs_cupom_fiscal_detalhe.Fields("VL_CONTABIL").Value = 0, 0, rs_cupom_fiscal_detalhe.Fields("VL_CONTABIL").Value)

                            If IntValContabil_PDV = 0 Then
                                objArquivoSaidas.Write("0")
                            Else
                                ' N4 gives four decimals with culture group separators, and
                                ' removing "." drops them under a culture that groups with ".".
                                ' For example, 1234.5 under pt-BR formats as "1.234,5000" and is
                                ' written as "1234,5000".
                                objArquivoSaidas.Write(Convert.ToDecimal(IntValContabil_PDV).ToString("N4").Replace(".", ""))
                            End If
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_cupom_fiscal_detalhe.Fields("VL_BASE_ICMS").Value)
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_cupom_fiscal_detalhe.Fields("AL_ICMS").Value)
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_cupom_fiscal_detalhe.Fields("VL_ICMS").Value)
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(IntBaseICMS)
                            objArquivoSaidas.Write(";")
                            ' The exempt amount uses the same approach with two decimals. Under
                            ' pt-BR, 1234.5 is written as "1234,50" and zero as "0".
                            If IntIsentasICMS = 0 Then
                                objArquivoSaidas.Write("0")
                            Else
                                objArquivoSaidas.Write(Convert.ToDecimal(IntIsentasICMS).ToString("N2").Replace(".", ""))
                            End If
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write("0")
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_cupom_fiscal_detalhe.Fields("CD_TABELA_CONTABIL").Value)
                            objArquivoSaidas.WriteLine()

                            ' The values are cleared after each D line so a detail row that
                            ' matches neither branch above writes 0 rather than the previous row's
                            ' figures.
                            IntBaseICMS = 0
                            IntIsentasICMS = 0

                            rs_cupom_fiscal_detalhe.MoveNext()
                        Loop
                    End If
                    'Fim Itens Cupom Fiscal - D

                    'Início Itens Cupom Fiscal - F
                    If Busca_Campo_Tabela(Name, "X_REGISTRO_F", "TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & txt_Empresa.Text, "") Then
                        ' This F block runs only when the Busca_Campo_Tabela lookup of
                        ' X_REGISTRO_F for the company returns True. That lookup is repeated for
                        ' each header.
                        If rs_cupom_fiscal_detalhe_itens.State = ObjectStateEnum.adStateOpen Then
                            rs_cupom_fiscal_detalhe_itens.Close()
                        End If

                        ' F lines are the receipt's items, keyed by the same CD_LANCAMENTO as the
                        ' C and D lines.
                        st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_ITENS WHERE " & "(CD_LANCAMENTO = " & rs_cupom_fiscal_cabecalho.Fields("CD_LANCAMENTO").Value & ")"
                        rs_cupom_fiscal_detalhe_itens.Open(st_sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                        st_sql = String.Empty

                        st_Status.Text = "Aguarde... Gerando Registro F - Itens Cupom Fiscal."
                        Call Application.DoEvents()

                        If rs_cupom_fiscal_detalhe_itens.RecordCount > 0 Then

                            Do While rs_cupom_fiscal_detalhe_itens.EOF = False
                                'Início PDV
                                If rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_ICMS").Value = rs_cupom_fiscal_detalhe_itens.Fields("VL_TOTAL").Value Then
                                    ' For items, equality is tested against VL_TOTAL, while the
                                    ' difference below is taken as VL_CONTABIL minus VL_BASE_ICMS.
                                    ' For example, with VL_TOTAL 50 and VL_BASE_ICMS 50, both
                                    ' columns stay 0.
                                    IntBaseICMS_PDV = 0
                                    IntIsentasICMS_PDV = 0
                                End If

                                If rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_ICMS").Value <> rs_cupom_fiscal_detalhe_itens.Fields("VL_TOTAL").Value Then
                                    If rs_cupom_fiscal_detalhe_itens.Fields("CD_INTF_BASE_ICMS").Value = 1 Then
                                        IntBaseICMS_PDV = rs_cupom_fiscal_detalhe_itens.Fields("VL_CONTABIL").Value - rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_ICMS").Value
                                        IntIsentasICMS_PDV = 0
                                    Else
                                        IntIsentasICMS_PDV = rs_cupom_fiscal_detalhe_itens.Fields("VL_CONTABIL").Value - rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_ICMS").Value
                                        IntBaseICMS_PDV = 0
                                    End If
                                End If

                                ' For a header with CD_STATUS 4, each item's ICMS difference
                                ' columns are forced to 0 whatever was computed above.
                                If rs_cupom_fiscal_cabecalho.Fields("CD_STATUS").Value = 4 Then
                                    IntBaseICMS_PDV = 0
                                    IntIsentasICMS_PDV = 0
                                End If
                                'Fim PDV

                                If rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_IPI").Value = 0 Then
                                    ' An item without an IPI base reports its full total in the
                                    ' IPI-base column. For example, VL_TOTAL 25.90 is written
                                    ' there as 25.90.
                                    IntBaseIPI_PDV = rs_cupom_fiscal_detalhe_itens.Fields("VL_TOTAL").Value
                                Else
                                    IntIPIIsentas_PDV = 0
                                    IntBaseIPI_PDV = 0
                                End If

                                ' A header with CD_STATUS 4 also zeroes both IPI columns,
                                ' overriding the assignment above.
                                If rs_cupom_fiscal_cabecalho.Fields("CD_STATUS").Value = 4 Then
                                    IntBaseIPI_PDV = 0
                                    IntIPIIsentas_PDV = 0
                                End If

                                ' The F line is positional like C and D. The empty Writes keep the
                                ' fixed column layout, so later values stay in their places.
                                objArquivoSaidas.Write("F")
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("CD_ITEM").Value)
                                objArquivoSaidas.Write(";")
                                ' The CFOP digits are written without dots, as on the D lines.
                                objArquivoSaidas.Write(Replace(rs_cupom_fiscal_detalhe_itens.Fields("DS_CFOP").Value, ".", "")) 'CFOP
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("CD_MATERIAL").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("DS_SITTRIBUTARIA").Value)
                                objArquivoSaidas.Write(";")
                                ' The unit is trimmed so padding from the database does not reach
                                ' the file.
                                objArquivoSaidas.Write(Trim(rs_cupom_fiscal_detalhe_itens.Fields("DS_UNIDADE").Value))
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("NR_QUANTIDADE").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_UNITARIO").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_TOTAL").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_ICMS").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("AL_ICMS").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_ICMS").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(IntBaseICMS_PDV)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(IntIsentasICMS_PDV)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_IPI").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("AL_IPI").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_IPI").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(IntIPIIsentas_PDV)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(IntBaseIPI_PDV)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Outras IPI
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Intf
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Con Receita
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Valor da Base de Cálculo do PASEP
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Aliquota Pasep
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_BASE_ICMS_SUBST").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("AL_MARGEM_SUBST").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_ICMS_SUBST").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_DESCONTO").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write(rs_cupom_fiscal_detalhe_itens.Fields("VL_OUTRAS").Value)
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("1") 'FT
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'CD_Tabela
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Perfil Contábil
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'valor ICMS Diferido
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Aliquota de ICMS Diferido
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Base de ICMS sem Redução
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Aliquota de ICMS da Taxa
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Aliquota de ICMS da Taxa sem Redução
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Valor Base Agua
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Classificação Contábil
                                objArquivoSaidas.Write(";")
                                objArquivoSaidas.Write("") 'Valor Base de Transporte
                                objArquivoSaidas.WriteLine()

                                rs_cupom_fiscal_detalhe_itens.MoveNext()
                            Loop
                        End If
                        ' The item recordset is closed after each receipt's F lines, so the next
                        ' header opens it fresh.
                        rs_cupom_fiscal_detalhe_itens.Close()
                        'Fim Itens Cupom Fiscal - F
                    End If

                    ' These resets run for every header, including those where the F block was
                    ' skipped, so item figures never carry over to the next receipt.
                    IntIPIIsentas_PDV = 0
                    IntBaseIPI_PDV = 0
                    IntIsentasICMS_PDV = 0
                    IntBaseICMS_PDV = 0

                    ' The bar advances once per header, matching the maximum set from RecordCount.
                    ProgressBar.Value += 1
                    rs_cupom_fiscal_cabecalho.MoveNext()
                Loop
            End If

            Call Loading_Inicia()
            'Início Itens Cupom Fiscal - J - REDUÇÃO Z
            st_where = "(CD_EMPRESA = " & txt_Empresa.Text & ")"
            st_where += " AND (CD_FILIAL = " & txt_Filial.Text & ")"
            ' Unlike the header filter, DT_EMISSAO is compared with its time intact against
            ' midnight of each bound, which decides whether rows timed after midnight on the final
            ' day are included.
            st_where += " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            If rs_redZ.State = ObjectStateEnum.adStateOpen Then
                rs_redZ.Close()
            End If

            ' No ORDER BY is given, so J lines appear in the order the view returns them.
            st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_REDUCAO_Z WHERE " & "(" & st_where & ")"
            rs_redZ.Open(st_sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

            st_sql = String.Empty

            If rs_redZ.RecordCount > 0 Then
                ' The progress bar is reused for the second pass, now counting reduction-Z rows.
                Me.ProgressBar.Value = 0
                ProgressBar.Visible = True
                ProgressBar.Maximum = rs_redZ.RecordCount

                Do While rs_redZ.EOF = False
                    st_Status.Text = "Aguarde... Cupom Fiscal - Redução Z."
                    Call Application.DoEvents()

                    'Início Registro J - Redução Z
                    objArquivoSaidas.Write("J")
                    objArquivoSaidas.Write(";")
                    ' A J line carries the printer, the first and last document numbers, the
                    ' counters and the totals of one reduction Z.
                    objArquivoSaidas.Write(rs_redZ.Fields("CD_IMPRESSORA").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("NR_DOCUMENTO_INICIAL").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("NR_DOCUMENTO_FINAL").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("NR_CONTADOR_REDUCAO_Z").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("NR_CONTADOR_REINICIO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_TOTAL_BRUTO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_TOTAL_GERAL").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_ICMS_SUBSTITUICAO_TRIBUTARIA").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_ICMS_ISENTO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_ICMS_NAO_INCIDENCIA").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_ICMS_CANCELADO").Value)
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.Write(rs_redZ.Fields("VL_ICMS_DESCONTO").Value)
                    objArquivoSaidas.Write(";")
                    ' Two separators follow the discount, so each J line ends with an empty column
                    ' and a trailing ";".
                    objArquivoSaidas.Write(";")
                    objArquivoSaidas.WriteLine()
                    'Fim Registro J - Redução Z


                    'Início Registro K - Totais
                    If rs_redZ_Aliquotas.State = ObjectStateEnum.adStateOpen Then
                        rs_redZ_Aliquotas.Close()
                    End If

                    ' K lines list the rate totals of the reduction Z just written, keyed by its
                    ' CD_LANCAMENTO.
                    st_sql = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_REDUCAO_Z_TOTAIS WHERE " & "(CD_LANCAMENTO = " & rs_redZ.Fields("CD_LANCAMENTO").Value & ")"
                    rs_redZ_Aliquotas.Open(st_sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                    If rs_redZ_Aliquotas.RecordCount > 0 Then
                        Do While rs_redZ_Aliquotas.EOF = False
                            st_Status.Text = "Aguarde... Cupom Fiscal Totais Aliquotas."
                            Call Application.DoEvents()

                            ' Each K line has four columns: the letter, the ICMS base, the rate
                            ' and the ICMS value.
                            objArquivoSaidas.Write("K")
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_redZ_Aliquotas.Fields("VL_BASE_ICMS").Value)
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_redZ_Aliquotas.Fields("NR_ALIQUOTA").Value)
                            objArquivoSaidas.Write(";")
                            objArquivoSaidas.Write(rs_redZ_Aliquotas.Fields("VL_ICMS").Value)
                            objArquivoSaidas.WriteLine()

                            rs_redZ_Aliquotas.MoveNext()
                        Loop
                    End If
                    'Fim Registro K - Totais

                    ProgressBar.Value += 1
                    rs_redZ.MoveNext()
                Loop
            End If
            'Fim Itens Cupom Fiscal - J

            dt_TerminoImportacao = Now
            ' The elapsed time covers both passes, from the start of this call to this point.
            ts_TempoDecorrido = dt_TerminoImportacao.Subtract(dt_InicioImportacao)

            TreeView.Nodes.Add("Informações Arquivo Saída Cupons Fiscais.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & st_Arquivo & ".txt")
            ' Both figures are totals of the same span, not minutes plus remaining seconds. A
            ' 90-second run shows 1.5 minutes and 90 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & ts_TempoDecorrido.TotalMinutes.ToString("0.000000") & " minutos e " & ts_TempoDecorrido.TotalSeconds.ToString("0.000000") & " segundos")
            ' The header recordset is still open at this point, so its RecordCount is available;
            ' reading it after the Close below would not work.
            TreeView.Nodes.Add("Número de Cupons Gerados: " & rs_cupom_fiscal_cabecalho.RecordCount)
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' The start time is reset here.
            dt_InicioImportacao = Now
            ts_TempoDecorrido = dt_InicioImportacao.Subtract(dt_InicioImportacao)
            ts_TempoDecorrido = New TimeSpan

            st_Arquivo = String.Empty
            st_DS_CPF_CNPJ = String.Empty
            st_DS_CPF_CNPJ_Empresa = String.Empty
            st_Reducao_Z = String.Empty
            st_Diretorio = String.Empty
            st_sql = String.Empty

            ' Closing flushes the buffered text to disk. Until this call the file may be
            ' incomplete.
            objArquivoSaidas.Close()

            ' Each recordset is closed only when open, because Close on a closed Recordset raises
            ' an error.
            If rs_cupom_fiscal_cabecalho.State = ObjectStateEnum.adStateOpen Then
                rs_cupom_fiscal_cabecalho.Close()
            End If
            rs_cupom_fiscal_cabecalho = Nothing

            If rs_cupom_fiscal_detalhe.State = ObjectStateEnum.adStateOpen Then
                rs_cupom_fiscal_detalhe.Close()
            End If
            rs_cupom_fiscal_detalhe = Nothing

            If rs_redZ.State = ObjectStateEnum.adStateOpen Then
                rs_redZ.Close()
            End If
            rs_redZ = Nothing

            If rs_redZ_Aliquotas.State = ObjectStateEnum.adStateOpen Then
                rs_redZ_Aliquotas.Close()
            End If
            rs_redZ_Aliquotas = Nothing

            ' The UI is returned to idle only on success; the Catch path ends the loading state
            ' itself.
            ProgressBar.Visible = False
            Call Loading_Fim()
            st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The writer is Nothing when the StreamWriter constructor itself failed. Otherwise
            ' closing it releases the file so a later run can overwrite it.
            If objArquivoSaidas IsNot Nothing Then
                objArquivoSaidas.Close()
            End If
            Call Loading_Fim()
            ' The reported context uses the method name obtained through reflection, here
            ' Gerar_Arquivo_Saidas_Cupom_Fiscal, along with the form's name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region
End Class
