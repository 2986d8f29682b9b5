' Generates the ISimp fixed-width text export for one company, or one branch of it, over the typed
' date range, then rewrites the file so its first line carries the true line count. A header line
' comes from the control view. Four detail passes (purchases, other entries, billing notes, other
' exits) then read rsMovimento row by row, write one line per row and queue INSERT statements into
' TMP_ISIMP keyed by the current user. Partial and full totals for entries and exits, then opening
' and closing stock lines per ANP product, are read back from TMP_ISIMP, so these later steps
' depend on the detail passes having run first. The closing-stock pass also depends on the
' opening-stock pass having stored NR_ESTOQUE_ANTERIOR. The class-level contador numbers every
' line, and objArquivoTexto is the single writer shared by all passes.
Imports ADODB
Imports System.IO
Imports Mivorio.Empresarial.Entities.Exportacoes.ISimp
Imports Mivorio.Empresarial.Entities.Exportacoes.ISimp.Enumeradores
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Empresa
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Repositorio.Exportacoes.ISimp

Partial Public Class frm_Exportar_Outros
    ''' <summary>
    ''' Moment the export finished. It is set once, after the last closing-stock line is written,
    ''' and the method's local start time is subtracted from it to produce the elapsed time shown in
    ''' the TreeView log.
    ''' </summary>
    Private dHoraFinal As DateTime
    ''' <summary>
    ''' Runs the whole export on the UI thread. It validates the four inputs, writes every record
    ''' through objArquivoTexto, and calls Application.DoEvents after each status change so the
    ''' status bar and ProgressBar repaint. A data problem found in a row shows a message, closes
    ''' the writer and leaves the method. The lines written so far stay on disk, and the INSERTs
    ''' queued for that pass are never executed. Unexpected exceptions go to the Catch block at the
    ''' end, which closes the writer and reports through Trata_Erros.
    ''' </summary>
    Private Sub Gerar_Arquivo_ISimp()

        'Declaração de Variáveis
        Dim arquivo_txt As String = "ISimp"
        ' Full output path: the folder typed in txt_Caminho_Arquivo, a backslash, then ISimp.txt.
        ' The same concatenation is repeated later for the TreeView log, the reader and the
        ' rewriting writer. Renaming the file or changing the folder logic means changing all of
        ' those places together.
        Dim strNomeArquivo As String = txt_Caminho_Arquivo.Text & "\" & arquivo_txt & ".txt"
        Dim sSql As String
        Dim sWhere As String
        Dim sTotalizador As String
        ' Receives NR_CPFCNPJ_ENTIDADE with dots, slashes and hyphens removed, so that only digits
        ' reach the 14-character CNPJ slot of a detail line.
        Dim CpfCnpjEntidade As String
        ' CNAE text after the same punctuation stripping. A null CNAE is first replaced by "0", so
        ' the later CDbl still gets a number for the 5-digit slot.
        Dim sCNAE As String
        Dim dTempo As TimeSpan

        ' One repository base is shared by the EmpresaRepositorio created below and by each
        ' MaterialRepositorio created in the billing-notes pass.
        Dim tpRepositorioBase As RepositorioBase = New RepositorioBase()

        'Validando Campos
        If Not IsDate(txt_DtInicial.Text) Then
            ' Each check only marks its control through Provider_Erro and does not leave, so every
            ' bad field is flagged in one go before Verifica_ErrorProvider decides. The branch
            ' code is required even when the first ckd_Opcoes item later makes the movement filter
            ' company-wide.
            Provider_Erro(Variaveis.ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        End If

        If Not IsDate(txt_DtFinal.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        End If

        If Not IsNumeric(txt_Empresa.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        End If

        If Not IsNumeric(txt_Filial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
        End If

        ' Verifica_ErrorProvider reports whether any control of the form still carries an error.
        ' Leaving here happens before the folder or the file is touched, and Seta_Foco_Erro moves
        ' the focus to a flagged control so the user can correct it.
        If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        Try

            'Criando Diretório
            If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
                ' The folder is created when missing because the StreamWriter opened right after
                ' this block needs it. That writer opens with append set to False, so an existing
                ' ISimp.txt is truncated. It uses ASCII encoding, so any non-ASCII character in a
                ' written field comes out as a question mark.
                Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If

            'Instanciando Objetos
            objArquivoTexto = New System.IO.StreamWriter(strNomeArquivo, False, System.Text.Encoding.ASCII)

            Dim tpProgramaRepositorio As EmpresaRepositorio = New EmpresaRepositorio(tpRepositorioBase)
            ' The company is looked up by the typed code and only its RamoAtividade is kept. The
            ' value is read once here and used only in the billing-notes pass, where it selects
            ' how the mass column is produced.
            Dim ramoAtividade As Mivorio.Empresarial.Entities.Empresa.[Enum].RamoAtividade = tpProgramaRepositorio.ObterEmpresa(txt_Empresa.Text).RamoAtividade

            ' rsExporta serves only the header query. rsMovimento is reused for every later query,
            ' and each reuse first closes it, because ADO raises an error when Open is called on a
            ' recordset that is already open.
            Dim rsExporta As New Recordset
            Dim rsMovimento As New Recordset

            'Iniciando Variáveis de Contagem
            contador = 0

            ' Start of the elapsed-time measurement. It is local, while the end time is kept in
            ' the class field dHoraFinal.
            Dim dHoraInicio As DateTime = Now

            'Abrindo QUERY
            rsExporta.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount return the real number of rows. The
            ' empty-result checks and every ProgressBar.Maximum assignment rely on that count.
            ' Both recordsets share the already open CnBanco connection.
            rsExporta.CursorLocation = CursorLocationEnum.adUseClient

            rsMovimento.ActiveConnection = CnBanco
            rsMovimento.CursorLocation = CursorLocationEnum.adUseClient

            'Montando Filtro
            If ckd_Opcoes.GetItemChecked(0) = True Then
                ' With the first option checked, the filter covers all branches of the company;
                ' otherwise it is limited to the typed branch. The values are spliced into the SQL
                ' text, so both text boxes must hold plain numbers, which the IsNumeric checks
                ' above require.
                sWhere = "CD_EMPRESA = (" & txt_Empresa.Text & ")"
            Else
                sWhere = "(CD_FILIAL = " & txt_Filial.Text & ") AND CD_EMPRESA = (" & txt_Empresa.Text & ")"
            End If

            'Limpando tmp
            CnBanco.Execute("DELETE FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario)

            'Registro de Controle
            sSql = "SELECT * FROM DBO.SEL_EXPORTA_ISIMP_REGISTRO_CONTROLE WHERE (" & sWhere & ")"

            ' By now TMP_ISIMP has been emptied for Codigo_Usuario, so rows from an earlier run by
            ' the same user cannot reach the totals. The control query uses only the
            ' company/branch filter; the date range is appended to sWhere further down, after the
            ' header is written.
            With rsExporta
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""
                ' No control row means no header. The writer is closed and the method ends,
                ' leaving the just-truncated ISimp.txt empty on disk.
                If .RecordCount = 0 Then
                    MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    objArquivoTexto.Close()
                    Exit Sub
                End If

                If .RecordCount > 0 Then

                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Status Bar
                    st_Status.Text = "Gerando Arquivo."
                    Application.DoEvents()

                    ' Header layout: the counter (still 0 here, so ten zeros), the 10-digit
                    ' registration and a 6-character month/year. These 26 characters are exactly
                    ' what the final rewrite keeps by taking Mid from position 1 with length 26,
                    ' so changing any width here breaks that rewrite.
                    objArquivoTexto.Write(Format(contador, "0000000000"))                   'CONTADOR SEQUENCIAL
                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000"))           'código de registro da instituição
                    ' Month of the initial date padded to two digits, followed by its four-digit
                    ' year, so March gives "03" and then the year: six characters. Only the
                    ' initial date sets the reference month, even when the final date falls in a
                    ' later month.
                    objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))      'MES E ANO DE REFERENCIA

                    'Atualizando sWhere
                    sWhere &= " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                    'Buscando Total do Registro
                    contador += 1

                    ' sWhere now also carries the DT_EMISSAO range, appended just above, so these
                    ' counts cover the same period the detail passes read. contador becomes 1 for
                    ' the header plus the row counts of the four movement views, for example 1 + 5
                    ' + 2 + 7 + 3 = 18. This estimate is written as the header total, but the
                    ' rewrite at the end replaces it with the real number of lines.
                    contador += Busca_Count("SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_NOTAS_FATURAMENTO", sWhere)
                    contador += Busca_Count("SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_OUTRAS_ENTRADAS", sWhere)
                    contador += Busca_Count("SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_OUTRAS_SAIDAS", sWhere)
                    contador += Busca_Count("SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_ENTRADAS", sWhere)

                    ' Seven-digit total written after the 26 header characters. After the line
                    ' break, the counter is set back to 1 so the first detail line is numbered 1.
                    objArquivoTexto.Write(Format(contador, "0000000"))                      'Total de Linhas

                    'Pulando Linha
                    objArquivoTexto.WriteLine()

                    'Atualizando Progressbar
                    ProgressBar.Value = ProgressBar.Value + 1

                    'Atualizando Contador
                    contador = 1

                End If

            End With

            ' Per-row values saved while a detail line is written, then spliced into that row's
            ' TMP_ISIMP INSERT. The four detail passes share them, and every row overwrites them,
            ' so they never carry data from one row into another row's INSERT.
            Dim sCodigoMaterial As String = ""
            Dim sCodigoOperacao_Local As String = ""
            Dim intRegistro_Anp_Filial As String = ""
            Dim codigoInstalacaoFilial_Local As String = ""
            Dim codigoUnidadeOperacional_Local As String = ""
            Dim quantidadeAnp_Local As String = ""
            ' Accumulates the INSERT statements, one per detail line and each ending with CRLF.
            ' They run as one CnBanco.Execute batch after the entry passes, and again after the
            ' exit passes.
            Dim sChave_Produto As String = ""

            'Status Bar
            st_Status.Text = "Aguarde... Pesquisando Compras."
            Application.DoEvents()

            ' State 1 is the open state. At this first use the recordset has not been opened yet,
            ' so the check matters only for the later reuses that repeat this same line.
            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' The purchase query is built by RetornarPesquisaIsimpRegistroMovimentacaoEntradas
            ' from the dated sWhere. Its result must expose every column read below, including
            ' TOTALQUANTIDADE, DS_SERIE, VL_UNITARIO and NR_CHAVE_NFE.
            sSql = RetornarPesquisaIsimpRegistroMovimentacaoEntradas(sWhere)

            'Pesquisando Movimentação
            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""

                ' An empty result skips the pass: nothing is written, the counter keeps its value
                ' and no INSERTs are queued, so the next pass numbers its lines from the same
                ' point.
                If .RecordCount > 0 Then

                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ' Each pass resets the ProgressBar to its own row count, so the bar restarts
                    ' for every query instead of tracking the whole export.
                    ProgressBar.Maximum = .RecordCount

                    'Status Bar
                    st_Status.Text = "Aguarde... Gerando Movimentação Compras."
                    Application.DoEvents()

                    Do While Not .EOF

                        ' A row without the branch registration stops the whole export, not just
                        ' this row. Earlier lines stay in the file and the queued INSERTs are
                        ' never executed. The same pattern (message, close the writer, Exit Sub)
                        ' guards the operation code, the branch installation and the ANP product
                        ' code below.
                        If IsDBNull(.Fields("NR_REGISTRO_ANP_FILIAL").Value) Then
                            MsgBox("Registro ANP da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        'Montando Layout
                        objArquivoTexto.Write(Format(contador, "0000000000"))               'Contador Sequencial
                        ' Detail lines carry the branch registration from the movement row, while
                        ' the header used NR_REGISTRO_ANP from the control view.
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")) 'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))  'MES E ANO DE REFERENCIA

                        ' The same 10-digit text is kept for the INSERT, so the totals lines later
                        ' group by exactly what was written on the detail line.
                        intRegistro_Anp_Filial = Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")

                        'Montando Layout
                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            If IsDBNull(.Fields("NR_OPERACAO_ANP").Value) Then
                                MsgBox("Código da Operação não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000")
                            End If
                        Else
                            If IsDBNull(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value) Then
                                MsgBox("Código da Operação para não Regulados não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000")
                            End If
                        End If

                        ' The branch installation is mandatory and is also saved for the INSERT.
                        ' The entity installation just below is optional and falls back to seven
                        ' zeros.
                        If Not IsDBNull(.Fields("NR_INSTALACAO_FILIAL").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000"))   'Instalação da Filial
                            codigoInstalacaoFilial_Local = Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000")
                        Else
                            MsgBox("Código da Instalação da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        ' The entity installation is written when present. Its presence also
                        ' decides, further down, whether the CNPJ slot is zero-filled or receives
                        ' the entity's document digits.
                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ENTIDADE").Value), "0000000"))   'Instalação da Entidade
                        Else
                            objArquivoTexto.Write("0000000")   'Instalação da Entidade
                        End If

                        ' Nine-digit ANP product code. CDbl turns the field into a number before
                        ' padding, so a stored 12345 is written as 000012345. The same text is
                        ' saved for the INSERT.
                        If Not IsDBNull(.Fields("CD_MATERIAL_ANP").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))          'código de produto ANP
                            sCodigoMaterial = Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000")
                        Else
                            MsgBox("Código ANP do Produto não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        ' With a positive conversion factor, the file gets the query's
                        ' TOTALQUANTIDADE, while the quantity saved for TMP_ISIMP is NR_QUANTIDADE
                        ' times the factor. Without a factor, both use NR_QUANTIDADE. The 15-digit
                        ' mask writes no decimals, so 1500.6 is rounded and written as
                        ' 000000000001501.
                        If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("TOTALQUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                        Else
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000")
                        End If

                        ' Quantity in the ANP standard. It is NR_QUANTIDADE times NR_MASSA_ANP
                        ' when the mass is positive, and also times the conversion factor when
                        ' that is positive. Example: quantity 10, mass 0.75 and factor 1000 give
                        ' 7500. Mass 0 and factor 1000 give 10000. Both zero leave it at 10.
                        If CDbl(rsMovimento.Fields("NR_MASSA_ANP").Value) > 0 Then

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000")
                            End If

                        Else

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value), "000000000000000")
                            End If

                        End If

                        objArquivoTexto.Write("1")                                      'Indicador do Tipo de entrada (CLASSE 1 = 1)
                        objArquivoTexto.Write("0000000")                                'Zeros nao Significativos
                        ' When NR_OPERACAO_ANP's text is exactly 1011001, 26 zeros fill the width
                        ' of the three fields written in the other branch: 14 (CNPJ) + 7 (RAIS) +
                        ' 5 (CNAE) = 26. This keeps every line the same width. The test reads
                        ' NR_OPERACAO_ANP even on rows whose written code came from
                        ' NR_OPERACAO_ANP_NAO_REGULADO.
                        If String.Compare(rsMovimento.Fields("NR_OPERACAO_ANP").Value.ToString(), "1011001") = 0 Then
                            '20220207 - Quando nao ha entidade, colocando "00000000000000000000000000"
                            objArquivoTexto.Write("00000000000000000000000000")           'Codigo CNPJ (Nao informar se nao houver preciso de informar a entidade)
                        Else
                            ' An entity with its own installation number gets a zeroed CNPJ.
                            ' Otherwise the entity's CPF/CNPJ is written after dots, slashes and
                            ' hyphens are removed, passed through the 14-character mask.
                            If Not IsDBNull(rsMovimento.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                                objArquivoTexto.Write("00000000000000")   'Código CNPJ
                            Else
                                CpfCnpjEntidade = Replace(rsMovimento.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "/", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "-", "")
                                objArquivoTexto.Write(Format(CpfCnpjEntidade, "00000000000000"))           'código CNPJ
                            End If
                            ' RAIS code in 7 digits, with a null column converted as 0 so CDbl
                            ' does not receive DBNull.
                            objArquivoTexto.Write(Format(CDbl(If(rsMovimento.Fields("CD_RAIS_ANP").Value Is System.DBNull.Value, "0", rsMovimento.Fields("CD_RAIS_ANP").Value)), "0000000"))                         'código rais/ANP (Desativado Pela ANP)
                            ' CNAE punctuation is removed before CDbl, so a code stored with dots,
                            ' a slash or a hyphen still converts. The result fills 5 digits.
                            sCNAE = Replace(If(.Fields("NR_CNAE").Value Is System.DBNull.Value, "0", .Fields("NR_CNAE").Value), ".", "")
                            sCNAE = Replace(sCNAE, "/", "")
                            sCNAE = Replace(sCNAE, "-", "")
                            objArquivoTexto.Write(Format(CDbl(sCNAE), "00000"))          'código CNAE (Recomendado ANP)
                        End If

                        '-------------------------------
                        'Informar a ANP e 1554 para insumo
                        '-------------------------------
                        objArquivoTexto.Write("1554")      'informação ANP ou insumo

                        ' The purchase pass writes both 10-digit fields as zeros. The
                        ' other-entries pass writes NR_DECLARACAO and NR_DOCUMENTO_DI in these two
                        ' slots instead.
                        objArquivoTexto.Write("0000000000")                             'Registro SIMP
                        objArquivoTexto.Write("0000000000")                             'Empresa Produtora

                        'Como voltaremos com a informacao que só preencheremos quando a chave nfe for nula, estamos pegando o numero e serie
                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then    'Nr. Chave NF-e Recomendado Anp
                            ' A non-blank NF-e key zero-fills the 7-digit document number and the
                            ' 2-character series, because the key itself is appended at the end of
                            ' the line. A null or blank key falls back to NR_DOCUMENTO and the
                            ' series, or to zeros when the document number is also null.
                            If Trim(.Fields("NR_CHAVE_NFE").Value) <> "" Then
                                'Chave da Nota Fiscal Eletronica
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            Else
                                If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                    ' The purchase pass reads the series from DS_SERIE, while the
                                    ' other three passes use NR_SERIE_DANFE. A numeric series is
                                    ' padded to two digits, so 1 becomes 01.
                                    If IsNumeric(.Fields("DS_SERIE").Value) Then
                                        objArquivoTexto.Write(Format(CDbl(.Fields("DS_SERIE").Value), "00"))                         'Nr. Serie NF-e
                                    Else
                                        ' A non-numeric series is cut to its first two characters
                                        ' and left-aligned in a width of two. So A becomes "A "
                                        ' and ABC becomes AB, keeping the following columns in
                                        ' place.
                                        objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("DS_SERIE").Value, 1, 2)))
                                    End If
                                Else
                                    objArquivoTexto.Write("0000000")
                                    objArquivoTexto.Write("00")
                                End If
                            End If
                        Else
                            If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                If IsNumeric(.Fields("DS_SERIE").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("DS_SERIE").Value), "00"))                         'Nr. Serie NF-e
                                Else
                                    objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("DS_SERIE").Value, 1, 2)))
                                End If
                            Else
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            End If
                        End If


                        ' Issue date as day, month and four-digit year (8 characters), followed by
                        ' fixed zero fields for origin, refinery and batch.
                        objArquivoTexto.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))             'Data de Emissão
                        objArquivoTexto.Write("0")                                      'Origem da Mercadoria  
                        objArquivoTexto.Write("000")                                    'Numero Refinaria
                        objArquivoTexto.Write("000")                                    'Numero Batelada
                        ' ObterCodigoFrete maps the row's CD_FRETE to the freight code, which is
                        ' then padded to two digits.
                        objArquivoTexto.Write(Format(ObterCodigoFrete(.Fields("CD_FRETE").Value), "00")) 'Frete Contratado

                        ' Divisor for the unit price: the conversion factor, or 1 when the factor
                        ' is zero, so a product without a factor still gets its plain unit price
                        ' instead of a division by zero.
                        Dim divisorConversaoUnidadeIsimp As Decimal = If(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value = 0, 1, CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value))
                        Dim precoUnitario As Decimal
                        ' Only ANP codes in this fixed list get a cost; every other product writes
                        ' a zero cost. The match uses CStr of the raw field, not the 9-digit
                        ' padded text written earlier, so the stored value must already have nine
                        ' digits to be found.
                        If (New String() {"530102001", "530101002", "530202003", "530202004", "530202002", "530202001", "530101001", "530201004", "530201001", "530201002", "530201003", "530101020", "530101018", "530203009", "530203006", "530203007", "530203008", "530205004", "530205005", "530205003", "530205001", "530205002", "530101003", "530101019", "530203005", "530203003", "530203004", "530203001", "530203002", "530103001", "530104001", "110209006", "550101005"}).Contains(CStr(.Fields("CD_MATERIAL_ANP").Value)) Then
                            precoUnitario = rsMovimento.Fields("VL_UNITARIO").Value / divisorConversaoUnidadeIsimp
                        Else
                            precoUnitario = 0
                        End If

                        ' Cost column: FormatNumber to five decimals, the decimal comma removed,
                        ' then left-padded with zeros to ten characters. With a comma decimal
                        ' separator, a price of 12.5 becomes 12,50000, then 1250000, then
                        ' 0001250000.
                        objArquivoTexto.Write(FormatNumber(precoUnitario, 5).Replace(",", "").PadLeft(10, "0"c))           'Custo do Produto (Media)
                        objArquivoTexto.Write("000000000")                              'Media Densidade na Refinaria 
                        ' Mass formatted with four integer and three decimal digits, then the
                        ' comma removed. Where the culture uses a decimal comma, 0.75 becomes
                        ' 0000,750 and then 0000750, seven characters.
                        objArquivoTexto.Write(Format(Replace(Format(CDbl(.Fields("NR_MASSA_ANP").Value), "0000.000"), ",", "")))        'Media Massa Sistema Nacional
                        objArquivoTexto.Write("00")                                     'Indicador MTR-CIOT

                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then
                            ' When present, the NF-e key is appended after the fixed-width part,
                            ' so lines with a key are longer than lines without one. This is the
                            ' counterpart of the zeroed document number and series above.
                            objArquivoTexto.Write(.Fields("NR_CHAVE_NFE").Value)
                        End If

                        ' Ends the line. The INSERT queued right after it sets NR_CLASSE to the
                        ' fourth digit of the saved operation code (1011001 gives 1). Quantities
                        ' are parsed back from their padded text by CDbl, and their decimal comma
                        ' is turned into a dot for SQL. CD_OPERACAO is 1 for purchases and
                        ' X_ENTRADA is 1.
                        objArquivoTexto.WriteLine()

                        '20220518 - Salvando informações para posterior totalizador mensal
                        '============================================================================
                        sChave_Produto &= " INSERT INTO DBO.TMP_ISIMP(CD_USUARIO, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, NR_OPERACAO_ANP, NR_CLASSE, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_QUANTIDADE_ANP, CD_OPERACAO, X_ENTRADA) VALUES (" & Codigo_Usuario & ", '" & intRegistro_Anp_Filial & "', '" & codigoInstalacaoFilial_Local & "', '" & sCodigoOperacao_Local & "', " & Mid(sCodigoOperacao_Local, 4, 1) & ", '" & sCodigoMaterial & "', " & Replace(CDbl(codigoUnidadeOperacional_Local), ",", ".") & ", " & Replace(CDbl(quantidadeAnp_Local), ",", ".") & ", 1, 1)" & vbCrLf
                        '============================================================================

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If

            End With

            'Status Bar
            st_Status.Text = "Aguarde... Pesquisando Outras Entradas."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Other entries are read inline from their view. NR_QUANTIDADE is both summed and
            ' listed in GROUP BY, so SUM only adds rows that are identical in every grouped
            ' column. VL_CONVERSAO_UNIDADE_ISIMP is summed, and TOTALQUANTIDADE sums quantity
            ' times factor per source row. Ordering by CD_MATERIAL_ANP keeps each product's lines
            ' together in the file.
            sSql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(VL_CONVERSAO_UNIDADE_ISIMP) AS VL_CONVERSAO_UNIDADE_ISIMP, NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, NR_DOCUMENTO, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, CD_MATERIAL_ANP, NR_MASSA_ANP, NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, NR_SERIE_DANFE, DT_EMISSAO, NR_UNIDADE_ANP, VL_TOTAL, NR_CHAVE_NFE, SUM((NR_QUANTIDADE * VL_CONVERSAO_UNIDADE_ISIMP)) AS TOTALQUANTIDADE, CD_FRETE, NR_DECLARACAO, NR_DOCUMENTO_DI, VL_UNITARIO FROM DBO.SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_OUTRAS_ENTRADAS WHERE (" & sWhere & ") GROUP BY NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, NR_DOCUMENTO, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_MASSA_ANP, NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, NR_SERIE_DANFE, DT_EMISSAO, NR_UNIDADE_ANP, VL_TOTAL, NR_CHAVE_NFE, CD_FRETE, NR_DECLARACAO, NR_DOCUMENTO_DI, VL_UNITARIO ORDER BY CD_MATERIAL_ANP"

            'Pesquisando Movimentação
            With rsMovimento
                ' The recordset was closed just above, so it can be reopened here with the same
                ' client cursor and read-only lock.
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""

                If .RecordCount > 0 Then

                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Status Bar
                    st_Status.Text = "Aguarde... Gerando Movimentação Outras Entradas."
                    Application.DoEvents()

                    Do While Not .EOF

                        ' Same mandatory checks as the purchase pass. Any failure stops the
                        ' export, with the purchase INSERTs and this pass's INSERTs still only in
                        ' the unexecuted buffer.
                        If IsDBNull(.Fields("NR_REGISTRO_ANP_FILIAL").Value) Then
                            MsgBox("Registro ANP da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        'Montando Layout
                        objArquivoTexto.Write(Format(contador, "0000000000"))               'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")) 'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))      'MES E ANO DE REFERENCIA

                        intRegistro_Anp_Filial = Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")

                        'Montando Layout
                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            If IsDBNull(.Fields("NR_OPERACAO_ANP").Value) Then
                                MsgBox("Código da Operação não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000")
                            End If
                        Else
                            If IsDBNull(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value) Then
                                MsgBox("Código da Operação para não Regulados não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000")
                            End If
                        End If

                        If Not IsDBNull(.Fields("NR_INSTALACAO_FILIAL").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000"))   'Instalação da Filial
                            codigoInstalacaoFilial_Local = Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000")
                        Else
                            MsgBox("Código da Instalação da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ENTIDADE").Value), "0000000"))   'Instalação da Entidade
                        Else
                            objArquivoTexto.Write("0000000")   'Instalação da Entidade
                        End If

                        If Not IsDBNull(.Fields("CD_MATERIAL_ANP").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))          'código de produto ANP
                            sCodigoMaterial = Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000")
                        Else
                            MsgBox("Código ANP do Produto não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        ' As in purchases, a positive factor writes the summed TOTALQUANTIDADE,
                        ' while TMP_ISIMP receives this row's NR_QUANTIDADE times the factor.
                        If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("TOTALQUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                        Else
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000")
                        End If

                        ' The ANP quantity uses the same mass-and-factor rule as the purchase
                        ' pass.
                        If CDbl(rsMovimento.Fields("NR_MASSA_ANP").Value) > 0 Then

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000")
                            End If

                        Else

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000")
                            End If

                        End If

                        objArquivoTexto.Write("1")                                      'Indicador do Tipo de entrada (CLASSE 1 = 1)
                        objArquivoTexto.Write("0000000")                                'Zeros nao Significativos
                        ' Same 26-zero fill for operation 1011001; otherwise the CNPJ, RAIS and
                        ' CNAE fields are written.
                        If String.Compare(rsMovimento.Fields("NR_OPERACAO_ANP").Value.ToString(), "1011001") = 0 Then
                            '20220207 - Quando nao ha entidade, colocando "00000000000000000000000000"
                            objArquivoTexto.Write("00000000000000000000000000")           'Codigo CNPJ (Nao informar se nao houver preciso de informar a entidade)
                        Else
                            If Not IsDBNull(rsMovimento.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                                objArquivoTexto.Write("00000000000000")   'Código CNPJ
                            Else
                                CpfCnpjEntidade = Replace(rsMovimento.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "/", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "-", "")
                                objArquivoTexto.Write(Format(CpfCnpjEntidade, "00000000000000"))           'código CNPJ
                            End If
                            objArquivoTexto.Write(Format(CDbl(If(rsMovimento.Fields("CD_RAIS_ANP").Value Is System.DBNull.Value, "0", rsMovimento.Fields("CD_RAIS_ANP").Value)), "0000000"))                         'código rais/ANP (Desativado Pela ANP)
                            sCNAE = Replace(If(.Fields("NR_CNAE").Value Is System.DBNull.Value, "0", .Fields("NR_CNAE").Value), ".", "")
                            sCNAE = Replace(sCNAE, "/", "")
                            sCNAE = Replace(sCNAE, "-", "")
                            objArquivoTexto.Write(Format(CDbl(sCNAE), "00000"))          'código CNAE (Recomendado ANP)
                        End If

                        '-------------------------------
                        'Informar a ANP e 1554 para insumo
                        '-------------------------------
                        objArquivoTexto.Write("1554")      'informação ANP ou insumo

                        ' Unlike purchases, these two 10-digit fields take NR_DECLARACAO and
                        ' NR_DOCUMENTO_DI, each converted with CInt and with a null column treated
                        ' as 0. CInt limits them to the Integer range, so a larger stored value
                        ' raises an overflow that ends in the Catch block.
                        objArquivoTexto.Write(Format(CInt(If(rsMovimento.Fields("NR_DECLARACAO").Value Is System.DBNull.Value, 0, rsMovimento.Fields("NR_DECLARACAO").Value)), "0000000000"))             'Registro Simp
                        objArquivoTexto.Write(Format(CInt(If(rsMovimento.Fields("NR_DOCUMENTO_DI").Value Is System.DBNull.Value, 0, rsMovimento.Fields("NR_DOCUMENTO_DI").Value)), "0000000000"))         'Empresa Produtora

                        'Como voltaremos com a informacao que só preencheremos quando a chave nfe for nula, estamos pegando o numero e serie
                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then    'Nr. Chave NF-e Recomendado Anp
                            ' NF-e key handling matches purchases, but here the series comes from
                            ' NR_SERIE_DANFE.
                            If Trim(.Fields("NR_CHAVE_NFE").Value) <> "" Then
                                'Chave da Nota Fiscal Eletronica
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            Else
                                If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                    If IsNumeric(.Fields("NR_SERIE_DANFE").Value) Then
                                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_SERIE_DANFE").Value), "00"))                         'Nr. Serie NF-e
                                    Else
                                        objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("NR_SERIE_DANFE").Value, 1, 2)))
                                    End If
                                Else
                                    objArquivoTexto.Write("0000000")
                                    objArquivoTexto.Write("00")
                                End If
                            End If
                        Else
                            If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                If IsNumeric(.Fields("NR_SERIE_DANFE").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_SERIE_DANFE").Value), "00"))                         'Nr. Serie NF-e
                                Else
                                    objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("NR_SERIE_DANFE").Value, 1, 2)))
                                End If
                            Else
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            End If
                        End If


                        objArquivoTexto.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))             'Data de Emissão
                        objArquivoTexto.Write("0")                                      'Origem da Mercadoria  
                        objArquivoTexto.Write("000")                                    'Numero Refinaria
                        objArquivoTexto.Write("000")                                    'Numero Batelada
                        objArquivoTexto.Write(Format(ObterCodigoFrete(.Fields("CD_FRETE").Value), "00")) 'Frete Contratado

                        ' The cost uses the same fixed list of ANP codes and the same zero-safe
                        ' divisor as the purchase pass.
                        Dim divisorConversaoUnidadeIsimp As Decimal = If(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value = 0, 1, CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value))
                        Dim precoUnitario As Decimal
                        If (New String() {"530102001", "530101002", "530202003", "530202004", "530202002", "530202001", "530101001", "530201004", "530201001", "530201002", "530201003", "530101020", "530101018", "530203009", "530203006", "530203007", "530203008", "530205004", "530205005", "530205003", "530205001", "530205002", "530101003", "530101019", "530203005", "530203003", "530203004", "530203001", "530203002", "530103001", "530104001", "110209006", "550101005"}).Contains(CStr(.Fields("CD_MATERIAL_ANP").Value)) Then
                            precoUnitario = rsMovimento.Fields("VL_UNITARIO").Value / divisorConversaoUnidadeIsimp
                        Else
                            precoUnitario = 0
                        End If

                        ' Same ten-character cost encoding as purchases: five decimals, comma
                        ' removed, zeros on the left.
                        objArquivoTexto.Write(FormatNumber(precoUnitario, 5).Replace(",", "").PadLeft(10, "0"c))           'Custo do Produto (Media)
                        objArquivoTexto.Write("000000000")                              'Media Densidade na Refinaria 
                        objArquivoTexto.Write(Format(Replace(Format(CDbl(.Fields("NR_MASSA_ANP").Value), "0000.000"), ",", "")))        'Media Massa Sistema Nacional
                        objArquivoTexto.Write("00")                                     'Indicador MTR-CIOT

                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then
                            objArquivoTexto.Write(.Fields("NR_CHAVE_NFE").Value)
                        End If

                        ' Line ends. Its INSERT is queued with CD_OPERACAO 2 and X_ENTRADA 1,
                        ' which tells other entries apart from purchases inside TMP_ISIMP.
                        objArquivoTexto.WriteLine()

                        '20220518 - Salvando informações para posterior totalizador mensal
                        '===========================================================
                        sChave_Produto &= " INSERT INTO DBO.TMP_ISIMP(CD_USUARIO, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, NR_OPERACAO_ANP, NR_CLASSE, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_QUANTIDADE_ANP, CD_OPERACAO, X_ENTRADA) VALUES (" & Codigo_Usuario & ", '" & intRegistro_Anp_Filial & "', '" & codigoInstalacaoFilial_Local & "', '" & sCodigoOperacao_Local & "', " & Mid(sCodigoOperacao_Local, 4, 1) & ", '" & sCodigoMaterial & "', " & Replace(CDbl(codigoUnidadeOperacional_Local), ",", ".") & ", " & Replace(CDbl(quantidadeAnp_Local), ",", ".") & ", 2, 1)" & vbCrLf
                        '===========================================================

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If

            End With

            ' Production-order entries come from _iSimpRepositorio for the same dates and company.
            ' The branch argument is Nothing when txt_Filial is disabled and the typed branch
            ' otherwise. It depends on the control's Enabled state, not on the ckd_Opcoes option
            ' used for sWhere.
            Dim movimentacoesEntradaOrdemProducao = _iSimpRepositorio.ObterMovimentacoesEntradaOrdemProducao(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), txt_Empresa.Text, If(txt_Filial.Enabled = False, New Integer?, CType(txt_Filial.Text, Integer)))
            ' Each production-order movement is passed to
            ' InserirMovimentacaoTmpOutrasEntradasOrdemProducao with the entry direction. These
            ' calls run before the TMP_ISIMP cleanup below.
            movimentacoesEntradaOrdemProducao.ToList().ForEach(Sub(regMovimentacao) InserirMovimentacaoTmpOutrasEntradasOrdemProducao(regMovimentacao, OperacaoMovimentacao.Entrada))

            'Limpando tmp
            st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Removes every TMP_ISIMP row of this user that exists at this point, right before the
            ' queued entry INSERTs run. Afterwards the table holds only what is written from here
            ' on: the entry batch and whatever the helper called next writes.
            CnBanco.Execute("DELETE FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario)

            ' The queued statements go to the database as one Execute batch, then the buffer is
            ' emptied so the exit passes build a fresh one. When no detail rows were written,
            ' nothing is executed.
            If Trim(sChave_Produto) <> "" Then
                st_Status.Text = "Aguarde... Gravando Totalizadores de Entrada."
                Application.DoEvents()
                CnBanco.Execute(sChave_Produto)
                sChave_Produto = String.Empty
            End If

            ' The same production-order list is handed to InserirMovimentacaoTmpTotalizadores with
            ' the entry direction. This runs after the batch and before the entry totals are read
            ' from TMP_ISIMP.
            InserirMovimentacaoTmpTotalizadores(movimentacoesEntradaOrdemProducao, OperacaoMovimentacao.Entrada)

            'Pesquisando Totalizadores Parciais Entradas
            'Atualizando Status
            st_Status.Text = "Aguarde... Pesquisando Totalizadores Parciais Entradas."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Partial entry totals read this user's TMP_ISIMP rows with NR_CLASSE 1 or 1021002.
            ' They are summed per first four characters of the operation code, registration,
            ' installation and ANP product, and ordered by product.
            sSql = "SELECT SUBSTRING(NR_OPERACAO_ANP,1,4) AS NR_OPERACAO_ANP, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(NR_QUANTIDADE_ANP) AS NR_QUANTIDADE_ANP FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario & " AND NR_CLASSE IN (1, 1021002) GROUP BY SUBSTRING(NR_OPERACAO_ANP,1,4), NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP ORDER BY CD_MATERIAL_ANP"

            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Atualizando Status
                    st_Status.Text = "Aguarde... Gerando Totalizadores Parciais Entradas."
                    Application.DoEvents()

                    Do While Not .EOF

                        objArquivoTexto.Write(Format(contador, "0000000000"))                       'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000"))               'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))  'MES E ANO DE REFERENCIA
                        ' The operation column is the first four characters of the grouped code
                        ' followed by 998, so rows saved with 1011001 produce 1011998.
                        objArquivoTexto.Write(Mid(.Fields("NR_OPERACAO_ANP").Value, 1, 4) & "998")                            'codigo de operacao
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ANP").Value), "0000000"))                'código de instalação da filial
                        objArquivoTexto.Write("0000000")                                            'código de instalação da entidade
                        objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))                'código de produto ANP
                        ' Both sums are already in the units stored by the detail passes, so they
                        ' are only padded to 15 digits here; any fraction is rounded away by the
                        ' mask.
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))            'quantidade de produto movimentada
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE_ANP").Value), "000000000000000"))        'quantidade de produto no padrão ANP
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("0000000")                                            'Código de Registro Periódico do Transportador
                        objArquivoTexto.Write("00000000000000")                                     'CNPJ do Transportador
                        objArquivoTexto.Write("0000000")                                            'Código de Registro do veículo
                        objArquivoTexto.Write("00000")                                              'Capacidade Tq Recep
                        objArquivoTexto.Write("0000")                                               'Expurgo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Positivo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Negativo
                        objArquivoTexto.Write("0000000")                                            'Média Densidade NF-e
                        objArquivoTexto.Write("00")                                                 'Média Massa Específica NF-e
                        ' The date slot holds the final date as day, month and year. The remaining
                        ' columns are fixed zeros with the same widths as the stock lines further
                        ' down.
                        objArquivoTexto.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))          'MES E ANO DE REFERENCIA
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("000")                                                'Numero Refinaria
                        objArquivoTexto.Write("000")                                                'Numero Batelada    
                        objArquivoTexto.Write("00")                                                 'Frete Contratado
                        objArquivoTexto.Write("0000000000")                                         'Custo Produto (Media)
                        objArquivoTexto.Write("000000000")                                          'Densidade do produto na Refinaria (média)
                        objArquivoTexto.Write("0000000")                                            'Massa especifica do produto no nível do sistema nacional de medicao (média)
                        objArquivoTexto.Write("00")                                                 'Marcador MTR-CIOT

                        objArquivoTexto.WriteLine()

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If
            End With

            'Pesquisando Totalizadores Entradas
            'Atualizando Status
            st_Status.Text = "Aguarde... Pesquisando Totalizadores Entradas."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Full entry totals use the same class filter but are grouped without the operation
            ' code, giving one line per registration, installation and ANP product.
            sSql = "SELECT NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(NR_QUANTIDADE_ANP) AS NR_QUANTIDADE_ANP FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario & " AND NR_CLASSE IN (1, 1021002) GROUP BY NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP"

            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Atualizando Status
                    st_Status.Text = "Aguarde... Gerando Totalizadores Entradas."
                    Application.DoEvents()

                    Do While Not .EOF

                        objArquivoTexto.Write(Format(contador, "0000000000"))                       'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000"))               'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))  'MES E ANO DE REFERENCIA
                        ' Every full entry total line carries the literal operation 4011998
                        ' instead of a code taken from the data.
                        objArquivoTexto.Write("4011998")                                             'codigo de operacao
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ANP").Value), "0000000"))                'código de instalação da filial
                        objArquivoTexto.Write("0000000")                                            'código de instalação da entidade
                        objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))                'código de produto ANP
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))            'quantidade de produto movimentada
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE_ANP").Value), "000000000000000"))        'quantidade de produto no padrão ANP
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("0000000")                                            'Código de Registro Periódico do Transportador
                        objArquivoTexto.Write("00000000000000")                                     'CNPJ do Transportador
                        objArquivoTexto.Write("0000000")                                            'Código de Registro do veículo
                        objArquivoTexto.Write("00000")                                              'Capacidade Tq Recep
                        objArquivoTexto.Write("0000")                                               'Expurgo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Positivo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Negativo
                        objArquivoTexto.Write("0000000")                                            'Média Densidade NF-e
                        objArquivoTexto.Write("00")                                                 'Média Massa Específica NF-e
                        objArquivoTexto.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))          'MES E ANO DE REFERENCIA
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("000")                                                'Numero Refinaria
                        objArquivoTexto.Write("000")                                                'Numero Batelada    
                        objArquivoTexto.Write("00")                                                 'Frete Contratado
                        objArquivoTexto.Write("0000000000")                                         'Custo Produto (Media)
                        objArquivoTexto.Write("000000000")                                          'Densidade do produto na Refinaria (média)
                        objArquivoTexto.Write("0000000")                                            'Massa especifica do produto no nível do sistema nacional de medicao (média)
                        objArquivoTexto.Write("00")                                                 'Marcador MTR-CIOT

                        objArquivoTexto.WriteLine()

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If
            End With

            'Status Bar
            st_Status.Text = "Aguarde... Pesquisando Notas Faturamento."
            Application.DoEvents()

            'Abrindo QUERY
            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Billing-note rows come from
            ' RetornarPesquisaIsimpRegistroMovimentacaoNotasFaturamento. Its result must also
            ' expose CD_MATERIAL and DS_MATERIAL, which are used in the missing-code message and
            ' in the dosage lookup below.
            sSql = RetornarPesquisaIsimpRegistroMovimentacaoNotasFaturamento(sWhere)

            'Pesquisando Movimentação
            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""

                If .RecordCount > 0 Then

                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Status Bar
                    st_Status.Text = "Aguarde... Gerando Movimentação Notas Faturamento."
                    Application.DoEvents()

                    Do While Not .EOF

                        ' Same abort rules as the entry passes. A failure here also leaves the
                        ' billing-note INSERTs unexecuted, while the entry rows already in
                        ' TMP_ISIMP stay there.
                        If IsDBNull(.Fields("NR_REGISTRO_ANP_FILIAL").Value) Then
                            MsgBox("Registro ANP da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        'Montando Layout
                        objArquivoTexto.Write(Format(contador, "0000000000"))               'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")) 'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))      'MES E ANO DE REFERENCIA

                        intRegistro_Anp_Filial = Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")

                        'Montando Layout
                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            If IsDBNull(.Fields("NR_OPERACAO_ANP").Value) Then
                                MsgBox("Código da Operação não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000")
                            End If
                        Else
                            If IsDBNull(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value) Then
                                MsgBox("Código da Operação para não Regulados não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000")
                            End If
                        End If

                        If Not IsDBNull(.Fields("NR_INSTALACAO_FILIAL").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000"))   'Instalação da Filial
                            codigoInstalacaoFilial_Local = Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000")
                        Else
                            MsgBox("Código da Instalação da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ENTIDADE").Value), "0000000"))   'Instalação da Entidade
                        Else
                            objArquivoTexto.Write("0000000")   'Instalação da Entidade
                        End If

                        If Not IsDBNull(.Fields("CD_MATERIAL_ANP").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))          'código de produto ANP
                            sCodigoMaterial = Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000")
                        Else
                            ' Here the message names the internal material code and description,
                            ' so the user can find which product lacks its ANP code.
                            MsgBox("Código ANP do Produto " & .Fields("CD_MATERIAL").Value & "-" & .Fields("DS_MATERIAL").Value & " não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        ' Unlike the entry passes, a positive factor makes both the written
                        ' quantity and the saved TMP_ISIMP quantity come from TOTALQUANTIDADE.
                        If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("TOTALQUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("TOTALQUANTIDADE").Value), "000000000000000")
                        Else
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000")
                        End If

                        ' The ANP quantity keeps the mass-and-factor rule used by the entry
                        ' passes.
                        If CDbl(rsMovimento.Fields("NR_MASSA_ANP").Value) > 0 Then

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(rsMovimento.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000")
                            End If

                        Else

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(rsMovimento.Fields("NR_QUANTIDADE").Value), "000000000000000")
                            End If

                        End If

                        objArquivoTexto.Write("1")                                      'Indicador do Tipo de entrada (CLASSE 1 = 1)
                        objArquivoTexto.Write("0000000")                                'Zeros nao Significativos
                        If String.Compare(rsMovimento.Fields("NR_OPERACAO_ANP").Value.ToString(), "1011001") = 0 Then
                            '20220207 - Quando nao ha entidade, colocando "00000000000000000000000000"
                            objArquivoTexto.Write("00000000000000000000000000")           'Codigo CNPJ (Nao informar se nao houver preciso de informar a entidade)
                        Else
                            If Not IsDBNull(rsMovimento.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                                objArquivoTexto.Write("00000000000000")   'Código CNPJ
                            Else
                                CpfCnpjEntidade = Replace(rsMovimento.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "/", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "-", "")
                                objArquivoTexto.Write(Format(CpfCnpjEntidade, "00000000000000"))           'código CNPJ
                            End If
                            objArquivoTexto.Write(Format(CDbl(If(rsMovimento.Fields("CD_RAIS_ANP").Value Is System.DBNull.Value, "0", rsMovimento.Fields("CD_RAIS_ANP").Value)), "0000000"))                         'código rais/ANP (Desativado Pela ANP)
                            sCNAE = Replace(If(.Fields("NR_CNAE").Value Is System.DBNull.Value, "0", .Fields("NR_CNAE").Value), ".", "")
                            sCNAE = Replace(sCNAE, "/", "")
                            sCNAE = Replace(sCNAE, "-", "")
                            objArquivoTexto.Write(Format(CDbl(sCNAE), "00000"))          'código CNAE (Recomendado ANP)
                        End If

                        '-------------------------------
                        'Informar a ANP e 1554 para insumo
                        '-------------------------------
                        objArquivoTexto.Write("1554")      'informação ANP ou insumo

                        ' Billing notes zero-fill the declaration and producer fields, as
                        ' purchases do.
                        objArquivoTexto.Write("0000000000")                             'Registro Simp
                        objArquivoTexto.Write("0000000000")                             'Empresa Produtora

                        'Como voltaremos com a informacao que só preencheremos quando a chave nfe for nula, estamos pegando o numero e serie
                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then    'Nr. Chave NF-e Recomendado Anp
                            If Trim(.Fields("NR_CHAVE_NFE").Value) <> "" Then
                                'Chave da Nota Fiscal Eletronica
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            Else
                                If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                    If IsNumeric(.Fields("NR_SERIE_DANFE").Value) Then
                                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_SERIE_DANFE").Value), "00"))                         'Nr. Serie NF-e
                                    Else
                                        objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("NR_SERIE_DANFE").Value, 1, 2)))
                                    End If
                                Else
                                    objArquivoTexto.Write("0000000")
                                    objArquivoTexto.Write("00")
                                End If
                            End If
                        Else
                            If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                If IsNumeric(.Fields("NR_SERIE_DANFE").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_SERIE_DANFE").Value), "00"))                         'Nr. Serie NF-e
                                Else
                                    objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("NR_SERIE_DANFE").Value, 1, 2)))
                                End If
                            Else
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            End If
                        End If

                        objArquivoTexto.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))             'Data de Emissão
                        objArquivoTexto.Write("0")                                      'Origem da Mercadoria  
                        objArquivoTexto.Write("000")                                    'Numero Refinaria
                        objArquivoTexto.Write("000")                                    'Numero Batelada
                        objArquivoTexto.Write(Format(ObterCodigoFrete(.Fields("CD_FRETE").Value), "00")) 'Frete Contratado
                        ' The cost comes from ObterValorEncontradoCaracteristica, given the ANP
                        ' code and unit price, and is written exactly as returned. It must
                        ' therefore supply the same ten characters the other passes put in this
                        ' slot.
                        objArquivoTexto.Write(ObterValorEncontradoCaracteristica(rsMovimento.Fields("CD_MATERIAL_ANP").Value, rsMovimento.Fields("VL_UNITARIO").Value))           'Custo do Produto (Media)

                        objArquivoTexto.Write("000000000")                              'Media Densidade na Refinaria 

                        '20211223
                        '=============================================================================================
                        If ramoAtividade = 5 Then
                            ' When RamoAtividade equals 5, a new MaterialRepositorio on the shared
                            ' base looks up the dosage number for the row's CD_MATERIAL.
                            ' ValidarNumeroDosagemProduto then combines it with the unit price,
                            ' and its result is written as the mass column as returned. A
                            ' repository object is created for every row that takes this branch.
                            objArquivoTexto.Write(ValidarNumeroDosagemProduto(New MaterialRepositorio(tpRepositorioBase).ObterNumeroDosagemUnidadeProduto(.Fields("CD_MATERIAL").Value), rsMovimento.Fields("VL_UNITARIO").Value)) ' Media Massa Sistema Nacional
                        Else
                            ' Other activity branches write NR_MASSA_ANP with the same
                            ' seven-character encoding as the entry passes.
                            objArquivoTexto.Write(Format(Replace(Format(CDbl(.Fields("NR_MASSA_ANP").Value), "0000.000"), ",", "")))     ' Media Massa Sistema Nacional
                        End If
                        '=============================================================================================

                        objArquivoTexto.Write("00")                                     'Indicador MTR-CIOT

                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then
                            objArquivoTexto.Write(.Fields("NR_CHAVE_NFE").Value)
                        End If

                        objArquivoTexto.WriteLine()

                        '20220518 - Salvando informações para posterior totalizador mensal
                        '===========================================================
                        Dim quantidadeProdutoDosagem As Decimal = If(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value = 0, 1, CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value))
                        ' The billing-note INSERT uses CD_OPERACAO 3 and X_ENTRADA 0. The fourth
                        ' digit of the operation code again becomes NR_CLASSE, which decides
                        ' whether the row counts in the entry totals (class 1) or the exit totals
                        ' (class 2).
                        sChave_Produto &= " INSERT INTO DBO.TMP_ISIMP(CD_USUARIO, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, NR_OPERACAO_ANP, NR_CLASSE, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_QUANTIDADE_ANP, CD_OPERACAO, X_ENTRADA) VALUES (" & Codigo_Usuario & ", '" & intRegistro_Anp_Filial & "', '" & codigoInstalacaoFilial_Local & "', '" & sCodigoOperacao_Local & "', " & Mid(sCodigoOperacao_Local, 4, 1) & ", '" & sCodigoMaterial & "', " & Replace(CDbl(codigoUnidadeOperacional_Local), ",", ".") & ", " & Replace(CDbl(quantidadeAnp_Local), ",", ".") & ", 3, 0)" & vbCrLf
                        '===========================================================

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If

            End With

            'Status Bar
            st_Status.Text = "Aguarde... Pesquisando Outras Saídas."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Other exits are read inline. The conversion factor is grouped rather than summed,
            ' and no TOTALQUANTIDADE is selected, so the quantity below is computed per row. This
            ' pass zero-fills the cost, so no unit price is selected.
            sSql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, VL_CONVERSAO_UNIDADE_ISIMP, NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, NR_DOCUMENTO, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, CD_MATERIAL_ANP, NR_MASSA_ANP, NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, NR_SERIE_DANFE, DT_EMISSAO, NR_UNIDADE_ANP, VL_TOTAL, NR_CHAVE_NFE, CD_FRETE FROM DBO.SEL_EXPORTA_ISIMP_REGISTRO_MOVIMENTACAO_OUTRAS_SAIDAS WHERE (" & sWhere & ") GROUP BY NR_REGISTRO_ANP_FILIAL, NR_INSTALACAO_ENTIDADE, NR_DOCUMENTO, NR_OPERACAO_ANP, NR_OPERACAO_ANP_NAO_REGULADO, NR_INSTALACAO_FILIAL, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_MASSA_ANP, NR_CPFCNPJ_ENTIDADE, CD_RAIS_ANP, NR_CNAE, NR_SERIE_DANFE, DT_EMISSAO, NR_UNIDADE_ANP, VL_TOTAL, VL_CONVERSAO_UNIDADE_ISIMP, NR_CHAVE_NFE, CD_FRETE ORDER BY CD_MATERIAL_ANP"

            'Pesquisando Movimentação
            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""

                If .RecordCount > 0 Then

                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Status Bar
                    st_Status.Text = "Aguarde... Gerando Movimentação Outras Saidas."
                    Application.DoEvents()

                    Do While Not .EOF

                        If IsDBNull(.Fields("NR_REGISTRO_ANP_FILIAL").Value) Then
                            MsgBox("Registro ANP da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        'Montando Layout
                        objArquivoTexto.Write(Format(contador, "0000000000"))               'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")) 'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))      'MES E ANO DE REFERENCIA

                        intRegistro_Anp_Filial = Format(CDbl(.Fields("NR_REGISTRO_ANP_FILIAL").Value), "0000000000")

                        'Montando Layout
                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            If IsDBNull(.Fields("NR_OPERACAO_ANP").Value) Then
                                MsgBox("Código da Operação não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP").Value), "0000000")
                            End If
                        Else
                            If IsDBNull(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value) Then
                                MsgBox("Código da Operação para não Regulados não Configurada na Natureza de Estoque!" & "Nota Fiscal Nr: " & rsMovimento.Fields("NR_DOCUMENTO").Value, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000"))   'Codigo da Operação
                                sCodigoOperacao_Local = Format(CDbl(.Fields("NR_OPERACAO_ANP_NAO_REGULADO").Value), "0000000")
                            End If
                        End If

                        ' The branch installation is required here too, and its saved value goes
                        ' into the exit row's INSERT.
                        If Not IsDBNull(.Fields("NR_INSTALACAO_FILIAL").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000"))   'Instalação da Filial
                            codigoInstalacaoFilial_Local = Format(CDbl(.Fields("NR_INSTALACAO_FILIAL").Value), "0000000")
                        Else
                            MsgBox("Código da Instalação da Filial não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        ' The entity installation is optional (zeros when null) and again decides
                        ' how the CNPJ slot is filled.
                        If Not IsDBNull(.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ENTIDADE").Value), "0000000"))   'Instalação da Entidade
                        Else
                            objArquivoTexto.Write("0000000")   'Instalação da Entidade
                        End If

                        If Not IsDBNull(.Fields("CD_MATERIAL_ANP").Value) Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))          'código de produto ANP
                            sCodigoMaterial = Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000")
                        Else
                            MsgBox("Código ANP do Produto não Configurado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            objArquivoTexto.Close()
                            Exit Sub
                        End If

                        ' Both the written and the saved quantity are NR_QUANTIDADE times a
                        ' positive factor, so 3 units at factor 200 give 600. Without a factor the
                        ' plain quantity is used.
                        If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                        Else
                            objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))   'Quantidade de produto movimentada
                            codigoUnidadeOperacional_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000")
                        End If

                        ' The ANP quantity follows the same mass-and-factor rule as the other
                        ' passes.
                        If CDbl(rsMovimento.Fields("NR_MASSA_ANP").Value) > 0 Then

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(.Fields("NR_QUANTIDADE").Value * rsMovimento.Fields("NR_MASSA_ANP").Value, "000000000000000")
                            End If

                        Else

                            If rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value > 0 Then
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value * CDbl(rsMovimento.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value)), "000000000000000")
                            Else
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))          'quantidade de produto no padrão ANP
                                quantidadeAnp_Local = Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000")
                            End If

                        End If

                        objArquivoTexto.Write("1")                                      'Indicador do Tipo de entrada (CLASSE 1 = 1)
                        objArquivoTexto.Write("0000000")                                'Zeros nao Significativos
                        ' Same 26-zero fill rule, keyed on the text of NR_OPERACAO_ANP.
                        If String.Compare(rsMovimento.Fields("NR_OPERACAO_ANP").Value.ToString(), "1011001") = 0 Then
                            '20220207 - Quando nao ha entidade, colocando "00000000000000000000000000"
                            objArquivoTexto.Write("00000000000000000000000000")           'Codigo CNPJ (Nao informar se nao houver preciso de informar a entidade)
                        Else
                            If Not IsDBNull(rsMovimento.Fields("NR_INSTALACAO_ENTIDADE").Value) Then
                                objArquivoTexto.Write("00000000000000")   'Código CNPJ
                            Else
                                CpfCnpjEntidade = Replace(rsMovimento.Fields("NR_CPFCNPJ_ENTIDADE").Value, ".", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "/", "")
                                CpfCnpjEntidade = Replace(CpfCnpjEntidade, "-", "")
                                objArquivoTexto.Write(Format(CpfCnpjEntidade, "00000000000000"))           'código CNPJ
                            End If
                            objArquivoTexto.Write(Format(CDbl(If(rsMovimento.Fields("CD_RAIS_ANP").Value Is System.DBNull.Value, "0", rsMovimento.Fields("CD_RAIS_ANP").Value)), "0000000"))                         'código rais/ANP (Desativado Pela ANP)
                            sCNAE = Replace(If(.Fields("NR_CNAE").Value Is System.DBNull.Value, "0", .Fields("NR_CNAE").Value), ".", "")
                            sCNAE = Replace(sCNAE, "/", "")
                            sCNAE = Replace(sCNAE, "-", "")
                            objArquivoTexto.Write(Format(CDbl(sCNAE), "00000"))          'código CNAE (Recomendado ANP)
                        End If

                        '-------------------------------
                        'Informar a ANP e 1554 para insumo
                        '-------------------------------
                        objArquivoTexto.Write("1554")      'informação ANP ou insumo

                        ' Declaration and producer fields are zero-filled for other exits.
                        objArquivoTexto.Write("0000000000")                             'Registro Simp
                        objArquivoTexto.Write("0000000000")                             'Empresa Produtora

                        'Como voltaremos com a informacao que só preencheremos quando a chave nfe for nula, estamos pegando o numero e serie
                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then    'Nr. Chave NF-e Recomendado Anp
                            If Trim(.Fields("NR_CHAVE_NFE").Value) <> "" Then
                                'Chave da Nota Fiscal Eletronica
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            Else
                                If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                    ' Series handling as in billing notes, read from
                                    ' NR_SERIE_DANFE.
                                    If IsNumeric(.Fields("NR_SERIE_DANFE").Value) Then
                                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_SERIE_DANFE").Value), "00"))                         'Nr. Serie NF-e
                                    Else
                                        objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("NR_SERIE_DANFE").Value, 1, 2)))
                                    End If
                                Else
                                    objArquivoTexto.Write("0000000")
                                    objArquivoTexto.Write("00")
                                End If
                            End If
                        Else
                            If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then
                                objArquivoTexto.Write(Format(CDbl(.Fields("NR_DOCUMENTO").Value), "0000000"))                'Nr. Nota Fiscal
                                If IsNumeric(.Fields("NR_SERIE_DANFE").Value) Then
                                    objArquivoTexto.Write(Format(CDbl(.Fields("NR_SERIE_DANFE").Value), "00"))                         'Nr. Serie NF-e
                                Else
                                    objArquivoTexto.Write(String.Format("{0,-2}", Mid(.Fields("NR_SERIE_DANFE").Value, 1, 2)))
                                End If
                            Else
                                objArquivoTexto.Write("0000000")
                                objArquivoTexto.Write("00")
                            End If
                        End If

                        objArquivoTexto.Write(Format(CDate(.Fields("DT_EMISSAO").Value), "ddMMyyyy"))             'Data de Emissão
                        objArquivoTexto.Write("0")                                      'Origem da Mercadoria  
                        objArquivoTexto.Write("000")                                    'Numero Refinaria
                        objArquivoTexto.Write("000")                                    'Numero Batelada
                        objArquivoTexto.Write(Format(ObterCodigoFrete(.Fields("CD_FRETE").Value), "00")) 'Frete Contratado
                        ' This pass writes a zero cost instead of computing or looking up a price.
                        objArquivoTexto.Write("0000000000")                             'Custo do Produto (Media)
                        objArquivoTexto.Write("000000000")                              'Media Densidade na Refinaria 
                        objArquivoTexto.Write(Format(Replace(Format(CDbl(.Fields("NR_MASSA_ANP").Value), "0000.000"), ",", "")))        'Media Massa Sistema Nacional
                        objArquivoTexto.Write("00")                                     'Indicador MTR-CIOT

                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then
                            objArquivoTexto.Write(.Fields("NR_CHAVE_NFE").Value)
                        End If

                        objArquivoTexto.WriteLine()

                        '20220518 - Salvando informações para posterior totalizador mensal
                        '===========================================================
                        Dim quantidadeProdutoDosagem As Decimal = If(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value = 0, 1, CDbl(.Fields("VL_CONVERSAO_UNIDADE_ISIMP").Value))
                        ' Queued with CD_OPERACAO 4 and X_ENTRADA 0. These INSERTs share the
                        ' buffer with the billing-note ones and run in the same batch.
                        sChave_Produto &= " INSERT INTO DBO.TMP_ISIMP(CD_USUARIO, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, NR_OPERACAO_ANP, NR_CLASSE, CD_MATERIAL_ANP, NR_QUANTIDADE, NR_QUANTIDADE_ANP, CD_OPERACAO, X_ENTRADA) VALUES (" & Codigo_Usuario & ", '" & intRegistro_Anp_Filial & "', '" & codigoInstalacaoFilial_Local & "', '" & sCodigoOperacao_Local & "', " & Mid(sCodigoOperacao_Local, 4, 1) & ", '" & sCodigoMaterial & "', " & Replace(CDbl(codigoUnidadeOperacional_Local), ",", ".") & ", " & Replace(CDbl(quantidadeAnp_Local), ",", ".") & ", 4, 0)" & vbCrLf
                        '===========================================================

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If

            End With

            ' Production-order exits use the same arguments as the production-order entries,
            ' including the branch taken from txt_Filial's Enabled state.
            Dim movimentacoesSaidaOrdemProducao = _iSimpRepositorio.ObterMovimentacoesSaidaOrdemProducao(CDate(txt_DtInicial.Text), CDate(txt_DtFinal.Text), txt_Empresa.Text, If(txt_Filial.Enabled = False, New Integer?, CType(txt_Filial.Text, Integer)))
            ' Each exit movement goes to InserirMovimentacaoTmpOutrasSaidasOrdemProducao with the
            ' exit direction.
            movimentacoesSaidaOrdemProducao.ToList().ForEach(Sub(regMovimentacao) InserirMovimentacaoTmpOutrasSaidasOrdemProducao(regMovimentacao, OperacaoMovimentacao.Saida))

            ' For exits, the totals helper runs before the queued INSERTs, and no DELETE precedes
            ' them. The entry rows already in TMP_ISIMP therefore remain, and the exit totals keep
            ' them apart only through the NR_CLASSE filter.
            InserirMovimentacaoTmpTotalizadores(movimentacoesSaidaOrdemProducao, OperacaoMovimentacao.Saida)

            ' Runs the billing-note and other-exit INSERTs as one batch, then empties the buffer.
            If Trim(sChave_Produto) <> "" Then
                st_Status.Text = "Aguarde... Gravando Totalizadores de Saídas."
                Application.DoEvents()
                CnBanco.Execute(sChave_Produto)
                sChave_Produto = String.Empty
            End If

            'Pesquisando Totalizadores Parciais Saídas
            'Atualizando Status
            st_Status.Text = "Aguarde... Pesquisando Totalizadores Parciais de Saídas."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Partial exit totals read classes 2 and 1022015, grouped and ordered the same way as
            ' the partial entry totals.
            sSql = "SELECT SUBSTRING(NR_OPERACAO_ANP,1,4) AS NR_OPERACAO_ANP, NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(NR_QUANTIDADE_ANP) AS NR_QUANTIDADE_ANP FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario & " AND NR_CLASSE IN (2, 1022015) GROUP BY SUBSTRING(NR_OPERACAO_ANP,1,4), NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP ORDER BY CD_MATERIAL_ANP"

            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Atualizando Status
                    st_Status.Text = "Aguarde... Gerando Totalizadores Parciais Saídas."
                    Application.DoEvents()

                    Do While Not .EOF

                        objArquivoTexto.Write(Format(contador, "0000000000"))                       'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000"))               'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))  'MES E ANO DE REFERENCIA
                        ' The operation column is built from the code prefix plus 998, as for
                        ' entries.
                        objArquivoTexto.Write(Mid(.Fields("NR_OPERACAO_ANP").Value, 1, 4) & "998")                            'codigo de operacao
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ANP").Value), "0000000"))                'código de instalação da filial
                        objArquivoTexto.Write("0000000")                                            'código de instalação da entidade
                        objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))                'código de produto ANP
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))            'quantidade de produto movimentada
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE_ANP").Value), "000000000000000"))        'quantidade de produto no padrão ANP
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("0000000")                                            'Código de Registro Periódico do Transportador
                        objArquivoTexto.Write("00000000000000")                                     'CNPJ do Transportador
                        objArquivoTexto.Write("0000000")                                            'Código de Registro do veículo
                        objArquivoTexto.Write("00000")                                              'Capacidade Tq Recep
                        objArquivoTexto.Write("0000")                                               'Expurgo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Positivo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Negativo
                        objArquivoTexto.Write("0000000")                                            'Média Densidade NF-e
                        objArquivoTexto.Write("00")                                                 'Média Massa Específica NF-e
                        objArquivoTexto.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))          'MES E ANO DE REFERENCIA
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("000")                                                'Numero Refinaria
                        objArquivoTexto.Write("000")                                                'Numero Batelada    
                        objArquivoTexto.Write("00")                                                 'Frete Contratado
                        objArquivoTexto.Write("0000000000")                                         'Custo Produto (Media)
                        objArquivoTexto.Write("000000000")                                          'Densidade do produto na Refinaria (média)
                        objArquivoTexto.Write("0000000")                                            'Massa especifica do produto no nível do sistema nacional de medicao (média)
                        objArquivoTexto.Write("00")                                                 'Marcador MTR-CIOT

                        objArquivoTexto.WriteLine()

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If
            End With

            'Pesquisando Totalizadores Saídas
            'Atualizando Status
            st_Status.Text = "Aguarde... Pesquisando Totalizadores Saídas."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Full exit totals sum classes 2 and 1022015 per registration, installation and
            ' product, without the operation code.
            sSql = "SELECT NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP, SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, SUM(NR_QUANTIDADE_ANP) AS NR_QUANTIDADE_ANP FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario & " AND NR_CLASSE IN (2, 1022015) GROUP BY NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP"

            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""
                If .RecordCount > 0 Then
                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    'Atualizando Status
                    st_Status.Text = "Aguarde... Gerando Totalizadores Saídas."
                    Application.DoEvents()

                    Do While Not .EOF

                        objArquivoTexto.Write(Format(contador, "0000000000"))                       'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000"))               'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))  'MES E ANO DE REFERENCIA
                        ' Every full exit total line carries the literal operation 4012998.
                        objArquivoTexto.Write("4012998")                                             'codigo de operacao
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ANP").Value), "0000000"))                'código de instalação da filial
                        objArquivoTexto.Write("0000000")                                            'código de instalação da entidade
                        objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))                'código de produto ANP
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE").Value), "000000000000000"))            'quantidade de produto movimentada
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_QUANTIDADE_ANP").Value), "000000000000000"))        'quantidade de produto no padrão ANP
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("0000000")                                            'Código de Registro Periódico do Transportador
                        objArquivoTexto.Write("00000000000000")                                     'CNPJ do Transportador
                        objArquivoTexto.Write("0000000")                                            'Código de Registro do veículo
                        objArquivoTexto.Write("00000")                                              'Capacidade Tq Recep
                        objArquivoTexto.Write("0000")                                               'Expurgo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Positivo
                        objArquivoTexto.Write("0000000000")                                         'Acerto Negativo
                        objArquivoTexto.Write("0000000")                                            'Média Densidade NF-e
                        objArquivoTexto.Write("00")                                                 'Média Massa Específica NF-e
                        objArquivoTexto.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))          'MES E ANO DE REFERENCIA
                        objArquivoTexto.Write("0")                                                  'Origem da Mercadoria
                        objArquivoTexto.Write("000")                                                'Numero Refinaria
                        objArquivoTexto.Write("000")                                                'Numero Batelada    
                        objArquivoTexto.Write("00")                                                 'Frete Contratado
                        objArquivoTexto.Write("0000000000")                                         'Custo Produto (Media)
                        objArquivoTexto.Write("000000000")                                          'Densidade do produto na Refinaria (média)
                        objArquivoTexto.Write("0000000")                                            'Massa especifica do produto no nível do sistema nacional de medicao (média)
                        objArquivoTexto.Write("00")                                                 'Marcador MTR-CIOT

                        objArquivoTexto.WriteLine()

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If
            End With

            ' sEstoqueInicial holds an internal CD_MATERIAL found by ANP code, not a stock
            ' quantity. sEstoqueAnterior holds the previous stock as text, and nMassaIsimp holds
            ' the product's mass. The two stock passes reuse all three per product.
            Dim sEstoqueInicial As String = ""
            Dim sEstoqueAnterior As String = ""
            Dim nMassaIsimp As String = ""

            'Estoque Inicial
            'Status Bar
            st_Status.Text = "Aguarde... Pesquisando Estoque Inicial."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' One opening-stock line per distinct registration, installation and ANP product found
            ' in TMP_ISIMP for this user, whatever the class. A product with both entries and
            ' exits therefore appears once.
            sSql = "SELECT DISTINCT NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario

            With rsMovimento
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""
                If .RecordCount > 0 Then
                    .MoveFirst()

                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    ' For each product, the internal CD_MATERIAL is found in
                    ' TBL_MATERIAIS_DADOS_ADICIONAIS by its ANP code. That code drives the
                    ' inventory query, the description in the prompt and the conversion-factor
                    ' lookup.
                    Do While Not .EOF

                        'Obter Estoque Anterior 
                        sEstoqueInicial = Busca_Campo_Tabela(Name, "CD_MATERIAL", "TBL_MATERIAIS_DADOS_ADICIONAIS", "CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value, "")

                        'Status Bar
                        st_Status.Text = "Aguarde... Limpando Inventário Estoque Inicial."
                        ' Status refresh before the TMP_INVENTARIO rows of this user are deleted,
                        ' which happens once per product.
                        Application.DoEvents()

                        'Limpando TMP_INVENTARIO
                        CnBanco.Execute("DELETE FROM DBO.TMP_INVENTARIO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

                        ' TMP_INVENTARIO for this user was cleared just before, so after this
                        ' INSERT...SELECT it holds only the current product's stock rows.
                        Dim sql As New System.Text.StringBuilder()
                        sql.AppendLine("INSERT INTO DBO.TMP_INVENTARIO (CD_USUARIO,         CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_ATUAL,       VL_CUSTO_MEDIO, NR_ESTOQUE_POSICAO, VL_CUSTO_MEDIO_POSICAO)")
                        sql.AppendLine(String.Format("SELECT                          {0},   CD_EMPRESA, CD_MATERIAL, CD_FILIAL, CD_MARCA, DS_MARCA, DS_MATERIAL, DS_UNIDADE, DS_EMPRESA, CD_GRUPO, DS_GRUPO, CD_SUBGRUPO, DS_SUBGRUPO, NR_CNPJ_EMPRESA, NR_IE_EMPRESA, DS_FILIAL, NR_CNPJ_FILIAL, NR_IE_FILIAL, NR_ESTOQUE_DISPONIVEL,  VL_CUSTO_MEDIO,", Codigo_Usuario))
                        ' Stock on hand before the period: the kardex balance with the highest
                        ' positive CD_CONTADOR dated on or before the day before the initial date,
                        ' or 0 when there is none. An initial date on the first of a month makes
                        ' the cutoff the last day of the previous month.
                        sql.AppendLine(String.Format("ISNULL((SELECT TOP 1 NR_SALDO       FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE   WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) And (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) And (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0), ", Format(CDate(txt_DtInicial.Text).AddDays(-1), "yyyy-MM-dd")))
                        ' Average cost at the same cutoff, taken the same way from the cost kardex
                        ' and also defaulting to 0.
                        sql.AppendLine(String.Format("ISNULL((SELECT TOP 1 VL_CUSTO_MEDIO FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO     WHERE (CD_EMPRESA = SEL_MATERIAIS_ESTOQUE.CD_EMPRESA) AND (CD_FILIAL = SEL_MATERIAIS_ESTOQUE.CD_FILIAL) AND (CD_MATERIAL = SEL_MATERIAIS_ESTOQUE.CD_MATERIAL) AND (DT_LANCAMENTO <= CONVERT(DATETIME, '{0}', 102)) AND (CD_CONTADOR > 0) ORDER BY CD_CONTADOR DESC),0)", Format(CDate(txt_DtInicial.Text).AddDays(-1), "yyyy-MM-dd")))
                        ' Here a checked first option adds the branch condition. Branch 2, company
                        ' 1 and material 55 give WHERE (CD_FILIAL = 2 AND CD_EMPRESA = 1 AND
                        ' CD_MATERIAL = 55). Unchecked, it is WHERE (CD_EMPRESA = 1 AND
                        ' CD_MATERIAL = 55). The opening parenthesis comes from the first argument
                        ' and the closing one from the template.
                        sql.AppendLine(String.Format("FROM DBO.SEL_MATERIAIS_ESTOQUE WHERE {0} CD_EMPRESA = {1} AND CD_MATERIAL = {2})",
                                                     If(ckd_Opcoes.GetItemChecked(0) = True, String.Format(" (CD_FILIAL = {0} AND ", txt_Filial.Text), "("),
                                                     txt_Empresa.Text, sEstoqueInicial
                                                    ))

                        ' Executed per product, so each iteration runs a DELETE and an
                        ' INSERT...SELECT on TMP_INVENTARIO before anything is written for that
                        ' product.
                        CnBanco.Execute(sql.ToString())

                        'Status Bar
                        st_Status.Text = "Aguarde... Gerando Estoque Inicial."
                        Application.DoEvents()

                        'Montando Layout
                        objArquivoTexto.Write(Format(contador, "0000000000"))               'Contador Sequencial
                        ' Registration and installation come from TMP_ISIMP, where they were saved
                        ' as padded text, and are padded again to the same widths.
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000")) 'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))      'MES E ANO DE REFERENCIA
                        ' Opening-stock lines use the literal operation 3010003, with the entity
                        ' installation zeroed.
                        objArquivoTexto.Write("3010003")                            'codigo de operacao
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ANP").Value), "0000000"))                'código de instalação da filial
                        objArquivoTexto.Write("0000000")                                            'código de instalação da entidade
                        objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))    'código de produto ANP

                        ' The user is asked, once per product, whether to type the previous stock.
                        ' The export waits on this dialog, so a run with many products needs one
                        ' answer for each.
                        If MsgBox("Deseja Informar Manualmente o Estoque Anterior do Produto " & .Fields("CD_MATERIAL_ANP").Value & " - " & Busca_Campo_Tabela(Name, "DS_MATERIAL", "TBL_MATERIAIS", "CD_MATERIAL = " & sEstoqueInicial, "") & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, My.Application.Info.Title) = MsgBoxResult.Yes Then

                            sEstoqueAnterior = InputBox("Digite o Estoque Anterior : ", "Estoque Anterior")

                            ' Input that IsNumeric rejects stops the export, leaving the lines
                            ' written so far in the file.
                            If Not IsNumeric(sEstoqueAnterior) Then
                                MsgBox("Valor do Estoque Informado é Inválido! Geração do Arquivo não pode Continuar.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                objArquivoTexto.Close()
                                Exit Sub
                            End If
                        Else
                            ' Answering No takes NR_ESTOQUE_POSICAO from the user's TMP_INVENTARIO
                            ' row, which is the kardex balance computed above for this product.
                            sEstoqueAnterior = Busca_Campo_Tabela(Name, "NR_ESTOQUE_POSICAO", "TMP_INVENTARIO", "CD_USUARIO = " & Codigo_Usuario, "")
                        End If

                        'Status Bar
                        st_Status.Text = "Aguarde... Gravando Estoque Anterior."
                        ' The next statement stores the previous stock, unconverted, on every
                        ' TMP_ISIMP row of this product and user, and the closing-stock pass reads
                        ' it back from there. Replacing the comma with a dot turns the
                        ' culture-formatted number into SQL decimal syntax.
                        Application.DoEvents()

                        'Gravando Estoque Anterior de Exportações de Compras e Saídas(Estoque Inicial)
                        CnBanco.Execute("UPDATE DBO.TMP_ISIMP SET NR_ESTOQUE_ANTERIOR = " & Replace(CDbl(sEstoqueAnterior), ",", ".") & " WHERE CD_MATERIAL_ANP = " & .Fields("CD_MATERIAL_ANP").Value & " AND CD_USUARIO = " & Codigo_Usuario)

                        ' Conversion factor of the internal material. A zero factor is treated as
                        ' 1, so the stock is written unscaled rather than multiplied away.
                        Dim nCalculoConversao As Decimal = Busca_Campo_Tabela(Name, "VL_CONVERSAO_UNIDADE_ISIMP", "SEL_MATERIAIS_DADOS_ADICIONAIS", "CD_MATERIAL = " & sEstoqueInicial, "")

                        If nCalculoConversao = 0 Then
                            nCalculoConversao = 1
                        End If

                        ' Both balance columns get previous stock times factor, so 12.5 at factor
                        ' 1000 gives 12500, written 000000000012500. Unlike the closing line, no
                        ' mass is applied to the second column.
                        objArquivoTexto.Write(Format(CDbl(sEstoqueAnterior) * nCalculoConversao, "000000000000000"))          'Saldo Anterior
                        objArquivoTexto.Write(Format(CDbl(sEstoqueAnterior) * nCalculoConversao, "000000000000000"))          'saldo no sistema nacional de medicao (nsm)
                        objArquivoTexto.Write("0")                                  'Origem da Mercadorias
                        objArquivoTexto.Write("0000000")                            'Código de Registro Inst do Trasnportador
                        objArquivoTexto.Write("00000000000000")                     'CNPJ do Trasntportador
                        objArquivoTexto.Write("0000000")                            'Código de Registro do Veiculo
                        objArquivoTexto.Write("00000")                              'Capacidade da tanque estacionário (TQ)
                        objArquivoTexto.Write("0000")                               'Expurgo
                        objArquivoTexto.Write("0000000000")                         'Acerto Positivo
                        objArquivoTexto.Write("0000000000")                         'Acerto Negativo
                        objArquivoTexto.Write("0000000")                            'Média densidade NF
                        objArquivoTexto.Write("00")                                 'Média massa especifica NF
                        ' Final date in the date slot, then fixed zero fields with the same widths
                        ' as the totals lines.
                        objArquivoTexto.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))          'MES E ANO DE REFERENCIA
                        objArquivoTexto.Write("0")                                  'Origem da Mercadorias
                        objArquivoTexto.Write("000")                                'Numero da Refinaria
                        objArquivoTexto.Write("000")                                'Numero da Batelada
                        objArquivoTexto.Write("00")                                 'Frete contratado
                        objArquivoTexto.Write("0000000000")                         'Custo do produto (media)
                        objArquivoTexto.Write("000000000")                          'densidade do produto na refinaria (media)
                        objArquivoTexto.Write("0000000")                            'Massa especifica do produto no nível do sistema nacional de medicao (média)
                        objArquivoTexto.Write("00")                                 'Identificado MTR-CIOT

                        objArquivoTexto.WriteLine()

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If

            End With

            Dim nNotaFiscal As String = ""
            Dim nOutrasSaidas As String = ""

            'Estoque Final
            'Status Bar
            st_Status.Text = "Aguarde... Pesquisando Estoque Final."
            Application.DoEvents()

            If rsMovimento.State = 1 Then rsMovimento.Close()
            ' Closing stock iterates the same distinct product list, whose rows now carry the
            ' NR_ESTOQUE_ANTERIOR set by the opening pass.
            sSql = "SELECT DISTINCT NR_REGISTRO_ANP, NR_INSTALACAO_ANP, CD_MATERIAL_ANP FROM DBO.TMP_ISIMP WHERE CD_USUARIO = " & Codigo_Usuario

            With rsMovimento

                'Abrindo QUERY
                .Open(sSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                sSql = ""

                If .RecordCount > 0 Then

                    .MoveFirst()
                    ProgressBar.Value = 0
                    ProgressBar.Visible = True
                    ProgressBar.Maximum = .RecordCount

                    ' Per product, the internal code and factor are looked up again, because the
                    ' opening pass keeps no per-product state besides NR_ESTOQUE_ANTERIOR in
                    ' TMP_ISIMP.
                    Do While Not .EOF

                        'Obter Estoque Inicial
                        sEstoqueInicial = Busca_Campo_Tabela(Name, "CD_MATERIAL", "TBL_MATERIAIS_DADOS_ADICIONAIS", "CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value, "")

                        'Status Bar
                        st_Status.Text = "Aguarde... Gerando Estoque Final."
                        Application.DoEvents()

                        ' Same factor lookup as the opening pass, with zero treated as 1.
                        Dim nCalculoConversao As Decimal = Busca_Campo_Tabela(Name, "VL_CONVERSAO_UNIDADE_ISIMP", "SEL_MATERIAIS_DADOS_ADICIONAIS", "CD_MATERIAL = " & sEstoqueInicial, "")

                        If nCalculoConversao = 0 Then
                            nCalculoConversao = 1
                        End If

                        'Montando Layout
                        objArquivoTexto.Write(Format(contador, "0000000000"))               'Contador Sequencial
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_REGISTRO_ANP").Value), "0000000000")) 'código de registro da instituição
                        objArquivoTexto.Write(Format(Month(CDate(txt_DtInicial.Text)), "00") & Year(CDate(txt_DtInicial.Text)))      'MES E ANO DE REFERENCIA
                        ' Closing-stock lines use the literal operation 3020003.
                        objArquivoTexto.Write("3020003")                            'codigo de operacao
                        objArquivoTexto.Write(Format(CDbl(.Fields("NR_INSTALACAO_ANP").Value), "0000000"))                'código de instalação da filial
                        objArquivoTexto.Write("0000000")                                            'código de instalação da entidade
                        objArquivoTexto.Write(Format(CDbl(.Fields("CD_MATERIAL_ANP").Value), "000000000"))                'código de produto ANP

                        ' Reads back the previous stock stored by the opening pass. The UPDATE set
                        ' it on every row of the product for this user, so any matching row gives
                        ' the same value.
                        sEstoqueAnterior = Busca_Campo_Tabela(Name, "NR_ESTOQUE_ANTERIOR", "TMP_ISIMP", "CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND CD_USUARIO = " & Codigo_Usuario, "")
                        ' NR_MASSA_ANP_ISIMP of the internal material decides whether the second
                        ' balance column is scaled by mass.
                        nMassaIsimp = Busca_Campo_Tabela(Name, "NR_MASSA_ANP_ISIMP", "SEL_MATERIAIS_DADOS_ADICIONAIS", "CD_MATERIAL = " & sEstoqueInicial, "")

                        ' Quantity sums per class for this product. Detail-pass rows got classes 1
                        ' and 2 from the fourth digit of their operation code, and 1021002 and
                        ' 1022015 are the values also accepted by the totals filters.
                        nNotaFiscal = Sum_Campo_Tabela("NR_QUANTIDADE", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 1")
                        Sum_Campo_Tabela("NR_QUANTIDADE_ANP", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 1")

                        nOutrasSaidas = Sum_Campo_Tabela("NR_QUANTIDADE", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 2")
                        Sum_Campo_Tabela("NR_QUANTIDADE_ANP", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 2")

                        Dim nOutrasEntradas As String = Sum_Campo_Tabela("NR_QUANTIDADE", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 1021002")
                        Sum_Campo_Tabela("NR_QUANTIDADE_ANP", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 1021002")

                        Dim nOutrasEntradas_OrdemProducao As String = Sum_Campo_Tabela("NR_QUANTIDADE", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 1022015")
                        Sum_Campo_Tabela("NR_QUANTIDADE_ANP", "TMP_ISIMP", "CD_USUARIO = " & Codigo_Usuario & " AND CD_MATERIAL_ANP = " & rsMovimento.Fields("CD_MATERIAL_ANP").Value & " AND NR_CLASSE = 1022015")

                        ' Closing balance: class 1 minus class 2, minus classes 1021002 and
                        ' 1022015, plus previous stock times factor when the previous stock is
                        ' positive. Example: class 1 = 1000, class 2 = 300, the other two 0, and
                        ' previous 5 at factor 100 give 1000 - 300 + 500 = 1200.
                        If CDbl(sEstoqueAnterior) <= 0 Then
                            objArquivoTexto.Write(Format(CDbl(nNotaFiscal) - CDbl(nOutrasSaidas) - CDbl(nOutrasEntradas) - CDbl(nOutrasEntradas_OrdemProducao), "000000000000000"))        'Saldo Atual
                        Else
                            objArquivoTexto.Write(Format(CDbl(nNotaFiscal) - CDbl(nOutrasSaidas) - CDbl(nOutrasEntradas) - CDbl(nOutrasEntradas_OrdemProducao) + (CDbl(sEstoqueAnterior) * nCalculoConversao), "000000000000000"))        'Saldo Atual
                        End If

                        ' Second column. With no positive mass, it repeats the balance above. With
                        ' a mass, the movements alone are multiplied by the mass, or, when there
                        ' is previous stock, the movements plus the raw previous stock are
                        ' multiplied by mass and factor. Example: movements 700, previous 5, mass
                        ' 0.8 and factor 100 give (700 + 5) x 0.8 x 100 = 56400.
                        If CDbl(nMassaIsimp) <= 0 Then

                            If CDbl(sEstoqueAnterior) <= 0 Then
                                objArquivoTexto.Write(Format(CDbl(nNotaFiscal) - CDbl(nOutrasSaidas) - CDbl(nOutrasEntradas) - CDbl(nOutrasEntradas_OrdemProducao), "000000000000000"))                    'Saldo no Sistema Nacional de Medição (nsm)
                            Else
                                objArquivoTexto.Write(Format(CDbl(nNotaFiscal) - CDbl(nOutrasSaidas) - CDbl(nOutrasEntradas) - CDbl(nOutrasEntradas_OrdemProducao) + (CDbl(sEstoqueAnterior) * nCalculoConversao), "000000000000000"))                    'Saldo no Sistema Nacional de Medição (nsm)
                            End If
                        Else

                            If CDbl(sEstoqueAnterior) <= 0 Then
                                objArquivoTexto.Write(Format(((CDbl(nNotaFiscal) - CDbl(nOutrasSaidas) - CDbl(nOutrasEntradas) - CDbl(nOutrasEntradas_OrdemProducao)) * CDbl(nMassaIsimp)), "000000000000000"))         'Saldo no Sistema Nacional de Medição (nsm)
                            Else
                                objArquivoTexto.Write(Format(((CDbl(nNotaFiscal) - CDbl(nOutrasSaidas) - CDbl(nOutrasEntradas) - CDbl(nOutrasEntradas_OrdemProducao) + CDbl(sEstoqueAnterior)) * CDbl(nMassaIsimp) * nCalculoConversao), "000000000000000"))         'Saldo no Sistema Nacional de Medição (nsm)
                            End If

                        End If

                        objArquivoTexto.Write("0")                                          'Origem da Mercadorias
                        objArquivoTexto.Write("0000000")                                    'Código de Registro Inst do Trasnportador
                        objArquivoTexto.Write("00000000000000")                             'CNPJ do Trasntportador
                        objArquivoTexto.Write("0000000")                                    'Código de Registro do Veiculo
                        objArquivoTexto.Write("00000")                                      'Capacidade da tanque estacionário (TQ)
                        objArquivoTexto.Write("0000")                                       'Expurgo
                        objArquivoTexto.Write("0000000000")                                 'Acerto Positivo
                        objArquivoTexto.Write("0000000000")                                 'Acerto Negativo
                        objArquivoTexto.Write("0000000")                                    'Média densidade NF
                        objArquivoTexto.Write("00")                                         'Média massa especifica NF
                        ' Final date and zero fields complete the fixed width of the closing line.
                        objArquivoTexto.Write(Format(CDate(txt_DtFinal.Text), "ddMMyyyy"))  'MES E ANO DE REFERENCIA
                        objArquivoTexto.Write("0")                                          'Origem da Mercadorias
                        objArquivoTexto.Write("000")                                        'Numero da Refinaria
                        objArquivoTexto.Write("000")                                        'Numero da Batelada
                        objArquivoTexto.Write("00")                                         'Frete contratado
                        objArquivoTexto.Write("0000000000")                                 'Custo do produto (media)
                        objArquivoTexto.Write("000000000")                                  'densidade do produto na refinaria (media)
                        objArquivoTexto.Write("0000000")                                    'Massa especifica do produto no nível do sistema nacional de medicao (média)
                        objArquivoTexto.Write("00")                                         'Identificado MTR-CIOT

                        objArquivoTexto.WriteLine()

                        'Atualizando Progressbar
                        ProgressBar.Value = ProgressBar.Value + 1

                        'Atualizando contador
                        contador += 1

                        'Próximo Registro
                        .MoveNext()

                    Loop

                End If

            End With

            ' End time for the log. The interval starts at dHoraInicio, set before the header
            ' query, so it includes the time spent answering the stock prompts.
            dHoraFinal = Now
            ' dHoraFinal is assigned just above and is not declared in this method.
            dTempo = dHoraFinal.Subtract(dHoraInicio)

            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & arquivo_txt & ".txt")
            ' TotalMinutes and TotalSeconds each express the whole interval, so 90 seconds is
            ' shown as 1.500000 minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & dTempo.TotalMinutes.ToString("0.000000") & " minutos e " & dTempo.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            'Limpando Tempo
            dHoraInicio = Now
            ' Sets the interval to zero and then to Nothing, which for a TimeSpan is also the zero
            ' value.
            dTempo = dHoraInicio.Subtract(dHoraInicio)
            dTempo = Nothing

            ' The writer must be closed, flushing its buffer, before the same file is opened for
            ' reading below.
            objArquivoTexto.Close()

            'Status Bar
            st_Status.Text = "Aguarde... Lendo Arquivo."
            Application.DoEvents()

            Dim identificador_cabecalho As String = ""
            Dim registro_Geral As String = ""
            Dim objArquivoTextoLeitura As StreamReader

            ' The file is read back in full so that the estimated header total can be replaced
            ' with the real line count.
            objArquivoTextoLeitura = New StreamReader(txt_Caminho_Arquivo.Text & "\" & arquivo_txt & ".txt")
            contador = 0

            Do While Not objArquivoTextoLeitura.EndOfStream
                If contador = 0 Then
                    ' Only the first 26 header characters are kept (counter, registration and
                    ' month/year), which drops the estimated seven-digit total.
                    identificador_cabecalho = Mid(objArquivoTextoLeitura.ReadLine, 1, 26)
                Else
                    ' Every other line is accumulated in memory with CRLF, so the whole body is
                    ' held as one string until it is rewritten.
                    registro_Geral = registro_Geral & objArquivoTextoLeitura.ReadLine & vbCrLf
                End If
                ' After the loop, contador equals the number of lines read, header included.
                contador = contador + 1
            Loop

            objArquivoTextoLeitura.Close()

            'Status Bar
            st_Status.Text = "Aguarde... Reescrevendo Arquivo I-Simp."
            Application.DoEvents()

            'ReScrever Arquivo
            Dim objArquivoTextoEscrita = New StreamWriter(txt_Caminho_Arquivo.Text & "\" & arquivo_txt & ".txt")

            ' New header: the 26 kept characters plus the real count in seven digits, so a file
            ' with the header and 40 detail lines gets 0000041. This StreamWriter uses the default
            ' UTF-8 encoding, not the ASCII used for the first write.
            objArquivoTextoEscrita.Write(identificador_cabecalho & Format(contador, "0000000") & vbCrLf)
            objArquivoTextoEscrita.Write(registro_Geral)

            ' The constructor above truncated the file, so its content exists only in this writer
            ' until it is closed here.
            objArquivoTextoEscrita.Close()

            'Limpando Variáveis
            arquivo_txt = String.Empty
            strNomeArquivo = String.Empty

            'Setando Objeto
            If rsExporta.State = 1 Then rsExporta.Close()
            ' Both recordsets are closed if still open and released once the file is complete.
            rsExporta = Nothing

            If rsMovimento.State = 1 Then rsMovimento.Close()
            rsMovimento = Nothing

            sSql = String.Empty
            sWhere = String.Empty
            sTotalizador = String.Empty

            'Atualizando Objetos
            ProgressBar.Visible = False

            'Status Bar
            st_Status.Text = "Pronto."
            ' Final status, shown after the progress bar is hidden, so the user sees the run has
            ' ended.
            Application.DoEvents()

        Catch ex As Exception

            ' On any exception, the writer is closed if it exists, leaving whatever was already
            ' written. Closing an already closed StreamWriter, as after a failure during the
            ' rewrite, does not raise.
            If objArquivoTexto IsNot Nothing Then objArquivoTexto.Close()

            ' Trata_Erros receives the message plus this method's name, obtained through
            ' reflection, and the form's name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

    End Sub
End Class
