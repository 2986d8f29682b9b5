' Exports the entities found on notes issued within a date range to a fixed-width ASCII text file,
' then may upload that file to the branch's FTP folder. The routine validates the form fields and
' queries SEL_ENTIDADES for every entity code found in TBL_NOTAS_FATURAMENTO or TBL_NOTAS_EMITIDAS
' for the period. It writes one padded line per entity. It then reads the FTP settings for the
' company and branch, and sends the file only when uploading is enabled and fully configured.
' Status text, the progress bar and a TreeView summary report progress, with Loading_Inicia and
' Loading_Fim around the work.
#Region "Imports"
Imports ADODB
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.Windows.Forms.TabControl
Imports Microsoft.VisualBasic
Imports System.Security
Imports System.GC
Imports System.Threading.Thread
Imports Mivorio.Empresarial.Entities
#End Region

Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    Private Sub Gerar_Arquivo_Entidades_NFE()

        Dim dtArquivo As DateTime 
        dtArquivo = Funcoes.Busca_DataHora_Servidor(1)
        Dim str_NomeArquivo As String
        ' The name is six digits, two each for year, month and day, taken from the value
        ' Busca_DataHora_Servidor(1) returns rather than from Now.
        str_NomeArquivo = Format(dtArquivo, "yy") & Format(dtArquivo, "MM") & Format(dtArquivo, "dd")
        Dim str_Caminho As String
        ' The local file gets a "_Q" suffix, but the FTP copy is named without it.
        str_Caminho = txt_Caminho_Arquivo.Text & "\" & str_NomeArquivo & "_Q" & ".txt"

        ' The folder is created before the fields are validated, so it exists even when validation
        ' then stops the run.
        If Not Directory.Exists(txt_Caminho_Arquivo.Text) Then Directory.CreateDirectory(txt_Caminho_Arquivo.Text)
        If Not IsDate(txt_DtInicial.Text) Then Provider_Erro(ErrorProvider, txt_DtInicial, "O Data Inicial é Obrigatória.")
        If Not IsDate(txt_DtFinal.Text) Then Provider_Erro(ErrorProvider, txt_DtFinal, "O Data Final é Obrigatória.")
        If Not IsNumeric(txt_Empresa.Text) Then Provider_Erro(ErrorProvider, txt_Empresa, "O Código da Empresa é Obrigatório.")
        If Not IsNumeric(txt_Filial.Text) Then Provider_Erro(ErrorProvider, txt_Filial, "O Código da Filial é Obrigatório.")

        ' Each failing check above only flags its control. The run stops here, before any file is
        ' opened, when Verifica_ErrorProvider returns True, and Seta_Foco_Erro receives the form.
        If Verifica_ErrorProvider(Me, ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Seta_Foco_Erro(ErrorProvider, Me)
            Exit Sub
        End If

        ' False overwrites a file of the same name from an earlier run with the same date.
        ' Encoding.ASCII writes any non-ASCII character, such as an accented letter, as "?".
        Dim FS = New StreamWriter(str_Caminho, False, System.Text.Encoding.ASCII)

        Dim Tb As Recordset = Nothing

        Try

            Tb = New Recordset
            Dim Sql, s_Sql As String
            Dim Dv_cpfcnpj As String = ""
            Dim Dv_Rg As String = ""

            ' Set to Now at the start of each run.
            Dim dtInicio As Date = Now()
            Static dtFim As Date
            Dim TempoDecorrido As TimeSpan

            Tb.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount below return the real row count, which the
            ' empty check and the progress bar depend on.
            Tb.CursorLocation = CursorLocationEnum.adUseClient

            With Tb
                s_Sql = "(CD_ENTIDADE > 0)"
                ' The same date filter is applied to both tables. Dates are sent as yyyy-MM-dd
                ' with CONVERT style 102, and BETWEEN includes both ends.
                s_Sql = s_Sql & " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
                ' UNION merges the codes from both tables and drops duplicates, so an entity
                ' present in both is exported only once.
                Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ, NR_IE, NR_RG, DT_CADASTRO, DS_ENDERECO, DS_BAIRRO, NR_CEP, NR_NUMERO, DS_EMAIL, DS_CIDADE, DS_UF " & _
                      "FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE IN(SELECT CD_CLIENTE  FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (" & s_Sql & ") UNION SELECT CD_ENTIDADE FROM DBO.TBL_NOTAS_EMITIDAS    WHERE (" & s_Sql & "))"
                .Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                ' With no rows, the file already created stays on disk empty and nothing is
                ' uploaded.
                If .RecordCount = 0 Then
                    MsgBox("Nenhuma Entidade a ser Gerada. Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    FS.Close()
                    Exit Sub
                End If

                Loading_Inicia()

                If .RecordCount > 0 Then

                    st_Status.Text = "Aguarde... Gerando Clientes."
                    Application.DoEvents()
                    ' Maximum equals the row count and the loop adds one per row, so the bar ends
                    ' exactly full.
                    ProgressBar.Visible = True : ProgressBar.Value = 0 : ProgressBar.Maximum = .RecordCount

                    Do While Not .EOF

                        Dv_Rg = ""

                        ' Dots, dashes and slashes are stripped. ToString turns a null into an
                        ' empty string, which then falls to the "F" branch.
                        Dv_cpfcnpj = Replace(.Fields("NR_CPFCNPJ").Value.ToString, ".", "", 1, -1, vbBinaryCompare)
                        Dv_cpfcnpj = Replace(Dv_cpfcnpj, "-", "", 1, -1, vbBinaryCompare)
                        Dv_cpfcnpj = Replace(Dv_cpfcnpj, "/", "", 1, -1, vbBinaryCompare)

                        ' Each {0,n} right-aligns the value in n characters with leading spaces
                        ' but never cuts longer text, so Mid does the cutting. For example, code
                        ' 123 is written as five spaces followed by "123".
                        FS.Write(String.Format("{0,8}", .Fields("CD_ENTIDADE").Value))
                        FS.Write(String.Format("{0,42}", Mid(.Fields("DS_ENTIDADE").Value, 1, 42)))
                        FS.Write(String.Format("{0,39}", Mid(If(IsDBNull(.Fields("DS_FANTASIA").Value), "", .Fields("DS_FANTASIA").Value), 1, 39)))

                        ' Exactly 14 digits after stripping writes "J" and takes the document from
                        ' NR_IE. Any other length, for example 11, writes "F" and takes NR_RG,
                        ' stripped the same way.
                        If Len(Dv_cpfcnpj) = 14 Then

                            FS.Write("J")

                            If Not IsDBNull(.Fields("NR_IE").Value) Then
                                Dv_Rg = Replace(.Fields("NR_IE").Value, ".", "", 1, -1, vbBinaryCompare)
                                Dv_Rg = Replace(Dv_Rg, "-", "", 1, -1, vbBinaryCompare)
                                Dv_Rg = Replace(Dv_Rg, "/", "", 1, -1, vbBinaryCompare)
                            End If

                        Else

                            FS.Write("F")

                            If Not IsDBNull(.Fields("NR_RG").Value) Then
                                Dv_Rg = Replace(.Fields("NR_RG").Value, ".", "", 1, -1, vbBinaryCompare)
                                Dv_Rg = Replace(Dv_Rg, "-", "", 1, -1, vbBinaryCompare)
                                Dv_Rg = Replace(Dv_Rg, "/", "", 1, -1, vbBinaryCompare)
                            End If

                        End If

                        ' A missing or blank document becomes 26 spaces, keeping the column at its
                        ' width.
                        If Trim(Dv_Rg) = "" Then
                            Dv_Rg = Space(26)
                        End If

                        ' The document columns are 19 and 26 wide. A longer value is not cut, so
                        ' it shifts every later column on the line.
                        FS.Write(String.Format("{0,19}", Dv_cpfcnpj))
                        FS.Write(String.Format("{0,26}", Dv_Rg))
                        ' The registration date takes 10 characters, and the "1" after it is a
                        ' fixed one-character field.
                        FS.Write(Format(CDate(.Fields("DT_CADASTRO").Value), "dd/MM/yyyy"))
                        FS.Write("1")
                        ' The street is cut to 35 characters and a numeric house number is padded to
                        ' 4 digits (any other value is cut to 4), giving at most 39 characters in a
                        ' 40-wide column. For example, 12
                        ' becomes "0012". A number above 9999 makes the text longer.
                        FS.Write(String.Format("{0,40}", Mid(.Fields("DS_ENDERECO").Value, 1, 35) & If(IsNumeric(.Fields("NR_NUMERO").Value), Format(CDbl(.Fields("NR_NUMERO").Value), "0000"), If(IsDBNull(.Fields("NR_NUMERO").Value), "", Mid(CStr(.Fields("NR_NUMERO").Value), 1, 4)))))
                        ' The district is cut to 26 characters but padded to 30, so it starts with
                        ' at least 4 spaces.
                        FS.Write(String.Format("{0,30}", Mid(.Fields("DS_BAIRRO").Value, 1, 26)))
                        ' The postal code and the state are written without padding, so their
                        ' widths follow the stored data.
                        FS.Write(Replace(.Fields("NR_CEP").Value, "-", "", 1, -1, vbBinaryCompare))
                        FS.Write(String.Format("{0,25}", Mid(.Fields("DS_CIDADE").Value, 1, 25)))
                        FS.Write(.Fields("DS_UF").Value)
                        FS.WriteLine()

                        ProgressBar.Value = ProgressBar.Value + 1
                        .MoveNext()

                    Loop

                End If

            End With

            ' The local file is finished before any FTP work starts, so an FTP failure below
            ' leaves it complete on disk.
            FS.Close()

            If Tb.State = ObjectStateEnum.adStateOpen Then
                Tb.Close()
            End If

            ' With Tb set to Nothing, the Catch block skips closing it.
            Tb = Nothing


            st_Status.Text = "Aguarde... Buscando Configurações Gravar NF-e OnLine."
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            Dim TbFTP As New Recordset
            TbFTP.ActiveConnection = CnBanco
            TbFTP.CursorLocation = CursorLocationEnum.adUseClient

            Sql = "SELECT DS_ENDERECO_FTP_DEMAIS_ARQUIVOS, DS_ENDERECO_FTP_NFE, DS_ENDERECO_FTP_CTE, X_ENDERECO_FTP_NFE_CNPJ, X_GRAVA_XML_NFE_FTP, X_GRAVA_XML_CTE_FTP, DS_USUARIO_FTP, DS_SENHA_FTP " & _
                  "FROM DBO.TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS " & _
                  "WHERE (CD_EMPRESA = " & CLng(txt_Empresa.Text) & ") AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ")"

            TbFTP.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            Sql = String.Empty

            'Gerencia FTP
            If (TbFTP.RecordCount > 0) AndAlso (TbFTP.Fields("X_GRAVA_XML_NFE_FTP").Value = True) Then

                ' Each missing setting (folder address, user, password) shows its own message,
                ' restores the cursor, progress bar and loading state, and returns. The local file
                ' is already written.
                If IsDBNull(TbFTP.Fields("DS_ENDERECO_FTP_DEMAIS_ARQUIVOS").Value) Then
                    MsgBox("Endereço FTP para Gravar Arquivos não está Configurado para a Filial Atual!" & vbNewLine & "Não é Possível Gravar/Disponibilizar o Arquivo OnLine." & vbNewLine & "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Cursor.Current = Cursors.Default
                    TbFTP.Close() : ProgressBar.Visible = False : Loading_Fim()
                    Exit Sub
                End If

                If IsDBNull(TbFTP.Fields("DS_USUARIO_FTP").Value) Then
                    MsgBox("Usuário FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbNewLine & "Não é Possível Gravar/Disponibilizar o Arquivo OnLine." & vbNewLine & "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Cursor.Current = Cursors.Default
                    TbFTP.Close() : ProgressBar.Visible = False : Loading_Fim()
                    Exit Sub
                End If

                If IsDBNull(TbFTP.Fields("DS_SENHA_FTP").Value) Then
                    MsgBox("Senha FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbNewLine & "Não é Possível Gravar/Disponibilizar o Arquivo OnLine." & vbNewLine & "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Cursor.Current = Cursors.Default
                    TbFTP.Close() : ProgressBar.Visible = False : Loading_Fim()
                    Exit Sub
                End If

                Dim str_EnderecoFTP, str_UsuarioFTP, str_SenhaFTP As String

                str_EnderecoFTP = TbFTP.Fields("DS_ENDERECO_FTP_DEMAIS_ARQUIVOS").Value
                str_UsuarioFTP = TbFTP.Fields("DS_USUARIO_FTP").Value
                str_SenhaFTP = TbFTP.Fields("DS_SENHA_FTP").Value

                Dim Arquivo As String = str_Caminho

                '---------------------------------------------------------------------------
                'Nome com que o arquivo é gravado no FTP
                Dim str_NomeArquivoEnvio As String = str_NomeArquivo & ".txt"
                ' The remote address is the configured folder, a "/", then the date name with
                ' ".txt".
                Dim ftpRequest As FTPWebRequest
                ftpRequest = CType(FTPWebRequest.Create(str_EnderecoFTP), FTPWebRequest)

                'Endereço do ftp, inclua o nome do arquivo no fim do endereço
                ftpRequest = CType(FTPWebRequest.Create(str_EnderecoFTP & "/" & str_NomeArquivoEnvio), FTPWebRequest)

                'Tipo do método de envio
                ftpRequest.Method = WebRequestMethods.Ftp.UploadFile

                'Identificação do usuário FTP
                ftpRequest.Credentials = New NetworkCredential(str_UsuarioFTP, str_SenhaFTP)

                'Como o Streams trabalha com Bytes, são necessário a leitura do arquivo em Bytes
                Dim bfile() As Byte

                st_Status.Text = "Aguarde... Lendo Arquivo para Envio."
                Application.DoEvents()
                ' The whole file is read into memory and written to the request stream in one
                ' call.
                bfile = File.ReadAllBytes(Arquivo)

                st_Status.Text = "Aguarde... Enviando Arquivo para o FTP."

                Application.DoEvents()

                Try

                    ' Server errors from the connection or transfer surface as WebException and
                    ' are handled below. Any other exception type goes to the outer Catch.
                    Using reqStream As Stream = ftpRequest.GetRequestStream()
                        reqStream.Write(bfile, 0, bfile.Length)
                        reqStream.Close()
                        reqStream.Dispose()
                    End Using

                Catch ex As WebException

                    ' A message containing "File unavailable" is reported as a folder missing on
                    ' the server. Any other WebException gets the general message.
                    If ex.Message.ToString.IndexOf("File unavailable") >= 0 Then
                        MsgBox("Pasta não Está Configurada no FTP!" & vbNewLine & "Não é Possível Disponibilizar o Arquivo no FTP." & vbNewLine & "Erro Original: " & ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Else
                        MsgBox("Não é Possível Disponibilizar o Arquivo no FTP" & vbNewLine & "Motivo: " & ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If

                    ' After a failed upload, the settings recordset is closed and the UI restored
                    ' before returning, and the local file remains.
                    TbFTP.Close() : ProgressBar.Visible = False : Loading_Fim()
                    Cursor.Current = Cursors.Default
                    Exit Sub

                End Try

                '---------------------------------------------------------------------------

                MsgBox("ARQUIVO FOI ENVIADO PARA O FTP COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

            End If

            TbFTP.Close()
            TbFTP = Nothing

            st_Status.Text = "Pronto."

            Cursor.Current = Cursors.Default

            'Gerencia Tempo
            dtFim = Now()
            ' The elapsed time covers the query, the writing and any upload.
            TempoDecorrido = dtFim.Subtract(dtInicio)

            'Gerencia Arquivo Treeview
            TreeView.Nodes.Add("Informações Arquivo.")
            TreeView.Nodes.Add("Arquivo Gerado: " & str_Caminho)
            ' Both figures are totals of the same span. For example, 90 seconds shows as 1.500000
            ' minutes and 90.000000 seconds.
            TreeView.Nodes.Add("Tempo decorrido: " & TempoDecorrido.TotalMinutes.ToString("0.000000") & " minutos e " & TempoDecorrido.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            dtInicio = Now()
            TempoDecorrido = dtInicio.Subtract(dtInicio)
            TempoDecorrido = Nothing

            str_NomeArquivo = String.Empty
            str_Caminho = String.Empty
            Sql = String.Empty
            s_Sql = String.Empty
            Dv_cpfcnpj = String.Empty

            ' The success path resets the progress bar and loading state here, as the early exits
            ' do.
            ProgressBar.Visible = False
            Loading_Fim()
            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' The file is closed first, so a failure inside the loop keeps the lines written so
            ' far. Tb may already be Nothing after the normal close, hence the check. The error
            ' text carries the method name from reflection.
            FS.Close()
            If Tb IsNot Nothing AndAlso Tb.State = ObjectStateEnum.adStateOpen Then Tb.Close()
            ProgressBar.Visible = False
            Loading_Fim()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

End Class
