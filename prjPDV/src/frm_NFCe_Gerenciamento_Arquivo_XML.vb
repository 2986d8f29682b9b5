' Searches issued NFC-e documents, copies the matches into a temporary table kept per user,
' rebuilds any missing signed XML, and writes XML and/or DANFE PDF files for the rows the user
' ticks into a chosen folder. Localizar builds the filter, replaces the user's rows in
' TMP_NFE_DISTRIBUICAO, calls Regerar_XML to fill rows whose IM_XML is null, and then Carrega_Grid
' binds the table to the grid. Gerar_Arquivos writes the grid's X_GERAR ticks back, reloads only
' the ticked rows, generates files row by row, and copies the results out of NFe\Distribuicao.
' Ds_Pesquisa, Bs_Pesquisa and Dt_Adapter are shared by these steps, and every table statement is
' limited to Codigo_Usuario, so Localizar must run before files can be generated.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports nMivorio_NFe
Imports prj_PDV.frm_Principal
Imports Mivorio.Empresarial.Entities.DadosConexao
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml

Public Class frm_NFCe_Gerenciamento_Arquivo_XML
    ''' <summary>
    ''' Filled by Get_Permissao_Usuario when the form loads.
    ''' </summary>
    Dim TbPermissoes As New Recordset
    ''' <summary>
    ''' Ds_Pesquisa and Bs_Pesquisa live as long as the form and are reused on every reload;
    ''' Carrega_Grid clears the data set and rebinds the source each time.
    ''' </summary>
    Dim Ds_Pesquisa As New DataSet
    Dim Bs_Pesquisa As New BindingSource
    ''' <summary>
    ''' Rebuilt on each Carrega_Grid call, so it always holds the most recent grid query.
    ''' </summary>
    Dim Dt_Adapter As OleDbDataAdapter

    ''' <summary>
    ''' Takes the button icons from the main form's shared image list by fixed index. If an index is
    ''' missing, an exception is raised, the error is reported, and the buttons after it get no
    ''' image.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Me.nav_Bar.ImageList = frm_Principal.img_Menus
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            Me.btn_Executar.Image = frm_Principal.img_Menus.Images(20)
            Me.btn_Todos.Image = frm_Principal.img_Menus.Images(58)
            Me.btn_Nenhum.Image = frm_Principal.img_Menus.Images(17)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "Localização / Seleção"

    Private Sub Localizar()
        Try

            frm_Principal.st_Status.Text = "Aguarde... Gerando Filtros."
            Application.DoEvents()

            Dim ls_Filtro As String = ""
            ' The base filter admits only NFCE rows with a positive PDV and coupon number and a
            ' return status of 100 or 101. These are the only two statuses that Regerar_XML and
            ' Gerar_Arquivos act on.
            ls_Filtro = "(DS_ESPECIE_NF = 'NFCE') AND (CD_PDV > 0) AND (NR_CUPOM_FISCAL > 0) AND (CD_STATUS_NFE_RETORNO = 100 OR CD_STATUS_NFE_RETORNO = 101)"

            ' The date filter applies only when both the initial and the final dates are valid,
            ' so the CType conversions below always receive valid dates. The bounds cover whole days: 05/03 to 07/03 runs
            ' from 05/03 00:00:00.000 through 07/03 23:59:59.000.
            If IsDate(Me.txt_DtFinal.Text) AndAlso IsDate(Me.txt_DtInicial.Text) Then
                ls_Filtro = ls_Filtro & " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CType(Me.txt_DtInicial.Text, Date), "yyyy-MM-dd 00:00:00.000") & "', 102) AND CONVERT(DATETIME, '" & Format(CType(Me.txt_DtFinal.Text, Date), "yyyy-MM-dd 23:59:59.000") & "', 102))"
            End If

            ' The number range applies only when the final number is filled in. Val turns a blank
            ' or non-numeric start into 0, so an empty initial field with a final of 150 gives
            ' BETWEEN 0 AND 150, and "12abc" counts as 12.
            If Trim(Me.txt_NrDocumento_Final.Text) <> "" Then
                ls_Filtro = ls_Filtro & " AND (NR_CUPOM_FISCAL BETWEEN " & Val(Me.txt_NrDocumento_Inicial.Text) & " AND " & Val(Me.txt_NrDocumento_Final.Text) & ")"
            End If

            ' The entity code is added only when it is numeric. txt_Entidade_Validating clears the
            ' name label for non-numeric text, and the filter here is then dropped.
            If IsNumeric(Me.txt_Entidade.Text) Then
                ls_Filtro = ls_Filtro & " AND (CD_CLIENTE  = " & Me.txt_Entidade.Text & ")"
            End If

            Call Loading_Inicia()

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Removes this user's earlier results first, so each search replaces the grid contents
            ' rather than adding to them. Other users' rows are left alone.
            CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DISTRIBUICAO WHERE CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Gerando Cupom de Venda."
            Application.DoEvents()

            ' Columns are mapped by position. CD_PDV goes to CD_LANCAMENTO, DS_ESPECIE_NF to
            ' DS_ORIGEM (so it holds "NFCE", which the later steps test), DT_CUPOM_FISCAL to
            ' DT_EMISSAO, NR_CUPOM_FISCAL to NR_DOCUMENTO, CD_CLIENTE to CD_ENTIDADE and
            ' VL_TOTAL_CUPOM to VL_TOTAL.
            CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DISTRIBUICAO " & _
                            "(CD_LANCAMENTO,     CD_USUARIO,         CD_FILIAL, CD_STATUS_NFE_RETORNO, DS_ORIGEM,     DS_STATUS_NFE_RETORNO, NR_CHAVE_NFE, CD_ENTIDADE, DS_ENTIDADE, DT_EMISSAO,      NR_DOCUMENTO,    NR_RECIBO_NFE, NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, VL_TOTAL,       IM_XML_CANCELAMENTO, IM_XML)" & _
                            "SELECT                                CD_PDV,        " & Codigo_Usuario & ", CD_FILIAL, CD_STATUS_NFE_RETORNO, DS_ESPECIE_NF, DS_STATUS_NFE_RETORNO, NR_CHAVE_NFE, CD_CLIENTE,  DS_CLIENTE,  DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_RECIBO_NFE, NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, VL_TOTAL_CUPOM, IM_XML_CANCELAMENTO, IM_XML " & _
                            "FROM   DBO.SEL_PDV_PESQUISA_NFCE " & _
                            "WHERE  (" & ls_Filtro & ")")

            ' Closes the indicator opened for the insert. Regerar_XML opens its own indicator only
            ' when some rows lack XML, and the next Loading_Fim closes that one.
            Call Loading_Fim()

            ' Must run after the insert and before Carrega_Grid, so the grid's SELECT * already
            ' includes any XML rebuilt here.
            Call Regerar_XML()

            Call Loading_Fim()

            Call Carrega_Grid()

            ' Stores the focused control's current text in txt_DescCampo. The Validating handlers
            ' compare against this value and skip their work when the text has not changed.
            If Me.ActiveControl IsNot Nothing Then
                txt_DescCampo = Me.ActiveControl.Text
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads this user's temporary rows for the current branch into the grid, newest document
    ''' number first. When Somente_Selecionados is true, only rows with X_GERAR = 1 are loaded;
    ''' Gerar_Arquivos uses this so that its loop sees only ticked rows.
    ''' </summary>
    Private Sub Carrega_Grid(Optional ByVal Somente_Selecionados As Boolean = False)

        Try

Inicio_Carrega_Grid:

            Dim ls_Filtro As String = ""
            Dim ls_Comando As String = ""

            ' CD_LANCAMENTO > 0 matches Localizar, which inserts only rows with a positive PDV
            ' code into that column. Codigo_Filial narrows the rows to the branch now in use.
            ls_Filtro = "(CD_FILIAL = " & Codigo_Filial & ") AND (CD_LANCAMENTO > 0) AND (CD_USUARIO = " & Codigo_Usuario & ")"

            If Somente_Selecionados Then
                ls_Filtro = ls_Filtro & " AND (X_GERAR = 1)"
            End If

            ls_Comando = "SELECT * FROM DBO.TMP_NFE_DISTRIBUICAO WHERE (" & ls_Filtro & ") ORDER BY NR_DOCUMENTO DESC"

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()

            Call Loading_Inicia()

            ' Emptying the data set before Fill keeps repeated reloads from stacking the same rows
            ' twice.
            Ds_Pesquisa.Clear()

            Dt_Adapter = New OleDbDataAdapter(ls_Comando, CnBanco.ConnectionString)
            ' The DataTable is named after the database table. The DataMember line below has to
            ' look it up by this exact name.
            Dt_Adapter.Fill(Ds_Pesquisa, "DBO.TMP_NFE_DISTRIBUICAO")

            Bs_Pesquisa.DataSource = Ds_Pesquisa
            Bs_Pesquisa.DataMember = Ds_Pesquisa.Tables("DBO.TMP_NFE_DISTRIBUICAO").TableName

            Me.nav_Bar.BindingSource = Bs_Pesquisa
            Me.dgv_Pesquisa.DataSource = Bs_Pesquisa

            ' An empty result only raises a notice; the grid and navigator stay bound to the empty
            ' table.
            If Me.dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                Me.dgv_Pesquisa.Focus()
            End If

            Call Loading_Fim()

            ' Leaves the binding source on the first row. The Gerar_Arquivos loop starts at grid
            ' index 0 and advances Bs_Pesquisa once per pass, so both stay on the same row.
            Bs_Pesquisa.MoveFirst()

Final_Carrega_Grid:

            ls_Filtro = String.Empty
            ls_Comando = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds and stores XML for this user's temporary rows whose IM_XML is null. A status 100
    ''' row gets a signed document XML; a status 101 row gets that plus a signed cancellation XML.
    ''' Each file is stored only when Assinar returns a non-empty string.
    ''' </summary>
    Private Sub Regerar_XML()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando XML não Encontrados."
            Application.DoEvents()

            Dim rss_Dados As New Recordset
            Dim ls_Comando As String = ""

            With rss_Dados
                .ActiveConnection = CnBanco
                ' A client-side cursor gives a real RecordCount, which both the row check and the
                ' progress bar maximum depend on.
                .CursorLocation = CursorLocationEnum.adUseClient
                ls_Comando = "SELECT CD_ID, CD_LANCAMENTO, CD_STATUS_NFE_RETORNO, NR_CHAVE_NFE, DS_ORIGEM, IM_XML FROM DBO.TMP_NFE_DISTRIBUICAO WHERE CD_USUARIO = " & Codigo_Usuario & " AND IM_XML IS NULL ORDER BY CD_LANCAMENTO DESC"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rss_Dados, ls_Comando)
            End With

            ls_Comando = String.Empty

            If rss_Dados.RecordCount > 0 Then

                Me.ProgressBar.Value = 0
                Me.ProgressBar.Maximum = rss_Dados.RecordCount
                Me.ProgressBar.Visible = True

                '::-----------------------------------------------------------------------
                '::Gerando XML do Cupom e Cancelamento e disponibilizando na base de dados
                '::-----------------------------------------------------------------------
                Dim nfe As New nfe
                Dim ls_Arquivo As String = ""

                'Busca Certificado
                If Not CentralCertificadosServico.ObterUsoCentralCertificados = True AndAlso Trim(Ds_Nome_Certificado) = "" Then

                    Ds_Nome_Certificado = nfe.Busca_Nome_X509

                    ' With no certificate, nothing can be signed. The method returns before the
                    ' loading indicator opens, so every row's XML stays null.
                    If Trim(Ds_Nome_Certificado) = "" Then
                        rss_Dados.Close()
                        rss_Dados = Nothing
                        Exit Sub
                    End If
                End If

                Call Loading_Inicia()

                ' frm_Nome holds this form's name while the row loop runs and is cleared after it.
                frm_Nome = Me.Name

                Do While Not rss_Dados.EOF

                    ' ls_Arquivo is reset for each row. The value it holds after
                    ' XML_NFE_Faturamento names the files read next: for a value X, the signed
                    ' file is <app>\NFe\Validacao\X-nfe_sign.xml, and the cancellation file is
                    ' <app>\NFe\Canceladas\X-ped-can.xml.
                    ls_Arquivo = ""

                    If rss_Dados.Fields("DS_ORIGEM").Value = "NFCE" Then

                        If rss_Dados.Fields("CD_STATUS_NFE_RETORNO").Value = 100 Then

                            frm_Principal.st_Status.Text = "Aguarde... Reg. XML Lançamento NFV [" & rss_Dados.Fields("CD_LANCAMENTO").Value & "]."
                            Application.DoEvents()

                            'Gerando XML da NFe
                            Call nfe.XML_NFE_Faturamento(ls_Arquivo, rss_Dados.Fields("CD_LANCAMENTO").Value)

                            If nfe.Assinar(ls_Arquivo, "0", Ds_Nome_Certificado, "Validacao") <> "" Then
                                Call nfe.Grava_XML_DataBase(rss_Dados.Fields("CD_ID").Value, ls_Arquivo, My.Application.Info.DirectoryPath & "\NFe\Validacao\" & ls_Arquivo & "-nfe_sign.xml", 3)
                            End If

                        ElseIf rss_Dados.Fields("CD_STATUS_NFE_RETORNO").Value = 101 Then

                            frm_Principal.st_Status.Text = "Aguarde... Reg. XML Lançamento NFV [" & rss_Dados.Fields("CD_LANCAMENTO").Value & "]."
                            Application.DoEvents()

                            'Gerando XML da NFe
                            Call nfe.XML_NFE_Faturamento(ls_Arquivo, rss_Dados.Fields("CD_LANCAMENTO").Value)

                            If nfe.Assinar(ls_Arquivo, "0", Ds_Nome_Certificado, "Validacao") <> "" Then
                                Call nfe.Grava_XML_DataBase(rss_Dados.Fields("CD_ID").Value, ls_Arquivo, My.Application.Info.DirectoryPath & "\NFe\Validacao\" & ls_Arquivo & "-nfe_sign.xml", 3)
                            End If

                            frm_Principal.st_Status.Text = "Aguarde... Reg. XML Canc. Lançamento NFV [" & rss_Dados.Fields("CD_LANCAMENTO").Value & "]."
                            Application.DoEvents()

                            'Gerando XML de Cancelamento
                            Call nfe.XML_Cancelamento(ls_Arquivo, 1)

                            If nfe.Assinar(ls_Arquivo, "1", Ds_Nome_Certificado, "Canceladas") <> "" Then
                                Call nfe.Grava_XML_Cancelamento_Database(rss_Dados.Fields("CD_ID").Value, ls_Arquivo, My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ls_Arquivo & "-ped-can.xml", 3)
                            End If

                        End If
                    End If

                    ' The bar advances for every row, including rows that match neither branch, so
                    ' it ends exactly at RecordCount.
                    Me.ProgressBar.Value += 1

                    rss_Dados.MoveNext()

                Loop

                frm_Nome = String.Empty

            End If


            rss_Dados.Close()
            rss_Dados = Nothing

            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Generates output for the ticked grid rows. It first writes the grid's ticks back to the
    ''' table, then reloads only the ticked rows and asks for confirmation. For each row it produces
    ''' the XML and/or PDF chosen by ckXML and ckPDF, then copies the files from NFe\Distribuicao
    ''' into txt_Diretorio.
    ''' </summary>
    Private Sub Gerar_Arquivos()
        Try

Inicio_Gerar_Arquivos:

            ' Without a prior search there are no rows. The method returns before any folder is
            ' touched.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            '::---------------------------------------------------------------------------------------------------------------
            '::Excluindo Diretórios da "Distribuição" e "Arquivos" e recriando-os no destino para que não fique nenhum resíduo
            '::---------------------------------------------------------------------------------------------------------------
            Dim dInfo As DirectoryInfo

            ' Both work folders are deleted with their contents and then created again empty, so
            ' files from an earlier run are never copied out again.
            If Directory.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao") Then
                dInfo = New DirectoryInfo(My.Application.Info.DirectoryPath & "\NFe\Distribuicao")
                dInfo.Delete(True)
            End If

            If Directory.Exists(My.Application.Info.DirectoryPath & "\Arquivos") Then
                dInfo = New DirectoryInfo(My.Application.Info.DirectoryPath & "\Arquivos")
                dInfo.Delete(True)
            End If

            If Not Directory.Exists(My.Application.Info.DirectoryPath & "\Arquivos") Then
                Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Arquivos")
            End If

            If Not Directory.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao") Then
                Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\NFe\Distribuicao")
            End If

            ' The target folder is created if it is missing. With the default target, it is the
            ' NFe\Distribuicao folder that was just recreated.
            If Not Directory.Exists(Me.txt_Diretorio.Text) Then
                Directory.CreateDirectory(Me.txt_Diretorio.Text)
            End If


            Call Loading_Inicia()

            Dim DsChanges As DataTable
            Dim Dirs As String
            Dim root() As String

            ' Ticks made in the grid exist only in memory. EndEdit commits the checkbox that is
            ' still being edited, and each row's X_GERAR is then written to the table (True
            ' becomes 1, False becomes 0) so that Carrega_Grid(True) can filter on it.
            If dgv_Pesquisa.IsCurrentCellDirty Or Ds_Pesquisa.HasChanges Then

                dgv_Pesquisa.EndEdit()

                Dim cb As New OleDbCommandBuilder(Dt_Adapter)

                DsChanges = Ds_Pesquisa.Tables(0).GetChanges

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status de Geração dos Arquivos."
                Application.DoEvents()

                For i = 0 To dgv_Pesquisa.RowCount - 1
                    CnBanco.Execute("UPDATE DBO.TMP_NFE_DISTRIBUICAO SET X_GERAR = " & Convert.ToInt32(dgv_Pesquisa.Rows(i).Cells("X_GERAR").Value) & " WHERE CD_ID = " & dgv_Pesquisa.Rows(i).Cells("CD_ID").Value & " AND CD_USUARIO = " & Codigo_Usuario)
                Next
            End If

            ' After this reload the grid holds only ticked rows. If none are ticked, the method
            ' returns here.
            Call Carrega_Grid(True)

            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
            If MsgBox("Confirma Geração dos Arquivos?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                Call Loading_Fim()
                Exit Sub
            End If

            For k = 0 To dgv_Pesquisa.RowCount - 1

                frm_Principal.st_Status.Text = "Aguarde... Gerando Arquivos XML."
                Application.DoEvents()

                ' Only ticked rows with a non-null status of 100 or 101 produce files. Other rows
                ' are passed over but still advance Bs_Pesquisa.
                If dgv_Pesquisa.Rows(k).Cells("X_GERAR").Value = True Then
                    If Not IsDBNull(dgv_Pesquisa.Rows(k).Cells("CD_STATUS_NFE_RETORNO").Value) Then
                        If (dgv_Pesquisa.Rows(k).Cells("CD_STATUS_NFE_RETORNO").Value = "100") Or (dgv_Pesquisa.Rows(k).Cells("CD_STATUS_NFE_RETORNO").Value = "101") Then

                            If Trim(dgv_Pesquisa.Rows(k).Cells("DS_ORIGEM").Value) = "NFCE" Then
                                frm_Chamou = Me.Name
                            End If

                            ' Gera_XML_Distribuicao and Gera_XML_Cancelamento_Distribuicao take no
                            ' row argument. Row k is marked selected for the duration of the
                            ' calls, and the binding source sits on the same row, as noted in
                            ' Carrega_Grid.
                            dgv_Pesquisa.Rows(k).Selected = True
                            Application.DoEvents()

                            If ckXML.Checked Then
                                Call Gera_XML_Distribuicao(False, "")
                                Call Gera_XML_Cancelamento_Distribuicao(False)
                            End If

                            If ckPDF.Checked Then
                                ' The DANFE report is built for the row's launch code and then
                                ' exported as a PDF into txt_Diretorio, with the row's access key
                                ' passed for the export.
                                Call Relatorio_DANFE_NFCe(Me, dgv_Pesquisa.Rows(k).Cells("CD_LANCAMENTO").Value, New Opcoes_Danfe(dgv_Pesquisa.Rows(k).Cells("CD_STATUS_NFE_RETORNO").Value, 9, dgv_Pesquisa.Rows(k).Cells("NR_CHAVE_NFE").Value, 0))
                                Call GerarPdfNFCe("rel_DanfeNFCe.lay", "rel_DanfeNFCe.lay", "DANFE NFC-e - Documento Auxiliar da Nota Fiscal Eletrônica para Consumidor Final.", txt_Diretorio.Text, dgv_Pesquisa.Rows(k).Cells("NR_CHAVE_NFE").Value)
                            End If

                            dgv_Pesquisa.Rows(k).Selected = False
                            Application.DoEvents()

                        End If
                    End If
                End If

                ' Keeps Bs_Pesquisa on the row whose index matches the next value of k.
                Bs_Pesquisa.MoveNext()
            Next

            frm_Principal.st_Status.Text = "Aguarde... Copiando Arquivos."
            Application.DoEvents()

            Dirs = ""
            root = Directory.GetFiles(My.Application.Info.DirectoryPath & "\NFe\Distribuicao")

            For Each arq As String In root
                ' Only the file name: "...\NFe\Distribuicao\abc-nfe.xml" gives "abc-nfe.xml" (the listing
                ' may join the folder with another separator).
                Dirs = Path.GetFileName(arq)
                ' Existing files in the target are kept, not overwritten. When the target is the
                ' default NFe\Distribuicao folder, every file already exists there, so nothing is
                ' copied.
                If Not File.Exists((Me.txt_Diretorio.Text & "\" & Dirs).ToString) Then
                    File.Copy(arq, Me.txt_Diretorio.Text & "\" & Dirs)
                End If
            Next

            Call Loading_Fim()

            MsgBox("Arquivos Gerados com Sucesso.", MsgBoxStyle.Information, My.Application.Info.Title)

Final_Gerar_Arquivos:

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Packs the global database credentials, server address and report database name into a
    ''' ConexaoDados object for report connections.
    ''' </summary>
    Private Function ObterConexaoRelatorio() As Mivorio.Empresarial.Entities.DadosConexao.ConexaoDados

        Return New Mivorio.Empresarial.Entities.DadosConexao.ConexaoDados() With {
            .SenhaBanco = Senha_DB,
            .ServerNameRelatorio = Endereco_Conexao,
            .UsuarioBanco = User_DB,
            .DataBaseRealatorio = Ds_DatabaseName_Relatorio
            }

    End Function
    ''' <summary>
    ''' Sets header alignment for columns that already exist in the grid, and then turns off column
    ''' auto-generation so later binding adds no other columns. If any named column is missing, an
    ''' exception is raised, the error is reported, and the remaining settings are skipped.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

Inicio_Alinha_Header:

            dgv_Pesquisa.Columns("CD_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_DOCUMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_ORIGEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pesquisa.Columns("CD_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            dgv_Pesquisa.Columns("CD_STATUS_NFE_RETORNO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_STATUS_NFE_RETORNO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("NR_CHAVE_NFE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            dgv_Pesquisa.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Pesquisa.Columns("X_GERAR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pesquisa.AutoGenerateColumns = False
Final_Alinha_Header:

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

#Region "Header do Formulário"
    ''' <summary>
    ''' Hands the closing form to Libera_Form.
    ''' </summary>
    Private Sub frm_NFCe_Gerenciamento_Arquivo_XML_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
Inicio_frm_NFCe_Gerenciamento_Arquivo_XML_FormClosed:

            Call Libera_Form(Me)

Final_frm_NFCe_Gerenciamento_Arquivo_XML_FormClosed:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the configured keys, each only when Shift is not held. Cd_Pesquisar runs Localizar,
    ''' Cd_InfoTab shows table information for TMP_NFE_DISTRIBUICAO, and Cd_Sair closes the form.
    ''' The toolbar buttons send these same keys, so a click and a key press take the same path.
    ''' </summary>
    Private Sub frm_NFCe_Gerenciamento_Arquivo_XML_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

Inicio_frm_NFCe_Gerenciamento_Arquivo_XML_KeyDown:

            If e.KeyCode = Cd_Pesquisar And e.Shift = False Then
                e.Handled = False
                Call Localizar()
            End If

            If e.KeyCode = Cd_InfoTab And e.Shift = False Then
                e.Handled = False
                Call Informacao_Tabelas(Me, "TMP_NFE_DISTRIBUICAO", "")
                ' Jumps past the exit check after the information window.
                GoTo Final_frm_NFCe_Gerenciamento_Arquivo_XML_KeyDown
            End If

            If e.KeyCode = Cd_Sair And e.Shift = False Then
                e.Handled = False
                Me.Close()
            End If

Final_frm_NFCe_Gerenciamento_Arquivo_XML_KeyDown:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Every key press goes through Enter_Tab.
    ''' </summary>
    Private Sub frm_NFCe_Gerenciamento_Arquivo_XML_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Try
Inicio_frm_NFCe_Gerenciamento_Arquivo_XML_KeyPress:

            Call Enter_Tab(Me, e)

Final_frm_NFCe_Gerenciamento_Arquivo_XML_KeyPress:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try

Inicio_btn_Pesquisar_Click:

            ' Sends the key configured for search as a keystroke, so the KeyDown handler does the
            ' work.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")

Final_btn_Pesquisar_Click:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_Ajuda.Click
        Try

Inicio_btn_Ajuda_Click:

            ' Sends the configured help key. The KeyDown handler shown has no branch for it.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

Final_btn_Ajuda_Click:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_Informacao.Click
        Try

Inicio_btn_Informacao_Click:

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

Final_btn_Informacao_Click:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_Sair.Click
        Try

Inicio_btn_Sair_Click:

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

Final_btn_Sair_Click:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the form. It appends the main form's standard message to the title when one is set,
    ''' loads permissions, toolbar tips, icons and saved settings, and hooks focus handling. It sets
    ''' the default output folder and aligns the grid headers.
    ''' </summary>
    Private Sub frm_NFCe_Gerenciamento_Arquivo_XML_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

Inicio_frm_NFCe_Gerenciamento_Arquivo_XML_Load:

            If Not String.IsNullOrEmpty(frm_Principal.mensagemPadraoPafNFCe) Then
                Me.Text = $"{Me.Text} ({frm_Principal.mensagemPadraoPafNFCe})"
            End If

            Call Get_Permissao_Usuario(TbPermissoes, Me)

            'Monta as Dicas do Form conforme os Botões da Barra de Menus
            Call Dicas_BarraMenu(Me, Me.nav_Bar)

            Call Carrega_Imagens()

            'Carregando os Path para Retgistrar a Configuração do Form
            Call Carrega_Configuracoes_Formulario(Me)

            'Habilita o evento GotFocus para cada textBox do formulário
            Call Cria_TxtFoco(Me)

            ' This default matches the folder Gerar_Arquivos fills, and btn_Abrir_Diretorio_Click
            ' falls back to it when the dialog is cancelled.
            txt_Diretorio.Text = My.Application.Info.DirectoryPath & "\NFe\Distribuicao"

            Call Alinha_Header()

Final_frm_NFCe_Gerenciamento_Arquivo_XML_Load:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.GotFocus
        Try

Inicio_txt_Entidade_GotFocus:

            Call ComFocus(Me.txt_Entidade, "Código da Entidade.", 1)

Final_txt_Entidade_GotFocus:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Entidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.LostFocus
        Try

Inicio_txt_Entidade_LostFocus:

            Call SemFocus(Me.txt_Entidade, 1)

Final_txt_Entidade_LostFocus:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress

        ' Each typed character is replaced by what NumerosP returns for its code.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Entidade.KeyDown
        Try

Inicio_txt_Entidade_KeyDown:

            ' The configured lookup key opens the same search as the entity button.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Entidade_Click(sender, e)
            End If

Final_txt_Entidade_KeyDown:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Checks a numeric entity code against TBL_ENTIDADES. If the code is unknown, an error is
    ''' shown and focus is held in the field; if it is found, the label shows the entity name.
    ''' Non-numeric text, including blank, clears both the label and the error.
    ''' </summary>
    Private Sub txt_Entidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try

Inicio_txt_Entidade_Validating:

            ' The text is unchanged since the field got focus, so the lookup is skipped.
            If txt_Entidade.Text = txt_DescCampo Then
                GoTo Final_txt_Entidade_Validating
            End If

            If IsNumeric(txt_Entidade.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()

                Dim rss_Entidade As New Recordset
                Dim ls_Comando As String = ""

                With rss_Entidade
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ls_Comando = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Entidade.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rss_Entidade, ls_Comando)
                End With

                ls_Comando = String.Empty

                'Verificando a Existencia do Cliente
                If rss_Entidade.RecordCount = 0 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhuma Entidade com este Código.")
                    e.Cancel = True
                Else
                    Me.lbl_Entidade.Text = rss_Entidade.Fields("DS_ENTIDADE").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                End If

                rss_Entidade.Close()
                rss_Entidade = Nothing

            Else
                Me.lbl_Entidade.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
            End If

Final_txt_Entidade_Validating:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Entidade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Entidade.Click

        Try

Inicio_btn_Entidade_Click:

            ' The search form is opened with frm_Nome set to this form's name.
            frm_Nome = Me.Name

            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

Final_btn_Entidade_Click:
            Exit Sub
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        Call ComFocus(Me.txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        Call SemFocus(Me.txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
Inicio_txt_DtFinal_Validating:

            ' A filled final date must pass Format_Data, or focus stays in the field. A final date
            ' earlier than the initial one is flagged but not blocked; for example, 10/03 to 05/03
            ' stays in place, and Localizar's BETWEEN then matches no rows.
            If Trim(txt_DtFinal.Text) <> "" Then
                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True
                Else
                    If IsDate(txt_DtInicial.Text) AndAlso CDate(txt_DtFinal.Text) < CDate(txt_DtInicial.Text) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "A Data Final deve ser Maior que a Data Inicial.")
                    Else
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")
                    End If
                End If
            ElseIf Not IsDate(Me.txt_DtFinal.Text) Then
                txt_DtFinal.Text = txt_DtInicial.Text
            End If

Final_txt_DtFinal_Validating:

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        Call ComFocus(Me.txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        Call SemFocus(Me.txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A valid initial date is copied into the final date, overwriting it, so a new start date
    ''' gives a one-day range until the final date is changed. Clearing the initial date also clears
    ''' the final date, which drops Localizar's date filter because both dates must be valid.
    ''' </summary>
    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
Inicio_txt_DtInicial_Validating:

            If txt_DtInicial.Text = txt_DescCampo Then GoTo Final_txt_DtInicial_Validating

            If Trim(txt_DtInicial.Text) <> "" Then
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                    e.Cancel = True
                    GoTo Final_txt_DtInicial_Validating
                Else
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If

            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtFinal, "")

Final_txt_DtInicial_Validating:

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Diretorio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Diretorio.GotFocus
        Call ComFocus(Me.txt_Diretorio, "Diretorio para Salvar os Arquivos.", 0)
    End Sub

    Private Sub txt_Diretorio_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Diretorio.LostFocus
        Call SemFocus(Me.txt_Diretorio, 1)
    End Sub

    Private Sub txt_NrDocumento_Inicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        Call ComFocus(Me.txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        Call SemFocus(Me.txt_NrDocumento_Inicial, 1)
    End Sub

    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating
        ' The number is copied to the final field, so a single document is searched unless the
        ' final field is changed afterwards. A blank initial number blanks the final one, which
        ' drops the number filter.
        If txt_NrDocumento_Inicial.Text = txt_DescCampo Then GoTo Final_txt_NrDocumento_Inicial_Validating

        txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

Final_txt_NrDocumento_Inicial_Validating:

    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.GotFocus
        Call ComFocus(Me.txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDocumento_Final.LostFocus
        Call SemFocus(Me.txt_NrDocumento_Final, 1)
    End Sub

    Private Sub btn_Abrir_Diretorio_Click(sender As System.Object, e As System.EventArgs) Handles btn_Abrir_Diretorio.Click

        Try

Inicio_btn_Abrir_Diretorio_Click:

            Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
            ' Cancelling the dialog resets the target to the default output folder rather than
            ' keeping the last choice.
            If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txt_Diretorio.Text = fbd.SelectedPath
            Else
                txt_Diretorio.Text = My.Application.Info.DirectoryPath & "\NFe\Distribuicao"
            End If

Final_btn_Abrir_Diretorio_Click:
            Exit Sub

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click

        Call Gerar_Arquivos()

    End Sub


    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click

        Try

            frm_Principal.st_Status.Text = "Aguarde... Marcado Dados."
            Application.DoEvents()

            ' Ticks every row of this user in the table, whatever the branch, and then reloads the
            ' full grid so the checkboxes show the stored values.
            CnBanco.Execute("UPDATE DBO.TMP_NFE_DISTRIBUICAO SET X_GERAR = 1 WHERE CD_USUARIO = " & Codigo_Usuario)

            Call Carrega_Grid()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click

        Try

            frm_Principal.st_Status.Text = "Aguarde... Desmarcando Dados."
            Application.DoEvents()

            ' Unticks every row of this user in the table and then reloads the grid so the
            ' checkboxes match.
            CnBanco.Execute("UPDATE DBO.TMP_NFE_DISTRIBUICAO SET X_GERAR = 0 WHERE CD_USUARIO = " & Codigo_Usuario)

            Call Carrega_Grid()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

End Class
