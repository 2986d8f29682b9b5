' Holds one currency quote per object and loads, for one currency code, up to 300 quotes from the
' SEL_FINANCEIRO_MOEDAS_COTACAO view through ADODB on the shared connection ConexaoBd.CnBanco,
' next to several plain holders for payment methods, linked payment methods, a branch's state tax
' registration, DANFE print options and an extra-information flag. ObterCotacoes builds the SQL,
' walks a client-side recordset copying each row into a fresh MoedaCotacao, and returns the list
' newest first. The constructor calls Busca_DataHora_Servidor, so every object built, including
' each one made in the read loop, goes through that helper. Errors go to Trata_Erros and the
' caller still gets the rows gathered so far.
Imports ADODB
Imports System.Diagnostics

Namespace Financeiro.Moedas
Public Class MoedaCotacao

    ''' <summary>CD_ID</summary>

    Private _Cd_Id As Int32


    Public Property Cd_Id() As Int32


        Get
            Return Me._Cd_Id
        End Get

        Set(ByVal value As Int32)
            Me._Cd_Id = value
        End Set
    End Property


    ''' <summary>CD_MOEDA</summary>

    Private _Cd_Moeda As Int32


    Public Property Cd_Moeda() As Int32


        Get
            Return Me._Cd_Moeda
        End Get

        Set(ByVal value As Int32)
            Me._Cd_Moeda = value
        End Set
    End Property


    ''' <summary>DT_COTACAO</summary>

    Private _Dt_Cotacao As Date


    Public Property Dt_Cotacao() As Date


        Get
            Return Me._Dt_Cotacao
        End Get

        Set(ByVal value As Date)
            Me._Dt_Cotacao = value
        End Set
    End Property


    ''' <summary>VL_COTACAO</summary>

    Private _Vl_Cotacao As Decimal


    Public Property Vl_Cotacao() As Decimal


        Get
            Return Me._Vl_Cotacao
        End Get

        Set(ByVal value As Decimal)
            Me._Vl_Cotacao = value
        End Set
    End Property


    ''' <summary>CD_USUARIO</summary>

    Private _Cd_Usuario As Int32


    Public Property Cd_Usuario() As Int32


        Get
            Return Me._Cd_Usuario
        End Get

        Set(ByVal value As Int32)
            Me._Cd_Usuario = value
        End Set
    End Property


    ''' <summary>CD_USUARIOAT</summary>

    Private _Cd_UsuarioAt As Int32


    Public Property Cd_UsuarioAt() As Int32


        Get
            Return Me._Cd_UsuarioAt
        End Get

        Set(ByVal value As Int32)
            Me._Cd_UsuarioAt = value
        End Set
    End Property


    ''' <summary>DT_CADASTRO</summary>

    Private _Dt_Cadastro As Date


    Public Property Dt_Cadastro() As Date


        Get
            Return Me._Dt_Cadastro
        End Get

        Set(ByVal value As Date)
            Me._Dt_Cadastro = value
        End Set
    End Property


    ''' <summary>DT_ATUALIZACAO</summary>

    Private _Dt_Atualizacao As Date


    Public Property Dt_Atualizacao() As Date


        Get
            Return Me._Dt_Atualizacao
        End Get

        Set(ByVal value As Date)
            Me._Dt_Atualizacao = value
        End Set
    End Property


    ''' <summary>CD_ITEM</summary>

    Private _Cd_Item As Int32


    Public Property Cd_Item() As Int32


        Get
            Return Me._Cd_Item
        End Get

        Set(ByVal value As Int32)
            Me._Cd_Item = value
        End Set
    End Property


    ''' <summary>DS_LOGIN</summary>

    Private _Ds_Login As String


    Public Property Ds_Login() As String


        Get
            Return Me._Ds_Login
        End Get

        Set(ByVal value As String)
            Me._Ds_Login = value
        End Set
    End Property


    ''' <summary>DS_LOGINAT</summary>

    Private _Ds_LoginAt As String


    Public Property Ds_LoginAt() As String


        Get
            Return Me._Ds_LoginAt
        End Get

        Set(ByVal value As String)
            Me._Ds_LoginAt = value
        End Set
    End Property


    ''' <summary>
    ''' Sets zero codes, Nothing logins and a quote value of 1, and fills the three dates by calling
    ''' Busca_DataHora_Servidor(4) once each, so every construction makes three such calls;
    ''' ObterCotacoes builds one object before its loop and one after each row, so reading N rows
    ''' constructs N+1 objects.
    ''' </summary>
    Public Sub New()

        Cd_Id = 0
        Cd_Moeda = 0
        Dt_Cotacao = Busca_DataHora_Servidor(4)
        Vl_Cotacao = 1
        Cd_Usuario = 0
        Cd_UsuarioAt = 0
        Dt_Cadastro = Busca_DataHora_Servidor(4)
        Dt_Atualizacao = Busca_DataHora_Servidor(4)
        Cd_Item = 0
        Ds_Login = Nothing
        Ds_LoginAt = Nothing

    End Sub

    ''' <summary>
    ''' CodigoMoeda is an Integer concatenated into the SQL text, so only its digits reach the
    ''' query. TOP(300) applies after ORDER BY DT_COTACAO DESC, so the 300 most recent quotes come
    ''' back. An empty result or a failure yields an empty or partly filled list, never Nothing.
    ''' </summary>
    Public Shared Function ObterCotacoes(CodigoMoeda As Integer) As List(Of MoedaCotacao)
        Dim _item As New MoedaCotacao
        Dim _lista As New List(Of MoedaCotacao)
        Dim _rs As New Recordset
        'Busco os dados. 
        Dim _Select As String = "SELECT TOP(300) * FROM SEL_FINANCEIRO_MOEDAS_COTACAO " &
                                        "WHERE CD_MOEDA = " & CodigoMoeda & " ORDER BY DT_COTACAO DESC"


        Try

            With _rs
                ' State 1 is adStateOpen; the recordset is newly created here, so this only guards
                ' against reuse.
                If .State = 1 Then .Close()

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount an actual count; a server-side cursor can
                ' report -1, which would skip the loop below. With this cursor location ADO
                ' supplies a static cursor whatever cursor type the Open call asks for.
                .CursorLocation = CursorLocationEnum.adUseClient
                .Open(_Select, , 2, 2)

                'Se existir o registro 
                'Adiciono o conteúdo na variável 
                If .RecordCount > 0 Then
                    Do While Not .EOF

                        ' IIf evaluates both branches and returns Object, and the assignment
                        ' converts it late-bound to the property type; a NULL numeric column
                        ' becomes 0.
                        _item.Cd_Id = IIf(IsDBNull(.Fields("CD_ID").Value), 0, .Fields("CD_ID").Value) 'CD_ID

                        _item.Cd_Moeda = IIf(IsDBNull(.Fields("CD_MOEDA").Value), 0, .Fields("CD_MOEDA").Value) 'CD_MOEDA

                        ' A NULL date gives Nothing, which for Date is Date.MinValue, so such rows
                        ' sort last in the final ordering.
                        _item.Dt_Cotacao = IIf(IsDBNull(.Fields("DT_COTACAO").Value), Nothing, .Fields("DT_COTACAO").Value) 'DT_COTACAO

                        ' A NULL VL_COTACAO becomes Nothing, that is 0D, not the constructor's
                        ' default of 1.
                        _item.Vl_Cotacao = IIf(IsDBNull(.Fields("VL_COTACAO").Value), Nothing, .Fields("VL_COTACAO").Value) 'VL_COTACAO

                        _item.Cd_Usuario = IIf(IsDBNull(.Fields("CD_USUARIO").Value), 0, .Fields("CD_USUARIO").Value) 'CD_USUARIO

                        _item.Cd_UsuarioAt = IIf(IsDBNull(.Fields("CD_USUARIOAT").Value), 0, .Fields("CD_USUARIOAT").Value) 'CD_USUARIOAT

                        _item.Dt_Cadastro = IIf(IsDBNull(.Fields("DT_CADASTRO").Value), Nothing, .Fields("DT_CADASTRO").Value) 'DT_CADASTRO

                        _item.Dt_Atualizacao = IIf(IsDBNull(.Fields("DT_ATUALIZACAO").Value), Nothing, .Fields("DT_ATUALIZACAO").Value) 'DT_ATUALIZACAO

                        _item.Cd_Item = IIf(IsDBNull(.Fields("CD_ITEM").Value), 0, .Fields("CD_ITEM").Value) 'CD_ITEM

                        ' NULL logins stay Nothing rather than an empty string.
                        _item.Ds_Login = IIf(IsDBNull(.Fields("DS_LOGIN").Value), Nothing, .Fields("DS_LOGIN").Value) 'DS_LOGIN

                        _item.Ds_LoginAt = IIf(IsDBNull(.Fields("DS_LOGINAT").Value), Nothing, .Fields("DS_LOGINAT").Value) 'DS_LOGINAT


                        ' The added object is then replaced by a new one; without that, every list
                        ' entry would be the same instance holding the last row's values.
                        _lista.Add(_item)
                        _item = New MoedaCotacao()
                        .MoveNext()

                    Loop
                End If

            End With

        Catch ex As Exception

            Dim st As New StackTrace(True)
            ' The trace is built from the exception with file information; GetFrame(0) is its top
            ' frame, and the line number comes out as 0 when no debug symbols are available.
            st = New StackTrace(ex, True)
            ' GetCurrentMethod here yields "ObterCotacoes", and the class name is passed as the
            ' source; execution then continues to Finally and the return.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, GetType(MoedaCotacao).Name, Nothing)
        Finally
            ' Runs on success and on failure, so the recordset is closed whenever it was opened.
            If _rs.State = 1 Then _rs.Close()
        End Try

        ' Re-sorts in memory by Dt_Cotacao descending; OrderByDescending is stable, so quotes with
        ' equal dates keep the database order.
        Return _lista.OrderByDescending(Function(c) c.Dt_Cotacao).ToList()
    End Function
End Class
End Namespace

''' <summary>
''' Pairs a payment-method code with a linked code and their descriptions; the parameterless form
''' leaves codes at 0 and descriptions as empty strings rather than Nothing.
''' </summary>
Public Class Forma_Pagamentos_Vinculadas
    Public Sub New()
        _Codigo = 0
        _Codigo_Vinculado = 0
        _Descricao_Vinculado = ""
        _Descricao_ECF = ""

    End Sub
    ''' <summary>
    ''' Assigns the four arguments to the fields in the order they are declared.
    ''' </summary>
    Public Sub New(ByVal _pCodigo As Integer, _
                   ByVal _pCodigo_Vinculado As Integer, _
                   ByVal _pDescricao_Vinculado As String, _
                   ByVal _pDescricao_ECF As String)
        _Codigo = 0
        _Codigo_Vinculado = 0
        _Descricao_Vinculado = ""
        _Descricao_ECF = ""

        _Codigo = _pCodigo
        _Codigo_Vinculado = _pCodigo_Vinculado
        _Descricao_Vinculado = _pDescricao_Vinculado
        _Descricao_ECF = _pDescricao_ECF
    End Sub
    Private _Codigo As Integer
    Public Property Codigo() As Integer
        Get
            Return Me._Codigo
        End Get

        Set(ByVal value As Integer)
            Me._Codigo = value
        End Set
    End Property
    Private _Codigo_Vinculado As Integer
    Public Property Codigo_Vinculado() As Integer
        Get
            Return Me._Codigo_Vinculado
        End Get

        Set(ByVal value As Integer)
            Me._Codigo_Vinculado = value
        End Set
    End Property
    Private _Descricao_Vinculado As String
    Public Property Descricao_Vinculado() As String
        Get
            Return Me._Descricao_Vinculado
        End Get

        Set(ByVal value As String)
            Me._Descricao_Vinculado = value
        End Set
    End Property

    Private _Descricao_ECF As String
    Public Property Descricao_ECF() As String
        Get
            Return Me._Descricao_ECF
        End Get

        Set(ByVal value As String)
            Me._Descricao_ECF = value
        End Set
    End Property
End Class
''' <summary>
''' The first two constructors leave X_TEF and X_Permitir_Troco_TEF at False, since only the
''' five-argument form sets them.
''' </summary>
Public Class Forma_Pagamentos
    Public Sub New()
        _Codigo = 0
        _Descricao = ""
        _Descricao_ECF = ""


    End Sub
    Public Sub New(ByVal _pCodigo As Integer, _
                   ByVal _pDescricao As String, _
                   ByVal _pDescricao_ECF As String
                   )
        _Codigo = 0
        _Descricao = ""
        _Descricao_ECF = ""

        _Codigo = _pCodigo
        _Descricao = _pDescricao
        _Descricao_ECF = _pDescricao_ECF

    End Sub
    ''' <summary>
    ''' Takes the two TEF flags in the order X_TEF then X_Permitir_Troco_TEF; positional callers
    ''' must follow that order.
    ''' </summary>
    Public Sub New(ByVal _pCodigo As Integer, _
                   ByVal _pDescricao As String, _
                   ByVal _pDescricao_ECF As String, _
                   ByVal _pX_TEF As Boolean, _
                   ByVal _pX_Permitir_Troco_TEF As Boolean)

        _Codigo = 0
        _Descricao = ""
        _Descricao_ECF = ""

        _Codigo = _pCodigo
        _Descricao = _pDescricao
        _Descricao_ECF = _pDescricao_ECF
        _X_TEF = _pX_TEF
        _X_Permitir_Troco_TEF = _pX_Permitir_Troco_TEF

    End Sub
    Private _Codigo As Integer
    Public Property Codigo() As Integer
        Get
            Return Me._Codigo
        End Get

        Set(ByVal value As Integer)
            Me._Codigo = value
        End Set
    End Property
    Private _Descricao As String
    Public Property Descricao() As String
        Get
            Return Me._Descricao
        End Get

        Set(ByVal value As String)
            Me._Descricao = value
        End Set
    End Property
    'Descricao_ECF
    Private _Descricao_ECF As String
    Public Property Descricao_ECF() As String
        Get
            Return Me._Descricao_ECF
        End Get

        Set(ByVal value As String)
            Me._Descricao_ECF = value
        End Set
    End Property

    Private _X_Permitir_Troco_TEF As Boolean
    Public Property X_Permitir_Troco_TEF() As Boolean
        Get
            Return Me._X_Permitir_Troco_TEF
        End Get

        Set(ByVal value As Boolean)
            Me._X_Permitir_Troco_TEF = value
        End Set
    End Property

    Private _X_TEF As Boolean
    Public Property X_TEF() As Boolean
        Get
            Return Me._X_TEF
        End Get

        Set(ByVal value As Boolean)
            Me._X_TEF = value
        End Set
    End Property
End Class
''' <summary>
''' Plain public fields with no initialisation: the Int32 members start at 0 and Nr_IE and Ds_UF
''' start as Nothing.
''' </summary>
Public Class Inscricao_Substituto_Tributario_Filial

    Public Cd_Empresa As Int32
    Public Cd_Filial As Int32

    Public Cd_Item As Int32
    Public Cd_Estado As Int32

    Public Nr_IE As String
    Public Ds_UF As String

    Public Sub New()

    End Sub
End Class
''' <summary>
''' The parameterless form sets the three strings to empty and leaves ConfiguracaoImpressaoPOS at 0.
''' </summary>
Public Class Opcoes_Danfe
    Public Nr_Status_NFe As String
    Public Nr_Chave_NFE As String
    Public Nr_Tipo_NFE As String
    Public ConfiguracaoImpressaoPOS As Integer
    Public Sub New()
        Nr_Status_NFe = ""
        Nr_Chave_NFE = ""
        Nr_Tipo_NFE = ""
    End Sub
    ''' <summary>
    ''' Parameters run status, type, key while the fields are declared status, key, type; a call
    ''' such as New(s, t, k) stores t in Nr_Tipo_NFE and k in Nr_Chave_NFE. Omitting pos gives 0,
    ''' the same as the parameterless form.
    ''' </summary>
    Public Sub New(
            ByVal _Nr_Status_NFe As String,
            ByVal _Nr_Tipo_NFE As String,
            ByVal _Nr_Chave_NFE As String,
            Optional pos As Integer = 0
    )
        Nr_Status_NFe = ""
        Nr_Chave_NFE = ""
        Nr_Tipo_NFE = ""

        Nr_Status_NFe = _Nr_Status_NFe
        Nr_Chave_NFE = _Nr_Chave_NFE
        Nr_Tipo_NFE = _Nr_Tipo_NFE
        ConfiguracaoImpressaoPOS = pos
    End Sub
End Class
''' <summary>
''' A single flag that is False unless the one-argument constructor or a caller sets it.
''' </summary>
Public Class Opcoes_Informacoes_Extras
    Public X_Adicionar As Boolean
    Public Sub New()
        X_Adicionar = False
    End Sub
    Public Sub New(ByVal _X_Adicionar As Boolean)
        X_Adicionar = False
        X_Adicionar = _X_Adicionar
    End Sub
End Class
