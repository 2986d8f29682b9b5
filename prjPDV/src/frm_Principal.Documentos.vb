Partial Public Class frm_Principal

    ''' <summary>
    ''' Records a document the fiscal printer issued besides the sale coupon (PAF-ECF "demais
    ''' documentos"): Ds_Origem is its kind (RG management report, CN/NC non-fiscal voucher and its
    ''' cancellation, CC/CFC/CSV credit-debit voucher and coupon cancellations, LX, MF...), and the
    ''' row keeps the printer's counters at that moment (COO, GNF, GRG, CDC, CCF, serial number,
    ''' date and time) for the current PDV sale. Vl_Documento is stored as the cancelled amount of
    ''' the cancellation kinds. GravarDemaisDocumentos later adds the discount,
    ''' change, surcharge and cancellation values of the sale to these rows.
    ''' </summary>
    Public Sub Grava_Demais_Documentos(ByVal Ds_Origem As String, Optional ByVal Ds_Totalizador As String = "", Optional ByVal Vl_Documento As Object = "",
                                       Optional ByVal X_Cancelado As Boolean = False, Optional ByVal Ds_Titulo As String = "",
                                       Optional ByVal Ds_Codigo_Barras As String = "", Optional ByVal Ds_Forma_Pagamento_ECF As String = "",
                                       Optional ByVal Ds_Observacao As String = "")

        Try

            st_Status.Text = "Aguarde... Gravando Demais Documentos: " & Ds_Origem
            Application.DoEvents()

            Dim Nr_COO As Integer = 0, Nr_GNF As Integer = 0, Nr_GRG As Integer = 0, Nr_CDC As Integer = 0, Nr_CCF As Integer = 0
            Dim Nr_Serie As String = Variaveis.Nr_Fabricacao_ECF
            Dim Dt_Documento As Date = Busca_DataHora_Servidor(4)

            If Variaveis.Codigo_Modelo_Impressora = Variaveis.CdModeloECFPririroUSB Then
                ' Model 10's printer answers through its vendor DLL: the COO, the GNF, the CCF and the last document's time.
                Dim Coo As String = Space(6), Gnf As String = Space(6), Ccf As String = Space(6), Data_Hora As String = Space(12)
                Pririro_ECF.Pririro_FI_NumeroCupom(Coo)
                Pririro_ECF.Pririro_FI_NumeroOperacoesNaoFiscais(Gnf)
                Pririro_ECF.Pririro_FI_ContadorCupomFiscalMFD(Ccf)
                Pririro_ECF.Pririro_FI_DataHoraUltimoDocumentoMFD(Data_Hora)
                Nr_COO = CInt(Val(Coo))
                Nr_GNF = CInt(Val(Gnf))
                Nr_CCF = CInt(Val(Ccf))
                Dt_Documento = Date.ParseExact(Data_Hora, "ddMMyyHHmmss", Globalization.CultureInfo.InvariantCulture)
            ' The NFC-e/SAT tills (9, 11, 12) have no fiscal printer: their documents keep the server's date.
            ElseIf Variaveis.ImpressoraECF IsNot Nothing AndAlso Not (Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Nfce Or Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Or Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe) Then
                With Variaveis.ImpressoraECF.Informacao
                    Nr_COO = .NumeroCupom
                    Nr_GNF = .NumeroOperacoesNaoFiscais
                    Nr_GRG = .NumeroRelatoriosGerenciais
                    Nr_CDC = .NumeroComprovantesCreditoDebito
                    Nr_CCF = .NumeroCuponsEmitidos
                    If Trim(Nr_Serie) = "" Then Nr_Serie = .NumeroSerie
                    Dt_Documento = .DataHoraUltimoDocumento
                End With
            End If

            Dim Vl_Cancelamento As Double = 0
            If (X_Cancelado OrElse Ds_Origem = "NC" OrElse Ds_Origem = "CFC" OrElse Ds_Origem = "CSV") AndAlso IsNumeric(Vl_Documento) Then
                Vl_Cancelamento = CDbl(Vl_Documento)
            End If

            Dim Cd_Lancamento As Long = CLng(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_LANCAMENTO",
                                                                "TBL_PDV_DEMAIS_DOCUMENTOS", "", "ISNULL(MAX(CD_LANCAMENTO), 0) + 1", "", False))

            Dim Cmd As New ADODB.Command
            Cmd.ActiveConnection = CnBanco
            Cmd.CommandText = "INSERT INTO DBO.TBL_PDV_DEMAIS_DOCUMENTOS (CD_LANCAMENTO, CD_PDV, DS_ORIGEM, NR_COO, NR_GNF, NR_GRG, NR_CDC, NR_CUPOM_FISCAL, NR_SERIE, DT_FINAL, HR_FINAL, VL_CANCELAMENTO, VL_DESCONTO, VL_ACRESCIMO, VL_TROCO) " &
                              "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, 0, 0)"
            With Cmd.Parameters
                .Append(Cmd.CreateParameter("CD_LANCAMENTO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(Cd_Lancamento)))
                .Append(Cmd.CreateParameter("CD_PDV", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , If(IsNumeric(st_PDV.Text), CObj(CInt(st_PDV.Text)), DBNull.Value)))
                .Append(Cmd.CreateParameter("DS_ORIGEM", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 10, Ds_Origem))
                .Append(Cmd.CreateParameter("NR_COO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Nr_COO))
                .Append(Cmd.CreateParameter("NR_GNF", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Nr_GNF))
                .Append(Cmd.CreateParameter("NR_GRG", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Nr_GRG))
                .Append(Cmd.CreateParameter("NR_CDC", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Nr_CDC))
                .Append(Cmd.CreateParameter("NR_CUPOM_FISCAL", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , Nr_CCF))
                .Append(Cmd.CreateParameter("NR_SERIE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Nr_Serie))
                .Append(Cmd.CreateParameter("DT_FINAL", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInput, , Dt_Documento.Date))
                .Append(Cmd.CreateParameter("HR_FINAL", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInput, , Dt_Documento))
                .Append(Cmd.CreateParameter("VL_CANCELAMENTO", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , Vl_Cancelamento))
            End With
            Cmd.Execute()

            ' The operator's copy of the row (TMP_PDV_DEMAIS_DOCUMENTOS), with its title as the document's type
            ' (SUPRIMENTO, SANGRIA) and its amount: what the operator and withdrawal reports total, until the
            ' operator zeroes the day's totals.
            Dim Tmp As New ADODB.Command
            Tmp.ActiveConnection = CnBanco
            Tmp.CommandText = "INSERT INTO DBO.TMP_PDV_DEMAIS_DOCUMENTOS (CD_LANCAMENTO, CD_PDV, CD_USUARIO, CD_IMPRESSORA, DS_ORIGEM, DS_TIPO_DOCUMENTO, DT_FINAL, VL_TOTAL, VL_CANCELAMENTO, VL_DESCONTO, VL_TROCO) " &
                              "SELECT CD_LANCAMENTO, CD_PDV, ?, ?, DS_ORIGEM, ?, DT_FINAL, ?, VL_CANCELAMENTO, 0, 0 FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS WHERE CD_LANCAMENTO = ?"
            With Tmp.Parameters
                .Append(Tmp.CreateParameter("CD_USUARIO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(Variaveis.Codigo_Usuario)))
                .Append(Tmp.CreateParameter("CD_IMPRESSORA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(Variaveis.Cd_Impressora)))
                .Append(Tmp.CreateParameter("DS_TIPO_DOCUMENTO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Ds_Titulo))
                .Append(Tmp.CreateParameter("VL_TOTAL", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , If(IsNumeric(Vl_Documento), CDbl(Vl_Documento), 0)))
                .Append(Tmp.CreateParameter("CD_LANCAMENTO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(Cd_Lancamento)))
            End With
            Tmp.Execute()
            ' The document's ID, by which the NFC-e/SAT till's withdrawal and supply slip selects it.
            _idPdvDemaisDocumentos = CInt(Cd_Lancamento)

            GravarMD5("CD_LANCAMENTO = " & Cd_Lancamento, "TBL_PDV_DEMAIS_DOCUMENTOS", "")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ds_Origem, Me.Name, ex)
        End Try

    End Sub

End Class
