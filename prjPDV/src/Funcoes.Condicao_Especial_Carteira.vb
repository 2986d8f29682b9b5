' Database lookups used while pricing a sale: special conditions per customer, the sale-value
' pattern of a carteira, a suggested discount percentage by payment method and order total, a
' material's ICMS rate for the current company and branch, and the pre-sale defaults. Each query
' is built by concatenating the given codes into SQL text and runs over the shared CnBanco
' connection, through Busca_Campo_Tabela, Abrir_RecordSet, Set_Data_Pesquisa or a directly opened
' ADODB recordset. IsNumeric checks on the inputs act as guards, so non-numeric codes return early
' with a default. Exceptions go to Trata_Erros, and the default or partly filled result is
' returned.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports ADODB
Imports prj_PDV.Funcoes
Imports System.Linq
Imports System.Reflection
Imports System.Web.Script.Serialization
Imports System.Web

Partial Module Funcoes
    ''' <summary>
    ''' Resolves which payment method's conditions apply, then searches three levels in order: exact
    ''' material, the material's subgroup, then a customer-wide row. Results are written back
    ''' through the ByRef parameters. If no level finds a row, the caller's values are left
    ''' unchanged.
    ''' </summary>
    Public Sub Get_Condicao_Especial(ByVal NomeFormulario As String, ByRef CodigoProduto As String, ByRef CodigoCliente As String, ByRef FormaPagamento As String, ByRef NrQuantidade As String, ByRef VlUnitario As String, ByRef PrDesconto As String, ByRef VlDesconto As String, ByRef st_Status As ToolStripStatusLabel)
      Try
        If Not IsNumeric(CodigoProduto) Then Exit Sub
        If Not IsNumeric(CodigoCliente) Then Exit Sub
        Dim vcd_Forma_Pagamento As String = ""
        st_Status.Text = "Aguarde... Pesquisando Condições Especiais - Fr. Pagto Geral."
        ' A general special condition (X_GERAL_CONDICAO_ESPECIAL = 1) takes precedence, so its
        ' payment method replaces the one the caller passed in.
        vcd_Forma_Pagamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, "CD_FORMA_PAGAMENTO", "SEL_ENTIDADES_CONDICOES_ESPECIAIS", "CD_ENTIDADE = " & CodigoCliente & " AND X_GERAL_CONDICAO_ESPECIAL = 1", "", "", False)
        ' The caller's payment method is used only when no general condition exists, and only if a
        ' matching row exists for that exact method.
        If Not IsNumeric(vcd_Forma_Pagamento) AndAlso IsNumeric(FormaPagamento) Then
          st_Status.Text = "Aguarde... Pesquisando se Cliente Possui Condições Especiais."
          vcd_Forma_Pagamento = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, "CD_FORMA_PAGAMENTO", "TBL_ENTIDADES_CONDICOES_ESPECIAIS", "(CD_ENTIDADE = " & CodigoCliente & ") " &
                                                                                                                         "AND (CD_FORMA_PAGAMENTO = " & FormaPagamento & ")", "", "", False)
        End If

        ' With no applicable payment method the outputs stay untouched, and the status label keeps
        ' its last "Aguarde" message.
        If Not IsNumeric(vcd_Forma_Pagamento) Then Exit Sub

        st_Status.Text = "Aguarde... Condições Especiais Produto."

        Dim cn_Busca_Condicoes_Especiais As New ADODB.Recordset
        Dim cm_Busca_Condicoes_Especiais_Comando As String
        With cn_Busca_Condicoes_Especiais
          .ActiveConnection = CnBanco
          ' 3 is a client-side cursor (adUseClient), which makes RecordCount report the real row
          ' count instead of -1.
          .CursorLocation = 3
          cm_Busca_Condicoes_Especiais_Comando = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS " &
                                                 "WHERE (CD_ENTIDADE = " & CodigoCliente & ") AND (CD_FORMA_PAGAMENTO = " & vcd_Forma_Pagamento & ") AND (CD_MATERIAL = " & CodigoProduto & ")"
          Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, cn_Busca_Condicoes_Especiais, cm_Busca_Condicoes_Especiais_Comando)
          cm_Busca_Condicoes_Especiais_Comando = String.Empty
          ' Level one: a row for this exact material. If several rows match, only the first is
          ' read.
          If .RecordCount > 0 Then
            ' A zero or negative stored VL_VENDA keeps the caller's unit price, but the row's
            ' discount still applies.
            If CDbl(.Fields("VL_VENDA").Value) > 0 Then
              VlUnitario = .Fields("VL_VENDA").Value
            End If
            PrDesconto = .Fields("PR_DESCONTO").Value
            ' The discount is computed from the unit price after any override. For example, price
            ' 10, quantity 3 and PR_DESCONTO 5 give 10*3*5/100 = 1.5.
            VlDesconto = VlUnitario * NrQuantidade * CDbl(.Fields("PR_DESCONTO").Value) / 100
          Else
            st_Status.Text = "Aguarde... Pesquisando SubGrupo - Condições Especiais."
            ' Level two: fall back to the material's subgroup. A material with no numeric subgroup
            ' ends the search here.
            Dim vcd_SubGrupo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & CodigoProduto, "", "", False)
            If IsNumeric(vcd_SubGrupo) Then
              ' State 1 means the recordset is open. It must be closed before the same object is
              ' reopened with a new command.
              If .State = 1 Then .Close()
              cm_Busca_Condicoes_Especiais_Comando = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS " &
                                                     "WHERE (CD_ENTIDADE = " & CodigoCliente & ") AND (CD_FORMA_PAGAMENTO = " & vcd_Forma_Pagamento & ") AND (CD_SUBGRUPO = " & vcd_SubGrupo & ")"
              Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, cn_Busca_Condicoes_Especiais, cm_Busca_Condicoes_Especiais_Comando)
              cm_Busca_Condicoes_Especiais_Comando = String.Empty
              If .RecordCount > 0 Then
                If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                  VlUnitario = .Fields("VL_VENDA").Value
                End If
                PrDesconto = .Fields("PR_DESCONTO").Value
                VlDesconto = VlUnitario * NrQuantidade * CDbl(.Fields("PR_DESCONTO").Value) / 100
              Else
                If .State = 1 Then .Close()
                ' Level three: a customer-wide row for the payment method, with neither subgroup
                ' nor material set.
                cm_Busca_Condicoes_Especiais_Comando = "SELECT VL_VENDA, PR_DESCONTO FROM DBO.TBL_ENTIDADES_CONDICOES_ESPECIAIS " &
                                                       "WHERE (CD_ENTIDADE = " & CodigoCliente & ") AND (CD_FORMA_PAGAMENTO = " & vcd_Forma_Pagamento & ") AND (CD_SUBGRUPO IS NULL AND CD_MATERIAL IS NULL)"
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, cn_Busca_Condicoes_Especiais, cm_Busca_Condicoes_Especiais_Comando)
                If .RecordCount > 0 Then
                  If CDbl(.Fields("VL_VENDA").Value) > 0 Then
                    VlUnitario = .Fields("VL_VENDA").Value
                  End If
                  PrDesconto = .Fields("PR_DESCONTO").Value
                  VlDesconto = VlUnitario * NrQuantidade * CDbl(.Fields("PR_DESCONTO").Value) / 100
                End If
              End If
            End If
          End If
          ' Closes whichever query was opened last, including the level-one query when the
          ' subgroup lookup returned nothing numeric.
          .Close()
        End With
        cn_Busca_Condicoes_Especiais = Nothing
        st_Status.Text = "Pronto."
      Catch Ex As Exception
        Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, NomeFormulario, Nothing)
      End Try
    End Sub
    ''' <summary>
    ''' Cod_Origem selects which form's txt_Carteira is read (1, 2, 6 or 8). Any other value leaves
    ''' the code empty, so the function returns 0.
    ''' </summary>
    Public Function Get_Valor_Venda_Carteira(Cod_Origem) As Int32
      Dim vRetorno As Int32 = 0
      Try
        Dim vcd_Carteira As String = String.Empty
        Select Case Cod_Origem
          Case 1
            vcd_Carteira = frm_Orcamentos.txt_Carteira.Text
          Case 2
            vcd_Carteira = frm_Orcamentos_Balcao.txt_Carteira.Text
          Case 6
            vcd_Carteira = frm_Pre_Venda.txt_Carteira.Text
          Case 8
            vcd_Carteira = frm_Notas_Faturamento.txt_Carteira.Text
        End Select
        If Not IsNumeric(vcd_Carteira) Then Return vRetorno
        Dim cn_Pesquisa As New ADODB.Recordset
        Dim cm_Pesquisa_Comando As String = String.Empty
        With cn_Pesquisa
          .ActiveConnection = CnBanco
          .CursorLocation = 3
          cm_Pesquisa_Comando = "SELECT NR_PADRAO_VALOR_VENDA FROM DBO.TBL_FINANCEIRO_CARTEIRA " &
                                "WHERE CD_CARTEIRA = " & vcd_Carteira
          ' Retries Open for as long as Get_DeadLock returns True. The loop ends on success or as
          ' soon as Get_DeadLock returns False.
          Do
            Try
              .Open(cm_Pesquisa_Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
              Exit Do
            Catch ex As Exception
              If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, "", ex.Message & vbCrLf & "Comando: " & cm_Pesquisa_Comando) = False Then
                Exit Do
              End If
            End Try
          Loop
          cm_Pesquisa_Comando = String.Empty
          If .RecordCount > 0 Then
            ' The stored value is implicitly converted to Int32. A value that cannot convert
            ' raises an error, which the outer Catch handles, and 0 is returned.
            vRetorno = .Fields("NR_PADRAO_VALOR_VENDA").Value
          End If
          .Close()
        End With
        cn_Pesquisa = Nothing
      Catch Ex As Exception
        Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
      End Try
      Return vRetorno
    End Function
    ''' <summary>
    ''' Returns the suggested percentage as a String. Non-numeric inputs, no matching range, or a
    ''' non-positive percentage all yield "0".
    ''' </summary>
    Public Function Get_Desconto_Valor_Forma_Pagamento(ByVal Formulario As Form, ByVal Cod_Forma_Pagamento As String, ByVal Vl_Total As String) As String
      If IsNumeric(Cod_Forma_Pagamento) = False Then Return 0
      If IsNumeric(Vl_Total) = False Then Return 0
      Dim vRetorno As String = "0"
      Try
        Dim cn_PR_Desconto_Sugerido As New ADODB.Recordset
        Dim cm_PR_Desconto_Sugerido_Comando As String = String.Empty
        frm_Principal.st_Status.Text = "Aguarde... Pesquisando se Existe Percentual de Desconto Sugerido por Valor na Forma de Pagamento."
        With cn_PR_Desconto_Sugerido
          .ActiveConnection = CnBanco
          .CursorLocation = 3
          ' The total must fall inside the range, with both VL_INICIAL and VL_FINAL inclusive.
          cm_PR_Desconto_Sugerido_Comando = "SELECT PR_DESCONTO_SUGERIDO FROM dbo.TBL_FINANCEIRO_FORMAS_PAGAMENTO_DESCONTOS " &
                                            "WHERE (CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento & ") AND  VL_INICIAL <= " &
                                            Replace(CDbl(Vl_Total), ",", ".") & " AND VL_FINAL >= " &
                                            Replace(CDbl(Vl_Total), ",", ".")
          Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, cn_PR_Desconto_Sugerido, cm_PR_Desconto_Sugerido_Comando)
          cm_PR_Desconto_Sugerido_Comando = String.Empty
          If .RecordCount > 0 Then
            If .Fields("PR_DESCONTO_SUGERIDO").Value > 0 Then
              ' The Double is implicitly converted back to String for the return value.
              vRetorno = CDbl(.Fields("PR_DESCONTO_SUGERIDO").Value)
            End If
          End If
          .Close()
        End With
        cn_PR_Desconto_Sugerido = Nothing
        frm_Principal.st_Status.Text = "Pronto."
      Catch ex As Exception
        Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
      End Try
      Return vRetorno
    End Function
    Public Function Get_ICMS_Detalhamento_Empresa_Filial(ByVal Cod_Material As String) As String
      Dim vRetorno As String = ""
      If Not IsNumeric(Cod_Material) Then Return vRetorno
      ' Uses the global Codigo_Empresa and Codigo_Filial. A missing or non-numeric AL_ICMS gives
      ' an empty string, not zero.
      Dim vRetorno_Consulta As String = Busca_Campo_Tabela("", "", "AL_ICMS", "TBL_MATERIAIS_ICMS_EMPRESA_FILIAL", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & "AND CD_MATERIAL = " & Cod_Material, "", "", False)
      If IsNumeric(vRetorno_Consulta) Then
        vRetorno = vRetorno_Consulta
      End If
      Return vRetorno
    End Function
    ''' <summary>
    ''' Fills a DataSet table named SEL_CONFIGURACOES_PDV_PRE_VENDA with the defaults for the
    ''' current branch and company. On error, the DataSet is returned as far as it was filled,
    ''' possibly empty.
    ''' </summary>
    Public Function Get_Configuracoes_PreVenda() As DataSet
      Dim Vl_Dataset As New DataSet
      Dim cn_Configuracoes_PDV As New ADODB.Recordset
      Dim Cmd_Configuracoes_PDV As String = String.Empty
      Dim Qt_Retorno As Int32 = 0
      Try
        frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações de Emissão Pré Venda."
        Cmd_Configuracoes_PDV = "SELECT CD_CLIENTE_PADRAO, DS_CLIENTE_PADRAO, CD_CARTEIRA_PADRAO, DS_CARTEIRA_PADRAO, CD_FORMA_PAGAMENTO_PADRAO, DS_FORMA_PAGAMENTO_PADRAO, CD_VENDEDOR_PADRAO, DS_VENDEDOR_PADRAO FROM DBO.SEL_CONFIGURACOES_PDV_PRE_VENDA " &
                                "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa
        ' The final argument, 0, is passed unchanged to Set_Data_Pesquisa.
        Call Set_Data_Pesquisa(Cmd_Configuracoes_PDV, Vl_Dataset, "SEL_CONFIGURACOES_PDV_PRE_VENDA", 0)
        Cmd_Configuracoes_PDV = String.Empty
        frm_Principal.st_Status.Text = "Pronto."
        Return Vl_Dataset
      Catch ex As Exception
        Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Return Vl_Dataset
      End Try
    End Function
  End Module
