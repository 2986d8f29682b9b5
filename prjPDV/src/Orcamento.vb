''' <summary>
''' Holds one Orcamento row read from SEL_ORCAMENTOS, with most properties mirroring a column, plus
''' two lists of OrcamentoItens and OrcamentoServicos. Control runs through two property setters. A
''' new Cd_Orcamento raises PropertyChanged, and ObterOrcamento then copies the matching row into
''' the properties. A new Cd_Forma_Pagamento raises PropertyChanged and builds a fresh
''' FormaDePagamento. Both paths end in Inicializar, which replaces Itens and Servicos with empty
''' lists, so anything added before either code changes is dropped. The public constructor sets the
''' code first, which triggers the load, then applies any nonzero company and branch overrides and
''' resets the lists once more.
''' </summary>
Public Class Orcamento
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Holds a stack trace with source file details where the runtime has them. It starts as the
    ''' trace of the construction call. ObterOrcamento's catch replaces it with the trace of the
    ''' caught exception, which is then handed to the error formatter. Because it is an instance
    ''' field, the last failure's trace stays on the object after the load returns.
    ''' </summary>
    Private _st As New Diagnostics.StackTrace(True)
    ''' <summary>
    ''' Raised only from OnPropertyChange, so only changes to Cd_Orcamento and Cd_Forma_Pagamento
    ''' are announced. Every other setter stores silently, and a bound view will not refresh for
    ''' those properties. No handler can be attached while the constructor runs, so the first load
    ''' raises it to no one.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Private, so outside code must supply a code to create an instance. It skips Inicializar, so
    ''' an instance made through it has Itens and Servicos equal to Nothing until Inicializar runs.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Builds the object and, when the code is nonzero, fills it from the database through the
    ''' Cd_Orcamento setter. Example: New(42, 5) changes Cd_Orcamento from 0 to 42, which loads row
    ''' 42 (say CD_EMPRESA 2 and CD_FILIAL 3). It then replaces Cd_Empresa with 5 and keeps
    ''' Cd_Filial at 3, because that argument is 0. New(0) loads nothing, because the setter sees no
    ''' change from the starting 0 and every property keeps its default.
    ''' </summary>
    Public Sub New(ByVal Codigo_Orcamento As Long, Optional ByVal Codigo_Empresa As Integer = 0, Optional ByVal Codigo_Filial As Integer = 0)
        ' Has to run before the overrides below. The load it triggers writes Cd_Empresa and
        ' Cd_Filial from the row, so assigning the arguments first would see them overwritten by
        ' the row's values.
        Me.Cd_Orcamento = Codigo_Orcamento
        ' Zero means keep the value the row supplied; a nonzero argument replaces it after the
        ' load. Only the code changes: Ds_Empresa and the other company text still come from the
        ' loaded row.
        If Codigo_Empresa <> 0 Then
            Me.Cd_Empresa = Codigo_Empresa
        End If
        ' Same rule for the branch: 0 keeps the row's CD_FILIAL and anything else wins. Ds_Filial
        ' and the *_Filial address values still describe the loaded row's branch.
        If Codigo_Filial <> 0 Then
            Me.Cd_Filial = Codigo_Filial
        End If
        ' Makes sure both lists exist even when no load happened, as with a code of 0. After a
        ' load, OnPropertyChange has already replaced the lists, so this is a further reset. An
        ' object returned by this constructor never holds items.
        Inicializar()
    End Sub

    'Implementação da propriedade _Cd_Orcamento com encapsulamento
    Private _Cd_Orcamento As Long = 0
    ''' <summary>
    ''' Key of the record. A real change reloads every mapped column from SEL_ORCAMENTOS and empties
    ''' Itens and Servicos. If the new code matches no row, only this key changes and the other
    ''' properties keep the previous record's values, so the object can pair a new code with old
    ''' data.
    ''' </summary>
    Public Property Cd_Orcamento As Long
        Get
            Return _Cd_Orcamento
        End Get
        Set(ByVal value As Long)
            ' The change check stops recursion. ObterOrcamento assigns the loaded CD_ORCAMENTO
            ' back to this property, and because it equals the value just set, the setter does
            ' nothing the second time.
            If Not value = Me._Cd_Orcamento Then
                ' Stored before the notification, so handlers reading Cd_Orcamento inside
                ' PropertyChanged already see the new code.
                Me._Cd_Orcamento = value
                ' Handlers are told of the change before the row is read. A handler that reads
                ' other properties at that moment sees the previous record's values, or the
                ' defaults on a new object.
                OnPropertyChange("Cd_Orcamento", value)
            End If
        End Set
    End Property

    'Implementação da propriedade _Cd_Empresa com encapsulamento
    Private _Cd_Empresa As Integer
    ''' <summary>
    ''' Plain storage with no notification. ObterOrcamento fills it from CD_EMPRESA (0 when null),
    ''' and the constructor may then overwrite it with a nonzero argument.
    ''' </summary>
    Public Property Cd_Empresa As Integer
        Get
            Return _Cd_Empresa
        End Get
        Set(ByVal value As Integer)
            _Cd_Empresa = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Filial com encapsulamento
    Private _Cd_Filial As Integer
    ''' <summary>
    ''' Filled from CD_FILIAL (0 when null) and possibly overridden by the constructor afterwards.
    ''' Changing it raises no event and reloads nothing.
    ''' </summary>
    Public Property Cd_Filial As Integer
        Get
            Return _Cd_Filial
        End Get
        Set(ByVal value As Integer)
            _Cd_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Status com encapsulamento
    Private _Cd_Status As Integer
    ''' <summary>
    ''' Loaded in the same pass as Ds_Status. Nothing in the class keeps the code and its text in
    ''' step when either is assigned directly.
    ''' </summary>
    Public Property Cd_Status As Integer
        Get
            Return _Cd_Status
        End Get
        Set(ByVal value As Integer)
            _Cd_Status = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Entidade com encapsulamento
    Private _Cd_Entidade As Integer
    ''' <summary>
    ''' Set from CD_ENTIDADE, 0 when null. The *_Entidade values below come from the same row and
    ''' are not looked up again if this code is changed by hand.
    ''' </summary>
    Public Property Cd_Entidade As Integer
        Get
            Return _Cd_Entidade
        End Get
        Set(ByVal value As Integer)
            _Cd_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Forma_Pagamento com encapsulamento
    Private _Cd_Forma_Pagamento As Integer = 0
    ''' <summary>
    ''' Unlike the other plain codes, a change here has side effects: it raises PropertyChanged,
    ''' replaces FormaDePagamento and empties both lists. It starts at 0, so on a fresh object a row
    ''' whose column is null or 0 leaves FormaDePagamento as Nothing. Moving from 7 back to 0 does
    ''' build FormaDePagamento(0).
    ''' </summary>
    Public Property Cd_Forma_Pagamento As Integer
        Get
            Return _Cd_Forma_Pagamento
        End Get
        Set(ByVal value As Integer)
            ' Assigning the same code again does nothing. Reloading a row whose payment code has
            ' not changed therefore keeps the existing FormaDePagamento object and does not reset
            ' the lists on this path.
            If Not value = Me._Cd_Forma_Pagamento Then
                Me._Cd_Forma_Pagamento = value
                ' When ObterOrcamento sets this mid-load, the list reset in OnPropertyChange runs
                ' before the remaining columns are read. The Cd_Orcamento path then resets the
                ' lists again once the load returns.
                OnPropertyChange("Cd_Forma_Pagamento", value)
            End If
        End Set
    End Property

    'Objeto que fornecer informações sobre a Forma de Pagamento definida para o Orçamento
    Private _FormaDePagamento As FormaDePagamento
    ''' <summary>
    ''' Callers can read it, but only OnPropertyChange assigns it. It reflects the last
    ''' Cd_Forma_Pagamento change whose FormaDePagamento was built without error, and stays Nothing
    ''' until the payment code first moves off its starting 0.
    ''' </summary>
    Public Property FormaDePagamento As FormaDePagamento
        Get
            Return _FormaDePagamento
        End Get
        Private Set(value As FormaDePagamento)
            _FormaDePagamento = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Carteira com encapsulamento
    Private _Cd_Carteira As Integer
    ''' <summary>
    ''' Read from CD_CARTEIRA with 0 for null. Ds_Carteira is read separately from DS_CARTEIRA, not
    ''' looked up from this code.
    ''' </summary>
    Public Property Cd_Carteira As Integer
        Get
            Return _Cd_Carteira
        End Get
        Set(ByVal value As Integer)
            _Cd_Carteira = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Frete com encapsulamento
    Private _Cd_Frete As Integer
    ''' <summary>
    ''' Code from CD_FRETE, 0 when null. The amount lives in Vl_Frete and the text in Ds_Frete, and
    ''' none of the three is derived from another.
    ''' </summary>
    Public Property Cd_Frete As Integer
        Get
            Return _Cd_Frete
        End Get
        Set(ByVal value As Integer)
            _Cd_Frete = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Transportador com encapsulamento
    Private _Cd_Transportador As Integer
    ''' <summary>
    ''' Code from CD_TRANSPORTADOR, 0 when null. Ds_Transportador and Ds_Email_Transportador come
    ''' from their own columns in the same row.
    ''' </summary>
    Public Property Cd_Transportador As Integer
        Get
            Return _Cd_Transportador
        End Get
        Set(ByVal value As Integer)
            _Cd_Transportador = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Prazo_Entrega com encapsulamento
    Private _Cd_Prazo_Entrega As Integer
    ''' <summary>
    ''' Code from CD_PRAZO_ENTREGA, 0 when null. It is not used to compute Dt_Entrega, which is read
    ''' from its own column.
    ''' </summary>
    Public Property Cd_Prazo_Entrega As Integer
        Get
            Return _Cd_Prazo_Entrega
        End Get
        Set(ByVal value As Integer)
            _Cd_Prazo_Entrega = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Vendedor com encapsulamento
    Private _Cd_Vendedor As Integer
    ''' <summary>
    ''' Code from CD_VENDEDOR, 0 when null. Cd_Vendedor_Indicador further down is a separate column
    ''' and is never copied from this one.
    ''' </summary>
    Public Property Cd_Vendedor As Integer
        Get
            Return _Cd_Vendedor
        End Get
        Set(ByVal value As Integer)
            _Cd_Vendedor = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Usuario com encapsulamento
    Private _Cd_Usuario As Integer
    ''' <summary>
    ''' Code from CD_USUARIO, 0 when null. Ds_Login and Ds_Usuario_Nome are read from their own
    ''' columns, not resolved from this code.
    ''' </summary>
    Public Property Cd_Usuario As Integer
        Get
            Return _Cd_Usuario
        End Get
        Set(ByVal value As Integer)
            _Cd_Usuario = value
        End Set
    End Property

    'Implementação da propriedade _Cd_Usuarioat com encapsulamento
    Private _Cd_Usuarioat As Integer
    ''' <summary>
    ''' Read from CD_USUARIOAT, 0 when null. The row pairs it with Ds_Loginat, and the class never
    ''' changes it on its own.
    ''' </summary>
    Public Property Cd_Usuarioat As Integer
        Get
            Return _Cd_Usuarioat
        End Get
        Set(ByVal value As Integer)
            _Cd_Usuarioat = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Impostos com encapsulamento
    Private _Ds_Impostos As String
    ''' <summary>
    ''' Text from DS_IMPOSTOS. Each string that ObterOrcamento loads turns a null column into
    ''' String.Empty, so these values are not Nothing after a load that found a row. Before any load
    ''' they are Nothing.
    ''' </summary>
    Public Property Ds_Impostos As String
        Get
            Return _Ds_Impostos
        End Get
        Set(ByVal value As String)
            _Ds_Impostos = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Cabecalho com encapsulamento
    Private _Ds_Cabecalho As String
    ''' <summary>
    ''' Copied exactly as stored in DS_CABECALHO; no trimming or formatting happens here.
    ''' </summary>
    Public Property Ds_Cabecalho As String
        Get
            Return _Ds_Cabecalho
        End Get
        Set(ByVal value As String)
            _Ds_Cabecalho = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Obs com encapsulamento
    Private _Ds_Obs As String
    ''' <summary>
    ''' Copied from DS_OBS. The notes in Ds_Obs_Os and Ds_Obs_Interna_Os come from separate columns.
    ''' </summary>
    Public Property Ds_Obs As String
        Get
            Return _Ds_Obs
        End Get
        Set(ByVal value As String)
            _Ds_Obs = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Validade com encapsulamento
    Private _Ds_Validade As String
    ''' <summary>
    ''' Held as text, not as a date. Nr_Dias_Validade_Orcamento is loaded separately, and neither
    ''' value is derived from the other.
    ''' </summary>
    Public Property Ds_Validade As String
        Get
            Return _Ds_Validade
        End Get
        Set(ByVal value As String)
            _Ds_Validade = value
        End Set
    End Property

    'Implementação da propriedade _Dt_Cadastro com encapsulamento
    Private _Dt_Cadastro As DateTime
    ''' <summary>
    ''' Loaded from DT_CADASTRO. A null column is replaced by whatever
    ''' Funcoes.Busca_DataHora_Servidor(4) returns, so afterwards a stored date and a substituted
    ''' one cannot be told apart.
    ''' </summary>
    Public Property Dt_Cadastro As DateTime
        Get
            Return _Dt_Cadastro
        End Get
        Set(ByVal value As DateTime)
            _Dt_Cadastro = value
        End Set
    End Property

    'Implementação da propriedade _Dt_Atualizacao com encapsulamento
    Private _Dt_Atualizacao As DateTime
    ''' <summary>
    ''' Same null fallback as Dt_Cadastro. Nothing in this class refreshes it when other properties
    ''' change.
    ''' </summary>
    Public Property Dt_Atualizacao As DateTime
        Get
            Return _Dt_Atualizacao
        End Get
        Set(ByVal value As DateTime)
            _Dt_Atualizacao = value
        End Set
    End Property

    'Implementação da propriedade _Dt_Emissao com encapsulamento
    Private _Dt_Emissao As Date
    ''' <summary>
    ''' Declared as Date, which in Visual Basic is the same type as DateTime, so any time part in
    ''' DT_EMISSAO is kept.
    ''' </summary>
    Public Property Dt_Emissao As Date
        Get
            Return _Dt_Emissao
        End Get
        Set(ByVal value As Date)
            _Dt_Emissao = value
        End Set
    End Property

    'Implementação da propriedade _Dt_Entrega com encapsulamento
    Private _Dt_Entrega As Date
    ''' <summary>
    ''' Same null fallback to the helper's value. It is read from DT_ENTREGA, not computed from
    ''' Cd_Prazo_Entrega.
    ''' </summary>
    Public Property Dt_Entrega As Date
        Get
            Return _Dt_Entrega
        End Get
        Set(ByVal value As Date)
            _Dt_Entrega = value
        End Set
    End Property

    'Implementação da propriedade _Vl_Frete com encapsulamento
    Private _Vl_Frete As Decimal
    ''' <summary>
    ''' Amount from VL_FRETE. When the column is null, the Integer literal 0 converts to Decimal 0.
    ''' It is not added into Vl_Total or any other total here.
    ''' </summary>
    Public Property Vl_Frete As Decimal
        Get
            Return _Vl_Frete
        End Get
        Set(ByVal value As Decimal)
            _Vl_Frete = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Filial com encapsulamento
    Private _Ds_Filial As String
    ''' <summary>
    ''' Text from DS_FILIAL. It is not refreshed when the constructor overrides Cd_Filial.
    ''' </summary>
    Public Property Ds_Filial As String
        Get
            Return _Ds_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Status com encapsulamento
    Private _Ds_Status As String
    ''' <summary>
    ''' Text from DS_STATUS, String.Empty when null. It is not derived from Cd_Status.
    ''' </summary>
    Public Property Ds_Status As String
        Get
            Return _Ds_Status
        End Get
        Set(ByVal value As String)
            _Ds_Status = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Forma_Pagamento com encapsulamento
    Private _Ds_Forma_Pagamento As String
    ''' <summary>
    ''' Text from DS_FORMA_PAGAMENTO. It is independent of the FormaDePagamento object built from
    ''' the code, so the two come from different sources.
    ''' </summary>
    Public Property Ds_Forma_Pagamento As String
        Get
            Return _Ds_Forma_Pagamento
        End Get
        Set(ByVal value As String)
            _Ds_Forma_Pagamento = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Carteira com encapsulamento
    Private _Ds_Carteira As String
    ''' <summary>
    ''' Text from DS_CARTEIRA, String.Empty when null.
    ''' </summary>
    Public Property Ds_Carteira As String
        Get
            Return _Ds_Carteira
        End Get
        Set(ByVal value As String)
            _Ds_Carteira = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Transportador com encapsulamento
    Private _Ds_Transportador As String
    ''' <summary>
    ''' Text from DS_TRANSPORTADOR, String.Empty when null.
    ''' </summary>
    Public Property Ds_Transportador As String
        Get
            Return _Ds_Transportador
        End Get
        Set(ByVal value As String)
            _Ds_Transportador = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Prazo_Entrega com encapsulamento
    Private _Ds_Prazo_Entrega As String
    ''' <summary>
    ''' Text from DS_PRAZO_ENTREGA, String.Empty when null.
    ''' </summary>
    Public Property Ds_Prazo_Entrega As String
        Get
            Return _Ds_Prazo_Entrega
        End Get
        Set(ByVal value As String)
            _Ds_Prazo_Entrega = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Vendedor com encapsulamento
    Private _Ds_Vendedor As String
    ''' <summary>
    ''' Text from DS_VENDEDOR, String.Empty when null.
    ''' </summary>
    Public Property Ds_Vendedor As String
        Get
            Return _Ds_Vendedor
        End Get
        Set(ByVal value As String)
            _Ds_Vendedor = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Login com encapsulamento
    Private _Ds_Login As String
    ''' <summary>
    ''' Text from DS_LOGIN. Like its Cd_Usuario partner, it is a snapshot of the row and is not
    ''' resolved again when Cd_Usuario changes.
    ''' </summary>
    Public Property Ds_Login As String
        Get
            Return _Ds_Login
        End Get
        Set(ByVal value As String)
            _Ds_Login = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Loginat com encapsulamento
    Private _Ds_Loginat As String
    ''' <summary>
    ''' Text from DS_LOGINAT, String.Empty when null. It is kept alongside Cd_Usuarioat.
    ''' </summary>
    Public Property Ds_Loginat As String
        Get
            Return _Ds_Loginat
        End Get
        Set(ByVal value As String)
            _Ds_Loginat = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Empresa com encapsulamento
    Private _Ds_Empresa As String
    ''' <summary>
    ''' Company text of the loaded row. The constructor's Codigo_Empresa override does not touch it,
    ''' so after New(42, 5) it can describe company 2 while Cd_Empresa is 5.
    ''' </summary>
    Public Property Ds_Empresa As String
        Get
            Return _Ds_Empresa
        End Get
        Set(ByVal value As String)
            _Ds_Empresa = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Cidade_Filial com encapsulamento
    Private _Ds_Cidade_Filial As String
    ''' <summary>
    ''' First of the branch address values. Each *_Filial string here and below is a straight copy
    ''' of its column, with String.Empty for null.
    ''' </summary>
    Public Property Ds_Cidade_Filial As String
        Get
            Return _Ds_Cidade_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Cidade_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Uf_Filial com encapsulamento
    Private _Ds_Uf_Filial As String
    ''' <summary>
    ''' Text from DS_UF_FILIAL; no validation of its content happens here.
    ''' </summary>
    Public Property Ds_Uf_Filial As String
        Get
            Return _Ds_Uf_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Uf_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Fantasia_Entidade com encapsulamento
    Private _Ds_Fantasia_Entidade As String
    ''' <summary>
    ''' Start of the block of *_Entidade address and contact values. Each string in the block is
    ''' copied from its column with String.Empty for null; Nr_Numero_Entidade is the only Integer in
    ''' the block and defaults to 0.
    ''' </summary>
    Public Property Ds_Fantasia_Entidade As String
        Get
            Return _Ds_Fantasia_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Fantasia_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Endereco_Entidade com encapsulamento
    Private _Ds_Endereco_Entidade As String
    Public Property Ds_Endereco_Entidade As String
        Get
            Return _Ds_Endereco_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Endereco_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Bairro_Entidade com encapsulamento
    Private _Ds_Bairro_Entidade As String
    Public Property Ds_Bairro_Entidade As String
        Get
            Return _Ds_Bairro_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Bairro_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Cep_Entidade com encapsulamento
    Private _Nr_Cep_Entidade As String
    ''' <summary>
    ''' A String despite the Nr_ prefix. The value is copied as it comes from NR_CEP_ENTIDADE, with
    ''' no numeric conversion.
    ''' </summary>
    Public Property Nr_Cep_Entidade As String
        Get
            Return _Nr_Cep_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Cep_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Home_Page_Entidade com encapsulamento
    Private _Ds_Home_Page_Entidade As String
    Public Property Ds_Home_Page_Entidade As String
        Get
            Return _Ds_Home_Page_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Home_Page_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Email_Entidade com encapsulamento
    Private _Ds_Email_Entidade As String
    Public Property Ds_Email_Entidade As String
        Get
            Return _Ds_Email_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Email_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Numero_Entidade com encapsulamento
    Private _Nr_Numero_Entidade As Integer
    ''' <summary>
    ''' An Integer, unlike the other address parts. A null column gives 0, so 0 and a missing number
    ''' look the same.
    ''' </summary>
    Public Property Nr_Numero_Entidade As Integer
        Get
            Return _Nr_Numero_Entidade
        End Get
        Set(ByVal value As Integer)
            _Nr_Numero_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Complemento_Entidade com encapsulamento
    Private _Ds_Complemento_Entidade As String
    Public Property Ds_Complemento_Entidade As String
        Get
            Return _Ds_Complemento_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Complemento_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Ddd_Entidade com encapsulamento
    Private _Nr_Ddd_Entidade As String
    ''' <summary>
    ''' A String from NR_DDD_ENTIDADE; no numeric conversion is applied.
    ''' </summary>
    Public Property Nr_Ddd_Entidade As String
        Get
            Return _Nr_Ddd_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Ddd_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Telefone_Entidade com encapsulamento
    Private _Nr_Telefone_Entidade As String
    Public Property Nr_Telefone_Entidade As String
        Get
            Return _Nr_Telefone_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Telefone_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Fax_Entidade com encapsulamento
    Private _Nr_Fax_Entidade As String
    Public Property Nr_Fax_Entidade As String
        Get
            Return _Nr_Fax_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Fax_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Celular_Entidade com encapsulamento
    Private _Nr_Celular_Entidade As String
    Public Property Nr_Celular_Entidade As String
        Get
            Return _Nr_Celular_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Celular_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Cpfcnpj_Entidade com encapsulamento
    Private _Nr_Cpfcnpj_Entidade As String
    ''' <summary>
    ''' Copied as stored from NR_CPFCNPJ_ENTIDADE. No format or check-digit validation happens here.
    ''' </summary>
    Public Property Nr_Cpfcnpj_Entidade As String
        Get
            Return _Nr_Cpfcnpj_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Cpfcnpj_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Ie_Entidade com encapsulamento
    Private _Nr_Ie_Entidade As String
    ''' <summary>
    ''' Text from NR_IE_ENTIDADE, String.Empty when null, with no validation.
    ''' </summary>
    Public Property Nr_Ie_Entidade As String
        Get
            Return _Nr_Ie_Entidade
        End Get
        Set(ByVal value As String)
            _Nr_Ie_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Cidade_Entidade com encapsulamento
    Private _Ds_Cidade_Entidade As String
    Public Property Ds_Cidade_Entidade As String
        Get
            Return _Ds_Cidade_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Cidade_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Uf_Entidade com encapsulamento
    Private _Ds_Uf_Entidade As String
    ''' <summary>
    ''' Text from DS_UF_ENTIDADE, String.Empty when null.
    ''' </summary>
    Public Property Ds_Uf_Entidade As String
        Get
            Return _Ds_Uf_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Uf_Entidade = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Cupom_Fiscal com encapsulamento
    Private _Nr_Cupom_Fiscal As Integer
    ''' <summary>
    ''' Integer from NR_CUPOM_FISCAL with 0 for null, so 0 cannot be told apart from a missing
    ''' number.
    ''' </summary>
    Public Property Nr_Cupom_Fiscal As Integer
        Get
            Return _Nr_Cupom_Fiscal
        End Get
        Set(ByVal value As Integer)
            _Nr_Cupom_Fiscal = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Endereco_Filial com encapsulamento
    Private _Ds_Endereco_Filial As String
    ''' <summary>
    ''' Branch street text from DS_ENDERECO_FILIAL; it follows the same copy-or-empty rule as the
    ''' other *_Filial strings.
    ''' </summary>
    Public Property Ds_Endereco_Filial As String
        Get
            Return _Ds_Endereco_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Endereco_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Bairro_Filial com encapsulamento
    Private _Ds_Bairro_Filial As String
    Public Property Ds_Bairro_Filial As String
        Get
            Return _Ds_Bairro_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Bairro_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Cep_Filial com encapsulamento
    Private _Nr_Cep_Filial As String
    Public Property Nr_Cep_Filial As String
        Get
            Return _Nr_Cep_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Cep_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Letra_Filial com encapsulamento
    Private _Ds_Letra_Filial As String
    Public Property Ds_Letra_Filial As String
        Get
            Return _Ds_Letra_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Letra_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Caixapostal_Filial com encapsulamento
    Private _Nr_Caixapostal_Filial As String
    ''' <summary>
    ''' A String from NR_CAIXAPOSTAL_FILIAL, despite the Nr_ prefix.
    ''' </summary>
    Public Property Nr_Caixapostal_Filial As String
        Get
            Return _Nr_Caixapostal_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Caixapostal_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Numero_Filial com encapsulamento
    Private _Nr_Numero_Filial As Integer
    ''' <summary>
    ''' An Integer like Nr_Numero_Entidade. It is 0 when NR_NUMERO_FILIAL is null.
    ''' </summary>
    Public Property Nr_Numero_Filial As Integer
        Get
            Return _Nr_Numero_Filial
        End Get
        Set(ByVal value As Integer)
            _Nr_Numero_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Home_Page_Filial com encapsulamento
    Private _Ds_Home_Page_Filial As String
    Public Property Ds_Home_Page_Filial As String
        Get
            Return _Ds_Home_Page_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Home_Page_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Email_Filial com encapsulamento
    Private _Ds_Email_Filial As String
    Public Property Ds_Email_Filial As String
        Get
            Return _Ds_Email_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Email_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Complemento_Filial com encapsulamento
    Private _Ds_Complemento_Filial As String
    Public Property Ds_Complemento_Filial As String
        Get
            Return _Ds_Complemento_Filial
        End Get
        Set(ByVal value As String)
            _Ds_Complemento_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Ddd_Filial com encapsulamento
    Private _Nr_Ddd_Filial As String
    Public Property Nr_Ddd_Filial As String
        Get
            Return _Nr_Ddd_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Ddd_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Telefone_Filial com encapsulamento
    Private _Nr_Telefone_Filial As String
    Public Property Nr_Telefone_Filial As String
        Get
            Return _Nr_Telefone_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Telefone_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Fax_Filial com encapsulamento
    Private _Nr_Fax_Filial As String
    Public Property Nr_Fax_Filial As String
        Get
            Return _Nr_Fax_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Fax_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Celular_Filial com encapsulamento
    Private _Nr_Celular_Filial As String
    Public Property Nr_Celular_Filial As String
        Get
            Return _Nr_Celular_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Celular_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Ie_Filial com encapsulamento
    Private _Nr_Ie_Filial As String
    Public Property Nr_Ie_Filial As String
        Get
            Return _Nr_Ie_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Ie_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Cpfcnpj_Filial com encapsulamento
    Private _Nr_Cpfcnpj_Filial As String
    ''' <summary>
    ''' Copied as stored from NR_CPFCNPJ_FILIAL; no validation happens here.
    ''' </summary>
    Public Property Nr_Cpfcnpj_Filial As String
        Get
            Return _Nr_Cpfcnpj_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Cpfcnpj_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Nr_Inscmunicipal_Filial com encapsulamento
    Private _Nr_Inscmunicipal_Filial As String
    ''' <summary>
    ''' Text from NR_INSCMUNICIPAL_FILIAL, String.Empty when null.
    ''' </summary>
    Public Property Nr_Inscmunicipal_Filial As String
        Get
            Return _Nr_Inscmunicipal_Filial
        End Get
        Set(ByVal value As String)
            _Nr_Inscmunicipal_Filial = value
        End Set
    End Property

    'Implementação da propriedade _Ds_Atencao com encapsulamento
    Private _Ds_Atencao As String
    ''' <summary>
    ''' Text from DS_ATENCAO, String.Empty when null.
    ''' </summary>
    Public Property Ds_Atencao As String
        Get
            Return _Ds_Atencao
        End Get
        Set(ByVal value As String)
            _Ds_Atencao = value
        End Set
    End Property

    'Implementação da propriedade _Vl_Desconto com encapsulamento
    Private _Vl_Desconto As Decimal
    ''' <summary>
    ''' Amount from VL_DESCONTO. Vl_Desconto, Vl_Desconto_Itens, Vl_Desconto_Total and Pr_Desconto
    ''' are each read from their own column; none is recomputed from the others or from the items.
    ''' </summary>
    Public Property Vl_Desconto As Decimal
        Get
            Return _Vl_Desconto
        End Get
        Set(ByVal value As Decimal)
            _Vl_Desconto = value
        End Set
    End Property

    'Implementação da propriedade _Vl_Total com encapsulamento
    Private _Vl_Total As Decimal
    ''' <summary>
    ''' Stored total copied from VL_TOTAL. It is not summed from Itens, which the load leaves empty
    ''' anyway. Vl_Total_Geral and Vl_Total_Liquido are separate columns.
    ''' </summary>
    Public Property Vl_Total As Decimal
        Get
            Return _Vl_Total
        End Get
        Set(ByVal value As Decimal)
            _Vl_Total = value
        End Set
    End Property

    Private _Nr_Itens As Integer
    ''' <summary>
    ''' Count read from NR_ITENS, not Itens.Count. Inicializar empties Itens without touching it, so
    ''' right after a load Nr_Itens can be 3 while Itens.Count is 0.
    ''' </summary>
    Public Property Nr_Itens As Integer
        Get
            Return _Nr_Itens
        End Get
        Set(ByVal value As Integer)
            _Nr_Itens = value
        End Set
    End Property

    Private _Ds_Frete As String
    ''' <summary>
    ''' Text from DS_FRETE, String.Empty when null. It is not derived from Cd_Frete.
    ''' </summary>
    Public Property Ds_Frete As String
        Get
            Return _Ds_Frete
        End Get
        Set(ByVal value As String)
            _Ds_Frete = value
        End Set
    End Property

    Private _Ds_Entidade_Digitada As String
    ''' <summary>
    ''' Loaded apart from Ds_Entidade. The class does not choose between the two or fall back from
    ''' one to the other.
    ''' </summary>
    Public Property Ds_Entidade_Digitada As String
        Get
            Return _Ds_Entidade_Digitada
        End Get
        Set(ByVal value As String)
            _Ds_Entidade_Digitada = value
        End Set
    End Property

    Private _Ds_Entidade As String
    ''' <summary>
    ''' Text from DS_ENTIDADE, String.Empty when null.
    ''' </summary>
    Public Property Ds_Entidade As String
        Get
            Return _Ds_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Entidade = value
        End Set
    End Property

    Private _Ds_Usuario_Nome As String
    ''' <summary>
    ''' Text from DS_USUARIO_NOME, String.Empty when null.
    ''' </summary>
    Public Property Ds_Usuario_Nome As String
        Get
            Return _Ds_Usuario_Nome
        End Get
        Set(ByVal value As String)
            _Ds_Usuario_Nome = value
        End Set
    End Property

    Private _Vl_Desconto_Itens As Decimal
    ''' <summary>
    ''' Amount from VL_DESCONTO_ITENS. It is not summed from the Itens list.
    ''' </summary>
    Public Property Vl_Desconto_Itens As Decimal
        Get
            Return _Vl_Desconto_Itens
        End Get
        Set(ByVal value As Decimal)
            _Vl_Desconto_Itens = value
        End Set
    End Property

    Private _Pr_Desconto As Decimal
    ''' <summary>
    ''' Copied as stored from PR_DESCONTO. The class applies no scale and no link to Vl_Desconto.
    ''' </summary>
    Public Property Pr_Desconto As Decimal
        Get
            Return _Pr_Desconto
        End Get
        Set(ByVal value As Decimal)
            _Pr_Desconto = value
        End Set
    End Property

    Private _X_Pdv As Boolean
    ''' <summary>
    ''' A Boolean that ObterOrcamento reads without a null test, so a null in X_PDV ends the load
    ''' through its catch. It is False before any load.
    ''' </summary>
    Public Property X_Pdv As Boolean
        Get
            Return _X_Pdv
        End Get
        Set(ByVal value As Boolean)
            _X_Pdv = value
        End Set
    End Property
    Private _Vl_Servicos As Decimal
    ''' <summary>
    ''' Amount from VL_SERVICOS. It is not summed from the Servicos list, which is empty after a
    ''' load.
    ''' </summary>
    Public Property Vl_Servicos As Decimal
        Get
            Return _Vl_Servicos
        End Get
        Set(ByVal value As Decimal)
            _Vl_Servicos = value
        End Set
    End Property
    Private _Vl_Materiais As Decimal
    ''' <summary>
    ''' Amount from VL_MATERIAIS, 0 when null. No link to the item list is computed.
    ''' </summary>
    Public Property Vl_Materiais As Decimal
        Get
            Return _Vl_Materiais
        End Get
        Set(ByVal value As Decimal)
            _Vl_Materiais = value
        End Set
    End Property
    Private _Ds_Email_Transportador As String
    ''' <summary>
    ''' Text from DS_EMAIL_TRANSPORTADOR, String.Empty when null.
    ''' </summary>
    Public Property Ds_Email_Transportador As String
        Get
            Return _Ds_Email_Transportador
        End Get
        Set(ByVal value As String)
            _Ds_Email_Transportador = value
        End Set
    End Property
    Private _Ds_Logomarca As Byte
    ''' <summary>
    ''' A single Byte, not a byte array. ObterOrcamento never assigns it, so it stays 0 unless a
    ''' caller sets it.
    ''' </summary>
    Public Property Ds_Logomarca As Byte
        Get
            Return _Ds_Logomarca
        End Get
        Set(ByVal value As Byte)
            _Ds_Logomarca = value
        End Set
    End Property
    Private _Cd_Ordem_Servico As Integer
    ''' <summary>
    ''' Start of the *_Os values. When their column is null, integer codes become 0, strings become
    ''' String.Empty and dates take the helper's value.
    ''' </summary>
    Public Property Cd_Ordem_Servico As Integer
        Get
            Return _Cd_Ordem_Servico
        End Get
        Set(ByVal value As Integer)
            _Cd_Ordem_Servico = value
        End Set
    End Property
    Private _Cd_Pedido As Integer
    ''' <summary>
    ''' Code from CD_PEDIDO, 0 when null. The class does not load the referenced record.
    ''' </summary>
    Public Property Cd_Pedido As Integer
        Get
            Return _Cd_Pedido
        End Get
        Set(ByVal value As Integer)
            _Cd_Pedido = value
        End Set
    End Property
    Private _Cd_Equipamento_Os As Integer
    ''' <summary>
    ''' Code from CD_EQUIPAMENTO_OS, 0 when null. The marca and modelo codes below are separate
    ''' columns, not looked up from it.
    ''' </summary>
    Public Property Cd_Equipamento_Os As Integer
        Get
            Return _Cd_Equipamento_Os
        End Get
        Set(ByVal value As Integer)
            _Cd_Equipamento_Os = value
        End Set
    End Property
    Private _Cd_Marca_Equipamento_Os As Integer
    Public Property Cd_Marca_Equipamento_Os As Integer
        Get
            Return _Cd_Marca_Equipamento_Os
        End Get
        Set(ByVal value As Integer)
            _Cd_Marca_Equipamento_Os = value
        End Set
    End Property
    Private _Cd_Modelo_Equipamento_Os As Integer
    Public Property Cd_Modelo_Equipamento_Os As Integer
        Get
            Return _Cd_Modelo_Equipamento_Os
        End Get
        Set(ByVal value As Integer)
            _Cd_Modelo_Equipamento_Os = value
        End Set
    End Property
    Private _Ds_Equipamento_Equipamento_Os As String
    Public Property Ds_Equipamento_Equipamento_Os As String
        Get
            Return _Ds_Equipamento_Equipamento_Os
        End Get
        Set(ByVal value As String)
            _Ds_Equipamento_Equipamento_Os = value
        End Set
    End Property
    Private _Dt_Garantia_Os As DateTime
    ''' <summary>
    ''' Date from DT_GARANTIA_OS. A null column takes the helper's value, like the other dates.
    ''' </summary>
    Public Property Dt_Garantia_Os As DateTime
        Get
            Return _Dt_Garantia_Os
        End Get
        Set(ByVal value As DateTime)
            _Dt_Garantia_Os = value
        End Set
    End Property
    Private _Dt_Entrega_Os As DateTime
    Public Property Dt_Entrega_Os As DateTime
        Get
            Return _Dt_Entrega_Os
        End Get
        Set(ByVal value As DateTime)
            _Dt_Entrega_Os = value
        End Set
    End Property
    Private _Hr_Entrega_Os As DateTime
    ''' <summary>
    ''' Kept as a full DateTime with no date part stripped. A null column gets the same helper value
    ''' used for the dates.
    ''' </summary>
    Public Property Hr_Entrega_Os As DateTime
        Get
            Return _Hr_Entrega_Os
        End Get
        Set(ByVal value As DateTime)
            _Hr_Entrega_Os = value
        End Set
    End Property
    Private _Nr_Serie_Equipamento_Os As String
    Public Property Nr_Serie_Equipamento_Os As String
        Get
            Return _Nr_Serie_Equipamento_Os
        End Get
        Set(ByVal value As String)
            _Nr_Serie_Equipamento_Os = value
        End Set
    End Property
    Private _Nr_Ano_Fabricacao_Equipamento_Os As Integer
    ''' <summary>
    ''' Integer year from NR_ANO_FABRICACAO_EQUIPAMENTO_OS, 0 when null. No range check is made.
    ''' </summary>
    Public Property Nr_Ano_Fabricacao_Equipamento_Os As Integer
        Get
            Return _Nr_Ano_Fabricacao_Equipamento_Os
        End Get
        Set(ByVal value As Integer)
            _Nr_Ano_Fabricacao_Equipamento_Os = value
        End Set
    End Property
    Private _Nr_Ano_Modelo_Equipamento_Os As Integer
    Public Property Nr_Ano_Modelo_Equipamento_Os As Integer
        Get
            Return _Nr_Ano_Modelo_Equipamento_Os
        End Get
        Set(ByVal value As Integer)
            _Nr_Ano_Modelo_Equipamento_Os = value
        End Set
    End Property
    Private _Nr_Placa_Equipamento_Os As String
    Public Property Nr_Placa_Equipamento_Os As String
        Get
            Return _Nr_Placa_Equipamento_Os
        End Get
        Set(ByVal value As String)
            _Nr_Placa_Equipamento_Os = value
        End Set
    End Property
    Private _Nr_Renavam_Equipamento_Os As String
    Public Property Nr_Renavam_Equipamento_Os As String
        Get
            Return _Nr_Renavam_Equipamento_Os
        End Get
        Set(ByVal value As String)
            _Nr_Renavam_Equipamento_Os = value
        End Set
    End Property
    Private _Nr_Quilometragem_Equipamento_Os As Decimal
    ''' <summary>
    ''' Decimal, so fractional readings are kept. It is 0 when null.
    ''' </summary>
    Public Property Nr_Quilometragem_Equipamento_Os As Decimal
        Get
            Return _Nr_Quilometragem_Equipamento_Os
        End Get
        Set(ByVal value As Decimal)
            _Nr_Quilometragem_Equipamento_Os = value
        End Set
    End Property
    Private _Hr_Inicio_Os As DateTime
    ''' <summary>
    ''' Same helper fallback as the other DateTime values when HR_INICIO_OS is null.
    ''' </summary>
    Public Property Hr_Inicio_Os As DateTime
        Get
            Return _Hr_Inicio_Os
        End Get
        Set(ByVal value As DateTime)
            _Hr_Inicio_Os = value
        End Set
    End Property
    Private _Ds_Obs_Os As String
    Public Property Ds_Obs_Os As String
        Get
            Return _Ds_Obs_Os
        End Get
        Set(ByVal value As String)
            _Ds_Obs_Os = value
        End Set
    End Property
    Private _Ds_Obs_Interna_Os As String
    Public Property Ds_Obs_Interna_Os As String
        Get
            Return _Ds_Obs_Interna_Os
        End Get
        Set(ByVal value As String)
            _Ds_Obs_Interna_Os = value
        End Set
    End Property
    Private _Ds_Email_Vendededor As String
    ''' <summary>
    ''' The property name matches the DS_EMAIL_VENDEDEDOR column read in ObterOrcamento. The column
    ''' must exist under that exact spelling, or the load stops at that field.
    ''' </summary>
    Public Property Ds_Email_Vendededor As String
        Get
            Return _Ds_Email_Vendededor
        End Get
        Set(ByVal value As String)
            _Ds_Email_Vendededor = value
        End Set
    End Property
    Private _Cd_Status_Situacao As Integer
    ''' <summary>
    ''' Code from CD_STATUS_SITUACAO, loaded apart from Cd_Status. The two are not compared or
    ''' linked here.
    ''' </summary>
    Public Property Cd_Status_Situacao As Integer
        Get
            Return _Cd_Status_Situacao
        End Get
        Set(ByVal value As Integer)
            _Cd_Status_Situacao = value
        End Set
    End Property
    Private _Ds_Status_Situacao As String
    Public Property Ds_Status_Situacao As String
        Get
            Return _Ds_Status_Situacao
        End Get
        Set(ByVal value As String)
            _Ds_Status_Situacao = value
        End Set
    End Property
    Private _X_Imprimiu_Dav As Boolean
    ''' <summary>
    ''' A Boolean read without a null test, like X_Pdv. It is False before any load.
    ''' </summary>
    Public Property X_Imprimiu_Dav As Boolean
        Get
            Return _X_Imprimiu_Dav
        End Get
        Set(ByVal value As Boolean)
            _X_Imprimiu_Dav = value
        End Set
    End Property
    Private _Nr_Documento_Entrada As String
    Public Property Nr_Documento_Entrada As String
        Get
            Return _Nr_Documento_Entrada
        End Get
        Set(ByVal value As String)
            _Nr_Documento_Entrada = value
        End Set
    End Property
    Private _Vl_Outras As Decimal
    Public Property Vl_Outras As Decimal
        Get
            Return _Vl_Outras
        End Get
        Set(ByVal value As Decimal)
            _Vl_Outras = value
        End Set
    End Property
    Private _Nr_Dav_Gerencial As Integer
    ''' <summary>
    ''' Integer from NR_DAV_GERENCIAL with 0 for null. Ds_Md5_Nr_Dav_Gerencial is separate text and
    ''' is not compared with it here.
    ''' </summary>
    Public Property Nr_Dav_Gerencial As Integer
        Get
            Return _Nr_Dav_Gerencial
        End Get
        Set(ByVal value As Integer)
            _Nr_Dav_Gerencial = value
        End Set
    End Property
    Private _X_Imprimiu_Dav_Nao_Fiscal As Boolean
    ''' <summary>
    ''' A Boolean read without a null test in ObterOrcamento.
    ''' </summary>
    Public Property X_Imprimiu_Dav_Nao_Fiscal As Boolean
        Get
            Return _X_Imprimiu_Dav_Nao_Fiscal
        End Get
        Set(ByVal value As Boolean)
            _X_Imprimiu_Dav_Nao_Fiscal = value
        End Set
    End Property
    Private _Cd_Veiculo As Integer
    Public Property Cd_Veiculo As Integer
        Get
            Return _Cd_Veiculo
        End Get
        Set(ByVal value As Integer)
            _Cd_Veiculo = value
        End Set
    End Property
    Private _Ds_Veiculo As String
    Public Property Ds_Veiculo As String
        Get
            Return _Ds_Veiculo
        End Get
        Set(ByVal value As String)
            _Ds_Veiculo = value
        End Set
    End Property
    Private _Nr_Quilometragem_Inicial As Decimal
    ''' <summary>
    ''' Read independently of Nr_Quilometragem_Final. Nothing checks their order or computes a
    ''' distance from them.
    ''' </summary>
    Public Property Nr_Quilometragem_Inicial As Decimal
        Get
            Return _Nr_Quilometragem_Inicial
        End Get
        Set(ByVal value As Decimal)
            _Nr_Quilometragem_Inicial = value
        End Set
    End Property
    Private _Nr_Quilometragem_Final As Decimal
    Public Property Nr_Quilometragem_Final As Decimal
        Get
            Return _Nr_Quilometragem_Final
        End Get
        Set(ByVal value As Decimal)
            _Nr_Quilometragem_Final = value
        End Set
    End Property
    Private _Nr_Placa As String
    ''' <summary>
    ''' Loaded from NR_PLACA, separate from Nr_Placa_Equipamento_Os. The two are not reconciled.
    ''' </summary>
    Public Property Nr_Placa As String
        Get
            Return _Nr_Placa
        End Get
        Set(ByVal value As String)
            _Nr_Placa = value
        End Set
    End Property
    Private _X_Exibir_Historico_Movimentacao As Boolean
    ''' <summary>
    ''' A Boolean read without a null test. The class itself never consults it.
    ''' </summary>
    Public Property X_Exibir_Historico_Movimentacao As Boolean
        Get
            Return _X_Exibir_Historico_Movimentacao
        End Get
        Set(ByVal value As Boolean)
            _X_Exibir_Historico_Movimentacao = value
        End Set
    End Property
    Private _Cd_Vendedor_Indicador As Integer
    ''' <summary>
    ''' Code from CD_VENDEDOR_INDICADOR, 0 when null. It is independent of Cd_Vendedor.
    ''' </summary>
    Public Property Cd_Vendedor_Indicador As Integer
        Get
            Return _Cd_Vendedor_Indicador
        End Get
        Set(ByVal value As Integer)
            _Cd_Vendedor_Indicador = value
        End Set
    End Property
    Private _Ds_Vendedor_Indicador As String
    Public Property Ds_Vendedor_Indicador As String
        Get
            Return _Ds_Vendedor_Indicador
        End Get
        Set(ByVal value As String)
            _Ds_Vendedor_Indicador = value
        End Set
    End Property
    Private _X_Conferido As Boolean
    ''' <summary>
    ''' A Boolean read without a null test in ObterOrcamento.
    ''' </summary>
    Public Property X_Conferido As Boolean
        Get
            Return _X_Conferido
        End Get
        Set(ByVal value As Boolean)
            _X_Conferido = value
        End Set
    End Property
    Private _Cd_Classificacao As Integer
    Public Property Cd_Classificacao As Integer
        Get
            Return _Cd_Classificacao
        End Get
        Set(ByVal value As Integer)
            _Cd_Classificacao = value
        End Set
    End Property
    Private _Ds_Classificacao As String
    Public Property Ds_Classificacao As String
        Get
            Return _Ds_Classificacao
        End Get
        Set(ByVal value As String)
            _Ds_Classificacao = value
        End Set
    End Property
    Private _Vl_Total_Geral As Decimal
    ''' <summary>
    ''' Copied from VL_TOTAL_GERAL. It is not computed from Vl_Total, Vl_Frete or any discount.
    ''' </summary>
    Public Property Vl_Total_Geral As Decimal
        Get
            Return _Vl_Total_Geral
        End Get
        Set(ByVal value As Decimal)
            _Vl_Total_Geral = value
        End Set
    End Property
    Private _Cd_Usuario_Autorizou As Integer
    Public Property Cd_Usuario_Autorizou As Integer
        Get
            Return _Cd_Usuario_Autorizou
        End Get
        Set(ByVal value As Integer)
            _Cd_Usuario_Autorizou = value
        End Set
    End Property
    Private _Dt_Autorizacao As DateTime
    ''' <summary>
    ''' Takes the helper's value when DT_AUTORIZACAO is null, so a null date cannot be recognised
    ''' from this property alone.
    ''' </summary>
    Public Property Dt_Autorizacao As DateTime
        Get
            Return _Dt_Autorizacao
        End Get
        Set(ByVal value As DateTime)
            _Dt_Autorizacao = value
        End Set
    End Property
    Private _Ds_Usuario_Autorizou As String
    Public Property Ds_Usuario_Autorizou As String
        Get
            Return _Ds_Usuario_Autorizou
        End Get
        Set(ByVal value As String)
            _Ds_Usuario_Autorizou = value
        End Set
    End Property
    Private _Ds_Motivo_Nao_Autorizacao As String
    ''' <summary>
    ''' Text from DS_MOTIVO_NAO_AUTORIZACAO, String.Empty when null.
    ''' </summary>
    Public Property Ds_Motivo_Nao_Autorizacao As String
        Get
            Return _Ds_Motivo_Nao_Autorizacao
        End Get
        Set(ByVal value As String)
            _Ds_Motivo_Nao_Autorizacao = value
        End Set
    End Property
    Private _Cd_Status_Situacao_Fluxograma_Orcamentos As Integer
    Public Property Cd_Status_Situacao_Fluxograma_Orcamentos As Integer
        Get
            Return _Cd_Status_Situacao_Fluxograma_Orcamentos
        End Get
        Set(ByVal value As Integer)
            _Cd_Status_Situacao_Fluxograma_Orcamentos = value
        End Set
    End Property
    Private _Dt_Vencimento As DateTime
    ''' <summary>
    ''' Same null fallback as the other dates. It is not derived from Nr_Dias_Validade_Orcamento or
    ''' Dt_Emissao.
    ''' </summary>
    Public Property Dt_Vencimento As DateTime
        Get
            Return _Dt_Vencimento
        End Get
        Set(ByVal value As DateTime)
            _Dt_Vencimento = value
        End Set
    End Property
    Private _Dt_Retorno As DateTime
    ''' <summary>
    ''' Date from DT_RETORNO, with the helper's value when null.
    ''' </summary>
    Public Property Dt_Retorno As DateTime
        Get
            Return _Dt_Retorno
        End Get
        Set(ByVal value As DateTime)
            _Dt_Retorno = value
        End Set
    End Property
    Private _Nr_Dias_Validade_Orcamento As Integer
    ''' <summary>
    ''' Integer from NR_DIAS_VALIDADE_ORCAMENTO, 0 when null. It is not applied to any date here.
    ''' </summary>
    Public Property Nr_Dias_Validade_Orcamento As Integer
        Get
            Return _Nr_Dias_Validade_Orcamento
        End Get
        Set(ByVal value As Integer)
            _Nr_Dias_Validade_Orcamento = value
        End Set
    End Property
    Private _Cd_Obra As Integer
    Public Property Cd_Obra As Integer
        Get
            Return _Cd_Obra
        End Get
        Set(ByVal value As Integer)
            _Cd_Obra = value
        End Set
    End Property
    Private _Ds_Obra As String
    Public Property Ds_Obra As String
        Get
            Return _Ds_Obra
        End Get
        Set(ByVal value As String)
            _Ds_Obra = value
        End Set
    End Property
    Private _X_Dav_Mesclada As Boolean
    ''' <summary>
    ''' A Boolean read without a null test. The class takes no action based on it.
    ''' </summary>
    Public Property X_Dav_Mesclada As Boolean
        Get
            Return _X_Dav_Mesclada
        End Get
        Set(ByVal value As Boolean)
            _X_Dav_Mesclada = value
        End Set
    End Property
    Private _Nr_Registro_Bloqueado_Edicao As Integer
    ''' <summary>
    ''' Only a snapshot taken at load time. No method in this class writes to the database, so
    ''' changing it here neither sets nor releases any lock.
    ''' </summary>
    Public Property Nr_Registro_Bloqueado_Edicao As Integer
        Get
            Return _Nr_Registro_Bloqueado_Edicao
        End Get
        Set(ByVal value As Integer)
            _Nr_Registro_Bloqueado_Edicao = value
        End Set
    End Property
    Private _Cd_Usuario_Editando_Registro As Integer
    ''' <summary>
    ''' Snapshot from CD_USUARIO_EDITANDO_REGISTRO, 0 when null. Assigning it here has no effect on
    ''' the stored record.
    ''' </summary>
    Public Property Cd_Usuario_Editando_Registro As Integer
        Get
            Return _Cd_Usuario_Editando_Registro
        End Get
        Set(ByVal value As Integer)
            _Cd_Usuario_Editando_Registro = value
        End Set
    End Property
    Private _Vl_Total_Liquido As Decimal
    ''' <summary>
    ''' Copied from VL_TOTAL_LIQUIDO. No subtraction of discounts is done here.
    ''' </summary>
    Public Property Vl_Total_Liquido As Decimal
        Get
            Return _Vl_Total_Liquido
        End Get
        Set(ByVal value As Decimal)
            _Vl_Total_Liquido = value
        End Set
    End Property
    Private _Cd_Tipo_Pagamento As Integer
    Public Property Cd_Tipo_Pagamento As Integer
        Get
            Return _Cd_Tipo_Pagamento
        End Get
        Set(ByVal value As Integer)
            _Cd_Tipo_Pagamento = value
        End Set
    End Property
    Private _Cd_Origem_Dados As Integer
    Public Property Cd_Origem_Dados As Integer
        Get
            Return _Cd_Origem_Dados
        End Get
        Set(ByVal value As Integer)
            _Cd_Origem_Dados = value
        End Set
    End Property
    Private _Ds_Email_Boleto_Entidade As String
    Public Property Ds_Email_Boleto_Entidade As String
        Get
            Return _Ds_Email_Boleto_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Email_Boleto_Entidade = value
        End Set
    End Property
    Private _Ds_Email_Pedido_Entidade As String
    Public Property Ds_Email_Pedido_Entidade As String
        Get
            Return _Ds_Email_Pedido_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Email_Pedido_Entidade = value
        End Set
    End Property
    Private _Ds_Email_Orcamento_Entidade As String
    Public Property Ds_Email_Orcamento_Entidade As String
        Get
            Return _Ds_Email_Orcamento_Entidade
        End Get
        Set(ByVal value As String)
            _Ds_Email_Orcamento_Entidade = value
        End Set
    End Property
    Private _Nr_Tipo_Autorizacao_Credito As Integer
    ''' <summary>
    ''' Integer from NR_TIPO_AUTORIZACAO_CREDITO, 0 when null. Its values are not interpreted here.
    ''' </summary>
    Public Property Nr_Tipo_Autorizacao_Credito As Integer
        Get
            Return _Nr_Tipo_Autorizacao_Credito
        End Get
        Set(ByVal value As Integer)
            _Nr_Tipo_Autorizacao_Credito = value
        End Set
    End Property
    Private _Pr_Indice_Venda As Decimal
    ''' <summary>
    ''' Copied as stored from PR_INDICE_VENDA. It is not applied to any price here.
    ''' </summary>
    Public Property Pr_Indice_Venda As Decimal
        Get
            Return _Pr_Indice_Venda
        End Get
        Set(ByVal value As Decimal)
            _Pr_Indice_Venda = value
        End Set
    End Property
    Private _X_Finalizacao As Boolean
    ''' <summary>
    ''' A Boolean read without a null test in ObterOrcamento.
    ''' </summary>
    Public Property X_Finalizacao As Boolean
        Get
            Return _X_Finalizacao
        End Get
        Set(ByVal value As Boolean)
            _X_Finalizacao = value
        End Set
    End Property
    Private _Cd_Contato As Integer
    Public Property Cd_Contato As Integer
        Get
            Return _Cd_Contato
        End Get
        Set(ByVal value As Integer)
            _Cd_Contato = value
        End Set
    End Property
    Private _Ds_Contato As String
    Public Property Ds_Contato As String
        Get
            Return _Ds_Contato
        End Get
        Set(ByVal value As String)
            _Ds_Contato = value
        End Set
    End Property
    Private _Vl_Desconto_Total As Decimal
    ''' <summary>
    ''' Copied from VL_DESCONTO_TOTAL. It is not the sum of Vl_Desconto and Vl_Desconto_Itens as
    ''' computed by this class.
    ''' </summary>
    Public Property Vl_Desconto_Total As Decimal
        Get
            Return _Vl_Desconto_Total
        End Get
        Set(ByVal value As Decimal)
            _Vl_Desconto_Total = value
        End Set
    End Property
    Private _Cd_Moeda As Integer
    ''' <summary>
    ''' Code from CD_MOEDA, 0 when null. Together with Vl_Cotacao it is stored only; no amount is
    ''' converted here.
    ''' </summary>
    Public Property Cd_Moeda As Integer
        Get
            Return _Cd_Moeda
        End Get
        Set(ByVal value As Integer)
            _Cd_Moeda = value
        End Set
    End Property
    Private _Ds_Moeda As String
    Public Property Ds_Moeda As String
        Get
            Return _Ds_Moeda
        End Get
        Set(ByVal value As String)
            _Ds_Moeda = value
        End Set
    End Property
    Private _Ds_Email As String
    Public Property Ds_Email As String
        Get
            Return _Ds_Email
        End Get
        Set(ByVal value As String)
            _Ds_Email = value
        End Set
    End Property
    Private _Cd_Tipo_Orcamento As Integer
    Public Property Cd_Tipo_Orcamento As Integer
        Get
            Return _Cd_Tipo_Orcamento
        End Get
        Set(ByVal value As Integer)
            _Cd_Tipo_Orcamento = value
        End Set
    End Property
    Private _Ds_Tipo_Orcamento As String
    Public Property Ds_Tipo_Orcamento As String
        Get
            Return _Ds_Tipo_Orcamento
        End Get
        Set(ByVal value As String)
            _Ds_Tipo_Orcamento = value
        End Set
    End Property
    Private _X_Gerar_Nf_Transferencia_Automatica As Boolean
    ''' <summary>
    ''' A Boolean read without a null test. Nothing in this class acts on it.
    ''' </summary>
    Public Property X_Gerar_Nf_Transferencia_Automatica As Boolean
        Get
            Return _X_Gerar_Nf_Transferencia_Automatica
        End Get
        Set(ByVal value As Boolean)
            _X_Gerar_Nf_Transferencia_Automatica = value
        End Set
    End Property
    Private _Cd_Entidade_Autorizada As Integer
    Public Property Cd_Entidade_Autorizada As Integer
        Get
            Return _Cd_Entidade_Autorizada
        End Get
        Set(ByVal value As Integer)
            _Cd_Entidade_Autorizada = value
        End Set
    End Property
    Private _Ds_Desconto_Cascata As String
    ''' <summary>
    ''' Text copied as stored from DS_DESCONTO_CASCATA. It is not parsed into discount values here.
    ''' </summary>
    Public Property Ds_Desconto_Cascata As String
        Get
            Return _Ds_Desconto_Cascata
        End Get
        Set(ByVal value As String)
            _Ds_Desconto_Cascata = value
        End Set
    End Property
    Private _Ds_Md5_Vl_Total As String
    ''' <summary>
    ''' Text from DS_MD5_VL_TOTAL. No hash is computed or checked against Vl_Total in this class.
    ''' </summary>
    Public Property Ds_Md5_Vl_Total As String
        Get
            Return _Ds_Md5_Vl_Total
        End Get
        Set(ByVal value As String)
            _Ds_Md5_Vl_Total = value
        End Set
    End Property
    Private _Ds_Md5_Dt_Emissao As String
    ''' <summary>
    ''' Text from DS_MD5_DT_EMISSAO, stored without any comparison to Dt_Emissao.
    ''' </summary>
    Public Property Ds_Md5_Dt_Emissao As String
        Get
            Return _Ds_Md5_Dt_Emissao
        End Get
        Set(ByVal value As String)
            _Ds_Md5_Dt_Emissao = value
        End Set
    End Property
    Private _Ds_Md5_Nr_Dav_Gerencial As String
    Public Property Ds_Md5_Nr_Dav_Gerencial As String
        Get
            Return _Ds_Md5_Nr_Dav_Gerencial
        End Get
        Set(ByVal value As String)
            _Ds_Md5_Nr_Dav_Gerencial = value
        End Set
    End Property
    Private _Cd_Tabela_Preco As Integer
    ''' <summary>
    ''' Code from CD_TABELA_PRECO, 0 when null. No prices are read from it here.
    ''' </summary>
    Public Property Cd_Tabela_Preco As Integer
        Get
            Return _Cd_Tabela_Preco
        End Get
        Set(ByVal value As Integer)
            _Cd_Tabela_Preco = value
        End Set
    End Property
    Private _Ds_Tabela_Preco As String
    Public Property Ds_Tabela_Preco As String
        Get
            Return _Ds_Tabela_Preco
        End Get
        Set(ByVal value As String)
            _Ds_Tabela_Preco = value
        End Set
    End Property
    Private _Vl_Ipi As Decimal
    ''' <summary>
    ''' Tax amount copied from VL_IPI. It is not added into Vl_Total here.
    ''' </summary>
    Public Property Vl_Ipi As Decimal
        Get
            Return _Vl_Ipi
        End Get
        Set(ByVal value As Decimal)
            _Vl_Ipi = value
        End Set
    End Property
    Private _Vl_Icms_Subst As Decimal
    ''' <summary>
    ''' Amount copied from VL_ICMS_SUBST, 0 when null, with no effect on other totals.
    ''' </summary>
    Public Property Vl_Icms_Subst As Decimal
        Get
            Return _Vl_Icms_Subst
        End Get
        Set(ByVal value As Decimal)
            _Vl_Icms_Subst = value
        End Set
    End Property
    Private _Vl_Cotacao As Decimal
    ''' <summary>
    ''' Copied from VL_COTACAO, 0 when null. It is not multiplied into any amount by this class.
    ''' </summary>
    Public Property Vl_Cotacao As Decimal
        Get
            Return _Vl_Cotacao
        End Get
        Set(ByVal value As Decimal)
            _Vl_Cotacao = value
        End Set
    End Property

    'Itens do Orçameno
    Private _Itens As List(Of OrcamentoItens)
    ''' <summary>
    ''' Replaced by Inicializar whenever Cd_Orcamento or Cd_Forma_Pagamento changes. A caller still
    ''' holding the old list can keep adding to it, but the object no longer exposes that list.
    ''' </summary>
    Public Property Itens As List(Of OrcamentoItens)
        Get
            Return _Itens
        End Get
        Set(value As List(Of OrcamentoItens))
            _Itens = value
        End Set
    End Property

    ''' <summary>
    ''' Serviços do Orçamento
    ''' </summary>
    ''' <remarks>Antigos SubPedidos</remarks>
    Private _Servicos As List(Of OrcamentoServicos)
    ''' <summary>
    ''' Follows the same replacement rule as Itens. The load does not fill it, so it is empty after
    ''' any constructor call or code change.
    ''' </summary>
    Public Property Servicos As List(Of OrcamentoServicos)
        Get
            Return _Servicos
        End Get
        Set(value As List(Of OrcamentoServicos))
            _Servicos = value
        End Set
    End Property

    ''' <summary>
    ''' Allocates new empty lists rather than clearing the old ones. Earlier references stay intact
    ''' but are detached from this object. The setters use it as a reset after each key change.
    ''' </summary>
    Private Sub Inicializar()
        Itens = New List(Of OrcamentoItens)
        Servicos = New List(Of OrcamentoServicos)
    End Sub

    ''' <summary>
    ''' Common path for the two notifying setters. It raises PropertyChanged first, then runs the
    ''' side effect chosen by the property name, then resets the lists. The value arrives as Object,
    ''' so it is converted to the type each side effect needs.
    ''' </summary>
    Private Sub OnPropertyChange(ByVal propertyName As String, ByVal propertyValue As Object)
        ' Sits outside the Try. A handler that throws sends the exception to the setter's caller,
        ' and the load and list reset are skipped, although the field already holds the new value.
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
        Try
            ' The cases match on the exact name strings passed by the setters. A renamed property
            ' must keep its string here, or its side effect stops running.
            Select Case propertyName
                Case "Cd_Orcamento"
                    ' ObterOrcamento takes an Integer, so the Long is narrowed on the call. A code
                    ' above 2,147,483,647, such as 3000000000, fails that conversion and goes to
                    ' the catch below without loading.
                    ObterOrcamento(Convert.ToInt64(propertyValue))
                Case "Cd_Forma_Pagamento"
                    ' Builds a new FormaDePagamento for the code on every change. If the
                    ' construction fails, the property keeps its earlier object and the catch
                    ' handles the error.
                    Me.FormaDePagamento = New prj_PDV.FormaDePagamento(Convert.ToInt32(propertyValue))
            End Select
            ' Runs after either side effect, inside the Try. If the side effect throws, the reset
            ' is skipped and the lists keep their previous contents.
            Inicializar()
        Catch ex As Exception
            ' Reports the message together with the "Natureza do Evento" label and this method's
            ' name. The exception is not rethrown, so the setter returns normally with its field
            ' already changed.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one SEL_ORCAMENTOS row into the properties through their setters. If no row matches,
    ''' nothing is assigned. Failures are reported, not thrown, so the object can be left partly
    ''' loaded: properties before the failing column hold new values and the rest keep old ones.
    ''' </summary>
    Private Sub ObterOrcamento(ByVal Codigo_Orcamento As Integer)
        Dim rsDados As ADODB.Recordset = New ADODB.Recordset
        ' The code is appended as its decimal text. For example, 42 gives SELECT * FROM
        ' SEL_ORCAMENTOS WHERE CD_ORCAMENTO = 42.
        Dim strSql As String = "SELECT * FROM SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & Codigo_Orcamento

        Try

            With rsDados

                ' State 1 is the ADO open state. A freshly created recordset starts closed, so
                ' this close runs only if the object was already open.
                If .State = 1 Then .Close()

                ' Uses the shared connection ConexaoBd.CnBanco. That connection has to be usable
                ' when this runs, or Open fails into the catch.
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount report the real number of rows;
                ' server-side cursors can report -1. With a client cursor, ADO supplies a static
                ' snapshot whatever cursor type is requested.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' With zero rows, the loop is skipped and every property keeps its value from
                ' before the call.
                If .RecordCount > 0 Then

                    ' Copies each returned row in turn. If several rows shared the code, the last
                    ' one's values would be the ones left. Each Fields lookup needs the column to
                    ' exist under that name, or it raises an error that ends the load.
                    While Not .EOF

                        ' Writes back the same code that triggered the load. The setter's equality
                        ' check makes this a no-op, which prevents an endless reload. A null would
                        ' give 0, changing the key and starting a load for code 0.
                        Me.Cd_Orcamento = If(Not IsDBNull(rsDados.Fields("CD_ORCAMENTO").Value), rsDados.Fields("CD_ORCAMENTO").Value, 0)
                        ' Overwrites whatever the constructor had, but the constructor applies its
                        ' own nonzero company and branch arguments only after this load returns.
                        Me.Cd_Empresa = If(Not IsDBNull(rsDados.Fields("CD_EMPRESA").Value), rsDados.Fields("CD_EMPRESA").Value, 0)
                        Me.Cd_Filial = If(Not IsDBNull(rsDados.Fields("CD_FILIAL").Value), rsDados.Fields("CD_FILIAL").Value, 0)
                        Me.Cd_Status = If(Not IsDBNull(rsDados.Fields("CD_STATUS").Value), rsDados.Fields("CD_STATUS").Value, 0)
                        Me.Cd_Entidade = If(Not IsDBNull(rsDados.Fields("CD_ENTIDADE").Value), rsDados.Fields("CD_ENTIDADE").Value, 0)
                        ' When the code differs from the current one, this fires OnPropertyChange
                        ' mid-load: it builds FormaDePagamento and resets Itens and Servicos
                        ' before the remaining columns are copied.
                        Me.Cd_Forma_Pagamento = If(Not IsDBNull(rsDados.Fields("CD_FORMA_PAGAMENTO").Value), rsDados.Fields("CD_FORMA_PAGAMENTO").Value, 0)
                        Me.Cd_Carteira = If(Not IsDBNull(rsDados.Fields("CD_CARTEIRA").Value), rsDados.Fields("CD_CARTEIRA").Value, 0)
                        Me.Cd_Frete = If(Not IsDBNull(rsDados.Fields("CD_FRETE").Value), rsDados.Fields("CD_FRETE").Value, 0)
                        Me.Cd_Transportador = If(Not IsDBNull(rsDados.Fields("CD_TRANSPORTADOR").Value), rsDados.Fields("CD_TRANSPORTADOR").Value, 0)
                        Me.Cd_Prazo_Entrega = If(Not IsDBNull(rsDados.Fields("CD_PRAZO_ENTREGA").Value), rsDados.Fields("CD_PRAZO_ENTREGA").Value, 0)
                        Me.Cd_Vendedor = If(Not IsDBNull(rsDados.Fields("CD_VENDEDOR").Value), rsDados.Fields("CD_VENDEDOR").Value, 0)
                        Me.Cd_Usuario = If(Not IsDBNull(rsDados.Fields("CD_USUARIO").Value), rsDados.Fields("CD_USUARIO").Value, 0)
                        Me.Cd_Usuarioat = If(Not IsDBNull(rsDados.Fields("CD_USUARIOAT").Value), rsDados.Fields("CD_USUARIOAT").Value, 0)
                        ' The If operator evaluates only the chosen branch, so the column is read
                        ' twice only when it is not null. The Object result is converted to String
                        ' on assignment.
                        Me.Ds_Impostos = If(Not IsDBNull(rsDados.Fields("DS_IMPOSTOS").Value), rsDados.Fields("DS_IMPOSTOS").Value, String.Empty)
                        Me.Ds_Cabecalho = If(Not IsDBNull(rsDados.Fields("DS_CABECALHO").Value), rsDados.Fields("DS_CABECALHO").Value, String.Empty)
                        Me.Ds_Obs = If(Not IsDBNull(rsDados.Fields("DS_OBS").Value), rsDados.Fields("DS_OBS").Value, String.Empty)
                        Me.Ds_Validade = If(Not IsDBNull(rsDados.Fields("DS_VALIDADE").Value), rsDados.Fields("DS_VALIDADE").Value, String.Empty)
                        ' The fallback helper is called only when the column is null, once for
                        ' each null date column. Its result is stored in place of the missing
                        ' date.
                        Me.Dt_Cadastro = If(Not IsDBNull(rsDados.Fields("DT_CADASTRO").Value), rsDados.Fields("DT_CADASTRO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Dt_Atualizacao = If(Not IsDBNull(rsDados.Fields("DT_ATUALIZACAO").Value), rsDados.Fields("DT_ATUALIZACAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Dt_Emissao = If(Not IsDBNull(rsDados.Fields("DT_EMISSAO").Value), rsDados.Fields("DT_EMISSAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Dt_Entrega = If(Not IsDBNull(rsDados.Fields("DT_ENTREGA").Value), rsDados.Fields("DT_ENTREGA").Value, Funcoes.Busca_DataHora_Servidor(4))
                        ' When the column is null, the Integer 0 is converted to Decimal 0.
                        ' Otherwise the column value is converted on assignment.
                        Me.Vl_Frete = If(Not IsDBNull(rsDados.Fields("VL_FRETE").Value), rsDados.Fields("VL_FRETE").Value, 0)
                        Me.Ds_Filial = If(Not IsDBNull(rsDados.Fields("DS_FILIAL").Value), rsDados.Fields("DS_FILIAL").Value, String.Empty)
                        Me.Ds_Status = If(Not IsDBNull(rsDados.Fields("DS_STATUS").Value), rsDados.Fields("DS_STATUS").Value, String.Empty)
                        Me.Ds_Forma_Pagamento = If(Not IsDBNull(rsDados.Fields("DS_FORMA_PAGAMENTO").Value), rsDados.Fields("DS_FORMA_PAGAMENTO").Value, String.Empty)
                        Me.Ds_Carteira = If(Not IsDBNull(rsDados.Fields("DS_CARTEIRA").Value), rsDados.Fields("DS_CARTEIRA").Value, String.Empty)
                        Me.Ds_Transportador = If(Not IsDBNull(rsDados.Fields("DS_TRANSPORTADOR").Value), rsDados.Fields("DS_TRANSPORTADOR").Value, String.Empty)
                        Me.Ds_Prazo_Entrega = If(Not IsDBNull(rsDados.Fields("DS_PRAZO_ENTREGA").Value), rsDados.Fields("DS_PRAZO_ENTREGA").Value, String.Empty)
                        Me.Ds_Vendedor = If(Not IsDBNull(rsDados.Fields("DS_VENDEDOR").Value), rsDados.Fields("DS_VENDEDOR").Value, String.Empty)
                        Me.Ds_Login = If(Not IsDBNull(rsDados.Fields("DS_LOGIN").Value), rsDados.Fields("DS_LOGIN").Value, String.Empty)
                        Me.Ds_Loginat = If(Not IsDBNull(rsDados.Fields("DS_LOGINAT").Value), rsDados.Fields("DS_LOGINAT").Value, String.Empty)
                        Me.Ds_Empresa = If(Not IsDBNull(rsDados.Fields("DS_EMPRESA").Value), rsDados.Fields("DS_EMPRESA").Value, String.Empty)
                        Me.Ds_Cidade_Filial = If(Not IsDBNull(rsDados.Fields("DS_CIDADE_FILIAL").Value), rsDados.Fields("DS_CIDADE_FILIAL").Value, String.Empty)
                        Me.Ds_Uf_Filial = If(Not IsDBNull(rsDados.Fields("DS_UF_FILIAL").Value), rsDados.Fields("DS_UF_FILIAL").Value, String.Empty)
                        Me.Ds_Fantasia_Entidade = If(Not IsDBNull(rsDados.Fields("DS_FANTASIA_ENTIDADE").Value), rsDados.Fields("DS_FANTASIA_ENTIDADE").Value, String.Empty)
                        Me.Ds_Endereco_Entidade = If(Not IsDBNull(rsDados.Fields("DS_ENDERECO_ENTIDADE").Value), rsDados.Fields("DS_ENDERECO_ENTIDADE").Value, String.Empty)
                        Me.Ds_Bairro_Entidade = If(Not IsDBNull(rsDados.Fields("DS_BAIRRO_ENTIDADE").Value), rsDados.Fields("DS_BAIRRO_ENTIDADE").Value, String.Empty)
                        Me.Nr_Cep_Entidade = If(Not IsDBNull(rsDados.Fields("NR_CEP_ENTIDADE").Value), rsDados.Fields("NR_CEP_ENTIDADE").Value, String.Empty)
                        Me.Ds_Home_Page_Entidade = If(Not IsDBNull(rsDados.Fields("DS_HOME_PAGE_ENTIDADE").Value), rsDados.Fields("DS_HOME_PAGE_ENTIDADE").Value, String.Empty)
                        Me.Ds_Email_Entidade = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_ENTIDADE").Value), rsDados.Fields("DS_EMAIL_ENTIDADE").Value, String.Empty)
                        ' A numeric column is copied into an Integer property. A null becomes 0,
                        ' and any value outside the Integer range fails the conversion and ends
                        ' the load.
                        Me.Nr_Numero_Entidade = If(Not IsDBNull(rsDados.Fields("NR_NUMERO_ENTIDADE").Value), rsDados.Fields("NR_NUMERO_ENTIDADE").Value, 0)
                        Me.Ds_Complemento_Entidade = If(Not IsDBNull(rsDados.Fields("DS_COMPLEMENTO_ENTIDADE").Value), rsDados.Fields("DS_COMPLEMENTO_ENTIDADE").Value, String.Empty)
                        Me.Nr_Ddd_Entidade = If(Not IsDBNull(rsDados.Fields("NR_DDD_ENTIDADE").Value), rsDados.Fields("NR_DDD_ENTIDADE").Value, String.Empty)
                        Me.Nr_Telefone_Entidade = If(Not IsDBNull(rsDados.Fields("NR_TELEFONE_ENTIDADE").Value), rsDados.Fields("NR_TELEFONE_ENTIDADE").Value, String.Empty)
                        Me.Nr_Fax_Entidade = If(Not IsDBNull(rsDados.Fields("NR_FAX_ENTIDADE").Value), rsDados.Fields("NR_FAX_ENTIDADE").Value, String.Empty)
                        Me.Nr_Celular_Entidade = If(Not IsDBNull(rsDados.Fields("NR_CELULAR_ENTIDADE").Value), rsDados.Fields("NR_CELULAR_ENTIDADE").Value, String.Empty)
                        Me.Nr_Cpfcnpj_Entidade = If(Not IsDBNull(rsDados.Fields("NR_CPFCNPJ_ENTIDADE").Value), rsDados.Fields("NR_CPFCNPJ_ENTIDADE").Value, String.Empty)
                        Me.Nr_Ie_Entidade = If(Not IsDBNull(rsDados.Fields("NR_IE_ENTIDADE").Value), rsDados.Fields("NR_IE_ENTIDADE").Value, String.Empty)
                        Me.Ds_Cidade_Entidade = If(Not IsDBNull(rsDados.Fields("DS_CIDADE_ENTIDADE").Value), rsDados.Fields("DS_CIDADE_ENTIDADE").Value, String.Empty)
                        Me.Ds_Uf_Entidade = If(Not IsDBNull(rsDados.Fields("DS_UF_ENTIDADE").Value), rsDados.Fields("DS_UF_ENTIDADE").Value, String.Empty)
                        ' Same 0-for-null rule. A missing number and a stored 0 end up identical.
                        Me.Nr_Cupom_Fiscal = If(Not IsDBNull(rsDados.Fields("NR_CUPOM_FISCAL").Value), rsDados.Fields("NR_CUPOM_FISCAL").Value, 0)
                        Me.Ds_Endereco_Filial = If(Not IsDBNull(rsDados.Fields("DS_ENDERECO_FILIAL").Value), rsDados.Fields("DS_ENDERECO_FILIAL").Value, String.Empty)
                        Me.Ds_Bairro_Filial = If(Not IsDBNull(rsDados.Fields("DS_BAIRRO_FILIAL").Value), rsDados.Fields("DS_BAIRRO_FILIAL").Value, String.Empty)
                        Me.Nr_Cep_Filial = If(Not IsDBNull(rsDados.Fields("NR_CEP_FILIAL").Value), rsDados.Fields("NR_CEP_FILIAL").Value, String.Empty)
                        Me.Ds_Letra_Filial = If(Not IsDBNull(rsDados.Fields("DS_LETRA_FILIAL").Value), rsDados.Fields("DS_LETRA_FILIAL").Value, String.Empty)
                        Me.Nr_Caixapostal_Filial = If(Not IsDBNull(rsDados.Fields("NR_CAIXAPOSTAL_FILIAL").Value), rsDados.Fields("NR_CAIXAPOSTAL_FILIAL").Value, String.Empty)
                        Me.Nr_Numero_Filial = If(Not IsDBNull(rsDados.Fields("NR_NUMERO_FILIAL").Value), rsDados.Fields("NR_NUMERO_FILIAL").Value, 0)
                        Me.Ds_Home_Page_Filial = If(Not IsDBNull(rsDados.Fields("DS_HOME_PAGE_FILIAL").Value), rsDados.Fields("DS_HOME_PAGE_FILIAL").Value, String.Empty)
                        Me.Ds_Email_Filial = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_FILIAL").Value), rsDados.Fields("DS_EMAIL_FILIAL").Value, String.Empty)
                        Me.Ds_Complemento_Filial = If(Not IsDBNull(rsDados.Fields("DS_COMPLEMENTO_FILIAL").Value), rsDados.Fields("DS_COMPLEMENTO_FILIAL").Value, String.Empty)
                        Me.Nr_Ddd_Filial = If(Not IsDBNull(rsDados.Fields("NR_DDD_FILIAL").Value), rsDados.Fields("NR_DDD_FILIAL").Value, String.Empty)
                        Me.Nr_Telefone_Filial = If(Not IsDBNull(rsDados.Fields("NR_TELEFONE_FILIAL").Value), rsDados.Fields("NR_TELEFONE_FILIAL").Value, String.Empty)
                        Me.Nr_Fax_Filial = If(Not IsDBNull(rsDados.Fields("NR_FAX_FILIAL").Value), rsDados.Fields("NR_FAX_FILIAL").Value, String.Empty)
                        Me.Nr_Celular_Filial = If(Not IsDBNull(rsDados.Fields("NR_CELULAR_FILIAL").Value), rsDados.Fields("NR_CELULAR_FILIAL").Value, String.Empty)
                        Me.Nr_Ie_Filial = If(Not IsDBNull(rsDados.Fields("NR_IE_FILIAL").Value), rsDados.Fields("NR_IE_FILIAL").Value, String.Empty)
                        Me.Nr_Cpfcnpj_Filial = If(Not IsDBNull(rsDados.Fields("NR_CPFCNPJ_FILIAL").Value), rsDados.Fields("NR_CPFCNPJ_FILIAL").Value, String.Empty)
                        Me.Nr_Inscmunicipal_Filial = If(Not IsDBNull(rsDados.Fields("NR_INSCMUNICIPAL_FILIAL").Value), rsDados.Fields("NR_INSCMUNICIPAL_FILIAL").Value, String.Empty)
                        Me.Ds_Atencao = If(Not IsDBNull(rsDados.Fields("DS_ATENCAO").Value), rsDados.Fields("DS_ATENCAO").Value, String.Empty)
                        Me.Vl_Desconto = If(Not IsDBNull(rsDados.Fields("VL_DESCONTO").Value), rsDados.Fields("VL_DESCONTO").Value, 0)
                        ' Copies the stored total as it is. The items are not read or summed at
                        ' any point in this load.
                        Me.Vl_Total = If(Not IsDBNull(rsDados.Fields("VL_TOTAL").Value), rsDados.Fields("VL_TOTAL").Value, 0)
                        ' The count is taken from the column, not from the lists, which this load
                        ' leaves empty.
                        Me.Nr_Itens = If(Not IsDBNull(rsDados.Fields("NR_ITENS").Value), rsDados.Fields("NR_ITENS").Value, 0)
                        Me.Ds_Frete = If(Not IsDBNull(rsDados.Fields("DS_FRETE").Value), rsDados.Fields("DS_FRETE").Value, String.Empty)
                        Me.Ds_Entidade_Digitada = If(Not IsDBNull(rsDados.Fields("DS_ENTIDADE_DIGITADA").Value), rsDados.Fields("DS_ENTIDADE_DIGITADA").Value, String.Empty)
                        Me.Ds_Entidade = If(Not IsDBNull(rsDados.Fields("DS_ENTIDADE").Value), rsDados.Fields("DS_ENTIDADE").Value, String.Empty)
                        Me.Ds_Usuario_Nome = If(Not IsDBNull(rsDados.Fields("DS_USUARIO_NOME").Value), rsDados.Fields("DS_USUARIO_NOME").Value, String.Empty)
                        Me.Vl_Desconto_Itens = If(Not IsDBNull(rsDados.Fields("VL_DESCONTO_ITENS").Value), rsDados.Fields("VL_DESCONTO_ITENS").Value, 0)
                        Me.Pr_Desconto = If(Not IsDBNull(rsDados.Fields("PR_DESCONTO").Value), rsDados.Fields("PR_DESCONTO").Value, 0)
                        ' Assigned directly with no DBNull test. A null here raises a conversion
                        ' error, the catch takes over, and every property after this line keeps
                        ' its previous value.
                        Me.X_Pdv = rsDados.Fields("X_PDV").Value
                        Me.Vl_Servicos = If(Not IsDBNull(rsDados.Fields("VL_SERVICOS").Value), rsDados.Fields("VL_SERVICOS").Value, 0)
                        Me.Vl_Materiais = If(Not IsDBNull(rsDados.Fields("VL_MATERIAIS").Value), rsDados.Fields("VL_MATERIAIS").Value, 0)
                        Me.Ds_Email_Transportador = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_TRANSPORTADOR").Value), rsDados.Fields("DS_EMAIL_TRANSPORTADOR").Value, String.Empty)
                        Me.Cd_Ordem_Servico = If(Not IsDBNull(rsDados.Fields("CD_ORDEM_SERVICO").Value), rsDados.Fields("CD_ORDEM_SERVICO").Value, 0)
                        Me.Cd_Pedido = If(Not IsDBNull(rsDados.Fields("CD_PEDIDO").Value), rsDados.Fields("CD_PEDIDO").Value, 0)
                        Me.Cd_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("CD_EQUIPAMENTO_OS").Value), rsDados.Fields("CD_EQUIPAMENTO_OS").Value, 0)
                        Me.Cd_Marca_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("CD_MARCA_EQUIPAMENTO_OS").Value), rsDados.Fields("CD_MARCA_EQUIPAMENTO_OS").Value, 0)
                        Me.Cd_Modelo_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("CD_MODELO_EQUIPAMENTO_OS").Value), rsDados.Fields("CD_MODELO_EQUIPAMENTO_OS").Value, 0)
                        Me.Ds_Equipamento_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("DS_EQUIPAMENTO_EQUIPAMENTO_OS").Value), rsDados.Fields("DS_EQUIPAMENTO_EQUIPAMENTO_OS").Value, String.Empty)
                        ' Same helper fallback for a null column. The result goes into a DateTime
                        ' property without trimming.
                        Me.Dt_Garantia_Os = If(Not IsDBNull(rsDados.Fields("DT_GARANTIA_OS").Value), rsDados.Fields("DT_GARANTIA_OS").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Dt_Entrega_Os = If(Not IsDBNull(rsDados.Fields("DT_ENTREGA_OS").Value), rsDados.Fields("DT_ENTREGA_OS").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Hr_Entrega_Os = If(Not IsDBNull(rsDados.Fields("HR_ENTREGA_OS").Value), rsDados.Fields("HR_ENTREGA_OS").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Nr_Serie_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("NR_SERIE_EQUIPAMENTO_OS").Value), rsDados.Fields("NR_SERIE_EQUIPAMENTO_OS").Value, String.Empty)
                        Me.Nr_Ano_Fabricacao_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("NR_ANO_FABRICACAO_EQUIPAMENTO_OS").Value), rsDados.Fields("NR_ANO_FABRICACAO_EQUIPAMENTO_OS").Value, 0)
                        Me.Nr_Ano_Modelo_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("NR_ANO_MODELO_EQUIPAMENTO_OS").Value), rsDados.Fields("NR_ANO_MODELO_EQUIPAMENTO_OS").Value, 0)
                        Me.Nr_Placa_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("NR_PLACA_EQUIPAMENTO_OS").Value), rsDados.Fields("NR_PLACA_EQUIPAMENTO_OS").Value, String.Empty)
                        Me.Nr_Renavam_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("NR_RENAVAM_EQUIPAMENTO_OS").Value), rsDados.Fields("NR_RENAVAM_EQUIPAMENTO_OS").Value, String.Empty)
                        Me.Nr_Quilometragem_Equipamento_Os = If(Not IsDBNull(rsDados.Fields("NR_QUILOMETRAGEM_EQUIPAMENTO_OS").Value), rsDados.Fields("NR_QUILOMETRAGEM_EQUIPAMENTO_OS").Value, 0)
                        Me.Hr_Inicio_Os = If(Not IsDBNull(rsDados.Fields("HR_INICIO_OS").Value), rsDados.Fields("HR_INICIO_OS").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Ds_Obs_Os = If(Not IsDBNull(rsDados.Fields("DS_OBS_OS").Value), rsDados.Fields("DS_OBS_OS").Value, String.Empty)
                        Me.Ds_Obs_Interna_Os = If(Not IsDBNull(rsDados.Fields("DS_OBS_INTERNA_OS").Value), rsDados.Fields("DS_OBS_INTERNA_OS").Value, String.Empty)
                        Me.Ds_Email_Vendededor = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_VENDEDEDOR").Value), rsDados.Fields("DS_EMAIL_VENDEDEDOR").Value, String.Empty)
                        Me.Cd_Status_Situacao = If(Not IsDBNull(rsDados.Fields("CD_STATUS_SITUACAO").Value), rsDados.Fields("CD_STATUS_SITUACAO").Value, 0)
                        Me.Ds_Status_Situacao = If(Not IsDBNull(rsDados.Fields("DS_STATUS_SITUACAO").Value), rsDados.Fields("DS_STATUS_SITUACAO").Value, String.Empty)
                        ' Unguarded Boolean read, with the same failure effect as X_PDV if the
                        ' column is null.
                        Me.X_Imprimiu_Dav = rsDados.Fields("X_IMPRIMIU_DAV").Value
                        Me.Nr_Documento_Entrada = If(Not IsDBNull(rsDados.Fields("NR_DOCUMENTO_ENTRADA").Value), rsDados.Fields("NR_DOCUMENTO_ENTRADA").Value, String.Empty)
                        Me.Vl_Outras = If(Not IsDBNull(rsDados.Fields("VL_OUTRAS").Value), rsDados.Fields("VL_OUTRAS").Value, 0)
                        Me.Nr_Dav_Gerencial = If(Not IsDBNull(rsDados.Fields("NR_DAV_GERENCIAL").Value), rsDados.Fields("NR_DAV_GERENCIAL").Value, 0)
                        ' Unguarded Boolean read. A null column ends the load at this field.
                        Me.X_Imprimiu_Dav_Nao_Fiscal = rsDados.Fields("X_IMPRIMIU_DAV_NAO_FISCAL").Value
                        Me.Cd_Veiculo = If(Not IsDBNull(rsDados.Fields("CD_VEICULO").Value), rsDados.Fields("CD_VEICULO").Value, 0)
                        Me.Ds_Veiculo = If(Not IsDBNull(rsDados.Fields("DS_VEICULO").Value), rsDados.Fields("DS_VEICULO").Value, String.Empty)
                        Me.Nr_Quilometragem_Inicial = If(Not IsDBNull(rsDados.Fields("NR_QUILOMETRAGEM_INICIAL").Value), rsDados.Fields("NR_QUILOMETRAGEM_INICIAL").Value, 0)
                        Me.Nr_Quilometragem_Final = If(Not IsDBNull(rsDados.Fields("NR_QUILOMETRAGEM_FINAL").Value), rsDados.Fields("NR_QUILOMETRAGEM_FINAL").Value, 0)
                        Me.Nr_Placa = If(Not IsDBNull(rsDados.Fields("NR_PLACA").Value), rsDados.Fields("NR_PLACA").Value, String.Empty)
                        ' Unguarded Boolean read. Properties assigned after it depend on this
                        ' column holding a value.
                        Me.X_Exibir_Historico_Movimentacao = rsDados.Fields("X_EXIBIR_HISTORICO_MOVIMENTACAO").Value
                        Me.Cd_Vendedor_Indicador = If(Not IsDBNull(rsDados.Fields("CD_VENDEDOR_INDICADOR").Value), rsDados.Fields("CD_VENDEDOR_INDICADOR").Value, 0)
                        Me.Ds_Vendedor_Indicador = If(Not IsDBNull(rsDados.Fields("DS_VENDEDOR_INDICADOR").Value), rsDados.Fields("DS_VENDEDOR_INDICADOR").Value, String.Empty)
                        ' Unguarded Boolean read, with the same rule as the other X_ columns.
                        Me.X_Conferido = rsDados.Fields("X_CONFERIDO").Value
                        Me.Cd_Classificacao = If(Not IsDBNull(rsDados.Fields("CD_CLASSIFICACAO").Value), rsDados.Fields("CD_CLASSIFICACAO").Value, 0)
                        Me.Ds_Classificacao = If(Not IsDBNull(rsDados.Fields("DS_CLASSIFICACAO").Value), rsDados.Fields("DS_CLASSIFICACAO").Value, String.Empty)
                        Me.Vl_Total_Geral = If(Not IsDBNull(rsDados.Fields("VL_TOTAL_GERAL").Value), rsDados.Fields("VL_TOTAL_GERAL").Value, 0)
                        Me.Cd_Usuario_Autorizou = If(Not IsDBNull(rsDados.Fields("CD_USUARIO_AUTORIZOU").Value), rsDados.Fields("CD_USUARIO_AUTORIZOU").Value, 0)
                        ' A null date becomes the helper's value, so a missing authorisation date
                        ' does not stay null.
                        Me.Dt_Autorizacao = If(Not IsDBNull(rsDados.Fields("DT_AUTORIZACAO").Value), rsDados.Fields("DT_AUTORIZACAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Ds_Usuario_Autorizou = If(Not IsDBNull(rsDados.Fields("DS_USUARIO_AUTORIZOU").Value), rsDados.Fields("DS_USUARIO_AUTORIZOU").Value, String.Empty)
                        Me.Ds_Motivo_Nao_Autorizacao = If(Not IsDBNull(rsDados.Fields("DS_MOTIVO_NAO_AUTORIZACAO").Value), rsDados.Fields("DS_MOTIVO_NAO_AUTORIZACAO").Value, String.Empty)
                        Me.Cd_Status_Situacao_Fluxograma_Orcamentos = If(Not IsDBNull(rsDados.Fields("CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS").Value), rsDados.Fields("CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS").Value, 0)
                        Me.Dt_Vencimento = If(Not IsDBNull(rsDados.Fields("DT_VENCIMENTO").Value), rsDados.Fields("DT_VENCIMENTO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Dt_Retorno = If(Not IsDBNull(rsDados.Fields("DT_RETORNO").Value), rsDados.Fields("DT_RETORNO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Me.Nr_Dias_Validade_Orcamento = If(Not IsDBNull(rsDados.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value), rsDados.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value, 0)
                        Me.Cd_Obra = If(Not IsDBNull(rsDados.Fields("CD_OBRA").Value), rsDados.Fields("CD_OBRA").Value, 0)
                        Me.Ds_Obra = If(Not IsDBNull(rsDados.Fields("DS_OBRA").Value), rsDados.Fields("DS_OBRA").Value, String.Empty)
                        ' Unguarded Boolean read. A null column stops the remaining assignments.
                        Me.X_Dav_Mesclada = rsDados.Fields("X_DAV_MESCLADA").Value
                        ' Loaded as a snapshot only. Nothing here updates or checks it before the
                        ' object is used.
                        Me.Nr_Registro_Bloqueado_Edicao = If(Not IsDBNull(rsDados.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value), rsDados.Fields("NR_REGISTRO_BLOQUEADO_EDICAO").Value, 0)
                        Me.Cd_Usuario_Editando_Registro = If(Not IsDBNull(rsDados.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value), rsDados.Fields("CD_USUARIO_EDITANDO_REGISTRO").Value, 0)
                        Me.Vl_Total_Liquido = If(Not IsDBNull(rsDados.Fields("VL_TOTAL_LIQUIDO").Value), rsDados.Fields("VL_TOTAL_LIQUIDO").Value, 0)
                        Me.Cd_Tipo_Pagamento = If(Not IsDBNull(rsDados.Fields("CD_TIPO_PAGAMENTO").Value), rsDados.Fields("CD_TIPO_PAGAMENTO").Value, 0)
                        Me.Cd_Origem_Dados = If(Not IsDBNull(rsDados.Fields("CD_ORIGEM_DADOS").Value), rsDados.Fields("CD_ORIGEM_DADOS").Value, 0)
                        Me.Ds_Email_Boleto_Entidade = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_BOLETO_ENTIDADE").Value), rsDados.Fields("DS_EMAIL_BOLETO_ENTIDADE").Value, String.Empty)
                        Me.Ds_Email_Pedido_Entidade = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_PEDIDO_ENTIDADE").Value), rsDados.Fields("DS_EMAIL_PEDIDO_ENTIDADE").Value, String.Empty)
                        Me.Ds_Email_Orcamento_Entidade = If(Not IsDBNull(rsDados.Fields("DS_EMAIL_ORCAMENTO_ENTIDADE").Value), rsDados.Fields("DS_EMAIL_ORCAMENTO_ENTIDADE").Value, String.Empty)
                        Me.Nr_Tipo_Autorizacao_Credito = If(Not IsDBNull(rsDados.Fields("NR_TIPO_AUTORIZACAO_CREDITO").Value), rsDados.Fields("NR_TIPO_AUTORIZACAO_CREDITO").Value, 0)
                        Me.Pr_Indice_Venda = If(Not IsDBNull(rsDados.Fields("PR_INDICE_VENDA").Value), rsDados.Fields("PR_INDICE_VENDA").Value, 0)
                        ' Unguarded Boolean read, with the same partial-load effect on failure.
                        Me.X_Finalizacao = rsDados.Fields("X_FINALIZACAO").Value
                        Me.Cd_Contato = If(Not IsDBNull(rsDados.Fields("CD_CONTATO").Value), rsDados.Fields("CD_CONTATO").Value, 0)
                        Me.Ds_Contato = If(Not IsDBNull(rsDados.Fields("DS_CONTATO").Value), rsDados.Fields("DS_CONTATO").Value, String.Empty)
                        Me.Vl_Desconto_Total = If(Not IsDBNull(rsDados.Fields("VL_DESCONTO_TOTAL").Value), rsDados.Fields("VL_DESCONTO_TOTAL").Value, 0)
                        Me.Cd_Moeda = If(Not IsDBNull(rsDados.Fields("CD_MOEDA").Value), rsDados.Fields("CD_MOEDA").Value, 0)
                        Me.Ds_Moeda = If(Not IsDBNull(rsDados.Fields("DS_MOEDA").Value), rsDados.Fields("DS_MOEDA").Value, String.Empty)
                        Me.Ds_Email = If(Not IsDBNull(rsDados.Fields("DS_EMAIL").Value), rsDados.Fields("DS_EMAIL").Value, String.Empty)
                        Me.Cd_Tipo_Orcamento = If(Not IsDBNull(rsDados.Fields("CD_TIPO_ORCAMENTO").Value), rsDados.Fields("CD_TIPO_ORCAMENTO").Value, 0)
                        Me.Ds_Tipo_Orcamento = If(Not IsDBNull(rsDados.Fields("DS_TIPO_ORCAMENTO").Value), rsDados.Fields("DS_TIPO_ORCAMENTO").Value, String.Empty)
                        ' Last of the unguarded Boolean reads. A failure here leaves
                        ' Cd_Entidade_Autorizada and the fields after it at their earlier values.
                        Me.X_Gerar_Nf_Transferencia_Automatica = rsDados.Fields("X_GERAR_NF_TRANSFERENCIA_AUTOMATICA").Value
                        Me.Cd_Entidade_Autorizada = If(Not IsDBNull(rsDados.Fields("CD_ENTIDADE_AUTORIZADA").Value), rsDados.Fields("CD_ENTIDADE_AUTORIZADA").Value, 0)
                        Me.Ds_Desconto_Cascata = If(Not IsDBNull(rsDados.Fields("DS_DESCONTO_CASCATA").Value), rsDados.Fields("DS_DESCONTO_CASCATA").Value, String.Empty)
                        ' Hash text is copied as stored. No digest is calculated or verified
                        ' against the loaded values.
                        Me.Ds_Md5_Vl_Total = If(Not IsDBNull(rsDados.Fields("DS_MD5_VL_TOTAL").Value), rsDados.Fields("DS_MD5_VL_TOTAL").Value, String.Empty)
                        Me.Ds_Md5_Dt_Emissao = If(Not IsDBNull(rsDados.Fields("DS_MD5_DT_EMISSAO").Value), rsDados.Fields("DS_MD5_DT_EMISSAO").Value, String.Empty)
                        Me.Ds_Md5_Nr_Dav_Gerencial = If(Not IsDBNull(rsDados.Fields("DS_MD5_NR_DAV_GERENCIAL").Value), rsDados.Fields("DS_MD5_NR_DAV_GERENCIAL").Value, String.Empty)
                        Me.Cd_Tabela_Preco = If(Not IsDBNull(rsDados.Fields("CD_TABELA_PRECO").Value), rsDados.Fields("CD_TABELA_PRECO").Value, 0)
                        Me.Ds_Tabela_Preco = If(Not IsDBNull(rsDados.Fields("DS_TABELA_PRECO").Value), rsDados.Fields("DS_TABELA_PRECO").Value, String.Empty)
                        Me.Vl_Ipi = If(Not IsDBNull(rsDados.Fields("VL_IPI").Value), rsDados.Fields("VL_IPI").Value, 0)
                        Me.Vl_Icms_Subst = If(Not IsDBNull(rsDados.Fields("VL_ICMS_SUBST").Value), rsDados.Fields("VL_ICMS_SUBST").Value, 0)
                        ' Last column copied. Ds_Logomarca, Itens and Servicos are not filled by
                        ' this load.
                        Me.Vl_Cotacao = If(Not IsDBNull(rsDados.Fields("VL_COTACAO").Value), rsDados.Fields("VL_COTACAO").Value, 0)

                        ' Advances the cursor. Without it, EOF would never become true and the
                        ' loop would not end.
                        .MoveNext()
                    End While

                End If

            End With

        Catch ex As Exception
            ' Keeps the exception's own trace, with file details where available, in the shared
            ' field so it can be passed to the formatter below.
            _st = New Diagnostics.StackTrace(ex, True)
            ' Passes the class name, this method's name, the exception and its trace to
            ' jalneMex.Erros.TratarErro, and hands the result to Procedures.Trata_Erros. Nothing
            ' is rethrown, so the setter that called this sees no failure.
            Call Procedures.Trata_Erros(jalneMex.Erros.TratarErro(GetType(Orcamento).Name, System.Reflection.MethodBase.GetCurrentMethod.Name, ex, _st), "", Nothing)
        Finally
            ' Close needs an open Recordset, so it is only called when Open succeeded.
            If rsDados.State = 1 Then rsDados.Close()
            ' Drops the reference after closing, so the recordset is released even when the load
            ' failed.
            rsDados = Nothing
        End Try

    End Sub

End Class
