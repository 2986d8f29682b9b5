' Implements the billing step of a note entry on this form, together with the checks and follow-up
' updates around it. Every method finds the note through the code in lbl_Cod.Text and works
' through the shared CnBanco connection. The check functions differ in polarity: the conference,
' CFOP and parcel checks return True when something blocks, while the stock check and the
' confirmation return True when the work may go on. Faturar_Lancamento wraps three steps in one
' transaction: getting the document number, building the NF-e access key when asked, and setting
' CD_STATUS to 2. Atualizar_Estoque does its stock work in a separate transaction.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports Mivorio.Empresarial.Negocios.Estoque.Material
Imports Mivorio.Empresarial.Negocios.Fiscal
Imports Mivorio.Empresarial.Negocios.Fiscal.NotasFiscais
Imports Mivorio.Empresarial.Utilitarios.Enumeradores

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when billing must stop and False when it may go on; when neither conference
    ''' flag is set, nothing is checked and the result is False.
    ''' </summary>
    Private Function X_Produto_Conferido() As Boolean

        If X_Conferencia_Produto_Tipo_Documento = True Or X_Conferencia_Produto = True Then
            frm_Nome = Me.Name
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Lançamento está Autorizado."
            Application.DoEvents()
            ' If the stored X_CONFERIDO value compares equal to False, the user may decline, which
            ' stops billing, or open the conference form before the value is checked again.
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONFERIDO", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & ToLong(lbl_Cod.Text, 0), "", "", False) = False Then
                If MsgBox("Produtos do Lançamento Atual não Conferidos!" & Chr(13) & "Confirma Conferência dos Produtos Agora?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, My.Application.Info.Title) = vbNo Then
                    frm_Nome = ""
                    Return True
                Else
                    Call Centra_Pesquisa_Sem_Maximizar(frm_Conferencias_Produtos)
                End If
            End If
            ' The check is repeated after the conference form closes, so billing goes on only if
            ' the conference was actually saved. Choosing to open the form is therefore no
            ' guarantee that billing proceeds.
            frm_Nome = ""
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Lançamento está Autorizado."
            Application.DoEvents()
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_CONFERIDO", "TBL_NOTAS_EMITIDAS", "CD_NOTA = " & ToLong(lbl_Cod.Text, 0), "", "", False) = False Then
                MsgBox("Não foi Realizada a Conferência de Produtos do Lançamento Atual!" & Chr(13) & "Processo não pode Continuar.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Inverts the helper's result: a True from Busca_CFOP_Lancamento means the items have CFOPs,
    ''' so this returns False, meaning nothing blocks.
    ''' </summary>
    Private Function X_Material_Sem_CFOP() As Boolean
        Dim X_Status As String
        X_Status = "Aguarde... Verificando CFOP's."
        Atualizar_Menu_Status(X_Status)
        If Busca_CFOP_Lancamento("TBL_NOTAS_EMITIDAS_ITENS", "CD_NOTA = " & ToLong(lbl_Cod.Text, 0)) = True Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns False as soon as one grouped item lacks stock. It returns True when the check does
    ''' not apply, when the note has no items, or when every group passes.
    ''' </summary>
    Private Function X_Produto_Tem_Estoque() As Boolean
        Dim X_Status As String
        Dim X_Sql As String

        X_Status = "Aguarde... Verificando Estoque."
        Atualizar_Menu_Status(X_Status)

        ' Only outgoing documents ("SAÍDA") that do not reference a coupon are checked; every
        ' other case goes straight to True.
        If X_Cupom_Referenciado = False Then
            If lbl_Operacao.Text = "SAÍDA" Then
                Dim Tb_Itens_Notas_Fiscais As ADODB.Recordset
                X_Sql = String.Empty
                Tb_Itens_Notas_Fiscais = New ADODB.Recordset
                With Tb_Itens_Notas_Fiscais
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    ' Quantities are summed per CME, material, lot and warehouse, and missing lots
                    ' and warehouses become 0. For example, two lines of the same material with no
                    ' lot, holding 3 and 2 units, are checked once as 5.
                    X_Sql = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0) AS CD_LOTE, ISNULL(CD_ALMOXARIFADO, 0) AS CD_ALMOXARIFADO FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & " GROUP BY CD_CME, CD_MATERIAL, ISNULL(CD_LOTE, 0), ISNULL(CD_ALMOXARIFADO, 0)"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Itens_Notas_Fiscais, X_Sql)
                    X_Sql = String.Empty
                    If .RecordCount > 0 Then
                        While .EOF() = False

                            If Verifica_Estoque_Material(.Fields("CD_CME").Value, .Fields("CD_MATERIAL").Value, ed_Filial.Text, .Fields("NR_QUANTIDADE").Value, .Fields("CD_LOTE").Value, .Fields("CD_ALMOXARIFADO").Value, True) = False Then
                                ' The recordset is closed before the early return, so it is not
                                ' left open when the loop stops.
                                .Close()
                                Tb_Itens_Notas_Fiscais = Nothing
                                Return False
                            End If

                            .MoveNext()
                        End While
                    End If
                    .Close()
                    Tb_Itens_Notas_Fiscais = Nothing
                End With
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Shows a message only; billing goes on whether or not the linked client equals the default
    ''' checkout client. The check applies only when Cod_Tipo_Devolucao is 7.
    ''' </summary>
    Private Sub Informar_Cliente_Vinculado()
        If Cod_Tipo_Devolucao = 7 Then
            If Cod_Cliente_Padrao = txt_Entidade.Text Then
                MsgBox("ATENÇÃO!" & Chr(13) & "O CLIENTE VINCULADO É O MESMO QUE ESTÁ CONFIGURADO COMO CLIENTE PADRÃO DO FRENTE DE CAIXA", MsgBoxStyle.Information, My.Application.Info.Title)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An inactive series always blocks billing. When reprocessing, the Yes/No prompt is skipped,
    ''' so only the series check can return False.
    ''' </summary>
    Private Function X_Confirmar_Faturar_Lancamento(ByRef X_Reprocessar_Faturamento As Boolean)

        If Valida_Serie_Inativa(txt_SerieNF.Text) = False Then
            Provider_Erro(frm_Principal.ErrorProvider, txt_SerieNF, "Série Inativa, selecione outra.")
            MsgBox("Não é Possível Faturar pois série selecionada esta inativa!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Return False
        Else
            If X_Reprocessar_Faturamento = False Then
                If MsgBox("Confirma FATURAR o Lançamento Cód.: " & lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                    Return False
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' The status is read again before each step instead of being cached. A failure to get the
    ''' number skips the status update, but the transaction is still finalized, and a finalization
    ''' failure also makes the result False. Statuses other than pending or cancelled change nothing
    ''' and can still return True.
    ''' </summary>
    Private Function Faturar_Lancamento(ByRef X_Reprocessar_Faturamento As Boolean, ByRef X_NotaFiscal As Boolean, ByRef X_NFe As Boolean) As Boolean
        Dim X_Status As String
        Dim X_RetornoOperacao As Boolean

        X_Status = "Aguarde... Faturando Documento."
        Atualizar_Menu_Status(X_Status)

        X_RetornoOperacao = True

        If Transacao_Iniciar(Me) = False Then
            Return False
        Else
            If Documento_Status() = STATUS_PENDENTE Or Documento_Status() = STATUS_CANCELADO Then
                ' X_NotaFiscal is declared Boolean here but Integer in the callee, so VB converts
                ' it: True arrives as -1, and that is why the callee also accepts -1.
                If Obter_Documento_NotaFiscal(X_NotaFiscal, X_Reprocessar_Faturamento, X_NFe) = False Then
                    X_RetornoOperacao = False
                End If
            End If

            If X_RetornoOperacao = True Then
                If Documento_Status() = STATUS_PENDENTE Then
                    Faturar_Lancamento_Pendente(X_Reprocessar_Faturamento)
                End If
                If Documento_Status() = STATUS_CANCELADO Then
                    Faturar_Lancamento_Cancelado()
                End If
            End If

            If Transacao_Finalizar(Me) = False Then
                X_RetornoOperacao = False
            End If

            Return X_RetornoOperacao
        End If

    End Function

    ''' <summary>
    ''' A returned number of 0 counts as failure. Reprocessing reuses the number through the
    ''' reprocessing variant, but only when X_NotaFiscal is 1 or -1.
    ''' </summary>
    Private Function Obter_Documento_NotaFiscal(ByRef X_NotaFiscal As Integer, ByRef X_Reprocessar_Faturamento As Boolean, ByRef X_NFe As Boolean) As Boolean
        Dim X_Status As String

        X_Status = "Aguarde... Pesquisando Número da Última Nota da Filial."
        Atualizar_Menu_Status(X_Status)

        If (X_NotaFiscal = 1 Or X_NotaFiscal = -1) And X_Reprocessar_Faturamento = True Then
            If Documento_NotaFiscal_Numero_Reprocessar(X_NFe) = 0 Then
                Return False
            End If
        Else
            If Documento_NotaFiscal_Numero(X_NFe) = 0 Then
                Return False
            End If
        End If

        ' The access key is built after the number step, because it reads the number from
        ' ed_Documento.Text.
        If X_NFe = True Then
            Call Obter_ChaveAcesso_NFE()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the NF-e access key from the branch's CPF/CNPJ, UF, the emission year and month, the
    ''' model, the series, the number and the emission type, and saves it with the tag "NFO" under
    ''' the current note code.
    ''' </summary>
    Public Sub Obter_ChaveAcesso_NFE()

        Dim X_ChaveAcessoGerado As String

        ' Localizar runs with Codigo_Pesquisado set to the current code before any TbNotaEmitida
        ' field is read.
        Codigo_Pesquisado = txt_Codigo.Text

        Localizar()

        Dim nNfe As New nfe()

        Dim dias As Date = Busca_DataHora_Servidor(1)

        Dim stCPFCNPJ_Filial As Object = TbNotaEmitida.Fields("NR_CPFCNPJ_FILIAL").Value

        ' Removes the punctuation from the document number; for example, "12.345/67-8" becomes
        ' "12345678".
        stCPFCNPJ_Filial = Replace(Replace(Replace(stCPFCNPJ_Filial, ".", ""), "/", ""), "-", "")

        ' For a retroactive entry, the typed emission date replaces the server date for both the
        ' year and the month.
        If X_Digitacao_Retroativa = True Then
            dias = CDate(txt_DtEmissao.Text)
        End If

        Dim X_UFlocal As String = nNfe.UF_N(frm_Principal.st_UF.Text)
        ' Keeps the last two digits of the year; for example, 2024 becomes "24". The month is
        ' taken from Month() as is.
        Dim X_Data_Emissao_Ano As String = Mid(Year(dias), 3, 2)
        Dim X_Data_Emissao_Mes As String = Month(dias)

        Dim X_CnpjCpf As String = stCPFCNPJ_Filial
        ' "55" is the NF-e model code in the Brazilian NF-e standard, so it is fixed for this key.
        Dim X_Modelo As String = "55"
        ' Pads the series to three digits; for example, a series of 1 becomes "001".
        Dim X_Serie As String = Format(CDbl(TbNotaEmitida.Fields("NR_SERIE_DANFE").Value), "000")
        Dim X_Numero As String = ed_Documento.Text()
        Dim X_TipoEmissao As String = txt_Tipo_NFe.Text
        ' cNF and cDV start empty and are passed to ChaveAcesso_NFE_3_10 together with the numeric
        ' entry code.
        Dim X_cNF As String = String.Empty
        Dim X_cDV As String = String.Empty

        X_ChaveAcessoGerado = nNfe.ChaveAcesso_NFE_3_10(X_UFlocal, X_Data_Emissao_Ano, X_Data_Emissao_Mes, X_CnpjCpf, X_Modelo, X_Serie, X_Numero, X_TipoEmissao, X_cNF, X_cDV, ToLong(txt_Codigo.Text, 0))

        Call Grava_Chave_Acesso_NF("NFO", X_ChaveAcessoGerado, lbl_Cod.Text)

    End Sub

    ''' <summary>
    ''' Every path sets CD_STATUS to 2 and then calls GravarMD5 with the same CD_NOTA filter, so it
    ''' always runs after the row has changed.
    ''' </summary>
    Private Sub Faturar_Lancamento_Pendente(ByRef X_Reprocessar_Faturamento As Boolean)

        If X_Reprocessar_Faturamento = False Then

            ' On first billing of a non-retroactive entry, the emission and entry dates are set to
            ' the server date; CONVERT style 112 gives yyyymmdd with no time. The exit date and
            ' time are also refreshed when X_Ajustar_Data_Hora_Saida is set.
            If X_Digitacao_Retroativa = False Then
                If X_Ajustar_Data_Hora_Saida = True Then
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 2, DT_EMISSAO = CONVERT(CHAR(8), GETDATE(), 112), DT_LANCAMENTO = CONVERT(CHAR(8), GETDATE(), 112), DT_SAIDA = CONVERT(CHAR(8), GETDATE(), 112), HR_SAIDA = GETDATE() WHERE (CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")", , -1)
                Else
                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 2, DT_EMISSAO = CONVERT(CHAR(8), GETDATE(), 112), DT_LANCAMENTO = CONVERT(CHAR(8), GETDATE(), 112) WHERE (CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")", , -1)
                End If
            Else
                ' A retroactive entry keeps the dates the user typed, so only the status changes.
                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 2 WHERE (CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")", , -1)
            End If

            Call GravarMD5(String.Format("CD_NOTA = {0}", ToLong(lbl_Cod.Text, 0)), "TBL_NOTAS_EMITIDAS", "")

        Else
            ' Reprocessing leaves every date untouched.
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 2 WHERE (CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")", , -1)

            Call GravarMD5(String.Format("CD_NOTA = {0}", ToLong(lbl_Cod.Text, 0)), "TBL_NOTAS_EMITIDAS", "")
        End If

    End Sub

    ''' <summary>
    ''' Billing a cancelled note keeps its emission and entry dates; at most, the exit date and time
    ''' are set to the server's current time.
    ''' </summary>
    Private Sub Faturar_Lancamento_Cancelado()
        Dim X_Status As String

        X_Status = "Aguarde... Faturando Documento."
        Atualizar_Menu_Status(X_Status)

        If X_Ajustar_Data_Hora_Saida = True Then
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 2, DT_SAIDA = CONVERT(CHAR(8), GETDATE(), 112), HR_SAIDA = GETDATE() WHERE (CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")", , -1)
        Else
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_STATUS = 2 WHERE (CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")", , -1)
        End If

        Call GravarMD5(String.Format("CD_NOTA = {0}", ToLong(lbl_Cod.Text, 0)), "TBL_NOTAS_EMITIDAS", "")
    End Sub
    ''' <summary>
    ''' Generates installments only when the note has none. For purpose 1 this is done always; for
    ''' purpose 4 it is done only when the branch setting reads "True".
    ''' </summary>
    Private Function Verificar_Financeiro() As Boolean

        If txt_Finalidade_NFe.Text = 1 Then
            If (Documento_Verifica_Parcela() = NUMERO_ZERO) = True Then
                Documento_Gera_Parcelas()
            End If
        ElseIf txt_Finalidade_NFe.Text = 4 Then
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_GERA_PARCELAS_AUTOMATICAMENTE_LANCAMENTO_CONTAS_PAGAR_RECEBER", "TBL_FINANCEIRO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & ToLong(ed_Filial.Text, 0), "", "", False) = "True" Then
                If (Documento_Verifica_Parcela() = NUMERO_ZERO) = True Then
                    Documento_Gera_Parcelas()
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Works only on item lines with CD_OPERACAO = 1, read from the SEL_NOTAS_EMITIDAS_ITENS view
    ''' of this note.
    ''' </summary>
    Private Function Atualizar_CustoFinal_UltimaCompra() As Boolean
        Dim X_Status As String
        Dim X_Sql As String
        Dim Tb_Itens_Notas_Emitidas As ADODB.Recordset

        X_Sql = String.Empty
        Tb_Itens_Notas_Emitidas = New ADODB.Recordset

        X_Status = "Aguarde... Pesquisando Itens NF - Custo Final."
        Atualizar_Menu_Status(X_Status)

        With Tb_Itens_Notas_Emitidas
            .ActiveConnection = CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
            X_Sql = "SELECT CD_ID, CD_NOTA, CD_ITEM, CD_MATERIAL, CD_CME, VL_UNITARIO, VL_UNITARIO_CONVERTIDO, DS_REGRA_CUSTO_FINAL FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_OPERACAO = 1 AND CD_NOTA = " & ToLong(lbl_Cod.Text, 0)
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Itens_Notas_Emitidas, X_Sql)
            X_Sql = String.Empty
            If .RecordCount > 0 Then
                While .EOF() = False

                    ' A line with no final-cost rule skips the cost update but can still update
                    ' the last purchase date below.
                    If Not IsDBNull(Tb_Itens_Notas_Emitidas.Fields("DS_REGRA_CUSTO_FINAL").Value) Then

                        X_Status = "Aguarde... Atualizando Custo Final."
                        Atualizar_Menu_Status(X_Status)

                        ' The converted unit value is passed as the cost base, together with the
                        ' item's CD_ID so that the line can be identified.
                        Atualiza_Custo_Final(Tb_Itens_Notas_Emitidas.Fields("DS_REGRA_CUSTO_FINAL").Value, lbl_Cod.Text, Tb_Itens_Notas_Emitidas.Fields("CD_MATERIAL").Value, Tb_Itens_Notas_Emitidas.Fields("CD_ID").Value, Tb_Itens_Notas_Emitidas.Fields("VL_UNITARIO_CONVERTIDO").Value, 2)

                    End If

                    If X_Atualiza_Data_Ultima_Compra = True Then

                        X_Status = "Aguarde... Atualizando Data Última Compra."
                        Atualizar_Menu_Status(X_Status)

                        ' The date is written as yyMMdd from the typed emission date. A material
                        ' that appears on several lines is updated once per line, always with the
                        ' same date.
                        CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET DT_ULTIMA_COMPRA = '" & Format(CDate(txt_DtEmissao.Text), "yyMMdd") & "' WHERE CD_MATERIAL = " & Tb_Itens_Notas_Emitidas.Fields("CD_MATERIAL").Value, , -1)
                        Call GravarMD5(String.Format("CD_MATERIAL = {0}", Tb_Itens_Notas_Emitidas.Fields("CD_MATERIAL").Value), "TBL_MATERIAIS", "")

                    End If

                    .MoveNext()
                End While
            End If
            .Close()
            Tb_Itens_Notas_Emitidas = Nothing
        End With
    End Function

    ''' <summary>
    ''' Defaults to False. It returns True only when the payment method asks for installment
    ''' checking without deducting retentions, at least one installment exists, and the installment
    ''' sum differs from the note total.
    ''' </summary>
    Private Function X_Parcelas_Incorretas() As Boolean
        Dim X_Status As String
        Dim X_CdNota As String
        Dim X_VlTotalParcelas As String

        X_Status = "Aguarde... Verificando Parceas X Forma Pagamento."
        Atualizar_Menu_Status(X_Status)

        X_Parcelas_Incorretas = False

        If X_Verificar_Parcelas() And Not X_Desconta_RetencoesNF() Then
            X_VlTotalParcelas = Sum_Campo_Tabela("VL_PARCELA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & ToLong(lbl_Cod.Text, 0))

            ' The CD_NOTA lookup only tests whether any installment row exists; with none,
            ' IsNumeric fails and the note is not flagged.
            X_CdNota = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_NOTA", "TBL_NOTAS_EMITIDAS_PARCELAS", "CD_NOTA = " & ToLong(lbl_Cod.Text, 0), "", "", False)

            If IsNumeric(X_CdNota) Then
                ' The comparison is exact; for example, installments summing to 99.99 against a
                ' total of 100.00 are rejected.
                If CDbl(X_VlTotalParcelas) <> CDbl(ed_VlTotalNF.Text) Then
                    MsgBox("Valor da Parcelas não Confere com Total da Nota Fiscal.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Return True
                End If
            End If
        End If

    End Function

    Private Function X_Verificar_Parcelas() As Boolean
        ' The stored X_VERIFICA_PARCELAS value of the payment method becomes the Boolean result.
        X_Verificar_Parcelas = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_VERIFICA_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & ToLong(txt_FrPagto.Text, 0), "", "", False)
    End Function

    Private Function X_Desconta_RetencoesNF() As Boolean
        ' The stored X_DESCONTA_RETENCAO_PARCELAS value becomes the Boolean result. When it is
        ' True, the installment total is not checked.
        X_Desconta_RetencoesNF = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_DESCONTA_RETENCAO_PARCELAS", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "CD_FORMA_PAGAMENTO = " & ToLong(txt_FrPagto.Text, 0), "", "", False)
    End Function

    ''' <summary>
    ''' Runs in its own transaction, separate from billing, and returns False if the transaction
    ''' cannot start or finish.
    ''' </summary>
    Private Function Atualizar_Estoque() As Boolean
        Dim X_Status As String
        Dim X_Sql As String
        Dim Tb_Itens_Notas_Fiscais As ADODB.Recordset

        X_Status = "Aguarde... Atualizando Estoque."
        Atualizar_Menu_Status(X_Status)

        If Transacao_Iniciar(Me) = False Then
            Return False
        Else
            X_Sql = String.Empty
            Tb_Itens_Notas_Fiscais = New ADODB.Recordset
            With Tb_Itens_Notas_Fiscais
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The join adds the document type's CD_OPERACAO to each item line, so the
                ' procedure below can be chosen for each line.
                X_Sql = "SELECT  dbo.TBL_NOTAS_EMITIDAS.CD_NOTA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_ID, " & _
                                 "dbo.TBL_NOTAS_EMITIDAS.DT_EMISSAO, dbo.TBL_NOTAS_EMITIDAS.CD_FILIAL, " & _
                                 "dbo.TBL_NOTAS_EMITIDAS.CD_EMPRESA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_MATERIAL, " & _
                                 "dbo.TBL_TIPO_DOCUMENTOS.CD_OPERACAO FROM    dbo.TBL_NOTAS_EMITIDAS INNER JOIN " & _
                                 "dbo.TBL_NOTAS_EMITIDAS_ITENS ON dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA INNER JOIN " & _
                                 "dbo.TBL_TIPO_DOCUMENTOS ON dbo.TBL_NOTAS_EMITIDAS.CD_TIPODOCUMENTO = dbo.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO " & _
                                 "WHERE(dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = " & ToLong(lbl_Cod.Text, 0) & ")"

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_Itens_Notas_Fiscais, X_Sql)

                X_Sql = String.Empty

                If .RecordCount > 0 Then
                    While .EOF() = False

                        ' CD_OPERACAO 2 calls the procedure with 43 as its second argument and
                        ' CD_OPERACAO 1 calls it with 2. Lines with any other operation code leave
                        ' stock untouched.
                        If Tb_Itens_Notas_Fiscais.Fields("CD_OPERACAO").Value = 2 Then
                            CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & Tb_Itens_Notas_Fiscais.Fields("CD_EMPRESA").Value & ", 43," & Tb_Itens_Notas_Fiscais.Fields("CD_NOTA").Value & ", " & Tb_Itens_Notas_Fiscais.Fields("CD_ID").Value & ", '" & Format((Tb_Itens_Notas_Fiscais.Fields("DT_EMISSAO").Value), "yyMMdd") & "', " & Tb_Itens_Notas_Fiscais.Fields("CD_FILIAL").Value & ", " & Tb_Itens_Notas_Fiscais.Fields("CD_MATERIAL").Value, , -1)
                        End If
                        If Tb_Itens_Notas_Fiscais.Fields("CD_OPERACAO").Value = 1 Then
                            CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & Tb_Itens_Notas_Fiscais.Fields("CD_EMPRESA").Value & ", 2," & Tb_Itens_Notas_Fiscais.Fields("CD_NOTA").Value & ", " & Tb_Itens_Notas_Fiscais.Fields("CD_ID").Value & ", '" & Format((Tb_Itens_Notas_Fiscais.Fields("DT_EMISSAO").Value), "yyMMdd") & "', " & Tb_Itens_Notas_Fiscais.Fields("CD_FILIAL").Value & ", " & Tb_Itens_Notas_Fiscais.Fields("CD_MATERIAL").Value, , -1)
                        End If

                        .MoveNext()
                    End While
                End If
                .Close()
                Tb_Itens_Notas_Fiscais = Nothing
            End With

            If Transacao_Finalizar(Me) = False Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

End Class
