' Partial part of the export form that checks the user's input, sends the Execute click to the
' generator chosen in cmb_TipoArquivo, and produces the Acode export. It also builds a SQL query
' that joins sales, point-of-sale sales and returns into one result set. The text boxes for dates,
' company, branch and output folder hold the shared input, ErrorProvider collects validation
' errors, and TreeView receives the result lines. On Load the defaults are filled in. Execute
' clears TreeView, runs one generator, then highlights its result lines, and a double-click on a
' result line opens the file it names.
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports Mivorio.Empresarial.Repositorio
Imports System.IO
Imports Mivorio.Empresarial.Repositorio.Exportacoes.ISimp
Imports System.IO.Compression

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds three SELECTs joined with UNION ALL: invoiced sales, point-of-sale sales, and other
    ''' notes with returns. UNION ALL matches columns by position, so all three branches must list
    ''' the same columns in the same order. Any column added to one branch must be added at the same
    ''' place in the other two.
    ''' </summary>
    Private Function ObterSqlFaturamento(filtros As String) As String
        Dim sql As New StringBuilder

        sql.AppendLine("SELECT ISNULL(CD_IDENTIFICACAO, '') AS CD_IDENTIFICACAO, NR_QUANTIDADE, VL_UNITARIO, NR_CPFCNPJ, DS_ENTIDADE, ")
        sql.AppendLine("       DS_ESTADO, TBL_ENDERECO_CIDADES.DS_CIDADE AS CIDADE, REPLACE(TBL_ENTIDADES.NR_CEP, '-', '') AS CEP,")
        sql.AppendLine("       DS_ENDERECO, ISNULL(DS_COMPLEMENTO, '') AS DS_COMPLEMENTO, DS_BAIRRO, ISNULL(NR_TELEFONE, '') AS NR_TELEFONE, ISNULL(DS_EMAIL, '') AS DS_EMAIL, NR_DOCUMENTO AS DOCUMENTO, ISNULL(SRE_REL_FATURAMENTO.DS_OBS_ITEM, '') AS OBS,")
        sql.AppendLine("       (SELECT DS_ENTIDADE FROM TBL_ENTIDADES WHERE TBL_ENTIDADES.CD_ENTIDADE = SRE_REL_FATURAMENTO.CD_VENDEDOR) AS VENDEDOR,")
        sql.AppendLine("       ISNULL(NR_DDD, '') AS NR_DDD, ISNULL(NR_DDD_CELULAR, '') AS NR_DDD_CELULAR, ISNULL(NR_CELULAR, '') AS NR_CELULAR, SRE_REL_FATURAMENTO.CD_ITEM,")
        ' The issue date is returned as separate day, month and year numbers rather than as one
        ' date column.
        sql.AppendLine("       DAY(DT_EMISSAO) AS DIA, MONTH(DT_EMISSAO) AS MES, YEAR(DT_EMISSAO) AS ANO")
        sql.AppendLine("  FROM SRE_REL_FATURAMENTO")
        sql.AppendLine("  JOIN TBL_ENTIDADES        ON SRE_REL_FATURAMENTO.CD_CLIENTE = TBL_ENTIDADES.CD_ENTIDADE ")
        sql.AppendLine("  JOIN TBL_ENDERECO_CIDADES ON TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE")
        sql.AppendLine("  JOIN TBL_ENDERECO_ESTADOS ON TBL_ENDERECO_CIDADES.CD_ESTADO = TBL_ENDERECO_ESTADOS.CD_ESTADO")
        sql.AppendLine("  JOIN TBL_MATERIAIS_GRUPO  ON TBL_MATERIAIS_GRUPO.CD_GRUPO = SRE_REL_FATURAMENTO.CD_GRUPO")
        ' Every occurrence of CD_FILIAL in the filter is prefixed with this branch's own table.
        ' For example, "CD_FILIAL = 3" becomes "SRE_REL_FATURAMENTO.CD_FILIAL = 3". This lets one
        ' filter string serve all three branches.
        sql.AppendLine($" WHERE {(If(filtros.Contains("CD_FILIAL"), filtros.Replace("CD_FILIAL", "SRE_REL_FATURAMENTO.CD_FILIAL"), ""))}")

        sql.AppendLine(" UNION ALL")

        ' The point-of-sale branch takes its document number from NR_CUPOM_FISCAL and returns an
        ' empty OBS. This keeps its column list in line with the other two branches.
        sql.AppendLine("SELECT ISNULL(CD_IDENTIFICACAO, '') AS CD_IDENTIFICACAO, NR_QUANTIDADE, VL_UNITARIO, NR_CPFCNPJ, DS_ENTIDADE,")
        sql.AppendLine("       DS_ESTADO, TBL_ENDERECO_CIDADES.DS_CIDADE AS CIDADE, REPLACE(TBL_ENTIDADES.NR_CEP, '-', '') AS CEP,")
        sql.AppendLine("       DS_ENDERECO, ISNULL(DS_COMPLEMENTO, '') AS DS_COMPLEMENTO, DS_BAIRRO, ISNULL(NR_TELEFONE, '') AS NR_TELEFONE, ISNULL(DS_EMAIL, '') AS DS_EMAIL, NR_CUPOM_FISCAL AS DOCUMENTO, '' AS OBS,")
        sql.AppendLine("       (SELECT DS_ENTIDADE FROM TBL_ENTIDADES WHERE TBL_ENTIDADES.CD_ENTIDADE = SRE_REL_FATURAMENTO_PDV.CD_VENDEDOR) AS VENDEDOR,")
        sql.AppendLine("       ISNULL(NR_DDD, '') AS NR_DDD, ISNULL(NR_DDD_CELULAR, '') AS NR_DDD_CELULAR, ISNULL(NR_CELULAR, '') AS NR_CELULAR, SRE_REL_FATURAMENTO_PDV.CD_ITEM,")
        sql.AppendLine("       DAY(DT_EMISSAO) AS DIA, MONTH(DT_EMISSAO) AS MES, YEAR(DT_EMISSAO) AS ANO")
        sql.AppendLine("  FROM SRE_REL_FATURAMENTO_PDV")
        sql.AppendLine("  JOIN TBL_ENTIDADES        ON SRE_REL_FATURAMENTO_PDV.CD_CLIENTE = TBL_ENTIDADES.CD_ENTIDADE ")
        sql.AppendLine("  JOIN TBL_ENDERECO_CIDADES ON TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE")
        sql.AppendLine("  JOIN TBL_ENDERECO_ESTADOS ON TBL_ENDERECO_CIDADES.CD_ESTADO = TBL_ENDERECO_ESTADOS.CD_ESTADO")
        sql.AppendLine("  JOIN TBL_MATERIAIS_GRUPO  ON TBL_MATERIAIS_GRUPO.CD_GRUPO = SRE_REL_FATURAMENTO_PDV.CD_GRUPO")
        sql.AppendLine($" WHERE {(If(filtros.Contains("CD_FILIAL"), filtros.Replace("CD_FILIAL", "SRE_REL_FATURAMENTO_PDV.CD_FILIAL"), ""))}")

        sql.AppendLine(" UNION ALL")

        ' Quantities from returns are negated, so summing NR_QUANTIDADE over the whole union nets
        ' each return against the sales.
        sql.AppendLine("SELECT ISNULL(CD_IDENTIFICACAO, '') AS CD_IDENTIFICACAO, (NR_QUANTIDADE * -1) AS NR_QUANTIDADE, VL_UNITARIO, NR_CPFCNPJ, DS_ENTIDADE,")
        sql.AppendLine("       DS_ESTADO, TBL_ENDERECO_CIDADES.DS_CIDADE AS CIDADE, REPLACE(TBL_ENTIDADES.NR_CEP, '-', '') AS CEP,")
        sql.AppendLine("       DS_ENDERECO, ISNULL(DS_COMPLEMENTO, '') AS DS_COMPLEMENTO, DS_BAIRRO, ISNULL(NR_TELEFONE, '') AS NR_TELEFONE, ISNULL(DS_EMAIL, '') AS DS_EMAIL, NR_DOCUMENTO AS DOCUMENTO, ISNULL(SRE_REL_OUTRAS_NOTAS_DEVOLUCOES.DS_OBS_ITEM, '') AS OBS,")
        sql.AppendLine("       (SELECT DS_ENTIDADE FROM TBL_ENTIDADES WHERE TBL_ENTIDADES.CD_ENTIDADE = SRE_REL_OUTRAS_NOTAS_DEVOLUCOES.CD_VENDEDOR) AS VENDEDOR,")
        sql.AppendLine("       ISNULL(NR_DDD, '') AS NR_DDD, ISNULL(NR_DDD_CELULAR, '') AS NR_DDD_CELULAR, ISNULL(NR_CELULAR, '') AS NR_CELULAR, SRE_REL_OUTRAS_NOTAS_DEVOLUCOES.CD_ITEM,")
        sql.AppendLine("       DAY(DT_EMISSAO) AS DIA, MONTH(DT_EMISSAO) AS MES, YEAR(DT_EMISSAO) AS ANO")
        sql.AppendLine("  FROM SRE_REL_OUTRAS_NOTAS_DEVOLUCOES")
        sql.AppendLine("  JOIN TBL_ENTIDADES        ON SRE_REL_OUTRAS_NOTAS_DEVOLUCOES.CD_CLIENTE = TBL_ENTIDADES.CD_ENTIDADE ")
        sql.AppendLine("  JOIN TBL_ENDERECO_CIDADES ON TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE")
        sql.AppendLine("  JOIN TBL_ENDERECO_ESTADOS ON TBL_ENDERECO_CIDADES.CD_ESTADO = TBL_ENDERECO_ESTADOS.CD_ESTADO")
        sql.AppendLine("  JOIN TBL_MATERIAIS_GRUPO  ON TBL_MATERIAIS_GRUPO.CD_GRUPO = SRE_REL_OUTRAS_NOTAS_DEVOLUCOES.CD_GRUPO")
        sql.AppendLine($" WHERE {(If(filtros.Contains("CD_FILIAL"), filtros.Replace("CD_FILIAL", "SRE_REL_OUTRAS_NOTAS_DEVOLUCOES.CD_FILIAL"), ""))}")

        Return sql.ToString()
    End Function

#Region "Arquivos em formato texto"
    ''' <summary>
    ''' Checks the inputs, loads invoiced sales and other invoiced notes for the period and branch,
    ''' and asks the Acode service to write a file. A file with notes is written when there are
    ''' notes, and an empty file otherwise. The result and the elapsed time are shown in TreeView.
    ''' </summary>
    Private Sub GerarArquivoAcode()
        Try
            ' Each failed check only marks its field on ErrorProvider, so every invalid field is
            ' flagged before the single check below decides whether to stop.
            If Not IsDate(txt_DtInicial.Text) Then Call Provider_Erro(ErrorProvider, txt_DtInicial, "Data inicial é obrigatória.")
            If Not IsDate(txt_DtFinal.Text) Then Call Provider_Erro(ErrorProvider, txt_DtFinal, "Data final é obrigatória.")
            If IsNumeric(txt_Empresa.Text) = False Then Call Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
            If IsNumeric(txt_Filial.Text) = False Then Call Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")
            If String.IsNullOrWhiteSpace(txt_Caminho_Arquivo.Text) AndAlso Not System.IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then Call Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do Arquivo é Obrigatório.")

            If Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem campos que ainda não foram válidados. Favor corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Call Seta_Foco_Erro(ErrorProvider, Me)
                ' The exit happens inside the Try, so the Finally block still calls Loading_Fim
                ' even though Loading_Inicia has not run yet.
                Exit Sub
            End If

            Call Loading_Inicia()

            Dim sw As New Stopwatch
            sw.Start()

            Dim filtro As New Mivorio.Empresarial.Dominio.ObjetosDeValor.FiltrosAcode

            ' Dates are parsed with the pt-BR culture, so a text like 05/03 is read day first
            ' whatever the machine's culture is.
            filtro.DataInicial = Date.Parse(txt_DtInicial.Text, New Globalization.CultureInfo("pt-BR"))
            filtro.DataFinal = Date.Parse(txt_DtFinal.Text, New Globalization.CultureInfo("pt-BR"))
            filtro.CodigoEmpresa = CInt(txt_Empresa.Text)
            filtro.CodigoFilial = CInt(txt_Filial.Text)

            Dim _acodeSvc = New Mivorio.Empresarial.Servico.Acode()
            Dim resultado As String

            Dim nfsFat = _acodeSvc.BuscarVendasFaturadas(filtro)
            ' The other invoiced notes are appended to the list returned by the first call, so
            ' both sources go to the file generator as one list.
            nfsFat.AddRange(_acodeSvc.BuscarOutrasNotasFaturadas(filtro))

            Dim _efSvc = New Mivorio.Empresarial.Servico.EmpresaFilial(Funcoes.GetConnectionString)
            ' The branch description is passed to both file generators below.
            Dim emp = _efSvc.BuscarDescricaoFilial(filtro.CodigoFilial)

            If nfsFat IsNot Nothing AndAlso nfsFat.Count > 0 Then
                resultado = _acodeSvc.GerarArquivoComNotas(txt_Caminho_Arquivo.Text, nfsFat, emp.dsFilial)
            Else
                ' With no notes in the period, an empty file is still produced, and the final date
                ' of the period is passed to it.
                resultado = _acodeSvc.GerarArquivoVazio(txt_Caminho_Arquivo.Text, emp.dsFilial, filtro.DataFinal)
            End If

            sw.Stop()

            TreeView.Nodes.Clear()

            If resultado.Count > 0 Then
                TreeView.Nodes.Add($"Arquivos Gerados: {String.Join(", ", resultado)}")
            End If

            ' Only the minutes and seconds parts of the elapsed time are shown, and an "s" is
            ' added when a value is 2 or more. For example, 1 minute 5 seconds reads "1 minuto e 5
            ' segundos", and 0 reads "0 minuto".
            TreeView.Nodes.Add($"Tempo decorrido: {sw.Elapsed.Minutes} minuto{IIf(sw.Elapsed.Minutes >= 2, "s", "")} e {sw.Elapsed.Seconds} segundo{IIf(sw.Elapsed.Seconds >= 2, "s", "")}")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
        Catch ex As Exception
            Call Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {System.Reflection.MethodInfo.GetCurrentMethod().Name}", Me.Name)
        Finally
            Call Loading_Fim()
        End Try
    End Sub

#End Region

#Region "Exportações do Menu Geral de Exportações"

    Private Sub frm_Exportar_Outros_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' The form closes on the Cd_Sair key only when Shift is not held. btn_Sair_Click sends
            ' this same key, so both ways of leaving go through here.
            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_Outros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is passed to Enter_Tab.
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_Outros_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call Carrega_Imagens()
            Call Carrega_Configuracoes_Formulario(Me)
            txt_Caminho_Arquivo.Text = "C:\Exp"
            ' Company and branch start from Codigo_Empresa and Codigo_Filial.
            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial
            ' The lookup condition is built by concatenating the field text, so it is only built
            ' when the code is numeric. The branch description needs both codes to be numeric,
            ' because the branch is looked up within the company.
            If IsNumeric(txt_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")
                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If

            ' The period text from the main form is split by position: characters 1 to 10 go to
            ' the initial date, and the text from character 14 goes to the final date. This fits
            ' two ten-character dates separated by three characters.
            txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)
            ' Creates the repository that is kept in _iSimpRepositorio for use after Load.
            _iSimpRepositorio = New IsimpRepositorio(Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia())

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Carrega_Imagens()
        Try
            bar_Menu.ImageList = img_Menus
            ' The numbers are positions in img_Menus, so reordering that image list changes these
            ' buttons' icons.
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' The combo's selected index picks the export. Cases are matched by value, so case 25 placed
    ''' between 16 and 17 works like any other case. Exports 0, 1, 24 and 25 also read the checked
    ''' items in ckd_Opcoes.
    ''' </summary>
    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click

        TreeView.Nodes.Clear()

        Select Case cmb_TipoArquivo.SelectedIndex
            Case 0
                ' Both options may be checked, and each checked one runs its generator in item
                ' order.
                For I = 0 To ckd_Opcoes.Items.Count - 1
                    If ckd_Opcoes.GetItemChecked(I) = True Then
                        If I = 0 Then
                            Call Gerar_Arquivo_Estoque_Pegasus()
                        ElseIf I = 1 Then
                            Call Gerar_Arquivo_Estoque_Movimentacao_Pegasus()
                        End If
                    End If
                Next
            Case 1
                For I = 0 To ckd_Opcoes.Items.Count - 1
                    If ckd_Opcoes.GetItemChecked(I) = True Then
                        If I = 0 Then
                            Call Gerar_Arquivo_Farmacia_Caltavex()
                        End If
                    End If
                Next
            Case 2
                Call Gerar_Arquivo_ClaCereais()
            Case 3
                Call Gerar_Arquivo_Precos()
            Case 4
                Call Gerar_Arquivo_Balanca_Filizola()
            Case 5
                Call Gerar_Arquivo_ISimp()
            Case 6
                Call Gerar_Arquivo_SCANC()
            Case 7
                Call Gerar_Arquivo_Mapas_PF()
            Case 8
                Call Gerar_Arquivo_Clientes()
            Case 9
                Call Gerar_Arquivo_Produtos()
            Case 10
                Call Gerar_Arquivo_Entidades_NFE()
            Case 11
                Call Gerar_Arquivo_Basf()
            Case 12
                Call Gerar_Arquivo_Genexis()
            Case 13
                Call Gerar_Arquivo_Toledo_Prix()
            Case 14
                Call Gerar_Tabela_Precos()
            Case 15
                Call Gerar_Inventario()
            Case 16
                Call Gerar_Arquivo_Michelin()
            Case 25
                For I = 0 To ckd_Opcoes.Items.Count - 1
                    If ckd_Opcoes.GetItemChecked(I) = True Then
                        ' Every checked item runs MichelinV2, and the item's position is passed to
                        ' it.
                        Call Gerar_Arquivo_MichelinV2(I)
                    End If
                Next
            Case 17
                Call Gerar_BLUELYNX_DOWNLOAD_MOBILE()
            Case 18
                Call Gerar_Estoque_Diario_BASF()
            Case 19
                Call Gerar_Livro_Razao_Auxiliar_ECD()
            Case 20
                Call Gerar_Arquivos_Bayer()
            Case 21
                Call GerarArquivoSicca()
            Case 22
                Call GerarArquivoSiga()
            Case 23
                Call GerarArquivoAcode()
            Case 24
                ' The first option calls gerarDadosDow with True and the second with False. Both
                ' can run in one click.
                For I = 0 To ckd_Opcoes.Items.Count - 1
                    If ckd_Opcoes.GetItemChecked(I) = True Then
                        If I = 0 Then
                            Call gerarDadosDow(True)
                        ElseIf I = 1 Then
                            Call gerarDadosDow(False)
                        End If
                    End If
                Next
            Case 26
                Call GerarArquivoSiproquim()
            Case 27
                Call GerarArquivoSicofa()
            Case 28
                Call GerarArquivoFER()
            Case 29
                Call GerarArquivoDPCA()
        End Select

        ' Nodes whose text starts with the 16-character prefix "Arquivo Gerado: " are highlighted
        ' as generated-file lines. The generators add these nodes while running.
        For i = 0 To TreeView.Nodes.Count - 1
            If Mid(TreeView.Nodes(i).Text, 1, 16) = "Arquivo Gerado: " Then TreeView.Nodes(i).BackColor = Color.Lavender
        Next

    End Sub

    Private Sub TreeView_DoubleClick(sender As Object, e As EventArgs) Handles TreeView.DoubleClick
        ' For index 22 the node text holds a list of generated files. A file is opened only when
        ' the text after the prefix holds a single path, meaning it contains no comma.
        If cmb_TipoArquivo.SelectedIndex = 22 Then
            If Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 18) = "Arquivos Gerados: " Then
                Dim arq As String = Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivos Gerados: ")(1)
                If Not arq.Contains(",") Then Process.Start(arq)
            End If
        Else
            If Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
                Dim arq As String
                ' The text after the prefix is taken as the path, and Process.Start opens it with
                ' the program associated with the file type.
                arq = Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")(1)
                Process.Start(arq)
            End If
        End If
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' Presses the configured exit key, so closing follows the same path as the KeyDown
            ' handler.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' The typed character is replaced by the character whose code Numeros returns for the
        ' typed character's code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            ' An empty date is flagged without cancelling, so focus can still leave the field. The
            ' flag is caught later by the check before generating.
            If txt_DtInicial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")
                Exit Sub
            End If
            If Trim(txt_DtInicial.Text) <> "" Then
                ' An invalid format cancels validation, which keeps focus in the field.
                If Format_Data(txt_DtInicial, txt_DtInicial.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' A valid initial date is copied into the final date when the final one is not
                    ' yet a date. This gives a one-day period by default.
                    If IsDate(txt_DtFinal.Text) = False Then txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                ' Reached only when the text is whitespace. In that case the final date is cleared
                ' as well.
                txt_DtFinal.Text = ""
            End If
            ' For index 16 the period is always a single day. The final date is forced to match,
            ' and the reseller validation is run again with this form as sender.
            If cmb_TipoArquivo.SelectedIndex = 16 Then 'Gerar Arquivo - Michelin
                txt_DtFinal.Text = txt_DtInicial.Text
                txt_Cod_Revenda_Validating(Me, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If txt_DtFinal.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")
                Exit Sub
            End If
            If Trim(txt_DtFinal.Text) <> "" Then
                ' Mirrors the initial date: an invalid format keeps focus here, and a valid final
                ' date fills an initial date that is not yet a date.
                If Format_Data(txt_DtFinal, txt_DtFinal.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    If IsDate(txt_DtInicial.Text) = False Then txt_DtInicial.Text = txt_DtFinal.Text
                End If
            Else
                ' Reached only when the text is whitespace. Here the field clears itself.
                txt_DtFinal.Text = ""
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            ' The search key opens the company search, just as clicking btn_Empresa does.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Empresa_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
