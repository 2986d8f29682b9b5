' Builds Crystal Reports documents for several calling screens, picked by the module-level
' frm_Chamou value, after pointing every report table at the configured SQL Server logon. In the
' automatic boleto flows the report is exported to Boleto.pdf in the application folder and handed
' to the financial service. Grava_Imagem_Boleto then reads that same file back into a binary
' column through an ADODB recordset, and some flows can also print it directly. The CTe flow
' exports to a path supplied by the caller, stores the file against a receivable parcel and
' deletes it, while the Danfe and pre-sale flows show the report in a modal maximized viewer. A
' form-setup helper turns on key preview and hooks a KeyUp handler that replaces the clipboard
' text on Print Screen.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Math
Imports ADODB
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Financeiro
Imports System.IO.File
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Reflection
Imports Ninject
Imports MivorioEntitiesEmpresarial = Mivorio.Empresarial.Entities
Imports QFiltros = Mivorio.Empresarial.Entities.Filtros
Imports Mivorio.Empresarial.DBO
Imports RepositorioEmpresarial = Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Financeiro

Partial Public Module Procedures
#Region "Emissões"
    'Procedure centraliza a impressão de documentos em Crystal Reports
    Public Sub Centra_Relatorio_Adicional(ByVal Ds_Relatorio As String, ByVal Ds_Titulo As String, ByVal Ds_Titulo_Relatorio As String, Optional ByVal dadosBoleto As MivorioEntitiesEmpresarial.Financeiro.DadosBoleto = Nothing)
        ' The report and viewer are created before the Try so the Finally block can close and
        ' dispose both on every path, including the Exit Sub branches, because Finally still runs
        ' on Exit Sub.
        Dim Relatorio As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim Vizualizador As New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Try
            st_Status.Text = "Aguarde... Gerando Relatório Adicional."
            Application.DoEvents()
            ' The optional parameter defaults to Nothing, so an empty DadosBoleto is put in its
            ' place before the boleto branches assign its properties.
            If dadosBoleto Is Nothing Then dadosBoleto = New MivorioEntitiesEmpresarial.Financeiro.DadosBoleto
            Relatorio.FileName = Configura_Relatorio(1, Ds_Relatorio)
            Dim x_Form As New Form
            x_Form.Text = Ds_Titulo
            x_Form.WindowState = FormWindowState.Maximized
            Vizualizador.Dock = DockStyle.Fill
            ' Toolbar settings only matter for the two callers that reach the viewer branch at the
            ' end. For pre-sale the print and export buttons are hidden, so the user can only view
            ' the report.
            Select Case frm_Chamou
                Case "frm_Notas_Faturamento_Danfe"
                    Vizualizador.DisplayGroupTree = False
                Case "frm_Pre_Venda"
                    Vizualizador.DisplayGroupTree = False
                    Vizualizador.ShowPrintButton = False
                    Vizualizador.ShowExportButton = False
            End Select
            ' A Crystal report keeps a separate logon for each table, so the same
            ' SQL-authentication connection is copied into every table below and then also set at
            ' report level.
            Dim x_Conecao As New CrystalDecisions.Shared.ConnectionInfo
            With x_Conecao
                .IntegratedSecurity = False
                .ServerName = Ds_Server_Name
                .DatabaseName = Ds_Database_Name
                .UserID = User_DB
                .Password = Senha_DB
            End With
            Dim Campos As CrystalDecisions.CrystalReports.Engine.Database = Relatorio.Database
            Dim Tabela As CrystalDecisions.CrystalReports.Engine.Tables = Campos.Tables
            Dim Atributos_Campos As New CrystalDecisions.Shared.TableLogOnInfo
            For Each iNCx As CrystalDecisions.CrystalReports.Engine.Table In Tabela
                Atributos_Campos = iNCx.LogOnInfo
                Atributos_Campos.ConnectionInfo = x_Conecao
                iNCx.ApplyLogOnInfo(Atributos_Campos)
            Next iNCx
            Relatorio.SetDatabaseLogon(x_Conecao.UserID, x_Conecao.Password)
            ' The second dispatch on frm_Chamou picks the output. A caller name that matches no
            ' case exports and shows nothing, and only the cleanup in Finally runs.
            Select Case frm_Chamou
                Case "frm_Notas_Faturamento_Dinamico_Boleto_Automatico"
                    st_Status.Text = "Aguarde... Gerando Relatório Boleto Automático."
                    Application.DoEvents()
                    ' Leftover PDFs from an earlier run are removed from the application folder
                    ' before the new export.
                    If File.Exists(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf")
                    If File.Exists(My.Application.Info.DirectoryPath & "\Boleto.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Boleto.pdf")
                    ' The selection formula comes from the module-level Ds_Formula_Relatorio set
                    ' by the caller. Formula fields take Crystal string literals, so a title
                    ' Boletos is sent as 'Boletos'.
                    Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                    Relatorio.DataDefinition.FormulaFields("Nome_Empresa").Text = "'" & frm_Principal.st_Empresa.Text & "'"
                    Relatorio.DataDefinition.FormulaFields("Titulo_Relatorio").Text = "'" & Ds_Titulo_Relatorio & "'"

                    Dim caminhoPdf = String.Format("{0}\Boleto.pdf", My.Application.Info.DirectoryPath)
                    ' This fixed path is also the default that Grava_Imagem_Boleto reads when it
                    ' gets no caminhoPdf, so the export and the later database write share this
                    ' one file.
                    Relatorio.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, caminhoPdf)

                    ' The search type is set to Lancamento here, while the CTe branch uses
                    ' Parcela. SalvarBoletoBancoDados fills the launch code from Cod_Faturamento
                    ' only when the caller set no key.
                    dadosBoleto.TipoCodigoBuscaParcela = TipoCodigoBuscaParcela.Lancamento
                    SalvarBoletoBancoDados(dadosBoleto, caminhoPdf, Cod_Faturamento)
                    ' The pause blocks the UI thread for 500 ms between the service call and
                    ' reading Boleto.pdf again.
                    System.Threading.Thread.Sleep(500)

                    ' The PDF is written into IM_BOLETO of the invoice row. For example,
                    ' Cod_Faturamento 120 gives the filter CD_LANCAMENTO = 120.
                    Grava_Imagem_Boleto("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Cod_Faturamento)
                    Loading_Fim()

                    ' Quick print chooses the configured default printer only if an installed
                    ' printer has exactly that name. Otherwise it uses the printer from a new
                    ' PrintDialog's settings. The dialog is never shown, so the copies and page
                    ' range are its defaults.
                    If X_Imprimir_Boleto_Faturamento_Rapido = True Then
                        Dim x_Impressora_Encontrada As Boolean = False
                        If Ds_Impressora_Padrao <> "" Then
                            For Each PrinterName As String In PrinterSettings.InstalledPrinters
                                If PrinterName = Ds_Impressora_Padrao Then x_Impressora_Encontrada = True
                            Next
                        End If

                        Dim x_PrintDialog As New PrintDialog
                        With x_PrintDialog
                            .AllowCurrentPage = True
                            .AllowSomePages = True
                        End With
                        If x_Impressora_Encontrada = True Then
                            Relatorio.PrintOptions.PrinterName = Ds_Impressora_Padrao
                        Else
                            Relatorio.PrintOptions.PrinterName = x_PrintDialog.PrinterSettings.PrinterName
                        End If
                        Dim pm As New CrystalDecisions.Shared.PageMargins
                        pm = Relatorio.PrintOptions.PageMargins
                        ' The left margin grows by 20 on top of the report's own margin before
                        ' printing.
                        pm.leftMargin = pm.leftMargin + 20
                        Relatorio.PrintOptions.ApplyPageMargins(pm)
                        ' The false argument asks for uncollated copies.
                        Relatorio.PrintToPrinter(CInt(x_PrintDialog.PrinterSettings.Copies), False, x_PrintDialog.PrinterSettings.FromPage, x_PrintDialog.PrinterSettings.ToPage) 'Imprimi
                    End If
                    ' Returns before the viewer branch; Finally still disposes the report.
                    Exit Sub
                ' This case repeats the export, save, store and optional print sequence of the
                ' case above.
                Case "frm_Notas_Faturamento_Boleto_Automatico"
                    st_Status.Text = "Aguarde... Gerando Relatório Boleto Automático."
                    Application.DoEvents()
                    If File.Exists(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf")
                    If File.Exists(My.Application.Info.DirectoryPath & "\Boleto.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Boleto.pdf")
                    Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                    Relatorio.DataDefinition.FormulaFields("Nome_Empresa").Text = "'" & frm_Principal.st_Empresa.Text & "'"
                    Relatorio.DataDefinition.FormulaFields("Titulo_Relatorio").Text = "'" & Ds_Titulo_Relatorio & "'"
                    Dim caminhoPdf = String.Format("{0}\Boleto.pdf", My.Application.Info.DirectoryPath)
                    Relatorio.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, caminhoPdf)

                    dadosBoleto.TipoCodigoBuscaParcela = TipoCodigoBuscaParcela.Lancamento
                    SalvarBoletoBancoDados(dadosBoleto, caminhoPdf, Cod_Faturamento)
                    System.Threading.Thread.Sleep(500)

                    Grava_Imagem_Boleto("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Cod_Faturamento)
                    Loading_Fim()

                    If X_Imprimir_Boleto_Faturamento_Rapido = True Then
                        Dim x_Impressora_Encontrada As Boolean = False
                        If Ds_Impressora_Padrao <> "" Then
                            For Each PrinterName As String In PrinterSettings.InstalledPrinters
                                If PrinterName = Ds_Impressora_Padrao Then x_Impressora_Encontrada = True
                            Next
                        End If

                        Dim x_PrintDialog As New PrintDialog
                        With x_PrintDialog
                            .AllowCurrentPage = True
                            .AllowSomePages = True
                        End With
                        If x_Impressora_Encontrada = True Then
                            Relatorio.PrintOptions.PrinterName = Ds_Impressora_Padrao
                        Else
                            Relatorio.PrintOptions.PrinterName = x_PrintDialog.PrinterSettings.PrinterName
                        End If
                        Dim pm As New CrystalDecisions.Shared.PageMargins
                        pm = Relatorio.PrintOptions.PageMargins
                        pm.leftMargin = pm.leftMargin + 20
                        Relatorio.PrintOptions.ApplyPageMargins(pm)
                        Relatorio.PrintToPrinter(CInt(x_PrintDialog.PrinterSettings.Copies), False, x_PrintDialog.PrinterSettings.FromPage, x_PrintDialog.PrinterSettings.ToPage) 'Imprimi
                    End If
                    Exit Sub
                ' The NFSe variant exports and stores the boleto the same way but never prints,
                ' whatever the quick-print flag says.
                Case "frm_Notas_Faturamento_NFSe_Boleto_Automatico"
                    st_Status.Text = "Aguarde... Gerando Relatório Boleto Automático."
                    Application.DoEvents()
                    If File.Exists(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf")
                    If File.Exists(My.Application.Info.DirectoryPath & "\Boleto.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Boleto.pdf")
                    Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                    Relatorio.DataDefinition.FormulaFields("Nome_Empresa").Text = "'" & frm_Principal.st_Empresa.Text & "'"
                    Relatorio.DataDefinition.FormulaFields("Titulo_Relatorio").Text = "'" & Ds_Titulo_Relatorio & "'"
                    Dim caminhoPdf = String.Format("{0}\Boleto.pdf", My.Application.Info.DirectoryPath)
                    Relatorio.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, caminhoPdf)

                    dadosBoleto.TipoCodigoBuscaParcela = TipoCodigoBuscaParcela.Lancamento
                    SalvarBoletoBancoDados(dadosBoleto, caminhoPdf, Cod_Faturamento)
                    System.Threading.Thread.Sleep(500)

                    Grava_Imagem_Boleto("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Cod_Faturamento)
                    Loading_Fim()
                    Exit Sub

                ' The grouped-order variant never prints. It also clears Ds_Formula_Relatorio so
                ' the next report does not inherit this selection formula. Setting the locals to
                ' Nothing only drops references.
                Case "frm_Pedidos_Faturamento_Agrupado_Boleto_Automatico"
                    st_Status.Text = "Aguarde... Gerando Relatório Boleto Automático."
                    Application.DoEvents()
                    If File.Exists(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Relatorio_Extra.pdf")
                    If File.Exists(My.Application.Info.DirectoryPath & "\Boleto.pdf") = True Then File.Delete(My.Application.Info.DirectoryPath & "\Boleto.pdf")
                    Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                    Relatorio.DataDefinition.FormulaFields("Nome_Empresa").Text = "'" & frm_Principal.st_Empresa.Text & "'"
                    Relatorio.DataDefinition.FormulaFields("Titulo_Relatorio").Text = "'" & Ds_Titulo_Relatorio & "'"

                    Dim caminhoPdf = String.Format("{0}\Boleto.pdf", My.Application.Info.DirectoryPath)
                    Relatorio.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, caminhoPdf)

                    dadosBoleto.TipoCodigoBuscaParcela = TipoCodigoBuscaParcela.Lancamento
                    SalvarBoletoBancoDados(dadosBoleto, caminhoPdf, Cod_Faturamento)
                    System.Threading.Thread.Sleep(500)

                    Grava_Imagem_Boleto("TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & Cod_Faturamento)
                    Variaveis.Ds_Formula_Relatorio = String.Empty
                    x_Conecao = Nothing
                    Campos = Nothing
                    Atributos_Campos = Nothing
                    Loading_Fim()
                    Exit Sub

                ' In the CTe flow the PDF path comes from dadosBoleto.CaminhoPdf rather than the
                ' application folder. There is no Exit Sub, but control simply reaches End Select.
                Case "frm_CTe"
                    st_Status.Text = "Aguarde... Gerando Boleto."
                    Application.DoEvents()
                    If File.Exists(dadosBoleto.CaminhoPdf) = True Then File.Delete(dadosBoleto.CaminhoPdf)

                    Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                    Relatorio.DataDefinition.FormulaFields("Nome_Empresa").Text = $"'{frm_Principal.st_Empresa.Text}'"
                    Relatorio.DataDefinition.FormulaFields("Titulo_Relatorio").Text = $"'{Ds_Titulo_Relatorio}'"

                    Relatorio.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, dadosBoleto.CaminhoPdf)

                    ' SalvarBoletoBancoDados is not called here. The PDF goes straight into
                    ' IM_PDF_BOLETO of the parcel row keyed by launch and first parcel id. For
                    ' example, code 120 with ids {3, 4} gives CD_LANCAMENTO = 120 AND NR_PARCELA =
                    ' 3.
                    dadosBoleto.TipoCodigoBuscaParcela = TipoCodigoBuscaParcela.Parcela
                    Grava_Imagem_Boleto("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", $"CD_LANCAMENTO = {Cod_Faturamento} AND NR_PARCELA = {dadosBoleto.listaIdsParcelas.FirstOrDefault()}", dadosBoleto.CaminhoPdf, "IM_PDF_BOLETO")
                    ' The exported file is deleted after it is stored, so only the database copy
                    ' remains.
                    If File.Exists(dadosBoleto.CaminhoPdf) Then File.Delete(dadosBoleto.CaminhoPdf)

                    Variaveis.Ds_Formula_Relatorio = String.Empty
                    x_Conecao = Nothing
                    Campos = Nothing
                    Atributos_Campos = Nothing
                    Loading_Fim()
                ' ShowDialog blocks until the user closes the window, and the form is disposed
                ' right after.
                Case "frm_Notas_Faturamento_Danfe", "frm_Pre_Venda"
                    Relatorio.DataDefinition.RecordSelectionFormula = Ds_Formula_Relatorio
                    Vizualizador.ReportSource = Relatorio
                    x_Form.Controls.Add(Vizualizador)
                    x_Form.ShowDialog()
                    x_Form.Dispose()
            End Select

        Catch erro As Exception
            ' Errors are reported with the method name and not rethrown, so the caller cannot tell
            ' whether the export or save finished.
            Trata_Erros(erro.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name)
        Finally
            Vizualizador.Dispose()
            Vizualizador = Nothing

            ' The report document is closed before disposal so its resources are released even
            ' after an exception.
            Relatorio.Close()
            Relatorio.Dispose()
            Relatorio = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Resolves BancoContexto from the Ninject kernel and builds a FinanceiroServico, then stamps
    ''' the PDF path, company and branch onto the data before saving. CInt fails on a non-numeric
    ''' company or branch, and the exception reaches the caller's Catch. The launch code is filled
    ''' only when Cod_Lancamento is positive and the data has neither a launch code nor parcel ids.
    ''' For example, 120 with CodigoLancamento 0 and an empty list sets 120, while a list {3} leaves
    ''' it 0.
    ''' </summary>
    Private Sub SalvarBoletoBancoDados(ByVal dadosBoleto As MivorioEntitiesEmpresarial.Financeiro.DadosBoleto,
                                          ByVal caminhoPdf As String,
                                          ByVal Cod_Lancamento As Integer)

        Dim contexto = IoC.Kernel.[Get](Of BancoContexto)()
        Dim servico = New FinanceiroServico(RepositorioBaseEmpresarial.ObterInstancia, contexto)
        dadosBoleto.CaminhoPdf = caminhoPdf
        dadosBoleto.CodigoEmpresa = CInt(Codigo_Empresa)
        dadosBoleto.CodigoFilial = CInt(Codigo_Filial)
        If Cod_Lancamento > 0 Then
            If dadosBoleto.CodigoLancamento = 0 AndAlso (dadosBoleto.listaIdsParcelas Is Nothing OrElse dadosBoleto.listaIdsParcelas.Count() = 0) Then
                dadosBoleto.CodigoLancamento = Cod_Lancamento
            End If
        End If
        servico.SalvarPdfBoletoBancoDados(dadosBoleto)
    End Sub

    ''' <summary>
    ''' Loads the PDF bytes into one column of the first row that matches a raw SQL filter, using
    ''' the shared CnBanco connection. An empty path defaults to Boleto.pdf in the application
    ''' folder and an empty column to IM_BOLETO. Nothing is written when no row matches or the file
    ''' is absent.
    ''' </summary>
    Public Sub Grava_Imagem_Boleto(Tabela As String, Filtro As String, Optional caminhoPdf As String = "", Optional campoTabela As String = "")
        Try
            Dim x_Tabela As New RecordsetClass
            Dim x_SQL As String = ""
            With x_Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                If String.IsNullOrWhiteSpace(caminhoPdf) Then caminhoPdf = String.Format("{0}\Boleto.pdf", My.Application.Info.DirectoryPath)
                If String.IsNullOrWhiteSpace(campoTabela) Then campoTabela = "IM_BOLETO"
                ' The table, column and filter are joined into the SQL text as given. For example,
                ' TBL_NOTAS_FATURAMENTO with CD_LANCAMENTO = 120 gives SELECT IM_BOLETO FROM
                ' DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = 120.
                x_SQL = String.Format("SELECT {0} FROM DBO.{1} WHERE {2}", campoTabela, Tabela, Filtro)
                .Open(x_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                x_SQL = ""
                ' RecordCount holds a real count here because the cursor is client-side.
                If .RecordCount > 0 Then
                    st_Status.Text = "Aguarde... Gravando Código de Barras."
                    Application.DoEvents()

                    'Verifica se existe o arquivo ".pdf" a importar.
                    If File.Exists(caminhoPdf) _
                    Then

                        ' Abre Stream de leitura
                        Dim strmArquivo As New System.IO.FileStream(caminhoPdf,
                            System.IO.FileMode.Open,
                            System.IO.FileAccess.Read)

                        ' ReDim takes an upper bound rather than a size, so a 1000-byte file gives
                        ' buffer(999), which holds 1000 elements.
                        Dim TamMaximo As Integer = strmArquivo.Length - 1

                        'Armazena a imagem a ser gravada
                        Dim buffer() As Byte
                        ReDim buffer(TamMaximo)

                        ' The file is read with a single Read call into the whole buffer.
                        strmArquivo.Read(buffer, 0, buffer.Length)
                        strmArquivo.Close()

                        ' Grava o buffer binário no campo do banco de dados
                        .Fields(campoTabela).Value = buffer

                        ' Update saves only the current record, which is the first row returned by
                        ' the query.
                        .Update()
                    End If

                End If
                ' Only the recordset is closed; the shared connection CnBanco stays open.
                .Close()
            End With
        Catch erro As Exception
            Trata_Erros(erro.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview lets the form see key events before the focused control does. Each call adds
    ''' another KeyUp handler, so setting up the same form twice runs Key_UP twice.
    ''' </summary>
    Public Sub Carrega_Configuracoes_Formulario(ByVal Formulario As Form)
        Try
            Formulario.KeyPreview = True
            AddHandler Formulario.KeyUp, AddressOf Key_UP
            Call Type_Cast(Formulario)
        Catch erro As Exception
            Trata_Erros(erro.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' When the Print Screen key is released, the clipboard is set to fixed text, replacing
    ''' whatever was just captured.
    ''' </summary>
    Private Sub Key_UP(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Snapshot Then
                Clipboard.SetText("Mivorio Empresarial")
            End If
        Catch erro As Exception
            Trata_Erros(erro.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

End Module
