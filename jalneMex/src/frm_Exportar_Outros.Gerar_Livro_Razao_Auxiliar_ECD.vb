Imports System.Reflection

Partial Public Class frm_Exportar_Outros


  ''' <summary>
  ''' Every check below runs even when an earlier one fails, so all invalid fields are marked at
  ''' once. Verifica_ErrorProvider is the single gate afterwards, and nothing touches the database
  ''' or the disk before it passes.
  ''' </summary>
  Public Sub Gerar_Livro_Razao_Auxiliar_ECD()

    ''-----------------------------------------------------------------------------------------------------------------------------------
    '' Data Emissão: 12/03/2015
    '' RN: Permitir 12 meses, quando for ano bissexto não gerava dados referente ao mês de fevereiro
    ''-----------------------------------------------------------------------------------------------------------------------------------

    If Not IsDate(Me.txt_DtInicial.Text) Then
      ' The date texts are later cut at fixed positions (characters 1-2, 4-5 and 7-10, and
      ' Substring(3, 2)). So besides passing IsDate, they are expected in dd/MM/yyyy form, e.g.
      ' "01/03/2015".
      Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "A Data Inicial é Obrigatória.")
    End If

    If Not IsDate(Me.txt_DtFinal.Text) Then
      Call Provider_Erro(ErrorProvider, Me.txt_DtFinal, "A Data Final é Obrigatória.")
    End If

    ' Only text that IsNumeric accepts as a whole gets through, so a single code reaches the SQL
    ' built later. For example, "1" becomes "(CD_EMPRESA = 1)".
    If Not IsNumeric(Me.txt_Empresa.Text) Then
      Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "O Código da Empresa é Obrigatório.")
    End If

    If Not IsNumeric(Me.txt_Filial.Text) Then
      Call Provider_Erro(ErrorProvider, Me.txt_Filial, "O Código da Filial é Obrigatório.")
    End If

    If Not IsNumeric(Me.txt_Nr_Ordem_Livro.Text) Then
      Call Provider_Erro(ErrorProvider, Me.txt_Nr_Ordem_Livro, "O Número Ordem é Obrigatório.")
    End If

    If Trim(Me.txt_Natureza_Livro.Text) = "" Then
      Call Provider_Erro(ErrorProvider, Me.txt_Natureza_Livro, "A Natureza do Livro é Obrigatória.")
    End If

    If Trim(Me.txt_Conta_Escrit_Resumida.Text) = "" Then
      Call Provider_Erro(ErrorProvider, Me.txt_Conta_Escrit_Resumida, "A Conta Resumida é Obrigatória.")
    End If

    ' An empty Entidade means all clients. Otherwise the pattern accepts digit groups separated by
    ' semicolons, with spaces allowed around each, such as "15" or "15; 22". It rejects letters or
    ' a trailing semicolon such as "15;".
    If Trim(Me.txt_Entidade.Text) <> "" AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(Me.txt_Entidade.Text, "^\s*\d+\s*(;\s*\d+\s*)*$") Then
      Call Provider_Erro(ErrorProvider, Me.txt_Entidade, "O Código da Entidade é Inválido.")
    End If

    ' The dates are compared only when both parse, so CDate cannot throw here. A reversed range is
    ' flagged on the initial date field.
    If IsDate(Me.txt_DtInicial.Text) And IsDate(Me.txt_DtFinal.Text) Then
      If CDate(Me.txt_DtFinal.Text) < CDate(Me.txt_DtInicial.Text) Then
        Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
      End If
    End If

    ' This is the only exit for validation failures. The user is warned, Seta_Foco_Erro is called,
    ' and the method returns before the loading indicator starts.
    If Verifica_ErrorProvider(Me, ErrorProvider) Then
      MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
      Call Seta_Foco_Erro(ErrorProvider, Me)
      Exit Sub
    End If

    ' From here on, every early return must be paired with Loading_Fim, as the month-limit exit
    ' and the Catch block both do.
    Call Loading_Inicia()

    ' Counts month boundaries, ignoring days, from the start date to one month past the end date,
    ' so the result equals the number of months the range touches. For 01/01/2014 to 31/12/2014
    ' the end shifts to 31/01/2015 and the result is 12, which is allowed. For 01/01/2014 to
    ' 01/01/2015 it is 13, which is rejected.
    Dim nr_meses As Long = DateDiff(DateInterval.Month, CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text).AddMonths(1))

    If nr_meses > 12 Then
      MsgBox("NÚMERO DE MESES INFORMADO NÃO PERMITIDO!" & vbCrLf & _
             "MÁXIMO PERMITIDO 12 (DOZE) MESES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
      Call Loading_Fim()
      Exit Sub
    End If

    ' Start time for the elapsed-time report at the end; js is its partner.
    Dim jq As Date = Now()

    Dim caixa_2 As TimeSpan

    ' The file name is the Entidade text as typed, followed by the start date's day, month and
    ' year cut from fixed positions. Entidade "15" with start "01/03/2015" gives "1501032015"; an
    ' empty Entidade gives just "01032015".
    Dim nr_documento As String = txt_Entidade.Text & Mid(txt_DtInicial.Text, 1, 2) & _
                                 Mid(Me.txt_DtInicial.Text, 4, 2) & Mid(txt_DtInicial.Text, 7, 4)

    Dim caminho_arquivo As String = txt_Caminho_Arquivo.Text & "\" & nr_documento & ".txt"

    ' The output folder, including any missing parent folders, is created on demand.
    If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
      System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
    End If

    ' Append is False, so an earlier file of the same name is overwritten. ASCII encoding writes
    ' any character outside 7-bit ASCII, such as accented letters in names, as "?". The writer is
    ' created before the Try, so a failure to open the file does not reach the Catch below.
    Dim swTxt As New System.IO.StreamWriter(caminho_arquivo, False, System.Text.ASCIIEncoding.ASCII)

    Try
      ''---------------------------------------
      '' Deleta Registros Anteriores - Tabela
      ''---------------------------------------

      St_Status.Text = "Aguarde... Limpando Arquivos Temporários."
      ' Each DoEvents lets the form repaint the status text between long database calls. It also
      ' lets the form process other input while the method is still running.
      Application.DoEvents()

      ' Rows in the temporary table are tagged with CD_USUARIO. Only this user's rows from a
      ' previous run are removed; other users' rows stay.
      CnBanco.Execute("DELETE FROM DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS" & _
                      " WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

      ''-----------------------------------------
      '' Inicio Carrega Dados Nota Fiscais SAIDA
      ''-----------------------------------------

      Dim filtro As String

      Dim filtro_devolucao As String

      Dim filtro_recebimento As String

      St_Status.Text = "Aguarde... Gerando Filtro."
      Application.DoEvents()

      filtro = String.Empty

      filtro_devolucao = String.Empty

      filtro_recebimento = String.Empty

      ' filtro and filtro_devolucao are built clause for clause alike: positive CD_LANCAMENTO, the
      ' date range, company, branch and optional client. filtro_recebimento leaves out the date
      ' and CD_LANCAMENTO, so the prior-balance queries can apply their own cutoff date.
      filtro = " (CD_LANCAMENTO > 0) "

      filtro_devolucao = "(CD_LANCAMENTO > 0)"

      ' Both ends of BETWEEN are inclusive. A range of 01/01/2014 to 31/12/2014 compares against
      ' '2014-01-01' and '2014-12-31'.
      filtro = filtro & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & _
               "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

      filtro_devolucao = filtro_devolucao & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtInicial.Text), "yyyy-MM-dd") & _
                         "', 102) AND CONVERT(DATETIME, '" & Format(CDate(Me.txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

      ' Each ";" in the code list becomes an OR on the same column. The parentheses keep the ORs
      ' inside this AND term, so "1;2" gives "(CD_EMPRESA = 1 OR CD_EMPRESA = 2)".
      filtro = filtro & " AND (CD_EMPRESA = " & Replace(Me.txt_Empresa.Text, ";", " OR CD_EMPRESA = ") & ") "

      filtro_devolucao = filtro_devolucao & " AND (CD_EMPRESA = " & Replace(Me.txt_Empresa.Text, ";", " OR CD_EMPRESA = ") & ")"

      ' filtro_recebimento has no leading AND because the prior-balance queries append it after
      ' their own " AND ".
      filtro_recebimento = filtro_recebimento & " (CD_EMPRESA = " & Replace(Me.txt_Empresa.Text, ";", " OR CD_EMPRESA = ") & ")"

      filtro = filtro & " AND (CD_FILIAL = " & Replace(Me.txt_Filial.Text, ";", " OR CD_FILIAL = ") & ") "

      filtro_devolucao = filtro_devolucao & " AND (CD_FILIAL = " & Replace(Me.txt_Filial.Text, ";", " OR CD_FILIAL = ") & ")"

      filtro_recebimento = filtro_recebimento & " AND (CD_FILIAL = " & Replace(Me.txt_Filial.Text, ";", " OR CD_FILIAL = ") & ")"

      ' The client condition is added to all three filters only when Entidade is filled. A blank
      ' field reports every client of the company and branch.
      If Trim(Me.txt_Entidade.Text) <> "" Then
        filtro = filtro & " AND (CD_CLIENTE = " & Replace(Me.txt_Entidade.Text, ";", " OR CD_CLIENTE = ") & ")"
        filtro_devolucao = filtro_devolucao & " AND (CD_CLIENTE = " & Replace(Me.txt_Entidade.Text, ";", " OR CD_CLIENTE = ") & ")"
        filtro_recebimento = filtro_recebimento & " AND (CD_CLIENTE = " & Replace(Me.txt_Entidade.Text, ";", " OR CD_CLIENTE = ") & ")"
      End If

      ' Runs once per month from start to end, so a January-to-December range gives i = 0 to 11,
      ' twelve passes. The limit check above caps the loop at twelve passes.
      For i As Long = 0 To DateDiff(DateInterval.Month, CDate(Me.txt_DtInicial.Text), CDate(txt_DtFinal.Text))

        ' Inside the loop, status goes to the main form's st_Status label, not to this form's
        ' St_Status used elsewhere.
        frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Livro Razão - Meses."
        Application.DoEvents()

        ' Inserts a marker row per month with CD_CLIENTE 0, NR_DOCUMENTO 999999 and zero launch
        ' and installment numbers. It is dated start plus i months as an unseparated yyMMdd
        ' literal. AddMonths clamps the day, so a start of 31/01/2016 gives 29/02/2016 ("160229")
        ' for i = 1. The CD_CLIENTE > 0 condition in the summary below leaves these rows out. The
        ' stored company and branch come from Codigo_Empresa and Codigo_Filial, not from the typed
        ' fields.
        CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS(CD_USUARIO, " & _
                          "         CD_LANCAMENTO, NR_PARCELA, NR_PARCELAS, " & _
                          "    CD_EMPRESA, " & _
                          "            CD_FILIAL, " & _
                          "        CD_CLIENTE, " & _
                          "   DT_LANCAMENTO, " & _
                          "                                                          NR_DOCUMENTO) " & _
                         "SELECT " & vbTab & "                      " & vbTab & vbTab & _
                         "                           " & Codigo_Usuario & " , 0, " & _
                         "            0, " & _
                         "         0, " & _
                         "          " & Codigo_Empresa & ", " & Codigo_Filial & ", " & _
                         "0, " & _
                         "       '" & Format(CDate(txt_DtInicial.Text).AddMonths(i), "yyMMdd") & "', " & _
                         "999999")


        frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Livro Razão - Débito Anterior."
        Application.DoEvents()

        ' Prior debit balance: for each client, the sum of VL_LANCAMENTO over all titles dated
        ' before the first day of the month. It is stored in VL_SALDO_ANTERIOR_DEBITO and dated
        ' that first day. The month counts back from the end date: with an end of 31/12/2014, i =
        ' 0 gives "1412" & "01" = '141201' and i = 11 gives '140101'. The loop therefore covers
        ' the same months as the marker rows, in the opposite order. Only filtro_recebimento
        ' applies, so there is no lower date bound.
        CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS(CD_USUARIO, " & _
                          "         CD_LANCAMENTO, NR_PARCELA, NR_PARCELAS, " & _
                          "    CD_EMPRESA, " & _
                          "            CD_FILIAL, " & _
                          "        CD_CLIENTE, " & _
                          "    DT_LANCAMENTO, " & _
                          "                                                              VL_SALDO_ANTERIOR_DEBITO, " & _
                          "NR_DOCUMENTO) " & _
                         "SELECT " & vbTab & "                      " & vbTab & vbTab & _
                         "                           " & Codigo_Usuario & " , 0, " & _
                         "            0, " & _
                         "         0, " & _
                         "          " & Codigo_Empresa & ", " & Codigo_Filial & ", " & _
                         "CD_CLIENTE," & _
                         "'" & Format(CDate(txt_DtFinal.Text).AddMonths(-i), "yyMM") & "01', " & _
                         "SUM(VL_LANCAMENTO), " & _
                         "      999999 " & _
                         "FROM DBO.SRE_FINANCEIRO_TITULOS_ARECEBER_LIVRO_RAZAO_DUPLICATAS" & _
                         " WHERE DT_LANCAMENTO < '" & Format(CDate(txt_DtFinal.Text).AddMonths(-i), "yyMM") & "01'" & _
                         " AND " & filtro_recebimento & _
                         " GROUP BY CD_CLIENTE")


        frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Livro Razão - Crédito Anterior."
        Application.DoEvents()

        ' Same as the debit query, but sums the receipts view into VL_SALDO_ANTERIOR_CREDITO with
        ' the same cutoff, date and grouping. Each client gets one credit row per month in which
        ' it has earlier receipts.
        CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS(CD_USUARIO, " & _
                          "         CD_LANCAMENTO, NR_PARCELA, NR_PARCELAS, " & _
                          "    CD_EMPRESA, " & _
                          "            CD_FILIAL, " & _
                          "        CD_CLIENTE, " & _
                          "    DT_LANCAMENTO, " & _
                          "                                                              VL_SALDO_ANTERIOR_CREDITO, " & _
                          " NR_DOCUMENTO) " & _
                         "SELECT " & vbTab & "                      " & vbTab & vbTab & _
                         "                           " & Codigo_Usuario & " , 0, " & _
                         "            0, " & _
                         "         0, " & _
                         "          " & Codigo_Empresa & ", " & Codigo_Filial & ", " & _
                         "CD_CLIENTE," & _
                         "'" & Format(CDate(txt_DtFinal.Text).AddMonths(-i), "yyMM") & "01', " & _
                         "SUM(VL_LANCAMENTO), " & _
                         "        999999 " & _
                         "FROM DBO.SRE_FINANCEIRO_TITULOS_ARECEBER_LIVRO_RAZAO_DUPLICATAS_RECEBIMENTOS" & _
                         " WHERE DT_LANCAMENTO < '" & Format(CDate(txt_DtFinal.Text).AddMonths(-i), "yyMM") & "01'" & _
                         " AND " & filtro_recebimento & _
                         " GROUP BY CD_CLIENTE")
      Next

      ''------------
      '' Parcelas
      ''------------

      frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Livro Razão - Parcelas Débito."
      Application.DoEvents()

      ' Copies installments inside the period with their own dates and descriptive fields. The
      ' amount goes to VL_PARCELA; the prior-balance and receipt columns are not supplied for
      ' these rows.
      CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS(CD_USUARIO, " & _
                        "         CD_LANCAMENTO, CD_ORIGEM_DADOS, NR_PARCELA, " & _
                        "CD_EMPRESA, CD_FILIAL, " & _
                        "CD_CLIENTE, " & _
                        "DT_LANCAMENTO, " & _
                        "DS_OBS, " & _
                        "DS_REFERENTE, " & _
                        "DS_HISTORICO, " & _
                        "NR_DOCUMENTO, " & _
                        "NR_PARCELAS, " & _
                        "VL_PARCELA) " & _
                        "SELECT " & vbTab & "                   " & vbTab & vbTab & _
                  "                               " & Codigo_Usuario & " , " & _
                  "CD_LANCAMENTO, CD_ORIGEM_DADOS, NR_PARCELA, " & _
                  "CD_EMPRESA, CD_FILIAL, " & _
                  "CD_CLIENTE, " & _
                  "DT_LANCAMENTO, " & _
                  "DS_OBS, " & _
                  "DS_REFERENTE, " & _
                  "DS_HISTORICO, " & _
                  "NR_DOCUMENTO, " & _
                  "NR_PARCELAS, " & _
                  "VL_LANCAMENTO " & _
                        "FROM DBO.SRE_FINANCEIRO_TITULOS_ARECEBER_LIVRO_RAZAO_DUPLICATAS" & _
                        " WHERE (" & filtro & ")")

      ''--------------------
      '' Parcelas Recebidas 
      ''--------------------
      frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Livro Razão - Recebimetos Crédito."
      Application.DoEvents()

      ' Receipts inside the period go to VL_RECEBIMENTO, filtered by filtro_devolucao, which
      ' matches filtro clause for clause.
      CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS(CD_USUARIO, " & _
                          "         CD_LANCAMENTO, CD_ORIGEM_DADOS, NR_PARCELA, " & _
                          "CD_EMPRESA, CD_FILIAL, " & _
                          "CD_CLIENTE, " & _
                          "DT_LANCAMENTO, " & _
                          "DS_OBS, " & _
                          "DS_REFERENTE, " & _
                          "DS_HISTORICO, " & _
                          "NR_DOCUMENTO, " & _
                          "NR_PARCELAS, " & _
                          "VL_RECEBIMENTO) " & _
                          "SELECT " & vbTab & "                   " & vbTab & vbTab & _
                    "                               " & Codigo_Usuario & " , " & _
                    "CD_LANCAMENTO, CD_ORIGEM_DADOS, NR_PARCELA, " & _
                    "CD_EMPRESA, CD_FILIAL, " & _
                    "CD_CLIENTE, " & _
                    "DT_LANCAMENTO, " & _
                    "DS_OBS, " & _
                    "DS_REFERENTE, " & _
                    "DS_HISTORICO, " & _
                    "NR_DOCUMENTO, " & _
                    "NR_PARCELAS, " & _
                    "VL_LANCAMENTO " & _
                          "FROM DBO.SRE_FINANCEIRO_TITULOS_ARECEBER_LIVRO_RAZAO_DUPLICATAS_RECEBIMENTOS" & _
                          " WHERE (" & filtro_devolucao & ")")

      ''-------------------------------------------
      '' Devolução Créditos - Leva Data Emissão
      ''-------------------------------------------
      If Funcoes.Busca_Campo_Tabela(Me.Name, "X_EXIBIR_DEVOLUCOES_RAZAO_DUPLICATAS_CR", "SEL_FINANCEIRO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "") Then

        ' Returns are copied only when the configuration field for the current company and branch
        ' evaluates true. They also fill VL_RECEBIMENTO, so in the summary they lower a client's
        ' balance exactly as receipts do.
        frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Livro Razão - Devolução Crédito."
        Application.DoEvents()

        CnBanco.Execute("INSERT INTO DBO.TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS(CD_USUARIO, " & _
                    "         CD_LANCAMENTO, CD_ORIGEM_DADOS, NR_PARCELA, " & _
                    "CD_EMPRESA, CD_FILIAL, " & _
                    "CD_CLIENTE, " & _
                    "DT_LANCAMENTO, " & _
                    "DS_OBS, " & _
                    "DS_REFERENTE, " & _
                    "DS_HISTORICO, " & _
                    "NR_DOCUMENTO, " & _
                    "NR_PARCELAS, " & _
                    "VL_RECEBIMENTO) " & _
                    "SELECT " & vbTab & "                   " & vbTab & vbTab & _
              "                               " & Codigo_Usuario & " , " & _
              "CD_LANCAMENTO, CD_ORIGEM_DADOS, NR_PARCELA, " & _
              "CD_EMPRESA, CD_FILIAL, " & _
              "CD_CLIENTE, " & _
              "DT_LANCAMENTO, " & _
              "DS_OBS, " & _
              "DS_REFERENTE, " & _
              "DS_HISTORICO, " & _
              "NR_DOCUMENTO, " & _
              "NR_PARCELAS, " & _
              "VL_LANCAMENTO " & _
                    "FROM DBO.SRE_LIVRO_RAZAO_DEVOLUCAO" & _
                    " WHERE (" & filtro & ")")
      End If

      ''-------------------------------
      '' Fim Carrega Dados Nota Fiscais 
      ''-------------------------------

      filtro = String.Empty

      ' Reused for the three queries below and cleared after each Open.
      Dim filtro_recordset As String = String.Empty

      Dim rsConsulta As New ADODB.Recordset

      ''---------------------------------------------------------------------
      '' Monta Recordset - Saldos por Cliente
      ''---------------------------------------------------------------------

      With rsConsulta
        ' A client-side cursor makes RecordCount return the real row count. The empty check, the
        ' progress bar maximum and the I030 and J900 records all rely on it.
        .ActiveConnection = CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient

        If .State = 1 Then .Close()

        ' Groups the temporary rows per client, with name and CPF/CNPJ. VL_SALDO is prior credit
        ' minus prior debit. Only rows whose month equals the end date's month are kept, read from
        ' characters 4-5 of the text, so "31/12/2014" gives 12. Since the range spans at most
        ' twelve months, this selects the prior-balance rows dated the first of the final month
        ' (from i = 0) plus that month's installments and receipts.
        filtro_recordset = "select SUM(VL_PARCELA) AS VL_PARCELA, (SUM(VL_SALDO_ANTERIOR_CREDITO) - SUM(VL_SALDO_ANTERIOR_DEBITO)) AS VL_SALDO, " & _
                           "SUM(VL_RECEBIMENTO) AS VL_RECEBIMENTO, CD_CLIENTE, DS_CLIENTE, NR_CPFCNPJ_CLIENTE " & _
                           "from SRE_TMP_FINANCEIRO_CONTAS_ARECEBER_LIVRO_RAZAO_DUPLICATAS" & _
                           " WHERE (CD_USUARIO = " & Codigo_Usuario & ") AND (CD_CLIENTE > 0)" & _
                           " AND (MONTH(DT_LANCAMENTO) = " & Me.txt_DtFinal.Text.Substring(3, 2) & ")" & _
                           " GROUP BY CD_CLIENTE, DS_CLIENTE, NR_CPFCNPJ_CLIENTE"

        .Open(filtro_recordset,
                   Missing.Value,
                   ADODB.CursorTypeEnum.adOpenDynamic,
                   ADODB.LockTypeEnum.adLockReadOnly)
      End With

      filtro_recordset = String.Empty

      ' With no client rows, no record is written. The file created above is still closed empty,
      ' and the run ends with the success messages.
      If rsConsulta.RecordCount > 0 Then

        St_Status.Text = "Aguarde... Gerando Arquivo."
        Application.DoEvents()

        ProgressBar.Visible = True
        ProgressBar.Value = 0
        ' One step per client, advanced in the I550 loop.
        ProgressBar.Maximum = rsConsulta.RecordCount

        ' There is one counter per record type. Each block closer sums its block's counters plus 1
        ' for itself, and block 9 lists every counter in a 9900 line.
        Dim qt_0000 As Integer = 0
        Dim qt_0001 As Integer = 0
        Dim qt_0007 As Integer = 0
        Dim qt_0020 As Integer = 0
        Dim qt_0990 As Integer = 0
        Dim tot_bloco_0 As Integer = 0
        Dim qt_I001 As Integer = 0
        Dim qt_I012 As Integer = 0
        Dim qt_I015 As Integer = 0
        Dim qt_I030 As Integer = 0
        Dim qt_I500 As Integer = 0
        Dim qt_I510 As Integer = 0
        Dim qt_I550 As Integer = 0
        Dim qt_I555 As Integer = 0
        Dim qt_I990 As Integer = 0
        Dim tot_bloco_I As Integer = 0
        Dim qt_J001 As Integer = 0
        Dim qt_J900 As Integer = 0
        Dim qt_J930 As Integer = 0
        Dim qt_J990 As Integer = 0
        Dim tot_bloco_J As Integer = 0
        Dim qt_9001 As Integer = 0
        Dim qt_9900 As Integer = 0
        Dim qt_9990 As Integer = 0
        Dim qt_9999 As Integer = 0

        Dim DS_Entidade As String = String.Empty

        ' saldo_saldo is recomputed for each client. The other three accumulate across all clients
        ' for the I555 total.
        Dim saldo_saldo As Double = 0.0
        Dim saldo_devedor As Double = 0.0
        Dim saldo_recebimento As Double = 0.0
        Dim saldo_parcelas As Double = 0.0

        Dim rsEmpresa As New ADODB.Recordset
        With rsEmpresa
          .ActiveConnection = CnBanco
          .CursorLocation = ADODB.CursorLocationEnum.adUseClient

          If .State = 1 Then .Close()

          ' Looks up the typed company code. The row supplies the name, CNPJ, state, IE, RAIS,
          ' municipal registration and registry data for blocks 0 and I.
          filtro_recordset = "SELECT * FROM DBO.SEL_EMPRESAS WHERE (CD_EMPRESA = " & Me.txt_Empresa.Text & ")"

          .Open(filtro_recordset,
                     Missing.Value,
                     ADODB.CursorTypeEnum.adOpenDynamic,
                     ADODB.LockTypeEnum.adLockReadOnly)
        End With

        filtro_recordset = String.Empty

        If rsEmpresa.RecordCount > 0 Then

          ' Kept for the J900 record, which is written after rsEmpresa has been closed.
          DS_Entidade = rsEmpresa.Fields("DS_ENTIDADE").Value

          '' Bloco: 0 Abertura, Identificação

          ''-----------------------
          '' 0000 - ABERTURA DO LIVRO Razão com Informações do Empresário OU Sociedade Empresária
          ''-----------------------
          swTxt.Write("0000")
          ' Each record is written field by field: the type code, then "|" after the code and
          ' after every value, then WriteLine. A line therefore looks like
          ' "0000|LECD|01012014|31122014|...|0|".
          swTxt.Write("|")
          swTxt.Write("LECD")
          swTxt.Write("|")
          ' Removing the slashes turns dd/MM/yyyy into ddMMyyyy, so "01/01/2014" becomes
          ' "01012014".
          swTxt.Write(Replace(Me.txt_DtInicial.Text, "/", ""))
          swTxt.Write("|")
          swTxt.Write(Replace(Me.txt_DtFinal.Text, "/", ""))
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("DS_ENTIDADE").Value)
          swTxt.Write("|")
          ' "/", "." and "-" are stripped from the CNPJ, so "12.345.678/0001-90" becomes
          ' "12345678000190". Unlike NR_INSCMUNICIPAL, fields such as this one have no IsDBNull
          ' check and rely on the company row having a value.
          swTxt.Write(Replace(Replace(Replace(rsEmpresa.Fields("NR_CPFCNPJ").Value, "/", ""), ".", ""), "-", ""))
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("DS_UF").Value)
          swTxt.Write("|")
          swTxt.Write(Replace(Replace(Replace(rsEmpresa.Fields("NR_IE").Value, ".", ""), "-", ""), "/", ""))
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("CD_RAIS").Value)
          swTxt.Write("|")
          ' A null municipal registration writes an empty field, so the number of separators in
          ' the line stays the same.
          If IsDBNull(rsEmpresa.Fields("NR_INSCMUNICIPAL").Value) Then
            swTxt.Write("")
          Else
            swTxt.Write(rsEmpresa.Fields("NR_INSCMUNICIPAL").Value)
          End If
          swTxt.Write("|")
          swTxt.Write("0")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_0000 += 1

          ''-----------------------
          '' 0001 - Abertura do Bloco 0
          ''-----------------------
          swTxt.Write("0001")
          swTxt.Write("|")
          swTxt.Write("0")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_0001 += 1

          ''-----------------------
          '' 0007 - INSCRIÇÃO MUNICIPAL NA FONTE PAGADORA
          ''-----------------------
          swTxt.Write("0007")
          swTxt.Write("|")
          ' Two separate lookups, by company and branch, fetch the branch's state and municipal
          ' registration; the company row's values are not used in this record.
          swTxt.Write(Busca_Campo_Tabela(Me.Name, "DS_UF", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Me.txt_Empresa.Text & " AND CD_FILIAL = " & Me.txt_Filial.Text, ""))
          swTxt.Write("|")
          swTxt.Write(Busca_Campo_Tabela(Me.Name, "NR_INSCMUNICIPAL", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Me.txt_Empresa.Text & " AND CD_FILIAL = " & Me.txt_Filial.Text, ""))
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_0007 += 1

          ''-----------------------
          '' 0020
          ''-----------------------
          swTxt.Write("0020")
          swTxt.Write("|")
          swTxt.Write(Replace(Replace(Replace(rsEmpresa.Fields("NR_CPFCNPJ").Value, "/", ""), ".", ""), "-", ""))
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("DS_UF").Value)
          swTxt.Write("|")
          swTxt.Write(Replace(Replace(Replace(rsEmpresa.Fields("NR_IE").Value, ".", ""), "-", ""), "/", ""))
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("CD_RAIS").Value)
          swTxt.Write("|")
          If IsDBNull(rsEmpresa.Fields("NR_INSCMUNICIPAL").Value) Then
            swTxt.Write("")
          Else
            swTxt.Write(rsEmpresa.Fields("NR_INSCMUNICIPAL").Value)
          End If
          swTxt.Write("|")
          If IsDBNull(rsEmpresa.Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value) Then
            swTxt.Write("")
          Else
            swTxt.Write(rsEmpresa.Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value)
          End If
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_0020 += 1

          ''-----------------------
          '' 0990 - ENCERRAMENTO DO BLOCO 0
          ''-----------------------
          tot_bloco_0 = qt_0000 + qt_0001 + qt_0007 + qt_0020 + 1
          ' The block 0 total is the four record counters plus 1 for this 0990 line, which gives 5
          ' when the company exists.
          swTxt.Write("0990")
          swTxt.Write("|")
          swTxt.Write(tot_bloco_0)
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_0990 += 1

          ''-----------------------
          '' I001 - ABERTURA DO BLOCO I
          ''-----------------------
          swTxt.Write("I001")
          swTxt.Write("|")
          swTxt.Write("Z")
          swTxt.Write("|")
          swTxt.Write("3.00")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I001 += 1

          ''-----------------------
          '' I012 - NÚMERO DO LIVRO  - É Exigido
          ''-----------------------
          swTxt.Write("I012")
          swTxt.Write("|")
          ' Order number and nature come straight from the form. Validation only ensured the
          ' number is numeric and the nature is not blank.
          swTxt.Write(Me.txt_Nr_Ordem_Livro.Text)
          swTxt.Write("|")
          swTxt.Write(Me.txt_Natureza_Livro.Text)
          swTxt.Write("|")
          swTxt.Write("0")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I012 += 1

          ''-----------------------
          '' I015
          ''-----------------------
          swTxt.Write("I015")
          swTxt.Write("|")
          ' Writes the label's text with spaces removed, not the text of the validated
          ' txt_Conta_Escrit_Resumida box.
          swTxt.Write(Replace(Me.lbl_Conta_Escrit_Resumida.Text, " ", ""))
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I015 += 1

          ''-----------------------
          '' I030 - TERMO DE ABERTURA
          ''-----------------------
          swTxt.Write("I030")
          swTxt.Write("|")
          swTxt.Write("TERMO DE ABERTURA")
          swTxt.Write("|")
          swTxt.Write(Me.txt_Nr_Ordem_Livro.Text)
          swTxt.Write("|")
          swTxt.Write(Me.txt_Natureza_Livro.Text)
          swTxt.Write("|")
          ' The client count from the summary query; J900 repeats the same value.
          swTxt.Write(rsConsulta.RecordCount)
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("DS_ENTIDADE").Value)
          swTxt.Write("|")
          If IsDBNull(rsEmpresa.Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value) Then
            swTxt.Write("")
          Else
            swTxt.Write(rsEmpresa.Fields("NR_INSCRICAO_JUNTA_COMERCIAL").Value)
          End If
          swTxt.Write("|")
          swTxt.Write(Replace(Replace(Replace(rsEmpresa.Fields("NR_CPFCNPJ").Value, "/", ""), ".", ""), "-", ""))
          swTxt.Write("|")
          If IsDBNull(rsEmpresa.Fields("DT_REGISTRO_JUNTA_COMERCIAL").Value) Then
            swTxt.Write("")
          Else
            ' A registry date of 15/06/2005 is written as "15062005"; a null date leaves the field
            ' empty.
            swTxt.Write(Format(CDate(rsEmpresa.Fields("DT_REGISTRO_JUNTA_COMERCIAL").Value), "ddMMyyyy"))
          End If
          swTxt.Write("|")
          swTxt.Write(rsEmpresa.Fields("DS_CIDADE").Value)
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I030 += 1

          ''-----------------------
          '' I500 - REGISTRO DE TEXTO LIVRE - REGISTRO FIXO
          ''-----------------------
          swTxt.Write("I500")
          swTxt.Write("|")
          swTxt.Write("7")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I500 += 1

          ''-----------------------
          '' I510 - CABEÇALHO DO RAZÃO AUXILIAR 
          ''-----------------------
          ''COD_CLI       CODIGO                                    N      000009  000009    Código do Cliente
          ''DSC_CLI       RAZAO SOCIAL                              C      000030  000032    Razão Social do Cliente
          ''CNPJ_CLI      NUMERO DO CNPJ                            C      000018  000018    CNPJ do Cliente
          ''DTA_LCTO      DATA                                      C      000010  000010    Data do Lançamento
          ''HIS_LCTO      HISTORICO                                 C      000036  000038    Histórico da Operação NF-DV/DEV/CRD
          ''DEB_LCTO      DEBITO                                    N      000013  000002    Débito
          ''CRE_LCTO      CREDITO                                   N      000013  000002    Crédito
          ''SAL_LCTO      SALDO                                     N      000013  000002    Saldo
          swTxt.Write("I510")
          ' Eight I510 lines describe the ledger columns, following the layout table above. Each
          ' gives a name, a label, type N or C and two sizes. The three money columns carry an
          ' extra 15 after the 2. qt_I510 ends at 8.
          swTxt.Write("|")
          swTxt.Write("COD_CLI")
          swTxt.Write("|")
          swTxt.Write("CODIGO")
          swTxt.Write("|")
          swTxt.Write("N")
          swTxt.Write("|")
          swTxt.Write("9")
          swTxt.Write("|")
          swTxt.Write("9")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("DSC_CLI")
          swTxt.Write("|")
          swTxt.Write("RAZAO SOCIAL")
          swTxt.Write("|")
          swTxt.Write("C")
          swTxt.Write("|")
          swTxt.Write("30")
          swTxt.Write("|")
          swTxt.Write("32")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("CNPJ_CLI")
          swTxt.Write("|")
          swTxt.Write("CNPJ")
          swTxt.Write("|")
          swTxt.Write("C")
          swTxt.Write("|")
          swTxt.Write("18")
          swTxt.Write("|")
          swTxt.Write("18")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("DTA_LCTO")
          swTxt.Write("|")
          swTxt.Write("DATA")
          swTxt.Write("|")
          swTxt.Write("C")
          swTxt.Write("|")
          swTxt.Write("10")
          swTxt.Write("|")
          swTxt.Write("10")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("HIS_LCTO")
          swTxt.Write("|")
          swTxt.Write("HISTORICO")
          swTxt.Write("|")
          swTxt.Write("C")
          swTxt.Write("|")
          swTxt.Write("36")
          swTxt.Write("|")
          swTxt.Write("38")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("DEB_LCTO")
          swTxt.Write("|")
          swTxt.Write("DEBITO")
          swTxt.Write("|")
          swTxt.Write("N")
          swTxt.Write("|")
          swTxt.Write("13")
          swTxt.Write("|")
          swTxt.Write("2")
          swTxt.Write("|")
          swTxt.Write("15")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("CRE_LCTO")
          swTxt.Write("|")
          swTxt.Write("CREDITO")
          swTxt.Write("|")
          swTxt.Write("N")
          swTxt.Write("|")
          swTxt.Write("13")
          swTxt.Write("|")
          swTxt.Write("2")
          swTxt.Write("|")
          swTxt.Write("15")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1

          swTxt.Write("I510")
          swTxt.Write("|")
          swTxt.Write("SAL_LCTO")
          swTxt.Write("|")
          swTxt.Write("SALDO")
          swTxt.Write("|")
          swTxt.Write("N")
          swTxt.Write("|")
          swTxt.Write("13")
          swTxt.Write("|")
          swTxt.Write("2")
          swTxt.Write("|")
          swTxt.Write("15")
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I510 += 1
        End If
        rsEmpresa.Close()
        rsEmpresa = Nothing

        ' Writes two I550 lines per client: first the code, name and CPF/CNPJ, then "SALDO" with
        ' the computed balance. qt_I550 therefore ends at twice the client count.
        Do While Not rsConsulta.EOF

          ''-----------------------
          '' I550 - MOVIMENTAÇÃO DO RAZÃO AUXILIAR - JUNTA CLIENTE COM O SALDO
          ''-----------------------
          swTxt.Write("I550")
          swTxt.Write("|")
          swTxt.Write(rsConsulta.Fields("CD_CLIENTE").Value)
          swTxt.Write("|")
          swTxt.Write(rsConsulta.Fields("DS_CLIENTE").Value)
          swTxt.Write("|")
          swTxt.Write(Replace(Replace(Replace(rsConsulta.Fields("NR_CPFCNPJ_CLIENTE").Value, ".", ""), "/", ""), "-", ""))
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I550 += 1

          ''-----------------------
          '' I550 - MOVIMENTAÇÃO DO RAZÃO AUXILIAR
          ''-----------------------
          swTxt.Write("I550")
          swTxt.Write("|")
          swTxt.Write("SALDO")
          swTxt.Write("|")

          saldo_saldo = 0.0
          ' The client balance is the absolute prior balance plus installments minus receipts.
          ' Example: prior debit 800 and prior credit 300 give VL_SALDO -500; with installments
          ' 200 and receipts 150 the result is 500 + 200 - 150 = 550. A prior credit surplus of
          ' 500 gives the same 550. A NULL sum in any of the three columns makes CDbl throw, which
          ' sends control to the Catch.
          saldo_saldo = (IIf(CDbl(rsConsulta.Fields("VL_SALDO").Value) < 0, _
                               CDbl(rsConsulta.Fields("VL_SALDO").Value) * -1, _
                               CDbl(rsConsulta.Fields("VL_SALDO").Value)) + _
                               CDbl(rsConsulta.Fields("VL_PARCELA").Value)) - _
                               CDbl(rsConsulta.Fields("VL_RECEBIMENTO").Value)

          ' "Standard" formats with thousands grouping and two decimals in the current culture.
          ' Removing "." drops the grouping where the culture uses "." for it, so under pt-BR
          ' "1.234,56" is written as "1234,56".
          swTxt.Write(Replace(Format(saldo_saldo, "standard"), ".", ""))
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_I550 += 1

          ' The running total keeps the signed VL_SALDO, unlike the client line, which uses the
          ' absolute value.
          saldo_devedor = saldo_devedor + CDbl(rsConsulta.Fields("VL_SALDO").Value)
          saldo_recebimento = saldo_recebimento + CDbl(rsConsulta.Fields("VL_RECEBIMENTO").Value)
          saldo_parcelas = saldo_parcelas + CDbl(rsConsulta.Fields("VL_PARCELA").Value)

          ProgressBar.Value = ProgressBar.Value + 1

          rsConsulta.MoveNext()
        Loop

        ''-----------------------
        '' I555 - Total Duplicatas a Receber
        ''-----------------------

        swTxt.Write("I555")
        swTxt.Write("|")
        swTxt.Write("TOTAL GERAL DE DUPLICATAS A RECEBER")
        swTxt.Write("|")
        ' The total takes the absolute value of the summed prior balances, subtracts receipts and
        ' adds installments. With two clients at VL_SALDO -500 and +100 and no movement, the
        ' client lines show 500 and 100 but the total shows 400.
        swTxt.Write(Replace(Format((IIf(saldo_devedor < 0, _
                                      (saldo_devedor * -1), _
                                       saldo_devedor) - _
                                       saldo_recebimento) + _
                                       saldo_parcelas, "standard"), ".", ""))
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_I555 += 1

        ' With the company found and 10 clients: 1 + 1 + 1 + 1 + 1 + 8 + 20 + 1, plus 1 for I990,
        ' gives 35.
        tot_bloco_I = qt_I001 + qt_I012 + qt_I015 + qt_I030 + qt_I500 + qt_I510 + qt_I550 + qt_I555 + 1

        swTxt.Write("I990")
        swTxt.Write("|")
        swTxt.Write(tot_bloco_I)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_I990 += 1

        ''-----------------------
        '' J001 - REGISTRO FIXO
        ''-----------------------

        swTxt.Write("J001")
        swTxt.Write("|")
        swTxt.Write("0")
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_J001 += 1

        ''-----------------------
        '' J900 - Termo de Encerramento
        '' Se o SPED do ECD não tiver Termo de Abertura e Encerramento não será aceito
        ''-----------------------
        swTxt.Write("J900")
        ' The closing term repeats order number, nature, company name and client count, plus the
        ' period with slashes removed. DS_Entidade is empty if the company row was missing.
        swTxt.Write("|")
        swTxt.Write("TERMO DE ENCERRAMENTO")
        swTxt.Write("|")

        swTxt.Write(Me.txt_Nr_Ordem_Livro.Text)
        swTxt.Write("|")
        swTxt.Write(Me.txt_Natureza_Livro.Text)
        swTxt.Write("|")
        swTxt.Write(DS_Entidade)
        swTxt.Write("|")
        ' After the loop has reached EOF, the client-side recordset still reports the same
        ' RecordCount written in I030.
        swTxt.Write(rsConsulta.RecordCount)
        swTxt.Write("|")
        swTxt.Write(Replace(Me.txt_DtInicial.Text, "/", ""))
        swTxt.Write("|")
        swTxt.Write(Replace(Me.txt_DtFinal.Text, "/", ""))
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_J900 += 1

        '' Obter dados do contador

        Dim rsContador As New ADODB.Recordset

        With rsContador
          .ActiveConnection = CnBanco
          .CursorLocation = ADODB.CursorLocationEnum.adUseClient

          ' Accountant data come from the branch row of the typed company and branch. J930 is
          ' written only if that row exists; otherwise qt_J930 stays 0.
          filtro_recordset = "SELECT CD_CONTADOR, DS_CONTADOR, NR_CPFCNPJ_CONTADOR, NR_CRC_CONTADOR " & _
                             "FROM DBO.SEL_EMPRESAS_FILIAIS " & _
                             "WHERE (CD_EMPRESA = " & Me.txt_Empresa.Text & " AND CD_FILIAL = " & Me.txt_Filial.Text & ")"

          .Open(filtro_recordset,
                     Missing.Value,
                     ADODB.CursorTypeEnum.adOpenDynamic,
                     ADODB.LockTypeEnum.adLockReadOnly)
        End With

        filtro_recordset = String.Empty

        If rsContador.RecordCount > 0 Then

          swTxt.Write("J930")
          swTxt.Write("|")
          swTxt.Write(rsContador.Fields("DS_CONTADOR").Value)
          swTxt.Write("|")
          swTxt.Write(Replace(Replace(Replace(rsContador.Fields("NR_CPFCNPJ_CONTADOR").Value, ".", ""), "/", ""), "-", ""))
          swTxt.Write("|")
          swTxt.Write("Contador")
          swTxt.Write("|")
          swTxt.Write("900")
          swTxt.Write("|")
          swTxt.Write(rsContador.Fields("NR_CRC_CONTADOR").Value)
          swTxt.Write("|")
          swTxt.WriteLine()
          qt_J930 += 1
        End If

        rsContador.Close()
        rsContador = Nothing

        ' Adds 1 for J001, 1 for J900, 1 or 0 for J930 and 1 for J990 itself, so the total is 4 or
        ' 3.
        tot_bloco_J = qt_J001 + qt_J900 + qt_J930 + 1

        swTxt.Write("J990")
        swTxt.Write("|")
        swTxt.Write(tot_bloco_J)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_J990 += 1

        '' 9   ENCERRAMENTO DO ARQUIVO DIGITAL

        swTxt.Write("9001")
        ' Block 9 starts with 9001, then one 9900 line per record type giving that type's counter.
        ' A type that never occurred, such as J930 without an accountant, is still listed with 0.
        swTxt.Write("|")
        swTxt.Write("0")
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9001 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("0000")
        swTxt.Write("|")
        swTxt.Write(qt_0000)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("0001")
        swTxt.Write("|")
        swTxt.Write(qt_0001)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("0007")
        swTxt.Write("|")
        swTxt.Write(qt_0007)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("0020")
        swTxt.Write("|")
        swTxt.Write(qt_0020)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("0990")
        swTxt.Write("|")
        swTxt.Write(qt_0990)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I001")
        swTxt.Write("|")
        swTxt.Write(qt_I001)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I012")
        swTxt.Write("|")
        swTxt.Write(qt_I012)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I015")
        swTxt.Write("|")
        swTxt.Write(qt_I015)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I030")
        swTxt.Write("|")
        swTxt.Write(qt_I030)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I500")
        swTxt.Write("|")
        swTxt.Write(qt_I500)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I510")
        swTxt.Write("|")
        swTxt.Write(qt_I510)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I550")
        swTxt.Write("|")
        swTxt.Write(qt_I550)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I555")
        swTxt.Write("|")
        swTxt.Write(qt_I555)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("I990")
        swTxt.Write("|")
        swTxt.Write(qt_I990)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("J001")
        swTxt.Write("|")
        swTxt.Write(qt_J001)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("J900")
        swTxt.Write("|")
        swTxt.Write(qt_J900)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("J930")
        swTxt.Write("|")
        swTxt.Write(qt_J930)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("J990")
        swTxt.Write("|")
        swTxt.Write(qt_J990)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("9001")
        swTxt.Write("|")
        swTxt.Write(qt_9001)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("9900")
        swTxt.Write("|")
        ' By this point 19 type lines have been written, so qt_9900 is 19. The +3 covers this line
        ' and the 9990 and 9999 entries that follow, giving 22.
        swTxt.Write(qt_9900 + 3)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        ' qt_9990 and qt_9999 are incremented before their 9900 lines, so those lines report 1
        ' even though the 9990 and 9999 records come later.
        qt_9990 += 1
        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("9990")
        swTxt.Write("|")
        swTxt.Write(qt_9990)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        qt_9999 += 1
        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write("9999")
        swTxt.Write("|")
        swTxt.Write(qt_9999)
        swTxt.Write("|")
        swTxt.WriteLine()
        qt_9900 += 1

        ' Writes qt_9900, which after the three increments above is 22.
        swTxt.Write("9990")
        swTxt.Write("|")
        swTxt.Write("9900")
        swTxt.Write("|")
        swTxt.Write(qt_9900)
        swTxt.Write("|")
        swTxt.WriteLine()

        swTxt.Write("9999")
        swTxt.Write("|")
        swTxt.Write("9999")
        swTxt.Write("|")
        ' Sums every line written. With the company, 10 clients and an accountant: 5 + 35 + 4 + 1
        ' (9001) + 22 + 1 (9990) + 1 (9999) = 69. No WriteLine follows, so the file ends without a
        ' line break.
        swTxt.Write(tot_bloco_0 + tot_bloco_I + tot_bloco_J + qt_9001 + qt_9900 + qt_9990 + 1) '' Número Incremental + 1 = Linhas
        swTxt.Write("|")

      End If
      ' Runs whether or not client rows were found.
      rsConsulta.Close()
      rsConsulta = Nothing

      ' Closing flushes the buffered text; until then the file on disk may be incomplete.
      swTxt.Close()

      Call Loading_Fim()

      ' Static keeps js between calls, but it is overwritten with Now each time, so only this
      ' run's end time is used.
      Static js As Date

      js = Now()

      caixa_2 = js.Subtract(jq)

      ' Nodes are appended without clearing, so each run adds four more lines below those of
      ' earlier runs.
      Me.TreeView.Nodes.Add("Informações Arquivo.")
      Me.TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & nr_documento & ".txt")
      ' Both figures give the whole elapsed time in different units, not minutes plus leftover
      ' seconds. For example, 90 seconds shows as 1.500000 minutes and 90.000000 seconds.
      Me.TreeView.Nodes.Add("Tempo decorrido: " & caixa_2.TotalMinutes.ToString("0.000000") & " minutos e " & caixa_2.TotalSeconds.ToString("0.000000") & " segundos")
      Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")

      caixa_2 = Nothing

      St_Status.Text = "Pronto."

      Application.DoEvents()

    Catch ex As Exception
      ' On any error inside the Try, the writer is closed, leaving whatever was already written on
      ' disk, and the loading indicator is stopped. Rows already inserted into the temporary table
      ' stay until this user's next run deletes them.
      swTxt.Close()
      Call Loading_Fim()
      ' Trata_Erros receives the message together with this method's name under "Natureza do
      ' Evento".
      Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
    End Try

  End Sub

End Class
