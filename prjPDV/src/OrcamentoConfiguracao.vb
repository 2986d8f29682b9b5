' Reads a settings row from the SEL_CONFIGURACOES_ORCAMENTOS view and keeps each of its columns in
' a typed read-write property. The two loading constructors choose an ObterConfiguracao overload
' to build the SELECT text, either by configuration code or by CodigoEmpresa and CodigoFilial
' together, and pass that text to CarregarConfiguracoes. That method opens an ADODB recordset on
' the shared ConexaoBd.CnBanco connection and copies every column into the matching property.
' Nullable columns fall back to 0, String.Empty or a server date and time, while all flag columns
' but one are assigned as they come. Any exception during loading is formatted by
' jalneMex.Erros.TratarErro and handed to Trata_Erros, and construction then finishes with
' whatever was copied before the failure.
Imports Mivorio.Empresarial.BD
Imports nMivorio_NFe
Imports Pririro
Imports System.Diagnostics
Imports ADODB

''' <summary>
''' Values live in memory only: the setters change this object, and nothing in this class writes
''' them back to the database. An instance is only as current as the moment it was loaded, so
''' settings changed in the database afterwards are not seen until a new instance is built.
''' </summary>
Public Class OrcamentoConfiguracao

#Region "Construtores"

    ''' <summary>
    ''' Runs no query and leaves every property at its type default: 0 for the integer and decimal
    ''' properties, False for the flags, Nothing for the strings and DateTime.MinValue for the two
    ''' dates. The values stay at those defaults until they are set through the properties.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Filters on CD_CONFIGURACAO equal to Codigo. If no row matches, nothing is assigned and the
    ''' object looks like one built with the empty constructor, so Cd_Configuracao stays 0 rather
    ''' than taking Codigo. Load errors are reported but not rethrown, so this constructor returns
    ''' normally even when the query or a conversion failed.
    ''' </summary>
    Sub New(Codigo As Integer)
        ' ObterConfiguracao runs first because CarregarConfiguracoes accepts only finished SQL
        ' text; the single-Integer overload is the one chosen here.
        CarregarConfiguracoes(ObterConfiguracao(Codigo))
    End Sub

    ''' <summary>
    ''' A row must match CD_EMPRESA and CD_FILIAL at once. When several rows match, each is copied
    ''' in turn and the last one read wins; the query has no ORDER BY, so that row is whichever one
    ''' the database returns last. No match leaves every default in place, including Cd_Empresa and
    ''' Cd_Filial at 0.
    ''' </summary>
    Sub New(CodigoEmpresa As Integer, CodigoFilial As Integer)
        ' The two-Integer overload of ObterConfiguracao is picked by the argument count; the
        ' loading path from here on is the same as for the single-code constructor.
        CarregarConfiguracoes(ObterConfiguracao(CodigoEmpresa,CodigoFilial))
    End Sub

#End Region

#Region "Atributos"

    ''' <summary>
    ''' Created with file information as each instance is constructed, so it first holds the stack
    ''' at construction time. The catch in CarregarConfiguracoes replaces it with the trace of the
    ''' caught exception before that trace is passed to TratarErro.
    ''' </summary>
    Private _st As New StackTrace(True)
    ''' <summary>
    ''' Each backing field below is touched only by its own property. CarregarConfiguracoes assigns
    ''' through the properties rather than the fields, so any logic later added to a setter will
    ''' also run, and can also throw, during loading.
    ''' </summary>
    Private _Cd_Configuracao As Int32
    Private _Cd_Empresa As Int32
    Private _Cd_Filial As Int32
    Private _Cd_Status_Padrao As Int32
    Private _Cd_Usuario As Int32
    Private _Cd_Usuarioat As Int32
    Private _Dt_Cadastro As DateTime
    Private _Dt_Atualizacao As DateTime
    Private _Ds_Filial As String
    Private _Ds_Empresa As String
    Private _Ds_Login As String
    Private _Ds_Loginat As String
    Private _Ds_Status_Padrao As String
    Private _Cd_Serie_Padrao_Nf As Integer
    Private _Cd_Serie_Padrao_Nfs As Integer
    Private _Ds_Serie_Padrao_Nf As String
    Private _Ds_Serie_Padrao_Nfs As String
    Private _Cd_Status_Situacao As Integer
    Private _Ds_Status_Situacao As String
    Private _X_Sugerir_Obs_Nf_Produto As Boolean
    Private _Nr_Tela_Orcamento_Abrir As Integer
    Private _X_Exibir_Itens_Pesquisa As Boolean
    Private _X_Obrigar_Informar_Situacao As Boolean
    Private _X_Obs_Carteira_Nf As Boolean
    Private _X_Obs_Vendedor_Nf As Boolean
    Private _X_Obs_Forma_Pagamento_Nf As Boolean
    Private _Ds_Validade_Padrao As String
    Private _X_Gravar_Itens_Pesquisa As Boolean
    Private _Nr_Relatorio_Padrao As Integer
    Private _X_Valida_Estoque As Boolean
    Private _Cd_Carteira As Integer
    Private _Cd_Forma_Pagamento As Integer
    Private _Cd_Frete As Integer
    Private _Ds_Impostos_Padrao As String
    Private _X_Emitir_Som_Alerta_Orcamento_Pendente As Boolean
    Private _X_Validar_Saldo_Importacao_Parcial As Boolean
    Private _X_Permitir_Gerar_Solicitacao_Transferencia_Diferenca_Estoque As Boolean
    Private _X_Validar_Carteira_Forma_Pagamento As Boolean
    Private _X_Finalizar_Autorizar As Boolean
    Private _X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto As Boolean
    Private _Vl_Servicos_Avista As Decimal
    Private _X_Finalizar_Orcamento_Gerar_Pedido As Boolean
    Private _X_Validar_Vencimento As Boolean
    Private _Nr_Dias_Padrao_Vencimento As Integer
    Private _X_Validar_Promocao_Gravar_Itens_Pesquisa As Boolean
    Private _X_Atualizar_Valores_Faturar_Orcamento_Vencido As Boolean
    Private _X_Validar_Vendas_Aprazo As Boolean
    Private _X_Validar_Comissao_Tabela_Preco As Boolean
    Private _X_Validar_Desconto_Vl_Minimo_Venda As Boolean
    Private _X_Habilitar_Desconto_Janela_Gravar_Itens As Boolean
    Private _Nr_Registros_Historico_Ultimas_Vendas_Orcamentos As Integer
    Private _X_Exibir_Consulta_Estoque_Lotes As Boolean
    Private _X_Exportar_Obs_Item As Boolean
    Private _X_Gerar_Codigo_Nome_Cliente_Obs_Nf As Boolean
    Private _X_Status_Situacao_Faturamento_Limite_Credito_Disponivel As Boolean
    Private _X_Zerar_Desconto_Alterar_Forma_Pagamento As Boolean
    Private _X_Atualiza_Valor_Orcamento_Vencimento As Boolean
    Private _X_Faturamento_Rapido As Boolean
    Private _X_Atualiza_Regra_Obs_Gerar_Nf As Boolean
    Private _Ds_Forma_Pagamento As String
    Private _Ds_Carteira As String
    Private _X_Utilizar_Vl_Custo_Digitado As Boolean
    Private _X_Habilitar_Comissao As Boolean
    Private _X_Validar_Estoque_Gerar_Pedido As Boolean
    Private _Vl_Frete As Decimal
    Private _X_Obrigatorio_Informar_Tipo_Orcamento As Boolean
    Private _Cd_Tipo_Orcamento_Padrao As Int32
    Private _Ds_Tipo_Orcamento_Padrao As String
    Private _X_Validar_Melhor_Dia_Forma_Pagamento As Boolean
    Private _Vl_Frete_Tipo_Orcamento As Decimal
    Private _X_Gerar_Nf_Transferencia_Automatica As Boolean
    Private _X_Metodo_Calculo_Margem As Boolean
    Private _Ds_Frete As String
    Private _X_Cancelar_Nota_Fiscal_Vinculada As Boolean
    Private _X_Obrigar_Indicador_Venda as Boolean
    Private _X_Exibir_Adiantamento_Cliente As Boolean
#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Filled from CD_CONFIGURACAO. After the Codigo constructor it equals the requested code when
    ''' a row was found and stays 0 when none was, so 0 here marks an object into which no row was
    ''' copied, or one whose column was NULL.
    ''' </summary>
    Public Property Cd_Configuracao() As Int32
        Get
            Return _Cd_Configuracao
        End Get
        Set(ByVal Value As Int32)
            _Cd_Configuracao = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from CD_EMPRESA, with 0 when the column is NULL or no row was loaded. After the
    ''' two-code constructor it equals CodigoEmpresa for any row that was read, because the WHERE
    ''' clause only returns such rows.
    ''' </summary>
    Public Property Cd_Empresa() As Int32
        Get
            Return _Cd_Empresa
        End Get
        Set(ByVal Value As Int32)
            _Cd_Empresa = Value
        End Set
    End Property
    
    ''' <summary>
    ''' Same rule as Cd_Empresa, for CD_FILIAL and CodigoFilial.
    ''' </summary>
    Public Property Cd_Filial() As Int32
        Get
            Return _Cd_Filial
        End Get
        Set(ByVal Value As Int32)
            _Cd_Filial = Value
        End Set
    End Property

    Public Property Cd_Status_Padrao() As Int32
        Get
            Return _Cd_Status_Padrao
        End Get
        Set(ByVal Value As Int32)
            _Cd_Status_Padrao = Value
        End Set
    End Property

    Public Property Cd_Usuario() As Int32
        Get
            Return _Cd_Usuario
        End Get
        Set(ByVal Value As Int32)
            _Cd_Usuario = Value
        End Set
    End Property

    ''' <summary>
    ''' CD_USUARIOAT is read separately from CD_USUARIO, and each falls back to 0 on NULL on its
    ''' own, so one can be 0 while the other is set.
    ''' </summary>
    Public Property Cd_Usuarioat() As Int32
        Get
            Return _Cd_Usuarioat
        End Get
        Set(ByVal Value As Int32)
            _Cd_Usuarioat = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds DT_CADASTRO. A NULL column takes the value returned by
    ''' Funcoes.Busca_DataHora_Servidor(4) at load time instead, while an object with no row keeps
    ''' DateTime.MinValue. A date near the load time therefore does not prove that the column held a
    ''' date.
    ''' </summary>
    Public Property Dt_Cadastro() As DateTime
        Get
            Return _Dt_Cadastro
        End Get
        Set(ByVal Value As DateTime)
            _Dt_Cadastro = Value
        End Set
    End Property

    ''' <summary>
    ''' Same fallback rule for DT_ATUALIZACAO. Each date makes its own call to the server function,
    ''' so when both columns are NULL the two values come from separate calls and can differ
    ''' slightly.
    ''' </summary>
    Public Property Dt_Atualizacao() As DateTime
        Get
            Return _Dt_Atualizacao
        End Get
        Set(ByVal Value As DateTime)
            _Dt_Atualizacao = Value
        End Set
    End Property

    ''' <summary>
    ''' A NULL DS_FILIAL becomes String.Empty, but with no row loaded the property stays Nothing, so
    ''' calling string members on it without a check can fail after an unmatched load. The same
    ''' split between String.Empty for a NULL column and Nothing for no row holds for every string
    ''' property in this class.
    ''' </summary>
    Public Property Ds_Filial() As String
        Get
            Return _Ds_Filial
        End Get
        Set(ByVal Value As String)
            _Ds_Filial = Value
        End Set
    End Property

    Public Property Ds_Empresa() As String
        Get
            Return _Ds_Empresa
        End Get
        Set(ByVal Value As String)
            _Ds_Empresa = Value
        End Set
    End Property   

    Public Property Ds_Login() As String
        Get
            Return _Ds_Login
        End Get
        Set(ByVal Value As String)
            _Ds_Login = Value
        End Set
    End Property

    Public Property Ds_Loginat() As String
        Get
            Return _Ds_Loginat
        End Get
        Set(ByVal Value As String)
            _Ds_Loginat = Value
        End Set
    End Property

    Public Property Ds_Status_Padrao() As String
        Get
            Return _Ds_Status_Padrao
        End Get
        Set(ByVal Value As String)
            _Ds_Status_Padrao = Value
        End Set
    End Property

    ''' <summary>
    ''' Cd_Serie_Padrao_Nf and Ds_Serie_Padrao_Nf are read from separate columns of the same row.
    ''' Setting one of them through its property does not update the other, so a caller changing the
    ''' code keeps the old text unless it sets both.
    ''' </summary>
    Public Property Cd_Serie_Padrao_Nf() As Integer
        Get
            Return _Cd_Serie_Padrao_Nf
        End Get
        Set(ByVal value As Integer)
            _Cd_Serie_Padrao_Nf = value
        End Set
    End Property

    Public Property Cd_Serie_Padrao_Nfs() As Integer
        Get
            Return _Cd_Serie_Padrao_Nfs
        End Get
        Set(ByVal value As Integer)
            _Cd_Serie_Padrao_Nfs = value
        End Set
    End Property

    Public Property Ds_Serie_Padrao_Nf() As String
        Get
            Return _Ds_Serie_Padrao_Nf
        End Get
        Set(ByVal value As String)
            _Ds_Serie_Padrao_Nf = value
        End Set
    End Property

    Public Property Ds_Serie_Padrao_Nfs() As String
        Get
            Return _Ds_Serie_Padrao_Nfs
        End Get
        Set(ByVal value As String)
            _Ds_Serie_Padrao_Nfs = value
        End Set
    End Property

    ''' <summary>
    ''' Cd_Status_Situacao and Ds_Status_Situacao follow the same pairing as the series properties:
    ''' separate columns, separate fallbacks of 0 and String.Empty, and no link between their
    ''' setters.
    ''' </summary>
    Public Property Cd_Status_Situacao() As Integer
        Get
            Return _Cd_Status_Situacao
        End Get
        Set(ByVal value As Integer)
            _Cd_Status_Situacao = value
        End Set
    End Property

    Public Property Ds_Status_Situacao() As String
        Get
            Return _Ds_Status_Situacao
        End Get
        Set(ByVal value As String)
            _Ds_Status_Situacao = value
        End Set
    End Property

    ''' <summary>
    ''' First of the flags loaded with no NULL check. A NULL X_SUGERIR_OBS_NF_PRODUTO cannot convert
    ''' to Boolean, so the assignment throws, the catch runs, and every property later in the
    ''' loading order keeps its previous value, False or the type default on a new object.
    ''' </summary>
    Public Property X_Sugerir_Obs_Nf_Produto() As Boolean
        Get
            Return _X_Sugerir_Obs_Nf_Produto
        End Get
        Set(ByVal value As Boolean)
            _X_Sugerir_Obs_Nf_Produto = value
        End Set
    End Property

    Public Property Nr_Tela_Orcamento_Abrir() As Integer
        Get
            Return _Nr_Tela_Orcamento_Abrir
        End Get
        Set(ByVal value As Integer)
            _Nr_Tela_Orcamento_Abrir = value
        End Set
    End Property

    Public Property X_Exibir_Itens_Pesquisa() As Boolean
        Get
            Return _X_Exibir_Itens_Pesquisa
        End Get
        Set(ByVal Value As Boolean)
            _X_Exibir_Itens_Pesquisa = Value
        End Set
    End Property

    Public Property X_Obrigar_Informar_Situacao() As Boolean
        Get
            Return _X_Obrigar_Informar_Situacao
        End Get
        Set(ByVal Value As Boolean)
            _X_Obrigar_Informar_Situacao = Value
        End Set
    End Property

    Public Property X_Obs_Carteira_Nf() As Boolean
        Get
            Return _X_Obs_Carteira_Nf
        End Get
        Set(ByVal Value As Boolean)
            _X_Obs_Carteira_Nf = Value
        End Set
    End Property

    Public Property X_Obs_Vendedor_Nf() As Boolean
        Get
            Return _X_Obs_Vendedor_Nf
        End Get
        Set(ByVal Value As Boolean)
            _X_Obs_Vendedor_Nf = Value
        End Set
    End Property

    Public Property X_Obs_Forma_Pagamento_Nf() As Boolean
        Get
            Return _X_Obs_Forma_Pagamento_Nf
        End Get
        Set(ByVal Value As Boolean)
            _X_Obs_Forma_Pagamento_Nf = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as the raw column text. Nothing here parses or checks it, so any format it must have is
    ''' set by the code that reads it.
    ''' </summary>
    Public Property Ds_Validade_Padrao() As String
        Get
            Return _Ds_Validade_Padrao
        End Get
        Set(ByVal Value As String)
            _Ds_Validade_Padrao = Value
        End Set
    End Property

    Public Property X_Gravar_Itens_Pesquisa() As Boolean
        Get
            Return _X_Gravar_Itens_Pesquisa
        End Get
        Set(ByVal Value As Boolean)
            _X_Gravar_Itens_Pesquisa = Value
        End Set
    End Property

    Public Property Nr_Relatorio_Padrao() As Integer
        Get
            Return _Nr_Relatorio_Padrao
        End Get
        Set(ByVal value As Integer)
            _Nr_Relatorio_Padrao = value
        End Set
    End Property

    Public Property X_Valida_Estoque() As Boolean
        Get
            Return _X_Valida_Estoque
        End Get
        Set(ByVal value As Boolean)
            _X_Valida_Estoque = value
        End Set
    End Property

    ''' <summary>
    ''' Cd_Carteira is assigned early in the row loop and Ds_Carteira much later, so an exception on
    ''' a flag between them leaves the code filled and its text still at its previous value, Nothing
    ''' on a new object.
    ''' </summary>
    Public Property Cd_Carteira() As Integer
        Get
            Return _Cd_Carteira
        End Get
        Set(ByVal value As Integer)
            _Cd_Carteira = value
        End Set
    End Property

    Public Property Cd_Forma_Pagamento() As Integer
        Get
            Return _Cd_Forma_Pagamento
        End Get
        Set(ByVal value As Integer)
            _Cd_Forma_Pagamento = value
        End Set
    End Property

    Public Property Cd_Frete() As Integer
        Get
            Return _Cd_Frete
        End Get
        Set(ByVal value As Integer)
            _Cd_Frete = value
        End Set
    End Property

    Public Property Ds_Impostos_Padrao() As String
        Get
            Return _Ds_Impostos_Padrao
        End Get
        Set(ByVal value As String)
            _Ds_Impostos_Padrao = value
        End Set
    End Property

    Public Property X_Emitir_Som_Alerta_Orcamento_Pendente() As Boolean
        Get
            Return _X_Emitir_Som_Alerta_Orcamento_Pendente
        End Get
        Set(ByVal value As Boolean)
            _X_Emitir_Som_Alerta_Orcamento_Pendente = value
        End Set
    End Property

    Public Property X_Validar_Saldo_Importacao_Parcial() As Boolean
        Get
            Return _X_Validar_Saldo_Importacao_Parcial
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Saldo_Importacao_Parcial = value
        End Set
    End Property

    Public Property X_Permitir_Gerar_Solicitacao_Transferencia_Diferenca_Estoque() As Boolean
        Get
            Return _X_Permitir_Gerar_Solicitacao_Transferencia_Diferenca_Estoque
        End Get
        Set(ByVal value As Boolean)
            _X_Permitir_Gerar_Solicitacao_Transferencia_Diferenca_Estoque = value
        End Set
    End Property

    Public Property X_Validar_Carteira_Forma_Pagamento() As Boolean
        Get
            Return _X_Validar_Carteira_Forma_Pagamento
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Carteira_Forma_Pagamento = value
        End Set
    End Property

    Public Property X_Finalizar_Autorizar() As Boolean
        Get
            Return _X_Finalizar_Autorizar
        End Get
        Set(ByVal value As Boolean)
            _X_Finalizar_Autorizar = value
        End Set
    End Property

    Public Property X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto() As Boolean
        Get
            Return _X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto
        End Get
        Set(ByVal value As Boolean)
            _X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal property. A NULL VL_SERVICOS_AVISTA yields the Integer 0 from the fallback, which
    ''' widens to a Decimal 0 without loss.
    ''' </summary>
    Public Property Vl_Servicos_Avista() As Decimal
        Get
            Return _Vl_Servicos_Avista
        End Get
        Set(ByVal value As Decimal)
            _Vl_Servicos_Avista = value
        End Set
    End Property

    Public Property X_Finalizar_Orcamento_Gerar_Pedido() As Boolean
        Get
            Return _X_Finalizar_Orcamento_Gerar_Pedido
        End Get
        Set(ByVal value As Boolean)
            _X_Finalizar_Orcamento_Gerar_Pedido = value
        End Set
    End Property

    Public Property X_Validar_Vencimento() As Boolean
        Get
            Return _X_Validar_Vencimento
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Vencimento = value
        End Set
    End Property

    ''' <summary>
    ''' 0 when NR_DIAS_PADRAO_VENCIMENTO is NULL, which is also the value an unmatched load leaves,
    ''' so 0 alone does not tell those two cases apart.
    ''' </summary>
    Public Property Nr_Dias_Padrao_Vencimento() As Integer
        Get
            Return _Nr_Dias_Padrao_Vencimento
        End Get
        Set(ByVal value As Integer)
            _Nr_Dias_Padrao_Vencimento = value
        End Set
    End Property

    Public Property X_Validar_Promocao_Gravar_Itens_Pesquisa() As Boolean
        Get
            Return _X_Validar_Promocao_Gravar_Itens_Pesquisa
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Promocao_Gravar_Itens_Pesquisa = value
        End Set
    End Property

    Public Property X_Atualizar_Valores_Faturar_Orcamento_Vencido() As Boolean
        Get
            Return _X_Atualizar_Valores_Faturar_Orcamento_Vencido
        End Get
        Set(ByVal value As Boolean)
            _X_Atualizar_Valores_Faturar_Orcamento_Vencido = value
        End Set
    End Property

    Public Property X_Validar_Vendas_Aprazo() As Boolean
        Get
            Return _X_Validar_Vendas_Aprazo
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Vendas_Aprazo = value
        End Set
    End Property

    Public Property X_Validar_Comissao_Tabela_Preco() As Boolean
        Get
            Return _X_Validar_Comissao_Tabela_Preco
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Comissao_Tabela_Preco = value
        End Set
    End Property

    Public Property X_Validar_Desconto_Vl_Minimo_Venda() As Boolean
        Get
            Return _X_Validar_Desconto_Vl_Minimo_Venda
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Desconto_Vl_Minimo_Venda = value
        End Set
    End Property

    Public Property X_Habilitar_Desconto_Janela_Gravar_Itens() As Boolean
        Get
            Return _X_Habilitar_Desconto_Janela_Gravar_Itens
        End Get
        Set(ByVal value As Boolean)
            _X_Habilitar_Desconto_Janela_Gravar_Itens = value
        End Set
    End Property

    ''' <summary>
    ''' Read with the same NULL-to-0 rule as the other integer counts; the class stores the number
    ''' only and applies no range to it.
    ''' </summary>
    Public Property Nr_Registros_Historico_Ultimas_Vendas_Orcamentos() As Integer
        Get
            Return _Nr_Registros_Historico_Ultimas_Vendas_Orcamentos
        End Get
        Set(ByVal value As Integer)
            _Nr_Registros_Historico_Ultimas_Vendas_Orcamentos = value
        End Set
    End Property

    Public Property X_Exibir_Consulta_Estoque_Lotes() As Boolean
        Get
            Return _X_Exibir_Consulta_Estoque_Lotes
        End Get
        Set(ByVal value As Boolean)
            _X_Exibir_Consulta_Estoque_Lotes = value
        End Set
    End Property

    Public Property X_Exportar_Obs_Item() As Boolean
        Get
            Return _X_Exportar_Obs_Item
        End Get
        Set(ByVal value As Boolean)
            _X_Exportar_Obs_Item = value
        End Set
    End Property

    Public Property X_Gerar_Codigo_Nome_Cliente_Obs_Nf() As Boolean
        Get
            Return _X_Gerar_Codigo_Nome_Cliente_Obs_Nf
        End Get
        Set(ByVal value As Boolean)
            _X_Gerar_Codigo_Nome_Cliente_Obs_Nf = value
        End Set
    End Property

    Public Property X_Status_Situacao_Faturamento_Limite_Credito_Disponivel() As Boolean
        Get
            Return _X_Status_Situacao_Faturamento_Limite_Credito_Disponivel
        End Get
        Set(ByVal value As Boolean)
            _X_Status_Situacao_Faturamento_Limite_Credito_Disponivel = value
        End Set
    End Property

    Public Property X_Zerar_Desconto_Alterar_Forma_Pagamento() As Boolean
        Get
            Return _X_Zerar_Desconto_Alterar_Forma_Pagamento
        End Get
        Set(ByVal value As Boolean)
            _X_Zerar_Desconto_Alterar_Forma_Pagamento = value
        End Set
    End Property

    Public Property X_Atualiza_Valor_Orcamento_Vencimento() As Boolean
        Get
            Return _X_Atualiza_Valor_Orcamento_Vencimento
        End Get
        Set(ByVal value As Boolean)
            _X_Atualiza_Valor_Orcamento_Vencimento = value
        End Set
    End Property

    Public Property X_Faturamento_Rapido() As Boolean
        Get
            Return _X_Faturamento_Rapido
        End Get
        Set(ByVal value As Boolean)
            _X_Faturamento_Rapido = value
        End Set
    End Property

    Public Property X_Atualiza_Regra_Obs_Gerar_Nf() As Boolean
        Get
            Return _X_Atualiza_Regra_Obs_Gerar_Nf
        End Get
        Set(ByVal value As Boolean)
            _X_Atualiza_Regra_Obs_Gerar_Nf = value
        End Set
    End Property

    ''' <summary>
    ''' Ds_Forma_Pagamento is assigned near the end of the loop, long after Cd_Forma_Pagamento, so
    ''' the same partial state as for the carteira pair can arise when a flag between them fails.
    ''' </summary>
    Public Property Ds_Forma_Pagamento() As String
        Get
            Return _Ds_Forma_Pagamento
        End Get
        Set(ByVal value As String)
            _Ds_Forma_Pagamento = value
        End Set
    End Property

    Public Property Ds_Carteira() As String
        Get
            Return _Ds_Carteira
        End Get
        Set(ByVal value As String)
            _Ds_Carteira = value
        End Set
    End Property

    Public Property X_Utilizar_Vl_Custo_Digitado() As Boolean
        Get
            Return _X_Utilizar_Vl_Custo_Digitado
        End Get
        Set(ByVal value As Boolean)
            _X_Utilizar_Vl_Custo_Digitado = value
        End Set
    End Property

    Public Property X_Habilitar_Comissao() As Boolean
        Get
            Return _X_Habilitar_Comissao
        End Get
        Set(ByVal value As Boolean)
            _X_Habilitar_Comissao = value
        End Set
    End Property

    Public Property X_Validar_Estoque_Gerar_Pedido() As Boolean
        Get
            Return _X_Validar_Estoque_Gerar_Pedido
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Estoque_Gerar_Pedido = value
        End Set
    End Property

    ''' <summary>
    ''' Vl_Frete and Vl_Frete_Tipo_Orcamento come from two different columns and are stored
    ''' separately; nothing in this class chooses between them or derives one from the other.
    ''' </summary>
    Public Property Vl_Frete() As Decimal
        Get
            Return _Vl_Frete
        End Get
        Set(ByVal value As Decimal)
            _Vl_Frete = value
        End Set
    End Property

    Public Property X_Obrigatorio_Informar_Tipo_Orcamento() As Boolean
        Get
            Return _X_Obrigatorio_Informar_Tipo_Orcamento
        End Get
        Set(ByVal value As Boolean)
            _X_Obrigatorio_Informar_Tipo_Orcamento = value
        End Set
    End Property

    ''' <summary>
    ''' Declared as Int32, the same type as Integer in Visual Basic, so it converts the column value
    ''' with the same rules as the other code properties.
    ''' </summary>
    Public Property Cd_Tipo_Orcamento_Padrao() As Int32
        Get
            Return _Cd_Tipo_Orcamento_Padrao
        End Get
        Set(ByVal value As Int32)
            _Cd_Tipo_Orcamento_Padrao = value
        End Set
    End Property

    Public Property Ds_Tipo_Orcamento_Padrao() As String
        Get
            Return _Ds_Tipo_Orcamento_Padrao
        End Get
        Set(ByVal value As String)
            _Ds_Tipo_Orcamento_Padrao = value
        End Set
    End Property

    Public Property X_Validar_Melhor_Dia_Forma_Pagamento() As Boolean
        Get
            Return _X_Validar_Melhor_Dia_Forma_Pagamento
        End Get
        Set(ByVal value As Boolean)
            _X_Validar_Melhor_Dia_Forma_Pagamento = value
        End Set
    End Property

    Public Property Vl_Frete_Tipo_Orcamento() As Decimal
        Get
            Return _Vl_Frete_Tipo_Orcamento
        End Get
        Set(ByVal value As Decimal)
            _Vl_Frete_Tipo_Orcamento = value
        End Set
    End Property

    ''' <summary>
    ''' The only flag loaded with a NULL guard. A NULL X_GERAR_NF_TRANSFERENCIA_AUTOMATICA yields
    ''' the Integer 0, which converts to False, so this flag alone cannot stop the load on a NULL.
    ''' </summary>
    Public Property X_Gerar_Nf_Transferencia_Automatica() As Boolean
        Get
            Return _X_Gerar_Nf_Transferencia_Automatica
        End Get
        Set(ByVal value As Boolean)
            _X_Gerar_Nf_Transferencia_Automatica = value
        End Set
    End Property

    ''' <summary>
    ''' Being a Boolean, it holds only two states from its column, and this class attaches no
    ''' meaning to either of them.
    ''' </summary>
    Public Property X_Metodo_Calculo_Margem() As Boolean
        Get
            Return _X_Metodo_Calculo_Margem
        End Get
        Set(ByVal value As Boolean)
            _X_Metodo_Calculo_Margem = value
        End Set
    End Property

    ''' <summary>
    ''' Ds_Frete is assigned near the end of the loop while Cd_Frete is set early, so a failure
    ''' between them leaves the code filled and this text unchanged.
    ''' </summary>
    Public Property Ds_Frete() As String
        Get
            Return _Ds_Frete
        End Get
        Set(ByVal value As String)
            _Ds_Frete = value
        End Set
    End Property

    Public Property X_Cancelar_Nota_Fiscal_Vinculada() As Boolean
        Get
            Return _X_Cancelar_Nota_Fiscal_Vinculada
        End Get
        Set(ByVal value As Boolean)
            _X_Cancelar_Nota_Fiscal_Vinculada = value
        End Set
    End Property

    ''' <summary>
    ''' Among the last values assigned, so an exception anywhere earlier in the row leaves it at its
    ''' prior value, False on a new object.
    ''' </summary>
    Public Property X_Obrigar_Indicador_Venda() as Boolean
        Get
            Return _X_Obrigar_Indicador_Venda
        End Get
        Set (ByVal value as Boolean)
            _X_Obrigar_Indicador_Venda = value
        End Set
    End Property

    ''' <summary>
    ''' Assigned last for each row; reaching this assignment means every earlier column of that row
    ''' was copied without an exception.
    ''' </summary>
    Public Property X_Exibir_Adiantamento_Cliente() as Boolean
        Get
            Return _X_Exibir_Adiantamento_Cliente
        End Get
        Set (ByVal value as Boolean)
            _X_Exibir_Adiantamento_Cliente = value
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Builds the query text but does not run it. Codigo is formatted as decimal text: 15 gives
    ''' "... WHERE CD_CONFIGURACAO = 15" and -2 gives "... = -2". Because the parameter is an
    ''' Integer, only digits and a sign can reach the SQL text. SELECT * returns every column the
    ''' view has, and CarregarConfiguracoes then raises an error on any column it names that the
    ''' view does not return.
    ''' </summary>
    Private Function ObterConfiguracao(Codigo As Integer) As String
        Return "SELECT * FROM SEL_CONFIGURACOES_ORCAMENTOS WHERE CD_CONFIGURACAO = " & Codigo
    End Function

    ''' <summary>
    ''' Example: CodigoEmpresa 1 and CodigoFilial 3 produce "... WHERE CD_EMPRESA = 1 AND CD_FILIAL
    ''' = 3". This condition can match several rows; the loop in CarregarConfiguracoes decides which
    ''' one's values remain.
    ''' </summary>
    Private Function ObterConfiguracao(CodigoEmpresa As Integer, CodigoFilial As Integer) As String
        Return "SELECT * FROM SEL_CONFIGURACOES_ORCAMENTOS WHERE CD_EMPRESA = " & CodigoEmpresa & " AND CD_FILIAL = " & CodigoFilial
    End Function

    ''' <summary>
    ''' Needs ConexaoBd.CnBanco to hold a usable connection before any loading constructor runs,
    ''' since opening the recordset on anything else throws and the error path is taken. The sub
    ''' returns no value: its only output is the properties it sets and the error report.
    ''' </summary>
    Private Sub CarregarConfiguracoes(SqlQuery As String)
        ' A new recordset is created for each call and is closed and released in Finally, so none
        ' outlives the constructor that triggered the load.
        Dim Reg As New ADODB.Recordset

        Try
            With Reg
                ' 1 is adStateOpen in ADO. Closing first lets Open run on a recordset that was
                ' left open; for the freshly created one above this check does not fire.
                If .State = 1 Then .Close()

                ' The recordset borrows the shared connection and does not own it, so the Finally
                ' block closes only the recordset and never the connection.
                .ActiveConnection = ConexaoBd.CnBanco
                ' 3 is adUseClient: the rows are fetched to the client, which lets RecordCount
                ' below report the real number of rows, where a server-side cursor can report -1.
                .CursorLocation = 3
                ' The two 2s are adOpenDynamic and adLockPessimistic. With a client-side cursor
                ' ADO supplies a static cursor whatever type is requested, and the rows are only
                ' read here; nothing is edited or saved through this recordset.
                .Open(SqlQuery, , 2, 2)

                ' With zero rows the loop is skipped entirely, so every property keeps its value
                ' from before the call, which on a new object means the type defaults.
                If .RecordCount > 0 Then
                    ' Each row overwrites all properties. Example: two rows for CD_EMPRESA 1 and
                    ' CD_FILIAL 3 are both copied in turn, and only the second row's values remain
                    ' after the loop.
                    While Not .EOF
                        ' In each guarded line, IsDBNull picks either the column value or a
                        ' fallback. The If result is an Object here, and its conversion to the
                        ' property type happens on assignment, so a value that cannot convert
                        ' raises an exception into the catch. Each guarded line reads the field
                        ' twice, once for the test and once for the value.
                        Cd_Configuracao = If(Not IsDBNull(Reg.Fields("CD_CONFIGURACAO").Value), Reg.Fields("CD_CONFIGURACAO").Value, 0)
                        Cd_Empresa = If(Not IsDBNull(Reg.Fields("CD_EMPRESA").Value), Reg.Fields("CD_EMPRESA").Value, 0)
                        Cd_Filial = If(Not IsDBNull(Reg.Fields("CD_FILIAL").Value), Reg.Fields("CD_FILIAL").Value, 0)
                        Cd_Status_Padrao = If(Not IsDBNull(Reg.Fields("CD_STATUS_PADRAO").Value), Reg.Fields("CD_STATUS_PADRAO").Value, 0)
                        Cd_Usuario = If(Not IsDBNull(Reg.Fields("CD_USUARIO").Value), Reg.Fields("CD_USUARIO").Value, 0)
                        Cd_Usuarioat = If(Not IsDBNull(Reg.Fields("CD_USUARIOAT").Value), Reg.Fields("CD_USUARIOAT").Value, 0)
                        ' The If operator evaluates only the branch it picks, so
                        ' Funcoes.Busca_DataHora_Servidor(4) is called only when DT_CADASTRO is
                        ' NULL, not on every row.
                        Dt_Cadastro = If(Not IsDBNull(Reg.Fields("DT_CADASTRO").Value), Reg.Fields("DT_CADASTRO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Dt_Atualizacao = If(Not IsDBNull(Reg.Fields("DT_ATUALIZACAO").Value), Reg.Fields("DT_ATUALIZACAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        ' String columns use String.Empty as their fallback, so after a successful
                        ' load no string property is Nothing.
                        Ds_Filial = If(Not IsDBNull(Reg.Fields("DS_FILIAL").Value), Reg.Fields("DS_FILIAL").Value, String.Empty)
                        Ds_Empresa = If(Not IsDBNull(Reg.Fields("DS_EMPRESA").Value), Reg.Fields("DS_EMPRESA").Value, String.Empty)
                        Ds_Login = If(Not IsDBNull(Reg.Fields("DS_LOGIN").Value), Reg.Fields("DS_LOGIN").Value, String.Empty)
                        Ds_Loginat = If(Not IsDBNull(Reg.Fields("DS_LOGINAT").Value), Reg.Fields("DS_LOGINAT").Value, String.Empty)
                        Ds_Status_Padrao = If(Not IsDBNull(Reg.Fields("DS_STATUS_PADRAO").Value), Reg.Fields("DS_STATUS_PADRAO").Value, String.Empty)
                        Cd_Serie_Padrao_Nf = If(Not IsDBNull(Reg.Fields("CD_SERIE_PADRAO_NF").Value), Reg.Fields("CD_SERIE_PADRAO_NF").Value, 0)
                        Cd_Serie_Padrao_Nfs = If(Not IsDBNull(Reg.Fields("CD_SERIE_PADRAO_NFS").Value), Reg.Fields("CD_SERIE_PADRAO_NFS").Value, 0)
                        Ds_Serie_Padrao_Nf = If(Not IsDBNull(Reg.Fields("DS_SERIE_PADRAO_NF").Value), Reg.Fields("DS_SERIE_PADRAO_NF").Value, String.Empty)
                        Ds_Serie_Padrao_Nfs = If(Not IsDBNull(Reg.Fields("DS_SERIE_PADRAO_NFS").Value), Reg.Fields("DS_SERIE_PADRAO_NFS").Value, String.Empty)
                        Cd_Status_Situacao = If(Not IsDBNull(Reg.Fields("CD_STATUS_SITUACAO").Value), Reg.Fields("CD_STATUS_SITUACAO").Value, 0)
                        Ds_Status_Situacao = If(Not IsDBNull(Reg.Fields("DS_STATUS_SITUACAO").Value), Reg.Fields("DS_STATUS_SITUACAO").Value, String.Empty)
                        ' Assigned directly with no IsDBNull test: a NULL here throws on
                        ' conversion, and the assignments after it in this row are skipped.
                        X_Sugerir_Obs_Nf_Produto = Reg.Fields("X_SUGERIR_OBS_NF_PRODUTO").Value
                        Nr_Tela_Orcamento_Abrir = If(Not IsDBNull(Reg.Fields("NR_TELA_ORCAMENTO_ABRIR").Value), Reg.Fields("NR_TELA_ORCAMENTO_ABRIR").Value, 0)
                        X_Exibir_Itens_Pesquisa = Reg.Fields("X_EXIBIR_ITENS_PESQUISA").Value
                        X_Obrigar_Informar_Situacao = Reg.Fields("X_OBRIGAR_INFORMAR_SITUACAO").Value
                        X_Obs_Carteira_Nf = Reg.Fields("X_OBS_CARTEIRA_NF").Value
                        X_Obs_Vendedor_Nf = Reg.Fields("X_OBS_VENDEDOR_NF").Value
                        X_Obs_Forma_Pagamento_Nf = Reg.Fields("X_OBS_FORMA_PAGAMENTO_NF").Value
                        Ds_Validade_Padrao = If(Not IsDBNull(Reg.Fields("DS_VALIDADE_PADRAO").Value), Reg.Fields("DS_VALIDADE_PADRAO").Value, String.Empty)
                        X_Gravar_Itens_Pesquisa = Reg.Fields("X_GRAVAR_ITENS_PESQUISA").Value
                        Nr_Relatorio_Padrao = If(Not IsDBNull(Reg.Fields("NR_RELATORIO_PADRAO").Value), Reg.Fields("NR_RELATORIO_PADRAO").Value, 0)
                        X_Valida_Estoque = Reg.Fields("X_VALIDA_ESTOQUE").Value
                        Cd_Carteira = If(Not IsDBNull(Reg.Fields("CD_CARTEIRA").Value), Reg.Fields("CD_CARTEIRA").Value, 0)
                        Cd_Forma_Pagamento = If(Not IsDBNull(Reg.Fields("CD_FORMA_PAGAMENTO").Value), Reg.Fields("CD_FORMA_PAGAMENTO").Value, 0)
                        Cd_Frete = If(Not IsDBNull(Reg.Fields("CD_FRETE").Value), Reg.Fields("CD_FRETE").Value, 0)
                        Ds_Impostos_Padrao = If(Not IsDBNull(Reg.Fields("DS_IMPOSTOS_PADRAO").Value), Reg.Fields("DS_IMPOSTOS_PADRAO").Value, String.Empty)
                        X_Emitir_Som_Alerta_Orcamento_Pendente = Reg.Fields("X_EMITIR_SOM_ALERTA_ORCAMENTO_PENDENTE").Value
                        X_Validar_Saldo_Importacao_Parcial = Reg.Fields("X_VALIDAR_SALDO_IMPORTACAO_PARCIAL").Value
                        X_Permitir_Gerar_Solicitacao_Transferencia_Diferenca_Estoque = Reg.Fields("X_PERMITIR_GERAR_SOLICITACAO_TRANSFERENCIA_DIFERENCA_ESTOQUE").Value
                        X_Validar_Carteira_Forma_Pagamento = Reg.Fields("X_VALIDAR_CARTEIRA_FORMA_PAGAMENTO").Value
                        X_Finalizar_Autorizar = Reg.Fields("X_FINALIZAR_AUTORIZAR").Value
                        X_Atualizar_Valores_Tabela_Preco_Alterar_Fr_Pagto = Reg.Fields("X_ATUALIZAR_VALORES_TABELA_PRECO_ALTERAR_FR_PAGTO").Value
                        ' The Integer 0 fallback widens to a Decimal on assignment, so a NULL
                        ' value becomes 0 with no rounding involved.
                        Vl_Servicos_Avista = If(Not IsDBNull(Reg.Fields("VL_SERVICOS_AVISTA").Value), Reg.Fields("VL_SERVICOS_AVISTA").Value, 0)
                        X_Finalizar_Orcamento_Gerar_Pedido = Reg.Fields("X_FINALIZAR_ORCAMENTO_GERAR_PEDIDO").Value
                        X_Validar_Vencimento = Reg.Fields("X_VALIDAR_VENCIMENTO").Value
                        Nr_Dias_Padrao_Vencimento = If(Not IsDBNull(Reg.Fields("NR_DIAS_PADRAO_VENCIMENTO").Value), Reg.Fields("NR_DIAS_PADRAO_VENCIMENTO").Value, 0)
                        X_Validar_Promocao_Gravar_Itens_Pesquisa = Reg.Fields("X_VALIDAR_PROMOCAO_GRAVAR_ITENS_PESQUISA").Value
                        X_Atualizar_Valores_Faturar_Orcamento_Vencido = Reg.Fields("X_ATUALIZAR_VALORES_FATURAR_ORCAMENTO_VENCIDO").Value
                        X_Validar_Vendas_Aprazo = Reg.Fields("X_VALIDAR_VENDAS_APRAZO").Value
                        X_Validar_Comissao_Tabela_Preco = Reg.Fields("X_VALIDAR_COMISSAO_TABELA_PRECO").Value
                        X_Validar_Desconto_Vl_Minimo_Venda = Reg.Fields("X_VALIDAR_DESCONTO_VL_MINIMO_VENDA").Value
                        X_Habilitar_Desconto_Janela_Gravar_Itens = Reg.Fields("X_HABILITAR_DESCONTO_JANELA_GRAVAR_ITENS").Value
                        Nr_Registros_Historico_Ultimas_Vendas_Orcamentos = If(Not IsDBNull(Reg.Fields("NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_ORCAMENTOS").Value), Reg.Fields("NR_REGISTROS_HISTORICO_ULTIMAS_VENDAS_ORCAMENTOS").Value, 0)
                        X_Exibir_Consulta_Estoque_Lotes = Reg.Fields("X_EXIBIR_CONSULTA_ESTOQUE_LOTES").Value
                        X_Exportar_Obs_Item = Reg.Fields("X_EXPORTAR_OBS_ITEM").Value
                        X_Gerar_Codigo_Nome_Cliente_Obs_Nf = Reg.Fields("X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF").Value
                        X_Status_Situacao_Faturamento_Limite_Credito_Disponivel = Reg.Fields("X_STATUS_SITUACAO_FATURAMENTO_LIMITE_CREDITO_DISPONIVEL").Value
                        X_Zerar_Desconto_Alterar_Forma_Pagamento = Reg.Fields("X_ZERAR_DESCONTO_ALTERAR_FORMA_PAGAMENTO").Value
                        X_Atualiza_Valor_Orcamento_Vencimento = Reg.Fields("X_ATUALIZA_VALOR_ORCAMENTO_VENCIMENTO").Value
                        X_Faturamento_Rapido = Reg.Fields("X_FATURAMENTO_RAPIDO").Value
                        X_Atualiza_Regra_Obs_Gerar_Nf = Reg.Fields("X_ATUALIZA_REGRA_OBS_GERAR_NF").Value
                        Ds_Forma_Pagamento = If(Not IsDBNull(Reg.Fields("DS_FORMA_PAGAMENTO").Value), Reg.Fields("DS_FORMA_PAGAMENTO").Value, String.Empty)
                        Ds_Carteira = If(Not IsDBNull(Reg.Fields("DS_CARTEIRA").Value), Reg.Fields("DS_CARTEIRA").Value, String.Empty)
                        X_Utilizar_Vl_Custo_Digitado = Reg.Fields("X_UTILIZAR_VL_CUSTO_DIGITADO").Value
                        X_Habilitar_Comissao = Reg.Fields("X_HABILITAR_COMISSAO").Value
                        X_Validar_Estoque_Gerar_Pedido = Reg.Fields("X_VALIDAR_ESTOQUE_GERAR_PEDIDO").Value
                        Vl_Frete = If(Not IsDBNull(Reg.Fields("VL_FRETE").Value), Reg.Fields("VL_FRETE").Value, 0)
                        X_Obrigatorio_Informar_Tipo_Orcamento = Reg.Fields("X_OBRIGATORIO_INFORMAR_TIPO_ORCAMENTO").Value
                        Cd_Tipo_Orcamento_Padrao = If(Not IsDBNull(Reg.Fields("CD_TIPO_ORCAMENTO_PADRAO").Value), Reg.Fields("CD_TIPO_ORCAMENTO_PADRAO").Value, 0)
                        Ds_Tipo_Orcamento_Padrao = If(Not IsDBNull(Reg.Fields("DS_TIPO_ORCAMENTO_PADRAO").Value), Reg.Fields("DS_TIPO_ORCAMENTO_PADRAO").Value, String.Empty)
                        X_Validar_Melhor_Dia_Forma_Pagamento = Reg.Fields("X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO").Value
                        Vl_Frete_Tipo_Orcamento = If(Not IsDBNull(Reg.Fields("VL_FRETE_TIPO_ORCAMENTO").Value), Reg.Fields("VL_FRETE_TIPO_ORCAMENTO").Value, 0)
                        ' Unlike the other flags, this one has a NULL guard; its fallback 0
                        ' becomes False when assigned to the Boolean property.
                        X_Gerar_Nf_Transferencia_Automatica = If(Not IsDBNull(Reg.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value), Reg.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value, 0)
                        X_Metodo_Calculo_Margem = Reg.Fields("X_METODO_CALCULO_MARGEM").Value
                        Ds_Frete = If(Not IsDBNull(Reg.Fields("DS_FRETE").Value), Reg.Fields("DS_FRETE").Value, String.Empty)
                        X_Cancelar_Nota_Fiscal_Vinculada = Reg.Fields("X_CANCELAR_NOTA_FISCAL_VINCULADA").Value
                        X_Obrigar_Indicador_Venda = Reg.Fields("X_OBRIGAR_INDICADOR_VENDA").Value
                        X_Exibir_Adiantamento_Cliente = Reg.Fields("X_EXIBIR_ADIANTAMENTO_CLIENTE").Value
                        ' Advances to the next row; without it EOF would never become True and the
                        ' loop would not end.
                        .MoveNext()
                    End While
                End If
            End With
        Catch ex As Exception
            ' True requests file and line information; the trace is built from the caught
            ' exception rather than from the current stack.
            _st = New StackTrace(ex, True)
            ' GetType(OrcamentoConfiguracao).Name and GetCurrentMethod.Name yield
            ' "OrcamentoConfiguracao" and "CarregarConfiguracoes", so the message names this class
            ' and this method whatever constructor led here.
            Dim strMsg As String = jalneMex.Erros.TratarErro(GetType(OrcamentoConfiguracao).Name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex, _st)
            ' The exception is reported here and not rethrown, so the constructor that called this
            ' method returns normally with a partly loaded or still default object.
            Call Trata_Erros(strMsg, "", Nothing)
        Finally
            ' This runs on both the success and the error path, so the recordset, if it opened, is
            ' closed whether or not loading finished.
            If Reg.State = 1 Then Reg.Close()
            ' Drops the local reference once the close above has run, which ends this method's use
            ' of the recordset on every path.
            Reg = Nothing
        End Try

    End Sub

#End Region

End Class
