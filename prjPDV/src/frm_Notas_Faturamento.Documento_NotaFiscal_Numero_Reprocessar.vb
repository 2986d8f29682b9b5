' Writes invoice data for the form's current CD_LANCAMENTO through the shared cnBanco connection,
' using the per-series counters in TBL_EMPRESAS_FILIAIS_SERIE_NOTAS. One routine appends the
' redespatch carrier's details to the invoice notes. The other two advance a series' last note
' number and last NSU, and the reprocess routine also stamps a document number and an NSU onto the
' invoice. Every UPDATE to TBL_NOTAS_FATURAMENTO here is followed by GravarMD5 for the same
' CD_LANCAMENTO. Progress goes to frm_Principal's status bar, with DoEvents between steps.
Imports ADODB

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one text line from the carrier entity's columns and adds it to DS_OBS. Null columns
    ''' are skipped together with their separator, so a carrier with no phone simply ends after its
    ''' CPF/CNPJ. Errors are only reported through Trata_Erros; the caller gets no result.
    ''' </summary>
    Private Sub Atualiza_Observacoes_Transportador_Redespacho()
        Try
            If Not IsNumeric(txt_Transportador_Redespacho.Text) Then Exit Sub

            ' The comparison converts the text to a number, which is only reached after IsNumeric
            ' has passed. Zero or negative codes leave the notes unchanged.
            If txt_Transportador_Redespacho.Text <= 0 Then Exit Sub

            Dim Rst_Registros As New ADODB.Recordset
            Dim StrSql As String = ""
            Dim StrF4 As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador Redespacho."
            System.Windows.Forms.Application.DoEvents()

            With Rst_Registros
                .ActiveConnection = cnBanco
                ' 3 is adUseClient, which gives a usable RecordCount for the check below.
                .CursorLocation = 3

                StrSql = "SELECT DS_ENTIDADE, DS_ENDERECO, NR_NUMERO, DS_CIDADE, DS_UF, NR_IE, NR_CPFCNPJ, NR_DDD, NR_TELEFONE FROM DBO.SEL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Transportador_Redespacho.Text & ")"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Registros, StrSql)

                StrSql = String.Empty

                ' An unknown carrier code writes nothing and skips GravarMD5.
                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then
                        ' The name is followed by a comma with no space, while the other fields
                        ' use ", ". Fields A, B, 10, C and UF give "Transportador Redespacho -
                        ' A,B, 10, C/UF, " and so on.
                        StrF4 &= "Transportador Redespacho - " & .Fields("DS_ENTIDADE").Value & ","
                    End If

                    If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then
                        StrF4 &= .Fields("DS_ENDERECO").Value & ", "
                    End If

                    If Not IsDBNull(.Fields("NR_NUMERO").Value) Then
                        StrF4 &= .Fields("NR_NUMERO").Value & ", "
                    End If

                    If Not IsDBNull(.Fields("DS_CIDADE").Value) Then
                        StrF4 &= .Fields("DS_CIDADE").Value & "/"
                    End If

                    If Not IsDBNull(.Fields("DS_UF").Value) Then
                        StrF4 &= .Fields("DS_UF").Value & ", "
                    End If

                    If Not IsDBNull(.Fields("NR_IE").Value) Then
                        StrF4 &= .Fields("NR_IE").Value & ", "
                    End If

                    If Not IsDBNull(.Fields("NR_CPFCNPJ").Value) Then
                        StrF4 &= .Fields("NR_CPFCNPJ").Value & ", "
                    End If

                    If Not IsDBNull(.Fields("NR_DDD").Value) Then
                        StrF4 &= "(" & .Fields("NR_DDD").Value & ") "
                    End If

                    If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then
                        StrF4 &= .Fields("NR_TELEFONE").Value
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações do Lançamento."
                    System.Windows.Forms.Application.DoEvents()

                    ' The choice depends on the notes box on the form, not on the stored DS_OBS.
                    ' Blank replaces DS_OBS, while any text appends after a space, with NULL
                    ' treated as empty. Single quotes are doubled so the text stays one SQL
                    ' literal.
                    If Trim(txt_OBS.Text) = "" Then
                        cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = '" & Replace(StrF4, "'", "''") & "' WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                    Else
                        cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = ISNULL(DS_OBS, '') + ' " & Replace(StrF4, "'", "''") & "' WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")
                    End If

                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")
                End If

                .Close()
            End With

            Rst_Registros = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once NR_ULTIMA_NOTA and then NR_ULTIMA_NSU have each been raised by one for
    ''' series Cod_Serie_Enviar_Dados_NFSE. It returns False when the series row is missing for this
    ''' company and branch, or when a non-deadlock error occurs.
    ''' </summary>
    Private Function Documento_NotaFiscal_Numero_Enviar_NFSE() As Boolean
        Documento_NotaFiscal_Numero_Enviar_NFSE = True

        Try
            Dim RSTNotaFiscal As New ADODB.Recordset

            Dim StrSql As String = ""

            ' A non-numeric branch makes Long.Parse throw, which ends in the outer Catch and
            ' returns False.
            Dim Lng_Filial As Long = Long.Parse(ed_Filial.Text)

            frm_Principal.st_Status.Text = "Aguarde... Verificando Série Enviar NFS-e."
            System.Windows.Forms.Application.DoEvents()

            With RSTNotaFiscal
                .ActiveConnection = cnBanco
                .CursorLocation = 3

                If .State = 1 Then .Close()

                ' The SELECT only confirms that the series row exists; the increment itself is
                ' done in SQL by the UPDATE below.
                StrSql = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Cod_Serie_Enviar_Dados_NFSE & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Lng_Filial & ")"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RSTNotaFiscal, StrSql)

                StrSql = String.Empty

                If .RecordCount > 0 Then
                    ' When the UPDATE fails, Get_DeadLock decides the outcome. True runs the
                    ' UPDATE again, and False stops with a False result.
                    Do While True
                        Try
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Última NF Emitida."
                            System.Windows.Forms.Application.DoEvents()

                            cnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NOTA = ISNULL(NR_ULTIMA_NOTA,0) + 1 WHERE (CD_SERIE = " & Cod_Serie_Enviar_Dados_NFSE & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Lng_Filial & ")")

                            Exit Do
                        Catch ex As Exception
                            If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message) Then Documento_NotaFiscal_Numero_Enviar_NFSE = False : Exit Do
                        End Try
                    Loop
                Else
                    MsgBox("Série Enviar NFS-e da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Documento_NotaFiscal_Numero_Enviar_NFSE = False
                End If

                .Close()
            End With

            ' The NSU step runs only after the note counter step succeeded.
            If Documento_NotaFiscal_Numero_Enviar_NFSE Then
                With RSTNotaFiscal
                    If .State = 1 Then .Close()

                    StrSql = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Cod_Serie_Enviar_Dados_NFSE & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Lng_Filial & ")"

                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, RSTNotaFiscal, StrSql)

                    StrSql = String.Empty

                    If .RecordCount > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Última NF Emitida."
                        System.Windows.Forms.Application.DoEvents()

                        ' This UPDATE has no retry loop. An error here goes to the outer Catch and
                        ' returns False, even though NR_ULTIMA_NOTA has already been raised.
                        cnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = ISNULL(NR_ULTIMA_NSU,0) + 1 WHERE (CD_SERIE = " & Cod_Serie_Enviar_Dados_NFSE & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Lng_Filial & ")")
                    Else
                        MsgBox("Série Enviar NFS-e da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        Documento_NotaFiscal_Numero_Enviar_NFSE = False
                    End If

                    .Close()
                End With
            End If

            RSTNotaFiscal = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 on success and 0 on failure. If the invoice has no document number it assigns one,
    ''' and it then always takes the next NSU of series txt_SerieNF for the company and branch and
    ''' stores it on the invoice.
    ''' </summary>
    Private Function Documento_NotaFiscal_Numero_Reprocessar(ByVal X_NFe As Boolean) As Byte
        'PROCEDIMENTO APENAS COM O NÚMERO DO DOCUMENTO
        Documento_NotaFiscal_Numero_Reprocessar = 1

        Try
            Aguarda_Tempo()

            Dim Rst_Registros As New ADODB.Recordset

            Dim StrSql As String = ""

            ' Non-numeric series or branch text throws here and makes the result 0.
            Dim Lng_Serie As Long = Long.Parse(txt_SerieNF.Text)
            Dim Lng_Filial As Long = Long.Parse(ed_Filial.Text)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Nr. Documento."
            System.Windows.Forms.Application.DoEvents()

            With Rst_Registros
                .ActiveConnection = cnBanco
                .CursorLocation = 3

                If .State = 1 Then .Close()

                StrSql = "SELECT ISNULL(NR_ULTIMA_NOTA,0) AS NR_DOCUMENTO " &
                                                                                "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " &
                                                                                    "WHERE (CD_SERIE = " & Lng_Serie & ") AND " &
                                                                                        "(CD_EMPRESA = " & Codigo_Empresa & ") AND " &
                                                                                        "(CD_FILIAL = " & Lng_Filial & ")"

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Registros, StrSql)

                StrSql = String.Empty

                If .RecordCount > 0 Then
                    Do While True

                        Try
                            Dim Int_UltimoDocumento As Integer = 0

                            ' A null or non-numeric NR_DOCUMENTO counts as 0. Any other number
                            ' keeps the existing document number, and only the NSU step below
                            ' runs.
                            If IsNumeric(TbNotaFaturamento.Fields("NR_DOCUMENTO").Value) Then Int_UltimoDocumento = TbNotaFaturamento.Fields("NR_DOCUMENTO").Value

                            If Int_UltimoDocumento = 0 Then
                                Dim Int_NR_Documento As Integer = 0

                                ' A nonzero number from Retorna_Nro_Documento_Serie is used as it
                                ' is, and no new series entry is recorded.
                                Int_NR_Documento = Retorna_Nro_Documento_Serie("NFV", lbl_Cod.Text, Codigo_Empresa, Codigo_Filial)

                                frm_Principal.st_Status.Text = "Aguarde... Gerando Nr. da Nota do Documento."
                                System.Windows.Forms.Application.DoEvents()

                                If Int_NR_Documento = 0 Then
                                    ' This fallback starts from the series' last note plus one and
                                    ' steps past numbers that Busca_Duplicidade_Lancamento_Serie
                                    ' reports, waiting one second per step. With a last note of
                                    ' 120, where 121 is taken and 122 is free, the number is 122.
                                    Int_NR_Documento = .Fields("NR_DOCUMENTO").Value + 1

                                    Do While Busca_Duplicidade_Lancamento_Serie(txt_SerieNF.Text, Int_NR_Documento, "NFV", lbl_Cod.Text, Codigo_Empresa, ed_Filial.Text)
                                        System.Threading.Thread.Sleep(1000)
                                        Int_NR_Documento += 1
                                    Loop

                                    ' The chosen number is recorded against the series for this
                                    ' invoice before it is written to the invoice row.
                                    Gravar_Lancamento_Serie(txt_SerieNF.Text, Int_NR_Documento, "NFV", lbl_Cod.Text, Codigo_Empresa, ed_Filial.Text)
                                End If

                                cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_DOCUMENTO = " & Int_NR_Documento & " WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                                GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")

                                Aguarda_Tempo()
                            End If

                            Exit Do
                        Catch ex As Exception
                            ' On a deadlock the whole block runs again from the TbNotaFaturamento
                            ' check. Any other error makes the result 0.
                            If Not Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message) Then Documento_NotaFiscal_Numero_Reprocessar = 0 : Exit Do
                        End Try
                    Loop
                Else
                    MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Documento_NotaFiscal_Numero_Reprocessar = 0
                End If

                .Close()
            End With

            ' The NSU is only assigned when the numbering step above left the result at 1.
            If Documento_NotaFiscal_Numero_Reprocessar = 1 Then
                With Rst_Registros
                    If .State = 1 Then .Close()

                    ' The series' last NSU is advanced before it is read, so the row stays locked
                    ' until the invoicing transaction ends and no other station reads the same value.
                    cnBanco.Execute("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NSU = ISNULL(NR_ULTIMA_NSU,0) + 1 WHERE (CD_SERIE = " & Lng_Serie & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Lng_Filial & ")")

                    ' Reading after the increment returns the new value. A stored NR_ULTIMA_NSU of
                    ' 57 becomes 58, and 58 is written to the invoice.
                    StrSql = "SELECT ISNULL(NR_ULTIMA_NSU,0) AS NR_NSU FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE (CD_SERIE = " & Lng_Serie & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Lng_Filial & ")"

                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Registros, StrSql)

                    StrSql = String.Empty

                    ' When no series row matches, the UPDATE above changed nothing, and the result
                    ' becomes 0.
                    If .RecordCount > 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Gerando NSU."
                        System.Windows.Forms.Application.DoEvents()

                        ' DT_GERACAO_NSU takes the database server's clock through GETDATE(), not
                        ' the workstation's.
                        cnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET NR_NSU = " & .Fields("NR_NSU").Value & ", DT_GERACAO_NSU = GETDATE() WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

                        GravarMD5(String.Format("CD_LANCAMENTO = {0}", lbl_Cod.Text), "TBL_NOTAS_FATURAMENTO", "")
                    Else
                        MsgBox("Série da Nota Fiscal Informada no Lançamento Atual não está Vinculada a Filial Atual", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                        Documento_NotaFiscal_Numero_Reprocessar = 0
                    End If

                    .Close()
                End With
            End If

            Rst_Registros = Nothing
        Catch ex As Exception
            ' Any exception outside the retry loops, including parse errors and failed opens,
            ' reports through Trata_Erros and returns 0.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

            Documento_NotaFiscal_Numero_Reprocessar = 0
        End Try
    End Function

End Class
