' Checks the form's dates, branch, company and file-type choices, then builds up to two
' semicolon-separated ASCII text files of invoices that carry an export registration, reading them
' through an ADODB recordset on Variaveis.CnBanco. The first checked option writes a DCPA1 file
' with one line per invoice, and the second writes a DCPA2 file with shipment, destination and
' currency details. Both blocks build the same filter from the form fields and write to the same
' folder. A label lets an empty DCPA1 run still go on to DCPA2. Any exception closes the loading
' indicator and goes to Trata_Erros.
Imports System.globalization
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic.FileIO
Imports nMivorio.Utils.Extensions
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Implementacao

Imports Mivorio.Empresarial.Iteration.ExecCmd

Imports Mivorio.Empresarial.Entities.Exportacoes
Imports Mivorio.Empresarial.Entities.SIGA
Imports Mivorio.Empresarial.Entities.SIGA.Enumeradores

Imports Mivorio.Empresarial.Dominio.Entidades
Imports Mivorio.Empresarial.Dominio.Enumeracao

Imports Mivorio.Empresarial.Commons.Constantes
Imports jalneMex.frm_Exportar_Clientes.TipoLayoutExportacao
Imports nMivorio.Utils.IO.Texto


Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

#Region "Metodos Privados"

#Region " 1 "

    ''' <summary>
    ''' A failed check here does not stop the method at once: each one marks its field on
    ''' Variaveis.ErrorProvider, and Verifica_ErrorProvider below decides whether to stop.
    ''' </summary>
    Private Sub GerarArquivoDPCA()
        If Not IsDate(Me.txt_DtFinal.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, Me.txt_DtFinal, "Data Final é Obrigatória.")
        End If

        If Not IsDate(Me.txt_DtInicial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, Me.txt_DtInicial, "Data Inicial é Obrigatória.")
        End If

        ' The order of the two dates is compared only when both parse, and a reversed range is
        ' reported on the initial-date field.
        If IsDate(Me.txt_DtInicial.Text) AndAlso IsDate(Me.txt_DtFinal.Text) Then
            If CDate(Me.txt_DtFinal.Text) < CDate(Me.txt_DtInicial.Text) Then
                Provider_Erro(Variaveis.ErrorProvider, Me.txt_DtInicial, "Data Final inferior a Data Inicial.")
            End If
        End If

        If String.IsNullOrWhiteSpace(Me.txt_Filial.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, Me.txt_Filial, "Filial é Obrigatória.")
        End If

        If String.IsNullOrWhiteSpace(Me.txt_Empresa.Text) Then
            Provider_Erro(Variaveis.ErrorProvider, Me.txt_Empresa, "Empresa é Obrigatória.")
        End If

        ''Verifica tipos de arquivos para ser Gerado.
        If Me.ckd_Opcoes.GetItemChecked(0) = False And Me.ckd_Opcoes.GetItemChecked(1) = False Then
            ' The file-type check runs before the error-provider check, so with no type checked
            ' the user sees this message even when fields are also missing.
            MsgBox("Informe ao menos um tipo de arquivo para ser gerado. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        ''Caso Exista Erro não Continua.
        If Verifica_ErrorProvider(Me, Variaveis.ErrorProvider) = True Then
            MsgBox("Existem Campos que ainda não Foram Informados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(Variaveis.ErrorProvider, Me)
            Exit Sub
        End If

        Try
            Loading_Inicia()
            TreeView.Nodes.Clear()

            Dim sw = New Stopwatch()
            ' The start time is taken once, before both files, so the elapsed time shown for DCPA2
            ' also includes the time spent on DCPA1.
            Dim hr_inicio As DateTime = Now
            ' Being Static, the value survives between calls, but it is overwritten before each
            ' use, so the previous run never affects the result.
            Static hr_fim As DateTime
            Dim hr_diferenca As TimeSpan

            If ckd_Opcoes.GetItemChecked(0) Then
                Variaveis.st_Status.Text = "Aguarde... Gerando Arquivo."
                Application.DoEvents()

                Dim Rst_Dados As New ADODB.Recordset
                Dim Sql_Cmd As String = String.Empty
                Dim v_Filtro As String = ""

                Rst_Dados.ActiveConnection = Variaveis.CnBanco
                Rst_Dados.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Month and year come from the final date without padding, so month 3 gives
                ' "DCPA1_3_" followed by the four-digit year.
                Dim v_Arquivo As String = "DCPA1_" & Month(txt_DtFinal.Text) & "_" & Year(txt_DtFinal.Text)
                ' The folder text and file name are joined with a backslash. A file with the same
                ' name is replaced, because the writer below opens with append set to False.
                Dim v_Caminho_Completo As String = txt_Caminho_Arquivo.Text & "\" & v_Arquivo & ".txt"
                If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
                    Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
                End If

                ' With Encoding.ASCII, any character outside ASCII, such as an accented letter, is
                ' written as "?".
                Using oSW As New StreamWriter(path:=v_Caminho_Completo,
                        append:=False,
                        encoding:=System.Text.Encoding.ASCII)

                ' The earlier check only rejects blank values, so non-numeric text in branch or
                ' company makes CLng throw here, and control passes to the Catch block.
                v_Filtro = " AND (NF.CD_FILIAL = " & CLng(Me.txt_Filial.Text) & ")" &
                        " AND (NF.CD_EMPRESA = " & CLng(Me.txt_Empresa.Text) & ")"

                ' After validation both dates always parse here. The text is inserted exactly as
                ' typed, so the server reads it under its own date settings, and BETWEEN includes
                ' both ends.
                If IsDate(Me.txt_DtInicial.Text) And IsDate(Me.txt_DtFinal.Text) Then
                    v_Filtro &= " AND NF.DT_EMISSAO BETWEEN'" & Me.txt_DtInicial.Text & "'" &
                        " AND '" & Me.txt_DtFinal.Text & "'"
                End If

                ' The client filter is added only when the entity field is numeric, so a blank
                ' field keeps every client.
                If IsNumeric(Me.txt_Entidade.Text) Then
                    v_Filtro &= " AND NF.CD_CLIENTE = " & If(Me.txt_Entidade.Text, "")
                End If

                With Rst_Dados
                    ' A State of 1 is the ADO open state, so a recordset left open is closed
                    ' before it is reopened.
                    If .State = 1 Then .Close()

                    ' The test on EXP.NR_REGISTRO_EXPORTACAO keeps only invoices with an export
                    ' registration, so that LEFT JOIN acts as an inner join. The year and month
                    ' come from DT_CADASTRO, the month padded to two digits, so
                    ' month 7 is written as "07" after the four year digits. The series is padded
                    ' to three digits, so 1 becomes "001".
                    Sql_Cmd = "SELECT DISTINCT
                                    ENT.NR_CPFCNPJ, 
                                    CAST(YEAR(NF.DT_CADASTRO) AS VARCHAR(4)) + RIGHT('0' + CAST(MONTH(NF.DT_CADASTRO) AS VARCHAR(2)), 2) AS ANO_MES_CADASTRO, 
                                    NF.NR_DOCUMENTO,
                                    RIGHT('000' + CAST(SER.NR_SERIE_DANFE AS VARCHAR), 3) AS NR_SERIE_DANFE, 
                                    CONVERT(VARCHAR, CONVERT(DATE, NF.DT_EMISSAO),103) AS DT_EMISSAO, 
                                    NF.VL_PRODUTOS AS VALOR_NOTA, 
                                    EXP.NR_REGISTRO_EXPORTACAO 
                                FROM TBL_NOTAS_FATURAMENTO NF
                                LEFT JOIN TBL_EMPRESAS_FILIAIS EF ON NF.CD_FILIAL = EF.CD_FILIAL
                                LEFT JOIN TBL_ENTIDADES ENT ON EF.CD_ENTIDADE = ENT.CD_ENTIDADE
                                LEFT JOIN TBL_NOTAS_FATURAMENTO_EXPORTACAO EXP ON NF.CD_LANCAMENTO = EXP.CD_LANCAMENTO
                                LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SER ON SER.CD_SERIE = NF.CD_SERIE
                                WHERE EXP.NR_REGISTRO_EXPORTACAO IS NOT NULL"

                    If v_Filtro.Length > 0 Then
                        Sql_Cmd = Sql_Cmd & v_Filtro
                    End If

                    ' Cursor type 2 with lock type 1 asks for a read-only recordset. Because the
                    ' cursor location is the client, ADO supplies a static cursor, and RecordCount
                    ' is known before the loop.
                    .Open(Sql_Cmd, Missing.Value, 2, 1)
                    Sql_Cmd = String.Empty
                    ' RecordCount also sets the progress bar maximum, so the increment per row
                    ' ends exactly at Maximum.
                    If .RecordCount > 0 Then
                        Me.ProgressBar.Visible = True
                        Me.ProgressBar.Value = 0
                        Me.ProgressBar.Maximum = .RecordCount

                        Do While Not .EOF
                            ' Slashes, hyphens and dots are removed, so "11.222.333/0001-44" is
                            ' written as "11222333000144". A database null becomes an empty string
                            ' through ToString.
                            oSW.Write(.Fields("NR_CPFCNPJ").Value.ToString().Replace("/", "").Replace("-", "").Replace(".", ""))
                            oSW.Write(";")
                            oSW.Write(.Fields("ANO_MES_CADASTRO").Value)
                            oSW.Write(";")
                            ' PadLeft sets a minimum width and never truncates: "42" becomes three
                            ' spaces followed by "42", and a six-digit number stays six
                            ' characters.
                            oSW.Write(.Fields("NR_DOCUMENTO").Value.ToString().PadLeft(5, " "c))
                            oSW.Write(";")
                            oSW.Write(.Fields("NR_SERIE_DANFE").Value)
                            oSW.Write(";")
                            oSW.Write(.Fields("DT_EMISSAO").Value)
                            oSW.Write(";")
                            ' ToString uses the current culture, so under a culture with a comma
                            ' separator 1234.5 is written as "1234,5" and then right-aligned to 9
                            ' characters.
                            oSW.Write(.Fields("VALOR_NOTA").Value.ToString().PadLeft(9, " "c))
                            oSW.Write(";")
                            oSW.Write(.Fields("NR_REGISTRO_EXPORTACAO").Value.ToString().PadLeft(15, " "c))
                            oSW.WriteLine()

                            Me.ProgressBar.Value += 1
                            .MoveNext()
                        Loop

                        ' The writer is closed explicitly, and the Dispose at End Using then has
                        ' nothing left to flush.
                        oSW.Close()
                    Else
                        ' With no rows, the DCPA2 file is still generated when option 1 is
                        ' checked; otherwise the method ends here.
                        oSW.Close()
                        Me.TreeView.Nodes.Add("Informações do Arquivo.")
                        Me.TreeView.Nodes.Add("Nenhuma informação encontrada para geração do arquivo! Verifique!")
                        Variaveis.st_Status.Text = "Pronto."
                        Application.DoEvents()
                        Loading_Fim()
                        ' Leaving the Using block this way disposes the writer, so the empty DCPA1
                        ' file stays on disk, and control resumes at the DCPA2 label when the
                        ' second option is checked.
                        If ckd_Opcoes.GetItemChecked(1) Then GoTo Gerar_DCPA2
                        Exit Sub
                    End If
                End With
                End Using

                Rst_Dados.Close()
                Rst_Dados = Nothing

                hr_fim = Now
                ' The difference runs from the start of the whole method, not from the start of
                ' this file.
                hr_diferenca = hr_fim.Subtract(hr_inicio)

                Me.TreeView.Nodes.Add("Informações do Arquivo.")
                Me.TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & v_Arquivo & ".txt")
                ' TotalMinutes and TotalSeconds each express the whole duration, so 90 seconds
                ' shows as "1.500000 minutos e 90.000000 segundos", not as a minutes-plus-seconds
                ' split.
                Me.TreeView.Nodes.Add("Tempo decorrido: " & hr_diferenca.TotalMinutes.ToString("0.000000") & " minutos e " & hr_diferenca.TotalSeconds.ToString("0.000000") & " segundos")
                Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")

                hr_diferenca = Nothing

                Variaveis.st_Status.Text = "Pronto."
                Application.DoEvents()
                Loading_Fim()
            End If


' The DCPA1 block reaches this point in three ways: by falling through, by skipping when option 0
' is unchecked, or by the GoTo when it found no rows.
Gerar_DCPA2:
            If ckd_Opcoes.GetItemChecked(1) Then
                Variaveis.st_Status.Text = "Aguarde... Gerando Arquivo."
                Application.DoEvents()

                ' These locals belong to this If block, so they do not clash with the same names
                ' in the DCPA1 block.
                Dim Rst_Dados As New ADODB.Recordset
                Dim Sql_Cmd As String = String.Empty
                Dim v_Filtro As String = ""

                Rst_Dados.ActiveConnection = Variaveis.CnBanco
                Rst_Dados.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The name follows the DCPA1 scheme with the same unpadded month and year taken
                ' from the final date.
                Dim v_Arquivo As String = "DCPA2_" & Month(txt_DtFinal.Text) & "_" & Year(txt_DtFinal.Text)
                Dim v_Caminho_Completo As String = txt_Caminho_Arquivo.Text & "\" & v_Arquivo & ".txt"
                If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then
                    Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
                End If

                Using oSW As New StreamWriter(path:=v_Caminho_Completo,
                        append:=False,
                        encoding:=System.Text.Encoding.ASCII)

                v_Filtro = " AND (NF.CD_FILIAL = " & CLng(Me.txt_Filial.Text) & ")" &
                        " AND (NF.CD_EMPRESA = " & CLng(Me.txt_Empresa.Text) & ")"

                If IsDate(Me.txt_DtInicial.Text) And IsDate(Me.txt_DtFinal.Text) Then
                    v_Filtro &= " AND NF.DT_EMISSAO BETWEEN'" & Me.txt_DtInicial.Text & "'" &
                        " AND '" & Me.txt_DtFinal.Text & "'"
                End If

                If IsNumeric(Me.txt_Entidade.Text) Then
                    v_Filtro &= " AND NF.CD_CLIENTE = " & If(Me.txt_Entidade.Text, "")
                End If

                With Rst_Dados
                    If .State = 1 Then .Close()

                    ' Besides the DCPA1 joins, this query joins TBL_ENTIDADES a second time
                    ' through NF.CD_CLIENTE to get the buyer name. It keeps the first three
                    ' characters of the destination country, formats the shipment date with style
                    ' 103 as day/month/year, and takes the currency code from
                    ' TBL_FINANCEIRO_MOEDAS.
                    Sql_Cmd = "SELECT DISTINCT
                                ENT.NR_CPFCNPJ,
                                EXP.NR_REGISTRO_EXPORTACAO, 
                                CAST(YEAR(NF.DT_CADASTRO) AS VARCHAR(4)) + RIGHT('0' + CAST(MONTH(NF.DT_CADASTRO) AS VARCHAR(2)), 2) AS ANO_MES_CADASTRO, 
                                CLI.DS_ENTIDADE, 
                                LEFT(EXP.CD_PAIS_DESTINO,3) CD_PAIS_DESTINO,
                                EXP.NR_DECLARACAO, 
	                            CONVERT(VARCHAR, CONVERT(DATE, EXP.DT_CONHECIMENTO_EMBARQUE),103) AS DT_CONHECIMENTO_EMBARQUE, 
                                EXP.VL_MERCADORIAS, 
                                MOEDA.CD_MOEDA_BANCO_CENTRAL   
                                FROM TBL_NOTAS_FATURAMENTO NF
                                LEFT JOIN TBL_EMPRESAS_FILIAIS EF ON NF.CD_FILIAL = EF.CD_FILIAL
                                LEFT JOIN TBL_ENTIDADES ENT ON EF.CD_ENTIDADE = ENT.CD_ENTIDADE
                                LEFT JOIN TBL_NOTAS_FATURAMENTO_EXPORTACAO EXP ON NF.CD_LANCAMENTO = EXP.CD_LANCAMENTO 
                                LEFT JOIN TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SER ON SER.CD_SERIE = NF.CD_SERIE
                                LEFT JOIN TBL_ENTIDADES CLI ON CLI.CD_ENTIDADE = NF.CD_CLIENTE
                                LEFT JOIN TBL_FINANCEIRO_MOEDAS MOEDA ON EXP.CD_MOEDA = MOEDA.CD_MOEDA
                                WHERE EXP.NR_REGISTRO_EXPORTACAO IS NOT NULL"

                    If v_Filtro.Length > 0 Then
                        Sql_Cmd = Sql_Cmd & v_Filtro
                    End If

                    .Open(Sql_Cmd, Missing.Value, 2, 1)
                    Sql_Cmd = String.Empty
                    If .RecordCount > 0 Then
                        Me.ProgressBar.Visible = True
                        Me.ProgressBar.Value = 0
                        Me.ProgressBar.Maximum = .RecordCount

                        Do While Not .EOF
                            ' The field order differs from DCPA1: the registration comes second,
                            ' right after the company document.
                            oSW.Write(.Fields("NR_CPFCNPJ").Value.ToString().Replace("/", "").Replace("-", "").Replace(".", ""))
                            oSW.Write(";")
                            ' The registration is padded to 12 characters here, while DCPA1 pads
                            ' the same column to 15.
                            oSW.Write(.Fields("NR_REGISTRO_EXPORTACAO").Value.ToString().PadLeft(12, " "c))
                            oSW.Write(";")
                            oSW.Write(.Fields("ANO_MES_CADASTRO").Value)
                            oSW.Write(";")
                            ' PadRight left-aligns the buyer name in 115 characters. A longer name
                            ' is not cut, so the columns after it shift.
                            oSW.Write(.Fields("DS_ENTIDADE").Value.ToString().PadRight(115, " "c))
                            oSW.Write(";")
                            ' The country code, limited to three characters by the query, is
                            ' right-aligned to 7, so "105" is written with four spaces in front.
                            oSW.Write(.Fields("CD_PAIS_DESTINO").Value.ToString().PadLeft(7, " "c))
                            oSW.Write(";")
                            oSW.Write(.Fields("NR_DECLARACAO").Value.ToString().PadLeft(15, " "c))
                            oSW.Write(";")
                            oSW.Write(.Fields("DT_CONHECIMENTO_EMBARQUE").Value)
                            oSW.Write(";")
                            ' Like the invoice value in DCPA1, the amount follows the current
                            ' culture's decimal separator before it is padded to 14.
                            oSW.Write(.Fields("VL_MERCADORIAS").Value.ToString().PadLeft(14, " "c))
                            oSW.Write(";")
                            oSW.Write(.Fields("CD_MOEDA_BANCO_CENTRAL").Value.ToString().PadLeft(7, " "c))
                            oSW.WriteLine()

                            Me.ProgressBar.Value += 1
                            .MoveNext()
                        Loop

                        oSW.Close()
                    Else
                        oSW.Close()
                        Me.TreeView.Nodes.Add("Informações do Arquivo.")
                        Me.TreeView.Nodes.Add("Nenhuma informação encontrada para geração do arquivo! Verifique!")
                        Variaveis.st_Status.Text = "Pronto."
                        Application.DoEvents()
                        Loading_Fim()
                        ' Exit Sub skips the final tree-view node added after the two blocks.
                        Exit Sub
                    End If
                End With
                End Using

                Rst_Dados.Close()
                Rst_Dados = Nothing

                hr_fim = Now
                hr_diferenca = hr_fim.Subtract(hr_inicio)

                Me.TreeView.Nodes.Add("Informações do Arquivo.")
                Me.TreeView.Nodes.Add("Arquivo Gerado: " & txt_Caminho_Arquivo.Text & "\" & v_Arquivo & ".txt")
                Me.TreeView.Nodes.Add("Tempo decorrido: " & hr_diferenca.TotalMinutes.ToString("0.000000") & " minutos e " & hr_diferenca.TotalSeconds.ToString("0.000000") & " segundos")
                Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")

                hr_diferenca = Nothing

                Variaveis.st_Status.Text = "Pronto."
                Application.DoEvents()
                Loading_Fim()
            End If
            ' This node is added whenever the method gets this far, so a run that writes a file
            ' also shows the success message twice, once from the file block and once here.
            Me.TreeView.Nodes.Add("Operação Concluída com Sucesso.")
        Catch ex As Exception
            Call Loading_Fim()
            ' The message names the current method through reflection, and the form name is passed
            ' along with it.
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#End Region

#Region " Enumeradores "

    ''' <summary>
    ''' Each member after the first takes the next integer, so DPCA is 29. Inserting a member in the
    ''' middle changes the value of every member after it.
    ''' </summary>
    Private Enum TipoArquivo
        PegasusMovimentoEstoque = 0
        FarmaciasSesi
        ClaCereais
        Precos
        BalancaFilizola
        ISimpAgenciaNacionalDoPetroleo
        ScancAgenciaNacionalDoPetroleo
        MapasPoliciaFederal
        LayoutGeralExportacaoDeClientes
        LayoutGeralExportacaoDeProdutos
        EntidadesNfe
        Basf
        Genexis
        BalancaToledoPrix5
        TabelaDePrecos
        Inventario
        MapaD1Michelin
        BluelynxDownloadMobile
        BasfEstoqueDiario
        LivroRazaoAuxiliarEcd
        AcceraMovimentoEstoque
        Sicca
        Siga
        Acode
        Dow
        MapaD1MichelinV2
        MapasPoliciaFederalSiproquim2
        Sicofa
        Fer
        DPCA
    End Enum

#End Region

End Class
