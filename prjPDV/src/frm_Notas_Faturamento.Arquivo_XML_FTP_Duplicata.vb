' Uploads the invoice's NF-e XML to an FTP server configured for the company and branch, and
' prepares the data for printing the duplicata report. Arquivo_XML_FTP reads the branch's FTP
' settings and skips the upload if the invoice is already flagged as sent, unless a resend is
' forced. Otherwise it picks a local XML file, sends it with FtpWebRequest, then sets
' X_GRAVOU_XML_FTP and calls GravarMD5. Relatorio_Duplicata checks that the invoice is billed and
' that its carteira allows duplicatas, then has Gera_Parcelas_Duplicata fill TMP_DUPLICATA for the
' current user before opening the report. The methods share the form fields lbl_Cod, ed_Filial and
' ed_Documento, the globals Codigo_Empresa and Codigo_Usuario, and the main form's status bar.
Imports System.IO
Imports System.IO.Path
Imports ADODB
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

#Region " Metodos "

#Region " Atualizacoes FTP "

    ''' <summary>
    ''' X_Gravar_Novamente = True forces a resend even if the invoice is already flagged as sent. It
    ''' also makes the "branch not configured" case show a message instead of returning silently.
    ''' </summary>
    Private Sub Arquivo_XML_FTP(ByVal X_Gravar_Novamente As Boolean)

        Dim rst_Pesquisa As New ADODB.Recordset

        Try

            ' Assigning 0 makes this False; the flag decides below whether the upload is skipped.
            Dim X_Status_Gravacao_XML_FTP As Boolean = 0

            frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações Gravar NF-e OnLine."
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()

            Dim X_Sql As String

            With rst_Pesquisa
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            X_Sql = "SELECT "
            X_Sql = X_Sql & "NR_NOME_ARQUIVOS, "
            X_Sql = X_Sql & "DS_ENDERECO_FTP_NFE, "
            X_Sql = X_Sql & "DS_ENDERECO_FTP_CTE, "
            X_Sql = X_Sql & "X_ENDERECO_FTP_NFE_CNPJ, "
            X_Sql = X_Sql & "X_GRAVA_XML_NFE_FTP, "
            X_Sql = X_Sql & "X_GRAVA_XML_CTE_FTP, "
            X_Sql = X_Sql & "DS_USUARIO_FTP, "
            X_Sql = X_Sql & "DS_SENHA_FTP "
            X_Sql = X_Sql & "FROM DBO.TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS "
            ' The company comes from the global Codigo_Empresa and the branch from ed_Filial. A
            ' non-numeric branch makes CLng throw, and the outer Catch handles it.
            X_Sql = X_Sql & "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst_Pesquisa, X_Sql)
            X_Sql = String.Empty

            ' With no settings row for the branch, nothing is uploaded and no message is shown;
            ' the method just resets the status bar.
            If rst_Pesquisa.RecordCount > 0 Then
                If rst_Pesquisa!X_GRAVA_XML_NFE_FTP = True Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Grava Arquivo NF-e OnLine."
                    Application.DoEvents()

                    If X_Gravar_Novamente Then
                        X_Status_Gravacao_XML_FTP = 0
                    Else
                        ' The flag is read from the invoice row keyed by lbl_Cod; a false value
                        ' means this invoice's XML has not been uploaded yet.
                        If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_GRAVOU_XML_FTP", "TBL_NOTAS_FATURAMENTO", "CD_LANCAMENTO = " & CLng(lbl_Cod.Text), "", "", False)) Then
                            X_Status_Gravacao_XML_FTP = 0
                        Else
                            X_Status_Gravacao_XML_FTP = 1
                        End If
                    End If

                    ' An invoice already sent returns here with the status bar still showing the
                    ' last "Aguarde" text. The Finally block still closes the recordset.
                    If X_Status_Gravacao_XML_FTP Then
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    ' Address, user and password are each required. A null value shows a message
                    ' and exits before any file or network work is done.
                    If IsDBNull(rst_Pesquisa!DS_ENDERECO_FTP_NFE) Then
                        MsgBox("Endereço FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbCrLf & "Não é Possível Gravar/Disponibilizar o XML NF-e OnLine." & vbCrLf & "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
                    If IsDBNull(rst_Pesquisa!DS_USUARIO_FTP) Then
                        MsgBox("Usuário FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbCrLf & "Não é Possível Gravar/Disponibilizar o XML NF-e OnLine." & vbCrLf & "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
                    If IsDBNull(rst_Pesquisa!DS_SENHA_FTP) Then
                        MsgBox("Senha FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbCrLf & "Não é Possível Gravar/Disponibilizar o XML NF-e OnLine." & vbCrLf & "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    ' Runs before the local file lookup below, so the lookup sees whatever this
                    ' call leaves on disk.
                    Gera_XML_Distribuicao(False, "")

                    ' Strips dots, slash and dash from the client's document number.
                    ' "12.345.678/0001-90" becomes "12345678000190" (14 digits), and
                    ' "123.456.789-09" becomes "12345678909" (11 digits).
                    Dim X_CNPJ_Cliente As String = Replace(Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & CLng(txt_Cliente.Text), "", "", False), ".", "")
                    X_CNPJ_Cliente = Replace(X_CNPJ_Cliente, "/", "")
                    X_CNPJ_Cliente = Replace(X_CNPJ_Cliente, "-", "")

                    Dim X_Ds_EndFTP As String = ""

                    If rst_Pesquisa!X_ENDERECO_FTP_NFE_CNPJ = True Then
                        X_Ds_EndFTP = rst_Pesquisa!DS_ENDERECO_FTP_NFE & "/" & X_CNPJ_Cliente
                    Else
                        X_Ds_EndFTP = rst_Pesquisa!DS_ENDERECO_FTP_NFE
                    End If

                    Dim X_Ds_UsuFTP As String = rst_Pesquisa!DS_USUARIO_FTP
                    Dim X_Ds_SenFTP As String = rst_Pesquisa!DS_SENHA_FTP
                    Dim X_Arquivo_Origem As String = ""
                    Dim X_Arquivo_Distino As String = ""

                    Dim X_NR_Recibo_Atual As String = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_FATURAMENTO", "(CD_LANCAMENTO = " & CLng(lbl_Cod.Text) & ")", "", "", False)

                    ' Prefers the distribution file named by the receipt number. It falls back to
                    ' the signed file named by ed_NFE. If neither exists, X_Arquivo_Origem stays
                    ' empty and ReadAllBytes throws into the outer Catch.
                    If File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_NR_Recibo_Atual & "-procNFe.xml") Then
                        X_Arquivo_Origem = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_NR_Recibo_Atual & "-procNFe.xml"
                        X_Arquivo_Distino = X_NR_Recibo_Atual & "-procNFe.xml"
                    Else
                        If File.Exists(My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & ed_NFE.Text & "-nfe_sign.xml") Then
                            X_Arquivo_Origem = My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & ed_NFE.Text & "-nfe_sign.xml"
                            X_Arquivo_Distino = ed_NFE.Text & "-nfe_sign.xml"
                        End If
                    End If

                    ' NR_NOME_ARQUIVOS = 1 replaces only the remote name; the local source file is
                    ' unchanged.
                    If rst_Pesquisa!NR_NOME_ARQUIVOS = 1 Then

                        ' Exactly 14 digits gets the "J" prefix and any other length gets "F",
                        ' both padded to 14. With 12345678909 and document 1234 the name is
                        ' "F00012345678909" & "00001234" & ".xml".
                        If Len(X_CNPJ_Cliente) = 14 Then
                            X_Arquivo_Distino = "J" & X_CNPJ_Cliente.PadLeft(14, "0") & Format(CDbl(ed_Documento.Text), "00000000") & ".xml"
                        Else
                            X_Arquivo_Distino = "F" & X_CNPJ_Cliente.PadLeft(14, "0") & Format(CDbl(ed_Documento.Text), "00000000") & ".xml"
                        End If

                    End If

                    Dim X_Ftp_ReqDir As System.Net.FtpWebRequest = Net.WebRequest.Create(X_Ds_EndFTP)
                    Dim X_Ftp_Req As System.Net.FtpWebRequest = Net.WebRequest.Create(X_Ds_EndFTP & "/" & X_Arquivo_Distino)

                    X_Ftp_Req.Method = Net.WebRequestMethods.Ftp.UploadFile
                    X_Ftp_Req.Credentials = New Net.NetworkCredential(X_Ds_UsuFTP, X_Ds_SenFTP)

                    ' The whole file is loaded into memory before the connection is opened.
                    Dim X_Arq_FTP As Byte() = File.ReadAllBytes(X_Arquivo_Origem)

                    Try

                        ' Only WebException raised while opening or writing the upload stream is
                        ' handled by the inner Catch; other exceptions go to the outer one.
                        Dim X_Req_Dados As Stream = X_Ftp_Req.GetRequestStream()
                        X_Req_Dados.Write(X_Arq_FTP, 0, X_Arq_FTP.Length)
                        X_Req_Dados.Close()
                        X_Req_Dados.Dispose()

                    Catch e As Net.WebException
                        ' "File unavailable" is the text of FTP status 550, which here is reported
                        ' as a missing client folder, typical when the per-client subfolder does
                        ' not exist.
                        If e.Message.IndexOf("File unavailable") >= 0 Then
                            MsgBox("Pasta não Está Configurada no FTP para o Cliente/Entidade Atual!" & vbCrLf & "Não é Possível Disponibilizar o Arquivo XML/NF-e no FTP." & vbCrLf & "Erro Original: " & e.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Else
                            MsgBox("Não é Possível Disponibilizar o Arquivo XML/NF-e no FTP" & vbCrLf & "Motivo: " & e.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If
                        ' Returning here skips the flag update, so a later non-forced call will
                        ' try the upload again.
                        Exit Sub
                    End Try

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Status de Envio XML/NF-e OnLine."
                    Application.DoEvents()

                    ' Setting the flag makes every later non-forced call return at the check
                    ' above.
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET X_GRAVOU_XML_FTP = 1 WHERE CD_LANCAMENTO = " & CLng(lbl_Cod.Text))

                    ' Called right after the row changes, with the same CD_LANCAMENTO key and
                    ' table.
                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", CLng(lbl_Cod.Text)), "TBL_NOTAS_FATURAMENTO", "")

                Else

                    ' Automatic calls stay silent for an unconfigured branch; only a forced resend
                    ' tells the user.
                    If X_Gravar_Novamente Then
                        MsgBox("Filial não Configurada para Gravar Arquivo NF-e OnLine", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If

                End If
            End If

            ' Setting the variable to Nothing makes the Finally check skip it on the normal path.
            rst_Pesquisa.Close()
            rst_Pesquisa = Nothing

            frm_Principal.st_Status.Text = "Pronto."
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        Finally
            ' Runs on every exit, including the early Exit Subs above, closing a recordset that is
            ' still open.
            If rst_Pesquisa IsNot Nothing AndAlso rst_Pesquisa.State = ADODB.ObjectStateEnum.adStateOpen Then rst_Pesquisa.Close()
        End Try

    End Sub

#End Region ' Atualizacoes FTP

#Region " Relatorios "

    ''' <summary>
    ''' Runs the checks in order (billed, carteira allows duplicata), then print settings, temp
    ''' rows, record filter and report. Each failed check returns with a message.
    ''' </summary>
    Private Sub Relatorio_Duplicata()

        Try

            ' Requires a numeric document number and status 2. Or evaluates both sides, and
            ' non-numeric status text makes the comparison with 2 throw into the Catch.
            If Not IsNumeric(ed_Documento.Text) Or ed_Status.Text <> 2 Then
                MsgBox("Lançamento Atual ainda não foi Faturado. Processo não pode ser Realizado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Carteira."
            Application.DoEvents()

            Dim rst_Pesquisa As New ADODB.Recordset
            Dim X_Sql As String

            With rst_Pesquisa
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            ' If the carteira code has no row, reading X_DUPLICATA on the empty recordset raises
            ' an error, which the Catch handles.
            X_Sql = "SELECT X_DUPLICATA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE (CD_CARTEIRA = " & CLng(txt_Carteira.Text) & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst_Pesquisa, X_Sql)
            X_Sql = String.Empty

            If rst_Pesquisa!X_DUPLICATA = False Then
                MsgBox("Não é Permitida a Impressão de Duplicata para a Carteira:" & Chr(13) & Trim(txt_Carteira.Text) & " - " & lbl_Carteira.Text, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ' This path closes the recordset itself because there is no Finally here.
                rst_Pesquisa.Close()
                Exit Sub
            End If

            rst_Pesquisa.Close()
            rst_Pesquisa = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' Set before the print-settings form opens, so the value is already in place while
            ' that form runs.
            frm_Chamou = Me.Name & "_Duplicata"
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The temp rows must exist before the report is opened with the filter below.
            Gera_Parcelas_Duplicata()

            ' Filters to this launch and this user, matching the CD_USUARIO written by
            ' Gera_Parcelas_Duplicata. With lbl_Cod "57" and user 3 the formula is
            ' "{TMP_DUPLICATA.CD_LANCAMENTO} = 57 AND {TMP_DUPLICATA.CD_USUARIO} = 3".
            Ds_Formula_Relatorio = "{TMP_DUPLICATA.CD_LANCAMENTO} = " & lbl_Cod.Text & " AND {TMP_DUPLICATA.CD_USUARIO} = " & Codigo_Usuario

            Centra_Relatorio("rel_Duplicata.lay", "DUPLICATA.", "Duplicata", False, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds this user's TMP_DUPLICATA rows, one per parcel of the current launch, from the
    ''' SEL_NOTAS_FATURAMENTO_DUPLICATA view.
    ''' </summary>
    Private Sub Gera_Parcelas_Duplicata()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            ' Removes every temp row of the current user, not just this launch, so rows from an
            ' earlier print never mix into this one.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_DUPLICATA WHERE CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas."
            Application.DoEvents()

            Dim rst_Pesquisa As New ADODB.Recordset
            Dim X_Sql As String

            With rst_Pesquisa
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            X_Sql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE (CD_LANCAMENTO = " & CLng(lbl_Cod.Text) & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst_Pesquisa, X_Sql)
            X_Sql = String.Empty

            ' A launch without parcels leaves the temp table empty for this user, and the report
            ' finds no rows.
            If rst_Pesquisa.RecordCount > 0 Then

                rst_Pesquisa.MoveFirst()

                Do While Not rst_Pesquisa.EOF

                    ' Each INSERT…SELECT copies one parcel from the view, adding Codigo_Usuario
                    ' and the NumeroToExtenso text as literals. The select list is positional:
                    ' NR_DOCUMENTO fills NR_CUPOMFISCAL and DS_LOGOMARCA fills IM_LOGOMARCA, so
                    ' both lists must stay in the same order. If the view has no row for a parcel,
                    ' nothing is inserted for it.
                    ConexaoBd.CnBanco.Execute("INSERT INTO " & _
                                  "DBO.TMP_DUPLICATA (CD_LANCAMENTO, NR_PARCELA, " & _
                                  "    CD_USUARIO, " & _
                                  "        DS_REGIAO, CD_CIDADE_COBRANCA, DS_CIDADE_COBRANCA, " & _
                                  "DS_UF_COBRANCA, DS_ENDERECO_COBRANCA, " & _
                                  "DS_BAIRRO_COBRANCA, DS_LETRA_COBRANCA, " & _
                                  "NR_CEP_COBRANCA, NR_CAIXAPOSTAL_COBRANCA, " & _
                                  "NR_NUMERO_COBRANCA, DS_COMPLEMENTO_COBRANCA, " & _
                                  "VL_PARCELA, DS_FILIAL, " & _
                                  "DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, " & _
                                  "NR_NUMERO_FILIAL, NR_CPFCNPJ_FILIAL, " & _
                                  "NR_IE_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, " & _
                                  "DS_CIDADE_FILIAL, DS_UF_FILIAL, NR_CEP_FILIAL, " & _
                                  "NR_DOCUMENTO, DS_CARTEIRA, DS_CLIENTE, " & _
                                  "DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, " & _
                                  "NR_NUMERO_CLIENTE, NR_CPFCNPJ_CLIENTE, " & _
                                  "NR_IE_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, " & _
                                  "DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CEP_CLIENTE, " & _
                                  "DT_EMISSAO, CD_CLIENTE, NR_CUPOMFISCAL, NR_PARCELAS, " & _
                                  "DT_VENCIMENTO, " & _
                                  "     DS_PARCELA_EXTENSO, " & _
                                  "                               IM_LOGOMARCA)" & _
                                  "SELECT " & _
                                  "                        CD_LANCAMENTO, NR_PARCELA, " & Codigo_Usuario & ", " & _
                                  "DS_REGIAO, CD_CIDADE_COBRANCA, DS_CIDADE_COBRANCA, " & _
                                  "DS_UF_COBRANCA, DS_ENDERECO_COBRANCA, " & _
                                  "DS_BAIRRO_COBRANCA, DS_LETRA_COBRANCA, " & _
                                  "NR_CEP_COBRANCA, NR_CAIXAPOSTAL_COBRANCA, " & _
                                  "NR_NUMERO_COBRANCA, DS_COMPLEMENTO_COBRANCA, " & _
                                  "VL_PARCELA, DS_FILIAL, " & _
                                  "DS_ENDERECO_FILIAL, DS_BAIRRO_FILIAL, " & _
                                  "NR_NUMERO_FILIAL, NR_CPFCNPJ_FILIAL, " & _
                                  "NR_IE_FILIAL, NR_DDD_FILIAL, NR_TELEFONE_FILIAL, " & _
                                  "DS_CIDADE_FILIAL, DS_UF_FILIAL, NR_CEP_FILIAL, " & _
                                  "NR_DOCUMENTO, DS_CARTEIRA, DS_CLIENTE, " & _
                                  "DS_ENDERECO_CLIENTE, DS_BAIRRO_CLIENTE, " & _
                                  "NR_NUMERO_CLIENTE, NR_CPFCNPJ_CLIENTE, " & _
                                  "NR_IE_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, " & _
                                  "DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CEP_CLIENTE, " & _
                                  "DT_EMISSAO, CD_CLIENTE, NR_DOCUMENTO,  " & _
                                  "NR_PARCELAS, DT_VENCIMENTO, " & _
                                  "'" & NumeroToExtenso(rst_Pesquisa!VL_PARCELA) & "', " & _
                                  "DS_LOGOMARCA " & _
                                  "FROM DBO.SEL_NOTAS_FATURAMENTO_DUPLICATA " & _
                                  "WHERE (CD_LANCAMENTO = " & rst_Pesquisa!CD_LANCAMENTO & ") AND (NR_PARCELA = " & rst_Pesquisa!NR_PARCELA & ")")
                    ' Moving to the next parcel ends the loop at EOF after the last one.
                    rst_Pesquisa.MoveNext()

                Loop

            End If

            rst_Pesquisa.Close()
            rst_Pesquisa = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Writes the NumeroToExtenso text for each parcel's VL_PARCELA into DS_PARCELA_EXTENSO of the
    ''' permanent parcels table for the launch in lbl_Cod.
    ''' </summary>
    Private Sub Atualiza_Valor_Extenso_Parcelas()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Traduzindo Valor das Parcelas."
            Application.DoEvents()

            Dim rst_Pesquisa As New ADODB.Recordset
            Dim X_Sql As String

            With rst_Pesquisa
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            X_Sql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO_PARCELAS WHERE (CD_LANCAMENTO = " & CLng(lbl_Cod.Text) & ")"

            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst_Pesquisa, X_Sql)
            X_Sql = String.Empty

            If rst_Pesquisa.RecordCount > 0 Then
                rst_Pesquisa.MoveFirst()
                Do While Not rst_Pesquisa.EOF
                    ' The WHERE uses lbl_Cod instead of the row's CD_LANCAMENTO; both are equal
                    ' because the query is filtered by it. Rows are matched by NR_PARCELA.
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_PARCELAS " & _
                                  "SET DS_PARCELA_EXTENSO = '" & NumeroToExtenso(rst_Pesquisa!VL_PARCELA) & "' " & _
                                  "WHERE (CD_LANCAMENTO = " & CLng(lbl_Cod.Text) & ") AND (NR_PARCELA = " & rst_Pesquisa!NR_PARCELA & ")")
                    ' Each parcel gets its own UPDATE, one per row read, until EOF.
                    rst_Pesquisa.MoveNext()

                Loop

            End If

            rst_Pesquisa.Close()
            rst_Pesquisa = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

#End Region ' Relatorios

#End Region ' Metodos

End Class
