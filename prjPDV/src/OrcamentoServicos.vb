' Holds the fields of a service line on a budget and fills them from the SEL_ORCAMENTOS_SERVICOS
' view through ADO. OnPropertyChange raises PropertyChanged and, when the name is "Cd_Orcamento",
' passes the value to ObterServicosOrcamento. That method runs the query, walks the rows and
' copies each column into the property of the same name, using a default when the column is null.
' The properties and _st are the only state shared between the two methods. Errors in either
' method are caught and passed to Trata_Erros instead of being rethrown.
Imports System.ComponentModel

Public Class OrcamentoServicos
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Starts as the stack at construction, with file and line information requested by the True
    ''' argument. The loader's Catch replaces it with the failing exception's trace before passing
    ''' it to jalneMex.Erros.TratarErro, so after an error it keeps that trace.
    ''' </summary>
    Dim _st As New StackTrace(True)

    ''' <summary>
    ''' Plain auto-implemented properties. ObterServicosOrcamento is the only shown code that writes
    ''' them, copying each from the upper-case column of the same name. Integer and Decimal
    ''' properties fall back to 0 on a null column, and strings fall back to String.Empty.
    ''' </summary>
    Property Cd_Orcamento As Integer
    Property Cd_Item As Integer
    Property Cd_Servico As Integer
    Property Ds_Servico As String
    Property Ds_Unidade As String
    Property Cd_Usuario As Integer
    Property Cd_Usuarioat As Integer
    Property Nr_Quantidade As Decimal
    Property Vl_Unitario As Decimal
    Property Vl_Total As Decimal
    Property Al_Iss As Decimal
    Property Vl_Iss As Decimal
    ''' <summary>
    ''' On a null column these dates, like Dt_Emissao, fall back to
    ''' Funcoes.Busca_DataHora_Servidor(4) rather than a fixed date. Each null date therefore costs
    ''' one extra call to that function per row.
    ''' </summary>
    Property Dt_Cadastro As Date
    Property Dt_Atualizacao As Date
    Property Ds_Login As String
    Property Ds_Loginat As String

    Property Cd_Id As Integer
    Property Cd_Empresa As Integer
    Property Cd_Filial As Integer
    Property Cd_Entidade As Integer
    Property Dt_Emissao As Date
    Property Ds_Obs As String
    ''' <summary>
    ''' Booleans fall back to False on a null column. A non-null value goes through Visual Basic's
    ''' implicit conversion to Boolean.
    ''' </summary>
    Property X_Cancelado As Boolean
    Property X_Alterou_Dado_Banco As Boolean
    ''' <summary>
    ''' Typed as String despite the Cd_ prefix, and read from CD_INTEGERELIGENTE as text with
    ''' String.Empty for null.
    ''' </summary>
    Property Cd_Integereligente As String

    Property Cd_Tabela_Preco As Integer
    Property Ds_Tabela_Preco As String
    Property Vl_Venda As Decimal
    Property Vl_Desconto_Rateado As Decimal
    Property Nr_Lucro_Estimado As Decimal
    Property Nr_Lucro_Minimo_Estimado As Decimal
    Property Vl_Desconto As Decimal
    Property Pr_Desconto As Decimal
    Property Vl_Unitario_Liquido As Decimal
    Property Vl_Total_Liquido As Decimal
    Property Pr_Lucro_Calculado As Decimal
    Property Vl_Margem_Calculada As Decimal
    Property Pr_Margem_Calculada As Decimal
    Property Cd_Cme As Integer
    Property Ds_Cme As String
    Property Vl_Custo_Os As Decimal
    Property Cd_Vendedor As Integer
    Property Pr_Comissao As Decimal
    Property Vl_Comissao As Decimal
    Property Cd_Identificacao As String
    Property Cd_Departamento As Integer
    Property Cd_SubDepartamento As Integer
    Property Ds_Departamento As String
    Property Ds_Subdepartamento As String
    Property Cd_Vendedor_Indicador As Integer
    Property Cd_Tabela_Preco_Entidade As Integer
    Property Vl_Custo_Digitado As Decimal
    Property Vl_Custo_Final As Decimal

    ''' <summary>
    ''' These are copied from the row as stored strings. Nothing in this class computes or compares
    ''' them. Nr_Sittributaria_Ecf is also a String that defaults to String.Empty.
    ''' </summary>
    Property Ds_Md5_Cd_Orcamento As String
    Property Ds_Md5_Dt_Cadastro As String
    Property Ds_Md5_Cd_Item As String
    Property Ds_Md5_Cd_Material As String
    Property Ds_Md5_Ds_Material As String
    Property Ds_Md5_Nr_Quantidade As String
    Property Ds_Md5_Ds_Unidade As String
    Property Ds_Md5_Vl_Unitario As String
    Property Ds_Md5_Vl_Desconto As String
    Property Ds_Md5_Vl_Acrescimo As String
    Property Ds_Md5_Al_Iss As String
    Property Ds_Md5_X_Cancelado As String
    Property Ds_Md5_Sittributaria_Ecf As String
    Property Ds_Md5_Vl_Total As String
    Property Nr_Sittributaria_Ecf As String

    ''' <summary>
    ''' Sizes, minimums and currency values are copied as stored, with 0 for null. None of them is
    ''' derived from the others here.
    ''' </summary>
    Property Nr_Altura_Item As Decimal
    Property Nr_Largura_Item As Decimal
    Property Vl_M2 As Decimal
    Property Vl_M2_Calculado As Decimal
    Property Nr_Metro_Quadrado_Minimo As Decimal
    Property Nr_Largura_Minima As Decimal
    Property Nr_Altura_Minima As Decimal
    Property Vl_Unitario_Moeda As Decimal
    Property Vl_Total_Moeda As Decimal

    ''' <summary>
    ''' Raised by OnPropertyChange before any reload, so handlers get the notice even when the
    ''' reload that follows fails.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' For any name other than "Cd_Orcamento", only the event is raised. For that name,
    ''' propertyValue is taken as the budget code to load. Exceptions from the load are caught and
    ''' reported here, so the caller never receives them.
    ''' </summary>
    Private Sub OnPropertyChange(ByVal propertyName As String, ByVal propertyValue As Object)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        Try
            Select Case propertyName
                Case "Cd_Orcamento"
                    ' Convert.ToInt64 yields a Long that is narrowed implicitly to the Integer
                    ' parameter. A value such as 3000000000 therefore throws OverflowException and
                    ' lands in the Catch. A Nothing value converts to 0, which queries
                    ' CD_ORCAMENTO = 0.
                    ObterServicosOrcamento(Convert.ToInt64(propertyValue))
            End Select
        Catch ex As Exception
            ' The message joins the exception text with the current method name, OnPropertyChange.
            ' The empty string and Nothing are passed through unchanged as the other two
            ' arguments.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' After a successful run the object holds the values of the last row read, not a list of rows.
    ''' </summary>
    Private Sub ObterServicosOrcamento(Codigo_Orcamento As Integer)

        Dim AdoServicos As New ADODB.Recordset, Sql As String

        ' The code is an Integer, so the concatenated text holds only digits and an optional minus
        ' sign. For example, 152 gives "SELECT * FROM SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO =
        ' 152".
        Sql = "SELECT * FROM SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & Codigo_Orcamento

        Try
            With AdoServicos
                ' 1 is adStateOpen. The recordset was just created, so this check only matters if
                ' the object is reused.
                If .State = 1 Then .Close()
                ' The shared connection in ConexaoBd.CnBanco must already be usable. Otherwise
                ' Open raises an error and the Catch reports it.
                .ActiveConnection = ConexaoBd.CnBanco
                ' 3 is adUseClient. A client-side cursor fetches all rows, so RecordCount returns
                ' the real count that the following If depends on.
                .CursorLocation = 3
                ' The cursor type and lock type are both 2 (adOpenDynamic, adLockPessimistic).
                ' With a client-side cursor, ADO supplies a static cursor whatever type is asked
                ' for.
                .Open(Sql, , 2, 2)
                ' When the query returns no rows, nothing is assigned and every property keeps its
                ' previous value.
                If .RecordCount > 0 Then
                    ' Each pass overwrites every property. For example, rows for item 1 then item
                    ' 2 leave the object holding item 2's values.
                    Do Until .EOF
                        ' Each property first checks IsDBNull, then implicitly converts
                        ' Field.Value to its type. AdoServicos.Fields and .Fields refer to the
                        ' same recordset inside this With block. A missing column or an
                        ' unconvertible value raises an error that stops the copy partway through
                        ' a row.
                        Cd_Orcamento = If(Not IsDBNull(AdoServicos.Fields("CD_ORCAMENTO").Value), AdoServicos.Fields("CD_ORCAMENTO").Value, 0)
                        Cd_Item = If(Not IsDBNull(AdoServicos.Fields("CD_ITEM").Value), AdoServicos.Fields("CD_ITEM").Value, 0)
                        Cd_Servico = If(Not IsDBNull(AdoServicos.Fields("CD_SERVICO").Value), AdoServicos.Fields("CD_SERVICO").Value, 0)
                        Ds_Servico = If(Not IsDBNull(.Fields("DS_SERVICO").Value), .Fields("DS_SERVICO").Value, String.Empty)
                        Ds_Unidade = If(Not IsDBNull(.Fields("DS_UNIDADE").Value), .Fields("DS_UNIDADE").Value, String.Empty)
                        Cd_Usuario = If(Not IsDBNull(AdoServicos.Fields("CD_USUARIO").Value), AdoServicos.Fields("CD_USUARIO").Value, 0)
                        Cd_Usuarioat = If(Not IsDBNull(AdoServicos.Fields("CD_USUARIOAT").Value), AdoServicos.Fields("CD_USUARIOAT").Value, 0)
                        Nr_Quantidade = If(Not IsDBNull(AdoServicos.Fields("NR_QUANTIDADE").Value), AdoServicos.Fields("NR_QUANTIDADE").Value, 0)
                        Vl_Unitario = If(Not IsDBNull(AdoServicos.Fields("VL_UNITARIO").Value), AdoServicos.Fields("VL_UNITARIO").Value, 0)
                        Vl_Total = If(Not IsDBNull(AdoServicos.Fields("VL_TOTAL").Value), AdoServicos.Fields("VL_TOTAL").Value, 0)
                        Al_Iss = If(Not IsDBNull(AdoServicos.Fields("AL_ISS").Value), AdoServicos.Fields("AL_ISS").Value, 0)
                        Vl_Iss = If(Not IsDBNull(AdoServicos.Fields("VL_ISS").Value), AdoServicos.Fields("VL_ISS").Value, 0)
                        Dt_Cadastro = If(Not IsDBNull(AdoServicos.Fields("DT_CADASTRO").Value), AdoServicos.Fields("DT_CADASTRO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Dt_Atualizacao = If(Not IsDBNull(AdoServicos.Fields("DT_ATUALIZACAO").Value), AdoServicos.Fields("DT_ATUALIZACAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Ds_Login = If(Not IsDBNull(.Fields("DS_LOGIN").Value), .Fields("DS_LOGIN").Value, String.Empty)
                        Ds_Loginat = If(Not IsDBNull(.Fields("DS_LOGINAT").Value), .Fields("DS_LOGINAT").Value, String.Empty)

                        Cd_Id = If(Not IsDBNull(AdoServicos.Fields("CD_ID").Value), AdoServicos.Fields("CD_ID").Value, 0)
                        Cd_Empresa = If(Not IsDBNull(AdoServicos.Fields("CD_EMPRESA").Value), AdoServicos.Fields("CD_EMPRESA").Value, 0)
                        Cd_Filial = If(Not IsDBNull(AdoServicos.Fields("CD_FILIAL").Value), AdoServicos.Fields("CD_FILIAL").Value, 0)
                        Cd_Entidade = If(Not IsDBNull(AdoServicos.Fields("CD_ENTIDADE").Value), AdoServicos.Fields("CD_ENTIDADE").Value, 0)
                        Dt_Emissao = If(Not IsDBNull(AdoServicos.Fields("DT_EMISSAO").Value), AdoServicos.Fields("DT_EMISSAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Ds_Obs = If(Not IsDBNull(.Fields("DS_OBS").Value), .Fields("DS_OBS").Value, String.Empty)
                        X_Cancelado = If(Not IsDBNull(.Fields("X_CANCELADO").Value), .Fields("X_CANCELADO").Value, False)
                        X_Alterou_Dado_Banco = If(Not IsDBNull(.Fields("X_ALTEROU_DADO_BANCO").Value), .Fields("X_ALTEROU_DADO_BANCO").Value, False)
                        Cd_Integereligente = If(Not IsDBNull(.Fields("CD_INTEGERELIGENTE").Value), .Fields("CD_INTEGERELIGENTE").Value, String.Empty)

                        Cd_Tabela_Preco = If(Not IsDBNull(AdoServicos.Fields("CD_TABELA_PRECO").Value), AdoServicos.Fields("CD_TABELA_PRECO").Value, 0)
                        Ds_Tabela_Preco = If(Not IsDBNull(.Fields("DS_TABELA_PRECO").Value), .Fields("DS_TABELA_PRECO").Value, String.Empty)
                        Vl_Venda = If(Not IsDBNull(AdoServicos.Fields("VL_VENDA").Value), AdoServicos.Fields("VL_VENDA").Value, 0)
                        Vl_Desconto_Rateado = If(Not IsDBNull(AdoServicos.Fields("VL_DESCONTO_RATEADO").Value), AdoServicos.Fields("VL_DESCONTO_RATEADO").Value, 0)
                        Nr_Lucro_Estimado = If(Not IsDBNull(AdoServicos.Fields("NR_LUCRO_ESTIMADO").Value), AdoServicos.Fields("NR_LUCRO_ESTIMADO").Value, 0)
                        Nr_Lucro_Minimo_Estimado = If(Not IsDBNull(AdoServicos.Fields("NR_LUCRO_MINIMO_ESTIMADO").Value), AdoServicos.Fields("NR_LUCRO_MINIMO_ESTIMADO").Value, 0)
                        Vl_Desconto = If(Not IsDBNull(AdoServicos.Fields("VL_DESCONTO").Value), AdoServicos.Fields("VL_DESCONTO").Value, 0)
                        Pr_Desconto = If(Not IsDBNull(AdoServicos.Fields("PR_DESCONTO").Value), AdoServicos.Fields("PR_DESCONTO").Value, 0)
                        Vl_Unitario_Liquido = If(Not IsDBNull(AdoServicos.Fields("VL_UNITARIO_LIQUIDO").Value), AdoServicos.Fields("VL_UNITARIO_LIQUIDO").Value, 0)
                        Vl_Total_Liquido = If(Not IsDBNull(AdoServicos.Fields("VL_TOTAL_LIQUIDO").Value), AdoServicos.Fields("VL_TOTAL_LIQUIDO").Value, 0)
                        Pr_Lucro_Calculado = If(Not IsDBNull(AdoServicos.Fields("PR_LUCRO_CALCULADO").Value), AdoServicos.Fields("PR_LUCRO_CALCULADO").Value, 0)
                        Vl_Margem_Calculada = If(Not IsDBNull(AdoServicos.Fields("VL_MARGEM_CALCULADA").Value), AdoServicos.Fields("VL_MARGEM_CALCULADA").Value, 0)
                        Pr_Margem_Calculada = If(Not IsDBNull(AdoServicos.Fields("PR_MARGEM_CALCULADA").Value), AdoServicos.Fields("PR_MARGEM_CALCULADA").Value, 0)
                        Cd_Cme = If(Not IsDBNull(AdoServicos.Fields("CD_CME").Value), AdoServicos.Fields("CD_CME").Value, 0)
                        Ds_Cme = If(Not IsDBNull(.Fields("DS_CME").Value), .Fields("DS_CME").Value, String.Empty)
                        Vl_Custo_Os = If(Not IsDBNull(AdoServicos.Fields("VL_CUSTO_OS").Value), AdoServicos.Fields("VL_CUSTO_OS").Value, 0)
                        Cd_Vendedor = If(Not IsDBNull(AdoServicos.Fields("CD_VENDEDOR").Value), AdoServicos.Fields("CD_VENDEDOR").Value, 0)
                        Pr_Comissao = If(Not IsDBNull(AdoServicos.Fields("PR_COMISSAO").Value), AdoServicos.Fields("PR_COMISSAO").Value, 0)
                        Vl_Comissao = If(Not IsDBNull(AdoServicos.Fields("VL_COMISSAO").Value), AdoServicos.Fields("VL_COMISSAO").Value, 0)
                        Cd_Identificacao = If(Not IsDBNull(.Fields("CD_IDENTIFICACAO").Value), .Fields("CD_IDENTIFICACAO").Value, String.Empty)
                        Cd_Departamento = If(Not IsDBNull(AdoServicos.Fields("CD_DEPARTAMENTO").Value), AdoServicos.Fields("CD_DEPARTAMENTO").Value, 0)
                        Cd_SubDepartamento = If(Not IsDBNull(AdoServicos.Fields("CD_SUBDEPARTAMENTO").Value), AdoServicos.Fields("CD_SUBDEPARTAMENTO").Value, 0)
                        Ds_Departamento = If(Not IsDBNull(.Fields("DS_DEPARTAMENTO").Value), .Fields("DS_DEPARTAMENTO").Value, String.Empty)
                        Ds_Subdepartamento = If(Not IsDBNull(.Fields("DS_SUBDEPARTAMENTO").Value), .Fields("DS_SUBDEPARTAMENTO").Value, String.Empty)
                        Cd_Vendedor_Indicador = If(Not IsDBNull(AdoServicos.Fields("CD_VENDEDOR_INDICADOR").Value), AdoServicos.Fields("CD_VENDEDOR_INDICADOR").Value, 0)
                        Cd_Tabela_Preco_Entidade = If(Not IsDBNull(AdoServicos.Fields("CD_TABELA_PRECO_ENTIDADE").Value), AdoServicos.Fields("CD_TABELA_PRECO_ENTIDADE").Value, 0)
                        Vl_Custo_Digitado = If(Not IsDBNull(AdoServicos.Fields("VL_CUSTO_DIGITADO").Value), AdoServicos.Fields("VL_CUSTO_DIGITADO").Value, 0)
                        Vl_Custo_Final = If(Not IsDBNull(AdoServicos.Fields("VL_CUSTO_FINAL").Value), AdoServicos.Fields("VL_CUSTO_FINAL").Value, 0)

                        Ds_Md5_Cd_Orcamento = If(Not IsDBNull(.Fields("DS_MD5_CD_ORCAMENTO").Value), .Fields("DS_MD5_CD_ORCAMENTO").Value, String.Empty)
                        Ds_Md5_Dt_Cadastro = If(Not IsDBNull(.Fields("DS_MD5_DT_CADASTRO").Value), .Fields("DS_MD5_DT_CADASTRO").Value, String.Empty)
                        Ds_Md5_Cd_Item = If(Not IsDBNull(.Fields("DS_MD5_CD_ITEM").Value), .Fields("DS_MD5_CD_ITEM").Value, String.Empty)
                        Ds_Md5_Cd_Material = If(Not IsDBNull(.Fields("DS_MD5_CD_MATERIAL").Value), .Fields("DS_MD5_CD_MATERIAL").Value, String.Empty)
                        Ds_Md5_Ds_Material = If(Not IsDBNull(.Fields("DS_MD5_DS_MATERIAL").Value), .Fields("DS_MD5_DS_MATERIAL").Value, String.Empty)
                        Ds_Md5_Nr_Quantidade = If(Not IsDBNull(.Fields("DS_MD5_NR_QUANTIDADE").Value), .Fields("DS_MD5_NR_QUANTIDADE").Value, String.Empty)
                        Ds_Md5_Ds_Unidade = If(Not IsDBNull(.Fields("DS_MD5_DS_UNIDADE").Value), .Fields("DS_MD5_DS_UNIDADE").Value, String.Empty)
                        Ds_Md5_Vl_Unitario = If(Not IsDBNull(.Fields("DS_MD5_VL_UNITARIO").Value), .Fields("DS_MD5_VL_UNITARIO").Value, String.Empty)
                        Ds_Md5_Vl_Desconto = If(Not IsDBNull(.Fields("DS_MD5_VL_DESCONTO").Value), .Fields("DS_MD5_VL_DESCONTO").Value, String.Empty)
                        Ds_Md5_Vl_Acrescimo = If(Not IsDBNull(.Fields("DS_MD5_VL_ACRESCIMO").Value), .Fields("DS_MD5_VL_ACRESCIMO").Value, String.Empty)
                        Ds_Md5_Al_Iss = If(Not IsDBNull(.Fields("DS_MD5_AL_ISS").Value), .Fields("DS_MD5_AL_ISS").Value, String.Empty)
                        Ds_Md5_X_Cancelado = If(Not IsDBNull(.Fields("DS_MD5_X_CANCELADO").Value), .Fields("DS_MD5_X_CANCELADO").Value, String.Empty)
                        Ds_Md5_Sittributaria_Ecf = If(Not IsDBNull(.Fields("DS_MD5_SITTRIBUTARIA_ECF").Value), .Fields("DS_MD5_SITTRIBUTARIA_ECF").Value, String.Empty)
                        Ds_Md5_Vl_Total = If(Not IsDBNull(.Fields("DS_MD5_VL_TOTAL").Value), .Fields("DS_MD5_VL_TOTAL").Value, String.Empty)
                        Nr_Sittributaria_Ecf = If(Not IsDBNull(.Fields("NR_SITTRIBUTARIA_ECF").Value), .Fields("NR_SITTRIBUTARIA_ECF").Value, String.Empty)

                        Nr_Altura_Item = If(Not IsDBNull(AdoServicos.Fields("NR_ALTURA_ITEM").Value), AdoServicos.Fields("NR_ALTURA_ITEM").Value, 0)
                        Nr_Largura_Item = If(Not IsDBNull(AdoServicos.Fields("NR_LARGURA_ITEM").Value), AdoServicos.Fields("NR_LARGURA_ITEM").Value, 0)
                        Vl_M2 = If(Not IsDBNull(AdoServicos.Fields("VL_M2").Value), AdoServicos.Fields("VL_M2").Value, 0)

                        Vl_M2_Calculado = If(Not IsDBNull(AdoServicos.Fields("VL_M2_CALCULADO").Value), AdoServicos.Fields("VL_M2_CALCULADO").Value, 0)
                        Nr_Metro_Quadrado_Minimo = If(Not IsDBNull(AdoServicos.Fields("NR_METRO_QUADRADO_MINIMO").Value), AdoServicos.Fields("NR_METRO_QUADRADO_MINIMO").Value, 0)
                        Nr_Largura_Minima = If(Not IsDBNull(AdoServicos.Fields("NR_LARGURA_MINIMA").Value), AdoServicos.Fields("NR_LARGURA_MINIMA").Value, 0)
                        Nr_Altura_Minima = If(Not IsDBNull(AdoServicos.Fields("NR_ALTURA_MINIMA").Value), AdoServicos.Fields("NR_ALTURA_MINIMA").Value, 0)
                        Vl_Unitario_Moeda = If(Not IsDBNull(AdoServicos.Fields("VL_UNITARIO_MOEDA").Value), AdoServicos.Fields("VL_UNITARIO_MOEDA").Value, 0)
                        Vl_Total_Moeda = If(Not IsDBNull(AdoServicos.Fields("VL_TOTAL_MOEDA").Value), AdoServicos.Fields("VL_TOTAL_MOEDA").Value, 0)
                        ' Without this advance, the loop would never reach EOF and would reread
                        ' the same row forever.
                        .MoveNext()
                    Loop
                End If
            End With

        Catch ex As Exception
            ' Rebuilds the trace from the exception itself, with file and line information, so the
            ' report points at the failing statement.
            Me._st = New StackTrace(ex, True)
            ' TratarErro receives the class name, method name, exception and trace, and its result
            ' goes to Trata_Erros. Properties assigned before the failure keep their new values,
            ' while the rest keep their old ones, so the object can be left half-updated.
            Call Trata_Erros(jalneMex.Erros.TratarErro(GetType(OrcamentoServicos).Name, System.Reflection.MethodBase.GetCurrentMethod().Name, ex, _st), "", Nothing)
        Finally
            ' Runs on both success and failure. Close is called only when State is 1, because ADO
            ' raises an error when closing a recordset that is not open. The variable is then
            ' cleared.
            If AdoServicos.State = 1 Then AdoServicos.Close()
            AdoServicos = Nothing
        End Try
    End Sub
End Class
