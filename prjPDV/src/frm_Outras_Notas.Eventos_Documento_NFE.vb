' Runs the NF-e side of the other-notes form: checking the exit date, issuing and sending the
' note, querying its protocol, and copying the issued key into linked purchase entries.
' btn_NFE_Click saves the entry when needed and then calls Documento_NFE. That routine checks
' status codes, picks a certificate, numbers the entry, builds, signs and schema-checks the XML,
' sends it and fetches the return, then writes history and series data. Codigo_Pesquisado is set
' to the entry's code before each Localizar call. frm_Chamou is set to Me.Name before the
' web-service calls, and Ds_Nome_Certificado is kept between calls.
Imports System.ComponentModel

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    Private Sub txt_DtSaida_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtSaida.GotFocus
        Call ComFocus(Me.txt_DtSaida, "Data de Saída.", 0)
    End Sub
    Private Sub txt_DtSaida_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtSaida.LostFocus
        Call SemFocus(Me.txt_DtSaida, 1)
    End Sub
    Private Sub txt_DtSaida_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtSaida.KeyPress
        ' The typed character's code is passed through Numeros, and the code it returns becomes
        ' the key actually entered.
        e.KeyChar = System.Convert.ToChar(Numeros(System.Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_DtSaida_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtSaida.Validating
        Try
            ' Empty text passes without checks. Format_Data's result is read with CBool, and False
            ' cancels validation so focus stays in the field.
            If Trim(txt_DtSaida.Text) <> "" Then
                If CBool(Format_Data(Me.txt_DtSaida, Me.txt_DtSaida.Text)) = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtSaida, "")
                End If
                ' The order check runs only when the emission date parses. Because the test is
                ' strictly less-than, equal dates pass. For example, exit 01/03 with emission
                ' 05/03 is rejected.
                If IsDate(Me.txt_DtEmissao.Text) AndAlso CType(Me.txt_DtSaida.Text, Date) < CType(Me.txt_DtEmissao.Text, Date) Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_DtSaida, "A Data de Saída não pode ser Inferior à Data de Emissão.")
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ' An exception is only reported; e.Cancel is left as set, so focus can still leave the
            ' field.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Documento_NFE()
        Try
            ' With no numeric entry code there is nothing stored to issue, so the routine stops
            ' silently.
            If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()
            '***** Valida Série Inativa ***** 
            If Valida_Serie_Inativa(Me.txt_SerieNF.Text) = False Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_SerieNF, "Série Inativa, selecione outra.")
                MsgBox("Não é Possível Transmitir pois a série selecionada esta inativa!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' CType throws on non-numeric text, which ends in the Catch. Or evaluates both sides,
            ' so an invalid type text fails even when it is not 2.
            If CType(Me.txt_Tipo_NFe.Text, Double) = 2 Or CType(Me.txt_Tipo_NFe.Text, Double) = 4 Then
                MsgBox("Tipo de NF-e Não Disponível para Envio!", MsgBoxStyle.Information, My.Application.Info.Title)
                Exit Sub
            End If
            ' Status checks compare only the first three characters of ed_Status_NFE, so a text
            ' such as "101 - ..." is read as "101".
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "101" Then
                MsgBox("Não é Possível Faturar uma NF-e Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "301" Or Mid(Me.ed_Status_NFE.Text, 1, 3) = "302" Then
                MsgBox("Não é Possível Faturar uma NF-e Denegada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' When finalidade is 2, at least one row in TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA must
            ' exist for this CD_NOTA.
            If CType(Me.txt_Finalidade_NFe.Text, Double) = 2 Then
                If Busca_Count("TBL_NOTAS_EMITIDAS_NFE_REFERENCIADA", "CD_NOTA = " & Me.lbl_Cod.Text) <= 0 Then
                    MsgBox("Para NF-e Complementar deve ser Referenciada uma NF-e", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
            ' Status 100 never resends. The user may print the DANFE, and both answers exit.
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "100" Then
                If MsgBox("NF-e já encontra-se Autorizada." & vbCr & "Deseja Imprimir a Danfe?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                    Exit Sub
                Else
                    Call Relatorio_Danfe(False)
                End If
                Exit Sub
            End If
            '***** Certificado Digital *****
            Dim nfe As New nfe
            Dim Nome_Arquivo_Nfe As String = ""
            ' The value is nullable. When it is Nothing, the comparison yields Nothing and If
            ' treats it as False, so the certificate lookup runs only when the value is exactly
            ' False.
            Dim usarCentralCertificados As Boolean? = Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados()
            If usarCentralCertificados = False Then
                ' The certificate name is asked for only while empty and then reused on later
                ' calls. If the lookup still returns blank, issuing stops.
                If Trim(Ds_Nome_Certificado) = "" Then
                    Ds_Nome_Certificado = nfe.Busca_Nome_X509
                    If Trim(Ds_Nome_Certificado) = "" Then Exit Sub
                End If
            End If
            '***** Valida Número da NF-e (Busca Próximo Número) *****
            If IsNumeric(Me.ed_Documento.Text) = False Or CType(Me.ed_Status.Text, Double) <> 2 Then
                ' Entries not yet invoiced (non-numeric document or status other than 2) get their
                ' XML built, signed into the Validacao folder and schema-checked before any number
                ' is assigned. Only version texts ending in "3.10" or "4.00" build XML; for
                ' example "NF-e 4.00" matches. Any other version leaves Nome_Arquivo_Nfe empty. If
                ' Assinar returns an empty string, the check is skipped and numbering goes ahead.
                Select Case Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)
                    Case "3.10", "4.00"
                        Call nfe.XML_NFE_Outras_Notas_3_10(Nome_Arquivo_Nfe, CType(Me.lbl_Cod.Text, Integer))
                End Select
                '***** Valida Arquivo XML *****
                If nfe.Assinar(Nome_Arquivo_Nfe, "0", Ds_Nome_Certificado, "Validacao") <> "" Then
                    If nfe.ValidaXml(My.Application.Info.DirectoryPath & "\NFe\Validacao\" & Nome_Arquivo_Nfe & "-nfe_sign.xml", nfe.GetSchemaNFe("nfe")) = False Then
                        ' On schema failure the signed file is stored through Grava_XML_DataBase
                        ' and the routine stops before numbering.
                        nfe.Grava_XML_DataBase(CType(Me.lbl_Cod.Text, Long), Nome_Arquivo_Nfe, My.Application.Info.DirectoryPath & "\NFe\Validacao\" & Nome_Arquivo_Nfe & "-nfe_sign.xml", 0)
                        Exit Sub
                    End If
                End If
            End If
            '***** Gera Próximo Número de NF-e *****
            Call Documento_NotaFiscal(True, False)
            '***** Monta XML da NF-e (Assina com Certificado Digital e Valida Schema) *****
            Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
            ' This reload follows Documento_NotaFiscal. The entry must now show a numeric document
            ' and status 2, or the process stops.
            Call Localizar()
            If IsNumeric(Me.ed_Documento.Text) = False Or CType(Me.ed_Status.Text, Double) <> 2 Then
                MsgBox("Lançamento Atual ainda não foi Faturado. Processo não pode ser Realizado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If
            ' For statuses 103, 104 and 105 the note is not resent. The key in ed_NFE is queried
            ' instead, after ruling out duplicated keys.
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "103" Or Mid(Me.ed_Status_NFE.Text, 1, 3) = "104" Or Mid(Me.ed_Status_NFE.Text, 1, 3) = "105" Then
                If Exibe_Lancamentos_Chave_Duplicada(ed_NFE.Text, Me.lbl_Cod.Text) = True Then Exit Sub
                frm_Chamou = Me.Name
                Cursor.Current = Cursors.WaitCursor
                ' Types 1 and 5 use WS_Endereco. Every other type uses WS_Endereco_SCAN with the
                ' type text, and the same split recurs for sending.
                If Me.txt_Tipo_NFe.Text = "1" Or Me.txt_Tipo_NFe.Text = "5" Then
                    Call nfe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco("NfeConsultaProtocolo"), Me.ed_NFE.Text, 0, Me.X_Recepcao_NFE_Eventos)
                Else
                    Call nfe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco_SCAN(Me.txt_Tipo_NFe.Text, "NfeConsultaProtocolo"), Me.ed_NFE.Text, 0, Me.X_Recepcao_NFE_Eventos)
                End If
                Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
                Call Localizar()
                Cursor.Current = Cursors.Default
                ' After the query, only status 100 offers the DANFE. Every other result stops
                ' without resending.
                Select Case Mid(Me.ed_Status_NFE.Text, 1, 3)
                    Case "100"
                        If MsgBox("Deseja Imprimir a Danfe?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
                        Call Relatorio_Danfe(False)
                    Case Else
                        Exit Sub
                End Select
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            '*****
            If CType(Me.txt_OBS.Text.IndexOf("MD-5: " & Ds_MD5_PAF).ToString, Double) < 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações MD5."
                System.Windows.Forms.Application.DoEvents()
                ' Single quotes in the MD5 text are doubled so they stay inside the SQL string
                ' literal. The entry code was checked as numeric on entry.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = DS_OBS + ' MD-5: " & Replace(Ds_MD5_PAF, "'", "''") & "' WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")")
                Call GravarMD5(String.Format("CD_NOTA = {0}", Me.lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")
            End If
            ' The setting is compared as the text "True", not as a Boolean.
            If X_Armazena_XML = "True" Then
                If CType(Me.txt_OBS.Text.IndexOf(Me.Ds_URL_Armazena_XML).ToString, Double) < 0 Then
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                    System.Windows.Forms.Application.DoEvents()
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = DS_OBS + ' Xml Disponível para Download em: " & Replace(Me.Ds_URL_Armazena_XML, "'", "''") & "' WHERE (CD_NOTA = " & Me.lbl_Cod.Text & ")")
                    Call GravarMD5(String.Format("CD_NOTA = {0}", Me.lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")
                End If
            End If
            '*****
            Select Case Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)
                Case "3.10", "4.00"
                    ' The XML is rebuilt with the now-assigned number and signed into the
                    ' Assinadas folder. This is the file that is sent.
                    Call nfe.XML_NFE_Outras_Notas_3_10(Nome_Arquivo_Nfe, CType(Me.lbl_Cod.Text, Integer))
            End Select
            '***** Assina XML com o Certificado Digital *****
            If nfe.Assinar(Nome_Arquivo_Nfe, "0", Ds_Nome_Certificado, "Assinadas") <> "" Then
                '***** Valida Arquivo XML *****
                If nfe.ValidaXml(My.Application.Info.DirectoryPath & "\NFe\Assinadas\" & Nome_Arquivo_Nfe & "-nfe_sign.xml", nfe.GetSchemaNFe("nfe")) = False Then
                    ' A schema failure here stops before sending, and the cursor is restored.
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' Type 5 is contingency. Unless the user chooses to transmit now, the routine can
                ' print a DANFE and then exits without sending.
                If Me.txt_Tipo_NFe.Text = "5" Then
                    Dim Transmitir_Agora As Boolean = False
                    If MsgBox("NFe EM CONTINGÊNCIA!" & vbCrLf &
                                "TRANSMITIR NFe EM CONTINGÊNCIA AGORA?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.Critical, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Transmitir_Agora = True
                    End If
                    If Transmitir_Agora = False Then
                        If MsgBox("IMPRIMIR DANFE EM CONTINGÊNCIA [FORMULÁRIO DE SEGURANÇA]?" & vbCrLf & vbCrLf &
                            "A TRANSMISSÃO DA NFe DEVE SER REALIZADA APÓS A CESSAÇÃO DOS PROBLEMAS TÉCNICOS!",
                            MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            ' The entry is reloaded before printing so the DANFE uses stored
                            ' values.
                            Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
                            Call Localizar()
                            Call Relatorio_Danfe(False)
                        End If
                    End If
                    If Transmitir_Agora = False Then
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
                End If
                frm_Chamou = Me.Name
                If Me.txt_Tipo_NFe.Text = "1" Or Me.txt_Tipo_NFe.Text = "5" Then
                    '***** Envia Nota Fiscal *****
                    Call nfe.WsEnviarNfe(Ds_Nome_Certificado, nfe.WS_Endereco("NFeAutorizacao"), Nome_Arquivo_Nfe, 0)
                    ' A 200 ms pause separates the send call from the request for its return.
                    System.Threading.Thread.Sleep(200)
                    '***** Aguarda O Retorno *****
                    frm_Chamou = Me.Name
                    ' frm_Chamou is set again before the return request, as on the send call.
                    Call nfe.WsRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco("NFeRetAutorizacao"), Nome_Arquivo_Nfe, 0, Me.X_Recepcao_NFE_Eventos)
                Else
                    '***** Envia Nota Fiscal *****
                    Call nfe.WsEnviarNfe(Ds_Nome_Certificado, nfe.WS_Endereco_SCAN(Me.txt_Tipo_NFe.Text, "NFeAutorizacao"), Nome_Arquivo_Nfe, 0)
                    System.Threading.Thread.Sleep(200)
                    '***** Aguarda O Retorno *****
                    frm_Chamou = Me.Name
                    Call nfe.WsRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco_SCAN(Me.txt_Tipo_NFe.Text, "NFeRetAutorizacao"), Nome_Arquivo_Nfe, 0, Me.X_Recepcao_NFE_Eventos)
                End If
                '*****
                Call nfe.Grava_XML_DataBase(CType(Me.lbl_Cod.Text, Long), Nome_Arquivo_Nfe, My.Application.Info.DirectoryPath & "\NFe\Assinadas\" & Nome_Arquivo_Nfe & "-nfe_sign.xml", 0)
            End If
            '*****
            Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
            ' This reload runs even when Assinar returned nothing. The steps below read the
            ' document number and status it produces.
            Call Localizar()
            Cursor.Current = Cursors.Default
            '*****
            frm_Principal.st_Status.Text = "Aguarde... Gravando Historicos NF-e."
            System.Windows.Forms.Application.DoEvents()
            ' A history row with origin 2 is written for every run that reaches here, whatever the
            ' status, and Nome_Arquivo_Nfe is stored as the key.
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NFE_HISTORICOS (CD_ORIGEM, CD_USUARIO, NR_CHAVE_NFE, NR_DOCUMENTO) VALUES (2, " & Codigo_Usuario & ", '" & Replace(Nome_Arquivo_Nfe, "'", "''") & "', " & Me.ed_Documento.Text & ")")
            ' The series record gets the key and the three-character status, keyed by series,
            ' document, company and branch.
            Call Atualiza_Chave_Lancamento_Serie(Me.txt_SerieNF.Text, Me.ed_Documento.Text, Nome_Arquivo_Nfe, Mid(Me.ed_Status_NFE.Text, 1, 3), CStr(Codigo_Empresa), Me.ed_Filial.Text)
            '***** Atualiza Status da Série *****
            Call Atualiza_Status_Lancamento_Serie(Me.txt_SerieNF.Text, Me.ed_Documento.Text, Mid(Me.ed_Status_NFE.Text, 1, 3), CStr(Codigo_Empresa), Me.ed_Filial.Text)
            ' Gera_Entrada_Transferencia runs before the status check, so it runs for any status.
            Call Gera_Entrada_Transferencia()
            ' Only an authorized note prints the DANFE and copies its key to linked purchase
            ' entries.
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "100" Then
                Call Relatorio_Danfe(False)
                '***** Atualiza Chave de Acesso NFE Entradas *****
                Call Atualiza_ChaveNFe_Entrada(Me.lbl_Cod.Text)
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the issued key and document number from SEL_NOTAS_EMITIDAS to
    ''' TBL_COMPRAS_NOTAFISCAL_ENTRADA rows whose CD_NOTA_EMITIDA is this entry.
    ''' </summary>
    Private Sub Atualiza_ChaveNFe_Entrada(ByVal Cod_Lancamento_OutrasNF As String)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dados do Lançamento."
            System.Windows.Forms.Application.DoEvents()
            Dim tb As New ADODB.Recordset
            Dim SQL As String = ""
            With tb
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount a real count.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                SQL = "SELECT NR_CHAVE_NFE, NR_DOCUMENTO FROM DBO.SEL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & Cod_Lancamento_OutrasNF & ")"
                ' In ADO, 2 and 1 are the dynamic cursor type and the read-only lock type.
                .Open(SQL, , 2, 1)
                ' This clears the shared Codigo_Pesquisado, so any caller that needs it afterwards
                ' must set it again.
                Codigo_Pesquisado = Nothing : SQL = String.Empty
                If .RecordCount > 0 Then
                    If IsDBNull(tb.Fields("NR_CHAVE_NFE").Value) = False Then
                        ' Appending "" turns a Null document into an empty string. The update runs
                        ' only when the key is not Null.
                        ConexaoBd.CnBanco.Execute(" UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA SET NR_CHAVE_NFE = '" & Replace(tb.Fields("NR_CHAVE_NFE").Value & "", "'", "''") & "', NR_DOCUMENTO = '" & Replace(tb.Fields("NR_DOCUMENTO").Value & "", "'", "''") & "'  WHERE CD_NOTA_EMITIDA = " & Cod_Lancamento_OutrasNF)
                    End If
                End If
                .Close()
            End With
            tb = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_NFE_Click(sender As Object, e As System.EventArgs) Handles btn_NFE.Click
        Try
            ' The button is hidden for the whole run so it cannot be clicked twice. Every exit
            ' path, including the Catch, shows it again.
            Me.btn_NFE.Visible = False
            '***** Novo Lançamento *****
            If IsNumeric(Me.lbl_Cod.Text) = False Then
                ' A new entry is saved first. If it still has no numeric code, the save failed and
                ' issuing is abandoned.
                Call Gravar(0)
                If IsNumeric(Me.lbl_Cod.Text) = False Then
                    Me.btn_NFE.Visible = True
                    Exit Sub
                End If
            Else
                '***** Alterar Lançamento *****
                If TbPermissoes.Fields("X_ALTERAR").Value = True AndAlso Me.btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    Else
                        Me.btn_NFE.Visible = True
                        Exit Sub
                    End If
                End If
            End If
            '***** Gera NF-e ***** 
            Call Documento_NFE()
            '*****
            Me.btn_NFE.Visible = True
        Catch ex As Exception
            Me.btn_NFE.Visible = True
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_ConsultaNFE_Click(sender As Object, e As EventArgs) Handles btn_ConsultaNFE.Click
        Try
            ' Clipboard.SetText throws on an empty string. The Trim check also blocks blank-only
            ' keys.
            If Trim(Me.ed_NFE.Text) = "" Then Exit Sub
            ' This lookup sets frm_Nome to the bare form name. The other frm_Nfe_Consulta buttons
            ' add a suffix.
            frm_Nome = Me.Name
            Clipboard.SetText(Me.ed_NFE.Text)
            Centra_Pesquisa(frm_Nfe_Consulta, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Consulta_ReciboNFE_Click(sender As Object, e As EventArgs) Handles btn_Consulta_ReciboNFE.Click
        Try
            If IsNumeric(Me.lbl_Cod.Text) = False Then Exit Sub
            '*****
            If Exibe_Lancamentos_Chave_Duplicada(ed_NFE.Text, Me.lbl_Cod.Text) = True Then Exit Sub
            ' For a status containing DUPLICIDADE in any letter case, the query is blocked if the
            ' key is on more than one emitted note or on any billing note. For example, a key on
            ' two TBL_NOTAS_EMITIDAS rows gives a count of 2 and is refused.
            If ed_Status_NFE.Text.ToUpper.Contains("DUPLICIDADE") Then
                If Busca_Count("TBL_NOTAS_EMITIDAS", "NR_CHAVE_NFE = '" & Replace(ed_NFE.Text, "'", "''") & "'") > 1 Then
                    MsgBox("ATENÇÃO... NF-e com Status de DUPLICIDADE!" & vbCrLf &
                        "Existem mais de uma Nota Fiscal Lançada com o Número Informado!" & vbCrLf &
                        "Consulta não é Permitida.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
                If Busca_Count("TBL_NOTAS_FATURAMENTO", "NR_CHAVE_NFE = '" & Replace(ed_NFE.Text, "'", "''") & "'") > 0 Then
                    MsgBox("ATENÇÃO... NF-e com Status de DUPLICIDADE!" & vbCrLf &
                        "Nota Fiscal já Lançada em Notas Fiscais de Faturamento!" & vbCrLf &
                        "Consulta não é Permitida.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If
            '***** Certificado Digital *****
            Dim nfe As New nfe
            ' As in Documento_NFE, a Nothing result skips the certificate lookup just like True.
            Dim usarCentralCertificados As Boolean? = Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados()
            If usarCentralCertificados = False Then
                If Trim(Ds_Nome_Certificado) = "" Then
                    Ds_Nome_Certificado = nfe.Busca_Nome_X509
                    If Trim(Ds_Nome_Certificado) = "" Then Exit Sub
                End If
            End If
            frm_Chamou = Me.Name
            If Me.txt_Tipo_NFe.Text = "1" Or Me.txt_Tipo_NFe.Text = "5" Then
                Call nfe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco("NfeConsultaProtocolo"), Me.ed_NFE.Text, 0, Me.X_Recepcao_NFE_Eventos)
            Else
                Call nfe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco_SCAN(Me.txt_Tipo_NFe.Text, "NfeConsultaProtocolo"), Me.ed_NFE.Text, 0, Me.X_Recepcao_NFE_Eventos)
            End If
            ' The entry is reloaded after the query so the screen shows the status the query
            ' returned.
            Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
            Call Localizar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Veiculo_GotFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.GotFocus
        Call ComFocus(Me.txt_Veiculo, "Código do Veículo.", 1)
    End Sub

End Class
