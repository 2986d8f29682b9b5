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
            Dim Dt_Documento As Date = Busca_DataHora_Servidor(1)

            If Variaveis.ImpressoraECF IsNot Nothing Then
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

            GravarMD5("CD_LANCAMENTO = " & Cd_Lancamento, "TBL_PDV_DEMAIS_DOCUMENTOS", "")

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Ds_Origem, Me.Name, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Brings back the items of the sale still open at this till (st_PDV) after the program or the
    ''' printer was restarted: the item grid is read again from TBL_PDV_ITENS and the totals are
    ''' recalculated, so the sale goes on where it stopped. With no open sale nothing is loaded.
    ''' </summary>
    Public Sub Montar_Itens_Perdidos_Global()
        Try
            If Not IsNumeric(st_PDV.Text) OrElse CLng(st_PDV.Text) <= 0 Then Exit Sub

            st_Status.Text = "Aguarde... Carregando Itens do Cupom em Aberto."
            Application.DoEvents()

            Carrega_Grid()
            If dgv_Produtos.RowCount > 0 Then
                Atualiza_SubTotal()
                lbl_Produto.Text = CStr(dgv_Produtos.Rows(dgv_Produtos.RowCount - 1).Cells("DS_MATERIAL").Value)
            End If

            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Snapshot of the till screen's fields for the change log of the sale (TBL_PDV) that
    ''' Grava_Vetor_Dados_Tela writes; Ds_Metodo is the routine that changed the sale.
    ''' </summary>
    Private Function CarregaVetorDadosTela(ByVal Ds_Metodo As String) As String()
        st_Status.Text = "Aguarde... Carregando Dados da Tela - " & Ds_Metodo
        Return Carrega_Vetor_Dados_Tela(Me)
    End Function

    ''' <summary>
    ''' The first snapshot of a sale: the same fields with no values, so the first change is
    ''' logged against blanks.
    ''' </summary>
    Private Function CarregaVetorDadosTelaDefault() As String()
        Dim Vetor() As String = Carrega_Vetor_Dados_Tela(Me)
        For i As Integer = 0 To Vetor.Length - 1
            If Vetor(i) <> Nothing Then Vetor(i) = "Separa_Nome_Campo" & Split(Vetor(i), "Separa_Nome_Campo")(1)
        Next
        Return Vetor
    End Function

    ''' <summary>
    ''' A message of the till: Tipo 1 information, 2 warning, 3 error.
    ''' </summary>
    Private Sub Mensagem_Padrao(ByVal Mensagem As String, ByVal Tipo As Integer)
        lbl_Produto.Text = Mensagem
        MsgBox(Mensagem, Choose(Math.Min(Math.Max(Tipo, 1), 3), MsgBoxStyle.Information, MsgBoxStyle.Exclamation, MsgBoxStyle.Critical), My.Application.Info.Title)
    End Sub

End Class
