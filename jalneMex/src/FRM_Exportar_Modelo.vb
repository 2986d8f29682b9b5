Imports ADODB
Imports System.IO
Imports System.Text

Public Class frm_Exportar_Modelo

    Dim Ds_Software_NFSE As String = ""
    Dim Cod_Rais_Municipio As String = ""
    Public Nr_Ambiente_NFSE As String = ""
    Dim Ds_Caminho_Arquivo_RPS As String = ""

    ''' <summary>
    ''' Lets the user pick the output folder; on OK the chosen path replaces txt_Caminho_Arquivo,
    ''' and on cancel the box keeps its text. That text is the folder all three writers build their
    ''' file paths from, and GerarRegistrosModelo21_22 creates it if it doesn't exist yet.
    ''' </summary>
    Private Sub btn_PesqArquivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_PesqArquivo.Click

        Try

            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString


        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Closes the form when the key code equals Cd_Sair and Shift is not held; e.Shift is a
    ''' Boolean, so comparing it with 0 tests for False. btn_Sair_Click sends this same key through
    ''' SendKeys rather than calling Close itself.
    ''' </summary>
    Private Sub frm_Exportar_RPS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            '--> Registra Atalho das Teclas com as Funções do Menu Bar 
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                '--> Libera Tecla
                e.Handled = False
                '--> Procedimento para Sair
                Me.Close()
            End If

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Passes the form and the event to Enter_Tab for every key press that reaches the form, so
    ''' this handling lives in one place for all fields.
    ''' </summary>
    Private Sub frm_Exportar_RPS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            '--> Transforma ENTER em TAB 
            Call Enter_Tab(Me, e)

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Assigns img_Menus to the menu bar and sets three button images by fixed index (7, 20 and 9);
    ''' an index beyond the list's size throws, and that error is shown through MsgBox instead of
    ''' Trata_Erros. Called once from frm_Exportar_Modelo_Load.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            '--> Carrega Botões com Figuras
            Me.bar_Menu.ImageList = img_Menus
            '--> Imagens Menu Principal
            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Fills DataInicial and DataFinal with the earliest and latest DATAEMISSAO in
    ''' SEL_NFSE_FATURAMENTO matching Filtro, both formatted dd/MM/yyyy. Filtro is placed after
    ''' WHERE as it is, so it must be a complete SQL condition; an empty value leaves a bare WHERE
    ''' and the resulting error goes to Trata_Erros. The parameters are untyped, so the caller's
    ''' variables receive strings, and when nothing matches both keep whatever the caller put in
    ''' them.
    ''' </summary>
    Private Sub CarregarDataEmissaoInicialFinal(ByVal Filtro, ByRef DataInicial, ByRef DataFinal)

        Dim RsDataInicialFinal As New ADODB.Recordset

        ' The Finally below runs whether or not Open or the field reads threw, so the recordset is
        ' closed in both cases.
        Try

            With RsDataInicialFinal
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open(String.Format("SELECT MIN(DATAEMISSAO) AS DATA_INICIAL, MAX(DATAEMISSAO) AS DATA_FINAL FROM DBO.SEL_NFSE_FATURAMENTO WHERE {0}", Filtro), CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                ' MIN and MAX always return one row, even when nothing matches, so RecordCount
                ' alone can't detect an empty result; the DBNull test on DATA_INICIAL is what
                ' leaves the outputs untouched in that case.
                If .RecordCount > 0 AndAlso Not IsDBNull(.Fields("DATA_INICIAL").Value) Then
                    DataInicial = Format(CDate(.Fields("DATA_INICIAL").Value), "dd/MM/yyyy")
                    DataFinal = Format(CDate(.Fields("DATA_FINAL").Value), "dd/MM/yyyy")
                End If

            End With

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        Finally

            '--> Fecha o Recordset
            If RsDataInicialFinal.State = ADODB.ObjectStateEnum.adStateOpen Then RsDataInicialFinal.Close()
            RsDataInicialFinal = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Starts the whole export; all validation and error handling happen inside
    ''' GerarRegistrosModelo21_22.
    ''' </summary>
    Private Sub btn_Executar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Executar.Click
        GerarRegistrosModelo21_22()
    End Sub
    ''' <summary>
    ''' Validates the form, then runs the export in a fixed order: file name, volume number, master
    ''' file, item file, recipient file. Each writer reports failure only through falhaGeracao, so
    ''' the generator checks it after every call and stops at the first failure, which also keeps
    ''' the stored volume from advancing. Exceptions thrown outside the writers' own Try blocks,
    ''' such as while building the name, reading the volume or opening a recordset, end up in this
    ''' method's last Catch.
    ''' </summary>
    Private Sub GerarRegistrosModelo21_22()
        'destinto ao Modelo 21

        '--> Verifica se o Caminho do Arquivo Existe e Cria Caso Não Encontre 
        Try
            ' An empty or invalid path makes CreateDirectory throw; the Catch reports it and
            ' leaves before any validation or query runs. An existing folder is reused, and files
            ' in it with the same names are overwritten later by the writers.
            If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
                Call System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If
        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine &
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

        '--> Verifica se a Data Inicial foi Preenchida 
        If Not IsDate(txt_DtInicial.Text) Then
            ' Each check below only marks its field and doesn't stop, so one click flags every
            ' missing or invalid field at once; the decision to stop is taken afterwards from the
            ' error provider's state.
            Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        '--> Verifica se a Data Final foi Preenchida 
        If Not IsDate(txt_DtFinal.Text) Then
            Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        '--> Verifica se o Campo Empresa foi Preenchida 
        If Not IsNumeric(txt_Empresa.Text) Then
            ' IsNumeric is the only guard on company, branch and series; these texts are later
            ' pasted into SQL as numbers, so every query builder relies on these checks having
            ' passed.
            Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        '--> Verifica se o Campo Filial foi Preenchida 
        If Not IsNumeric(txt_Filial.Text) Then
            Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        '--> Verifica se o Campo Série foi Preenchido 
        If Not IsNumeric(txt_SerieNF.Text) Then
            Call Provider_Erro(Variaveis.ErrorProvider, txt_SerieNF, "O Código da Série é Obrigatório.")
        End If


        '--> Verifica se a Data Inicial é Menor do que a Data Final 
        If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
            ' The order check runs only when both texts parse as dates, so a missing date isn't
            ' reported twice; the error is attached to the initial date field even though either
            ' date may be the one to change.
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If

        '--> Verifica se Existe Erros
        If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
            ' When Verifica_ErrorProvider returns True the export is abandoned before
            ' Loading_Inicia, so no loading state has to be undone; Seta_Foco_Erro receives the
            ' provider and the form.
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        '--> Permite que o Sistema execute outros eventos nesse intervalo...
        Application.DoEvents()

        Try
            ' Loading_Inicia is paired with Loading_Fim on every exit: the success path below,
            ' this method's Catch, and each writer's Catch before it sets falhaGeracao.
            Call Loading_Inicia()

            ' Measures the run so the elapsed time can be reported in the tree view at the end.
            Dim _timer As Stopwatch = New Stopwatch()
            _timer.Start()

            nomeArquivo = MontarNomeArquivo()

            ' Reads NR_ULTIMO_VOLUME for the chosen company, branch and series; the value becomes
            ' the three-digit extension of all three files, so 7 gives .007. It is stored in the
            ' field before any writer runs because each writer builds its path from
            ' Me.volumeGeracao, and the recipient writer later saves volumeGeracao + 1 back to the
            ' same row.
            volumeGeracao = retornarValorConsulta(Of Integer)(String.Format("SELECT NR_ULTIMO_VOLUME FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1} AND CD_SERIE = {2}", txt_Empresa.Text, txt_Filial.Text, txt_SerieNF.Text), 1, False)

            ' The flag lives in a class field and survives between clicks, so it is reset here;
            ' otherwise a failure in an earlier run would make the first check below stop the
            ' export right after a successful master file.
            falhaGeracao = False

            ' The master file goes first and the recipient file last because only
            ' gerarArquivoDadosDestinarario updates NR_ULTIMO_VOLUME; stopping after a failed
            ' master or item file therefore leaves the volume number where it was, so a rerun
            ' writes the same extension again.
            gerarArquivoMestre()
            If falhaGeracao Then Exit Sub

            gerarArquivoItensFiscal()
            If falhaGeracao Then Exit Sub

            gerarArquivoDadosDestinarario()
            If falhaGeracao Then Exit Sub

            ' Minutes and Seconds are the components of the elapsed TimeSpan, not totals, and the
            ' plural s is added only from 2 upwards; a run of 75 seconds prints 1 minuto e 15
            ' segundos, and a run under one second prints 0 minuto e 0 segundo.
            TreeView.Nodes.Add($"Tempo decorrido: {_timer.Elapsed.Minutes} minuto{If(_timer.Elapsed.Minutes >= 2, "s", "")} e {_timer.Elapsed.Seconds} segundo{If(_timer.Elapsed.Seconds >= 2, "s", "")}")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            ' An empty node separates this run's messages from those of the next run, since the
            ' tree view is not cleared between exports.
            TreeView.Nodes.Add("")

            ' Hidden here once all three files are done; Loading_Fim and the status text follow on
            ' the same path.
            ProgressBar.Visible = False

            Call Loading_Fim()

            st_Status.Text = "Pronto."

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Loading_Fim()
            ' Errors from MontarNomeArquivo, the volume lookup or a writer's recordset Open land
            ' here; Trata_Erros receives the message plus this method's name, and the export
            ' stops.
            Call Trata_Erros(Except.Message & vbNewLine &
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Class-level SQL text that the three writers clear after opening their recordsets; the
    ''' Validating handlers declare a local SqlPesq of their own, which hides this field inside
    ''' them.
    ''' </summary>
    Dim SqlPesq As String = ""


    ''' <summary>
    ''' Builds the master query: one result row per group of document header columns plus the
    ''' material's NR_TIPO_UTILIZACAO and NR_TIPO_ASSINATURA, from TBL_NOTAS_FATURAMENTO unioned
    ''' with TBL_NOTAS_EMITIDAS. VL_ISENTAS_ICMS and VL_OUTRAS_ICMS are summed over the items in
    ''' each group. Because the material columns take part in the grouping, a document whose items
    ''' differ there yields one row per combination. Company, branch, series and document numbers
    ''' are pasted in as text, so they must already be numeric.
    ''' </summary>
    Private Function MontarSqlPesquisaMestre() As String


        Dim str As New StringBuilder()

        str.Append("SELECT " & vbNewLine)
        str.Append("ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("ENT.NR_IE, " & vbNewLine)
        str.Append("ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("CID.DS_UF, " & vbNewLine)
        str.Append("FATUR.DS_OBS, " & vbNewLine & "")
        str.Append("ENT.CD_ENTIDADE, " & vbNewLine)
        ' DT_EMISSAO is returned already formatted as yyyyMMdd text, which the writer copies into
        ' an 8-character field without further conversion.
        str.Append("FORMAT(FATUR.DT_EMISSAO, 'yyyyMMdd') AS DT_EMISSAO, " & vbNewLine)
        str.Append("EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("FATUR.CD_SERIE_NF, " & vbNewLine)
        str.Append("FATUR.NR_DOCUMENTO, " & vbNewLine)
        str.Append("FATUR.VL_TOTAL, " & vbNewLine)
        str.Append("FATUR.VL_BASE_ICMS, " & vbNewLine)
        str.Append("FATUR.VL_ICMS, " & vbNewLine)
        ' These two sums are the only aggregates; every other selected column has to appear in the
        ' GROUP BY below, in both halves of the UNION.
        str.Append("SUM(FATITENS.VL_ISENTAS_ICMS) AS VL_ISENTAS_ICMS, " & vbNewLine)
        str.Append("SUM(FATITENS.VL_OUTRAS_ICMS) AS VL_OUTRAS_ICMS, " & vbNewLine)
        str.Append("FATUR.CD_STATUS, " & vbNewLine)
        ' yyMM gives four characters, matching the 4-character reference field written by
        ' gerarArquivoMestre.
        str.Append("FORMAT(FATUR.DT_EMISSAO, 'yyMM') AS ANOMESREFERENCIA, " & vbNewLine)
        ' TELEFONE and TELEFONE_PRINCIPAL are the same DDD plus number concatenation; the master
        ' writer reads only TELEFONE_PRINCIPAL.
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE, " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE_PRINCIPAL, " & vbNewLine)
        str.Append("EMP.NR_CNPJCPF as NR_CNPJCPF_EMIT, " & vbNewLine)
        ' cd_nota is CD_LANCAMENTO in this half and CD_NOTA in the other; the writer uses it both
        ' to count item rows in both item tables and as a 20-character key field.
        str.Append("FATUR.CD_LANCAMENTO as cd_nota, " & vbNewLine)
        str.Append("FATUR.VL_TOTAL, " & vbNewLine)
        str.AppendLine("MAT.NR_TIPO_UTILIZACAO,")
        str.AppendLine("MAT.NR_TIPO_ASSINATURA,")
        str.Append("ENT.NR_TIPO_CLIENTE_SERVICO_COMUNICACAO FROM " & vbNewLine)
        str.Append("	TBL_NOTAS_FATURAMENTO FATUR " & vbNewLine)
        ' NOLOCK hints let the export read without waiting on other sessions' locks; the series
        ' table joined last is read without the hint.
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON FATUR.CD_CLIENTE = ENT.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_NOTAS_FATURAMENTO_ITENS FATITENS WITH (NOLOCK) ON FATITENS.CD_LANCAMENTO = FATUR.CD_LANCAMENTO " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS MAT WITH (NOLOCK) ON MAT.CD_MATERIAL = FATITENS.CD_MATERIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS EMPFILIAL WITH (NOLOCK) ON EMPFILIAL.CD_EMPRESA = FATUR.CD_EMPRESA " & vbNewLine)
        str.Append("	AND EMPFILIAL.CD_FILIAL = FATUR.CD_FILIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = EMPFILIAL.CD_EMPRESA " & vbNewLine)
        ' The series join uses the note's own company, branch and series, so notes without a
        ' matching row in TBL_EMPRESAS_FILIAIS_SERIE_NOTAS are left out.
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = FATUR.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = FATUR.CD_EMPRESA AND EMPSERIE.CD_FILIAL = FATUR.CD_FILIAL " & vbNewLine)
        ' Dates go out as yyyy-MM-dd strings converted with CONVERT style 102, so the SQL text
        ' doesn't depend on the client's date format; CDate here relies on the earlier IsDate
        ' checks.
        str.Append(" WHERE (FATUR.CD_EMPRESA = " & txt_Empresa.Text & ") AND (FATUR.CD_FILIAL = " & txt_Filial.Text & ") AND (FATUR.DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & vbNewLine)
        str.Append(" AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (FATUR.NR_DOCUMENTO is not null ) ")


        '--> Verifica se o Filtro foi Preenchido 
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            str.Append(" AND (FATUR.NR_DOCUMENTO BETWEEN " & txt_NrDocumento_Inicial.Text & " AND " & txt_NrDocumento_Final.Text & ")")
        End If

        ' The series filter comes after the optional range so the WHERE clause stays valid whether
        ' or not the range was added.
        str.Append(" AND (FATUR.CD_SERIE_NF = " & txt_SerieNF.Text & ") " & vbNewLine)

        str.Append("GROUP BY " & vbNewLine)
        str.Append("ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("ENT.NR_IE, " & vbNewLine)
        str.Append("ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("CID.DS_UF, " & vbNewLine)
        str.Append("FATUR.DS_OBS, " & vbNewLine & "")
        str.Append("ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("FATUR.DT_EMISSAO, " & vbNewLine)
        str.Append("EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("FATUR.CD_SERIE_NF, " & vbNewLine)
        str.Append("FATUR.NR_DOCUMENTO, " & vbNewLine)
        str.Append("FATUR.VL_TOTAL, " & vbNewLine)
        str.Append("FATUR.VL_BASE_ICMS, " & vbNewLine)
        str.Append("FATUR.VL_ICMS, " & vbNewLine)

        str.Append("FATUR.CD_STATUS, " & vbNewLine)
        ' The select uses yyMM while the grouping uses yyyyMM; since DT_EMISSAO itself is already
        ' grouped, this expression doesn't split the groups any further.
        str.Append("FORMAT(FATUR.DT_EMISSAO, 'yyyyMM'), " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("EMP.NR_CNPJCPF, " & vbNewLine)
        str.Append("FATUR.CD_LANCAMENTO, " & vbNewLine)
        str.Append("FATUR.VL_TOTAL, " & vbNewLine)
        str.Append("ENT.NR_TIPO_CLIENTE_SERVICO_COMUNICACAO, " & vbNewLine)
        str.AppendLine("MAT.NR_TIPO_UTILIZACAO, ")
        str.AppendLine("MAT.NR_TIPO_ASSINATURA")
        ' UNION, not UNION ALL, so a row that is identical in both halves appears once.
        str.Append("UNION " & vbNewLine)
        str.Append("SELECT " & vbNewLine)
        str.Append("ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("ENT.NR_IE, " & vbNewLine)
        str.Append("ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("CID.DS_UF, " & vbNewLine)
        str.Append("EMIT.DS_OBS, " & vbNewLine)
        str.Append("ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("FORMAT(EMIT.DT_EMISSAO, 'yyyyMMdd') AS DT_EMISSAO, " & vbNewLine)
        str.Append("EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("EMIT.CD_SERIE_NF, " & vbNewLine)
        str.Append("EMIT.NR_DOCUMENTO, " & vbNewLine)
        str.Append("EMIT.VL_TOTAL, " & vbNewLine)
        str.Append("EMIT.VL_BASE_ICMS, " & vbNewLine)
        str.Append("EMIT.VL_ICMS, " & vbNewLine)
        str.Append("SUM(EMITITENS.VL_ISENTAS_ICMS) as VL_ISENTAS_ICMS, " & vbNewLine)
        str.Append("sum(EMITITENS.VL_OUTRAS_ICMS) as VL_OUTRAS_ICMS, " & vbNewLine)
        str.Append("EMIT.CD_STATUS, " & vbNewLine)
        str.Append("FORMAT(EMIT.DT_EMISSAO, 'yyMM') AS ANOMESREFERENCIA, " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE, " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE_PRINCIPAL, " & vbNewLine)
        str.Append("EMP.NR_CNPJCPF as NR_CNPJCPF_EMIT, " & vbNewLine)
        str.Append("EMIT.CD_NOTA as cd_nota, " & vbNewLine)
        str.Append("EMIT.VL_TOTAL, " & vbNewLine)
        str.Append("ENT.NR_TIPO_CLIENTE_SERVICO_COMUNICACAO, " & vbNewLine)
        str.AppendLine("MAT.NR_TIPO_UTILIZACAO, ")
        str.AppendLine("MAT.NR_TIPO_ASSINATURA")
        str.Append("FROM " & vbNewLine)
        str.Append("	TBL_NOTAS_EMITIDAS EMIT " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON EMIT.CD_ENTIDADE = ENT.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_NOTAS_EMITIDAS_ITENS EMITITENS WITH (NOLOCK) ON EMITITENS.CD_NOTA = EMIT.CD_NOTA " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS MAT WITH (NOLOCK) ON MAT.CD_MATERIAL = EMITITENS.CD_MATERIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS EMPFILIAL WITH (NOLOCK) ON EMPFILIAL.CD_EMPRESA = EMIT.CD_EMPRESA " & vbNewLine)
        str.Append("	AND EMPFILIAL.CD_FILIAL = EMIT.CD_FILIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = EMPFILIAL.CD_EMPRESA " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = EMIT.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = EMIT.CD_EMPRESA AND EMPSERIE.CD_FILIAL = EMIT.CD_FILIAL " & vbNewLine)
        str.Append(" WHERE (EMIT.CD_EMPRESA = " & txt_Empresa.Text & ") AND (EMIT.CD_FILIAL = " & txt_Filial.Text & ") AND (EMIT.DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & vbNewLine)
        str.Append(" AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (EMIT.NR_DOCUMENTO is not null ) ")

        '--> Verifica se o Filtro foi Preenchido 
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            str.Append($" AND (EMIT.NR_DOCUMENTO BETWEEN {txt_NrDocumento_Inicial.Text} AND {txt_NrDocumento_Final.Text})")
        End If

        str.Append($" AND (EMIT.CD_SERIE_NF = {txt_SerieNF.Text}) " & vbNewLine)
        str.Append("GROUP BY " & vbNewLine)
        str.Append("ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("ENT.NR_IE, " & vbNewLine)
        str.Append("ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("CID.DS_UF, " & vbNewLine)
        str.Append("EMIT.DS_OBS, " & vbNewLine)
        str.Append("ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("EMIT.DT_EMISSAO, " & vbNewLine)
        str.Append("EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("EMIT.CD_SERIE_NF, " & vbNewLine)
        str.Append("EMIT.NR_DOCUMENTO, " & vbNewLine)
        str.Append("EMIT.VL_TOTAL, " & vbNewLine)
        str.Append("EMIT.VL_BASE_ICMS, " & vbNewLine)
        str.Append("EMIT.VL_ICMS, " & vbNewLine)

        str.Append("EMIT.CD_STATUS, " & vbNewLine)
        str.Append("FORMAT(EMIT.DT_EMISSAO, 'yyyyMM'), " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("EMP.NR_CNPJCPF, " & vbNewLine)
        str.Append("EMIT.CD_NOTA, " & vbNewLine)
        str.Append("EMIT.VL_TOTAL, " & vbNewLine)
        str.Append("ENT.NR_TIPO_CLIENTE_SERVICO_COMUNICACAO, " & vbNewLine)
        str.AppendLine("MAT.NR_TIPO_UTILIZACAO,")
        str.AppendLine("MAT.NR_TIPO_ASSINATURA")
        ' ORDER BY applies to the combined result and uses the unqualified column names; the line
        ' order of the master file, and with it the running item counter, follows this order.
        str.Append("Order by " & vbNewLine)
        str.Append("NR_DOCUMENTO, " & vbNewLine)
        str.Append("NR_CPFCNPJ " & vbNewLine)


        Return str.ToString()


    End Function

    ''' <summary>
    ''' Builds the item query: one row per item of each document, with no grouping, from the same
    ''' two note sources and with the same filters as the master query. Unlike the master query it
    ''' also joins TBL_MATERIAIS_CLASSIFICACAO_ITEM, so items whose material has no matching
    ''' classification are not returned. Rows come ordered by document, CPF/CNPJ and CD_ITEM, which
    ''' is the order the item file is written in.
    ''' </summary>
    Private Function MontarSqlPesquisaItens() As String


        Dim str As New StringBuilder()

        str.Append("SELECT " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	MAT.NR_TIPO_UTILIZACAO, " & vbNewLine)
        str.Append("	MAT.NR_TIPO_ASSINATURA, " & vbNewLine)
        str.Append("	CLASS.DS_CLASSIFICACAO_ITEM, " & vbNewLine)
        str.Append(" FORMAT(FATUR.DT_EMISSAO, 'yyyyMMdd') AS DT_EMISSAO, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("	FATUR.CD_SERIE_NF, " & vbNewLine)
        str.Append("	FATUR.NR_DOCUMENTO, " & vbNewLine)
        str.Append("	FATITENS.DS_CFOP, " & vbNewLine)
        str.Append("	FATITENS.CD_ITEM, " & vbNewLine)
        str.Append("	FATITENS.CD_MATERIAL, " & vbNewLine)
        str.Append("	FATITENS.DS_MATERIAL, " & vbNewLine)
        str.Append("	FATITENS.DS_UNIDADE, " & vbNewLine)
        str.Append("	FATITENS.NR_QUANTIDADE, " & vbNewLine)
        str.Append("	FATITENS.NR_QUANTIDADE_ENTREGUE, " & vbNewLine)
        str.Append("	FATITENS.VL_TOTAL, " & vbNewLine)
        str.Append("	FATITENS.VL_DESCONTO_ITEM, " & vbNewLine)
        str.Append("	FATITENS.VL_ISENTAS_ICMS, " & vbNewLine)
        str.Append("	FATITENS.VL_BASE_ICMS, " & vbNewLine)
        str.Append("	FATITENS.VL_ICMS, " & vbNewLine)
        str.Append("	FATITENS.VL_ISENTAS_ICMS, " & vbNewLine)
        str.Append("	FATITENS.VL_OUTRAS_ICMS, " & vbNewLine)
        str.Append("	FATITENS.Al_ICMS, " & vbNewLine)
        str.Append("	FATUR.CD_STATUS, " & vbNewLine)
        ' Four-character year-month, the same format as in the master query.
        str.Append("	FORMAT(FATUR.DT_EMISSAO, 'yyMM') AS ANOMESREFERENCIA, " & vbNewLine)
        str.Append("	FATITENS.NR_QUANTIDADE, " & vbNewLine)
        str.Append("	FATITENS.AL_PIS, " & vbNewLine)
        str.Append("	FATITENS.Vl_PIS, " & vbNewLine)
        str.Append("	FATITENS.AL_COFINS, " & vbNewLine)
        str.Append("	FATITENS.Vl_COFINS FROM " & vbNewLine)
        str.Append("	TBL_NOTAS_FATURAMENTO FATUR WITH (NOLOCK) " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON FATUR.CD_CLIENTE = ENT.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_NOTAS_FATURAMENTO_ITENS FATITENS WITH (NOLOCK) ON FATITENS.CD_LANCAMENTO = FATUR.CD_LANCAMENTO " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS MAT WITH (NOLOCK) ON MAT.CD_MATERIAL = FATITENS.CD_MATERIAL " & vbNewLine)
        ' Inner join on the classification: DS_CLASSIFICACAO_ITEM fills a 4-character field of
        ' each item line.
        str.Append("INNER JOIN TBL_MATERIAIS_CLASSIFICACAO_ITEM CLASS WITH (NOLOCK) ON MAT.CD_CLASSIFICACAO_ITEM = CLASS.CD_CLASSIFICACAO " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS EMPFILIAL WITH (NOLOCK) ON EMPFILIAL.CD_EMPRESA = FATUR.CD_EMPRESA " & vbNewLine)
        str.Append("	AND EMPFILIAL.CD_FILIAL = FATUR.CD_FILIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = EMPFILIAL.CD_EMPRESA " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = FATUR.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = FATUR.CD_EMPRESA AND EMPSERIE.CD_FILIAL = FATUR.CD_FILIAL " & vbNewLine)
        str.Append(" WHERE (FATUR.CD_EMPRESA = " & txt_Empresa.Text & ") AND (FATUR.CD_FILIAL = " & txt_Filial.Text & ") AND (FATUR.DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & vbNewLine)
        str.Append(" AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (FATUR.NR_DOCUMENTO is not null ) ")

        '--> Verifica se o Filtro foi Preenchido 
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            str.Append(" AND (FATUR.NR_DOCUMENTO BETWEEN " & txt_NrDocumento_Inicial.Text & " AND " & txt_NrDocumento_Final.Text & ")")
        End If

        str.Append(" AND (FATUR.CD_SERIE_NF = " & txt_SerieNF.Text & ") " & vbNewLine)
        ' UNION removes duplicates here too, so two item rows with identical values in every
        ' selected column are written once.
        str.Append("UNION " & vbNewLine)
        str.Append("SELECT " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	MAT.NR_TIPO_UTILIZACAO, " & vbNewLine)
        str.Append("	MAT.NR_TIPO_ASSINATURA, " & vbNewLine)
        str.Append("	CLASS.DS_CLASSIFICACAO_ITEM, " & vbNewLine)
        str.Append(" FORMAT(EMIT.DT_EMISSAO, 'yyyyMMdd') AS DT_EMISSAO, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("	EMIT.CD_SERIE_NF, " & vbNewLine)
        str.Append("	EMIT.NR_DOCUMENTO, " & vbNewLine)
        str.Append("	EMITITENS.DS_CFOP, " & vbNewLine)
        str.Append("	EMITITENS.CD_ITEM, " & vbNewLine)
        str.Append("	EMITITENS.CD_MATERIAL, " & vbNewLine)
        str.Append("	EMITITENS.DS_MATERIAL, " & vbNewLine)
        str.Append("	EMITITENS.DS_UNIDADE, " & vbNewLine)
        str.Append("	EMITITENS.NR_QUANTIDADE, " & vbNewLine)
        str.Append("	EMITITENS.NR_QUANTIDADE_ENTREGUE, " & vbNewLine)
        str.Append("	EMITITENS.VL_TOTAL, " & vbNewLine)
        str.Append("	EMITITENS.VL_DESCONTO_ITEM, " & vbNewLine)
        str.Append("	EMITITENS.VL_ISENTAS_ICMS, " & vbNewLine)
        str.Append("	EMITITENS.VL_BASE_ICMS, " & vbNewLine)
        str.Append("	EMITITENS.VL_ICMS, " & vbNewLine)
        str.Append("	EMITITENS.VL_ISENTAS_ICMS, " & vbNewLine)
        str.Append("	EMITITENS.VL_OUTRAS_ICMS, " & vbNewLine)
        str.Append("	EMITITENS.Al_ICMS, " & vbNewLine)
        str.Append("	EMIT.CD_STATUS, " & vbNewLine)
        str.Append("	FORMAT(EMIT.DT_EMISSAO, 'yyMM') AS ANOMESREFERENCIA, " & vbNewLine)
        str.Append("	EMITITENS.NR_QUANTIDADE, " & vbNewLine)
        str.Append("	EMITITENS.AL_PIS, " & vbNewLine)
        str.Append("	EMITITENS.Vl_PIS, " & vbNewLine)
        str.Append("	EMITITENS.AL_COFINS, " & vbNewLine)
        str.Append("	EMITITENS.Vl_COFINS FROM " & vbNewLine)
        str.Append(" TBL_NOTAS_EMITIDAS EMIT WITH (NOLOCK) " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON EMIT.CD_ENTIDADE = ENT.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_NOTAS_EMITIDAS_ITENS EMITITENS WITH (NOLOCK) ON EMITITENS.CD_NOTA = EMIT.CD_NOTA " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS MAT WITH (NOLOCK) ON MAT.CD_MATERIAL = EMITITENS.CD_MATERIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS_CLASSIFICACAO_ITEM CLASS WITH (NOLOCK) ON MAT.CD_CLASSIFICACAO_ITEM = CLASS.CD_CLASSIFICACAO " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS EMPFILIAL WITH (NOLOCK) ON EMPFILIAL.CD_EMPRESA = EMIT.CD_EMPRESA " & vbNewLine)
        str.Append("	AND EMPFILIAL.CD_FILIAL = EMIT.CD_FILIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = EMPFILIAL.CD_EMPRESA " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = EMIT.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = EMIT.CD_EMPRESA AND EMPSERIE.CD_FILIAL = EMIT.CD_FILIAL " & vbNewLine)
        str.Append(" WHERE (EMIT.CD_EMPRESA = " & txt_Empresa.Text & ") AND (EMIT.CD_FILIAL = " & txt_Filial.Text & ") AND (EMIT.DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & vbNewLine)
        str.Append(" AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (EMIT.NR_DOCUMENTO is not null ) ")

        '--> Verifica se o Filtro foi Preenchido 
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            str.Append($" AND (EMIT.NR_DOCUMENTO BETWEEN {txt_NrDocumento_Inicial.Text} AND {txt_NrDocumento_Final.Text})")
        End If

        str.Append($" AND (EMIT.CD_SERIE_NF = {txt_SerieNF.Text}) " & vbNewLine)
        ' CD_ITEM as the last key keeps each document's items in item order inside the file.
        str.Append("Order by " & vbNewLine)
        str.Append("NR_DOCUMENTO, " & vbNewLine)
        str.Append("NR_CPFCNPJ, " & vbNewLine)
        str.Append("CD_ITEM")

        Return str.ToString()


    End Function


    ''' <summary>
    ''' Builds the recipient query: address and contact data of the recipient per document, from the
    ''' same two note sources and filters. Items and materials are joined only to apply the same row
    ''' selection as the other queries; grouping by every selected column, with no aggregate, folds
    ''' the item rows back into one row per recipient and document. CD_RAIS comes from the
    ''' recipient's city.
    ''' </summary>
    Private Function montarSQLDetalhe() As String

        Dim str As New StringBuilder


        str.Append("SELECT " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	ENT.NR_IE, " & vbNewLine)
        str.Append("	ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("	ENT.DS_ENDERECO, " & vbNewLine)
        str.Append("	ENT.NR_NUMERO, " & vbNewLine)
        str.Append("	ENT.DS_COMPLEMENTO, " & vbNewLine)
        str.Append("	ENT.NR_CEP, " & vbNewLine)
        str.Append("	ENT.DS_BAIRRO, " & vbNewLine)
        str.Append("	CID.DS_CIDADE, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE, " & vbNewLine)
        str.Append("	ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE_PRINCIPAL, " & vbNewLine)
        ' This year-month has six digits, unlike the four in the other two queries;
        ' gerarArquivoDadosDestinarario doesn't read it.
        str.Append("	FORMAT(FATUR.DT_EMISSAO, 'yyyyMM') AS ANOMESREFERENCIA, " & vbNewLine)
        ' UF_TELEFONE is the city's UF again; the writer reads DS_UF for both UF fields.
        str.Append("	CID.DS_UF AS UF_TELEFONE, " & vbNewLine)
        str.Append("	FORMAT(FATUR.DT_EMISSAO, 'yyyyMMdd') AS DT_EMISSAO, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("	FATUR.CD_SERIE_NF, " & vbNewLine)
        str.Append("	FATUR.NR_DOCUMENTO, " & vbNewLine)
        ' City code of the recipient, written as the 7-digit field of the recipient line.
        str.Append("	CID.CD_RAIS " & vbNewLine)
        str.Append("FROM " & vbNewLine)
        str.Append("	TBL_NOTAS_FATURAMENTO FATUR WITH (NOLOCK) " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON FATUR.CD_CLIENTE = ENT.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_NOTAS_FATURAMENTO_ITENS FATITENS WITH (NOLOCK) ON FATITENS.CD_LANCAMENTO = FATUR.CD_LANCAMENTO " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS MAT WITH (NOLOCK) ON MAT.CD_MATERIAL = FATITENS.CD_MATERIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS EMPFILIAL WITH (NOLOCK) ON EMPFILIAL.CD_EMPRESA = FATUR.CD_EMPRESA " & vbNewLine)
        str.Append("	AND EMPFILIAL.CD_FILIAL = FATUR.CD_FILIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = EMPFILIAL.CD_EMPRESA " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = FATUR.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = FATUR.CD_EMPRESA AND EMPSERIE.CD_FILIAL = FATUR.CD_FILIAL " & vbNewLine)
        str.Append(" WHERE (FATUR.CD_EMPRESA = " & txt_Empresa.Text & ") AND (FATUR.CD_FILIAL = " & txt_Filial.Text & ") AND (FATUR.DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & vbNewLine)
        str.Append(" AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (FATUR.NR_DOCUMENTO is not null ) ")

        '--> Verifica se o Filtro foi Preenchido 
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            str.Append(" AND (FATUR.NR_DOCUMENTO BETWEEN " & txt_NrDocumento_Inicial.Text & " AND " & txt_NrDocumento_Final.Text & ")")
        End If

        str.Append(" AND (FATUR.CD_SERIE_NF = " & txt_SerieNF.Text & ") " & vbNewLine)


        str.Append("group by " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	ENT.NR_IE, " & vbNewLine)
        str.Append("	ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("	ENT.DS_ENDERECO, " & vbNewLine)
        str.Append("	ENT.NR_NUMERO, " & vbNewLine)
        str.Append("	ENT.DS_COMPLEMENTO, " & vbNewLine)
        str.Append("	ENT.NR_CEP, " & vbNewLine)
        str.Append("	ENT.DS_BAIRRO, " & vbNewLine)
        str.Append("	CID.DS_CIDADE, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("	ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("	FATUR.DT_EMISSAO, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	FATUR.DT_EMISSAO, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("	FATUR.CD_SERIE_NF, " & vbNewLine)
        str.Append("	FATUR.NR_DOCUMENTO, " & vbNewLine)
        str.Append("	CID.CD_RAIS " & vbNewLine)

        str.Append("UNION " & vbNewLine)

        str.Append("SELECT " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	ENT.NR_IE, " & vbNewLine)
        str.Append("	ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("	ENT.DS_ENDERECO, " & vbNewLine)
        str.Append("	ENT.NR_NUMERO, " & vbNewLine)
        str.Append("	ENT.DS_COMPLEMENTO, " & vbNewLine)
        str.Append("	ENT.NR_CEP, " & vbNewLine)
        str.Append("	ENT.DS_BAIRRO, " & vbNewLine)
        str.Append("	CID.DS_CIDADE, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE, " & vbNewLine)
        str.Append("	ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE) AS TELEFONE_PRINCIPAL, " & vbNewLine)
        str.Append("	FORMAT(EMIT.DT_EMISSAO, 'yyyyMM') AS ANOMESREFERENCIA, " & vbNewLine)
        str.Append("	CID.DS_UF AS UF_TELEFONE, " & vbNewLine)
        str.Append("	FORMAT(EMIT.DT_EMISSAO, 'yyyyMMdd') AS DT_EMISSAO, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("	EMIT.CD_SERIE_NF, " & vbNewLine)
        str.Append("	EMIT.NR_DOCUMENTO, " & vbNewLine)
        str.Append("	CID.CD_RAIS " & vbNewLine)

        str.Append("FROM " & vbNewLine)
        str.Append(" TBL_NOTAS_EMITIDAS EMIT WITH (NOLOCK) " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON EMIT.CD_ENTIDADE = ENT.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_NOTAS_EMITIDAS_ITENS EMITITENS WITH (NOLOCK) ON EMITITENS.CD_NOTA = EMIT.CD_NOTA " & vbNewLine)
        str.Append("INNER JOIN TBL_MATERIAIS MAT WITH (NOLOCK) ON MAT.CD_MATERIAL = EMITITENS.CD_MATERIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS EMPFILIAL WITH (NOLOCK) ON EMPFILIAL.CD_EMPRESA = EMIT.CD_EMPRESA " & vbNewLine)
        str.Append("	AND EMPFILIAL.CD_FILIAL = EMIT.CD_FILIAL " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = EMPFILIAL.CD_EMPRESA " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = EMIT.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = EMIT.CD_EMPRESA AND EMPSERIE.CD_FILIAL = EMIT.CD_FILIAL " & vbNewLine)
        str.Append(" " & vbNewLine)

        str.Append(" WHERE (EMIT.CD_EMPRESA = " & txt_Empresa.Text & ") AND (EMIT.CD_FILIAL = " & txt_Filial.Text & ") AND (EMIT.DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & vbNewLine)
        str.Append(" AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)) AND (EMIT.NR_DOCUMENTO is not null ) ")

        '--> Verifica se o Filtro foi Preenchido 
        If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
            str.Append(String.Format(" AND (EMIT.NR_DOCUMENTO BETWEEN {0} AND {1})", txt_NrDocumento_Inicial.Text, txt_NrDocumento_Final.Text))
        End If

        str.Append(" AND (EMIT.CD_SERIE_NF = " & txt_SerieNF.Text & ") " & vbNewLine)
        str.Append("group by " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	ENT.NR_IE, " & vbNewLine)
        str.Append("	ENT.DS_ENTIDADE, " & vbNewLine)
        str.Append("	ENT.DS_ENDERECO, " & vbNewLine)
        str.Append("	ENT.NR_NUMERO, " & vbNewLine)
        str.Append("	ENT.DS_COMPLEMENTO, " & vbNewLine)
        str.Append("	ENT.NR_CEP, " & vbNewLine)
        str.Append("	ENT.DS_BAIRRO, " & vbNewLine)
        str.Append("	CID.DS_CIDADE, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("	ENT.CD_ENTIDADE, " & vbNewLine)
        str.Append("	CONCAT(ENT.NR_DDD, ENT.NR_TELEFONE), " & vbNewLine)
        str.Append("	EMIT.DT_EMISSAO, " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	EMIT.DT_EMISSAO, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        str.Append("	EMIT.CD_SERIE_NF, " & vbNewLine)
        str.Append("	EMIT.NR_DOCUMENTO, " & vbNewLine)
        str.Append("	CID.CD_RAIS ")
        ' Only NR_DOCUMENTO orders these rows, so several recipients of the same document can come
        ' in any order.
        str.Append("ORDER BY NR_DOCUMENTO ")
        Return str.ToString


    End Function


    ''' <summary>
    ''' Writes the master file: one fixed-width line per row of MontarSqlPesquisaMestre, each with a
    ''' document MD5 over key values, a counter pointing into the item numbering, and a closing MD5
    ''' over the whole line. The recordset Open and the emitter CNPJ lookup run before the Try, so
    ''' their exceptions skip this method's handling and reach the Catch in
    ''' GerarRegistrosModelo21_22. Failures inside the Try close the partly written file, report
    ''' through Trata_Erros and set falhaGeracao.
    ''' </summary>
    Private Sub gerarArquivoMestre()

        Dim filestream As System.IO.StreamWriter = Nothing

        Dim RsRegistroMestre As New ADODB.Recordset

        With RsRegistroMestre
            .CursorLocation = CursorLocationEnum.adUseClient
            ' A client-side cursor makes RecordCount and AbsolutePosition below return real
            ' values.
            .Open(MontarSqlPesquisaMestre, CnBanco, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            SqlPesq = String.Empty

            ' The emitter's CNPJ is fetched once per file rather than per row; it is stripped and
            ' padded to 14 digits both in the document MD5 input and in the emitter field.
            Dim NR_CPF_CNPJ_EMITENTE As String = retornarValorConsulta(Of String)(buscarCNPJFilial(), 0, False)

            Try

                ' With no rows no file is created and only a message node is added; the generator
                ' still goes on to the item and recipient files.
                If .RecordCount >= 1 Then

                    .MoveFirst()

                    Dim sb As New StringBuilder()

                    ' Path is folder, backslash, base name, M., then the volume padded to 3 digits
                    ' (PadLeft doesn't shorten, so 1000 stays four digits). False truncates an
                    ' existing file of the same name, and ISO-8859-1 writes one byte per
                    ' character, so the line widths in characters equal the widths in bytes.
                    filestream = New System.IO.StreamWriter(txt_Caminho_Arquivo.Text & "\" & nomeArquivo & "M." & PreencherComZerosEsquerda(Me.volumeGeracao.ToString, 3), False, System.Text.Encoding.GetEncoding("iso-8859-1"))

                    ' num_ord holds how many item lines all previous rows take up; quant_nota
                    ' becomes the 1-based position of the current row's first item.
                    Dim num_ord As Integer = 0
                    Dim quant_nota As Integer = 0

                    While Not (.EOF)
                        ' Separators are removed before cutting to 14 and left-padding with zeros:
                        ' 123.456.789-01 becomes 12345678901 and then 00012345678901. A NULL gives
                        ' 14 zeros.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_CPFCNPJ").Value) = False, Mid(.Fields("NR_CPFCNPJ").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 1, 14), 0), 14)) 'CPF ou CNPJ
                        ' Text fields are cut with Mid first and padded after, because the padding
                        ' helpers never shorten; a NULL becomes one space padded to 14 spaces.
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("NR_IE").Value) = False, Mid(.Fields("NR_IE").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 1, 14), " "), 14)) 'Inscrição Estadual
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_ENTIDADE").Value) = False, Mid(.Fields("DS_ENTIDADE").Value, 1, 35), " "), 35)) 'Nome ou Razão Social
                        sb.Append(PreencherComBrancosEsquerda(If(IsDBNull(.Fields("DS_UF").Value) = False, Mid(.Fields("DS_UF").Value, 1, 2), " "), 2)) 'Sigla da Unidade da Federação
                        ' Only the first character of each type code is kept, so a value of two or
                        ' more digits loses everything after its first digit.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_TIPO_ASSINATURA").Value) = False, Mid(.Fields("NR_TIPO_ASSINATURA").Value, 1, 1), 0), 1)) 'Tipo de Assinatura (Ver Tabela 7.6)
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("NR_TIPO_UTILIZACAO").Value) = False, Mid(.Fields("NR_TIPO_UTILIZACAO").Value, 1, 1), 0), 1)) 'Tipo de Utilização (Ver Tabela 7.7)
                        ' Fixed 00; no column is read for this field.
                        sb.Append(PreencherComZerosEsquerda(0, 2)) 'Grupo de Tensão (Ver Tabela 7.2.2 – Coluna 3)
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("CD_ENTIDADE").Value) = False, Mid(.Fields("CD_ENTIDADE").Value, 1, 12), " "), 12)) 'Código do destinatário da mercadoria ou serviço prestado.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("DT_EMISSAO").Value) = False, Mid(.Fields("DT_EMISSAO").Value, 1, 8), 0), 8)) 'Data de Emissão do Documento Fiscal

                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("CD_SINTEGRA").Value) = False, Mid(.Fields("CD_SINTEGRA").Value, 1, 2), 0), 2)) 'Espécie (Ver Tabela 6)
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_SERIE_DANFE").Value) = False, Mid(.Fields("NR_SERIE_DANFE").Value, 1, 3), " "), 3)) 'Série do Documento Fiscal
                        ' The number is cut to its first 9 characters and left-padded with zeros,
                        ' so 1234 becomes 000001234.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_DOCUMENTO").Value) = False, Mid(.Fields("NR_DOCUMENTO").Value, 1, 9), 0), 9)) 'Número do Documento Fiscal
                        '-- Iniciando MD5 -------'
                        'Código de Autenticidade (MD5) do Documento Fiscal
                        Dim s As String() = {PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_CPFCNPJ").Value) = False, Mid(.Fields("NR_CPFCNPJ").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 1, 14), 0), 14),
                                PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_DOCUMENTO").Value) = False, Mid(.Fields("NR_DOCUMENTO").Value, 1, 9), 0), 9),
                                PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_TOTAL").Value) = False, Mid(.Fields("VL_TOTAL").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12),
                                PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_BASE_ICMS").Value) = False, Mid(.Fields("VL_BASE_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12),
                                PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_ICMS").Value) = False, Mid(.Fields("VL_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12),
                                PreencherComZerosEsquerda(If(IsDBNull(.Fields("DT_EMISSAO").Value) = False, Mid(.Fields("DT_EMISSAO").Value, 1, 8), 0), 8),
                                PreencherComZerosEsquerda(NR_CPF_CNPJ_EMITENTE.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 14)}

                        ' The document MD5 is taken over the concatenation, without separators, of
                        ' the recipient CPF/CNPJ (14), document number (9), total, ICMS base and
                        ' ICMS (12 each), emission date (8) and emitter CNPJ (14), in that order.
                        ' Amounts lose their decimal and thousands separators, so a total whose
                        ' text is 1234,50 contributes 000000123450. The hash text is cut to 32 and
                        ' left-padded with spaces to 32.
                        sb.Append(PreencherComBrancosEsquerda(Mid(gerarRegistroMD5ISO(s), 1, 32), 32))

                        '-- Finalizando MD5 ------'

                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_TOTAL").Value) = False, Mid(.Fields("VL_TOTAL").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12)) 'Valor Total do documento fiscal (Conteúdo constante no “Valor Total” da NF)
                        ' Amounts are written with the same expressions as in the MD5 input, so
                        ' the hash and the visible fields agree digit for digit.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_BASE_ICMS").Value) = False, Mid(.Fields("VL_BASE_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12)) 'Valor da Base de Cálculo do ICMS
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_ICMS").Value) = False, Mid(.Fields("VL_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12)) 'Valor do ICMS

                        ' These two values are the per-group sums from the query, not totals read
                        ' from a document column.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_ISENTAS_ICMS").Value) = False, Mid(.Fields("VL_ISENTAS_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12)) 'Valor das Operações ou Prestações Isentas de ICMS
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_OUTRAS_ICMS").Value) = False, Mid(.Fields("VL_OUTRAS_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12)) 'Valor das Operações ou Prestações Não Tributadas de ICMS

                        ' Only CD_STATUS 4 produces S here; every other value, including 5,
                        ' produces N, whereas the item file writes S for both 4 and 5.
                        If .Fields("CD_STATUS").Value = 4 Then
                            sb.Append(PreencherComBrancosEsquerda("S", 1))
                        Else
                            sb.Append(PreencherComBrancosEsquerda("N", 1))
                        End If

                        ' The 4-character year-month from the query; a NULL gives 0000.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("ANOMESREFERENCIA").Value) = False, Mid(.Fields("ANOMESREFERENCIA").Value, 1, 4), 0), 4)) 'Ano e Mês de Referência

                        ' Counts the item rows of this document in TBL_NOTAS_EMITIDAS_ITENS, and
                        ' the next line does the same in TBL_NOTAS_FATURAMENTO_ITENS. Since
                        ' cd_nota came from either CD_NOTA or CD_LANCAMENTO depending on the UNION
                        ' half, both counts are taken and added, with series and document number
                        ' as extra conditions. Two extra queries run for every master line.
                        Dim totalRegistrosItens As Integer = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(*) from TBL_NOTAS_EMITIDAS_ITENS INNER JOIN TBL_NOTAS_EMITIDAS ON TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA = TBL_NOTAS_EMITIDAS.CD_NOTA INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = TBL_NOTAS_EMITIDAS.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = TBL_NOTAS_EMITIDAS.CD_EMPRESA AND EMPSERIE.CD_FILIAL = TBL_NOTAS_EMITIDAS.CD_FILIAL WHERE TBL_NOTAS_EMITIDAS.CD_NOTA = {0} AND TBL_NOTAS_EMITIDAS.CD_SERIE_NF = {1} AND TBL_NOTAS_EMITIDAS.NR_DOCUMENTO = {2}", .Fields("cd_nota").Value, txt_SerieNF.Text, .Fields("NR_DOCUMENTO").Value), 0, False)
                        Dim totalRegistrosItensFaturamento As Integer = retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(*) FROM TBL_NOTAS_FATURAMENTO_ITENS INNER JOIN TBL_NOTAS_FATURAMENTO ON TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO = TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE ON EMPSERIE.CD_SERIE = TBL_NOTAS_FATURAMENTO.CD_SERIE_NF AND EMPSERIE.CD_EMPRESA = TBL_NOTAS_FATURAMENTO.CD_EMPRESA AND EMPSERIE.CD_FILIAL = TBL_NOTAS_FATURAMENTO.CD_FILIAL WHERE TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO = {0} AND TBL_NOTAS_FATURAMENTO.CD_SERIE_NF = {1} AND TBL_NOTAS_FATURAMENTO.NR_DOCUMENTO = {2}", .Fields("cd_nota").Value, txt_SerieNF.Text, .Fields("NR_DOCUMENTO").Value), 0, False)

                        ' Worked example: rows with 3, 2 and 4 counted items get 1, 4 and 6 in
                        ' this field, since num_ord goes 0, 3, 5, 9; each value is 1 plus the item
                        ' count of all earlier rows.
                        quant_nota = num_ord + 1

                        num_ord = num_ord + totalRegistrosItens + totalRegistrosItensFaturamento

                        ' For the first row quant_nota is already 1, so both branches write
                        ' 000000001.
                        If .AbsolutePosition = 1 Then
                            sb.Append(PreencherComZerosEsquerda(1, 9))
                        Else
                            sb.Append(PreencherComZerosEsquerda(quant_nota.ToString, 9))
                        End If

                        ' Parentheses and hyphens are removed before cutting to 12 and
                        ' right-padding with spaces, so (12)3456 becomes 123456 followed by six
                        ' spaces.
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("TELEFONE_PRINCIPAL").Value) = False, Mid(.Fields("TELEFONE_PRINCIPAL").Value.ToString.Replace("(", "").Replace(")", "").Replace("-", ""), 1, 12), " "), 12))

                        ' More than 11 digits after stripping writes 1, otherwise 2; a 14-digit
                        ' number gives 1 and an 11-digit one gives 2. A NULL NR_CPFCNPJ turns into
                        ' empty text through ToString, so it gives 2.
                        If .Fields("NR_CPFCNPJ").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", "").Length > 11 Then
                            sb.Append(PreencherComZerosEsquerda(1, 1))
                        Else
                            sb.Append(PreencherComZerosEsquerda(2, 1))
                        End If

                        ' The two-character field is filled only when CD_SINTEGRA is 21 or 22,
                        ' otherwise two spaces are written. Client type 9 is written as 99; other
                        ' values get a 0 in front and then left padding, so 3 becomes 03.
                        If .Fields("CD_SINTEGRA").Value = 21 Or .Fields("CD_SINTEGRA").Value = 22 Then

                            If .Fields("NR_TIPO_CLIENTE_SERVICO_COMUNICACAO").Value = 9 Then
                                sb.Append(PreencherComZerosEsquerda(99, 2))
                            Else
                                sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_TIPO_CLIENTE_SERVICO_COMUNICACAO").Value) = False, Trim(0 & .Fields("NR_TIPO_CLIENTE_SERVICO_COMUNICACAO").Value), 0), 2))
                            End If
                        Else
                            sb.Append(PreencherComBrancosEsquerda(" ", 2))
                        End If

                        ' Fixed 00 with no source column.
                        sb.Append(PreencherComZerosEsquerda(0, 2))

                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("TELEFONE_PRINCIPAL").Value) = False, Mid(.Fields("TELEFONE_PRINCIPAL").Value.ToString.Replace("(", "").Replace(")", "").Replace("-", ""), 1, 12), " "), 12)) 'Telefone do Destinatário
                        ' Emitter CNPJ from buscarCNPJFilial, stripped and zero-padded to 14
                        ' exactly as in the MD5 input.
                        sb.Append(PreencherComZerosEsquerda(NR_CPF_CNPJ_EMITENTE.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 14)) 'CNPJ/CPF do Emitente
                        ' cd_nota cut to 20 and right-padded with spaces; field names are matched
                        ' without regard to case, so CD_NOTA reads the cd_nota alias.
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("CD_NOTA").Value) = False, Mid(.Fields("CD_NOTA").Value, 1, 20), " "), 20)) 'Chave de Acesso do Documento Fiscal
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_TOTAL").Value) = False, Mid(.Fields("VL_TOTAL").Value.ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12)) 'Valor Total do documento fiscal (Conteúdo constante no “Valor Total” da NF)

                        ' The period fields come from the form, not from the row, so every line of
                        ' one run carries the same two dates; CType relies on the earlier IsDate
                        ' checks.
                        sb.Append(Format(CType(txt_DtInicial.Text, Date), "yyyyMMdd")) 'Inicio do período para qual está sendo enviado o arquivo magnético
                        sb.Append(Format(CType(txt_DtFinal.Text, Date), "yyyyMMdd")) 'Fim do período para qual está sendo enviado o arquivo magnético
                        ' Fixed filler fields follow: 50 spaces, 8 zeros, 30 spaces and 5 spaces;
                        ' padding an empty string gives the same 30 spaces as padding a single
                        ' space.
                        sb.Append(PreencherComBrancosEsquerda(" ", 50)) 'Denominação Adotada pela Central de Faturamento
                        sb.Append(PreencherComZerosEsquerda(0, 8)) 'Reservado para Empresa Destinatária
                        sb.Append(PreencherComBrancosEsquerda("", 30)) 'Reservado para as Fazendas Estaduais
                        sb.Append(PreencherComBrancosEsquerda(" ", 5)) 'Reservado para emissor

                        ' The record MD5 must be the last field: it is computed over everything
                        ' appended to sb for this line, so adding or reordering any earlier field
                        ' changes every hash, and anything appended after it would not be covered.
                        sb.Append(Mid(Funcoes.Get_MD5ISO(sb.ToString), 1, 32)) 'Código de Autenticidade (MD5) do Registro

                        ' WriteLine adds the writer's line terminator after the record; sb is
                        ' cleared after the recordset advances, ready for the next line.
                        filestream.WriteLine(sb.ToString)
                        .MoveNext()
                        sb.Clear()
                    End While

                    ' The node text contains the marker " Gerado: " followed by the full path;
                    ' TreeView_DoubleClick splits on that marker to open the file, so the wording
                    ' must keep it.
                    filestream.Close()
                    filestream.Dispose()
                    TreeView.Nodes.Add("Arquivo MESTRE DE DOCUMENTO FISCAL Gerado: " & txt_Caminho_Arquivo.Text & "\" & nomeArquivo & "M." & PreencherComZerosEsquerda(Me.volumeGeracao.ToString, 3))

                Else
                    TreeView.Nodes.Add("Não há informações do registro MESTRE DE DOCUMENTO FISCAL para esses parâmetros!")
                End If

            Catch ex As Exception
                ' Loading_Fim runs here because falhaGeracao makes the generator exit without
                ' reaching its own Loading_Fim.
                Call Loading_Fim()

                Try
                    ' The file is closed and kept with the lines written so far; errors while
                    ' closing are swallowed so the original exception is the one reported.
                    If Not filestream Is Nothing Then
                        filestream.Close()
                        filestream.Dispose()
                    End If
                Catch Except As Exception
                End Try

                '--> Tratamento de Erros
                Call Trata_Erros(ex.Message & vbNewLine & _
                                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
                ' This flag is the only failure signal back to GerarRegistrosModelo21_22; Exit Sub
                ' still runs the Finally, which closes the recordset.
                falhaGeracao = True
                Exit Sub
            Finally
                '--> Fecha o Recordset
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Writes the item file: one fixed-width line per row of MontarSqlPesquisaItens, ending in an
    ''' MD5 of the line. Its layout mirrors gerarArquivoMestre, with Open outside the Try, the same
    ''' failure handling through falhaGeracao and the same recordset cleanup, but it keeps no
    ''' counters and runs no extra queries per row.
    ''' </summary>
    Private Sub gerarArquivoItensFiscal()

        Dim filestream As System.IO.StreamWriter = Nothing


        Dim RsRegistroItensFiscal As New ADODB.Recordset

        With RsRegistroItensFiscal
            .CursorLocation = CursorLocationEnum.adUseClient
            ' Client-side cursor so RecordCount reflects the real row count for the empty check
            ' below.
            .Open(MontarSqlPesquisaItens, CnBanco, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            SqlPesq = String.Empty

            Try
                If .RecordCount >= 1 Then
                    .MoveFirst()

                    Dim sb As New StringBuilder()

                    filestream = New System.IO.StreamWriter(txt_Caminho_Arquivo.Text & "\" & nomeArquivo & "I." & PreencherComZerosEsquerda(Me.volumeGeracao.ToString, 3), False, System.Text.Encoding.GetEncoding("iso-8859-1"))

                    While Not (.EOF)

                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_CPFCNPJ").Value) = False, Mid(.Fields("NR_CPFCNPJ").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 1, 14), 0), 14))
                        ' UF is right-padded with spaces to 2 here, while the master file
                        ' left-pads it; for a two-letter UF both give the same text.
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_UF").Value) = False, Mid(.Fields("DS_UF").Value, 1, 14), " "), 2))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_TIPO_ASSINATURA").Value) = False, Mid(.Fields("NR_TIPO_ASSINATURA").Value, 1, 1), 0), 1))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_TIPO_UTILIZACAO").Value) = False, Mid(.Fields("NR_TIPO_UTILIZACAO").Value, 1, 1), 0), 1))
                        sb.Append(PreencherComZerosEsquerda(0, 2))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("DT_EMISSAO").Value) = False, Mid(.Fields("DT_EMISSAO").Value, 1, 8), 0), 8))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("CD_SINTEGRA").Value) = False, Mid(.Fields("CD_SINTEGRA").Value, 1, 2), 0), 2))
                        ' The DANFE series is left-padded with spaces to 3 in this file, so 1
                        ' becomes two spaces followed by 1.
                        sb.Append(PreencherComBrancosEsquerda(If(IsDBNull(.Fields("NR_SERIE_DANFE").Value) = False, Mid(.Fields("NR_SERIE_DANFE").Value, 1, 3), " "), 3))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_DOCUMENTO").Value) = False, Mid(.Fields("NR_DOCUMENTO").Value, 1, 9), 0), 9))
                        ' CFOP with dots and commas removed before the 4-digit cut, so 5.102
                        ' becomes 5102.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("DS_CFOP").Value) = False, Mid(.Fields("DS_CFOP").Value.ToString.Replace(".", "").Replace(",", ""), 1, 4), 0), 4))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("CD_ITEM").Value) = False, Mid(.Fields("CD_ITEM").Value, 1, 3), 0), 3))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("CD_MATERIAL").Value) = False, Mid(.Fields("CD_MATERIAL").Value, 1, 10), 0), 10))
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_MATERIAL").Value) = False, Mid(.Fields("DS_MATERIAL").Value, 1, 40), " "), 40))
                        ' The classification is padded on the right with zeros, so 12 becomes 1200
                        ' and a NULL becomes 0000.
                        sb.Append(PreencherComZerosDireita(If(IsDBNull(.Fields("DS_CLASSIFICACAO_ITEM").Value) = False, Mid(.Fields("DS_CLASSIFICACAO_ITEM").Value, 1, 4), 0), 4))
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_UNIDADE").Value) = False, Mid(.Fields("DS_UNIDADE").Value, 1, 6), " "), 6))
                        ' Two 12-digit fields are written as zeros without reading any column; the
                        ' quantity column is written further down instead.
                        sb.Append(PreencherComZerosEsquerda(0, 12)) '--- *** QUANTIDADE *** --
                        sb.Append(PreencherComZerosEsquerda(0, 12)) '--- Peso Bruto¹
                        ' Item amounts use 11 digits here instead of the master file's 12; Mid
                        ' keeps the leftmost characters, so a value longer than 11 digits loses
                        ' its last ones.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_TOTAL").Value) = False, Mid(.Fields("VL_TOTAL").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_DESCONTO_ITEM").Value) = False, Mid(.Fields("VL_DESCONTO_ITEM").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        ' Literal eleven zeros for a field with no source column.
                        sb.Append("00000000000")
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_BASE_ICMS").Value) = False, Mid(.Fields("VL_BASE_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_ICMS").Value) = False, Mid(.Fields("VL_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_ISENTAS_ICMS").Value) = False, Mid(.Fields("VL_ISENTAS_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("VL_OUTRAS_ICMS").Value) = False, Mid(.Fields("VL_OUTRAS_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        ' The ICMS rate loses its separator and keeps 4 characters, so a rate
                        ' whose text is 18,00 becomes 1800.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("Al_ICMS").Value) = False, Mid(.Fields("Al_ICMS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 4), 0), 4))

                        ' CD_STATUS is read once into an untyped variable and compared late-bound
                        ' against 4 and 5; either writes S, anything else N.
                        Dim x = .Fields("CD_STATUS").Value

                        If x = 4 OrElse x = 5 Then
                            sb.Append(PreencherComBrancosEsquerda("S", 1))
                        Else
                            sb.Append(PreencherComBrancosEsquerda("N", 1))
                        End If
                        ' Year-month padded with spaces rather than zeros; the query already
                        ' returns four characters, and a NULL gives three spaces and 0.
                        sb.Append(PreencherComBrancosEsquerda(If(IsDBNull(.Fields("ANOMESREFERENCIA").Value) = False, Mid(.Fields("ANOMESREFERENCIA").Value, 1, 4), 0), 4))

                        sb.Append(PreencherComBrancosEsquerda(" ", 15)) 'Tipo do Assinante ¹
                        ' Quantity is first formatted with three decimals, then its separator
                        ' removed: 2.5 becomes 2,500 or 2.500 depending on the culture, then 2500,
                        ' then 000000002500.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_QUANTIDADE").Value) = False, Mid(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "##0.000").ToString.Replace(".", "").Replace(",", ""), 1, 12), 0), 12))

                        sb.Append(PreencherComZerosEsquerda(0, 11))

                        ' PIS and COFINS rates get four decimals before the separator is removed,
                        ' so 1.65 becomes 16500 and then 016500 in the 6-digit field; the amounts
                        ' next to them use the column's own text.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("AL_PIS").Value) = False, Mid(Format(CDbl(.Fields("AL_PIS").Value), "##0.0000").ToString.Replace(".", "").Replace(",", ""), 1, 6), 0), 6))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("Vl_PIS").Value) = False, Mid(.Fields("Vl_PIS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("AL_COFINS").Value) = False, Mid(Format(CDbl(.Fields("AL_COFINS").Value), "##0.0000").ToString.Replace(".", "").Replace(",", ""), 1, 6), 0), 6))
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("Vl_COFINS").Value) = False, Mid(.Fields("Vl_COFINS").Value.ToString.Replace(".", "").Replace(",", ""), 1, 11), 0), 11))
                        ' Fixed filler fields follow: one space, 00, then 5 spaces before the
                        ' hash.
                        sb.Append(PreencherComBrancosEsquerda(" ", 1)) ' ASSINANTE(NRO DO TERMINAL) 
                        sb.Append(PreencherComZerosEsquerda(0, 2)) ' Código da Classificação do Item de Serviço – (Ver Tabela 7) 

                        sb.Append(PreencherComBrancosEsquerda(" ", 5)) 'Reservado para emissor

                        'Código de Autenticidade (MD5) do Registro
                        sb.Append(Mid(Funcoes.Get_MD5ISO(sb.ToString), 1, 32))

                        ' The record MD5 appended just above covers every field of the line, as in
                        ' the master file; the line is then written and sb emptied for the next
                        ' row.
                        filestream.WriteLine(sb.ToString)
                        .MoveNext()

                        sb.Clear()

                    End While

                    filestream.Close()
                    filestream.Dispose()
                    ' Same " Gerado: " marker as the master node, so this file can be opened by
                    ' double-click too.
                    TreeView.Nodes.Add("Arquivo ITEM DE DOCUMENTO FISCAL Gerado: " & txt_Caminho_Arquivo.Text & "\" & nomeArquivo & "I." & PreencherComZerosEsquerda(Me.volumeGeracao.ToString, 3))

                Else
                    TreeView.Nodes.Add("Não há informações do registro ITEM DE DOCUMENTO FISCAL para esses parâmetros!")
                End If

            Catch ex As Exception
                Call Loading_Fim()

                Try
                    If Not filestream Is Nothing Then
                        filestream.Close()
                        filestream.Dispose()
                    End If
                Catch Except As Exception
                End Try

                Call Trata_Erros(ex.Message & vbNewLine & _
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

                ' Tells the generator to skip the recipient file, so the volume number is not
                ' advanced after a failed item file.
                falhaGeracao = True
                Exit Sub
            Finally
                '--> Fecha o Recordset
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Writes the recipient file, one fixed-width line per row of montarSQLDetalhe, and is the only
    ''' place where the series' NR_ULTIMO_VOLUME is advanced. The Open, Try and Finally layout and
    ''' the failure handling through falhaGeracao match the other two writers.
    ''' </summary>
    Private Sub gerarArquivoDadosDestinarario()

        Dim filestream As System.IO.StreamWriter = Nothing

        Dim RsRegistroDestinatario As New ADODB.Recordset

        With RsRegistroDestinatario
            .CursorLocation = CursorLocationEnum.adUseClient
            ' montarSQLDetalhe is called with parentheses here; the other writers pass the
            ' function name alone, which in Visual Basic calls it just the same.
            .Open(montarSQLDetalhe(), CnBanco, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            SqlPesq = String.Empty

            Try

                If .RecordCount >= 1 Then

                    .MoveFirst()

                    Dim sb As New StringBuilder()

                    filestream = New System.IO.StreamWriter(txt_Caminho_Arquivo.Text & "\" & nomeArquivo & "D." & PreencherComZerosEsquerda(Me.volumeGeracao.ToString, 3), False, System.Text.Encoding.GetEncoding("iso-8859-1"))

                    While Not (.EOF)
                        ' Same CPF/CNPJ treatment as the master line: separators removed, 14
                        ' digits, NULL gives zeros.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_CPFCNPJ").Value) = False, Mid(.Fields("NR_CPFCNPJ").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 1, 14), 0), 14)) 'CPF/CNPJ do Destinatário
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("NR_IE").Value) = False, Mid(.Fields("NR_IE").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", ""), 1, 14), " "), 14)) 'Inscrição Estadual do Destinatário

                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_ENTIDADE").Value) = False, Mid(.Fields("DS_ENTIDADE").Value, 1, 35), " "), 35)) 'Nome ou Razão Social do Destinatário
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_ENDERECO").Value) = False, Mid(.Fields("DS_ENDERECO").Value, 1, 45), " "), 45)) 'Endereço do Destinatário

                        ' Numbers are left-padded with zeros while the text fields around them are
                        ' right-padded with spaces, so 42 becomes 00042.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_NUMERO").Value) = False, Mid(.Fields("NR_NUMERO").Value, 1, 5), 0), 5)) 'Número do Destinatário
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_COMPLEMENTO").Value) = False, Mid(.Fields("DS_COMPLEMENTO").Value, 1, 15), " "), 15)) 'Complemento do Endereço
                        ' CEP loses hyphen and dot before the 8-digit cut, so 01234-567 becomes
                        ' 01234567.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_CEP").Value) = False, Mid(.Fields("NR_CEP").Value.ToString.Replace("-", "").Replace(".", ""), 1, 8), 0), 8)) 'CEP do Endereço
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_BAIRRO").Value) = False, Mid(.Fields("DS_BAIRRO").Value, 1, 15), " "), 15)) 'Bairro do Endereço


                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("DS_CIDADE").Value) = False, Mid(.Fields("DS_CIDADE").Value, 1, 30), " "), 30)) 'Nome da Cidade
                        sb.Append(PreencherComBrancosEsquerda(If(IsDBNull(.Fields("DS_UF").Value) = False, Mid(.Fields("DS_UF").Value, 1, 2), " "), 2)) 'Sigla do Estado do Endereço

                        ' Both phone fields come from the same DDD plus number concatenation, so
                        ' they carry the same 12 characters.
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("TELEFONE").Value) = False, Mid(.Fields("TELEFONE").Value.ToString.Replace("(", "").Replace(")", "").Replace("-", ""), 1, 12), " "), 12)) 'Telefone do Destinatário
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("CD_ENTIDADE").Value) = False, Mid(.Fields("CD_ENTIDADE").Value, 1, 12), " "), 12)) 'Código do Destinatário (De acordo com o item “Código Informante”)
                        sb.Append(PreencherComBrancosDireita(If(IsDBNull(.Fields("TELEFONE_PRINCIPAL").Value) = False, Mid(.Fields("TELEFONE_PRINCIPAL").Value.ToString.Replace("(", "").Replace(")", "").Replace("-", ""), 1, 12), " "), 12)) 'DDD e Telefone Principal do Destinatário
                        ' The UF of the phone repeats the address UF taken from the city.
                        sb.Append(PreencherComBrancosEsquerda(If(IsDBNull(.Fields("DS_UF").Value) = False, Mid(.Fields("DS_UF").Value, 1, 2), " "), 2)) 'Sigla de Unidade da Federação do DDD Principal
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("DT_EMISSAO").Value) = False, Mid(.Fields("DT_EMISSAO").Value, 1, 8), 0), 8)) 'Data de emissão do documento fiscal
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("CD_SINTEGRA").Value) = False, Mid(.Fields("CD_SINTEGRA").Value, 1, 2), 0), 2)) 'Espécie do Documento Fiscal 
                        sb.Append(PreencherComBrancosEsquerda(If(IsDBNull(.Fields("NR_SERIE_DANFE").Value) = False, Mid(.Fields("NR_SERIE_DANFE").Value, 1, 3), " "), 3)) 'Série do Documento Fiscal
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("NR_DOCUMENTO").Value) = False, Mid(.Fields("NR_DOCUMENTO").Value, 1, 9), 0), 9)) 'Número do Documento Fiscal
                        ' Cut to 7 characters and zero-padded, so a 6-digit code such as 123456
                        ' becomes 0123456.
                        sb.Append(PreencherComZerosEsquerda(If(IsDBNull(.Fields("CD_RAIS").Value) = False, Mid(.Fields("CD_RAIS").Value, 1, 7), 0), 7)) 'Código do Município
                        sb.Append(PreencherComBrancosEsquerda(" ", 5)) 'Reservado para emissor 
                        '-- Finalizando MD5 ------
                        sb.Append(Mid(Funcoes.Get_MD5ISO(sb.ToString), 1, 32)) 'Código de Autenticidade (MD5) do Registro

                        filestream.WriteLine(sb.ToString)
                        .MoveNext()

                        sb.Clear()

                    End While

                    filestream.Close()
                    filestream.Dispose()
                    TreeView.Nodes.Add("Arquivo DADOS CADASTRAIS DO DESTINATÁRIO DO DOCUMENTO FISCAL Gerado: " & txt_Caminho_Arquivo.Text & "\" & nomeArquivo & "D." & PreencherComZerosEsquerda(Me.volumeGeracao.ToString, 3))

                    ' Runs only after the file was closed and the recordset had rows: the stored
                    ' volume becomes volumeGeracao + 1, so a run that wrote .007 makes the next
                    ' run write .008. If this file had no rows the volume stays, and the next run
                    ' reuses the same extension.
                    CnBanco.Execute($"UPDATE TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMO_VOLUME = {Me.volumeGeracao + 1} WHERE CD_EMPRESA = {txt_Empresa.Text} AND CD_FILIAL = {txt_Filial.Text} AND CD_SERIE = {txt_SerieNF.Text}")

                Else
                    TreeView.Nodes.Add("Não há informações do registro DADOS CADASTRAIS DO DESTINATÁRIO DO DOCUMENTO FISCAL para esses parâmetros!")
                End If

            Catch ex As Exception
                Call Loading_Fim()

                Try
                    If Not filestream Is Nothing Then
                        filestream.Close()
                        filestream.Dispose()
                    End If
                Catch Except As Exception
                End Try

                '--> Tratamento de Erros
                Call Trata_Erros(ex.Message & vbNewLine & _
                                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
                ' Set after a failure anywhere in the loop, the close or the update; the update is
                ' the last step of that branch, so on failure the volume number is unchanged.
                falhaGeracao = True
                Exit Sub

            Finally
                '--> Fecha o Recordset
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Builds the base file name from the first row of buscarConsultaFilial and the year-month of
    ''' the initial date, so a date range crossing months still names the files after the initial
    ''' month. If the query returns no row, reading the fields throws and the exception reaches the
    ''' Catch in GerarRegistrosModelo21_22.
    ''' </summary>
    Private Function MontarNomeArquivo() As String

        Dim dataEmissao As Date = CType(txt_DtInicial.Text, Date)


        Dim RsRegistroFilial As New ADODB.Recordset
        With RsRegistroFilial
            .CursorLocation = CursorLocationEnum.adUseClient
            ' Client cursor opened read-only; only the first row is used even when the grouping
            ' returns several.
            .Open(buscarConsultaFilial(), CnBanco, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            'Nome do Arquivo = UF + CPF/CNPJ + Espécie + Série DANFE + AAMM + "N01"
            Dim nome As String = .Fields("DS_UF").Value & .Fields("NR_CPFCNPJ").Value.ToString.Replace("/", "").Replace(".", "").Replace("-", "") & .Fields("CD_SINTEGRA").Value & .Fields("NR_SERIE_DANFE").Value & dataEmissao.ToString("yyMM") & "N01"
            ' The name is built before Close because the fields can't be read afterwards.
            .Close()
            Return nome

        End With

    End Function


    ''' <summary>
    ''' Query for the branch's UF and CPF/CNPJ plus the series' CD_SINTEGRA and NR_SERIE_DANFE,
    ''' which make up the file name. The series number sits inside the join condition, so a branch
    ''' without that series returns no row at all.
    ''' </summary>
    Private Function buscarConsultaFilial() As String

        Dim str As New StringBuilder

        str.Append("SELECT " & vbNewLine)
        str.Append("	CID.DS_UF, " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("	EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("	EMPSERIE.NR_SERIE_DANFE " & vbNewLine)
        str.Append("FROM " & vbNewLine)
        str.Append("	TBL_EMPRESAS_FILIAIS FIL WITH (NOLOCK) " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON ENT.CD_ENTIDADE = FIL.CD_ENTIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_ENDERECO_CIDADES CID WITH (NOLOCK) ON CID.CD_CIDADE = ENT.CD_CIDADE " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS EMPSERIE WITH (NOLOCK) ON EMPSERIE.CD_SERIE = " & txt_SerieNF.Text & " AND EMPSERIE.CD_EMPRESA = FIL.CD_EMPRESA AND EMPSERIE.CD_FILIAL = FIL.CD_FILIAL " & vbNewLine)
        str.Append("WHERE FIL.CD_EMPRESA = " & txt_Empresa.Text & " AND FIL.CD_FILIAL = " & txt_Filial.Text & " " & vbNewLine)
        str.Append("GROUP BY " & vbNewLine)
        str.Append("ENT.NR_CPFCNPJ, " & vbNewLine)
        str.Append("CID.DS_UF, " & vbNewLine)
        str.Append("EMPSERIE.CD_SINTEGRA, " & vbNewLine)
        str.Append("EMPSERIE.NR_SERIE_DANFE, " & vbNewLine)
        ' DS_SERIE is grouped but not selected; it splits rows only when the other grouped columns
        ' repeat with different series descriptions.
        str.Append("EMPSERIE.DS_SERIE")

        Return str.ToString

    End Function

    ''' <summary>
    ''' Query for the CPF/CNPJ of the entity linked to the branch, used as the emitter number in the
    ''' master file. The join with TBL_EMPRESAS returns nothing for a branch whose company row
    ''' doesn't exist.
    ''' </summary>
    Private Function buscarCNPJFilial() As String

        Dim str As New StringBuilder

        str.Append("SELECT " & vbNewLine)
        str.Append("	ENT.NR_CPFCNPJ " & vbNewLine)
        str.Append("FROM " & vbNewLine)
        str.Append("	TBL_EMPRESAS_FILIAIS FIL WITH (NOLOCK) " & vbNewLine)
        str.Append("INNER JOIN TBL_EMPRESAS EMP WITH (NOLOCK) ON EMP.CD_EMPRESA = FIL.CD_EMPRESA " & vbNewLine)
        str.Append("INNER JOIN TBL_ENTIDADES ENT WITH (NOLOCK) ON ENT.CD_ENTIDADE = FIL.CD_ENTIDADE " & vbNewLine)
        str.Append("WHERE FIL.CD_EMPRESA = " & txt_Empresa.Text & " AND FIL.CD_FILIAL = " & txt_Filial.Text & " " & vbNewLine)

        Return str.ToString

    End Function


    ''' <summary>
    ''' Left-pads with zeros to tamanho; PadLeft never shortens, so longer input comes back
    ''' unchanged and callers cut it with Mid first. Numeric arguments arrive converted to text, so
    ''' 0 with width 2 returns 00 and 42 with width 5 returns 00042.
    ''' </summary>
    Function PreencherComZerosEsquerda(ByVal texto As String, ByVal tamanho As UInt32) As String
        texto = texto.PadLeft(tamanho, "0").ToString
        Return texto
    End Function

    ''' <summary>
    ''' Pads on the right with zeros, so 12 with width 4 gives 1200; used only for the item
    ''' classification field.
    ''' </summary>
    Function PreencherComZerosDireita(ByVal texto As String, ByVal tamanho As UInt32) As String
        texto = texto.PadRight(tamanho, "0").ToString
        Return texto
    End Function

    ''' <summary>
    ''' Pads on the left with spaces, so A with width 3 gives two spaces then A, and an empty string
    ''' with width 30 gives 30 spaces.
    ''' </summary>
    Function PreencherComBrancosEsquerda(ByVal texto As String, ByVal tamanho As UInt32) As String
        texto = texto.PadLeft(tamanho, " ").ToString
        Return texto
    End Function

    ''' <summary>
    ''' Pads on the right with spaces, the usual treatment for text fields, so AB with width 4 gives
    ''' AB and two spaces.
    ''' </summary>
    Function PreencherComBrancosDireita(ByVal texto As String, ByVal tamanho As UInt32) As String
        texto = texto.PadRight(tamanho, " ").ToString
        Return texto
    End Function

    ''' <summary>
    ''' Joins the array items with no separator and hashes the result with Get_MD5;
    ''' gerarRegistroMD5ISO does the same through Funcoes.Get_MD5ISO.
    ''' </summary>
    Private Function gerarRegistroMD5(ByVal Arr() As String) As String
        Dim MD5 As String = ""

        For i As Integer = 0 To Arr.Length - 1
            MD5 = MD5 & Arr(i)
        Next

        MD5 = Get_MD5(MD5)

        Return (MD5)
    End Function
    ''' <summary>
    ''' Used for the document MD5 of each master line; the array order decides the hashed text, so
    ''' swapping two items changes the code even though the same values are present.
    ''' </summary>
    Private Function gerarRegistroMD5ISO(ByVal Arr() As String) As String
        Dim MD5 As String = ""

        For i As Integer = 0 To Arr.Length - 1
            MD5 = MD5 & Arr(i)
        Next

        MD5 = Funcoes.Get_MD5ISO(MD5)

        Return (MD5)
    End Function

    ''' <summary>
    ''' Opens a generated file: if the root node at the selected index contains " Gerado: ", the
    ''' text after it is passed to Process.Start, which opens the path with the program the system
    ''' associates with it. Nodes without the marker, such as timing and no-data messages, do
    ''' nothing.
    ''' </summary>
    Private Sub TreeView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick

        ' Double-clicking empty space can leave no node selected.
        If TreeView.SelectedNode Is Nothing Then Exit Sub

        '--> Se o Nó do Menu for Arquivo Gerado então Abre o Arquivo
        If InStr(TreeView.Nodes(TreeView.SelectedNode.Index).Text, " Gerado: ") > 0 Then
            ' Nodes(SelectedNode.Index) works because every node in this form is added at the
            ' root, so the index among root nodes identifies the selected node.
            Call Process.Start(Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, " Gerado: ")(1))
        End If

    End Sub

    ''' <summary>
    ''' Sends the key named by Busca_Descricao_Tecla for Cd_Sair, in SendKeys brace syntax, instead
    ''' of calling Close; frm_Exportar_RPS_KeyDown reacts to that key code.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            '--> Liga o tratamento em Outro Evento para tratar em Qualquer Menu 
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")
        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Passes the field, its caption text and the value 0 to ComFocus; the company, branch and
    ''' series fields pass 1 instead.
    ''' </summary>
    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    ''' <summary>
    ''' Numeros receives the typed character's code and returns a character code that replaces
    ''' e.KeyChar; the other numeric fields use the same mapping.
    ''' </summary>
    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        '--> Permite Apenas Digitar Numeros, Teclas(BACK SPACE) e Delete(DEL) no Campo 
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Checks the initial date when focus leaves it. An empty box only gets an error mark and focus
    ''' may still leave; a text Format_Data rejects cancels the event and keeps focus; a valid date
    ''' also fills the final date when that box doesn't hold a date yet, so a one-day range needs
    ''' only one entry.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try

            If txt_DtInicial.Text = "" Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")
                Exit Sub
            End If

            '--> Verifica se foi Preenchido o Campo
            If Trim(txt_DtInicial.Text) <> "" Then
                '--> Verifica Toda a Digitação do Campo
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                    ' Cancelling keeps focus in the box until Format_Data accepts the text.
                    e.Cancel = True
                Else
                    If Not IsDate(txt_DtFinal.Text) Then
                        txt_DtFinal.Text = txt_DtInicial.Text
                    End If
                End If
            Else
                ' Reached only for text made of spaces, since the empty case left above; it then
                ' clears the final date.
                txt_DtFinal.Text = ""
            End If

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        '--> Permite Apenas Digitar Numeros, Teclas(BACK SPACE) e Delete(DEL) no Campo 
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Mirror of txt_DtInicial_Validating: an empty box is marked, a rejected text keeps focus, and
    ''' a valid final date is copied into the initial date when that box doesn't hold a date.
    ''' </summary>
    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try

            If txt_DtFinal.Text = "" Then
                Call Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")
                Exit Sub
            End If

            '--> Verifica se foi Preenchido o Campo
            If Trim(txt_DtFinal.Text) <> "" Then
                '--> Verifica Toda a Digitação do Campo
                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True
                Else
                    If Not IsDate(txt_DtInicial.Text) Then
                        txt_DtInicial.Text = txt_DtFinal.Text
                    End If
                End If
            Else
                ' Reached only for text made of spaces; here the final date box itself is cleared.
                txt_DtFinal.Text = ""
            End If
        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        Try

            '--> Procedimetos Quando o Campo Receber o Foco
            Call ComFocus(txt_Empresa, "Código da Empresa.", 1)

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try


    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Try

            '--> Procedimetos Quando o Campo Sair do Foco
            Call SemFocus(txt_Empresa, 1)

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        ' --> Permite Apenas Digitar Numeros, Teclas(BACK SPACE) e Delete(DEL) no Campo 
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The shortcut Cd_Campo_Pesq opens the same search as the button next to the field; the
    ''' KeyEventArgs is passed on as the button's EventArgs.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try

            '--> Se Foi Pressionado uma Tecla de Atalho Executa a Pesquisa
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Empresa_Click(sender, e)
            End If

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Looks up the typed company and shows its DS_EMPRESA in lbl_Empresa; when the text equals
    ''' txt_DescCampo the lookup is skipped. An unknown code cancels the event so focus stays, while
    ''' a non-numeric or empty text clears the label and marks the field but lets focus leave,
    ''' leaving the final check to GerarRegistrosModelo21_22.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try

            '--> Se Mantiver a Mesma Informação Então Sai Fora 
            If txt_Empresa.Text = txt_DescCampo Then
                Exit Sub
            End If


            '--> Verifica se Existe Algo Digitado no Campo Empresa
            If IsNumeric(txt_Empresa.Text) Then

                '--> Atualiza a Barra de Status 
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                '--> Permite que o Sistema execute outros eventos nesse intervalo...
                Application.DoEvents()

                '--> Executa a Pesquisa a Tabela de EMPRESA 
                Dim SqlPesq As String
                ' Local recordset on the shared CnBanco connection, closed and released before
                ' leaving; the local SqlPesq hides the class field of the same name.
                Dim RsPesq_EMPRESA As New ADODB.Recordset
                With RsPesq_EMPRESA
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    SqlPesq = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & txt_Empresa.Text
                    .Open(SqlPesq, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    SqlPesq = String.Empty

                    '--> Verifica se há registros 
                    If .RecordCount = 0 Then
                        Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                        e.Cancel = True
                    Else
                        '--> Lista Informações do Registro Selecionado
                        lbl_Empresa.Text = .Fields("DS_EMPRESA").Value
                        '--> Se Retornou Valor Então Limpa o Provider 
                        Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "")
                    End If
                    .Close()
                End With
                RsPesq_EMPRESA = Nothing
            Else
                lbl_Empresa.Text = ""

                Call Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")

            End If
        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Sets the shared frm_Nome to this form's name and then calls Centra_Pesquisa with
    ''' frm_PesqEmpresa; the series button sets a different frm_Nome value for its search.
    ''' </summary>
    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click
        Try

            '--> Captura o Nome do Formulário Selecionado Antes de Ativar o Formulário de Pesquisa 
            frm_Nome = Me.Name

            '--> Carrega Valores dta Pesquisa Para o Formulário 
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        Call ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        Call SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        '--> Permite Apenas Digitar Numeros, Teclas(BACK SPACE) e Delete(DEL) no Campo 
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try

            '--> Se Foi Pressionado uma Tecla de Atalho Executa a Pesquisa
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Filial_Click(sender, e)
            End If

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as txt_Empresa_Validating, but an empty text is handled first and leaves
    ''' immediately. The query filters by branch and company together, so a branch code is accepted
    ''' only within the company typed in txt_Empresa; with that box empty the SQL ends after the
    ''' equals sign and the database error goes to Trata_Erros.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try

            If txt_Filial.Text = "" Then
                '--> Tratamento do Provider 
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                '--> Limpa o Codigo do Filial
                lbl_Filial.Text = ""
                Exit Sub
            End If

            '--> Se Mantiver a Mesma Informação Então Sai Fora 
            If txt_Filial.Text = txt_DescCampo Then
                Exit Sub
            End If

            '--> Verifica se Existe Algo Digitado no Campo Filial
            If IsNumeric(txt_Filial.Text) Then

                '--> Atualiza a Barra de Status 
                st_Status.Text = "Aguarde... Pesquisando Filial."
                '--> Permite que o Sistema execute outros eventos nesse intervalo...
                Application.DoEvents()

                '--> Executa a Pesquisa a Tabela de FiliaL 
                Dim SqlPesq As String
                Dim RsPesq_FILIAL As New ADODB.Recordset
                With RsPesq_FILIAL
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    SqlPesq = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text
                    .Open(SqlPesq, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    SqlPesq = String.Empty

                    '--> Verifica se há registros 
                    If .RecordCount = 0 Then
                        Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                        e.Cancel = True
                    Else
                        '--> Lista Informações do Registro Selecionado
                        lbl_Filial.Text = .Fields("DS_FILIAL").Value
                        '--> Se Retornou Valor Então Limpa o Provider 
                        Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "")
                    End If
                    .Close()
                End With
                RsPesq_FILIAL = Nothing
            Else
                lbl_Filial.Text = ""
                Call Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Like btn_Empresa_Click, with frm_PesqFilial as the search form.
    ''' </summary>
    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try

            '--> Captura o Nome do Formulário Selecionado Antes de Ativar o Formulário de Pesquisa 
            frm_Nome = Me.Name

            '--> Carrega Valores dta Pesquisa Para o Formulário 
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Every time the initial number is validated it overwrites the final number, so a range such
    ''' as 10 to 20 needs the final number typed after leaving the initial box. A blank initial
    ''' number blanks the final one too, which turns the range filter off in all three queries.
    ''' </summary>
    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        Try
            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Checks the series against TBL_EMPRESAS_FILIAIS_SERIE_NOTAS for the typed branch and company,
    ''' accepting only rows with X_ATIVO = 1, and shows DS_SERIE. Unlike the other lookups it has no
    ''' txt_DescCampo check and runs on every validation; an unknown series cancels the event, a
    ''' non-numeric one only marks the field.
    ''' </summary>
    Private Sub txt_SerieNF_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating
        Try

            If IsNumeric(txt_SerieNF.Text) Then

                '--> Atualiza a Barra de Status 
                st_Status.Text = "Aguarde... Pesquisando Série da Nota-Fiscal"
                '--> Permite que o Sistema execute outros eventos nesse intervalo...
                Application.DoEvents()

                '--> Executa a Pesquisa a Tabela de Séries
                Dim SqlPesq As String
                Dim CmdPesq As New ADODB.Command
                Dim RsPesq_FILIAL As New ADODB.Recordset
                ' The three ? markers are bound by position, so the parameters must be appended in
                ' the order CD_SERIE, CD_FILIAL, CD_EMPRESA; each value goes in as adVarChar of up
                ' to 255 characters.
                SqlPesq = "SELECT CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = ?) AND (CD_FILIAL = ?) AND (CD_EMPRESA = ?) AND (X_ATIVO = 1)"
                CmdPesq.ActiveConnection = CnBanco
                CmdPesq.CommandText = SqlPesq
                CmdPesq.Parameters.Append(CmdPesq.CreateParameter("CD_SERIE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_SerieNF.Text))
                CmdPesq.Parameters.Append(CmdPesq.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Filial.Text))
                CmdPesq.Parameters.Append(CmdPesq.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Empresa.Text))
                With RsPesq_FILIAL
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Opening the recordset from the Command runs it with the appended parameters.
                    .Open(CmdPesq, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                    SqlPesq = String.Empty

                    '--> Verifica se há registros 
                    If .RecordCount = 0 Then
                        Call Provider_Erro(Variaveis.ErrorProvider, txt_SerieNF, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        '--> Lista Informações do Registro Selecionado
                        lbl_SerieNF.Text = .Fields("DS_SERIE").Value
                        '--> Se Retornou Valor Então Limpa o Provider 
                        Call Provider_Erro(Variaveis.ErrorProvider, txt_SerieNF, "")
                    End If
                    .Close()
                End With
                RsPesq_FILIAL = Nothing
            Else
                lbl_SerieNF.Text = ""
                Call Provider_Erro(Variaveis.ErrorProvider, txt_SerieNF, "Código da Série é Obrigatório.")
            End If
        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' frm_Nome gets _Serie appended to the form name, so its value differs from the one
    ''' btn_Filial_Click sets even though both searches concern the branch.
    ''' </summary>
    Private Sub btn_SerieNF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SerieNF.Click
        Try

            '--> Captura o Nome do Formulário Selecionado Antes de Ativar o Formulário de Pesquisa 
            frm_Nome = Me.Name & "_Serie"

            '--> Carrega Valores dta Pesquisa Para o Formulário 
            Call Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF", False)

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    Private Sub txt_SerieNF_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SerieNF.GotFocus
        Call ComFocus(txt_SerieNF, "Código da Série da Nota-Fiscal.", 1)

    End Sub

    Private Sub txt_SerieNF_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SerieNF.LostFocus
        Call SemFocus(txt_SerieNF, 1)
    End Sub

    Private Sub txt_SerieNF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SerieNF.KeyPress
        '--> Permite Apenas Digitar Numeros, Teclas(BACK SPACE) e Delete(DEL) no Campo 
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same shortcut handling as txt_Empresa_KeyDown, opening the series search.
    ''' </summary>
    Private Sub txt_SerieNF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SerieNF.KeyDown
        Try

            '--> Se Foi Pressionado uma Tecla de Atalho Executa a Pesquisa
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_SerieNF_Click(sender, e)
            End If

        Catch Except As Exception

            '--> Tratamento de Erros
            Call Trata_Erros(Except.Message & vbNewLine & _
                                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

            '--> Fecha a Rotina Atual
            Exit Sub

        End Try
    End Sub

    ''' <summary>
    ''' Loads the button images and fills company and branch with Codigo_Empresa and Codigo_Filial;
    ''' setting the text doesn't raise Validating, so the labels stay empty until the user leaves
    ''' those boxes.
    ''' </summary>
    Private Sub frm_Exportar_Modelo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Carrega_Imagens()

        txt_Empresa.Text = Codigo_Empresa
        txt_Filial.Text = Codigo_Filial
    End Sub

    ''' <summary>
    ''' Volume number read at the start of each export; all three file names use it and the
    ''' recipient writer saves it plus one.
    ''' </summary>
    Dim volumeGeracao As Integer
    ''' <summary>
    ''' Base file name from MontarNomeArquivo, shared by the three writers.
    ''' </summary>
    Dim nomeArquivo As String
    ''' <summary>
    ''' Failure flag set by the writers' Catch blocks and read by GerarRegistrosModelo21_22 after
    ''' each writer; reset at the start of every export.
    ''' </summary>
    Dim falhaGeracao As Boolean

End Class
