' Uploads an issued note's XML to the branch's FTP server, loads company and branch settings into
' form-level variables, and runs the edit, cancel and delete actions for the note shown on the
' form. Arquivo_XML_FTP reads the branch FTP settings and checks the note's X_GRAVOU_XML_FTP flag.
' It then picks a local XML file, can rename it for the server, uploads it, and sets that flag so
' later calls skip the upload. Alterar and Excluir run a chain of guard checks before they switch
' the buttons to edit mode or delete the note's child rows and then the note row. Each method
' writes progress to frm_Principal's status bar and sends any exception to Trata_Erros.
Imports System.IO

Imports ADODB
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Runtime
Imports nMivorio_NFe
Imports Mivorio.Empresarial
Imports System.Security.Cryptography.Pkcs
Imports Mivorio
Imports Pririro
Imports System.Net
Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' X_Gravar_Novamente set to True ignores the stored upload flag and uploads again. It also
    ''' makes the method warn when the branch is not set up for FTP. With False, an unconfigured
    ''' branch returns without any message.
    ''' </summary>
    Private Sub Arquivo_XML_FTP(ByVal X_Gravar_Novamente As Boolean)
        Try
            Dim X_Gravou_XML_FTP As Boolean = False
            frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações Gravar NF-e OnLine."
            Cursor.Current = Cursors.WaitCursor
            Application.DoEvents()
            Dim Reg_Especifico As New ADODB.Recordset
            With Reg_Especifico
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' The company code and the branch field text are joined straight into the SQL, so
            ' ed_Filial must hold a numeric code or the query fails.
            Dim Sql_Complementar As String = "SELECT NR_NOME_ARQUIVOS, DS_ENDERECO_FTP_NFE, DS_ENDERECO_FTP_CTE, X_ENDERECO_FTP_NFE_CNPJ, X_GRAVA_XML_NFE_FTP, X_GRAVA_XML_CTE_FTP, DS_USUARIO_FTP, DS_SENHA_FTP " &
                "FROM DBO.TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS " &
                "WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & ed_Filial.Text & ")"
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Reg_Especifico, Sql_Complementar)
            Sql_Complementar = String.Empty
            ' If the branch has no additional-data row, nothing is uploaded and no message is
            ' shown; control falls through to close the recordset and set "Pronto.".
            If Not Reg_Especifico.RecordCount <= 0 Then
                If Reg_Especifico.Fields("X_GRAVA_XML_NFE_FTP").Value = True Then
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Grava Arquivo NF-e OnLine."
                    Application.DoEvents()

                    If X_Gravar_Novamente = True Then
                        X_Gravou_XML_FTP = False
                    Else
                        ' Reads the flag that the UPDATE below sets after a successful upload, so
                        ' repeated non-forced calls for the same note do nothing.
                        If Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "X_GRAVOU_XML_FTP", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & lbl_Cod.Text, "", "", False) = True Then
                            X_Gravou_XML_FTP = True
                        Else
                            X_Gravou_XML_FTP = False
                        End If
                    End If

                    If X_Gravou_XML_FTP = True Then
                        'Se já gravou NÃO Regrava no FTP.
                        Cursor.Current = Cursors.Default
                        Reg_Especifico.Close()
                        Exit Sub
                    End If

                    ' Address, user and password are checked in that order, and the method stops
                    ' at the first null one. Only one missing setting is reported per call.
                    If IsDBNull(Reg_Especifico.Fields("DS_ENDERECO_FTP_NFE").Value) Then
                        MsgBox("Endereço FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbCrLf &
                               "Não é Possível Gravar/Disponibilizar o XML NF-e OnLine." & vbCrLf &
                               "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cursor.Current = Cursors.Default
                        Reg_Especifico.Close()
                        Exit Sub
                    ElseIf IsDBNull(Reg_Especifico.Fields("DS_USUARIO_FTP").Value) Then
                        MsgBox("Usuário FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbCrLf &
                               "Não é Possível Gravar/Disponibilizar o XML NF-e OnLine." & vbCrLf &
                               "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cursor.Current = Cursors.Default
                        Reg_Especifico.Close()
                        Exit Sub
                    ElseIf IsDBNull(Reg_Especifico.Fields("DS_SENHA_FTP").Value) Then
                        MsgBox("Senha FTP para Gravar Arquivos NF-e não está Configurado para a Filial Atual!" & vbCrLf &
                               "Não é Possível Gravar/Disponibilizar o XML NF-e OnLine." & vbCrLf &
                               "Verifique o Cadastro da Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Cursor.Current = Cursors.Default
                        Reg_Especifico.Close()
                        Exit Sub
                    End If

                    'Gerar XML de Distribuição
                    Gera_XML_Distribuicao(False, "")

                    ' Removes dots, slashes and hyphens from the stored CPF/CNPJ, so
                    ' "12.345.678/0001-90" becomes the 14 digits "12345678000190". The cleaned
                    ' value is used as the customer subfolder and to choose the J/F prefix below.
                    Dim X_Cpf_CNPJ_Cliente As String = Replace(Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "NR_CPFCNPJ", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Entidade.Text, "", "", False), ".", "")
                    X_Cpf_CNPJ_Cliente = Replace(X_Cpf_CNPJ_Cliente, "/", "")
                    X_Cpf_CNPJ_Cliente = Replace(X_Cpf_CNPJ_Cliente, "-", "")
                    'Grava XML/NF-e Distribuicao NO FTP.
                    Dim X_Caminho_FTP As String = ""
                    ' When the per-CNPJ option is on, the customer's digits are added as a
                    ' subfolder. That folder must already exist on the server, or the upload fails
                    ' into the "File unavailable" branch.
                    If Reg_Especifico.Fields("X_ENDERECO_FTP_NFE_CNPJ").Value = True Then
                        X_Caminho_FTP = Reg_Especifico.Fields("DS_ENDERECO_FTP_NFE").Value & "/" & X_Cpf_CNPJ_Cliente
                    Else
                        X_Caminho_FTP = Reg_Especifico.Fields("DS_ENDERECO_FTP_NFE").Value
                    End If
                    Dim X_Usuario_FTP As String = Reg_Especifico.Fields("DS_USUARIO_FTP").Value
                    Dim X_Senha_FTP As String = Reg_Especifico.Fields("DS_SENHA_FTP").Value
                    Dim Nome_Arquivo_FTP As String = ""
                    Dim X_Nome_XML_FTP As String = ""

                    ' Prefers the processed distribution file "<recibo>-procNFe.xml" and falls
                    ' back to the signed "<NF-e>-nfe_sign.xml". If neither exists,
                    ' Nome_Arquivo_FTP stays empty, ReadAllBytes throws, and the outer handler
                    ' reports the error.
                    Dim X_Recibo As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "NR_RECIBO_NFE", "TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & lbl_Cod.Text & ")", "", "", False)
                    If IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_Recibo & "-procNFe.xml") = True Then
                        Nome_Arquivo_FTP = My.Application.Info.DirectoryPath & "\NFe\Distribuicao\" & X_Recibo & "-procNFe.xml"
                        X_Nome_XML_FTP = X_Recibo & "-procNFe.xml"
                    Else
                        If IO.File.Exists(My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & ed_NFE.Text & "-nfe_sign.xml") = True Then
                            Nome_Arquivo_FTP = My.Application.Info.DirectoryPath & "\NFE\Assinadas\" & ed_NFE.Text & "-nfe_sign.xml"
                            X_Nome_XML_FTP = ed_NFE.Text & "-nfe_sign.xml"
                        End If
                    End If

                    ' Layout 1 changes only the remote file name, not the local file read.
                    ' Example: CPF "12345678901" has 11 digits, so it gets prefix F and is padded
                    ' to "00012345678901". Document 457 is formatted as "00000457". Result:
                    ' "F0001234567890100000457.xml".
                    If Reg_Especifico.Fields("NR_NOME_ARQUIVOS").Value = 1 Then
                        'Usar Novo Layout de Arquivos de XML/NFE e XML/CTE no FTP.
                        If Len(X_Cpf_CNPJ_Cliente) = 14 Then
                            X_Nome_XML_FTP = "J" & X_Cpf_CNPJ_Cliente.PadLeft(14, "0"c) & Format(CDbl(ed_Documento.Text), "00000000") & ".xml"
                        Else
                            X_Nome_XML_FTP = "F" & X_Cpf_CNPJ_Cliente.PadLeft(14, "0"c) & Format(CDbl(ed_Documento.Text), "00000000") & ".xml"
                        End If
                    End If

                    'Grava XML FTP
                    Dim ftpReq As FtpWebRequest = DirectCast(WebRequest.Create(X_Caminho_FTP), FtpWebRequest)
                    ' The upload URI is the folder path plus the chosen file name; UploadFile
                    ' sends the bytes written to the request stream as that file.
                    Dim FTP As FtpWebRequest = DirectCast(WebRequest.Create(X_Caminho_FTP & "/" & X_Nome_XML_FTP), FtpWebRequest)
                    FTP.Method = WebRequestMethods.Ftp.UploadFile

                    'Login para o servidor
                    Dim Cred As New NetworkCredential(X_Usuario_FTP, X_Senha_FTP)
                    FTP.Credentials = Cred

                    'Carrega arquivo na memória
                    Dim bytesArquivo() As Byte = File.ReadAllBytes(Nome_Arquivo_FTP)
                    ' The whole file is held in memory and written in one Write call.
                    Dim s As System.IO.Stream = Nothing
                    Try
                        'Grava o arquivo
                        s = FTP.GetRequestStream()
                        s.Write(bytesArquivo, 0, bytesArquivo.Length)
                        s.Close()
                        s.Dispose()
                    Catch ex As WebException
                        ' The server's message text is searched to tell a missing customer folder
                        ' from other FTP errors. In both cases the method exits before the flag is
                        ' set, so a later call will try the upload again.
                        If ex.Message.ToString.IndexOf("File unavailable") >= 0 Then
                            MsgBox("Pasta não Está Configurada no FTP para o Cliente/Entidade Atual!" & vbCrLf &
                                   "Não é Possível Disponibilizar o Arquivo XML/NF-e no FTP." & vbCrLf &
                                   "Erro Original: " & ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Else
                            MsgBox("Não é Possível Disponibilizar o Arquivo XML/NF-e no FTP" & vbCrLf &
                                   "Motivo: " & ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If
                        Reg_Especifico.Close()
                        Exit Sub
                    Finally
                        If s IsNot Nothing Then s.Dispose()
                    End Try


                    'Grava que Gravou o XML de NF-e ONLINE
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Status de Envio XML/NF-e OnLine."
                    Application.DoEvents()
                    ' The flag is set only after the stream write succeeds, and GravarMD5 then
                    ' runs on the same note row.
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET X_GRAVOU_XML_FTP = 1 WHERE CD_NOTA = " & lbl_Cod.Text)

                    'Grava MD5
                    GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")
                ElseIf X_Gravar_Novamente = True Then
                    ' Shown only on a forced call; an automatic call on an unconfigured branch
                    ' stays silent.
                    MsgBox("Filial não Configurada para Gravar Arquivo NF-e OnLine", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            End If
            Reg_Especifico.Close()
            Reg_Especifico = Nothing

            frm_Principal.st_Status.Text = "Pronto."
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the form-level Cod_Tipo_Empresa from the company row. The method does not check
    ''' RecordCount, so a missing company row makes the field read fail at EOF; Trata_Erros handles
    ''' it and Cod_Tipo_Empresa keeps its previous value.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            Dim Reg_Especifico As New ADODB.Recordset
            With Reg_Especifico
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Dim Sql_Complementar As String = "SELECT CD_MODELO, NR_TIPO_EMPRESA " &
                "FROM DBO.TBL_EMPRESAS " &
                "WHERE CD_EMPRESA = " & Codigo_Empresa
            Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Reg_Especifico, Sql_Complementar)
            Sql_Complementar = String.Empty
            Cod_Tipo_Empresa = Reg_Especifico.Fields("NR_TIPO_EMPRESA").Value
            Reg_Especifico.Close()
            Reg_Especifico = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the global Codigo_Filial rather than the branch field on the form. It fills the DANFE
    ''' orientation, the exit date/time option and the XML storage URL. If no row is found, all
    ''' three keep their previous values.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
		Try
			Dim Reg_Especifico As New ADODB.Recordset
			Dim Sql_Complementar As String = ""
			With Reg_Especifico
				.ActiveConnection = CnBanco
				.CursorLocation = CursorLocationEnum.adUseClient
			End With
			Sql_Complementar = "SELECT DS_URL_ARMAZENAMENTO_XML, X_DANFE_PAI_RET, X_DATA_HORA_SAIDA_NF " &
			"FROM DBO.TBL_EMPRESAS_FILIAIS " &
			"WHERE CD_FILIAL = " & Codigo_Filial &
			" AND CD_EMPRESA = " & Codigo_Empresa
			Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Reg_Especifico, Sql_Complementar)
			Sql_Complementar = String.Empty

			If Reg_Especifico.RecordCount > 0 Then
				If Reg_Especifico.Fields("X_DANFE_PAI_RET").Value = False Then
					'DANFE Paisagem
					X_Gera_Danfe_Paisagem_Retrato = 0
				Else
					'DANFE Retrato
					X_Gera_Danfe_Paisagem_Retrato = 1
				End If

				' The database value is mapped to a plain Boolean, so later code can test
				' X_Data_Hora_Saida_NF without dealing with the stored field type.
				If Reg_Especifico.Fields("X_DATA_HORA_SAIDA_NF").Value = False Then
					X_Data_Hora_Saida_NF = False
				Else
					X_Data_Hora_Saida_NF = True
				End If
				' A null URL in the branch row is replaced by a fixed default address, so
				' Ds_URL_Armazena_XML always ends up set once a row exists.
				If Not IsDBNull(Reg_Especifico.Fields("DS_URL_ARMAZENAMENTO_XML").Value) Then
					Ds_URL_Armazena_XML = Reg_Especifico.Fields("DS_URL_ARMAZENAMENTO_XML").Value
				Else
					Ds_URL_Armazena_XML = "http://licencas.example/nArmazenaXML"
				End If
			End If
			Reg_Especifico.Close()
			Reg_Especifico = Nothing
		Catch ex As Exception
			Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	''' <summary>
	''' The guards run in order: document type locks editing, cancelled NF-e, denied NF-e, edit
	''' button disabled, finalized or billed status, then the day limit. The first check that fails
	''' exits. Controla_Botoes(3) runs only when every check passes.
	''' </summary>
	Private Sub Alterar()
		Try
			If X_Bloquear_Edicao_Dados = True Then
				MsgBox("Tipo de Documento não Permite Edição de Dados!" & vbCrLf &
					   "Verifique as Configurações." & vbCrLf &
					   "[Menu / Faturamento / Cadastros / Tipo de Documento]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
				Exit Sub
			End If
			' Only the first three characters of the status text are compared, so a text such as
			' "101 - ..." counts as cancelled.
			If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then
				MsgBox("Não é Possível Alterar uma NF-e Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
				Exit Sub
			End If
			If Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then
				MsgBox("Não é Possível Alterar uma NF-e Denegada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
				Exit Sub
			End If
			If btn_Editar.Enabled = False Then
				Exit Sub
			End If
			' CDbl throws on an empty or non-numeric status text; the catch block sends that to
			' Trata_Erros instead of letting editing start.
			If CDbl(ed_Status.Text) = 2 Or CDbl(ed_Status.Text) = 99 Then
				MsgBox("Atenção... Nota Fiscal Nr. " & ed_Documento.Text & " FINALIZADA OU FATURADA." & vbCr & "IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
				Exit Sub
			End If

			If Verifica_Dias_Alterar_Dados(Me, lbl_DtCadastro.Text) = False Then
				Exit Sub
			End If

			Controla_Botoes(3)
			If txt_Codigo.Enabled = True Then
				txt_Codigo.Focus()
			End If
			frm_Principal.st_Status.Text = "Pronto."
		Catch ex As Exception
			Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

	''' <summary>
	''' For a saved record, this reloads it through Localizar and drops the unsaved edits. Otherwise
	''' it clears the fields and returns the buttons to state 1.
	''' </summary>
	Private Sub Cancelar()
		Try
			If IsNumeric(lbl_Cod.Text) Then
				Codigo_Pesquisado = lbl_Cod.Text
				Localizar()
			Else
                Type_Cast(Me)
                Controla_Botoes(1)
			End If
		Catch ex As Exception
			Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
		End Try
	End Sub

    Private Sub Excluir()
        Try
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If
            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            ' Nr_Metodo_Periodo_Contabil 0 checks the accounting period by issue date; any other
            ' value checks it by posting date. A True result stops the delete before the user is
            ' asked to confirm.
            If Nr_Metodo_Periodo_Contabil = 0 Then
                If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtEmissao.Text) = True Then
                    Exit Sub
                End If
            Else
                If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtLancamento.Text) = True Then
                    Exit Sub
                End If
            End If

            If IsNumeric(lbl_Cod.Text) Then
                ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão do Lançamento : " & Me.txt_Codigo.Text & "?", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, MsgBoxStyle), My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
                Codigo_Pesquisado = txt_Codigo.Text

                ' Reloads the record from the database, so the status check below uses the stored
                ' status and not values changed on screen.
                Localizar()

                If CDbl(ed_Status.Text) = 2 Or CDbl(ed_Status.Text) = 99 Then
                    MsgBox("ATENÇÃO! STATUS DO LANÇAMENTO NÃO PERMITE EXCLUSÃO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                ' Loading_Inicia and Loading_Fim wrap the delete statements that follow.
                Loading_Inicia()

				' Child tables keyed by CD_NOTA are cleared before the TBL_NOTAS_EMITIDAS row
				' itself, which is deleted last.
				Deleta_RegTabela("TBL_NOTAS_EMITIDAS_DOCUMENTOS_IMPORTADOS", "CD_NOTA", lbl_Cod.Text)
				Deleta_RegTabela("TBL_NOTAS_EMITIDAS_ITENS_NUMEROS_SERIE", "CD_NOTA", lbl_Cod.Text)
				Deleta_RegTabela("TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA", lbl_Cod.Text)
				Deleta_RegTabela("TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA", lbl_Cod.Text)
				Deleta_RegTabela("TBL_NOTAS_EMITIDAS_SERVICOS", "CD_NOTA", lbl_Cod.Text)
				Deleta_RegTabela("TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS", "CD_NOTA", lbl_Cod.Text)
                Deleta_RegTabela("TBL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS_ITENS", "CD_NOTA", lbl_Cod.Text)

                'Criado para tratar as msgs do Danfe da Nota Fiscal.
                Deleta_RegTabela("TBL_NOTAS_EMITIDAS_MENSAGENS", "CD_NOTA", lbl_Cod.Text)

                'Desfaz Lancamento de Transferencia.
                Deleta_RegTabela("TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "CD_NOTA", lbl_Cod.Text)

                'Deleta Lancamento de Declaracao de Importação.
                Deleta_RegTabela("TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO_ADICOES", "CD_NOTA", lbl_Cod.Text)
                Deleta_RegTabela("TBL_NOTAS_EMITIDAS_ITENS_DECLARACAO_IMPORTACAO", "CD_NOTA", lbl_Cod.Text)

                'Desvincula Compra de Cereais.
                Dim X_Cd_Cereais As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, "CD_CEREAIS", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & lbl_Cod.Text, "", "", False)
                If IsNumeric(X_Cd_Cereais) = True Then
                    ' Sets the linked grain movement back to status 1 so it is no longer tied to
                    ' this note.
                    CnBanco.Execute("UPDATE DBO.TBL_CEREAIS_MOVIMENTO_ENTRADA_SAIDA SET CD_STATUS = 1 WHERE (CD_LANCAMENTO = " & X_Cd_Cereais & ")")
                End If

                'Deleta Documentos anexados ao Registro
                Deleta_Dados("TBL_BIBLIOTECA_DOCUMENTOS", "(DS_FORM = '" & Me.Name & "' AND CD_REFERENCIA = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_NOTAS_EMITIDAS_MENSAGENS", "(CD_NOTA = " & lbl_Cod.Text & ")")
                Deleta_Dados("TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA", "(CD_NOTA = " & lbl_Cod.Text & ")")
                ' Only cost breakdown rows with CD_ORIGEM 7 are removed for this code.
                Deleta_Dados("TBL_CUSTOS_DESDOBRADOS", "(CD_LANCAMENTO = " & lbl_Cod.Text & ") AND (CD_ORIGEM = 7)")
                Deleta_Dados("TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS_OUTRAS_NF", "(CD_LANCAMENTO_OUTRAS_NF = " & lbl_Cod.Text & ")")

                Deleta_Dados("TBL_NOTAS_EMITIDAS", "(CD_NOTA = " & lbl_Cod.Text & ")")

                Loading_Fim()

            Else
                ' An unsaved record has nothing in the database, so only confirmation is needed
                ' before the form is reset.
                If MsgBox("Cancelar Cadastro?", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, MsgBoxStyle), My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' Both branches end here: Novo(2) resets the form after a delete or a cancelled new
            ' entry.
            Novo(2)
            If txt_Codigo.Enabled = True Then
                txt_Codigo.Focus()
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
