' Issues the electronic invoice for the record on screen. The button handler first makes sure the
' record is saved. It then sends series of species NFSE to Documento_NFSE and all other series to
' Documento_NFE. Documento_NFE reads state held on the form and in shared variables: lbl_Cod,
' ed_Status_NFE, Ds_Nome_Certificado, Codigo_Pesquisado and frm_Chamou. It must number the note
' and call Localizar before it reads ed_Documento and ed_Status. Finally it reloads the record
' again so the returned status can be copied to the series tables.
Imports ADODB
Imports System.Reflection
Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub btn_NFE_Click(sender As Object, e As EventArgs) Handles btn_NFE.Click
        Try
            ' Hiding the button stops a second click while the work runs. Every exit path below
            ' makes it visible again, including the error handler.
            btn_NFE.Visible = False

            ' A non-numeric code means the record has no code yet, so it is saved first. If the
            ' code is still not numeric, the save failed and nothing is issued.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    btn_NFE.Visible = True
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                ' Asks to save only when the user has X_ALTERAR permission and btn_Editar is
                ' disabled. Answering No cancels the issue.
                If btn_Editar.Enabled = False Then
                    Select Case (MsgBox("Salvar Registro?",
                                        vbQuestion + vbYesNo,
                                        My.Application.Info.Title))
                        Case vbYes
                            Gravar(0)

                        Case vbNo
                            btn_NFE.Visible = True
                            Exit Sub
                    End Select
                End If
            End If

            ' A series of species NFSE enables this button too (Verifica_Serie_NF): its RPS goes to the
            ' municipal server (Documento_NFSE), any other series' NF-e to SEFAZ.
            If X_Serie_NFSE Then Documento_NFSE(False) Else Documento_NFE()
            btn_NFE.Visible = True

        Catch ex As Exception
            btn_NFE.Visible = True
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ConsultaNFE_Click(sender As Object, e As EventArgs) Handles btn_ConsultaNFE.Click
        Try
            ' A blank key does nothing.
            If Not Trim(ed_NFE.Text) = "" Then
                frm_Nome = Me.Name
                ' The key goes to the clipboard before frm_Nfe_Consulta opens, and frm_Nome
                ' records which form opened it.
                Clipboard.SetText(ed_NFE.Text)
                Centra_Pesquisa(My.Forms.frm_Nfe_Consulta, "")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Issues the NF-e of the invoice on screen as frm_Outras_Notas does for its notes: invoices the
    ''' entry (Documento_NotaFiscal), then builds, signs, validates and sends the XML, reads the
    ''' answer, logs it and prints the DANFE once authorised (status 100). Tipo 1 = notas de faturamento.
    ''' </summary>
    Private Sub Documento_NFE()
        Try
            If IsNumeric(lbl_Cod.Text) = False Then Exit Sub
            ' An authorised note is never sent again; the user can only reprint its DANFE.
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "100" Then
                If MsgBox("NF-e já encontra-se Autorizada." & vbCr & "Deseja Imprimir a Danfe?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then Call Relatorio_Danfe(False)
                Exit Sub
            End If
            '***** Certificado Digital *****
            Dim nfe As New nfe
            Dim Nome_Arquivo_Nfe As String = ""
            ' The user is asked to pick a certificate only when the central certificate service is
            ' off and no name is stored yet. An empty choice cancels.
            If Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados() = False AndAlso Trim(Ds_Nome_Certificado) = "" Then
                Ds_Nome_Certificado = nfe.Busca_Nome_X509
                If Trim(Ds_Nome_Certificado) = "" Then Exit Sub
            End If
            '***** Gera Próximo Número de NF-e *****
            Call Documento_NotaFiscal(True, False)
            Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
            Call Localizar()
            ' Continues only with a numeric document number and status 2.
            If IsNumeric(Me.ed_Documento.Text) = False Or CType(Me.ed_Status.Text, Double) <> 2 Then Exit Sub
            ' Statuses 103, 104 and 105 mean a batch was already received or is being processed.
            ' So the existing key is queried instead of being sent again, after checking for
            ' duplicate entries with that key.
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "103" Or Mid(Me.ed_Status_NFE.Text, 1, 3) = "104" Or Mid(Me.ed_Status_NFE.Text, 1, 3) = "105" Then
                If Exibe_Lancamentos_Chave_Duplicada(ed_NFE.Text, Me.lbl_Cod.Text) = True Then Exit Sub
                frm_Chamou = Me.Name
                ' Tipo 1 and 5 use the normal endpoints. Any other tipo, for example "3", is
                ' passed to WS_Endereco_SCAN to pick the contingency endpoint.
                If Me.txt_Tipo_NFe.Text = "1" Or Me.txt_Tipo_NFe.Text = "5" Then
                    Call nfe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco("NfeConsultaProtocolo"), Me.ed_NFE.Text, 1, Variaveis.X_Recepcao_NFE_Eventos)
                Else
                    Call nfe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, nfe.WS_Endereco_SCAN(Me.txt_Tipo_NFe.Text, "NfeConsultaProtocolo"), Me.ed_NFE.Text, 1, Variaveis.X_Recepcao_NFE_Eventos)
                End If
            Else
                Cursor.Current = Cursors.WaitCursor
                ' The steps after this use Nome_Arquivo_Nfe as the base name of the signed file
                ' and as the key stored in the history.
                Call nfe.XML_NFE_Faturamento(Nome_Arquivo_Nfe, CLng(Me.lbl_Cod.Text))
                '***** Assina XML com o Certificado Digital e Valida *****
                If nfe.Assinar(Nome_Arquivo_Nfe, "0", Ds_Nome_Certificado, "Assinadas") = "" Then Exit Sub
                ' Checks the file that Assinar wrote under NFe\Assinadas against the nfe schema. A
                ' failure stops before anything is sent.
                If nfe.ValidaXml(My.Application.Info.DirectoryPath & "\NFe\Assinadas\" & Nome_Arquivo_Nfe & "-nfe_sign.xml", nfe.GetSchemaNFe("nfe")) = False Then Exit Sub
                frm_Chamou = Me.Name
                Dim Servico As String = If(Me.txt_Tipo_NFe.Text = "1" Or Me.txt_Tipo_NFe.Text = "5", "", Me.txt_Tipo_NFe.Text)
                '***** Envia Nota Fiscal e Aguarda o Retorno *****
                Call nfe.WsEnviarNfe(Ds_Nome_Certificado, If(Servico = "", nfe.WS_Endereco("NFeAutorizacao"), nfe.WS_Endereco_SCAN(Servico, "NFeAutorizacao")), Nome_Arquivo_Nfe, 1)
                ' Waits 200 ms between sending the batch and asking for its return.
                System.Threading.Thread.Sleep(200)
                Call nfe.WsRetornoEnvioNfe(Ds_Nome_Certificado, If(Servico = "", nfe.WS_Endereco("NFeRetAutorizacao"), nfe.WS_Endereco_SCAN(Servico, "NFeRetAutorizacao")), Nome_Arquivo_Nfe, 1, Variaveis.X_Recepcao_NFE_Eventos)
                ' Stores the signed XML for origin 1 and writes a history row with the current
                ' user and the document number.
                Call nfe.Grava_XML_DataBase(CType(Me.lbl_Cod.Text, Long), Nome_Arquivo_Nfe, My.Application.Info.DirectoryPath & "\NFe\Assinadas\" & Nome_Arquivo_Nfe & "-nfe_sign.xml", 1)
                ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_NFE_HISTORICOS (CD_ORIGEM, CD_USUARIO, NR_CHAVE_NFE, NR_DOCUMENTO) VALUES (1, " & Codigo_Usuario & ", '" & Replace(Nome_Arquivo_Nfe, "'", "''") & "', " & Me.ed_Documento.Text & ")")
            End If
            ' Reloads the record so that ed_Status_NFE holds the returned status. The first three
            ' characters of that status go into the series tables, and the DANFE prints only for
            ' 100.
            Codigo_Pesquisado = CType(Me.lbl_Cod.Text, Long)
            Call Localizar()
            Cursor.Current = Cursors.Default
            Call Procedures.Atualiza_Chave_Lancamento_Serie(Me.txt_SerieNF.Text, Me.ed_Documento.Text, Me.ed_NFE.Text, Mid(Me.ed_Status_NFE.Text, 1, 3), Codigo_Empresa, Me.ed_Filial.Text)
            Call Atualiza_Status_Lancamento_Serie(Me.txt_SerieNF.Text, Me.ed_Documento.Text, Mid(Me.ed_Status_NFE.Text, 1, 3), Codigo_Empresa, Me.ed_Filial.Text)
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "100" Then Call Relatorio_Danfe(False)
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
