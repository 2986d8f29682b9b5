' Prepares and runs the RPS export screen. On load it fills the company and branch from the
' session and picks the export folder. It reads the branch's municipality code and NFS-e module,
' and these choose which situation and nature-of-operation lists the combos show and whether the
' grouping panel appears. On Executar, the form checks its fields and builds a FiltrosGerarNFSe
' from them. That filter goes to the export class for the branch's municipality, which writes the
' file. Cod_Rais_Municipio is set during load and later decides which export runs, so the load
' must finish before an export can work.
Imports Mivorio.Empresarial.Negocios.Classes.Miscelanea.Exportacao
Imports System.ComponentModel

Partial Public Class frm_Exportar_RPS
    Inherits System.Windows.Forms.Form

#Region " Rotina de Carregamento "
    ''' <summary>
    ''' Does all setup in one Try, so any failure goes to Trata_Erros and skips the remaining steps.
    ''' Later steps depend on earlier ones: the module and municipality lookups need txt_Empresa and
    ''' txt_Filial filled first.
    ''' </summary>
    Private Sub frm_Exportar_RPS_Load(sender As System.Object,
                                      e As System.EventArgs) Handles MyBase.Load
        Try
            Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Me.txt_Empresa.Text = Codigo_Empresa
            Me.txt_Filial.Text = Codigo_Filial

            Dim ds_Tabelas_Sistema As New DataSet

            ' Only the first row of the first table is read. If no configuration row exists,
            ' Ds_Caminho_Arquivo_RPS keeps its current value, and the blank check below then
            ' supplies the default folder.
            ds_Tabelas_Sistema = Get_Configuracoes_Padrao_Sistema()

            If ds_Tabelas_Sistema.Tables.Count > 0 Then
                If ds_Tabelas_Sistema.Tables(0).Rows.Count > 0 Then
                    Ds_Caminho_Arquivo_RPS = ds_Tabelas_Sistema.Tables(0).Rows(0).Item("DS_CAMINHO_EXPORTAR_NFSE").ToString()
                End If
            End If

            Dim Rs As New ADODB.Recordset

            Rs.ActiveConnection = CnBanco
            ' Client-side cursor (adUseClient), so RecordCount holds the real row count that the
            ' check below relies on.
            Rs.CursorLocation = 3
            Dim Sql As String
            Sql = String.Format("SELECT DS_CIDADE, DS_UF from TBL_EMPRESAS_FILIAIS
                            JOIN TBL_ENTIDADES on TBL_EMPRESAS_FILIAIS.CD_ENTIDADE = TBL_ENTIDADES.CD_ENTIDADE
                            JOIN TBL_ENDERECO_CIDADES on TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE
                            WHERE TBL_EMPRESAS_FILIAIS.CD_FILIAL = {0} ", Codigo_Filial)
            ' Opens with cursor type 2 and lock type 1 (read-only), using the connection set
            ' above.
            Rs.Open(Sql, , 2, 1)

            Sql = String.Empty

            ' Both are reset first so the grouping option stays hidden and unchecked unless the
            ' branch's city matches below.
            pnlAgrupar.Visible = False
            ckAgrupamento.Checked = False

            If Rs.RecordCount > 0 Then
                ' Accents are stripped and the text upper-cased and trimmed before comparing, so a
                ' city stored with an accent or in lower case still matches "CHAPECO"/"SC".
                If RemoveAcentosECaracteresEspeciais(Rs.Fields("DS_CIDADE").Value).ToUpper.Trim = "CHAPECO" And RemoveAcentosECaracteresEspeciais(Rs.Fields("DS_UF").Value).ToUpper.Trim = "SC" Then
                    pnlAgrupar.Visible = True
                End If
            End If

            Rs.Close()
            Rs = Nothing

            ' A blank or whitespace-only configured path falls back to C:\Exp\, so the folder box
            ' is never left empty.
            If Trim(Ds_Caminho_Arquivo_RPS) = "" Then
                Me.txt_Caminho_Arquivo.Text = "C:\Exp\"
            Else
                Me.txt_Caminho_Arquivo.Text = Ds_Caminho_Arquivo_RPS
            End If

            ' The descriptions are looked up only when the codes are numeric, because they are
            ' concatenated straight into the lookup conditions. The branch lookup is nested
            ' because its condition also uses the company code.
            If IsNumeric(Me.txt_Empresa.Text) Then
                Me.lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Me.txt_Empresa.Text, "")
                If IsNumeric(Me.txt_Filial.Text) Then
                    Me.lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Me.txt_Filial.Text & " AND CD_EMPRESA = " & Me.txt_Empresa.Text, "")
                End If
            End If


            st_Status.Text = "Aguarde... Buscando Módulo NFS-e."
            Application.DoEvents()

            ' This code is kept in a shared variable. It decides the combo contents here and, in
            ' Gerar_Arquivo_RPS, which municipality's export class runs.
            Cod_Rais_Municipio = Busca_Campo_Tabela("", "CD_RAIS_FILIAL", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA  = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "")

            Ds_Software_NFSE = Busca_Campo_Tabela(Me.Name, "DS_SOFTWARE_NFSE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Me.txt_Filial.Text & " AND CD_EMPRESA = " & Me.txt_Empresa.Text, "")

            ' For PUBLICA the combos keep their existing items and nature-of-operation is enabled.
            ' SIGISS swaps in its own situation codes. Every other module disables
            ' nature-of-operation unless the municipality branches below change that.
            Select Case Ds_Software_NFSE
                Case "PUBLICA"
                    Me.lab_Natureza_Operacao.Enabled = True
                    Me.cmb_Natureza_Operacao.Enabled = True

                Case "SIGISS"
                    Me.cmb_Situacao_RPS.Items.Clear()
                    Me.cmb_Situacao_RPS.Items.Add("T - Tributada")
                    Me.cmb_Situacao_RPS.Items.Add("R - Retida")
                    Me.cmb_Situacao_RPS.Items.Add("C - Cancelada")
                    Me.cmb_Situacao_RPS.Items.Add("I - Isenta")
                    Me.cmb_Situacao_RPS.Items.Add("N - Retido Fora")
                    Me.cmb_Situacao_RPS.Items.Add("U - Imune")
                    Me.lab_Natureza_Operacao.Enabled = False
                    Me.cmb_Natureza_Operacao.Enabled = False

                Case Else

                    Me.lab_Natureza_Operacao.Enabled = False
                    Me.cmb_Natureza_Operacao.Enabled = False

                    ' For this code both combos are refilled with São Paulo wording and the layout
                    ' panel is shown. Nature-of-operation is filled but stays disabled. Index 0 is
                    ' selected so neither combo starts empty.
                    If Cod_Rais_Municipio = "3550308" Then
                        Me.cmb_Situacao_RPS.Items.Clear()
                        Me.cmb_Situacao_RPS.Items.Add("T - Tributado em São Paulo")
                        Me.cmb_Situacao_RPS.Items.Add("F - Tributado Fora de São Paulo")
                        Me.cmb_Situacao_RPS.Items.Add("A - Tributado em São Paulo, porém Isento")
                        Me.cmb_Situacao_RPS.Items.Add("B - Tributado Fora de São Paulo, porém Isento")
                        Me.cmb_Situacao_RPS.Items.Add("D - Tributado em São Paulo com isenção parcial")
                        Me.cmb_Situacao_RPS.Items.Add("M - Tributado em São Paulo, porém com indicação de imunidade subjetiva")
                        Me.cmb_Situacao_RPS.Items.Add("N - Tributado Fora de São Paulo, porém com indicação de imunidade subjetiva")
                        Me.cmb_Situacao_RPS.Items.Add("R - Tributado em São Paulo, porém com indicação de imunidade objetiva")
                        Me.cmb_Situacao_RPS.Items.Add("S - Tributado fora de São Paulo, porém com indicação de imunidade objetiva")
                        Me.cmb_Situacao_RPS.Items.Add("X - Tributado em São Paulo, porém Exigibilidade Suspensa")
                        Me.cmb_Situacao_RPS.Items.Add("V - Tributado Fora de São Paulo, porém Exigibilidade Suspensa")

                        Me.cmb_Natureza_Operacao.Items.Clear()
                        Me.cmb_Natureza_Operacao.Items.Add("1 - Tributado em São Paulo")
                        Me.cmb_Natureza_Operacao.Items.Add("2 - Tributado Fora de São Paulo")
                        Me.cmb_Natureza_Operacao.Items.Add("3 - Tributado em São Paulo (Isento)")
                        Me.cmb_Natureza_Operacao.Items.Add("4 – Tributado Fora de São Paulo (Isento)")
                        Me.cmb_Natureza_Operacao.Items.Add("5 - Tributado em São Paulo (Isenção Parcial)")
                        Me.cmb_Natureza_Operacao.Items.Add("6 - Tributado em São Paulo (Imunidade Subjetiva)")
                        Me.cmb_Natureza_Operacao.Items.Add("7 - Tributado Fora de São Paulo (Imunidade Subjetiva)")
                        Me.cmb_Natureza_Operacao.Items.Add("8 - Tributado em São Paulo (Imunidade Objetiva)")
                        Me.cmb_Natureza_Operacao.Items.Add("9 - Tributado fora de São Paulo (Imunidade Objetiva)")
                        Me.cmb_Natureza_Operacao.Items.Add("10 - Tributado em São Paulo (Exigibilidade Suspensa)")
                        Me.cmb_Natureza_Operacao.Items.Add("11 - Tributado Fora de São Paulo (Exigibilidade Suspensa)")
                        Me.cmb_Natureza_Operacao.Items.Add("12 - Exportação de Serviços")
                        Me.lab_Natureza_Operacao.Enabled = False
                        Me.cmb_Natureza_Operacao.Enabled = False
                        cmb_Natureza_Operacao.SelectedIndex = 0
                        cmb_Situacao_RPS.SelectedIndex = 0
                        Me.pnlLayout.Visible = True
                    ElseIf Cod_Rais_Municipio = "3304557" Then
                        Me.cmb_Situacao_RPS.Items.Clear()
                        Me.cmb_Natureza_Operacao.Items.Clear()

                        Me.cmb_Situacao_RPS.Items.Add("01 - Tributação no Município")
                        Me.cmb_Situacao_RPS.Items.Add("02 - Tributação Fora do Município")
                        Me.cmb_Situacao_RPS.Items.Add("03 - Operação Isenta")
                        Me.cmb_Situacao_RPS.Items.Add("04 - Operação Imune")
                        Me.cmb_Situacao_RPS.Items.Add("05 - Operação Suspensa por Decisão Judicial")
                        Me.cmb_Situacao_RPS.Items.Add("06 - Operação Suspensa por Decisão Administrativa")

                        Me.cmb_Natureza_Operacao.Items.Add("1 - Tributação no Município")
                        Me.cmb_Natureza_Operacao.Items.Add("2 - Tributação Fora do Município")
                        Me.cmb_Natureza_Operacao.Items.Add("3 - Operação Isenta")
                        Me.cmb_Natureza_Operacao.Items.Add("4 - Operação Imune")
                        Me.cmb_Natureza_Operacao.Items.Add("5 - Operação Suspensa por Decisão Judicial")
                        Me.cmb_Natureza_Operacao.Items.Add("6 - Operação Suspensa por Decisão Administrativa")

                        Me.lab_Natureza_Operacao.Enabled = True
                        Me.cmb_Natureza_Operacao.Enabled = True
                        cmb_Natureza_Operacao.SelectedIndex = 0
                        cmb_Situacao_RPS.SelectedIndex = 0
                    End If
            End Select

            ' The main form's period text is expected to hold the start date in its first ten
            ' characters and the end date from character 14 on, with three separator characters
            ' between them.
            Me.txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
            Me.txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)

            Nr_Ambiente_NFSE = Ambiente_NFSE()
        Catch ex As Exception
            ' The message carries the method name so the handler can report where loading stopped.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Image indexes refer to positions in img_Menus. A failure is shown in a message box and
    ''' swallowed, so the rest of the load still runs.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Me.bar_Menu.ImageList = img_Menus
            Me.btn_Ajuda.Image = img_Menus.Images(7)
            Me.btn_Executar.Image = img_Menus.Images(20)
            Me.btn_Sair.Image = img_Menus.Images(9)
        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a query on SEL_NFSE_FATURAMENTO that sums every value column per document, taker and
    ''' rate combination, so several billing lines of one document come back as one row. Filtro is
    ''' inserted after WHERE, so callers must pass a non-empty condition.
    ''' </summary>
    Private Function CarregarConsultaConam(Filtro As String) As String
        Return String.Format("SELECT CD_LANCAMENTO, INSCRICAOMUNICIPAL_EMPRESA, CNPJ_EMPRESA, REGIMEESPECIALTRIBUTACAO, OPTANTESIMPLESNACIONAL,
                     ALIQUOTA, NR_DOCUMENTO, SERIE, DATAEMISSAO, ITEMLISTASERVICO, NR_TIPO_TRIBUTACAO_PRESTADOR,
                     UF_TOMADOR, CNPJ_TOMADOR, RAZAOSOCIAL_TOMADOR, ENDERECO_TOMADOR, NUMERO_TOMADOR,
                     COMPLEMENTO_TOMADOR, BAIRRO_TOMADOR, CIDADETOMADOR, UF_TOMADOR, CEP_TOMADOR, Situacao_Tributaria_ISS,
                     TELEFONE_TOMADOR, INSCRICAOMUNICIPAL_TOMADOR, EMAIL_TOMADOR,     
                     ALIQUOTA, ALIRRF, ALPIS, ALCOFINS, ALCSLL, ALINSS,
                     SUM(VALORSERVICOS) AS VALORSERVICOS,
                     SUM(OUTRASRETENCOES) AS OUTRASRETENCOES,
                     SUM(VALORDEDUCOES) AS VALORDEDUCOES,
                     SUM(VALORPISRETIDO) AS VALORPISRETIDO,
                     SUM(VALORCOFINSRETIDO) AS VALORCOFINSRETIDO,
                     SUM(VALORINSSRETIDO) AS VALORINSSRETIDO,
                     SUM(VALORIR) AS VALORIR,
                     SUM(VALORCSLLRETIDO) AS VALORCSLLRETIDO,
                     SUM(ISSRETIDO) AS ISSRETIDO,
                     SUM(VALORISS) AS VALORISS,
                     SUM(BASECALCULO) AS BASECALCULO,
                     SUM(VALOR_TOTAL) AS VALOR_TOTAL,
                     SUM(VALORISSRETIDO) AS VALORISSRETIDO,
                     SUM(DESCONTOCONDICIONADO) AS DESCONTOCONDICIONADO,
                     SUM(DESCONTOINCONDICIONADO) AS DESCONTOINCONDICIONADO
               FROM DBO.SEL_NFSE_FATURAMENTO 
               WHERE {0}
               GROUP BY CD_LANCAMENTO, INSCRICAOMUNICIPAL_EMPRESA, CNPJ_EMPRESA, REGIMEESPECIALTRIBUTACAO, OPTANTESIMPLESNACIONAL,
                     ALIQUOTA, NR_DOCUMENTO, SERIE, DATAEMISSAO, ITEMLISTASERVICO, NR_TIPO_TRIBUTACAO_PRESTADOR,
                     UF_TOMADOR, CNPJ_TOMADOR, RAZAOSOCIAL_TOMADOR, ENDERECO_TOMADOR, NUMERO_TOMADOR,
                     COMPLEMENTO_TOMADOR, BAIRRO_TOMADOR, CIDADETOMADOR, UF_TOMADOR, CEP_TOMADOR,Situacao_Tributaria_ISS,
                     TELEFONE_TOMADOR, INSCRICAOMUNICIPAL_TOMADOR, EMAIL_TOMADOR,     
                     ALIQUOTA, ALIRRF, ALPIS, ALCOFINS, ALCSLL, ALINSS ", Filtro)
    End Function

    ''' <summary>
    ''' Returns through the ByRef arguments the earliest and latest issue dates matching Filtro,
    ''' formatted dd/MM/yyyy. On error the failure goes to Trata_Erros and the arguments keep
    ''' whatever they held.
    ''' </summary>
    Private Sub CarregarDataEmissaoInicialFinal(Filtro As Object, ByRef DataInicial As Object, ByRef DataFinal As Object)
        Dim Rs As New ADODB.Recordset
        Try
            Rs.ActiveConnection = CnBanco
            Rs.CursorLocation = 3
            Rs.Open(String.Format("SELECT MIN(DATAEMISSAO) AS DATA_INICIAL, MAX(DATAEMISSAO) AS DATA_FINAL FROM DBO.SEL_NFSE_FATURAMENTO WHERE {0}", Filtro), , 2, 1)

            ' MIN and MAX over no matching rows still return one row with nulls. The DBNull test
            ' leaves the callers' values unchanged in that case instead of failing in CDate.
            If Rs.RecordCount > 0 AndAlso Not IsDBNull(Rs.Fields("DATA_INICIAL").Value) Then
                DataInicial = Format(CDate(Rs.Fields("DATA_INICIAL").Value), "dd/MM/yyyy")
                DataFinal = Format(CDate(Rs.Fields("DATA_FINAL").Value), "dd/MM/yyyy")
            End If

            Return
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        Finally
            ' Runs on success and on error, so the recordset is closed only if Open got far enough
            ' to open it.
            If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rs.Close()
            End If

            Rs = Nothing
        End Try
    End Sub

#End Region

#Region "Rotinas de Exportação"

    ''' <summary>
    ''' Only delegates, so all checking and error handling live in Gerar_Arquivo_RPS.
    ''' </summary>
    Private Sub btn_Executar_Click(sender As System.Object,
                                   e As System.EventArgs) Handles btn_Executar.Click
        Gerar_Arquivo_RPS()
    End Sub

    ''' <summary>
    ''' Checks the period, company, branch and folder, then writes the RPS file of the branch's
    ''' municipality (its IBGE code, read at load): Rio de Janeiro and Franco da Rocha, through
    ''' their export classes, which list the file in the TreeView.
    ''' </summary>
    Private Sub Gerar_Arquivo_RPS()
        Try
            ' The fields sit in panels of a flow panel, deeper than Verifica_ErrorProvider looks, so
            ' these checks are counted here too.
            Dim X_Erro As Boolean = False

            ' Each check marks its field in the ErrorProvider and keeps going, so every invalid
            ' field is flagged in one pass rather than only the first.
            If Not IsDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.") : X_Erro = True
            End If

            If Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.") : X_Erro = True
            End If

            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.") : X_Erro = True
            End If

            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.") : X_Erro = True
            End If

            If Trim(txt_Caminho_Arquivo.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "O Caminho do Arquivo é Obrigatório.") : X_Erro = True
            End If

            ' Either a local failure or an error already registered elsewhere on the form stops
            ' the export. The focus moves to a flagged field.
            If X_Erro OrElse Verifica_ErrorProvider(Me, ErrorProvider) Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Seta_Foco_Erro(ErrorProvider, Me)
                Exit Sub
            End If

            ' Creates the folder, including any missing parents, so the export classes can write
            ' into a path typed by hand.
            If Not IO.Directory.Exists(txt_Caminho_Arquivo.Text) Then IO.Directory.CreateDirectory(txt_Caminho_Arquivo.Text)

            ' The tree is cleared before generation so it lists only the files from this run.
            TreeView.Nodes.Clear()
            st_Status.Text = "Aguarde... Gerando Arquivo RPS."
            Application.DoEvents()

            ' Only these two codes have an export. Any other municipality, including those that
            ' got special combos at load, ends here with a warning and no "Pronto" status.
            Select Case Cod_Rais_Municipio
                Case "3304557" ' Rio de Janeiro - RJ
                    GerarNFSeRioDeJaneiro()
                Case "3516408" ' Franco da Rocha - SP
                    GerarNFSeFrancoDaRocha()
                Case Else
                    MsgBox("Layout do Arquivo RPS não disponível para o Município da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
            End Select

            st_Status.Text = "Pronto."
            MsgBox("Arquivo RPS Gerado com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form fields into a FiltrosGerarNFSe and hands it to the Franco da Rocha exporter.
    ''' The situation combo is not passed for this layout. CInt on company and branch relies on the
    ''' numeric checks done by Gerar_Arquivo_RPS first.
    ''' </summary>
    Private Sub GerarNFSeFrancoDaRocha()
        Dim filtros As New FiltrosGerarNFSe()
        filtros.CaminhoArquivo = txt_Caminho_Arquivo.Text
        filtros.CodigoEmpresa = CInt(txt_Empresa.Text)
        filtros.CodigoFilial = CInt(txt_Filial.Text)
        filtros.DataInicial = CDate(txt_DtInicial.Text)
        filtros.DataFinal = CDate(txt_DtFinal.Text)
        ' Blank or non-numeric document range and series become 0 instead of raising a conversion
        ' error.
        filtros.DocumentoInicial = CInt(If(IsNumeric(txt_NrDocumento_Inicial.Text), txt_NrDocumento_Inicial.Text, 0))
        filtros.DocumentoFinal = CInt(If(IsNumeric(txt_NrDocumento_Final.Text), txt_NrDocumento_Final.Text, 0))
        filtros.SerieNotaFiscal = CInt(If(IsNumeric(txt_SerieNF.Text), txt_SerieNF.Text, 0))

        Dim ExportacaoNFSe As ExportacaoNFSEFrancoDaRocha = New ExportacaoNFSEFrancoDaRocha(filtros)
        ExportacaoNFSe.GerarArquivo()
    End Sub

    ''' <summary>
    ''' Builds the same filter as the Franco da Rocha routine. The Rio exporter also receives the
    ''' two-character situation code.
    ''' </summary>
    Private Sub GerarNFSeRioDeJaneiro()
        Dim filtros As New FiltrosGerarNFSe()
        filtros.CaminhoArquivo = txt_Caminho_Arquivo.Text
        filtros.CodigoEmpresa = CInt(txt_Empresa.Text)
        filtros.CodigoFilial = CInt(txt_Filial.Text)
        filtros.DataInicial = CDate(txt_DtInicial.Text)
        filtros.DataFinal = CDate(txt_DtFinal.Text)
        filtros.DocumentoInicial = CInt(If(IsNumeric(txt_NrDocumento_Inicial.Text), txt_NrDocumento_Inicial.Text, 0))
        filtros.DocumentoFinal = CInt(If(IsNumeric(txt_NrDocumento_Final.Text), txt_NrDocumento_Final.Text, 0))
        filtros.SerieNotaFiscal = CInt(If(IsNumeric(txt_SerieNF.Text), txt_SerieNF.Text, 0))

        ' Mid takes the first two characters of the selected situation text, which are the
        ' two-digit codes loaded for this municipality.
        Dim exportacaoNFSe As ExportacaoNfseRioDeJaneiro = New ExportacaoNfseRioDeJaneiro(filtros, Mid(cmb_Situacao_RPS.Text, 1, 2))
        exportacaoNFSe.GerarArquivo()
    End Sub

#End Region

End Class
