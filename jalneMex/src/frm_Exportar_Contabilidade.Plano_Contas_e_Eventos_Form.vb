' Builds two semicolon-separated text exports in the folder held by txt_Caminho_Arquivo: one line
' per client or supplier entity with its ledger accounts, and one line per chart-of-accounts row.
' Both export routines check the company and date fields through ErrorProvider, then read with ADO
' recordsets on the shared CnBanco connection, show progress in st_Status and ProgressBar, and add
' a summary to the TreeView. The summary's "Arquivo Gerado: " node is the text that
' TreeView_DoubleClick reads to open the file. Form load fills the path, company, branch and
' period fields that both routines later read.
Imports System.IO

Partial Public Class frm_Exportar_Contabilidade
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the entities registered in the date range, then looks up each one's client and
    ''' supplier accounts and writes a line only when a plan row exists. Validation runs first, and
    ''' its errors stop the routine before the file is opened.
    ''' </summary>
    Private Sub Gerar_Contas_Ctb_Gerenciador_Empresa()
        Dim tNm_Arquivo As String = "PessoaGerenciadorEmpresa"
        ' With folder C:\Exp the file is C:\Exp\PessoaGerenciadorEmpresa.txt.
        Dim TcFileBuy As String = txt_Caminho_Arquivo.Text + "\" + tNm_Arquivo + ".txt"
        ' The folder must exist before the StreamWriter opens, because the writer throws
        ' DirectoryNotFoundException on a missing path.
        If Not (Directory.Exists(txt_Caminho_Arquivo.Text)) Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If
        ' Errors are only marked here. The stop happens at Verifica_ErrorProvider, so every bad
        ' field is flagged in one pass.
        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If
        ' The order check runs only when both dates parse. Missing dates are not flagged here, so
        ' an unparsable date throws at the Convert.ToDateTime in the query, and the Catch reports
        ' it.
        If IsDate(txt_DtInicial.Text) = True And IsDate(txt_DtFinal.Text) = True Then
            If Convert.ToDateTime(txt_DtFinal.Text) < Convert.ToDateTime(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
            End If
        End If
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        ' Append is False, so an existing file is emptied even when no entity is found.
        ' Encoding.Default writes in the machine's ANSI code page.
        Dim TwFile As StreamWriter = New StreamWriter(TcFileBuy, False, System.Text.Encoding.Default)
        ' Declared outside the Try so the Catch message can name the document being processed when
        ' the failure happened.
        Dim TcCNPJ As String = ""
        Try
            Dim RsDados As New ADODB.Recordset
            Dim RsPlano As New ADODB.Recordset
            Dim TcSQL As String = ""
            Dim TpInicio As DateTime = Now
            Dim TnGeradas As Integer = 0
            Static TpFinal As DateTime
            Dim TpCalculo As TimeSpan

            RsDados.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount the real row count, which the empty check and
            ' the progress maximum rely on.
            RsDados.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            RsPlano.ActiveConnection = CnBanco
            RsPlano.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            st_Status.Text = "Aguarde... Pesquisando Dados das Entidades. "
            Application.DoEvents()

            If RsDados.State = ADODB.ObjectStateEnum.adStateOpen Then
                RsDados.Close()
            End If
            ' Both dates are sent as yyyyMMdd HH:mm:ss text. A final date typed without a time is
            ' midnight, so entities registered later that day fall outside the inclusive BETWEEN.
            TcSQL = String.Format("SELECT NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE ((X_CLIENTE = 1 OR X_FORNECEDOR = 1) AND (DT_CADASTRO BETWEEN '{0}' AND '{1}')) ORDER BY CD_ENTIDADE", Format(Convert.ToDateTime(txt_DtInicial.Text), "yyyyMMdd HH:mm:ss"), Format(Convert.ToDateTime(txt_DtFinal.Text), "yyyyMMdd HH:mm:ss"))
            ' 2 and 1 are adOpenDynamic and adLockReadOnly.
            RsDados.Open(TcSQL, , 2, 1)
            TcSQL = String.Empty
            ' Returning here closes the writer and leaves the file empty.
            If RsDados.RecordCount = 0 Then
                MsgBox("Nenhuma Entidade Encontrada. Verifique seus Critérios de Pesquisa.", vbCritical, My.Application.Info.Title)
                TwFile.Close()
                Exit Sub
            End If

            ' Loading_Inicia is paired with Loading_Fim on both the success path and the error
            ' path.
            Call Loading_Inicia()

            If RsDados.RecordCount > 0 Then
                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ' The bar takes one step per entity, whether or not a line is written for it.
                ProgressBar.Maximum = RsDados.RecordCount

                Application.DoEvents()

                st_Status.Text = "Aguarde... Pesquisando Configuração Empresa."
                Application.DoEvents()
                ' The flag is read once, before the loop, and chooses the matching mode used for
                ' every entity.
                Dim XX_USA_CONTA_CTB_MATRIZ_FILIAL As Boolean = Busca_Campo_Tabela(Name, "X_USA_CONTA_CTB_MATRIZ_FILIAL", "TBL_EMPRESAS", "CD_EMPRESA = " + txt_Empresa.Text, "")
                While Not RsDados.EOF
                    st_Status.Text = "Aguarde... Formatando CNPJ " & RsDados.Fields("NR_CPFCNPJ").Value & "."
                    Application.DoEvents()
                    ' Removes dots, hyphens and slashes, so 12.345.678/0001-00 becomes
                    ' 12345678000190. Only this stripped form goes into the file, while the
                    ' queries use the stored form.
                    TcCNPJ = Replace(RsDados.Fields("NR_CPFCNPJ").Value, ".", "", , , CompareMethod.Binary)
                    TcCNPJ = Replace(TcCNPJ, "-", "", , , CompareMethod.Binary)
                    TcCNPJ = Replace(TcCNPJ, "/", "", , , CompareMethod.Binary)

                    st_Status.Text = "Aguarde... Pesquisando Conta Contábil " & RsDados.Fields("NR_CPFCNPJ").Value & "."
                    Application.DoEvents()
                    ' One recordset is reused for every entity, so it must be closed before it is
                    ' reopened.
                    If RsPlano.State = ADODB.ObjectStateEnum.adStateOpen Then
                        RsPlano.Close()
                    End If
                    ' In the matrix/branch mode the first 10 characters of the stored number are
                    ' matched with LIKE. For 12.345.678/0001-00 that is 12.345.678, which matches
                    ' every branch sharing that root. Single quotes are doubled to stay inside the
                    ' literal.
                    If XX_USA_CONTA_CTB_MATRIZ_FILIAL = True Then
                        ' Each TOP 1 subquery picks one account, with X_ATRIBUTO 1 as CLIENTE and
                        ' 2 as FORNECEDOR. DISTINCT can still return several rows when the LIKE
                        ' matches different numbers, but only the first row is read.
                        TcSQL = "SELECT DISTINCT NR_CPFCNPJ, " +
                                "(SELECT TOP 1 CD_CONTA FROM dbo.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ Like '%" + Replace(Mid(RsDados.Fields("NR_CPFCNPJ").Value, 1, 10), "'", "''") + "%') AND (CD_EMPRESA = " + txt_Empresa.Text + ") AND (X_ATRIBUTO = 1)) AS CLIENTE, " +
                                "(SELECT TOP 1 CD_CONTA FROM dbo.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ Like '%" + Replace(Mid(RsDados.Fields("NR_CPFCNPJ").Value, 1, 10), "'", "''") + "%') AND (CD_EMPRESA = " + txt_Empresa.Text + ") AND (X_ATRIBUTO = 2)) AS FORNECEDOR " +
                                "FROM dbo.TBL_CONTABIL_PLANO_CONTAS " +
                                "WHERE (NR_CPFCNPJ Like '%" + Replace(Mid(RsDados.Fields("NR_CPFCNPJ").Value, 1, 10), "'", "''") + "%') AND (CD_EMPRESA = " + txt_Empresa.Text + ")"
                    Else
                        ' Outside that mode the stored number must match exactly, punctuation
                        ' included.
                        TcSQL = "SELECT DISTINCT NR_CPFCNPJ, " &
                                                     "(SELECT TOP 1 CD_CONTA FROM dbo.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ = '" & Replace(RsDados.Fields("NR_CPFCNPJ").Value, "'", "''") & "') AND (CD_EMPRESA = " & txt_Empresa.Text & ") AND (X_ATRIBUTO = 1)) AS CLIENTE, " &
                                                     "(SELECT TOP 1 CD_CONTA FROM dbo.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ = '" & Replace(RsDados.Fields("NR_CPFCNPJ").Value, "'", "''") & "') AND (CD_EMPRESA = " & txt_Empresa.Text & ") AND (X_ATRIBUTO = 2)) AS FORNECEDOR " &
                                                     "FROM dbo.TBL_CONTABIL_PLANO_CONTAS " &
                                                     "WHERE (NR_CPFCNPJ = '" & Replace(RsDados.Fields("NR_CPFCNPJ").Value, "'", "''") & "') AND (CD_EMPRESA = " & txt_Empresa.Text & ")"
                    End If
                    RsPlano.Open(TcSQL, , 2, 1)
                    TcSQL = String.Empty
                    ' An entity with no plan row gets no line and is not counted, so TnGeradas can
                    ' be lower than the entity count.
                    If RsPlano.RecordCount > 0 Then
                        TnGeradas += 1
                        st_Status.Text = "Aguarde... Gerando Conta Contábil " + TcCNPJ & "."
                        Application.DoEvents()

                        ' Each field is followed by a semicolon. An entity with only a client
                        ' account 1101 gives A;12345678000100;1101;;
                        TwFile.Write("A")
                        TwFile.Write(";")
                        TwFile.Write(TcCNPJ)
                        TwFile.Write(";")
                        ' A null account leaves the field empty, so every line keeps its four
                        ' fields.
                        If Not IsDBNull(RsPlano.Fields("CLIENTE").Value) Then
                            TwFile.Write(RsPlano.Fields("CLIENTE").Value)
                        End If
                        TwFile.Write(";")
                        If Not IsDBNull(RsPlano.Fields("FORNECEDOR").Value) Then
                            TwFile.Write(RsPlano.Fields("FORNECEDOR").Value)
                        End If
                        TwFile.Write(";")
                        TwFile.WriteLine()
                    End If

                    ProgressBar.Value += 1
                    Application.DoEvents()

                    RsDados.MoveNext()
                End While
            End If
            ' Closing here flushes the buffer, so the file is complete before it is listed in the
            ' TreeView.
            TwFile.Close()

            TpFinal = Now
            TpCalculo = TpFinal.Subtract(TpInicio)

            TreeView.Nodes.Add("Informações Arquivo Plano de Contas.")
            ' TreeView_DoubleClick looks for this exact prefix to find and open the file.
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + tNm_Arquivo + ".txt")
            ' Both figures give the whole duration in different units. For example, 90 seconds
            ' shows as 1.500000 minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " + TpCalculo.TotalMinutes.ToString("0.000000") + " minutos e " + TpCalculo.TotalSeconds.ToString("0.000000") + " segundos")
            TreeView.Nodes.Add("Número de Entidades Geradas: " + CStr(TnGeradas))
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            TpInicio = Now
            TpCalculo = TpInicio.Subtract(TpInicio)

            If RsDados.State = ADODB.ObjectStateEnum.adStateOpen Then
                RsDados.Close()
            End If
            RsDados = Nothing

            If RsPlano.State = ADODB.ObjectStateEnum.adStateOpen Then
                RsPlano.Close()
            End If
            RsPlano = Nothing


            TcFileBuy = String.Empty
            TwFile.Close()
            ProgressBar.Visible = False
            Call Loading_Fim()
            st_Status.Text = "Pronto."
        Catch ERRO As Exception
            TwFile.Close()
            ProgressBar.Visible = False
            Call Loading_Fim()
            ' TcCNPJ holds the last stripped number, and it is empty if the failure came before
            ' the loop.
            MsgBox("Ocorreu uma Falha [CNPJ/CPF]: " + TcCNPJ, vbCritical, My.Application.Info.Title)
            Call Trata_Erros(ERRO.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one line per chart-of-accounts row of the company from a database view. The file is
    ''' created only after rows are found.
    ''' </summary>
    Private Sub Gerar_Arquivo_Plano_Contas()
        Dim tNm_Arquivo As String = "PlanodeContas"
        Dim TcFileBuy As String = txt_Caminho_Arquivo.Text + "\" + tNm_Arquivo + ".txt"
        If Not (Directory.Exists(txt_Caminho_Arquivo.Text)) Then
            Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If


        ' The writer stays Nothing until there are rows, so an empty result neither creates nor
        ' empties the file.
        Dim TwFile As StreamWriter = Nothing
        Try
            ' Unlike the entity export, missing dates are flagged here too, and the checks run
            ' inside the Try.
            If Not IsDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
            End If
            If Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
            End If
            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If
            If IsDate(txt_DtInicial.Text) = True And IsDate(txt_DtFinal.Text) = True Then
                If Convert.ToDateTime(txt_DtFinal.Text) < Convert.ToDateTime(txt_DtInicial.Text) Then
                    Provider_Erro(ErrorProvider, txt_DtInicial, "Data Final deve ser Maior do que a Data Inicial.")
                End If
            End If
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            Dim RsDados As New ADODB.Recordset
            Dim TcSQL As String = ""
            Dim TcCondicao As String = ""

            Dim TpInicio As DateTime = Now
            Static TpFinal As DateTime
            Dim TpCalculo As TimeSpan

            RsDados.ActiveConnection = CnBanco
            RsDados.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            With RsDados
                ' CD_CONTA > 0 leaves out rows with a zero or negative account code.
                TcCondicao = "(CD_CONTA > 0)"
                TcCondicao = TcCondicao + " AND (CD_EMPRESA_PLANO_CONTAS = " + txt_Empresa.Text + ")"
                If IsDate(txt_DtInicial.Text) Then
                    ' Style 102 in SQL Server's CONVERT reads the yyyy-MM-dd text as a date,
                    ' whatever the server's language setting.
                    TcCondicao = TcCondicao + " AND (DT_CADASTRO BETWEEN CONVERT(DATETIME, '" + Format(Convert.ToDateTime(txt_DtInicial.Text), "yyyy-MM-dd") + "', 102) AND CONVERT(DATETIME, '" + Format(Convert.ToDateTime(txt_DtFinal.Text), "yyyy-MM-dd") + "', 102))"
                End If

                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ' The rows come out in DS_CLASSIFICACAO text order, which is the order of the
                ' lines in the file.
                TcSQL = "SELECT * FROM DBO.SEL_EXPORTAR_MIVORIO_CONTABILIDADE_PLANO_CONTAS WHERE (" + TcCondicao + ") ORDER BY DS_CLASSIFICACAO"
                .Open(TcSQL, , 2, 1)
                TcSQL = String.Empty
                If .RecordCount = 0 Then
                    MsgBox("Nenhum Registro Encontrado. Verifique seus Critérios de Pesquisa.", vbCritical, My.Application.Info.Title)
                    ' This exit comes before Loading_Inicia and before the file is opened, so
                    ' there is nothing to undo.
                    Exit Sub
                End If

                TwFile = New StreamWriter(TcFileBuy, False, System.Text.Encoding.Default)

                Call Loading_Inicia()

                If .RecordCount > 0 Then
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ProgressBar.Maximum = .RecordCount

                    While Not .EOF
                        st_Status.Text = "Aguarde... Gerando Arquivo Plano de Contas."
                        Application.DoEvents()

                        ' Each line has 16 fields, each followed by a semicolon: company, account,
                        ' type, classification, description, then fixed values, ending with the
                        ' first 10 characters of the description.
                        TwFile.Write(.Fields("CD_EMPRESA").Value)
                        TwFile.Write(";")
                        TwFile.Write(.Fields("CD_CONTA").Value)
                        TwFile.Write(";")
                        ' An X_TIPO of True writes 1, and any other value writes 2.
                        TwFile.Write(IIf(.Fields("X_TIPO").Value = True, "1", "2"))
                        TwFile.Write(";")
                        TwFile.Write(.Fields("DS_CLASSIFICACAO").Value)
                        TwFile.Write(";")
                        TwFile.Write(.Fields("DS_CONTA").Value)
                        TwFile.Write(";")
                        TwFile.Write("1") 'MOEDA
                        TwFile.Write(";")
                        ' A nature of exactly "D" writes 1, and any other value writes -1.
                        TwFile.Write(IIf(.Fields("NR_NATUREZA").Value = "D", "1", "-1"))
                        TwFile.Write(";")
                        TwFile.Write("2") 'SALDO
                        TwFile.Write(";")
                        TwFile.Write("0") 'ORDEM_CONTA
                        TwFile.Write(";")
                        TwFile.Write("1") 'X_ITEM_CONTABIL
                        TwFile.Write(";")
                        TwFile.Write("1") 'X_USAR_RATEIO
                        TwFile.Write(";")
                        TwFile.Write("0") 'CD_MEDIDA_AGRUPAMENTO
                        TwFile.Write(";")
                        TwFile.Write("0") 'CD_MEDIDA_DESDOBRAMENTO_1
                        TwFile.Write(";")
                        TwFile.Write("") 'CD_MEDIDA_DESDOBRAMENTO_2
                        TwFile.Write(";")
                        TwFile.Write("") 'CD_MEDIDA_DESDOBRAMENTO_3
                        TwFile.Write(";")
                        ' Left returns the whole string when DS_CONTA is shorter than 10
                        ' characters.
                        TwFile.Write(Microsoft.VisualBasic.Left(.Fields("DS_CONTA").Value, 10)) 'NR_CPFCNPJ
                        TwFile.Write(";")
                        TwFile.WriteLine()

                        ProgressBar.Value += 1

                        .MoveNext()
                    End While
                End If
                TwFile.Close()
            End With

            TpFinal = Now
            TpCalculo = TpFinal.Subtract(TpInicio)

            TreeView.Nodes.Add("Informações Arquivo Plano de Contas.")
            TreeView.Nodes.Add("Arquivo Gerado: " + txt_Caminho_Arquivo.Text + "\" + tNm_Arquivo + ".txt")
            TreeView.Nodes.Add("Tempo decorrido: " + TpCalculo.TotalMinutes.ToString("0.000000") + " minutos e " + TpCalculo.TotalSeconds.ToString("0.000000") + " segundos")
            ' Every row gets a line, so the recordset's row count is the number of lines written.
            TreeView.Nodes.Add("Número de Contas Geradas: " + CStr(RsDados.RecordCount))
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            TpInicio = Now
            TpCalculo = TpInicio.Subtract(TpInicio)

            If RsDados.State = ADODB.ObjectStateEnum.adStateOpen Then RsDados.Close()
            RsDados = Nothing

            TcFileBuy = String.Empty
            TwFile.Close()
            ProgressBar.Visible = False
            Call Loading_Fim()
            st_Status.Text = "Pronto."
        Catch ERRO As Exception
            ' The writer is Nothing when the failure came before any row was found.
            If TwFile IsNot Nothing Then TwFile.Close()
            ProgressBar.Visible = False
            Call Loading_Fim()
            Call Trata_Erros(ERRO.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form on the Cd_Sair key when Shift is not held. btn_Sair in the fixed-layout form
    ''' sends the same key.
    ''' </summary>
    Private Sub frm_Exportar_Contabilidade_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ERRO As Exception
            Call Trata_Erros(ERRO.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_Contabilidade_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is passed to Enter_Tab.
            Call Enter_Tab(Me, e)
        Catch ERRO As Exception
            Call Trata_Erros(ERRO.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the export path, company, branch and period fields, loads a system setting, and warns
    ''' when the export configuration for the company is missing. Any error goes to Trata_Erros.
    ''' </summary>
    Private Sub frm_Exportar_Contabilidade_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            ' FriendlyName is the executable's name. The part before the first dot is compared
            ' with the dalroLorCTE member name to choose where the default folder comes from.
            Dim tCaminhoApp As String = System.AppDomain.CurrentDomain.FriendlyName
            Dim nmApp As String = tCaminhoApp.Split("."c)(0)

            Dim tCTe As String = [Enum].GetName(GetType(ProjetosSolucoes), (ProjetosSolucoes.dalroLorCTE))

            If nmApp = tCTe Then
                txt_Caminho_Arquivo.Text = Busca_Campo_Tabela(Name, "DS_DIRETORIO_PADRAO_EXPORTACAO_XML", "TBL_CTE_CONFIGURACOES", $"CD_FILIAL = {Codigo_Filial} AND CD_EMPRESA = {Codigo_Empresa}", "")
            Else
                ' Any other executable starts with the folder C:\Exp, which the export routines
                ' create if it is missing.
                txt_Caminho_Arquivo.Text = "C:\Exp"
            End If
            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            ' Each name is looked up only when its code is numeric. The branch is looked up only
            ' when the company is also numeric.
            If IsNumeric(txt_Empresa.Text) = True Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " + txt_Empresa.Text, "")
                If IsNumeric(txt_Filial.Text) = True Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " + txt_Filial.Text + " AND CD_EMPRESA = " + txt_Empresa.Text, "")
                End If
            End If
            ' The period text is split by position: the first 10 characters are the start date,
            ' and the final date starts at character 14. This assumes a three-character separator
            ' between the two dates.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)
            Dim p_Ds_Retorno As New DataSet
            p_Ds_Retorno = Get_Configuracoes_Padrao_Sistema()

            If p_Ds_Retorno.Tables.Count > 0 Then
                If p_Ds_Retorno.Tables(0).Rows.Count > 0 Then
                    ' Only the first row of the default configuration is read, and the value is
                    ' stored as text.
                    X_Contabiliza_Outra_Filial = p_Ds_Retorno.Tables(0).Rows(0)("X_CONTABILIZA_BAIXA_OUTRA_FILIAL").ToString
                End If
            End If
            ' A missing configuration only produces a warning, and the form still finishes
            ' loading.
            If Busca_Count("TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & Codigo_Empresa) = 0 Then
                MsgBox("Configuração de Integração não Configurada!" & vbNewLine &
                       "Verifique a Configuração [Menu / Gerenciador Empresa / Configuração Exportação Contábil].",
                       MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If


            ' The accounting-entry group starts disabled.
            grp_Lcto_Contabil.Enabled = False

        Catch ERRO As Exception
            Call Trata_Erros(ERRO.Message & vbNewLine + "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
    Private Sub Carrega_Imagens()
        Try
            'botoes
            bar_Menu.ImageList = img_Menus
            ' The images are picked by position in img_Menus, so reordering that list changes the
            ' button icons.
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)

        Catch
            ' Failures here only show Err.Description and are not passed to Trata_Erros.
            MsgBox(Err.Description)
        End Try
    End Sub

End Class
