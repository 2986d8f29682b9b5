''' <summary>
''' Checks the document forms share that no other file declared: whether a DAV was printed on
''' the fiscal printer, the customer's last sale, the tax rules of an item and duplicated items.
''' </summary>
Partial Module Funcoes

    ''' <summary>
    ''' The table and key of the document a form edits: service orders in TBL_ORDEM_SERVICO,
    ''' every other DAV in TBL_ORCAMENTOS.
    ''' </summary>
    Private Sub Tabela_Documento_DAV(ByVal Nome_Formulario As String, ByRef Tabela As String, ByRef Chave As String)
        If Nome_Formulario.StartsWith("frm_Ordem_Servico") Then
            Tabela = "TBL_ORDEM_SERVICO" : Chave = "CD_ORDEM"
        Else
            Tabela = "TBL_ORCAMENTOS" : Chave = "CD_ORCAMENTO"
        End If
    End Sub

    Private Function Verifica_Documento_Impresso(ByVal Nome_Formulario As String, ByVal Cod_Documento As String, ByVal Campo As String,
                                                 ByVal Mensagem As String, ByVal X_Mensagem As Boolean) As Boolean
        If Not IsNumeric(Cod_Documento) Then Return False

        Dim Tabela As String = "", Chave As String = ""
        Tabela_Documento_DAV(Nome_Formulario, Tabela, Chave)

        frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV."
        Application.DoEvents()

        Dim Valor As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Nome_Formulario, Campo, Tabela, Chave & " = " & CLng(Cod_Documento), "", "", False)
        frm_Principal.st_Status.Text = "Pronto."

        Dim X_Impresso As Boolean = False
        Boolean.TryParse(Valor, X_Impresso)
        If Not X_Impresso AndAlso IsNumeric(Valor) Then X_Impresso = CDbl(Valor) <> 0

        If X_Impresso AndAlso X_Mensagem Then MsgBox(Mensagem, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Return X_Impresso
    End Function

    ''' <summary>
    ''' True when the DAV was already printed by the fiscal printer (X_IMPRIMIU_DAV); it can no
    ''' longer be changed, and X_Mensagem tells the user so.
    ''' </summary>
    Public Function Verifica_Documento_ImpressoECF_Fiscal(ByVal Nome_Formulario As String, ByVal Cod_Documento As String, Optional ByVal X_Mensagem As Boolean = True) As Boolean
        Try
            Return Verifica_Documento_Impresso(Nome_Formulario, Cod_Documento, "X_IMPRIMIU_DAV", "DAV Já Impresso Anteriormente Por ECF! Impossível Alterar.", X_Mensagem)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Nome_Formulario, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the DAV was already printed as a non-fiscal document (X_IMPRIMIU_DAV_NAO_FISCAL).
    ''' </summary>
    Public Function Verifica_Documento_ImpressoECF_NaoFiscal(ByVal Nome_Formulario As String, ByVal Cod_Documento As String, Optional ByVal X_Mensagem As Boolean = True) As Boolean
        Try
            Return Verifica_Documento_Impresso(Nome_Formulario, Cod_Documento, "X_IMPRIMIU_DAV_NAO_FISCAL", "DAV Já Impresso Anteriormente Por I.N.F.!", X_Mensagem)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Nome_Formulario, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Warns when the customer's last sale (TBL_ENTIDADES.DT_ULTIMA_VENDA, which the till writes
    ''' when a sale ends) is more than Nr_Dias days old. Nr_Dias 0 turns the warning off.
    ''' </summary>
    Public Sub Verifica_Ultima_Venda_Entidade(ByVal Formulario As Form, ByVal Cod_Entidade As String, ByVal Nr_Dias As Long)
        Try
            If Nr_Dias <= 0 OrElse Not IsNumeric(Cod_Entidade) Then Exit Sub

            Dim Dt_Ultima_Venda As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "DT_ULTIMA_VENDA", "TBL_ENTIDADES",
                                                              "CD_ENTIDADE = " & CLng(Cod_Entidade), "", "", False)
            If Not IsDate(Dt_Ultima_Venda) Then Exit Sub

            Dim Nr_Dias_Sem_Venda As Long = DateDiff(DateInterval.Day, CDate(Dt_Ultima_Venda), CDate(Busca_DataHora_Servidor(1)))
            If Nr_Dias_Sem_Venda > Nr_Dias Then
                MsgBox("ATENÇÃO! ÚLTIMA VENDA PARA O CLIENTE HÁ " & Nr_Dias_Sem_Venda & " DIAS." & vbCrLf &
                       "Data da Última Venda: " & Format(CDate(Dt_Ultima_Venda), "dd/MM/yyyy") & vbCrLf &
                       "Limite Configurado: " & Nr_Dias & " Dias.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the stored tax formulas of one item (Verifica_Regra_Impostos calls it for each item
    ''' that has one). Origins 0 to 3 (entry, billing note, issued invoice, order) are those of the
    ''' maker's library; 4 (till items, TBL_PDV_ITENS) and 5 (quote items, TBL_ORCAMENTOS_ITENS)
    ''' follow the same rules: each formula, with its "@" marks taken out and VL_VALOR_PAUTA put
    ''' in, is the SQL expression written to the item's column.
    ''' </summary>
    Public Sub Regra_Calculo_Impostos(ByVal Formulario As Form, ByVal Cod_Lancamento As String, ByVal Cod_Item As String, ByVal Nr_Origem As Long)
        Try
            If Not IsNumeric(Cod_Lancamento) OrElse Not IsNumeric(Cod_Item) Then Exit Sub

            Dim Visao As String, Tabela As String, Chave As String
            Select Case Nr_Origem
                Case 0 To 3
                    ' The library works on the connection its host hands it.
                    jalneMex.Variaveis.CnBanco = CnBanco
                    jalneMex.Funcoes.Regra_Calculo_Impostos(Cod_Lancamento, Cod_Item, Nr_Origem)
                    Exit Sub
                Case 4
                    Visao = "SEL_PDV_ITENS" : Tabela = "TBL_PDV_ITENS" : Chave = "CD_PDV"
                Case 5
                    Visao = "SEL_ORCAMENTOS_ITENS" : Tabela = "TBL_ORCAMENTOS_ITENS" : Chave = "CD_ORCAMENTO"
                Case Else
                    Exit Sub
            End Select

            Dim Filtro As String = " WHERE " & Chave & " = " & CLng(Cod_Lancamento) & " AND CD_ITEM = " & CLng(Cod_Item)

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Regra Impostos."
            Application.DoEvents()

            Dim Rst As New ADODB.Recordset
            Rst.ActiveConnection = CnBanco
            Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Rst,
                            "SELECT DS_REGRA_VALOR_IPI, DS_REGRA_VALOR_ICMS, DS_REGRA_VALOR_ICMSST, DS_REGRA_BASE_IPI, DS_REGRA_BASE_ICMS, DS_REGRA_BASE_ICMSST, VL_VALOR_PAUTA FROM DBO." & Visao & Filtro)

            If Rst.RecordCount > 0 Then
                ' Values first, then bases, as the library does: a formula sees what the earlier ones wrote.
                Dim Regras(,) As String = {{"DS_REGRA_VALOR_IPI", "VL_IPI"}, {"DS_REGRA_VALOR_ICMS", "VL_ICMS"}, {"DS_REGRA_VALOR_ICMSST", "VL_ICMS_SUBST"},
                                           {"DS_REGRA_BASE_IPI", "VL_BASE_IPI"}, {"DS_REGRA_BASE_ICMS", "VL_BASE_ICMS"}, {"DS_REGRA_BASE_ICMSST", "VL_BASE_ICMS_SUBST"}}
                Dim Pauta As String = Replace(CDbl(If(IsDBNull(Rst.Fields("VL_VALOR_PAUTA").Value), 0, Rst.Fields("VL_VALOR_PAUTA").Value)), ",", ".")
                For i As Integer = 0 To Regras.GetUpperBound(0)
                    Dim Regra As Object = Rst.Fields(Regras(i, 0)).Value
                    If IsDBNull(Regra) OrElse Trim(Replace(Regra, "@", "")) = "" Then Continue For
                    frm_Principal.st_Status.Text = "Aguarde... Atualizando " & Regras(i, 1) & " - Regra."
                    Application.DoEvents()
                    CnBanco.Execute("UPDATE DBO." & Tabela & " SET " & Regras(i, 1) & " = " & Replace(Replace(Replace(Regra, "@", ""), "VL_VALOR_PAUTA", Pauta), ",", ".") & Filtro)
                Next
            End If
            Rst.Close()

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' When the settings do not allow the same item twice (X_Permitir_Item_Duplicado), flags the
    ''' item field if its code already stands in another row of the detail grid (the row being
    ''' edited, whose CD_ID is Cod_ID, does not count). Callers then refuse the save through
    ''' Verifica_ErrorProvider.
    ''' </summary>
    Public Sub Verifica_Permite_Item_Duplicado(ByVal Cod_ID As String, ByVal Campo As Control, ByVal Coluna As String, ByVal Grid As DataGridView)
        Try
            If Variaveis.X_Permitir_Item_Duplicado OrElse Trim(Campo.Text) = "" Then Exit Sub
            If Not Grid.Columns.Contains(Coluna) Then Exit Sub

            For Each Linha As DataGridViewRow In Grid.Rows
                If Linha.IsNewRow Then Continue For
                If CStr(Linha.Cells(Coluna).Value) <> Trim(Campo.Text) Then Continue For
                If Grid.Columns.Contains("CD_ID") AndAlso CStr(Linha.Cells("CD_ID").Value) = Cod_ID Then Continue For
                Provider_Erro(frm_Principal.ErrorProvider, Campo, "Item já Lançado neste Documento.")
                Exit Sub
            Next
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

End Module
