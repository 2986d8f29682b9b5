' Two export routines for this form, each turning a date range, company and branch into text files
' in the folder typed in txt_Caminho_Arquivo. GerarArquivoSiga checks the fields and builds a
' FiltroSIGA. It then hands the work to the Siga service, which fetches and writes movements,
' prescriptions and per-technician prescriptions according to the ticked options, and it lists the
' returned file names and elapsed time in the tree view. BuscarCnpjFilial supplies the branch's
' unformatted CPF/CNPJ to the prescription export. Gerar_Arquivo_ClaCereais reads a view through
' an ADO recordset and writes one '#'-separated fixed-width line per row.
Imports System.Data.SqlClient
Imports System.Reflection
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every field check runs before the single decision to stop, so the user sees all invalid
    ''' fields flagged at once instead of one per attempt.
    ''' </summary>
    Private Sub GerarArquivoSiga()
        Try
            If Not IsDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "Data inicial é obrigatória.")
            End If

            If Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "Data final é obrigatória.")
            End If

            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            End If

            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            End If

            If String.IsNullOrWhiteSpace(txt_Caminho_Arquivo.Text) Then
                Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do Arquivo é Obrigatório.")
            End If

            ' Nothing has been queried or written yet, so leaving here has no side effects on the
            ' output folder.
            If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
                MsgBox("Existem campos que ainda não foram válidados. Favor corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            Loading_Inicia()

            Dim time As New Stopwatch
            time.Start()

            ' The dates are parsed with the pt-BR culture, so the text is read in day/month/year
            ' order whatever the machine's regional settings are.
            Dim filtro As New FiltroSIGA With {
                .dataInicial = Date.Parse(txt_DtInicial.Text, New Globalization.CultureInfo("pt-BR")),
                .dataFinal = Date.Parse(txt_DtFinal.Text, New Globalization.CultureInfo("pt-BR")),
                .codigoEmpresa = CInt(txt_Empresa.Text),
                .codigoFilial = CInt(txt_Filial.Text)
            }

            ' Both lookups run whatever options are ticked. empresaFilial is used only by the
            ' movement export and cnpjFilial only by the prescription export.
            Dim servicoSIGA As New Servico.Siga(GetConnectionString)
            Dim empresaFilial = New Servico.EmpresaFilial(GetConnectionString).BuscarComResponsavelTecnico(filtro.codigoEmpresa, filtro.codigoFilial, "NR_SEAPA")
            Dim cnpjFilial = BuscarCnpjFilial()

            Dim arquivosGerados As New List(Of String)

            ' The indices 0, 1 and 2 follow the item order in ckd_Opcoes, so reordering the list
            ' items changes which export each check triggers.
            If ckd_Opcoes.GetItemChecked(0) Then
                Dim movimentos = servicoSIGA.BuscarMovimentos(filtro)
                ' An export runs only when rows exist, and its returned file name is collected for
                ' the summary. An empty result adds nothing.
                If movimentos.Count > 0 Then arquivosGerados.Add(servicoSIGA.ExportarMovimentos(txt_Caminho_Arquivo.Text, movimentos, empresaFilial, txt_DtInicial.Text, txt_DtFinal.Text))
            End If

            If ckd_Opcoes.GetItemChecked(1) Then
                Dim receituarios = servicoSIGA.BuscarReceituarios(filtro)
                If receituarios.Count > 0 Then arquivosGerados.Add(servicoSIGA.ExportarReceituario(txt_Caminho_Arquivo.Text, receituarios, cnpjFilial, txt_DtInicial.Text, txt_DtFinal.Text))
            End If

            ' Prescriptions are fetched again here, separately from option 1. One file is written
            ' per distinct cpfResponsavelTecnico: rows with CPFs A, B, A give two files, the first
            ' holding two rows. No rows means no technicians, so no files.
            If ckd_Opcoes.GetItemChecked(2) Then
                Dim receituarios = servicoSIGA.BuscarReceituarios(filtro)
                Dim lstResponsaveis = (From receituario In receituarios Select receituario.cpfResponsavelTecnico).Distinct.ToList
                For Each responsavel As String In lstResponsaveis
                    ' The query is deferred and filters on the current loop value, so the export
                    ' receives only that technician's rows when it enumerates them.
                    Dim receituariosPorResponsavel = From receituario In receituarios.Where(Function(receituario) receituario.cpfResponsavelTecnico = responsavel) Select receituario
                    arquivosGerados.Add(servicoSIGA.ExportarReceituarioReponsavelTecnico(txt_Caminho_Arquivo.Text, receituariosPorResponsavel, txt_DtInicial.Text, txt_DtFinal.Text, responsavel))
                Next
            End If

            time.Stop()
            TreeView.Nodes.Clear()

            If arquivosGerados.Count > 0 Then
                TreeView.Nodes.Add(String.Format("Arquivos Gerados: {0}", String.Join(", ", arquivosGerados)))
            End If
            ' Minutes and Seconds are components of Elapsed, not totals. The plural "s" is added
            ' only from 2 upward, so 1 minute 5 seconds prints "1 minuto e 5 segundos".
            TreeView.Nodes.Add(String.Format("Tempo decorrido: {0} minuto{1} e {2} segundo{3}", time.Elapsed.Minutes, IIf(time.Elapsed.Minutes >= 2, "s", ""), time.Elapsed.Seconds, IIf(time.Elapsed.Seconds >= 2, "s", "")))
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")

        Catch ex As Exception
            ' Any failure is reported with its message and method name, and Finally ends the
            ' loading indicator on both paths.
            Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, MethodInfo.GetCurrentMethod.Name), Me.Name)
        Finally
            Loading_Fim()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the branch entity's unformatted CPF/CNPJ by joining branches to entities on
    ''' CD_ENTIDADE. It filters on CD_FILIAL alone, and CLng admits only a numeric value into the
    ''' SQL text.
    ''' </summary>
    Private Function BuscarCnpjFilial() As String
        Dim sqlQuey As New Text.StringBuilder(166)
        sqlQuey.AppendLine("Select  TBL_ENTIDADES.NR_CPFCNPJ_SEM_FORMATO ")
        sqlQuey.AppendLine("from TBL_ENTIDADES")
        sqlQuey.AppendLine("INNER JOIN TBL_EMPRESAS_FILIAIS on TBL_EMPRESAS_FILIAIS.CD_ENTIDADE = TBL_ENTIDADES.CD_ENTIDADE")
        sqlQuey.AppendLine($"WHERE TBL_EMPRESAS_FILIAIS.CD_FILIAL  = {CLng(txt_Filial.Text)}")

        Return retornarValorConsulta(Of String)(sqlQuey.ToString)
    End Function

    ''' <summary>
    ''' The file name joins lbl_Empresa's text and Codigo_Filial, and the full path is folder + "\"
    ''' + name + ".txt".
    ''' </summary>
    Private Sub Gerar_Arquivo_ClaCereais()
        Dim Nome_Arquivo As String = "Cla_Cereais" & lbl_Empresa.Text & "_Filial_" & Codigo_Filial
        Dim Caminho_Arquivo As String = txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo & ".txt"
        Dim SW_Arquivo As IO.StreamWriter = Nothing
        Try
            If IO.Directory.Exists(txt_Caminho_Arquivo.Text) = False Then
                IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
            End If
            ' The writer opens before any field is validated, with append False, so an existing
            ' file at this path is emptied even when validation or an empty result then stops the
            ' export. ASCII encoding writes characters outside ASCII, such as accented names, as
            ' '?'.
            SW_Arquivo = New IO.StreamWriter(Caminho_Arquivo, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
            Exit Sub
        End Try
        If IsDate(txt_DtInicial.Text) = False Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        If IsDate(txt_DtFinal.Text) = False Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        If IsNumeric(txt_Empresa.Text) = False Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        ' On a validation failure the already-opened writer is closed before the message is shown.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            SW_Arquivo.Close()
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
        Else
            Dim Recordset As New ADODB.Recordset
            Try
                Dim Tempo_Inicio As Date = Now
                Static Tempo_Fim As Date
                Dim Tempo_Total As TimeSpan
                Dim Filtro_Select As String = ""
                Dim Where_Select As String = ""
                Dim Nr_CpfCnpj_Filial As String = ""
                With Recordset
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' empty check and the progress bar maximum depend on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With
                ' Dates go to SQL Server as yyyy-MM-dd through CONVERT style 102. BETWEEN includes
                ' both ends of the range.
                Where_Select = "DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102)"
                Where_Select = Where_Select & " AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ") AND (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ")"
                Filtro_Select = "SELECT * FROM DBO.SEL_EXPORTAR_CLA_CEREAIS WHERE (" & Where_Select & ")"
                Recordset.Open(Filtro_Select, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Filtro_Select = String.Empty
                ' With no rows the file stays on disk, created but empty.
                If Recordset.RecordCount = 0 Then
                    MsgBox("Atenção! Nenhum Registro Encontrado.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    SW_Arquivo.Close()
                    Recordset.Close()
                    Exit Sub
                Else
                    Loading_Inicia()
                    If Recordset.RecordCount > 0 Then
                        Recordset.MoveFirst()
                        ProgressBar.Value = 0
                        ProgressBar.Visible = True
                        ProgressBar.Maximum = Recordset.RecordCount
                        Do While Not Recordset.EOF
                            ' Separators are removed so that "12.345.678/0001-99" becomes
                            ' "12345678000199".
                            Nr_CpfCnpj_Filial = Replace(CStr(Recordset.Fields("NR_CPFCNPJ_FILIAL").Value), ".", "")
                            Nr_CpfCnpj_Filial = Replace(Nr_CpfCnpj_Filial, "-", "")
                            Nr_CpfCnpj_Filial = Replace(Nr_CpfCnpj_Filial, "/", "")
                            st_Status.Text = "Gerando Arquivo."
                            Application.DoEvents()

                            ' Line layout: CNPJ then "#Z", certificate (9), three blanks, document
                            ' (8), date yyyyMMdd, client (39), city (20), UF (2), net weight (7)
                            ' and quantity (7). Each field ends with '#', and the last one ends
                            ' with "#B".
                            SW_Arquivo.Write(Nr_CpfCnpj_Filial & "#Z")
                            ' Mid cuts the value to 9 characters and {0,-9} left-aligns it with
                            ' padding to 9, so "12345" becomes "12345    ".
                            SW_Arquivo.Write(String.Format("{0,-9}", Mid(CStr(Recordset.Fields("NR_CERTIFICADO").Value), 1, 9)) & "#")
                            SW_Arquivo.Write("   " & "#")
                            If Not IsDBNull(Recordset.Fields("NR_DOCUMENTO").Value) Then
                                ' The value is rounded and zero-padded to 8 digits, so 123 gives
                                ' "00000123". A null document writes eight zeros.
                                SW_Arquivo.Write(Format(CDbl(Recordset.Fields("NR_DOCUMENTO").Value), "00000000") & "#")
                            Else
                                SW_Arquivo.Write("00000000" & "#")
                            End If
                            SW_Arquivo.Write(Format(CDate(Recordset.Fields("DT_EMISSAO").Value), "yyyyMMdd") & "#")
                            ' The value is cut to 39 characters and filled with spaces up to 39,
                            ' so a 10-character name gets 29 trailing spaces. City below uses the
                            ' same pattern with 20.
                            SW_Arquivo.Write(Strings.Left(CStr(Recordset.Fields("DS_CLIENTE").Value), 39) & Space(39 - Len(Strings.Left(CStr(Recordset.Fields("DS_CLIENTE").Value), 39))) & "#")
                            SW_Arquivo.Write(Strings.Left(CStr(Recordset.Fields("DS_CIDADE").Value), 20) & Space(20 - Len(Strings.Left(CStr(Recordset.Fields("DS_CIDADE").Value), 20))) & "#")
                            SW_Arquivo.Write(Strings.Left(CStr(Recordset.Fields("DS_UF").Value), 2) & "#")
                            ' Weight and quantity are rounded to whole numbers and zero-padded to
                            ' 7 digits, so 1500.6 gives "0001501".
                            SW_Arquivo.Write(Format(CDbl(Recordset.Fields("NR_PESO_LIQUIDO").Value), "0000000") & "#")
                            SW_Arquivo.Write(Format(CDbl(Recordset.Fields("NR_QUANTIDADE").Value), "0000000") & "#B")
                            SW_Arquivo.WriteLine()
                            ' The maximum equals RecordCount, so the bar reaches full exactly on
                            ' the last row.
                            ProgressBar.Value += 1
                            Recordset.MoveNext()
                        Loop
                    End If
                    Tempo_Fim = Now
                    Tempo_Total = Tempo_Fim.Subtract(Tempo_Inicio)
                    TreeView.Nodes.Add("Informações Arquivo.")
                    TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Nome_Arquivo & ".txt")
                    ' Both figures are totals of the same span, so 90 seconds shows "1.500000
                    ' minutos e 90.000000 segundos".
                    TreeView.Nodes.Add("Tempo decorrido: " & Tempo_Total.TotalMinutes.ToString("0.000000") & " minutos e " & Tempo_Total.TotalSeconds.ToString("0.000000") & " segundos")
                    TreeView.Nodes.Add("Operação Concluída com Sucesso.")
                    TreeView.Nodes.Add("")
                    Tempo_Inicio = Now : Tempo_Total = Tempo_Inicio.Subtract(Tempo_Inicio)
                    Tempo_Total = Nothing
                    Nome_Arquivo = String.Empty : Caminho_Arquivo = String.Empty
                    ' Closing the writer flushes its buffered text to the file.
                    SW_Arquivo.Close()
                    If Recordset.State = ADODB.ObjectStateEnum.adStateOpen Then
                        Recordset.Close()
                    End If
                    Recordset = Nothing
                    Filtro_Select = String.Empty : Where_Select = String.Empty
                    Nr_CpfCnpj_Filial = String.Empty
                    ProgressBar.Visible = False
                End If
                Loading_Fim()
                st_Status.Text = "Pronto."
                Application.DoEvents()
            Catch ex As Exception
                ' The error path releases the writer and any open recordset and hides the progress
                ' bar before reporting.
                SW_Arquivo.Close()
                If Recordset IsNot Nothing AndAlso Recordset.State = ADODB.ObjectStateEnum.adStateOpen Then
                    Recordset.Close()
                End If
                ProgressBar.Visible = False
                Loading_Fim()
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name)
            End Try
        End If
    End Sub

End Class
