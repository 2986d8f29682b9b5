' Adds to the export form a material-group lookup and three export routines that write files into
' the folder typed in txt_Caminho_Arquivo. The group box filters keystrokes, opens a search from a
' key or the button, and on leaving checks the code against TBL_MATERIAIS_GRUPO, showing the
' description in lbl_Grupo. Sicofa and FER first mark each missing or inconsistent field in
' ErrorProvider and stop if Verifica_ErrorProvider reports any; Siproquim builds its parameters
' straight from the form. Sicofa writes an xlsx from service rows, Siproquim writes its
' generator's text, and FER writes a fixed-width ASCII file from an ADODB query, each listing
' results in TreeView.
Imports System.IO
Imports Ninject
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Exportacoes.Sicofa
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities.Exportacoes.Sicofa
Imports Mivorio.Empresarial.Negocios.Exportacoes.Siproquin
Imports Mivorio.Empresarial.Entities.Exportacoes.Siproquin

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Grupo_Click(sender As Object, e As EventArgs) Handles btn_Grupo.Click
        Try
            ' frm_Nome is assigned before Centra_Pesquisa runs, so anything that reads it during
            ' the search sees the "_Grupos" suffix.
            frm_Nome = Me.Name & "_Grupos"

            Centra_Pesquisa(frm_PesqMateriais_Grupo, "frm_Materiais", False)
        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Grupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Grupo.KeyPress
        ' Each typed character is replaced by the character whose code NumerosP returns for the
        ' original code.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Grupo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Grupo.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq takes the same path as clicking the group
            ' button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call Btn_Grupo_Click(sender, e)
            End If
        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Grupo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Grupo.Validating
        Try
            Dim Sql As String
            Dim rst As ADODB.Recordset

            'Verifica se a Descrição do Campo não é Nula
            If txt_Grupo.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Non-numeric text, including an empty box, skips the query and clears the label and
            ' error, so a blank group is accepted.
            If IsNumeric(txt_Grupo.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Grupo."

                Application.DoEvents()

                rst = New ADODB.Recordset
                With rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' empty-result test below relies on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Sql = "SELECT CD_GRUPO, DS_GRUPO FROM DBO.TBL_MATERIAIS_GRUPO WHERE CD_GRUPO = " & txt_Grupo.Text

                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                End With

                Sql = String.Empty

                If rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Grupo, "Nenhum Sub-Grupo com este Código.")

                    ' Cancelling the Validating event keeps focus in the box until a code that
                    ' exists is entered or the box is cleared.
                    e.Cancel = True
                Else
                    lbl_Grupo.Text = rst.Fields("DS_GRUPO").Value

                    Call Provider_Erro(ErrorProvider, txt_Grupo, "")
                End If

                rst.Close()
                rst = Nothing
            Else
                lbl_Grupo.Text = ""

                Call Provider_Erro(ErrorProvider, txt_Grupo, "")
            End If
        Catch Err As Exception
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub GerarArquivoSicofa()
        Dim periodoDeTempo As Stopwatch
        Dim caminho As String
        Dim nomeArquivo As String

        ' All four checks run before any result is acted on, so the user sees every problem field
        ' at once rather than one at a time.
        If Not IsDate(txt_DtFinal.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_DtFinal, "Data Final é Obrigatória.")
        End If

        If Not IsDate(txt_DtInicial.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "Data Inicial é Obrigatória.")
        End If

        If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                ' A reversed range is reported on the initial-date box, not the final one.
                Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "Data Final inferior a Data Inicial.")
            End If
        End If

        If String.IsNullOrWhiteSpace(txt_Filial.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_Filial, "Filial é Obrigatória.")
        End If

        If String.IsNullOrWhiteSpace(Me.txt_Empresa.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "Empresa é Obrigatória.")
        End If


        ' Any error left by the checks above ends the export here, before the loading indicator
        ' starts or the tree is cleared.
        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Informados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)

            Call Seta_Foco_Erro(ErrorProvider, Me)

            Exit Sub
        End If

        Try
            Call Loading_Inicia()
            Me.TreeView.Nodes.Clear()

            periodoDeTempo = New Stopwatch
            caminho = Me.txt_Caminho_Arquivo.Text
            ' DateTime.Now.ToString() uses the current culture; slashes become hyphens and colons
            ' are removed so the text can form a file name, while its spaces remain.
            nomeArquivo = $"Sicofa {DateTime.Now.ToString().Replace("/", "-").Replace(":", "")}"

            If Not IO.Directory.Exists(caminho) Then
                IO.Directory.CreateDirectory(caminho)
            End If

            periodoDeTempo.Start()
            ' Each date is formatted to text and parsed back with CDate, so the value passed is
            ' the same date and time the box held.
            Dim relatorio As List(Of LayoutSicofa) = ArquivoSicofaServico.GerarArquivo(
                IoC.Kernel.Get(Of BancoContexto)(),
                CDate(FormatDateTime(CDate(Me.txt_DtInicial.Text), DateFormat.GeneralDate)),
                CDate(FormatDateTime(CDate(Me.txt_DtFinal.Text), DateFormat.GeneralDate)),
                Me.txt_Empresa.Text,
                Me.txt_Filial.Text)
            ' The workbook is written even when the list is empty; only the tree entry below
            ' depends on there being rows.
            Mivorio.Empresarial.Utilitarios.UtilitarioExcel.GerarXlsx(relatorio, nomeArquivo, caminho)

            periodoDeTempo.Stop()

            Call Loading_Fim()

            If relatorio.Count > 0 Then
                Me.TreeView.Nodes.Add($"Arquivos Gerados: {caminho}\{nomeArquivo}.xlsx")
            End If

            ' Minutes and Seconds are components of the elapsed span, so 125 seconds reads "2
            ' minutos e 5 segundos"; a value of 0 or 1 keeps the singular word.
            Me.TreeView.Nodes.Add($"Tempo decorrido: {periodoDeTempo.Elapsed.Minutes} minuto{IIf(periodoDeTempo.Elapsed.Minutes >= 2, "s", "")} e {periodoDeTempo.Elapsed.Seconds} segundo{IIf(periodoDeTempo.Elapsed.Seconds >= 2, "s", "")}")
            Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")
        Catch erro As Exception
            ' Loading_Fim also runs on failure so the loading indicator started above does not
            ' stay up after an exception.
            Call Loading_Fim()
            Call Trata_Erros(erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try


    End Sub

    ''' <summary>
    ''' The CInt and CDate conversions run before the Try, so invalid company, branch or date text
    ''' raises out of this method instead of reaching Trata_Erros.
    ''' </summary>
    Private Sub GerarArquivoSiproquim()
        'Definição dos parâmetros de exportação
        Dim parametros = New ParametrosExportacao With {
            .CodigoEmpresa = CInt(Me.txt_Empresa.Text),
            .CodigoFilial = CInt(Me.txt_Filial.Text),
            .ComercializacaoInternacional = Me.ckb_Comercializacao_Internacional.Checked,
            .ComercializacaoNacional = Me.ckb_Comercializacao_Nacional.Checked,
            .Consumo = Me.ckb_Consumo.Checked,
            .Fabricacao = Me.ckb_Fabricacao.Checked,
            .Producao = Me.ckb_Producao.Checked,
            .Transformacao = Me.ckb_Transformacao.Checked,
            .Transporte = Me.ckb_Transporte.Checked,
            .Armazenamento = Me.ckb_Armazenagem.Checked,
            .DataInicio = CDate(Me.txt_DtInicial.Text),
            .DataFinal = CDate(Me.txt_DtFinal.Text)
        }

        Try
            Dim periodoDeTempo As Stopwatch = New Stopwatch
            Dim gerador As GeradorLayoutServico = New GeradorLayoutServico(RepositorioBaseEmpresarial.ObterInstancia, parametros)
            Dim caminho As String = Me.txt_Caminho_Arquivo.Text
            ' The name is fixed, so each run overwrites the previous siproquim2.txt in the chosen
            ' folder.
            Dim nomeArquivo As String = "siproquim2"

            Call Loading_Inicia()

            periodoDeTempo.Start()

            If Not IO.Directory.Exists(caminho) Then
                IO.Directory.CreateDirectory(caminho)
            End If

            Dim relatorio As String = gerador.ObterTexto()

            ' File.WriteAllText writes UTF-8 without a byte order mark and replaces any existing
            ' file of that name.
            File.WriteAllText($"{caminho}\\{nomeArquivo}.txt", relatorio)

            periodoDeTempo.Stop()
            Me.TreeView.Nodes.Clear()

            If relatorio.Length > 0 Then
                ' Joining a one-element array yields just the file name, without the folder.
                Me.TreeView.Nodes.Add($"Arquivos Gerados: {String.Join(", ", {$"{nomeArquivo}.txt"})}")
            End If

            Me.TreeView.Nodes.Add($"Tempo decorrido: {periodoDeTempo.Elapsed.Minutes} minuto{IIf(periodoDeTempo.Elapsed.Minutes >= 2, "s", "")} e {periodoDeTempo.Elapsed.Seconds} segundo{IIf(periodoDeTempo.Elapsed.Seconds >= 2, "s", "")}")
            Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            Call Loading_Fim()
        Catch erro As Exception
            Call Loading_Fim()
            Call Trata_Erros(erro.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub cmbMeses_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMeses.SelectedIndexChanged
        ' Combo indexes 0 to 11 map to months 1 to 12; the range always falls in the current year.
        Dim mes As Integer = cmbMeses.SelectedIndex + 1

        Me.txt_DtInicial.Text = New DateTime(DateTime.Now.Year, mes, 1)
        ' DaysInMonth gives the month's last day, so index 1 yields the 28th or 29th of February
        ' depending on the current year.
        Me.txt_DtFinal.Text = New DateTime(DateTime.Now.Year, mes, DateTime.DaysInMonth(DateTime.Now.Year, mes))
    End Sub

    ''' <summary>
    ''' Checks the same eight activity boxes that GerarArquivoSiproquim copies into the
    ''' ParametrosExportacao flags.
    ''' </summary>
    Private Sub SelecionarTodosRamosDeAtividade()
        Me.ckb_Comercializacao_Internacional.Checked = True
        Me.ckb_Comercializacao_Nacional.Checked = True
        Me.ckb_Consumo.Checked = True
        Me.ckb_Fabricacao.Checked = True
        Me.ckb_Armazenagem.Checked = True
        Me.ckb_Transporte.Checked = True
        Me.ckb_Producao.Checked = True
        Me.ckb_Transformacao.Checked = True
    End Sub

    Private Sub ckd_Opcoes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ckd_Opcoes.SelectedIndexChanged
        ' The state of the first option is read when the list selection changes; while the file
        ' type at index 5 is chosen and that option is checked, the branch box is emptied and
        ' locked.
        If Me.cmb_TipoArquivo.SelectedIndex = 5 AndAlso Me.ckd_Opcoes.GetItemChecked(0) Then
            Me.txt_Filial.Text = String.Empty
            Me.txt_Filial.Enabled = False
        Else
            Me.txt_Filial.Enabled = True
        End If
    End Sub

    Private Sub GerarArquivoFER()
        Dim Arquivo As String
        Dim Sql As String
        Dim rst As ADODB.Recordset
        'Cria o Arquivo para Gravação

        Dim vlTota As TimeSpan
        ' Being Static, the value survives between calls, but it is reassigned before it is read,
        ' so a previous run's value never reaches the report.
        Static dtHrFinal As DateTime
        Dim Arq As String
        Dim FileNum As StreamWriter

        If Not IsDate(txt_DtFinal.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_DtFinal, "Data Final é Obrigatória.")
        End If

        If Not IsDate(txt_DtInicial.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "Data Inicial é Obrigatória.")
        End If

        If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then
            If CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                Call Provider_Erro(ErrorProvider, Me.txt_DtInicial, "Data Final inferior a Data Inicial.")
            End If
        End If

        If String.IsNullOrWhiteSpace(txt_Filial.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_Filial, "Filial é Obrigatória.")
        End If

        If String.IsNullOrWhiteSpace(txt_Empresa.Text) Then
            Call Provider_Erro(ErrorProvider, Me.txt_Empresa, "Empresa é Obrigatória.")
        End If


        If Verifica_ErrorProvider(Me, ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Informados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Call Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        Dim dtHrInicial As DateTime = Now()

        ' Characters 1-2, 4-5 and 7-10 of the initial date are joined, so text typed as dd/MM/yyyy
        ' gives a ddMMyyyy suffix.
        Arq = "ExportaçãoArquivoFER" & "-" & Mid(txt_DtInicial.Text, 1, 2) & Mid(txt_DtInicial.Text, 4, 2) & Mid(txt_DtInicial.Text, 7, 4)
        Arquivo = txt_Caminho_Arquivo.Text & "\" & Arq & ".txt"

        'Cria o Diretório
        If Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then
            System.IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        End If

        ' The writer opens before the query and overwrites any file of the same name, so an empty
        ' file is left behind when no rows are found.
        FileNum = New StreamWriter(Arquivo, False, System.Text.Encoding.ASCII)
        Try
            st_Status.Text = "Aguarde... Gerando Arquivo."
            Application.DoEvents()

            rst = New ADODB.Recordset
            Sql = String.Empty
            Dim sSitIMI As String = String.Empty
            Dim sTags As String = String.Empty
            Dim wWhere As String = ""

            With rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' CInt on a non-numeric company or branch throws here, which lands in the Catch
                ' that closes the writer.
                wWhere = "(TBL_FINANCEIRO_TITULOS_ARECEBER.CD_FILIAL = " & CInt(txt_Filial.Text) & ") AND " & _
                         "(TBL_FINANCEIRO_TITULOS_ARECEBER.CD_EMPRESA = " & CInt(txt_Empresa.Text) & ")"

                ' The date boxes' text goes into the BETWEEN as typed, so the server's date
                ' parsing decides how it is read.
                If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then
                    wWhere = wWhere & " AND (TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.DT_PAGAMENTO " & _
                             "BETWEEN'" & txt_DtInicial.Text & "' AND '" & txt_DtFinal.Text & "')"
                End If

                ' Parametrização da Entidade
                If IsNumeric(txt_Entidade.Text) Then
                    wWhere = wWhere & " AND (CD_CLIENTE = " & txt_Entidade.Text & ")"
                End If

                'Pega somente os Retornos Bancários
                wWhere = wWhere & "AND DS_ESPECIE in ('RO', 'RGR')"

                'Consulta SQL
                Sql = "SELECT TBL_FINANCEIRO_TITULOS_ARECEBER.DT_LANCAMENTO, TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.VL_PARCELA, TBL_FINANCEIRO_TITULOS_ARECEBER.DS_OBS, TBL_FINANCEIRO_TITULOS_ARECEBER.NR_DOCUMENTO , TBL_FINANCEIRO_TITULOS_ARECEBER.DS_REFERENTE, " & _
                            "           TBL_FINANCEIRO_TITULOS_ARECEBER.CD_TIPO_DOCUMENTO_FER, TBL_FINANCEIRO_TITULOS_ARECEBER.DS_ESPECIE , TBL_FINANCEIRO_TITULOS_ARECEBER.CD_CLIENTE " & _
                            "FROM TBL_FINANCEIRO_TITULOS_ARECEBER JOIN TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS ON TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO = TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.CD_LANCAMENTO " & _
                            "JOIN TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS ON TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS.CD_LANCAMENTO = TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.CD_LANCAMENTO " & _
                            " WHERE " & wWhere

                If .State = 1 Then .Close()

                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                Dim NumLinhas As Integer = 1

                If .RecordCount > 0 Then
                    'Inicializar o Progress Bar
                    ProgressBar.Visible = True
                    ProgressBar.Value = 0
                    ' The bar's maximum equals the row count and it advances by one per detail
                    ' line, so it ends full.
                    ProgressBar.Maximum = .RecordCount

                    'Linha 1 Dados do Banco
                    FileNum.Write("1")
                    FileNum.Write("     ") 'Preencher com 5 espacos em branco
                    FileNum.Write("1") '-- Codigo do Banco Ref SISBACEN 0755  Merril Lynch; 0756 Sudameris FIX
                    FileNum.Write("ZFIO003     ")
                    FileNum.Write("    ") ' preencher com 4 espacos em branco
                    ' The run date is written as yyyyMMdd followed by two spaces, and the time
                    ' after it as HHmmss, each part zero-padded to two digits.
                    FileNum.Write(CStr(Now.Year) & Now.Month.ToString.PadLeft(2, "0") & Now.Day.ToString.PadLeft(2, "0") & "  ")
                    FileNum.Write(Now.Hour.ToString.PadLeft(2, "0") & Now.Minute.ToString.PadLeft(2, "0") & Now.Second.ToString.PadLeft(2, "0"))
                    FileNum.Write("0000") '-- Preencher com 4 zeros 
                    FileNum.Write("000000001")
                    FileNum.Write("000000003")
                    FileNum.WriteLine()
                    ' Detalhe
                    While Not .EOF
                        ' One extra query runs per row to fetch the client's NR_SEQUENCIAL from
                        ' TBL_ENTIDADES, used later as the client number.
                        Dim ns As Integer = retornarValorConsulta(Of Integer)($"SELECT NR_SEQUENCIAL FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE  = {.Fields("CD_CLIENTE").Value})", 0, False)

                        NumLinhas = NumLinhas + 1
                        FileNum.Write("2")
                        FileNum.Write(NumLinhas.ToString.PadLeft(6, " ")) '-- Numero do Registro
                        FileNum.Write(Format(CDate(.Fields("DT_LANCAMENTO").Value), "ddMMyyyy"))                    '-- Data Vecto
                        ' Format with "0.00" may produce a decimal comma under the current
                        ' culture; replacing it forces a dot, so 1234.5 is written as "1234.50"
                        ' right-aligned in 16 characters.
                        FileNum.Write(Format(CDec(.Fields("VL_PARCELA").Value), "0.00").ToString.PadLeft(16, " ").Replace(",", "."))   '-- Valor Original
                        FileNum.Write("BRL  ")
                        FileNum.Write(Format(CDec(.Fields("VL_PARCELA").Value), "0.00").ToString.PadLeft(16, " ").Replace(",", "."))   '-- Valor Atual
                        ' Padding to 14 and then taking 13 characters makes the field exactly 13
                        ' wide: short text is space-filled, longer text truncated, and a null
                        ' becomes 13 spaces.
                        FileNum.Write(Mid(.Fields("DS_OBS").Value.ToString.PadRight(14, " "), 1, 13)) '-- Referencia Titulo
                        ' PadRight only widens, so text longer than 25 characters is written in
                        ' full and shifts every later field on the line.
                        FileNum.Write(.Fields("DS_REFERENTE").Value.ToString.PadRight(25, " ")) '--- Complemento do Titulo
                        FileNum.Write("          ")
                        ' An Integer has at most 10 digits, so padding to 11 after the five zeros
                        ' always gives a 16-character field; 42 becomes "0000042" plus nine
                        ' spaces.
                        FileNum.Write("00000" & ns.ToString.PadRight(11, " "))  '-- Nr do Cliente ???
                        FileNum.Write(.Fields("NR_DOCUMENTO").Value.ToString.PadLeft(10, "0")) '-- Nr do Titulo 
                        ' The date is written as ddMMyyyy, like the due date above.
                        FileNum.Write(Format(CDate(.Fields("DT_LANCAMENTO").Value), "ddMMyyyy")) '-- Data de Emissao
                        FileNum.Write("          ")
                        ' The due date, issue date and original due date all come from
                        ' DT_LANCAMENTO.
                        FileNum.Write(Format(CDate(.Fields("DT_LANCAMENTO").Value), "ddMMyyyy")) '-- Data Original do Vecto
                        FileNum.Write(.Fields("CD_TIPO_DOCUMENTO_FER").Value.ToString.PadLeft(2, "0")) '-- Tipo do Titulo
                        ' The query keeps only RO and RGR, which pad to "RO " and "RGR".
                        FileNum.Write(.Fields("DS_ESPECIE").Value.ToString.PadRight(3, " ")) '-- Tipo do Titulo
                        FileNum.WriteLine()

                        ProgressBar.Value = ProgressBar.Value + 1
                        .MoveNext()
                    End While

                    'Linha 3 Trailer
                    NumLinhas = NumLinhas + 1
                    ' The trailer carries the total line count and is ended without WriteLine, so
                    ' the file has no final line break.
                    FileNum.Write("3")
                    FileNum.Write(NumLinhas.ToString.PadLeft(6, " ")) '-- Numero do Registro
                    ' With ASCII encoding, characters outside ASCII, such as accented letters in
                    ' DS_REFERENTE or DS_OBS, are written as question marks.
                    FileNum.Close()

                Else

                    FileNum.Close()

                    TreeView.Nodes.Add("Informações do Arquivo.")
                    TreeView.Nodes.Add("Nenhuma informação encontrada para geração do arquivo! Verifique!")

                    st_Status.Text = "Pronto."
                    Application.DoEvents()

                    ' Leaving here skips the timing and success messages; the empty file stays on
                    ' disk.
                    Exit Sub

                End If

            End With

            rst = Nothing

            dtHrFinal = Now()
            vlTota = dtHrFinal.Subtract(dtHrInicial)

            TreeView.Nodes.Add("Informações do Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & Arq & ".txt")
            ' TotalMinutes and TotalSeconds both measure the whole span, so 90 seconds shows as
            ' 1.5 minutes and 90 seconds, each with six decimals.
            TreeView.Nodes.Add("Tempo decorrido: " & vlTota.TotalMinutes.ToString("0.000000") & " minutos e " & vlTota.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")

            'Limpa a Variável do Tempo
            vlTota = Nothing
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch Err As Exception
            ' Closing the writer releases the file even when a conversion or the query fails
            ' part-way, leaving whatever lines were already flushed.
            FileNum.Close()
            Call Loading_Fim()
            Call Trata_Erros(Err.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

End Class
