' Reconciles the entity records of one chosen UF with a taxpayer list file, updating each entity's
' NR_IE and X_ATIVO. btn_Executar_Click starts a run in Mostrar_dados, which loads the UF's
' entities once, has LereGravarArquivoNovo write a filtered copy of the picked file, and passes
' each kept line to atualiza_banco. That method validates the line, matches it by formatted CNPJ,
' updates TBL_ENTIDADES and logs to TBL_LOG. Matched codes collect in Ds_CD_Encontradas;
' Carregar_GRID closes that list, lets Definir_nao_encontrados flag entities missing from the
' file, fills the grid and then resets the list. Btn_Executa_Download_Click and Get_Arquivo can
' fetch the list beforehand.
Imports System.IO
Imports ADODB
Imports System.Text
Imports System.ComponentModel

''' <summary>
''' All run state lives in the instance fields below and is shared by the handlers. Each step of an
''' import relies on the values that earlier steps left there, so the order combo choice, file pick,
''' execute matters.
''' </summary>
Public Class frm_Importar_IE_SINTEGRA

    ''' <summary>
    ''' Holds the item chosen in cmb_UF. Every Select Case below branches on it, the DS_UF filters
    ''' in the SQL use it, and the download folder is named after it. It is re-read from the combo
    ''' in the pick and execute handlers.
    ''' </summary>
    Dim UF As String
    ''' <summary>
    ''' Path chosen in btn_Pesquisar_Click. LereGravarArquivoNovo reads this file and names its
    ''' output after it. It stays Nothing until a file is picked, and btn_Executar_Click treats
    ''' Nothing as empty.
    ''' </summary>
    Dim fileName As String
    ''' <summary>
    ''' Shared scratch string. atualiza_banco stores CheckIE's message in it, Mostrar_dados stores
    ''' atualiza_banco's return value, and Definir_nao_encontrados builds its SELECT text in it.
    ''' Each use reads it only right after writing it.
    ''' </summary>
    Dim Ds_String_Auxiliar As String
    Dim TAM_LINHA_REGISTRO As Integer
    Dim POS_INICIAL_REGISTROS As Integer
    Dim POS_ATUAL As Integer
    Dim ESPACO_FINAL As Integer
    Dim aux_integer As Integer
    Dim Nr_Total_Linhas_Arquivo As Integer
    ''' <summary>
    ''' Cap on the lines written to one filtered file. The cap is checked after every source line,
    ''' so once a filter has written this many lines its loop stops and the rest of the source is
    ''' ignored. Every UF except MS also shows a message when this happens.
    ''' </summary>
    Public Const Nr_Limite_Linhas_Novo_Arquivo As Integer = 2000000

    Dim TAM_CPF As Integer = 11
    Dim TAM_CNPJ As Integer = 14

    Dim result As DialogResult
    Dim fileChooser As OpenFileDialog
    ''' <summary>
    ''' Download root next to the executable, with one subfolder per UF. The same folder is the
    ''' download target and the file dialog's starting folder, so a downloaded list is found right
    ''' away when picking.
    ''' </summary>
    Dim diretorio_arquivos As String = My.Application.Info.DirectoryPath & "\Arquivos_IE\"
    Dim sqlPesq As String = ""
    Dim var_comando_oledb As New OleDb.OleDbCommand
    Dim X As String = ""
    ''' <summary>
    ''' Found-code list built for SQL IN clauses. cmb_UF_SelectedIndexChanged sets it to "(" and
    ''' atualiza_banco appends each matched CD_ENTIDADE. Carregar_GRID appends ")" and later resets
    ''' it. Example: after codes 12 and 45 it reads "(12, 45" and then becomes "(12, 45)".
    ''' </summary>
    Dim Ds_CD_Encontradas As String = ""
    ''' <summary>
    ''' Number of codes in Ds_CD_Encontradas. Zero means the next code goes in without a leading
    ''' comma.
    ''' </summary>
    Dim Nr_Quantidade_CD_Encontradas As Integer = 0
    ''' <summary>
    ''' Evaluated once, when the form instance is constructed. Every download made while the form is
    ''' open carries the same stamp, so a second download for the same UF gets the same name and
    ''' replaces the first.
    ''' </summary>
    Dim Dt_Arquivo As String = Busca_DataHora_Servidor_Return_String(1)

    ''' <summary>
    ''' Sets the toolbar images and starts with an unbound grid. Any error is reported through
    ''' Trata_Erros with the method name, the same pattern the other handlers use.
    ''' </summary>
    Public Sub frm_Importar_IE_SINTEGRA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Carrega_Imagens()
            dgv_Pesquisa.DataSource = Nothing
            Alinha_Header()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    ''' <summary>
    ''' Downloads one list file to Ds_Destino_Do_Arquivo after CheckAddress has probed the URL. A
    ''' file already at the destination is deleted first. If the probe fails, the user may instead
    ''' open a page for manual download, chosen by the UF field rather than by a parameter. If an
    ''' exception occurs, any partial destination file is removed.
    ''' </summary>
    Public Sub Get_Arquivo(ByVal Ds_Url_Arquivo As String, ByVal Ds_Destino_Do_Arquivo As String)
        Try
            ' CheckAddress issues a full request, so an unreachable host or an HTTP error status
            ' makes this choose the manual path without attempting DownloadFile.
            If CheckAddress(Ds_Url_Arquivo) Then
                If IO.File.Exists(Ds_Destino_Do_Arquivo) Then
                    File.Delete(Ds_Destino_Do_Arquivo)
                End If

                ' The arguments are an empty user name and password, showUI True, a 5000 ms
                ' connection timeout and overwrite True. With the UI shown, a cancel by the user
                ' raises an exception, which lands in the catch below and removes the partial
                ' file.
                My.Computer.Network.DownloadFile(Ds_Url_Arquivo, Ds_Destino_Do_Arquivo, "", "", True, 5000, True)
                MsgBox("Download Concluído!" & vbCrLf & _
                       "Clique No Botão 'Localizar', Selecione o Arquivo de Texto Contendo as Inscrições Estaduais e Clique No Botão Executar Para iniciar Atualização Dos Regitros Desse Estado.", MsgBoxStyle.Information, My.Application.Info.Title)

            Else

                ' Only Yes opens a page. No ends the method without any file.
                If MsgBox("Link De " & UF & " Não Válido." & vbCrLf & _
                          "Realize Manualmente o Download Do Arquivo De Contribuintes" & vbCrLf & _
                          "Para a Pasta De Sua Preferência Clicando em 'SIM', ou Clique 'Não' Para Sair.", MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                    ' Opens the page in the default browser. A UF without a case here opens
                    ' nothing, and the method ends silently.
                    Select Case UF
                        Case "BA"
                            System.Diagnostics.Process.Start("http://www.sefaz.ba.gov.br/geral/arquivos/arquivos.htm")
                        Case "GO"
                            System.Diagnostics.Process.Start("http://www.cce.go.gov.br/post/ver/158556/downloads---cce")
                        Case "MA"
                            System.Diagnostics.Process.Start("http://portal.sefaz.ma.gov.br/portalsefaz/jsp/pagina/pagina.jsf?codigo=1610")
                        Case "MS"
                            System.Diagnostics.Process.Start("http://arq.sefaz.ms.gov.br/sintegra/cci_resumido.htm")
                        Case "PA"
                            System.Diagnostics.Process.Start("http://sefa.pa.gov.br/index.php/orientacoes/sintegra/1578-validador-sintegra")
                        Case "PB"
                            System.Diagnostics.Process.Start("http://receita.pb.gov.br/idxserv_cadastro.php")
                        Case "PR"
                            System.Diagnostics.Process.Start("http://www.fazenda.pr.gov.br/modules/conteudo/conteudo.php?conteudo=109")
                        Case "RO"
                            System.Diagnostics.Process.Start("http://www.portal.sefin.ro.gov.br/site/file!go.action?type=file&id=79")
                        Case "RS"
                            System.Diagnostics.Process.Start("https://www.sefaz.rs.gov.br/DWN/CadastroICS.aspx")
                        Case "SC"
                            System.Diagnostics.Process.Start("http://www.sef.sc.gov.br/servicos-orientacoes/diat/sintegra")
                        Case "SE"
                            System.Diagnostics.Process.Start("http://www.sefaz.se.gov.br/internet/index.jsp?arquivo=sintegraDownload.jsp")
                    End Select
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
            ' Removes a truncated download so that the per-UF folder does not keep a broken
            ' archive the user might pick later with the file dialog.
            If IO.File.Exists(Ds_Destino_Do_Arquivo) Then
                File.Delete(Ds_Destino_Do_Arquivo)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Maps the chosen UF to its source URL and to a destination under
    ''' diretorio_arquivos\&lt;UF&gt;\, named after the state plus Dt_Arquivo. SC is fetched as a
    ''' .txt that can be picked directly. The other UFs arrive as .zip, which btn_Executar_Click
    ''' refuses until the file is unpacked. MG is never downloaded here: the handler only probes the
    ''' URL and offers to open it in the browser.
    ''' </summary>
    Public Sub Btn_Executa_Download_Click(sender As Object, e As EventArgs) Handles Btn_Executa_Download.Click
        ' With no choice UF is Nothing or "", and both compare equal to "" in VB, so either case
        ' gets the message below.
        If Not UF = "" Then
            Try
                Procedures.Loading_Inicia()
                ' Setting the status text and calling DoEvents let the status bar repaint before
                ' the download blocks the UI thread.
                frm_Principal.st_Status.Text = "btn_executa_Download_click"
                Application.DoEvents()

                ' UFs without a case fall through. The status text is still reset and the loading
                ' indicator ended.
                Select Case UF
                    Case "BA"
                        ' The destination path looks like <exe
                        ' folder>\Arquivos_IE\BA\BAHIA<Dt_Arquivo>.zip. The other cases follow the
                        ' same pattern with their own state name.
                        Call Get_Arquivo("http://www.sefaz.ba.gov.br/contribuinte/legislacao/download/cnpj.EXE", _
                                         diretorio_arquivos & UF & "\BAHIA" & Dt_Arquivo & ".zip")

                    Case "GO"
                        ' This source uses an ftp address. CheckAddress and DownloadFile both
                        ' accept it through the framework's FTP support.
                        Call Get_Arquivo("ftp://ftp.sefaz.go.gov.br/sefazgo/contribuintesativos.zip", _
                                         diretorio_arquivos & UF & "\GOIAS" & Dt_Arquivo & ".zip")

                    Case "MA"
                        Call Get_Arquivo("http://downloads.sefaz.ma.gov.br/contribuinte/lista_habilitados/ativos_icms.zip", _
                                         diretorio_arquivos & UF & "\MARANHAO" & Dt_Arquivo & ".zip")

                    Case "MG"
                        ' MG only gets a reachability probe. The actual download is left to the
                        ' browser, and the user then picks the saved file with the file-pick
                        ' button.
                        If CheckAddress("http://www.fazenda.mg.gov.br/utilidades/download.jsp?id=cadastro.zip") = True Then
                            ' OK opens the page. Cancel does nothing further.
                            If MsgBox("O Arquivo de Minas Gerais é Bloqueado Para Download Automático, Digite Os Caracteres Que Serão Pedidos, Salve o Download em uma Pasta De Preferência e Clique no Botão Localizar para Encontrar o Arquivo e Tratá-lo.", MsgBoxStyle.OkCancel, My.Application.Info.Title) = vbOK Then
                                System.Diagnostics.Process.Start("http://www.fazenda.mg.gov.br/utilidades/download.jsp?id=cadastro.zip")
                            End If

                        Else
                            MsgBox("Link Inválido", MsgBoxStyle.Information, My.Application.Info.Title)
                        End If

                    Case "MS"
                        Call Get_Arquivo("http://arq.sefaz.ms.gov.br/sintegra/cci_resumido.zip", _
                                         diretorio_arquivos & UF & "\MATO_GROSSO_DO_SUL" & Dt_Arquivo & ".zip")

                    Case "PA"
                        Call Get_Arquivo("http://www.sefa.pa.gov.br/site/arquivos/sintegra/downloads/CPA_29012013.ZIP", _
                                         diretorio_arquivos & UF & "\PARA" & Dt_Arquivo & ".zip")

                    Case "PB"
                        Call Get_Arquivo("http://www.sefaz.pb.gov.br/scripts/download.php?f=ConTodos.zip", _
                                         diretorio_arquivos & UF & "\PARAIBA" & Dt_Arquivo & ".zip")

                    Case "PR"
                        Call Get_Arquivo("http://processos.fazenda.pr.gov.br/arquivos/ativos.zip", _
                                         diretorio_arquivos & UF & "\PARANA" & Dt_Arquivo & ".zip")

                    Case "RO"
                        Call Get_Arquivo("http://www.portal.sefin.ro.gov.br/site/arquivos/downloads/ArqCadastrosContrib.zip", _
                                         diretorio_arquivos & UF & "\RONDONIA" & Dt_Arquivo & ".zip")

                    Case "RS"
                        Call Get_Arquivo("https://www.sefaz.rs.gov.br/ASP/Download/SAT/Cadastro/ICS_Ativo.zip", _
                                         diretorio_arquivos & UF & "\RIO_GRANDE_DO_SUL" & Dt_Arquivo & ".zip")

                    Case "SC"
                        ' SC is saved with a .txt extension, so it passes the .zip refusal in
                        ' btn_Executar_Click without unpacking.
                        Call Get_Arquivo("http://sistemas.sef.sc.gov.br/convenio57/funcao_download.asp?arquivo=CadAtivo.txt", _
                                         diretorio_arquivos & UF & "\SANTA_CATARINA" & Dt_Arquivo & ".txt")

                    Case "SE"
                        Call Get_Arquivo("https://security.sefaz.se.gov.br/iBusinessPortal/jsp/templates/FileTransfer/Downloader.jsp?Arquivo=//sefazapp01/producao_arquivos/SIC/Sintegra/sintegra.zip", _
                                         diretorio_arquivos & UF & "\SERGIPE" & Dt_Arquivo & ".zip")
                End Select
                ' Reached only when the Select completes without an exception.
                frm_Principal.st_Status.Text = "Pronto."
                Application.DoEvents()

                Call Procedures.Loading_Fim()

            Catch ex As Exception
                Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
            End Try

        Else
            MsgBox("Você não Escolheu uma UF, Por Favor, Selecione a UF Relacionada ao Arquivo Para Prosseguir.", MsgBoxStyle.Information, "Status")
        End If

    End Sub


    ''' <summary>
    ''' Processes one file record. It rejects an empty or all-zero CNPJ and any IE that CheckIE
    ''' refuses, formats both values, and looks the entity up in dt by the formatted CNPJ. On a hit,
    ''' it either rewrites NR_IE and X_ATIVO or only stamps the comment, and logs every touched
    ''' field to TBL_LOG. Each call raises at most one of the four ByRef counters. A matched code is
    ''' appended to Ds_CD_Encontradas. The return value is the formatted CNPJ, or Nothing when an
    ''' exception is caught.
    ''' </summary>
    Public Function atualiza_banco(Cod_Form As String, ByVal Nr_CNPJ_Grid As String, _
                               ByVal NR_IE_GRID As String, _
                               ByVal ID_SIT_GRID As String, _
                               ByVal UF As String, _
                               ByVal mascara_this As System.ComponentModel.MaskedTextProvider, _
                               ByRef dt As DataTable, _
                               ByRef Nr_Modificados As Integer, _
                               ByRef Nr_Nao_Encontrados As Integer, _
                               ByRef Nr_Atualizados As Integer, _
                               ByRef Nr_Invalidos As Integer) As String

        Try
            ' This test runs on the raw text before formatting. A blank value or fourteen zeros
            ' counts as invalid and never reaches the database.
            If Not Trim(Nr_CNPJ_Grid) = "" And _
               Not Nr_CNPJ_Grid = "00000000000000" Then

                ' Formatting happens before the lookup because dt is searched by exact string. For
                ' example, 11222333000144 becomes 11.222.333/0001-44, and only rows whose
                ' NR_CPFCNPJ is stored in that same punctuated form will match.
                Nr_CNPJ_Grid = Formata_CNPJ_CPF(Nr_CNPJ_Grid)

                'Chama a função que irá validar a IE
                Ds_String_Auxiliar = CheckIE(NR_IE_GRID, UF)

                ' CheckIE returns "" for a valid IE and a message otherwise.
                If Ds_String_Auxiliar = "" Then

                    'Formata a máscara da IE de acordo com os Arquivos do Mivorio
                    Call mascara_this.Set(NR_IE_GRID)
                    ' mascara_this is one provider reused for every line of the run, and each Set
                    ' replaces the previous content. Set's Boolean result is not checked, so the
                    ' text read back is whatever the provider holds after the attempt.
                    NR_IE_GRID = mascara_this.ToString

                    Dim Rows() As DataRow
                    ' dt is the snapshot loaded once in Mostrar_dados, and the updates below do
                    ' not refresh it. A CNPJ that appears twice in the file is therefore compared
                    ' both times against the values loaded before the run, takes the same branch
                    ' again and appends a second comment.
                    Rows = dt.Select("NR_CPFCNPJ = '" & Nr_CNPJ_Grid & "'")
                    Dim Ds_Nome_Usuario As String = "Rotina Validadora"

                    ' If several entities share the CNPJ, only Rows(0) is updated, logged and
                    ' counted as found.
                    If Rows.Count > 0 Then

                        ' The client clock is used here, while Definir_nao_encontrados stamps its
                        ' comments with server time.
                        Dim dt_atual As String = DateTime.Now.ToString
                        Dim Ds_Comentario_Validacao As String = "Contribuinte Atualizado Utilizando a Rotina Validadora DE IEs em " & dt_atual

                        ' Change detection. CBool turns the file flag ("1"/"0" or "True"/"False")
                        ' into a Boolean to compare with X_ATIVO, and the masked IE is compared as
                        ' text with NR_IE. Example: stored True with NR_IE equal to the masked IE,
                        ' against file flag "1", goes to the ElseIf branch. A difference in either
                        ' value lands here. A flag text CBool cannot convert throws, and no
                        ' counter is raised.
                        If Not CBool(Rows(0)("X_ATIVO")) = CBool(ID_SIT_GRID) _
                        Or Rows(0)("NR_IE") <> NR_IE_GRID Then

                            'Insere O novo registro
                            Executa_Comando(Variaveis.CnBanco, "UPDATE TBL_ENTIDADES SET NR_IE = ?, X_ATIVO = ?" & _
                                                  ", DS_COMENTARIO = SUBSTRING(DS_COMENTARIO, 0, 200) +'||||||" & Ds_Comentario_Validacao & "' " & _
                                                  "WHERE DS_COMENTARIO IS NOT NULL AND CD_ENTIDADE = " & Rows(0)("CD_ENTIDADE") & "", _
                                                  NR_IE_GRID, ID_SIT_GRID)

                            ' This statement pairs with the one above. Their WHERE clauses split
                            ' on DS_COMENTARIO being NULL, so exactly one of them changes the row.
                            ' The NULL case sets the marker text alone because appending to NULL
                            ' gives NULL. The other case keeps only a bounded prefix of the old
                            ' comment, so repeated runs do not grow it without limit. NR_IE and
                            ' X_ATIVO are bound as parameters through Executa_Comando, in the
                            ' order of the placeholders.
                            Executa_Comando(Variaveis.CnBanco, "UPDATE TBL_ENTIDADES SET NR_IE = ?, X_ATIVO = ?" & _
                                                  ", DS_COMENTARIO = '||||||" & Ds_Comentario_Validacao & "' " & _
                                                  "WHERE DS_COMENTARIO IS NULL AND CD_ENTIDADE = " & Rows(0)("CD_ENTIDADE") & "", _
                                                  NR_IE_GRID, ID_SIT_GRID)

                            ' The counter is raised before the log inserts, so a failing log
                            ' insert still leaves the record counted as modified.
                            Nr_Modificados = Nr_Modificados + 1

                            ' Converts the file flag to the Sim/Não words stored in the log.
                            ' Anything other than "1" becomes Não, including "True".
                            If ID_SIT_GRID = "1" Then
                                ID_SIT_GRID = "Sim"
                            Else
                                ID_SIT_GRID = "Não"
                            End If

                            Dim ID_SIT_DB As String
                            ' Rows(0) comes from the snapshot, so this is the value before the
                            ' update.
                            If Rows(0)("X_ATIVO") = True Then
                                ID_SIT_DB = "Sim"
                            Else
                                ID_SIT_DB = "Não"
                            End If

                            ' Logs X_ATIVO through CnBanco_Log, a second connection, with the
                            ' values placed inside quoted literals. This row is written even when
                            ' only the IE changed, and then the before and after values are equal.
                            Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                                          "(    CD_USUARIO              " & _
                                                          ",CD_FORMULARIO                " & _
                                                          ",CD_CHAVE_TABELA" & _
                                                          ",           DS_FORMULARIO     " & _
                                                          ",      DS_NOMEFORM  " & _
                                                          ",       DS_DATABASE_LOG" & _
                                                          ",              DT_LOG" & _
                                                          ",     DS_CAMPO" & _
                                                          ",           DS_DADOS_ANTERIORES     " & _
                                                          ", DS_DADOS_ATUAIS      " & _
                                                          ",         DS_TABELA      " & _
                                                          ",         DS_LOGIN)" & _
                                                          "VALUES  (" & _
                                                          "" & CStr(Variaveis.Codigo_Usuario) & _
                                                          " , " & _
                                                          Cod_Form & _
                                                          ", " & _
                                                          "" & Rows(0)("CD_ENTIDADE") & _
                                                          ",  '" & Me.Name & _
                                                          "' ,  '" & Me.Text & _
                                                          "', '" & Variaveis.CnBanco.DefaultDatabase & _
                                                          "', GETDATE(), 'X_Ativo' " & _
                                                          ",      '" & ID_SIT_DB & _
                                                          "',     '" & ID_SIT_GRID & _
                                                          "',     'TBL_ENTIDADES'" & _
                                                          ", '" & Formata_Texto_SQL(frm_Principal.st_Usuario.Text) & _
                                                          " - " & Ds_Nome_Usuario & _
                                                          "')" _
                                                          )


                            ' Logs NR_IE using the same column layout. The old value comes from
                            ' the snapshot and the new value is the masked IE. Both pass through
                            ' Formata_Texto_SQL so that quotes are doubled.
                            Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                                          "(    CD_USUARIO              " & _
                                                          ",CD_FORMULARIO                " & _
                                                          ",CD_CHAVE_TABELA" & _
                                                          ",           DS_FORMULARIO     " & _
                                                          ",      DS_NOMEFORM  " & _
                                                          ",       DS_DATABASE_LOG" & _
                                                          ",              DT_LOG" & _
                                                          ",     DS_CAMPO" & _
                                                          ",           DS_DADOS_ANTERIORES     " & _
                                                          ", DS_DADOS_ATUAIS      " & _
                                                          ",         DS_TABELA      " & _
                                                          ",         DS_LOGIN)" & _
                                                          "VALUES  (" & _
                                                          "" & CStr(Variaveis.Codigo_Usuario) & _
                                                          " , " & _
                                                          Cod_Form & _
                                                          ", " & _
                                                          "" & Rows(0)("CD_ENTIDADE") & _
                                                          ",  '" & Me.Name & _
                                                          "' ,  '" & Me.Text & _
                                                          "', '" & Variaveis.CnBanco.DefaultDatabase & _
                                                          "', GETDATE(), 'X_Numero_IE' " & _
                                                          ",        '" & Formata_Texto_SQL(Rows(0)("NR_IE")) & _
                                                          "', '" & Formata_Texto_SQL(NR_IE_GRID) & _
                                                          "',     'TBL_ENTIDADES'" & _
                                                          ", '" & Formata_Texto_SQL(frm_Principal.st_Usuario.Text) & _
                                                          " - " & Ds_Nome_Usuario & _
                                                          "')" _
                                                          )

                            Dim da As OleDb.OleDbDataAdapter
                            Dim ds As System.Data.DataTable
                            Dim vMivorio As String

                            ' The comment is read back from the database because its new value was
                            ' produced by SQL (prefix plus marker) and is not known here. The
                            ' adapter opens its own OLE DB connection from CnBanco's connection
                            ' string.
                            da = New OleDb.OleDbDataAdapter("Select DS_COMENTARIO FROM DBO.TBL_ENTIDADES WHERE NR_CPFCNPJ = '" & Nr_CNPJ_Grid & "'", Variaveis.CnBanco.ConnectionString)
                            ds = New System.Data.DataTable
                            da.Fill(ds)
                            ' If several entities share the CNPJ, the first returned row supplies
                            ' the logged text, which need not be the row updated above.
                            vMivorio = ds.Rows(0)("DS_COMENTARIO").ToString()

                            ' Logs the comment change. The old text is from the snapshot, where a
                            ' NULL becomes "" through Formata_Texto_SQL.
                            Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                                          "(    CD_USUARIO              " & _
                                                          ",CD_FORMULARIO                " & _
                                                          ",CD_CHAVE_TABELA" & _
                                                          ",           DS_FORMULARIO     " & _
                                                          ",      DS_NOMEFORM  " & _
                                                          ",       DS_DATABASE_LOG" & _
                                                          ",              DT_LOG" & _
                                                          ",     DS_CAMPO" & _
                                                          ",           DS_DADOS_ANTERIORES                " & _
                                                          ", DS_DADOS_ATUAIS      " & _
                                                          ",         DS_TABELA      " & _
                                                          ",         DS_LOGIN)" & _
                                                          "VALUES  (" & _
                                                          "" & CStr(Variaveis.Codigo_Usuario) & _
                                                          " , " & _
                                                          Cod_Form & _
                                                          ", " & _
                                                          "" & Rows(0)("CD_ENTIDADE") & _
                                                          ",  '" & Me.Name & _
                                                          "' ,  '" & Me.Text & _
                                                          "', '" & Variaveis.CnBanco.DefaultDatabase & _
                                                          "', GETDATE(), 'X_Comentários' " & _
                                                          ",        '" & Formata_Texto_SQL(Rows(0)("DS_COMENTARIO")) & _
                                                          "', '" & Formata_Texto_SQL(vMivorio) & _
                                                          "'  ,     'TBL_ENTIDADES'" & _
                                                          ", '" & Formata_Texto_SQL(frm_Principal.st_Usuario.Text) & _
                                                          " - " & Ds_Nome_Usuario & _
                                                          "')" _
                                                          )


                        ElseIf CBool(Rows(0)("X_ATIVO")) = CBool(ID_SIT_GRID) _
                        And Rows(0)("NR_IE") = NR_IE_GRID Then

                            'Atualiza O registro com a data da rotina
                            Variaveis.CnBanco.Execute("UPDATE TBL_ENTIDADES SET DS_COMENTARIO = SUBSTRING(DS_COMENTARIO, 0, 200) +'||||||" & Ds_Comentario_Validacao & "' " & _
                                                  "WHERE DS_COMENTARIO IS NOT NULL AND CD_ENTIDADE = " & Rows(0)("CD_ENTIDADE") & "")

                            ' As in the change branch, the NULL and non-NULL comment cases are
                            ' separate statements, so exactly one applies. Only DS_COMENTARIO
                            ' changes here, and with no values to bind the plain Execute is used.
                            Variaveis.CnBanco.Execute("UPDATE TBL_ENTIDADES SET DS_COMENTARIO = '||||||" & Ds_Comentario_Validacao & "' " & _
                                                  "WHERE DS_COMENTARIO IS NULL AND CD_ENTIDADE = " & Rows(0)("CD_ENTIDADE") & "")

                            Dim da As OleDb.OleDbDataAdapter
                            Dim ds As System.Data.DataTable
                            Dim vMivorio As String

                            ' Reads the stored comment back for the log, for the same reason and
                            ' with the same first-row rule as in the change branch.
                            da = New OleDb.OleDbDataAdapter("Select DS_COMENTARIO FROM DBO.TBL_ENTIDADES WHERE NR_CPFCNPJ = '" & Nr_CNPJ_Grid & "'", Variaveis.CnBanco.ConnectionString)
                            ds = New System.Data.DataTable
                            da.Fill(ds)
                            vMivorio = ds.Rows(0)("DS_COMENTARIO").ToString()

                            Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                                          "(    CD_USUARIO              " & _
                                                          ",CD_FORMULARIO                " & _
                                                          ",CD_CHAVE_TABELA" & _
                                                          ",           DS_FORMULARIO     " & _
                                                          ",      DS_NOMEFORM  " & _
                                                          ",       DS_DATABASE_LOG" & _
                                                          ",              DT_LOG" & _
                                                          ",     DS_CAMPO" & _
                                                          ",           DS_DADOS_ANTERIORES                " & _
                                                          ", DS_DADOS_ATUAIS      " & _
                                                          ",         DS_TABELA      " & _
                                                          ",         DS_LOGIN)" & _
                                                          "VALUES  (" & _
                                                          "" & CStr(Variaveis.Codigo_Usuario) & _
                                                          " , " & _
                                                          Cod_Form & _
                                                          ", " & _
                                                          "" & Rows(0)("CD_ENTIDADE") & _
                                                          ",  '" & Me.Name & _
                                                          "' ,  '" & Me.Text & _
                                                          "', '" & Variaveis.CnBanco.DefaultDatabase & _
                                                          "', GETDATE(), 'X_Comentários' " & _
                                                          ",        '" & Formata_Texto_SQL(Rows(0)("DS_COMENTARIO")) & _
                                                          "', '" & Formata_Texto_SQL(vMivorio) & _
                                                          "'  ,     'TBL_ENTIDADES'" & _
                                                          ", '" & Formata_Texto_SQL(frm_Principal.st_Usuario.Text) & _
                                                          " - " & Ds_Nome_Usuario & _
                                                          "')" _
                                                          )
                            ' Counts a record that already matched the file. Mostrar_dados reports
                            ' this counter as the records in agreement with the file.
                            Nr_Atualizados = Nr_Atualizados + 1

                        End If

                        ' Rows(0)(0) is CD_ENTIDADE because it is the first column of the query in
                        ' Mostrar_dados. The first code goes in without a separator: "(" becomes
                        ' "(12", then "(12, 45".
                        If Nr_Quantidade_CD_Encontradas = 0 Then
                            Ds_CD_Encontradas = Ds_CD_Encontradas + Rows(0)(0).ToString

                        Else
                            Ds_CD_Encontradas = Ds_CD_Encontradas + ", " + Rows(0)(0).ToString

                        End If

                        ' The count is raised only on this path, so codes of invalid or unmatched
                        ' lines never enter the list.
                        Nr_Quantidade_CD_Encontradas += 1

                    Else
                        ' No entity of the UF has this CNPJ. Nothing is written, and
                        ' Definir_nao_encontrados works only on database entities, so this record
                        ' leaves no trace beyond the counter.
                        Nr_Nao_Encontrados = Nr_Nao_Encontrados + 1

                    End If

                Else
                    ' The IE was rejected by CheckIE, or CheckIE failed, which it also reports as
                    ' invalid.
                    Nr_Invalidos = Nr_Invalidos + 1

                End If

            Else
                ' Blank or all-zero CNPJ.
                Nr_Invalidos = Nr_Invalidos + 1

            End If

            ' Returns the formatted CNPJ, or the raw argument when it was blank or zero. The
            ' caller only stores the value.
            Return Nr_CNPJ_Grid

        Catch ex As Exception
            ' Reported under the application title rather than the form name. The function then
            ' ends without a Return and yields Nothing.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, My.Application.Info.Title)
        End Try
    End Function


    ''' <summary>
    ''' Choosing another UF starts a fresh run: the found list is reset to "(" with a count of zero,
    ''' and the path box, grid and progress bar are cleared. fileName is kept, so a file picked for
    ''' the previous UF is still used by Executar until another one is picked.
    ''' </summary>
    Private Sub cmb_UF_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_UF.SelectedIndexChanged
        Ds_CD_Encontradas = "("
        Nr_Quantidade_CD_Encontradas = 0
        txt_out.Clear()
        dgv_Pesquisa.DataSource = Nothing
        ' The item text becomes the key for every per-UF Select Case.
        UF = cmb_UF.SelectedItem.ToString
        ProgressBar.Value = 0

    End Sub


    ''' <summary>
    ''' Lets the user choose the list file, starting in the UF's download folder, and stores the
    ''' path in fileName while showing it in txt_out. The whole file is read once to count its lines
    ''' into Nr_Total_Linhas_Arquivo. Cancelling leaves fileName as it was.
    ''' </summary>
    Public Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click

        Nr_Total_Linhas_Arquivo = 0
        'Chama a Caixa de Diálog - Escolher Arquivo
        UF = cmb_UF.SelectedItem

        Try
            ' With no selection, SelectedItem is Nothing, and Nothing equals "" in VB string
            ' comparison, so this check also covers that case.
            If UF = "" Then
                MsgBox("Você Não Escolheu Uma UF, Por Favor, Selecione Uma UF Para Realizar o Download.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            Dim OpenFileDialog1 As New OpenFileDialog()
            ' The UF subfolder is where Btn_Executa_Download_Click saves files. If the folder does
            ' not exist, the dialog opens elsewhere.
            OpenFileDialog1.InitialDirectory = diretorio_arquivos & UF

            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                fileName = OpenFileDialog1.FileName
                Dim DS_Primeira_Linha As String = String.Empty

                ' ReadAllLines loads the whole file into memory. This pass only counts the lines,
                ' and LereGravarArquivoNovo reads the file again later.
                Dim Linhas_txt_array As String() = File.ReadAllLines(fileName)

                For Each strLinha In Linhas_txt_array
                    ' After the loop this variable holds the last line of the file.
                    DS_Primeira_Linha = strLinha.ToString
                    Nr_Total_Linhas_Arquivo += 1
                Next

                txt_out.Text = fileName

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Runs one import for the chosen UF. It loads the UF's entities, builds the IE mask, filters
    ''' the picked file with LereGravarArquivoNovo, and feeds each filtered line to atualiza_banco
    ''' using that UF's column positions or separator. Fewer than 3 filtered lines stop the run with
    ''' a message. Afterwards it shows the four counters and hands over to Carregar_GRID, which also
    ''' flags unmatched entities. The code before the Try throws straight to btn_Executar_Click's
    ''' handler.
    ''' </summary>
    Public Sub Mostrar_dados()

        Procedures.Loading_Inicia()

        Dim da As OleDb.OleDbDataAdapter
        Dim ds As System.Data.DataTable

        ' Snapshot of every entity whose city belongs to the UF. The column order matters because
        ' atualiza_banco reads CD_ENTIDADE as column 0.
        da = New OleDb.OleDbDataAdapter("SELECT CD_ENTIDADE, NR_CPFCNPJ, X_ATIVO, NR_IE, DS_COMENTARIO FROM DBO.TBL_ENTIDADES " & _
                                                    "WHERE CD_CIDADE IN (SELECT CD_CIDADE FROM TBL_ENDERECO_CIDADES WHERE DS_UF = '" & UF & "')" _
                                                    , Variaveis.CnBanco.ConnectionString)

        ds = New System.Data.DataTable
        ' Loaded once per run and passed ByRef to each atualiza_banco call, but never refreshed
        ' after its updates.
        da.Fill(ds)


        'DECLARAÇÃO DAS VARIÁVEIS 
        Dim strCNPJ() As String
        Dim linha_clonada As String = ""
        Dim Ds_Arquivo_Filtrado As String = ""

        ' These counters go to atualiza_banco in its parameter order (Nr_Modificados,
        ' Nr_Nao_Encontrados, Nr_Atualizados, Nr_Invalidos). So Decrescimos counts modified
        ' records, ID_IE unmatched ones, ID_PESSOA_LIDO those already matching, and
        ' ID_Linha_Invalida invalid ones.
        Dim ID_Linha_Invalida As Integer = 0
        Dim ID_IE As Integer = 0
        Dim ID_PESSOA_LIDO As Integer = 0
        Dim Decrescimos As Integer = 0

        ProgressBar.Minimum = 0
        ProgressBar.Value = 0

        Dim mascara As String = Mascara_IE(UF)
        ' In a MaskedTextProvider mask, '.' is the culture's decimal placeholder and ',' its
        ' thousands placeholder. Swapping them turns the stored dots into group separators, which
        ' display as '.' under a culture whose group separator is a dot.
        mascara = Replace(mascara, ".", ",")
        ' Built once per run and reused by atualiza_banco for every line.
        Dim mascara_this As New MaskedTextProvider(mascara)
        Dim Log_Usuario_Nome_Form As String
        Log_Usuario_Nome_Form = String.Empty

        ' Form code for TBL_LOG.CD_FORMULARIO, obtained with these table and column arguments. It
        ' is placed unquoted into the log SQL and later passed through CInt, so it must be
        ' numeric.
        Log_Usuario_Nome_Form = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_FORMULARIO", "TBL_FORMULARIOS", "DS_NOMEFORM = 'frm_Importar_IE_SINTEGRA'", "")

        Try
            ' Every case repeats one pattern: filter, count, reject fewer than 3 lines, read the
            ' filtered file back, and call atualiza_banco per line. A UF without a case processes
            ' nothing, which leaves ProgressBar.Value at 0, so no summary and no grid follow.
            Select Case UF

                Case "SC"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ' If the filter failed and returned Nothing, or "" for a UF it does not know,
                    ' CONTAR_LINHAS throws and the catch below reports the error.
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    ' The threshold applies to filtered lines, not to the original file. A file
                    ' whose lines fail the UF's rule therefore ends here.
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString
                        ' SC lines are comma separated: field 0 goes in as the CNPJ, field 1 as
                        ' the IE, and the flag is the fixed "1". The filter kept only lines whose
                        ' field 7 is 0. A line with a single field makes strCNPJ(1) throw and ends
                        ' the loop in the catch.
                        strCNPJ = Split(linha_clonada, ",")
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            strCNPJ(0), strCNPJ(1), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ' Raised once per processed line, against a Maximum equal to the filtered
                        ' line count. At the end, Value equals the number of processed lines,
                        ' which the summary reports as the total analysed.
                        ProgressBar.Value += 1
                    Next

                Case "RO"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' RO is fixed width: characters 0–13 are the CNPJ and 14–27 the IE. A line
                        ' shorter than 28 characters makes Substring throw and ends the run in the
                        ' catch.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(0, 14), linha_clonada.Substring(14, 14), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "PR"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString
                        ' PR is ';' separated with the IE in field 0, the CNPJ in field 1 and
                        ' field 3 passed whole as the flag. The filter kept only lines whose field
                        ' 3 starts with 1.
                        strCNPJ = Split(linha_clonada, ";")

                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            strCNPJ(1), strCNPJ(0), _
                                                            strCNPJ(3), UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "RS"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString
                        strCNPJ = Split(linha_clonada, ";")

                        ' RS is ';' separated with the IE in field 0 and the CNPJ in field 1. The
                        ' flag is fixed at "1".
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            strCNPJ(1), strCNPJ(0), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "PB"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString
                        strCNPJ = Split(linha_clonada, ";")

                        ' PB uses the same field order as RS, with a fixed flag of "1".
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            strCNPJ(1), strCNPJ(0), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "PA"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' PA is fixed width: CNPJ 0–13, IE 14–22, flag at character 34. The filter
                        ' rewrote that character from '0' to '1' on every kept line, so the flag
                        ' passed here is always "1".
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(0, 14), linha_clonada.Substring(14, 9), _
                                                            linha_clonada.Substring(34, 1), UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "SE"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' SE is fixed width with the IE first (0–8) and the CNPJ at 10–23. A kept
                        ' line shorter than 24 characters throws.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(10, 14), linha_clonada.Substring(0, 9), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "BA"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' BA takes the CNPJ from 18–31 and the IE from 7–15.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(18, 14), linha_clonada.Substring(7, 9), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "MG"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' MG takes the CNPJ from 14–27, the same span the filter checked for
                        ' zeros, and a 13-character IE from 0–12.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(14, 14), linha_clonada.Substring(0, 13), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "MA"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' MA takes the CNPJ from 0–13 and the IE from 14–22. The filter kept only
                        ' lines longer than 30 characters, which covers both spans.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(0, 14), linha_clonada.Substring(14, 9), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next


                Case "MS"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' MS reads the flag from character 28. The filter's swap leaves '1' there
                        ' on every kept line.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(0, 14), linha_clonada.Substring(14, 9), _
                                                            linha_clonada.Substring(28, 1), UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)

                        ProgressBar.Value += 1

                    Next

                Case "GO"
                    Ds_Arquivo_Filtrado = LereGravarArquivoNovo()
                    ProgressBar.Maximum = CONTAR_LINHAS(Ds_Arquivo_Filtrado)
                    If ProgressBar.Maximum < 3 Then
                        MsgBox("Arquivo de Texto Com Conteúdo Inválido Para a Aplicação, Escolha Outro Arquivo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        Procedures.Loading_Fim()
                        Exit Sub
                    End If
                    Dim Linhas_txt_array As String() = File.ReadAllLines(Ds_Arquivo_Filtrado)

                    For Each strLinha In Linhas_txt_array
                        linha_clonada = strLinha.ToString

                        ' GO takes the IE from 0–8 and the CNPJ from 59–72. The filter required
                        ' only a length over 50, so a kept line of 51 to 72 characters makes
                        ' Substring(59, 14) throw and ends the run.
                        Ds_String_Auxiliar = atualiza_banco(Log_Usuario_Nome_Form, _
                                                            linha_clonada.Substring(59, 14), linha_clonada.Substring(0, 9), _
                                                            "1", UF, mascara_this, ds, _
                                                            Decrescimos, ID_IE, ID_PESSOA_LIDO, ID_Linha_Invalida)
                        ProgressBar.Value += 1

                    Next

            End Select

            ' Ends the loading indicator before the modal summary appears.
            Procedures.Loading_Fim()

            ' Zero means no line was processed, for example a UF without a case, so the summary
            ' and the grid are skipped.
            If ProgressBar.Value > 0 Then

                MsgBox("Processo de Importação/Validação Concluído!" & vbCrLf & _
                       "Total de registros analisados: " & ProgressBar.Value & vbCrLf & _
                       "Estatísticas: " & vbCrLf & _
                       "" & Decrescimos & " Registros Atualizados " & vbCrLf & _
                       "" & ID_IE & " Registros Não Identificados na Base de Dados Atual" & vbCrLf & _
                       "" & ID_Linha_Invalida & " Registros não Adequados à Consulta" & vbCrLf & _
                       "" & ID_PESSOA_LIDO & " Registros De Acordo Com o Arquivo" & vbCrLf _
                       , vbInformation, My.Application.Info.Title)

                ' Runs even when nothing matched. Carregar_GRID then still flags the whole UF as
                ' missing and offers to list all of its entities.
                Carregar_GRID(CInt(Log_Usuario_Nome_Form))

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes "&lt;fileName&gt;_filtrado.txt" with only the lines of the picked file that pass the
    ''' chosen UF's rule, rewriting the flag character for PA and MS, and returns its path.
    ''' File.CreateText recreates the file on every run. A UF without a case returns "". An
    ''' exception returns Nothing, because the Return sits inside the Try.
    ''' </summary>
    Function LereGravarArquivoNovo() As String

        Dim Nr_Linha_Arquivo_Original As Integer = 0
        Dim DS_Linha_OK As String = String.Empty
        Dim Nr_Linha_Arquivo_Novo As Integer = 0
        Dim NOME_ARQUIVOG As String = ""

        ' This read sits before the Try, so an unreadable file throws to the handler in
        ' Mostrar_dados.
        Dim Linhas_txt_array As String() = File.ReadAllLines(fileName)


        Try

            Select Case UF
                Case "MG"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        ' MG keeps a line only when character 91 is 'H' and characters 14–27 are
                        ' not fourteen zeros. A line shorter than 92 characters makes Substring
                        ' throw and stops the whole filter through the catch below.
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1
                        'Minas: Pega o tampo 91 de cada linha e verifica se o caracter é um 'H', pois a aplicação só fará a leitura dos registro HEADER (CNPJ da empresa)...
                        If (DS_Linha_OK.Substring(91, 1) = "H") AndAlso (DS_Linha_OK.Substring(14, 14) <> "00000000000000") Then
                            sw.WriteLine(DS_Linha_OK.ToString())
                            Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                        End If

                        ' Checked after each line, so at most Nr_Limite_Linhas_Novo_Arquivo lines
                        ' are written.
                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "SC"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' InStr is 1-based, so > 6 means the first comma sits after the sixth
                        ' character. A kept line also needs a non-blank field 0 and field 7 equal
                        ' to 0. That comparison is numeric, so "0" and "00" both pass, while a
                        ' non-numeric field 7 or fewer than eight fields throws.
                        If InStr(DS_Linha_OK, ",") > 6 Then
                            Dim multi As String() = Split(DS_Linha_OK, ",")

                            If Not Trim(multi(0)) = "" Then

                                If multi(7) = 0 Then
                                    sw.WriteLine(DS_Linha_OK.ToString())
                                    Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                                End If

                            End If
                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If

                    Next

                    sw.Close()

                Case "RO"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1
                        ' RO copies every line unchanged. Only the line cap and the 3-line minimum
                        ' apply.
                        sw.WriteLine(DS_Linha_OK.ToString())
                        Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "PR"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' PR keeps a line when its first ';' comes after the sixth character,
                        ' field 0 is non-blank and field 3 starts with 1, compared numerically. A
                        ' missing or empty field 3 throws.
                        If InStr(DS_Linha_OK, ";") > 6 Then
                            Dim multi As String() = Split(DS_Linha_OK, ";")

                            If Not Trim(multi(0)) = "" Then

                                If multi(3).Substring(0, 1) = 1 Then
                                    sw.WriteLine(DS_Linha_OK.ToString())
                                    Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                                End If

                            End If

                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()


                Case "PB"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)


                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' PB keeps a line when its first ';' comes after the fourth character and
                        ' field 0 is non-blank.
                        If InStr(DS_Linha_OK, ";") > 4 Then
                            Dim multi As String() = Split(DS_Linha_OK, ";")

                            If Not Trim(multi(0)) = "" Then

                                sw.WriteLine(DS_Linha_OK.ToString())
                                Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1

                            End If

                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "PA"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Str_Linha In Linhas_txt_array
                        DS_Linha_OK = Str_Linha.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1
                        ' PA keeps lines longer than 34 characters that have '0' at index 34, and
                        ' writes them with that character changed to '1'. Example: a line with '0'
                        ' there is written with '1'. A line with any other character there, or a
                        ' shorter line, is dropped.
                        Dim linhaAlterada As New StringBuilder(Str_Linha.ToString)

                        If DS_Linha_OK.Length > 34 Then
                            If linhaAlterada.Chars(34) = "0" Then
                                linhaAlterada.Remove(34, 1)
                                linhaAlterada.Insert(34, "1")
                                sw.WriteLine(linhaAlterada.ToString)
                                Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                            End If

                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If

                    Next

                    sw.Close()


                Case "SE"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' SE keeps a line when its first 8 characters are numeric and character 25
                        ' is 'H'. A line shorter than 26 characters throws.
                        If IsNumeric(DS_Linha_OK.Substring(0, 8)) Then

                            If DS_Linha_OK.Substring(25, 1) = "H" Then
                                sw.WriteLine(DS_Linha_OK.ToString())
                                Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                            End If

                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "BA"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' BA keeps a line when character 6 equals 2, compared as a number. A
                        ' non-numeric character there, or a line shorter than 7 characters,
                        ' throws.
                        If DS_Linha_OK.Substring(6, 1) = 2 Then
                            sw.WriteLine(DS_Linha_OK.ToString())
                            Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "MA"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' MA keeps any line longer than 30 characters, which is enough for the
                        ' spans Mostrar_dados reads.
                        If DS_Linha_OK.Length > 30 Then
                            sw.WriteLine(DS_Linha_OK.ToString())
                            Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "RS"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' RS keeps a line when its first ';' comes after the second character and
                        ' field 0 is non-blank.
                        If InStr(DS_Linha_OK, ";") > 2 Then
                            Dim multi As String() = Split(DS_Linha_OK, ";")

                            If Not Trim(multi(0)) = "" Then

                                sw.WriteLine(DS_Linha_OK.ToString())
                                Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1

                            End If

                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "MS"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each strLinha In Linhas_txt_array
                        DS_Linha_OK = strLinha.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1
                        Dim linhaAlterada As New StringBuilder(strLinha.ToString)

                        ' MS swaps character 28 between '0' and '1' and keeps the lines that hold
                        ' '1' after the swap, which are exactly those that held '0'. Example: a
                        ' '0' line is written with '1', a '1' line becomes '0' and is dropped, and
                        ' any other character is dropped. A line of 28 characters or fewer makes
                        ' Chars(28) throw.
                        If linhaAlterada.Chars(28) = "0" Then
                            linhaAlterada.Remove(28, 1)
                            linhaAlterada.Insert(28, "1")

                        ElseIf linhaAlterada.Chars(28) = "1" Then
                            linhaAlterada.Remove(28, 1)
                            linhaAlterada.Insert(28, "0")

                        End If

                        If linhaAlterada.Chars(28) = "1" Then
                            sw.WriteLine(linhaAlterada.ToString)
                            Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                        End If

                        ' MS stops at the cap without a message.
                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            Exit For
                        End If
                    Next

                    sw.Close()

                Case "GO"
                    Nr_Linha_Arquivo_Original = 0
                    Nr_Linha_Arquivo_Novo = 0 'Essa variável conta os registros do novo arquivo (filtrado)
                    NOME_ARQUIVOG = fileName & "_filtrado.txt"
                    Dim sw As StreamWriter = File.CreateText(NOME_ARQUIVOG)

                    For Each Linha_Original In Linhas_txt_array
                        DS_Linha_OK = Linha_Original.ToString
                        Nr_Linha_Arquivo_Original = Nr_Linha_Arquivo_Original + 1

                        ' GO keeps a line when it is longer than 50 characters and its first 8
                        ' characters are not all zeros.
                        If DS_Linha_OK.Length > 50 Then
                            If Not DS_Linha_OK.Substring(0, 8) = "00000000" Then
                                sw.WriteLine(DS_Linha_OK.ToString())
                                Nr_Linha_Arquivo_Novo = Nr_Linha_Arquivo_Novo + 1
                            End If
                        End If

                        If Nr_Linha_Arquivo_Novo = Nr_Limite_Linhas_Novo_Arquivo Then
                            MsgBox("O limite de linhas especificado para um novo arquivo filtrado foi excedido")
                            Exit For
                        End If

                    Next

                    sw.Close()


            End Select

            ' The caller reads this path twice, once to count its lines and once to process them.
            Return NOME_ARQUIVOG

        Catch ex As Exception
            ' After reporting, the function ends without a Return, so the caller receives Nothing.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Function


    ''' <summary>
    ''' Returns "" when EhInscricaoEstadualValida accepts the IE for the UF and a fixed message
    ''' otherwise. Any exception also produces the message. The strip below lets both raw and masked
    ''' IEs validate the same way.
    ''' </summary>
    Public Function CheckIE(ByVal sIE As String, ByVal sUF As String) As String

        Dim sError As String

        Try

            ' Removing '/', '-' and '.' means a masked value such as 123.456.789 is checked as
            ' 123456789.
            sIE = (Replace(sIE, "/", "", , , CompareMethod.Binary))
            sIE = (Replace(sIE, "-", "", , , CompareMethod.Binary))
            sIE = (Replace(sIE, ".", "", , , CompareMethod.Binary))

            ' The validation rule for each UF lies entirely in this extension method. This
            ' function only adapts its Boolean to the "" or message convention that atualiza_banco
            ' tests.
            If Not Mivorio.Empresarial.Utilitarios.Extensions.InscricaoEstadualExtensions.EhInscricaoEstadualValida(sIE, sUF) Then
                sError = "Inscrição Estadual Inválida."

            Else
                sError = ""

            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
            sError = "Inscrição Estadual Inválida."

        End Try

        Return sError

    End Function


    ''' <summary>
    ''' Formats a CPF or CNPJ for matching against NR_CPFCNPJ. Fourteen or more characters take the
    ''' CNPJ mask, anything shorter the CPF mask. Example: 12345678901 becomes 123.456.789-01.
    ''' </summary>
    Public Function Formata_CNPJ_CPF(ByVal Nr_CPFCNPJ As String) As String

        Dim DS_CPFCNPJ As String = Nr_CPFCNPJ

        Try
            Dim mascara As MaskedTextProvider

            ' The CNPJ mask uses 'A' (alphanumeric) positions. The CPF mask uses '9', which
            ' accepts a digit or a space.
            If Len(Nr_CPFCNPJ) >= 14 Then
                mascara = New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")

            Else
                mascara = New MaskedTextProvider("999\.999\.999\-99")

            End If

            Call mascara.Set(DS_CPFCNPJ)

            ' ToString includes the mask literals, which is what turns the digits into the
            ' punctuated form.
            DS_CPFCNPJ = mascara.ToString

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

        ' On an exception, the unformatted input is returned.
        Return DS_CPFCNPJ

    End Function


    ''' <summary>
    ''' Reads DS_MARCARA_INSCRICAO for the UF from TBL_ENDERECO_ESTADOS. Returns "" when no row is
    ''' found or on any error.
    ''' </summary>
    Public Function Mascara_IE(ByVal Ds_UF As String) As String

        Dim da As OleDb.OleDbDataAdapter
        Dim ds As System.Data.DataTable
        Dim DS_IE As String

        Try
            da = New OleDb.OleDbDataAdapter("SELECT DS_UF, DS_MARCARA_INSCRICAO FROM DBO.TBL_ENDERECO_ESTADOS " & _
                                                        "WHERE DS_UF = '" & Ds_UF & "'", Variaveis.CnBanco.ConnectionString)

            ds = New System.Data.DataTable
            da.Fill(ds)

            ' State 1 is ADO's adStateOpen. An open CnBanco is closed and reopened, and a closed
            ' one is simply opened. An open failure is only shown in a message box and the method
            ' carries on.
            If Variaveis.CnBanco.State = 1 Then Variaveis.CnBanco.Close()

            Try
                Variaveis.CnBanco.Open()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, My.Application.Info.Title)
            End Try

            ' Filters on the form field UF, not on Ds_UF. Mostrar_dados passes UF, so the two
            ' agree there. With no matching row, (0) throws and the catch returns "".
            DS_IE = ds.Select("DS_UF= '" & UF & "'")(0)("DS_MARCARA_INSCRICAO")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
            DS_IE = ""
        End Try

        Return DS_IE

    End Function


    ''' <summary>
    ''' Counts lines with the same ReadAllLines call that Mostrar_dados loops over, so the progress
    ''' bar's Value ends exactly at this Maximum.
    ''' </summary>
    Public Function CONTAR_LINHAS(ByVal arquivo As String) As Integer
        Dim X As Integer = 0

        Dim Linhas_txt_array As String() = File.ReadAllLines(arquivo)

        For Each Linha_Original In Linhas_txt_array
            X = X + 1
        Next

        Return X
    End Function

    ''' <summary>
    ''' Closes the found list and lets Definir_nao_encontrados flag the unmatched entities. It then
    ''' shows the found entities of the UF from SEL_ENTIDADES sorted by code or, if none was found,
    ''' offers the whole UF. The reset at the end sits after the Try, so it also runs after an
    ''' error.
    ''' </summary>
    Public Sub Carregar_GRID(ByVal Cod_Form As Integer)
        Try
            ' "(12, 45" becomes "(12, 45)". With no match, "(" becomes "()".
            Ds_CD_Encontradas = Ds_CD_Encontradas & ")"
            Definir_nao_encontrados(Cod_Form, UF)
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As System.Data.DataTable

            ' "()" cannot be used as an IN list, so the case with no match takes the separate
            ' branch below.
            If Not Ds_CD_Encontradas = "()" Then
                da = New OleDb.OleDbDataAdapter("SELECT CD_ENTIDADE, " & _
                                                            "DS_UF, " & _
                                                            "DS_CIDADE, " & _
                                                            "NR_CPFCNPJ, " & _
                                                            "NR_IE, " & _
                                                            "CASE WHEN X_ATIVO = 1 THEN 'ATIVO' ELSE 'INATIVO' END AS X_ATIVO, " & _
                                                            "DS_ENTIDADE, " & _
                                                            "DS_COMENTARIO " & _
                                                            " FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE IN " & Ds_CD_Encontradas & " AND CD_CIDADE IN " & _
                                                            "(SELECT CD_CIDADE FROM TBL_ENDERECO_CIDADES WHERE DS_UF = '" & UF & "')" _
                                                            , Variaveis.CnBanco.ConnectionString)

                ds = New System.Data.DataTable
                da.Fill(ds)

                Dim filtro As System.Data.DataView = ds.DefaultView
                ' Sorts through the DataView handed to the grid, so the table itself keeps the
                ' server's row order.
                filtro.Sort = "CD_ENTIDADE"
                dgv_Pesquisa.DataSource = filtro
                Alinha_Header()

            Else
                ' With nothing found, the grid is filled only if the user answers Yes. Otherwise
                ' it keeps the cleared state left by the UF change.
                If MsgBox("Nenhum Registro Da Base De Dados Foi Encontrado No Arquivo. Clique em 'Sim' Para Exibir Todos os Registros de " & UF & ".", MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
                    da = New OleDb.OleDbDataAdapter("SELECT CD_ENTIDADE, " & _
                                                           "DS_UF, " & _
                                                           "DS_CIDADE, " & _
                                                           "NR_CPFCNPJ, " & _
                                                           "NR_IE, " & _
                                                           "CASE WHEN X_ATIVO = 1 THEN 'ATIVO' ELSE 'INATIVO' END AS X_ATIVO, " & _
                                                           "DS_ENTIDADE, " & _
                                                           "DS_COMENTARIO " & _
                                                           " FROM DBO.SEL_ENTIDADES WHERE " & _
                                                           "CD_CIDADE IN (SELECT CD_CIDADE FROM TBL_ENDERECO_CIDADES WHERE DS_UF = '" & UF & "')" _
                                                           , Variaveis.CnBanco.ConnectionString)

                    ds = New System.Data.DataTable
                    da.Fill(ds)

                    Dim filtro As System.Data.DataView = ds.DefaultView
                    filtro.Sort = "CD_ENTIDADE"
                    dgv_Pesquisa.DataSource = filtro
                    Alinha_Header()
                End If
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
        ' Prepares the list for the next run without requiring a UF change.
        Ds_CD_Encontradas = "("
        Nr_Quantidade_CD_Encontradas = 0
    End Sub


    ''' <summary>
    ''' Appends a not-found warning, stamped with server time, to the comment of every entity of UF
    ''' that is absent from the found list and whose NR_IE is not 'ISENTO' (a comment of five
    ''' characters or fewer is replaced by it), and logs each change.
    ''' When the list is "()" (length 2), every such entity of the UF is marked.
    ''' </summary>
    Public Sub Definir_nao_encontrados(ByVal Cod_Form As String, ByVal UF As String)


        Try
            Procedures.Loading_Inicia()
            ' Server time, unlike atualiza_banco's DateTime.Now, so the two kinds of comment stamp
            ' can differ by clock skew.
            Dim dt_atual As String = Busca_DataHora_Servidor(Enum_tipo_busca_DataHora_Servidor.Completa)
            Dim Ds_Comentario As String = Busca_DataHora_Servidor(Enum_tipo_busca_DataHora_Servidor.Completa)
            Dim Ds_Nome_Usuario As String = "Rotina Validadora"
            Dim Cd_Entidade As Integer = 0
            Dim DS_COMENTARIO_ANT As String = String.Empty
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As System.Data.DataTable

            If Ds_CD_Encontradas.Length > 2 Then
                ' NR_IE != 'ISENTO' also leaves out rows whose NR_IE is NULL, because a comparison
                ' with NULL is not true. COMENTARIO_ATUAL computes the new comment on the server
                ' so that the log can record it. For a NULL comment the concatenation yields NULL
                ' under SQL Server's default setting, which is why the else branch writes its own
                ' text.
                Ds_String_Auxiliar = "SELECT CD_ENTIDADE, " & _
                                 "DS_COMENTARIO AS COMENTARIO_ANT, " & _
                                 "(SUBSTRING(DS_COMENTARIO, 0, 200) + '||>> Atenção!  >> Registro Não Encontrado Na Lista de IE ativas de " & UF & _
                                 " na rotina realizada em " & _
                                 dt_atual & "') AS COMENTARIO_ATUAL " & _
                                 " FROM TBL_ENTIDADES " & _
                                 " WHERE CD_CIDADE IN (SELECT CD_CIDADE FROM TBL_ENDERECO_CIDADES WHERE CD_ENTIDADE NOT IN " & Ds_CD_Encontradas & ") " & _
                                 " AND NR_IE != 'ISENTO' AND CD_CIDADE IN (SELECT CD_CIDADE FROM TBL_ENDERECO_CIDADES WHERE DS_UF = '" & UF & "')"


            Else
                Ds_String_Auxiliar = "SELECT CD_ENTIDADE, " & _
                                "DS_COMENTARIO AS COMENTARIO_ANT, " & _
                                " (SUBSTRING(DS_COMENTARIO, 0, 200) + '||>> Atenção!  >> Registro Não Encontrado Na Lista de IE ativas de " & UF & _
                                " na rotina realizada em " & _
                                dt_atual & "') AS COMENTARIO_ATUAL " & _
                                " FROM TBL_ENTIDADES  " & _
                                " WHERE CD_CIDADE IN (SELECT CD_CIDADE FROM TBL_ENDERECO_CIDADES WHERE DS_UF = '" & UF & "')" & _
                                " AND NR_IE != 'ISENTO' "

            End If

            da = New OleDb.OleDbDataAdapter(Ds_String_Auxiliar, Variaveis.CnBanco.ConnectionString)
            ds = New System.Data.DataTable

            ' 120 seconds instead of the provider's default, for a query that covers all entities
            ' of the UF.
            da.SelectCommand.CommandTimeout = 120
            da.Fill(ds)

            ProgressBar.Value = 0
            ' The progress bar is reused here and counts the flagged entities.
            ProgressBar.Maximum = ds.Rows.Count

            For Each rowCLOSE As DataRow In ds.Rows

                Dim findCns() As Data.DataRow
                Dim DS_COMENTARIO_RETORNO As String

                Cd_Entidade = rowCLOSE("CD_ENTIDADE")

                ' Selects the rows with this code from the same result. The first of them supplies
                ' both the old and the new comment text.
                findCns = ds.Select("CD_ENTIDADE = '" & Cd_Entidade & "'")

                ' A comment longer than 5 characters gets the warning appended, and the log uses
                ' COMENTARIO_ATUAL. DBNull.ToString is "", so a NULL comment takes the else
                ' branch, as does a short one such as "ok", which is replaced.
                If findCns(0)("COMENTARIO_ANT").ToString.Length > 5 Then
                    DS_COMENTARIO_ANT = findCns(0)("COMENTARIO_ANT")
                    DS_COMENTARIO_RETORNO = findCns(0)("COMENTARIO_ATUAL")

                    ' Applies the same prefix-plus-warning expression that produced
                    ' COMENTARIO_ATUAL, so the stored value matches what the log records.
                    Variaveis.CnBanco.Execute(" UPDATE DBO.TBL_ENTIDADES SET DS_COMENTARIO = SUBSTRING(DS_COMENTARIO, 0, 200) + " & _
                                              "'||>> Atenção!  >> Registro Não Encontrado Na Lista de IE ativas de " & UF & _
                                              " na rotina realizada em " & _
                                              dt_atual & "' " & _
                                              " WHERE CD_ENTIDADE = " & Cd_Entidade & "")

                    ' Logs through CnBanco_Log, with both comment texts passed through
                    ' Formata_Texto_SQL.
                    Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                                  "(CD_USUARIO           " & _
                                                  ",CD_FORMULARIO  " & _
                                                  ",CD_CHAVE_TABELA" & _
                                                  ",    DS_FORMULARIO     " & _
                                                  ",   DS_NOMEFORM  " & _
                                                  ",            DS_DATABASE_LOG" & _
                                                  ",              DT_LOG " & _
                                                  ",     DS_CAMPO " & _
                                                  ",           DS_DADOS_ANTERIORES  " & _
                                                  ",        DS_DADOS_ATUAIS            " & _
                                                  ", DS_TABELA      " & _
                                                  ",         DS_LOGIN)" & _
                                                  "VALUES  (" & Variaveis.Codigo_Usuario & " , " & Cod_Form & ", " & Cd_Entidade & _
                                                  ", '" & Me.Name & _
                                                  "' ,  '" & Me.Text & _
                                                  "', '" & Variaveis.CnBanco.DefaultDatabase & _
                                                  "', GETDATE(), " & _
                                                  "'X_Comentários' , '" & _
                                                  Formata_Texto_SQL(DS_COMENTARIO_ANT) & "', '" & Formata_Texto_SQL(DS_COMENTARIO_RETORNO) & _
                                                  "', 'TBL_ENTIDADES', '" & Formata_Texto_SQL(frm_Principal.st_Usuario.Text) & " - " & Ds_Nome_Usuario & "')")
                Else
                    ' A NULL or short comment is replaced by the warning, and the log records the
                    ' previous value, a NULL one as the text "NULO".
                    Variaveis.CnBanco.Execute(" UPDATE DBO.TBL_ENTIDADES SET DS_COMENTARIO =  " & _
                                              "'||>> Atenção!  >> Registro Não Encontrado Na Lista de IE ativas de " & UF & _
                                              " na rotina realizada em " & _
                                              dt_atual & "' " & _
                                              " WHERE (CD_ENTIDADE = " & Cd_Entidade & ")")

                    ' IIf evaluates both arms, so Formata_Texto_SQL also runs for a DBNull
                    ' comment. It returns "" there, and the NULL arm's "NULO" is what gets logged.
                    Variaveis.CnBanco_Log.Execute("INSERT INTO DBO.TBL_LOG " & _
                                              "(    CD_USUARIO           " & _
                                              ",CD_FORMULARIO  " & _
                                              ",CD_CHAVE_TABELA" & _
                                              ",    DS_FORMULARIO     " & _
                                              ",     DS_NOMEFORM  " & _
                                              ",       DS_DATABASE_LOG" & _
                                              ",         DT_LOG " & _
                                              ",     DS_CAMPO " & _
                                              ",                 DS_DADOS_ANTERIORES                                                            " & _
                                              ",                   DS_DADOS_ATUAIS " & _
                                              ",                        DS_TABELA      " & _
                                              ",                 DS_LOGIN                                            )" & _
                                              "VALUES  (" & Variaveis.Codigo_Usuario & " , " & Cod_Form & ", " & Cd_Entidade & _
                                              ",  '" & Me.Name & _
                                              "' ,  '" & Me.Text & _
                                              "', '" & Variaveis.CnBanco.DefaultDatabase & _
                                              "', GETDATE() , 'X_Comentários' ,               '" & _
                                              IIf(IsDBNull(findCns(0)("COMENTARIO_ANT")), "NULO", Formata_Texto_SQL(findCns(0)("COMENTARIO_ANT"))) & "' ,  '" & _
                                              "||>> Atenção!  >> Registro Não Encontrado Na Lista de IE ativas de " & UF & _
                                              " na rotina realizada em " & _
                                              dt_atual & "' , 'TBL_ENTIDADES', '" & Formata_Texto_SQL(frm_Principal.st_Usuario.Text) & " - " & Ds_Nome_Usuario & "')")

                End If
                ' One step per selected entity, whichever branch it took.
                ProgressBar.Value += 1
            Next

            Call Procedures.Loading_Fim()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point of an import. It requires a picked file, refuses names ending in .zip, and
    ''' requires a UF, in that order, before calling Mostrar_dados. UF is re-read from the combo
    ''' here, so the file-pick step's value is not relied on.
    ''' </summary>
    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Try

            UF = cmb_UF.SelectedItem
            If fileName = "" Then
                MsgBox("Arquivo Inválido Para a Execução do Comando, Selecione um Arquivo de Texto Válido.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            ' The test is case-sensitive, so a name ending in ".ZIP" passes it and is read as text
            ' by the filter.
            If fileName.EndsWith(".zip") Then
                MsgBox("O Arquivo Selecionado Está Compactado, Descompacte-o Para Tornar Possível a Execução Do Procedimento. Clique no Botão de Ajuda Para Mais Detalhes.", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If

            If UF = "" Then
                MsgBox("Campo Obrigatório 'UF' Não Indicado, Por Favor, Indique-o", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If


            Mostrar_dados()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Fechar_Janela_Click(sender As Object, e As EventArgs) Handles btn_Fechar_Janela.Click
        Try
            ' Closing only happens on Yes. No leaves the form and its run state as they are.
            If MessageBox.Show("Deseja Sair?", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Close()

            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The help text describes the manual flow: choose the UF, download, unpack, pick the text
    ''' file, then execute.
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        MsgBox("Escolha o Estado o Qual Deseja Trabalhar na Opção 'UF' e Faça o Download do Arquivo de Contribuintes.  " & vbCrLf & _
               "Para Fazer a Atualização de IE´s Indique de que Estado é o Arquivo no Campo 'UF', Clique no Botão 'Localizar', se o Arquivo Estiver em uma Pasta Compactada, Clique Com o Botão Direito do Mouse Sobre a Pasta e Procure a Opção 'Extrair Aqui', Descompacte a Pasta, Selecione o Arquivo de Texto que Contém os Dados dos Contribuintes Ativos e Clique no Botão Executar na Parte Superior da Tela. Aguarde o Processo ser Concluido (Aproximadamente 30 Segundos), Será Mostrado uma Mensagem Sobre as Estatísticas da Pesquisa (Dados Modificados, Dados já Atualizados, Entre Outros), Também Será Mostrado na Tela em Forma de Tabela, os Registros que Foram Encontrados na Base de Dados e tiveram seus valores Modificados e/ou Atualizados. Caso Nenhum Registro Tenha Sido Modificado, Você Pode Optar Por Exibir Todos os Registros Do Estado em Questão. Clicando em 'Sim' na Caixa de Diálogo que Irá Ser Mostrada Na Tela.", MsgBoxStyle.Information, My.Application.Info.Title)
    End Sub

    ''' <summary>
    ''' Images come from the shared Variaveis.img_Menus by fixed index. An index beyond the list's
    ''' size raises an error, which is shown with Err.Description.
    ''' </summary>
    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = Variaveis.img_Menus
            btn_Ajuda.Image = Variaveis.img_Menus.Images(7)
            btn_Executar.Image = Variaveis.img_Menus.Images(20)
            btn_Fechar_Janela.Image = Variaveis.img_Menus.Images(9)

        Catch
            MsgBox(Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Column lookups are by name, so the grid must be bound to a result with all eight columns, as
    ''' Carregar_GRID's SEL_ENTIDADES queries provide. A missing column makes the indexer return
    ''' Nothing, and the resulting error goes to Trata_Erros.
    ''' </summary>
    Private Sub Alinha_Header()
        Try

            dgv_Pesquisa.Columns("CD_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("X_ATIVO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("Nr_CPFCNPJ").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("DS_CIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("DS_UF").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("Nr_IE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("DS_COMENTARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("DS_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' Set after binding, so the columns already generated stay. The next DataSource change
            ' does not regenerate them.
            dgv_Pesquisa.AutoGenerateColumns = False
            dgv_Pesquisa.AllowUserToAddRows = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Probes a URL by creating a request and closing its response. Any exception yields False: a
    ''' malformed address, a connection failure, or for HTTP a status of 400 or above.
    ''' </summary>
    Public Function CheckAddress(ByVal URL As String) As Boolean
        Dim WR As Net.WebRequest
        Try
            WR = Net.WebRequest.Create(URL)
            ' Uses the request's default method, which for HTTP is GET. The response is closed
            ' right away, so the body is not read.
            WR.GetResponse.Close()
            WR.Abort()


        Catch ex As Exception
            Return False
        End Try
        Return True


    End Function

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a '...' SQL literal; for example, it's
    ''' becomes it''s. Convert.ToString returns "" for Nothing and for DBNull, so NULL columns log
    ''' as empty text.
    ''' </summary>
    Private Function Formata_Texto_SQL(ByVal valor As Object) As String
        Return Convert.ToString(valor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Runs SQL with '?' placeholders on an ADO connection. Each value in valores is bound
    ''' positionally as an input Unicode string in the order given, so the argument order must
    ''' follow the placeholder order in the SQL text.
    ''' </summary>
    Private Sub Executa_Comando(ByVal conexao As ADODB.Connection, ByVal sql As String, ByVal ParamArray valores() As String)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = conexao
        cmd.CommandText = sql
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        For Each valor As String In valores
            ' Math.Max gives an empty or Nothing value a declared size of 1, because ADO does not
            ' accept a variable-length parameter of size 0.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(valor)), valor))
        Next
        cmd.Execute()
    End Sub

End Class
