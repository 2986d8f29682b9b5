' Cancels an issued note from this form. It first runs a chain of guards: the code must be
' numeric, the fiscal period must be open, the note must not be imported, and the user must have
' permission. When the NF-e status field begins with 100, it then signs, validates and sends a
' cancellation to the NF-e web services and reloads the note to read the result. Only when that
' reload shows a status beginning with 101, or when the NF-e block was skipped, does it go on to
' check financial settlements and then undo the note locally inside one database transaction. That
' undo covers titles, status, parcels, stock and kardex, accounting, related records, advance
' transfers, the agricultural ticket and any linked purchase entry. Shared state such as
' Ds_Nome_Certificado, frm_Chamou and Codigo_Pesquisado carries values between this routine, the
' nfe object and Localizar.
Imports System.Xml

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every Exit Sub after the NF-e block returns with the electronic cancellation already sent
    ''' and the local note still at its old status, so the guards below decide whether the local
    ''' undo happens at all.
    ''' </summary>
    Private Sub Documento_Cancela()
        Try

            ' The status text is set and Application.DoEvents called before each slow step so the
            ' message repaints while the UI thread is busy; the same pattern repeats through the
            ' whole routine.
            frm_Principal.st_Status.Text = "Aguarde... Verificando Dados."
            Application.DoEvents()

            ' lbl_Cod holds the note key, and every later SQL statement embeds it as a number, so
            ' a non-numeric value stops the routine before any check or write.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            ' Nr_Metodo_Periodo_Contabil picks the date checked against the fiscal period: 0 uses
            ' the emission date, any other value uses the posting date. A True return from
            ' Get_Situacao_Periodo_Contabil_Fiscal stops the cancellation.
            If Nr_Metodo_Periodo_Contabil = 0 Then
                If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtEmissao.Text) Then Exit Sub
            Else
                If Get_Situacao_Periodo_Contabil_Fiscal(Codigo_Empresa, ed_Filial.Text, txt_DtLancamento.Text) Then Exit Sub
            End If

            ' Status 99 is the value the message reports as an imported document; such notes
            ' cannot be cancelled here.
            If ed_Status.Text = 99 Then
                MsgBox("ATENÇÃO! DOCUMENTO IMPORTADO - IMPOSSÍVEL CONTINUAR.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissão do Usuário Cancelar NF."
            Application.DoEvents()

            ' Permission is the X_CANCELA_NF column of the current user's row in TBL_USUARIOS,
            ' converted with CBool, so a zero or False value blocks the cancellation.
            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "X_CANCELA_NF", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario)) Then
                MsgBox("Usuário sem Permissão de Cancelamento de Nota Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' An existing Mivorio Tributário key only produces an informational message; the
            ' cancellation still continues.
            If Not IsDBNull(TbNotaEmitida!CD_CHAVE_MIVORIO_TRIBUTARIO.Value) Then
                MsgBox("Atenção! Lançamento já Integrado." & vbNewLine & "Chave Mivorio Tributário: " & TbNotaEmitida!CD_CHAVE_MIVORIO_TRIBUTARIO.Value, MsgBoxStyle.Information, My.Application.Info.Title)
            End If

            ' Mid(...,1,3) takes the first three characters, so a status text such as "100 - ..."
            ' yields "100" and enters the electronic cancellation. Any other status, including
            ' blank, skips this whole block.
            If Mid(ed_Status_NFE.Text, 1, 3) = "100" Then

                ' DefaultButton2 makes No the default answer, so pressing Enter aborts before
                ' anything is sent.
                If MsgBox("A NF-e também será Cancelada sendo Impossível Desfazer o Processo! Confirma? " & ed_Documento.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub


                Dim objNFe As New nfe

                ' A certificate name is needed only when the certificate central is not in use.
                ' Ds_Nome_Certificado is shared and looked up only while blank, so a name chosen
                ' once is reused on later calls. If the lookup still gives blank, the routine
                ' stops.
                Dim blnUsaCentralCertificados = CentralCertificadosServico.ObterUsoCentralCertificados()

                If Not blnUsaCentralCertificados = True Then
                    If Trim(Ds_Nome_Certificado) = "" Then
                        'x509 ******************************************************************************************
                        Ds_Nome_Certificado = objNFe.Busca_Nome_X509
                        '***********************************************************************************************

                        If Trim(Ds_Nome_Certificado) = "" Then
                            Exit Sub
                        End If
                    End If
                End If

                ' The wait cursor is reset after the web service steps and on the event flow's
                ' signing failure; the other early exits inside this block leave it as set here.
                Cursor.Current = Cursors.WaitCursor

                Dim Versao As String

                ' X_Recepcao_NFE_Eventos chooses between two flows. False builds a
                ' version-specific cancellation request. True builds a cancellation event and also
                ' queries the protocol right after sending.
                If X_Recepcao_NFE_Eventos = False Then

                    ' Strings.Right(...,4) takes the last four characters of the version label, so
                    ' a label ending in "2.00" picks XML_Cancelamento_2. A label ending in
                    ' anything other than "1.00" or "2.00" matches no case, and no request is
                    ' built.
                    Versao = Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)
                    Select Case Versao
                        Case "1.00"
                            objNFe.XML_Cancelamento(ed_NFE.Text, 0)
                        Case "2.00"
                            objNFe.XML_Cancelamento_2(ed_NFE.Text, 0)
                    End Select

                    ' A 200 ms pause separates building the request from signing it.
                    System.Threading.Thread.Sleep(200)

                    ' frm_Chamou is shared state set to this form's name before the nfe calls run.
                    frm_Chamou = Me.Name

                    ' Only a non-empty return from Assinar (mode "1", folder "Canceladas") leads
                    ' on to validation and sending. An empty return falls through to the reload
                    ' and status test below, whereas the event flow returns at once.
                    If objNFe.Assinar(ed_NFE.Text, "1", Ds_Nome_Certificado, "Canceladas") <> "" Then

                        ' The signed request is validated against the cancNFe schema file, whose
                        ' name is cancNFe_v followed by the DS_VERSAO read from SEL_NFE_LAYOUT and
                        ' then .xsd. A failed validation stops before anything is sent.
                        If Not objNFe.ValidaXml(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml", My.Application.Info.DirectoryPath & "\NFe\Schemas\cancNFe_v" & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'cancNFe'") & ".xsd") Then
                            Exit Sub
                        End If

                        ' Tipo "1" and "5" use the regular endpoint from WS_Endereco; every other
                        ' type uses WS_Endereco_SCAN, which also receives the type. The same
                        ' version switch picks the call, so an unrecognised version sends nothing.
                        If txt_Tipo_NFe.Text = "1" Or txt_Tipo_NFe.Text = "5" Then
                            'EMISSÃO NORMAL
                            Versao = Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)
                            Select Case Versao
                                Case "1.00"
                                    objNFe.WS_Cancelamento_NFE(Ds_Nome_Certificado, objNFe.WS_Endereco("NfeCancelamento"), ed_NFE.Text, 0)
                                Case "2.00"
                                    objNFe.WS_Cancelamento_NFE_2(Ds_Nome_Certificado, objNFe.WS_Endereco("NfeCancelamento"), ed_NFE.Text, 0)
                            End Select
                        Else
                            'EMISSÃO CONTIGÊNCIA
                            Versao = Strings.Right(frm_Principal.st_Versao_NFE.Text, 4)
                            Select Case Versao
                                Case "1.00"
                                    objNFe.WS_Cancelamento_NFE(Ds_Nome_Certificado, objNFe.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "NfeCancelamento"), ed_NFE.Text, 0)
                                Case "2.00"
                                    objNFe.WS_Cancelamento_NFE_2(Ds_Nome_Certificado, objNFe.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "NfeCancelamento"), ed_NFE.Text, 0)
                            End Select
                        End If
                    End If

                Else

                    ' The event request is built from both the internal note code and the NF-e
                    ' key, and here Assinar is called with mode "5".
                    objNFe.XML_Cancelamento_Evento(lbl_Cod.Text, ed_NFE.Text, 0)

                    System.Threading.Thread.Sleep(200)

                    frm_Chamou = Me.Name

                    If objNFe.Assinar(ed_NFE.Text, "5", Ds_Nome_Certificado, "Canceladas") <> "" Then

                        ' Validation uses the eventoCancNFe schema file but reads its version from
                        ' the envEvento layout row.
                        If Not objNFe.ValidaXml(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml", My.Application.Info.DirectoryPath & "\NFe\Schemas\eventoCancNFe_v" & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "DS_VERSAO", "SEL_NFE_LAYOUT", "DS_LAYOUT = 'envEvento'") & ".xsd") Then
                            Exit Sub
                        End If
                        If txt_Tipo_NFe.Text = "1" Or txt_Tipo_NFe.Text = "5" Then
                            'EMISSÃO NORMAL
                            objNFe.WS_Cancelamento_NFE_Evento(Ds_Nome_Certificado, objNFe.WS_Endereco("RecepcaoEvento"), ed_NFE.Text, 0)
                        Else
                            'EMISSÃO CONTIGÊNCIA
                            objNFe.WS_Cancelamento_NFE_Evento(Ds_Nome_Certificado, objNFe.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "RecepcaoEvento"), ed_NFE.Text, 0)
                        End If

                    Else
                        ' A signing failure in the event flow resets the cursor and returns, so
                        ' neither the protocol query nor the reload below runs.
                        Cursor.Current = Cursors.Default

                        Return

                    End If

                    ' Only the event flow queries the protocol immediately after sending, passing
                    ' the flow flag along with the key.
                    If txt_Tipo_NFe.Text = "1" Or txt_Tipo_NFe.Text = "5" Then
                        'EMISSÃO NORMAL
                        objNFe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, objNFe.WS_Endereco("NfeConsultaProtocolo"), ed_NFE.Text, 0, X_Recepcao_NFE_Eventos)
                    Else
                        'EMISSÃO CONTIGÊNCIA
                        objNFe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, objNFe.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "NfeConsultaProtocolo"), ed_NFE.Text, 0, X_Recepcao_NFE_Eventos)
                    End If

                End If

                Cursor.Current = Cursors.Default

                ' Codigo_Pesquisado is set before Localizar, and ed_Status_NFE is tested right
                ' after it, so the reload supplies the status that results from the web service
                ' steps.
                Codigo_Pesquisado = lbl_Cod.Text

                Localizar()

                ' Any first-three-character value other than 101 ends the routine here, leaving
                ' the local note untouched.
                If Mid(ed_Status_NFE.Text, 1, 3) <> 101 Then

                    ' The legacy flow has not queried the protocol yet, so it does so now and
                    ' reloads once more. The routine then exits regardless of the new status, so
                    ' the local cancellation needs another run.
                    If Not X_Recepcao_NFE_Eventos Then

                        frm_Chamou = Me.Name

                        If txt_Tipo_NFe.Text = "1" Or txt_Tipo_NFe.Text = "5" Then
                            'EMISSÃO NORMAL
                            objNFe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, objNFe.WS_Endereco("NfeConsultaProtocolo"), ed_NFE.Text, 0, X_Recepcao_NFE_Eventos)
                        Else
                            'EMISSÃO CONTIGÊNCIA
                            objNFe.WsConsultaRetornoEnvioNfe(Ds_Nome_Certificado, objNFe.WS_Endereco_SCAN(txt_Tipo_NFe.Text, "NfeConsultaProtocolo"), ed_NFE.Text, 0, X_Recepcao_NFE_Eventos)
                        End If

                        Codigo_Pesquisado = lbl_Cod.Text

                        Localizar()

                    End If

                    Exit Sub

                Else

                    ' Reaching this point means the reloaded status began with 101. The user may
                    ' optionally email the cancellation protocol.
                    If MsgBox("Enviar Email com o Protocolo de Cancelamento para o Destinatário? " & ed_Documento.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then

                        ' PDFs named after this Sessao_ID are deleted before the email form opens,
                        ' so no file from an earlier document remains under the session's names.
                        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Sessao_ID & ".pdf") Then
                            System.IO.File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Danfe_" & Sessao_ID & ".pdf")
                        End If

                        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Sessao_ID & ".pdf") Then
                            System.IO.File.Delete(My.Application.Info.DirectoryPath & "\Arquivos\Boleto_" & Sessao_ID & ".pdf")
                        End If

                        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Sessao_ID & ".pdf") Then
                            System.IO.File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Dacte_" & Sessao_ID & ".pdf")
                        End If

                        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Sessao_ID & ".pdf") Then
                            System.IO.File.Delete(My.Application.Info.DirectoryPath & "\RelatoriosPDF\Boleto_" & Sessao_ID & ".pdf")
                        End If

                        ' The _Cancelamento suffix on frm_Chamou sets this call apart from the
                        ' plain form name used for the NF-e steps.
                        frm_Chamou = Me.Name & "_Cancelamento"

                        Centra_Pesquisa_Sem_Maximizar(frm_Email)

                    End If

                    ' X_Armazena_XML is compared with the string "True". Archival receives 3, the
                    ' NF-e key, the entity and the note code.
                    If X_Armazena_XML = "True" Then
                        frm_Chamou = Me.Name & "_Cancelamento"
                        Armazena_XML_WCF(3, ed_NFE.Text, txt_Entidade.Text, lbl_Cod.Text)
                    End If

                    ' Grava_XML_Cancelamento_Database runs before, and independently of, the
                    ' File.Exists check below, which only guards reading the justification.
                    objNFe.Grava_XML_Cancelamento_Database(lbl_Cod.Text, ed_NFE.Text, (My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml"))

                    If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml") Then
                        Dim XmlTextReader_Autorizacao As New XmlTextReader(My.Application.Info.DirectoryPath & "\NFe\Canceladas\" & ed_NFE.Text & "-ped-can.xml")
                        ' Setting XmlResolver to Nothing stops the reader from resolving external
                        ' DTDs or entities named in the file.
                        XmlTextReader_Autorizacao.XmlResolver = Nothing

                        ' The reader walks the file node by node. ReadElementString returns an
                        ' xJust element's text and moves past it, and each xJust found overwrites
                        ' DS_MOTIVO_CANCELAMENTO, so the last one wins. Single quotes are doubled
                        ' for the SQL literal, so it's becomes it''s.
                        Do While XmlTextReader_Autorizacao.Read
                            Select Case XmlTextReader_Autorizacao.Name
                                Case "xJust"
                                    Dim xJ As String = XmlTextReader_Autorizacao.ReadElementString("xJust")
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Motivo do Cancelamento ."
                                    Application.DoEvents()
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_MOTIVO_CANCELAMENTO = '" & Replace(xJ, "'", "''") & "' WHERE CD_NOTA = " & lbl_Cod.Text)

                            End Select

                        Loop

                        XmlTextReader_Autorizacao.Close()

                        ' The note row's MD5 is regenerated after the reason update, and only when
                        ' the file existed.
                        GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS")

                    End If

                End If

            End If

            ' Only Documento_Status() = 2 passes; the empty Then branch means every other value
            ' shows the message and stops. For an NF-e note this check comes after the electronic
            ' cancellation, so a refusal here leaves that cancellation sent.
            If Documento_Status() = 2 Then
            Else
                MsgBox("O STATUS DO DOCUMENTO NÃO PERMITE O CANCELAMENTO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim varSql As String

            ' A client-side cursor is used so RecordCount holds the real row count that the > 0
            ' tests below depend on.
            Dim TbTitulosReceber As New ADODB.Recordset
            TbTitulosReceber.ActiveConnection = CnBanco
            TbTitulosReceber.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            frm_Principal.st_Status.Text = "Aguarde... Verificando Financeiro - CR."
            Application.DoEvents()

            varSql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_NOTA_EMITIDA = " & lbl_Cod.Text & ")"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbTitulosReceber, varSql)
            varSql = ""

            ' Receivable titles are allowed only while none of them has a settlement. Any BAIXAS
            ' row for a title of this note blocks the cancellation until that settlement is
            ' undone.
            If TbTitulosReceber.RecordCount > 0 Then

                Dim TbTitulosReceberBaixas As New ADODB.Recordset
                TbTitulosReceberBaixas.ActiveConnection = CnBanco
                TbTitulosReceberBaixas.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                varSql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS WHERE (CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA = " & lbl_Cod.Text & "))"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbTitulosReceberBaixas, varSql)
                varSql = ""

                If TbTitulosReceberBaixas.RecordCount > 0 Then
                    MsgBox("Atenção! Titulo já baixado pelo Financeiro Contas a Receber! Para Cancelar Cancele a Baixa do Titulo.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    frm_Principal.st_Status.Text = "Titulo Já Baixado pelo Financeiro."
                    Application.DoEvents()
                    Exit Sub
                End If

                TbTitulosReceberBaixas.Close()
                TbTitulosReceberBaixas = Nothing

            End If

            TbTitulosReceber.Close()
            TbTitulosReceber = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Titulo Baixado por Devolução."
            Application.DoEvents()

            ' A second receivables check reads SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS filtered
            ' directly by note. A numeric NR_DOCUMENTO means a settlement exists, and its title
            ' number is shown.
            Dim linDocumento As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "NR_DOCUMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS", "CD_NOTA_EMITIDA = " & lbl_Cod.Text)
            If IsNumeric(linDocumento) Then
                MsgBox("Atenção! Titulo já baixado pelo Financeiro Contas a Receber! Para Cancelar Cancele a Baixa do Titulo." & vbNewLine &
                       "Título a Receber Número: " & linDocumento, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim TbTitulosAPagar As New ADODB.Recordset
            TbTitulosAPagar.ActiveConnection = CnBanco
            TbTitulosAPagar.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            frm_Principal.st_Status.Text = "Aguarde... Verificando Financeiro - CP."
            Application.DoEvents()

            varSql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE (CD_NOTA_EMITIDA = " & lbl_Cod.Text & ")"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbTitulosAPagar, varSql)
            varSql = ""

            ' Payables follow the same rule: any settlement on a payable title of this note blocks
            ' the cancellation.
            If TbTitulosAPagar.RecordCount > 0 Then

                Dim TbTitulosAPagarBaixas As New ADODB.Recordset
                TbTitulosAPagarBaixas.ActiveConnection = CnBanco
                TbTitulosAPagarBaixas.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                varSql = "SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_BAIXAS WHERE (CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_NOTA_EMITIDA = " & lbl_Cod.Text & "))"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbTitulosAPagarBaixas, varSql)
                varSql = ""

                If TbTitulosAPagarBaixas.RecordCount > 0 Then
                    MsgBox("Atenção! Titulo já baixado pelo Financeiro Contas a Pagar! Para Cancelar Cancele a Baixa do Titulo.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    frm_Principal.st_Status.Text = "Titulo Já Baixado pelo Financeiro."
                    Application.DoEvents()
                    Exit Sub
                End If

                TbTitulosAPagarBaixas.Close()
                TbTitulosAPagarBaixas = Nothing

            End If

            TbTitulosAPagar.Close()
            TbTitulosAPagar = Nothing

            ' A blank NF-e status means no electronic cancellation happened. Only then is a local
            ' confirmation asked for, and, when X_Solicita_MSG_Cancelamento is set, a typed
            ' reason. NF-e notes took their reason from the signed request above.
            If Trim(ed_Status_NFE.Text) = "" Then

                If MsgBox("Confirma CANCELAR a Nota Fiscal Nr.: " & ed_Documento.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

                If X_Solicita_MSG_Cancelamento Then
                    frm_Nome = Me.Name
                    ' Ds_Motivo_Cancelamento is read after the reason form closes. A reason of 14
                    ' characters is rejected and one of 15 passes. It is written before
                    ' Transacao_Iniciar below.
                    Centra_Pesquisa_Sem_Maximizar(frm_PesqNFe_Motivos_Cancelamento)

                    If Len(Ds_Motivo_Cancelamento) < 15 Then
                        MsgBox("O Motivo Deve Conter no Mínimo 15 Caracteres!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Gravando Motivo do Cancelamento ."
                    Application.DoEvents()
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_MOTIVO_CANCELAMENTO = '" & Replace(Ds_Motivo_Cancelamento, "'", "''") & "' WHERE CD_NOTA = " & lbl_Cod.Text)
                    GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS")

                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Documento."
            Application.DoEvents()

            ' The series status update receives the first three status characters, which are empty
            ' for a local note, and is called before Transacao_Iniciar.
            Atualiza_Status_Lancamento_Serie(txt_SerieNF.Text, ed_Documento.Text, Mid(ed_Status_NFE.Text, 1, 3), Codigo_Empresa, ed_Filial.Text)

            ' All writes from here to Transacao_Finalizar belong to one transaction, and the Catch
            ' block calls Transacao_Cancelar on any exception.
            If Not Transacao_Iniciar(Me) Then Exit Sub

            ' Parcels are deleted before their parent titles because the subqueries find them
            ' through the parent rows. Deleting the titles first would leave parcel rows nothing
            ' matches.
            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE (CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_NOTA_EMITIDA = " & lbl_Cod.Text & "))")
            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_NOTA_EMITIDA = " & lbl_Cod.Text & ")")
            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR_PARCELAS WHERE (CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE CD_NOTA_EMITIDA = " & lbl_Cod.Text & "))")
            CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_APAGAR WHERE (CD_NOTA_EMITIDA = " & lbl_Cod.Text & ")")

            Dim TbNotaCancelada As New ADODB.Recordset
            TbNotaCancelada.ActiveConnection = CnBanco
            TbNotaCancelada.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            varSql = "SELECT NR_DOCUMENTO FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & lbl_Cod.Text & ")"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbNotaCancelada, varSql)
            varSql = ""

            ' A cancellation record is kept only for a note whose document number is greater than
            ' zero. The INSERT copies the note's columns with origin 1 and the current user's
            ' code.
            If TbNotaCancelada!NR_DOCUMENTO.Value > 0 Then
                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_CANCELADAS (CD_ORIGEM, CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE," &
                                "     CD_USUARIO,         NR_DOCUMENTO, DT_EMISSAO) " &
                                "SELECT                                1,         CD_NOTA,       CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, " & Codigo_Usuario & ", NR_DOCUMENTO, DT_EMISSAO " &
                                "FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & lbl_Cod.Text & ")")
            End If

            TbNotaCancelada.Close()
            TbNotaCancelada = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Documento."
            Application.DoEvents()
            ' CD_STATUS becomes 4, and the row hash is refreshed right after the change.
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 4 WHERE (CD_NOTA = " & lbl_Cod.Text & ")")
            GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS")

            frm_Principal.st_Status.Text = "Aguarde... Deletando Parcelamento."
            Application.DoEvents()
            Deleta_RegTabela("TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA", lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Estoque."
            Application.DoEvents()

            Dim TbMaterial As New ADODB.Recordset
            TbMaterial.ActiveConnection = CnBanco
            TbMaterial.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            varSql = "SELECT  dbo.TBL_NOTAS_EMITIDAS.CD_NOTA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_ID, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_ALMOXARIFADO, " &
                     "dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_LOTE, dbo.TBL_NOTAS_EMITIDAS.DT_EMISSAO, dbo.TBL_NOTAS_EMITIDAS.CD_FILIAL, " &
                     "dbo.TBL_NOTAS_EMITIDAS.CD_EMPRESA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_MATERIAL, dbo.TBL_TIPO_DOCUMENTOS.CD_OPERACAO " &
                     "FROM    dbo.TBL_NOTAS_EMITIDAS INNER JOIN dbo.TBL_NOTAS_EMITIDAS_ITENS ON dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA " &
                     "INNER JOIN dbo.TBL_TIPO_DOCUMENTOS ON dbo.TBL_NOTAS_EMITIDAS.CD_TIPODOCUMENTO = dbo.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO " &
                     "WHERE(dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = " & lbl_Cod.Text & ")"
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbMaterial, varSql)
            varSql = ""

            ' Each item is reversed according to its document type's operation: 2 recalculates
            ' with origin 43, and 1 recalculates with origin 2 and refreshes the last-purchase
            ' cost. The kardex DELETEs are keyed by note, not item, so the first matching item
            ' clears the rows for all items. Any other operation skips both branches but still
            ' recalculates lots and warehouses.
            If TbMaterial.RecordCount > 0 Then
                While Not TbMaterial.EOF
                    If TbMaterial!CD_OPERACAO.Value = 2 Then

                        ' The date is passed quoted as six characters in yyMMdd form: two-digit
                        ' year, month, day.
                        CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & TbMaterial!CD_EMPRESA.Value & ", 43," & TbMaterial!CD_NOTA.Value & ", " &
                                        TbMaterial!CD_ID.Value & ", '" & Format(TbMaterial!DT_EMISSAO.Value, "yyMMdd") & "', " &
                                        TbMaterial!CD_FILIAL.Value & ", " & TbMaterial!CD_MATERIAL.Value)

                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE         WHERE (CD_ORIGEM = 43) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO           WHERE (CD_ORIGEM = 43) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES   WHERE (CD_ORIGEM = 43) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO   WHERE (CD_ORIGEM = 43) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                    End If

                    If TbMaterial!CD_OPERACAO.Value = 1 Then
                        CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & TbMaterial!CD_EMPRESA.Value & ", 2," & TbMaterial!CD_NOTA.Value & ", " &
                                        TbMaterial!CD_ID.Value & ", '" & Format(TbMaterial!DT_EMISSAO.Value, "yyMMdd") & "', " &
                                        TbMaterial!CD_FILIAL.Value & ", " & TbMaterial!CD_MATERIAL.Value)

                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE         WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO           WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES   WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO   WHERE (CD_ORIGEM = 2) AND (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                        Verifica_Ultima_Compra_Material_Atualiza_Custo_Final(TbMaterial!CD_MATERIAL.Value, TbMaterial!CD_FILIAL.Value, TbMaterial!CD_EMPRESA.Value)

                    End If

                    ' Lot and warehouse balances are recomputed only when the item has a numeric
                    ' lot or warehouse code, after its kardex rows are gone.
                    If IsNumeric(TbMaterial!CD_LOTE.Value) Then
                        CnBanco.Execute("SP_CALCULA_ESTOQUE_LOTES " & TbMaterial!CD_LOTE.Value & ", " & TbMaterial!CD_MATERIAL.Value)
                    End If
                    If IsNumeric(TbMaterial!CD_ALMOXARIFADO.Value) Then
                        CnBanco.Execute("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & TbMaterial!CD_ALMOXARIFADO.Value & ", " & TbMaterial!CD_MATERIAL.Value)
                    End If

                    TbMaterial.MoveNext()

                End While
            End If

            TbMaterial.Close()
            TbMaterial = Nothing

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Contabilização do Lançamento."
            Application.DoEvents()

            ' Accounting entries for this note code under origins 31 and 32 are removed.
            CnBanco.Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND CD_ORIGEM = 31")
            CnBanco.Execute("DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_LANCAMENTO = " & lbl_Cod.Text & " AND CD_ORIGEM = 32")

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Dados Relacionados."
            Application.DoEvents()

            ' Delivery control rows, note messages and origin-7 cost breakdowns linked to this
            ' note are deleted.
            CnBanco.Execute("DELETE FROM DBO.TBL_CONTROLE_ENTREGAS        WHERE  CD_OUTRAS_NOTAS = " & lbl_Cod.Text)
            CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_MENSAGENS WHERE  CD_NOTA         = " & lbl_Cod.Text)
            CnBanco.Execute("DELETE FROM DBO.TBL_CUSTOS_DESDOBRADOS       WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ") AND (CD_ORIGEM = 7)")

            frm_Principal.st_Status.Text = "Aguarde... Verificando Transferência de Adiantamento."
            Application.DoEvents()
            ' When a transfer row points at this note, the advances created by that transfer are
            ' deleted first, and then the transfer rows themselves.
            Dim varLancamento As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_TRANSFERENCIA", "TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "CD_NOTA = " & lbl_Cod.Text)
            If IsNumeric(varLancamento) Then
                frm_Principal.st_Status.Text = "Aguarde... Cancelando Dados Transferência Adiantamentos."
                Application.DoEvents()
                CnBanco.Execute("DELETE FROM DBO.TBL_ENTIDADES_ADIANTAMENTOS WHERE CD_LCTO_TRANSFERENCIA = " & varLancamento)
            End If

            frm_Principal.st_Status.Text = "Aguarde... Cancelando Dados Transferência Devolução Vinculadas."
            Application.DoEvents()
            Deleta_RegTabela("TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS", "CD_NOTA", lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Aguarde... Verificando Ticket Agrícola."
            Application.DoEvents()
            ' A numeric CD_CEREAIS on the note marks a linked agricultural ticket; its NF-e number
            ' is cleared and its status set to 4.
            Dim varCereal As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_CEREAIS", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & lbl_Cod.Text)
            If IsNumeric(varCereal) Then
                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Ticket Agrícola."
                Application.DoEvents()
                CnBanco.Execute("UPDATE DBO.TBL_CEREAIS_MOVIMENTO_ENTRADA_SAIDA SET NR_NFE = NULL, CD_STATUS = 4 WHERE (CD_LANCAMENTO = " & varCereal & ")")
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando NF Entrada Vinculada."
            Application.DoEvents()

            ' A purchase entry linked to this note is fully undone. Stock is recalculated per item
            ' with origin 1, its kardex rows are removed, and then its child tables and header are
            ' deleted.
            Dim varLan As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, "CD_ENTRADA", "TBL_COMPRAS_NOTAFISCAL_ENTRADA", "CD_NOTA_EMITIDA = " & lbl_Cod.Text)
            If IsNumeric(varLan) Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque - NF Entrada."
                Application.DoEvents()
                Dim TbNotaEntrada As New ADODB.Recordset
                TbNotaEntrada.ActiveConnection = CnBanco
                TbNotaEntrada.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                varSql = "SELECT DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA, DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ID, " &
                         "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_LOTE, DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.DT_ENTRADA, " &
                         "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_FILIAL, DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_EMPRESA, " &
                         "DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_MATERIAL, DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ALMOXARIFADO " &
                         " FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA INNER JOIN DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                         "ON DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA = DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS.CD_ENTRADA " &
                         "WHERE(DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA.CD_ENTRADA = " & varLan & ")"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Name, TbNotaEntrada, varSql)
                varSql = ""
                If TbNotaEntrada.RecordCount > 0 Then

                    frm_Principal.st_Status.Text = "Aguarde... Cancelando Estoque - NF Entrada."
                    Application.DoEvents()

                    While Not TbNotaEntrada.EOF
                        ' The per-item order matches the issued items: recalculate first, then
                        ' delete the entry's kardex rows, then recompute lots and warehouses.
                        CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & TbNotaEntrada!CD_EMPRESA.Value & ", 1," & varLan & ", " & TbNotaEntrada!CD_ID.Value & ", '" &
                                        Format(TbNotaEntrada!DT_ENTRADA.Value, "yyMMdd") & "', " & TbNotaEntrada!CD_FILIAL.Value & ", " & TbNotaEntrada!CD_MATERIAL.Value)

                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_CUSTO  " & vbTab & vbTab &
                                        "        WHERE (CD_ORIGEM = 1) AND (CD_LANCAMENTO = " & varLan & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE  " & vbTab & vbTab &
                                        "        WHERE (CD_ORIGEM = 1) AND (CD_LANCAMENTO = " & varLan & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_LOTES         WHERE (CD_ORIGEM = 1) AND (CD_LANCAMENTO = " & varLan & ")")
                        CnBanco.Execute("DELETE FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO  WHERE (CD_ORIGEM = 1) AND (CD_LANCAMENTO = " & varLan & ")")

                        If IsNumeric(TbNotaEntrada!CD_LOTE.Value) Then
                            CnBanco.Execute("SP_CALCULA_ESTOQUE_LOTES " & TbNotaEntrada!CD_LOTE.Value & ", " & TbNotaEntrada!CD_MATERIAL.Value)
                        End If

                        If IsNumeric(TbNotaEntrada!CD_ALMOXARIFADO.Value) Then
                            CnBanco.Execute("SP_CALCULA_ESTOQUE_ALMOXARIFADO " & TbNotaEntrada!CD_ALMOXARIFADO.Value & ", " & TbNotaEntrada!CD_MATERIAL.Value)
                        End If

                        TbNotaEntrada.MoveNext()

                    End While

                End If

                TbNotaEntrada.Close()
                TbNotaEntrada = Nothing

                ' Child tables are removed before the header, and ITENS goes after the item-level
                ' tables ITENS_NUMEROS_SERIE and ITENS_OUTRAS_NF.
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_COMPLEMENTARES", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_CONFERENCIA", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_CONFERENCIA_ITENS", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_DOCUMENTO_ARRECADACAO", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_GNRE", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_INFORMACOES_IMPORTACAO", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS_NUMEROS_SERIE", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS_OUTRAS_NF", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_NF_CONHECIMENTO", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_NFE_REFERENCIADA", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_RETIDO", "CD_ENTRADA", varLan)
                Deleta_RegTabela("TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS", "CD_ENTRADA", varLan)

                CnBanco.Execute("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = " & varLan)

            End If

            ' A failed commit just exits, so the stock hash refresh and reload below run only
            ' after a successful commit.
            If Not Transacao_Finalizar(Me) Then
                Exit Sub
            End If

            ' Stock hashes are refreshed for every material on this note, filtered by the
            ' session's Codigo_Filial and Codigo_Empresa rather than the form's filial field.
            GravarMD5("", "TBL_MATERIAIS_ESTOQUE", String.Format("SELECT * FROM TBL_MATERIAIS_ESTOQUE E INNER JOIN TBL_NOTAS_EMITIDAS_ITENS T ON E.CD_MATERIAL = T.CD_MATERIAL WHERE T.CD_NOTA = {0} AND E.CD_FILIAL = {1} AND E.CD_EMPRESA = {2}", lbl_Cod.Text, Codigo_Filial, Codigo_Empresa))

            ' The note is reloaded so the form shows its cancelled status.
            Codigo_Pesquisado = lbl_Cod.Text

            Localizar()

        Catch ex As Exception
            ' Transacao_Cancelar has its own Try, and anything it throws is ignored, so the
            ' original exception is still what Trata_Erros reports.
            Try
                Transacao_Cancelar(Me)
            Catch
            End Try
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try

    End Sub

End Class
