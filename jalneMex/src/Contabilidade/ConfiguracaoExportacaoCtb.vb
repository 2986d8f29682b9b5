' Loads one company's accounting-export settings from the database into an in-memory object of
' Boolean flags, integer options and a string array. The shared CarregarConfiguracao checks the
' company code, queries the configuration table for that company through an ADODB Recordset on the
' shared connection CnBanco, and copies each column into the matching property. The field
' initializers are the fallback: when no row exists, every property keeps its declared default,
' some True and some False. Errors, including the argument checks, are caught inside the method
' and passed to Trata_Erros, so callers always get an object back and never an exception.
Imports ADODB
Imports System.Diagnostics
Imports nMivorio.Utils
Imports nMivorio.Configuracoes
Namespace Contabilidade
''' <summary>
''' Settings holder with one property per column of the configuration table, built and filled only
''' through CarregarConfiguracao in the shown code; each field's initializer is the value a company
''' without a configuration row ends up with.
''' </summary>
Public Class ConfiguracaoExportacaoCtb

#Region "Declarações"
    ''' <summary>
    ''' Captures a stack trace with file and line data each time an instance is created, including
    ''' the instance CarregarConfiguracao builds; the Catch in that method declares its own local
    ''' st, which hides this field inside that block.
    ''' </summary>
    Private st As New StackTrace(True)

    ''' <summary>
    ''' Cd_Empresa
    ''' </summary>
    Private _Cd_Empresa As Object = DBNull.Value
    ''' <summary>
    ''' Typed as Object so it can hold the raw ADO field value as read; it starts as DBNull.Value
    ''' and stays so when no row matched, which lets a caller tell a loaded configuration from a
    ''' default one.
    ''' </summary>
    Public Property Cd_Empresa() As Object
        Get
            Return _Cd_Empresa
        End Get
        Set(ByVal value As Object)
            _Cd_Empresa = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_A
    ''' </summary>
    Private _X_Registro_A As Boolean = False
    ''' <summary>
    ''' All X_Registro_* flags (A to K, O, M and R) start False, so a company with no configuration
    ''' row has every one of them switched off.
    ''' </summary>
    Public Property X_Registro_A() As Boolean
        Get
            Return _X_Registro_A
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_A = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_B
    ''' </summary>
    Private _X_Registro_B As Boolean = False
    Public Property X_Registro_B() As Boolean
        Get
            Return _X_Registro_B
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_B = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_C
    ''' </summary>
    Private _X_Registro_C As Boolean = False
    Public Property X_Registro_C() As Boolean
        Get
            Return _X_Registro_C
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_C = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_D
    ''' </summary>
    Private _X_Registro_D As Boolean = False
    Public Property X_Registro_D() As Boolean
        Get
            Return _X_Registro_D
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_D = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_E
    ''' </summary>
    Private _X_Registro_E As Boolean = False
    Public Property X_Registro_E() As Boolean
        Get
            Return _X_Registro_E
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_E = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_F
    ''' </summary>
    Private _X_Registro_F As Boolean = False
    Public Property X_Registro_F() As Boolean
        Get
            Return _X_Registro_F
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_F = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_G
    ''' </summary>
    Private _X_Registro_G As Boolean = False
    Public Property X_Registro_G() As Boolean
        Get
            Return _X_Registro_G
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_G = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_O
    ''' </summary>
    Private _X_Registro_O As Boolean = False
    Public Property X_Registro_O() As Boolean
        Get
            Return _X_Registro_O
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_O = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_H
    ''' </summary>
    Private _X_Registro_H As Boolean = False
    Public Property X_Registro_H() As Boolean
        Get
            Return _X_Registro_H
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_H = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_J
    ''' </summary>
    Private _X_Registro_J As Boolean = False
    Public Property X_Registro_J() As Boolean
        Get
            Return _X_Registro_J
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_J = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_K
    ''' </summary>
    Private _X_Registro_K As Boolean = False
    Public Property X_Registro_K() As Boolean
        Get
            Return _X_Registro_K
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_K = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Centro_Custo
    ''' </summary>
    Private _X_Webservice_Saida_Centro_Custo As Boolean = True
    ''' <summary>
    ''' The Webservice Saida and Entrada flags from Centro_Custo through St, Saida Combustivel and
    ''' Emitente, the four Atualiza flags and X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF start
    ''' True, so without a configuration row these are switched on.
    ''' </summary>
    Public Property X_Webservice_Saida_Centro_Custo() As Boolean
        Get
            Return _X_Webservice_Saida_Centro_Custo
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Centro_Custo = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Cobranca
    ''' </summary>
    Private _X_Webservice_Saida_Cobranca As Boolean = True
    Public Property X_Webservice_Saida_Cobranca() As Boolean
        Get
            Return _X_Webservice_Saida_Cobranca
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Cobranca = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Itens
    ''' </summary>
    Private _X_Webservice_Saida_Itens As Boolean = True
    Public Property X_Webservice_Saida_Itens() As Boolean
        Get
            Return _X_Webservice_Saida_Itens
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Itens = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Pessoa
    ''' </summary>
    Private _X_Webservice_Saida_Pessoa As Boolean = True
    Public Property X_Webservice_Saida_Pessoa() As Boolean
        Get
            Return _X_Webservice_Saida_Pessoa
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Pessoa = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Pis_Cofins
    ''' </summary>
    Private _X_Webservice_Saida_Pis_Cofins As Boolean = True
    Public Property X_Webservice_Saida_Pis_Cofins() As Boolean
        Get
            Return _X_Webservice_Saida_Pis_Cofins
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Pis_Cofins = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Produto
    ''' </summary>
    Private _X_Webservice_Saida_Produto As Boolean = True
    Public Property X_Webservice_Saida_Produto() As Boolean
        Get
            Return _X_Webservice_Saida_Produto
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Produto = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_St
    ''' </summary>
    Private _X_Webservice_Saida_St As Boolean = True
    Public Property X_Webservice_Saida_St() As Boolean
        Get
            Return _X_Webservice_Saida_St
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_St = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Combustivel
    ''' </summary>
    Private _X_Webservice_Saida_Combustivel As Boolean = True
    Public Property X_Webservice_Saida_Combustivel() As Boolean
        Get
            Return _X_Webservice_Saida_Combustivel
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Combustivel = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Emitente
    ''' </summary>
    Private _X_Webservice_Saida_Emitente As Boolean = True
    Public Property X_Webservice_Saida_Emitente() As Boolean
        Get
            Return _X_Webservice_Saida_Emitente
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Emitente = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Centro_Custo
    ''' </summary>
    Private _X_Webservice_Entrada_Centro_Custo As Boolean = True
    Public Property X_Webservice_Entrada_Centro_Custo() As Boolean
        Get
            Return _X_Webservice_Entrada_Centro_Custo
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Centro_Custo = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Cobranca
    ''' </summary>
    Private _X_Webservice_Entrada_Cobranca As Boolean = True
    Public Property X_Webservice_Entrada_Cobranca() As Boolean
        Get
            Return _X_Webservice_Entrada_Cobranca
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Cobranca = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Itens
    ''' </summary>
    Private _X_Webservice_Entrada_Itens As Boolean = True
    Public Property X_Webservice_Entrada_Itens() As Boolean
        Get
            Return _X_Webservice_Entrada_Itens
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Itens = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Pessoa
    ''' </summary>
    Private _X_Webservice_Entrada_Pessoa As Boolean = True
    Public Property X_Webservice_Entrada_Pessoa() As Boolean
        Get
            Return _X_Webservice_Entrada_Pessoa
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Pessoa = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Pis_Cofins
    ''' </summary>
    Private _X_Webservice_Entrada_Pis_Cofins As Boolean = True
    Public Property X_Webservice_Entrada_Pis_Cofins() As Boolean
        Get
            Return _X_Webservice_Entrada_Pis_Cofins
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Pis_Cofins = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Produto
    ''' </summary>
    Private _X_Webservice_Entrada_Produto As Boolean = True
    Public Property X_Webservice_Entrada_Produto() As Boolean
        Get
            Return _X_Webservice_Entrada_Produto
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Produto = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_St
    ''' </summary>
    Private _X_Webservice_Entrada_St As Boolean = True
    Public Property X_Webservice_Entrada_St() As Boolean
        Get
            Return _X_Webservice_Entrada_St
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_St = value
        End Set
    End Property
    ''' <summary>
    ''' Cd_Id
    ''' </summary>
    Private _Cd_Id As Integer = 0
    ''' <summary>
    ''' Integer set from the Cd_Id column by implicit conversion; it stays 0 when no row was read.
    ''' </summary>
    Public Property Cd_Id() As Integer
        Get
            Return _Cd_Id
        End Get
        Set(ByVal value As Integer)
            _Cd_Id = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_M
    ''' </summary>
    Private _X_Registro_M As Boolean = False
    Public Property X_Registro_M() As Boolean
        Get
            Return _X_Registro_M
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_M = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Extensao_CFOP
    ''' </summary>
    Private _X_Webservice_Saida_Extensao_CFOP As Boolean = False
    ''' <summary>
    ''' Unlike most Webservice flags, the Extensao_CFOP, Retido, Produto_Referencia,
    ''' Conta_Contabil_Detalhamento, Documento_NFSE and Desconta_FUNRURAL flags start False.
    ''' </summary>
    Public Property X_Webservice_Saida_Extensao_CFOP() As Boolean
        Get
            Return _X_Webservice_Saida_Extensao_CFOP
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Extensao_CFOP = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Extensao_CFOP
    ''' </summary>
    Private _X_Webservice_Entrada_Extensao_CFOP As Boolean = False
    Public Property X_Webservice_Entrada_Extensao_CFOP() As Boolean
        Get
            Return _X_Webservice_Entrada_Extensao_CFOP
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Extensao_CFOP = value
        End Set
    End Property
    ''' <summary>
    ''' X_Registro_R
    ''' </summary>
    Private _X_Registro_R As Boolean = False
    Public Property X_Registro_R() As Boolean
        Get
            Return _X_Registro_R
        End Get
        Set(ByVal value As Boolean)
            _X_Registro_R = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Retido
    ''' </summary>
    Private _X_Webservice_Saida_Retido As Boolean = False
    Public Property X_Webservice_Saida_Retido() As Boolean
        Get
            Return _X_Webservice_Saida_Retido
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Retido = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Produto_Referencia
    ''' </summary>
    Private _X_Webservice_Entrada_Produto_Referencia As Boolean = False
    Public Property X_Webservice_Entrada_Produto_Referencia() As Boolean
        Get
            Return _X_Webservice_Entrada_Produto_Referencia
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Produto_Referencia = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Saida_Produto_Referencia
    ''' </summary>
    Private _X_Webservice_Saida_Produto_Referencia As Boolean = False
    Public Property X_Webservice_Saida_Produto_Referencia() As Boolean
        Get
            Return _X_Webservice_Saida_Produto_Referencia
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Saida_Produto_Referencia = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Atualiza_Fornecedor
    ''' </summary>
    Private _X_Webservice_Atualiza_Fornecedor As Boolean = True
    Public Property X_Webservice_Atualiza_Fornecedor() As Boolean
        Get
            Return _X_Webservice_Atualiza_Fornecedor
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Atualiza_Fornecedor = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Atualiza_Cliente
    ''' </summary>
    Private _X_Webservice_Atualiza_Cliente As Boolean = True
    Public Property X_Webservice_Atualiza_Cliente() As Boolean
        Get
            Return _X_Webservice_Atualiza_Cliente
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Atualiza_Cliente = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Atualiza_Produto_Entrada
    ''' </summary>
    Private _X_Webservice_Atualiza_Produto_Entrada As Boolean = True
    Public Property X_Webservice_Atualiza_Produto_Entrada() As Boolean
        Get
            Return _X_Webservice_Atualiza_Produto_Entrada
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Atualiza_Produto_Entrada = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Atualiza_Produto_Saida
    ''' </summary>
    Private _X_Webservice_Atualiza_Produto_Saida As Boolean = True
    Public Property X_Webservice_Atualiza_Produto_Saida() As Boolean
        Get
            Return _X_Webservice_Atualiza_Produto_Saida
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Atualiza_Produto_Saida = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Conta_Contabil_Detalhamento
    ''' </summary>
    Private _X_Webservice_Conta_Contabil_Detalhamento As Boolean = False
    Public Property X_Webservice_Conta_Contabil_Detalhamento() As Boolean
        Get
            Return _X_Webservice_Conta_Contabil_Detalhamento
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Conta_Contabil_Detalhamento = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Documento_NFSE
    ''' </summary>
    Private _X_Webservice_Documento_NFSE As Boolean = False
    Public Property X_Webservice_Documento_NFSE() As Boolean
        Get
            Return _X_Webservice_Documento_NFSE
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Documento_NFSE = value
        End Set
    End Property
    ''' <summary>
    ''' X_Webservice_Entrada_Desconta_FUNRURAL
    ''' </summary>
    Private _X_Webservice_Entrada_Desconta_FUNRURAL As Boolean = False
    Public Property X_Webservice_Entrada_Desconta_FUNRURAL() As Boolean
        Get
            Return _X_Webservice_Entrada_Desconta_FUNRURAL
        End Get
        Set(ByVal value As Boolean)
            _X_Webservice_Entrada_Desconta_FUNRURAL = value
        End Set
    End Property
    ''' <summary>
    ''' X_Contabilizar_Desconto_Financeiro_Nf_Faturamento
    ''' </summary>
    Private _X_Contabilizar_Desconto_Financeiro_Nf_Faturamento As Boolean = False
    Public Property X_Contabilizar_Desconto_Financeiro_Nf_Faturamento() As Boolean
        Get
            Return _X_Contabilizar_Desconto_Financeiro_Nf_Faturamento
        End Get
        Set(ByVal value As Boolean)
            _X_Contabilizar_Desconto_Financeiro_Nf_Faturamento = value
        End Set
    End Property
    ''' <summary>
    ''' Nr_Exportacao_Servicos_Detalhamento_ICMS
    ''' </summary>
    Private _Nr_Exportacao_Servicos_Detalhamento_ICMS As Integer = 0
    ''' <summary>
    ''' Integer option copied as-is from its column; no range is checked here, and 0 is the value
    ''' left when no row exists.
    ''' </summary>
    Public Property Nr_Exportacao_Servicos_Detalhamento_ICMS() As Integer
        Get
            Return _Nr_Exportacao_Servicos_Detalhamento_ICMS
        End Get
        Set(ByVal value As Integer)
            _Nr_Exportacao_Servicos_Detalhamento_ICMS = value
        End Set
    End Property
    ''' <summary>
    ''' X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF
    ''' </summary>
    Private _X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF As Boolean = True
    Public Property X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF() As Boolean
        Get
            Return _X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF
        End Get
        Set(ByVal value As Boolean)
            _X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF = value
        End Set
    End Property
    ''' <summary>
    ''' Nr_Exportar_Nfse_Valor_Total
    ''' </summary>
    Private _Nr_Exportar_Nfse_Valor_Total As Integer = 0
    Public Property Nr_Exportar_Nfse_Valor_Total() As Integer
        Get
            Return _Nr_Exportar_Nfse_Valor_Total
        End Get
        Set(ByVal value As Integer)
            _Nr_Exportar_Nfse_Valor_Total = value
        End Set
    End Property
    ''' <summary> 
    ''' Ds_Subgrupo_Nao_Mostrar_Inventario 
    ''' </summary>
    Private _Ds_Subgrupo_Nao_Mostrar_Inventario As String() = Nothing

    ''' <summary> 
    ''' Ds_Subgrupo_Nao_Mostrar_Inventario 
    ''' </summary>
    Property Ds_Subgrupo_Nao_Mostrar_Inventario() As String()
        Get
            ' Stays Nothing unless the column held non-blank text, so readers must check for
            ' Nothing before enumerating the array.
            Return _Ds_Subgrupo_Nao_Mostrar_Inventario
        End Get
        Set(value As String())
            _Ds_Subgrupo_Nao_Mostrar_Inventario = value
        End Set
    End Property

    ''' <summary> 
    ''' Codigo do movimento(Solicitado para possibilidade de escolha)
    ''' </summary>
    Public Property CodigoMovimentoApresentacaoInventario As Integer = 0

#End Region

    ''' <summary>
    ''' Builds a new settings object, overwrites its defaults with the row for CodigoEmpresa if one
    ''' exists, and returns it; failures are reported through Trata_Erros and never rethrown.
    ''' </summary>
    Public Shared Function CarregarConfiguracao(ByVal CodigoEmpresa As Object) As ConfiguracaoExportacaoCtb
        ' Created before the Try so the Catch can still see it and close it.
        Dim objRecordSet As New ADODB.Recordset
        Dim strSql As String = String.Empty
        ' Created up front so the same instance is returned on success, on no match and on error;
        ' after an error it holds whatever was assigned before the failure.
        Dim objConfigExportCtb As New ConfiguracaoExportacaoCtb
        Try
            ' Nothing, an empty string, or DBNull.Value (whose ToString is an empty string) raises
            ' ArgumentNullException; since this is inside the Try, it goes to the Catch below and
            ' the caller gets a default object, not the exception.
            If (IsNothing(CodigoEmpresa) = True) OrElse (String.IsNullOrEmpty(CodigoEmpresa.ToString())) Then
                Throw New ArgumentNullException("Código da Empresa Logada", "O Código de Empresa não pode ser nulo ou vazio.")
            ElseIf (Not IsNumeric(CodigoEmpresa)) Then
                Throw New ArgumentException("O Código de Empresa não pode ser nulo ou vazio.", "Código da Empresa Logada")
            End If
            With objRecordSet
                ' State 1 is the ADO open state; a newly created Recordset is closed, so this only
                ' runs if the object were reused.
                If .State = 1 Then .Close()
                ' Runs the query on the shared connection CnBanco, which must be open before this
                ' method is called.
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real row count, which the
                ' check below relies on; a server-side cursor can report -1 there.
                .CursorLocation = CursorLocationEnum.adUseClient
                'Considerando que a empresa não precisa ter uma configuração como ficaria hum branco?
                strSql = "SELECT * FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE (CD_EMPRESA = " & CodigoEmpresa & ")"
                ' With CodigoEmpresa = 7 the query filters on (CD_EMPRESA = 7); the read-only lock
                ' fits because the row is only read, and the client cursor works as a static
                ' cursor whatever cursor type is requested.
                .Open(strSql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ' Clears the SQL text once the query has run; it is not read again.
                strSql = String.Empty
                ' With zero rows the loop is skipped and the object keeps every field initializer,
                ' e.g. X_Registro_A False and X_Webservice_Saida_Itens True.
                If .RecordCount > 0 Then
                    ' Every row writes into the same object, so if the table held several rows for
                    ' one company, the values of the last row read are the ones returned.
                    While Not .EOF
                        ' The raw field value goes into the Object property unchanged, so its
                        ' runtime type is whatever the provider returns for that column.
                        objConfigExportCtb.Cd_Empresa = .Fields("Cd_Empresa").Value
                        ' Boolean and Integer properties receive the field value by implicit
                        ' conversion; a NULL column gives DBNull, which throws
                        ' InvalidCastException, sends control to the Catch, and leaves later
                        ' properties at their defaults.
                        objConfigExportCtb.X_Registro_A = .Fields("X_Registro_A").Value
                        objConfigExportCtb.X_Registro_B = .Fields("X_Registro_B").Value
                        objConfigExportCtb.X_Registro_C = .Fields("X_Registro_C").Value
                        objConfigExportCtb.X_Registro_D = .Fields("X_Registro_D").Value
                        objConfigExportCtb.X_Registro_E = .Fields("X_Registro_E").Value
                        objConfigExportCtb.X_Registro_F = .Fields("X_Registro_F").Value
                        objConfigExportCtb.X_Registro_G = .Fields("X_Registro_G").Value
                        objConfigExportCtb.X_Registro_O = .Fields("X_Registro_O").Value
                        objConfigExportCtb.X_Registro_H = .Fields("X_Registro_H").Value
                        objConfigExportCtb.X_Registro_J = .Fields("X_Registro_J").Value
                        objConfigExportCtb.X_Registro_K = .Fields("X_Registro_K").Value
                        objConfigExportCtb.X_Webservice_Saida_Centro_Custo = .Fields("X_Webservice_Saida_Centro_Custo").Value
                        objConfigExportCtb.X_Webservice_Saida_Cobranca = .Fields("X_Webservice_Saida_Cobranca").Value
                        objConfigExportCtb.X_Webservice_Saida_Itens = .Fields("X_Webservice_Saida_Itens").Value
                        objConfigExportCtb.X_Webservice_Saida_Pessoa = .Fields("X_Webservice_Saida_Pessoa").Value
                        objConfigExportCtb.X_Webservice_Saida_Pis_Cofins = .Fields("X_Webservice_Saida_Pis_Cofins").Value
                        objConfigExportCtb.X_Webservice_Saida_Produto = .Fields("X_Webservice_Saida_Produto").Value
                        objConfigExportCtb.X_Webservice_Saida_St = .Fields("X_Webservice_Saida_St").Value
                        objConfigExportCtb.X_Webservice_Saida_Combustivel = .Fields("X_Webservice_Saida_Combustivel").Value
                        objConfigExportCtb.X_Webservice_Saida_Emitente = .Fields("X_Webservice_Saida_Emitente").Value
                        objConfigExportCtb.X_Webservice_Entrada_Centro_Custo = .Fields("X_Webservice_Entrada_Centro_Custo").Value
                        objConfigExportCtb.X_Webservice_Entrada_Cobranca = .Fields("X_Webservice_Entrada_Cobranca").Value
                        objConfigExportCtb.X_Webservice_Entrada_Itens = .Fields("X_Webservice_Entrada_Itens").Value
                        objConfigExportCtb.X_Webservice_Entrada_Pessoa = .Fields("X_Webservice_Entrada_Pessoa").Value
                        objConfigExportCtb.X_Webservice_Entrada_Pis_Cofins = .Fields("X_Webservice_Entrada_Pis_Cofins").Value
                        objConfigExportCtb.X_Webservice_Entrada_Produto = .Fields("X_Webservice_Entrada_Produto").Value
                        objConfigExportCtb.X_Webservice_Entrada_St = .Fields("X_Webservice_Entrada_St").Value
                        ' A NULL Cd_Id would fail the same way as a NULL flag and stop the copy at
                        ' this point.
                        objConfigExportCtb.Cd_Id = .Fields("Cd_Id").Value
                        objConfigExportCtb.X_Registro_M = .Fields("X_Registro_M").Value
                        ' The column name differs in case from the property; ADO looks up fields
                        ' by name without regard to case.
                        objConfigExportCtb.X_Webservice_Saida_Extensao_CFOP = .Fields("X_Webservice_Saida_Extensao_Cfop").Value
                        objConfigExportCtb.X_Webservice_Entrada_Extensao_CFOP = .Fields("X_Webservice_Entrada_Extensao_Cfop").Value
                        objConfigExportCtb.X_Registro_R = .Fields("X_Registro_R").Value
                        objConfigExportCtb.X_Webservice_Saida_Retido = .Fields("X_Webservice_Saida_Retido").Value
                        objConfigExportCtb.X_Webservice_Entrada_Produto_Referencia = .Fields("X_Webservice_Entrada_Produto_Referencia").Value
                        objConfigExportCtb.X_Webservice_Saida_Produto_Referencia = .Fields("X_Webservice_Saida_Produto_Referencia").Value
                        objConfigExportCtb.X_Webservice_Atualiza_Fornecedor = .Fields("X_Webservice_Atualiza_Fornecedor").Value
                        objConfigExportCtb.X_Webservice_Atualiza_Cliente = .Fields("X_Webservice_Atualiza_Cliente").Value
                        objConfigExportCtb.X_Webservice_Atualiza_Produto_Entrada = .Fields("X_Webservice_Atualiza_Produto_Entrada").Value
                        objConfigExportCtb.X_Webservice_Atualiza_Produto_Saida = .Fields("X_Webservice_Atualiza_Produto_Saida").Value
                        objConfigExportCtb.X_Webservice_Conta_Contabil_Detalhamento = .Fields("X_Webservice_Conta_Contabil_Detalhamento").Value
                        objConfigExportCtb.X_Webservice_Documento_NFSE = .Fields("X_Webservice_Documento_Nfse").Value
                        objConfigExportCtb.X_Webservice_Entrada_Desconta_FUNRURAL = .Fields("X_Webservice_Entrada_Desconta_Funrural").Value
                        objConfigExportCtb.X_Contabilizar_Desconto_Financeiro_Nf_Faturamento = .Fields("X_Contabilizar_Desconto_Financeiro_Nf_Faturamento").Value
                        ' This column and Nr_Exportar_Nfse_Valor_Total are stored as plain
                        ' integers; any meaning of each number belongs to the code that reads
                        ' them.
                        objConfigExportCtb.Nr_Exportacao_Servicos_Detalhamento_ICMS = .Fields("Nr_Exportacao_Servicos_Detalhamento_Icms").Value
                        objConfigExportCtb.X_Exportar_Valor_Bruto_Receita_PIS_COFINS_ECF = .Fields("X_Exportar_Valor_Bruto_Receita_Pis_Cofins_Ecf").Value
                        objConfigExportCtb.Nr_Exportar_Nfse_Valor_Total = .Fields("Nr_Exportar_Nfse_Valor_Total").Value
                        ' Filled from a column whose name differs from the property name; a NULL
                        ' value raises the same conversion error as above.
                        objConfigExportCtb.CodigoMovimentoApresentacaoInventario = .Fields("CD_MOVIMENTO_APRESENTACAO_INVENTARIO").Value
                        ' AndAlso makes the DBNull test run first, so IsNullOrWhiteSpace only ever
                        ' receives a non-null value; an empty or blank text such as "   " leaves
                        ' the array as Nothing.
                        If (IsDBNull(.Fields("Ds_Subgrupo_Nao_Mostrar_Inventario").Value)) = False AndAlso
                        (String.IsNullOrWhiteSpace(.Fields("Ds_Subgrupo_Nao_Mostrar_Inventario").Value)) = False Then
                            ' Converts the column text with StringToArrayOfString using ';' as the
                            ' character argument; a later row with a blank value does not clear an
                            ' array set by an earlier row.
                            objConfigExportCtb.Ds_Subgrupo_Nao_Mostrar_Inventario = .Fields("Ds_Subgrupo_Nao_Mostrar_Inventario").Value.ToString.StringToArrayOfString(";"c)
                        End If
                        ' Moves to the next row; without it EOF would never be reached and the
                        ' loop would not end.
                        .MoveNext()
                    End While
                End If
                ' Closed before the method returns on the normal path; the Catch below also
                ' closes it when it is still open.
                .Close()
            End With
            'Fechando objRecordSet
            objRecordSet = Nothing
        Catch ex As Exception
            ' Closes the Recordset when the error happened after Open, so the connection is not
            ' left with an open cursor; after the Nothing assignment on the normal path this test
            ' is skipped.
            If objRecordSet IsNot Nothing AndAlso objRecordSet.State = 1 Then objRecordSet.Close()
            ' This local hides the class field st; it is replaced on the next line by a trace
            ' built from the exception itself.
            Dim st As New StackTrace(True)
            ' Frame 0 of an exception trace is the frame where the exception was thrown, which may
            ' be inside this method or a call it made; its line number is 0 when no debug symbols
            ' are available.
            st = New StackTrace(ex, True)
            ' Reports the message, the current method name (CarregarConfiguracao), the line found
            ' above and the class name through Trata_Erros, then carries on without rethrowing, so
            ' execution reaches the Return below.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, GetType(ConfiguracaoExportacaoCtb).Name)
        End Try
        ' Returns the loaded settings, the defaults when no row matched or the input was rejected,
        ' or a partly filled object if a column conversion failed midway.
        Return objConfigExportCtb
    End Function

End Class
End Namespace
