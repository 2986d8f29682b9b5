' Keeps the SAT activation record of one company and branch, reads and writes it through ADODB
' recordsets on ConexaoBd.CnBanco, and sends SAT equipment commands through
' Variaveis.EquipamentoSAT. The usual path starts with Novo or Localizar, which read the
' SEL_SAT_ATIVACAO row into a new instance. ValidarDados and ValidarCampo then check the data
' annotations. After that comes an equipment call such as AtivarEquipamentoSAT, whose reply array
' goes through RetornoMensagem and MontarRetornoTexto to build the user text and log the raw reply
' via LogRetornoSAT. Gravar writes TBL_SAT_ATIVACAO and, when a new activation code is set, adds a
' history row through Gravar_Log_Ativacao. Each equipment command first takes a session number
' from GeraNumeroSessao, and the methods with a Try block pass exceptions to Trata_Erros instead
' of rethrowing them.
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports System.IO

Namespace SATCFe
    Public Class AtivacaoSAT
        Implements IAtivacaoSAT

        ''' <summary>
        ''' Used only by CarregarDadosAtivacao on the NR_CNPJCPF column, which goes through
        ''' clsCrypto with False, while the entity number next to it is read as plain text.
        ''' </summary>
        Protected Crypto As New Cryptografia
        ''' <summary>
        ''' Backing field of Nr_CnpjCpf. It only ever holds the value after the setter has removed
        ''' its punctuation.
        ''' </summary>
        Protected _Nr_CpfCnpj As String

        <Display(Name:="Código")>
        Public Property Cd_Id() As Integer Implements IAtivacaoSAT.Cd_Id

        <Display(Name:="Código da Empresa")>
        Public Property Cd_Empresa() As Integer Implements IAtivacaoSAT.Cd_Empresa

        <Display(Name:="Código da Filial")>
        Public Property Cd_Filial() As Integer Implements IAtivacaoSAT.Cd_Filial

        Public Property Nr_CnpjCpf() As String Implements IAtivacaoSAT.Nr_CnpjCpf
            Get
                Return _Nr_CpfCnpj
            End Get
            Set(ByVal value As String)
                ' Strips dots, slashes and hyphens so the stored form is digits only:
                ' "11.222.333/0001-44" becomes "11222333000144". Nothing stays Nothing.
                _Nr_CpfCnpj = If(value Is Nothing, Nothing, value.Replace(".", "").Replace("/", "").Replace("-", ""))
            End Set
        End Property

        ''' <summary>
        ''' Unlike Nr_CnpjCpf, the setter does not strip punctuation here. CarregarDadosAtivacao
        ''' strips it while loading, and AtivarEquipamentoSAT sends this value to the equipment.
        ''' </summary>
        Public Property Nr_CnpjCpf_Entidade() As String Implements IAtivacaoSAT.Nr_CnpjCpf_Entidade

        ''' <summary>
        ''' The Range attribute makes 0 invalid. A record built when no row exists has 0 here, so it
        ''' fails ValidarDados until the user picks equipment.
        ''' </summary>
        <Display(Name:="Código do Equipamento")>
        <Required(ErrorMessage:="O Código do Equipamento é Obrigatório.")>
        <Range(1, Integer.MaxValue, ErrorMessage:="O Código do Equipamento é Obrigatório.")>
        Public Property Cd_Equipamento() As Integer Implements IAtivacaoSAT.Cd_Equipamento

        ''' <summary>
        ''' Must be 8 to 32 characters and not empty. Every equipment command except ConsultarSAT
        ''' sends it, and Gravar_Log_Ativacao stores it as the old code.
        ''' </summary>
        <Display(Name:="Código de Ativação")>
        <StringLength(32, MinimumLength:=8, ErrorMessage:="O Código de Ativação deve conter no mínimo 8 caracteres e no máximo 32 caracteres.")>
        <Required(ErrorMessage:="O Código de Ativação é Obrigatório e não pode ser vazio ou nulo.", AllowEmptyStrings:=False)>
        <DataType(DataType.Password)>
        Public Property Cd_Ativacao() As String Implements IAtivacaoSAT.Cd_Ativacao

        ''' <summary>
        ''' The Range attribute rejects the default 0. AtivarEquipamentoSAT sends this value.
        ''' </summary>
        <Display(Name:="Código do Estado")>
        <Required(ErrorMessage:="O Código do Estado é Obrigatório.")>
        <Range(1, Integer.MaxValue, ErrorMessage:="O Código do Estado é Obrigatório.")>
        Public Property Cd_UF_IBGE() As Integer Implements IAtivacaoSAT.Cd_UF_IBGE

        ''' <summary>
        ''' Sent as the subcommand argument of AtivarSAT. It must be at least 1 to pass validation.
        ''' </summary>
        <Display(Name:="Tipo de Certificado")>
        <Required(ErrorMessage:="O Tipo de Certificado é Obrigatório.")>
        <Range(1, Integer.MaxValue, ErrorMessage:="O Tipo de Certificado é Obrigatório.")>
        Public Property Nr_Subcomando() As Integer Implements IAtivacaoSAT.Nr_Subcomando

        ''' <summary>
        ''' Gravar writes DBNull when this is Nothing or empty.
        ''' </summary>
        <Display(Name:="Informações do Certificado Digital")>
        Public Property Ds_CSR() As String Implements IAtivacaoSAT.Ds_CSR

        ''' <summary>
        ''' Set to Variaveis.Codigo_Usuario by Gravar only when it inserts a new row.
        ''' </summary>
        <Display(Name:="Código do Usuário")>
        Public Property Cd_Usuario() As Integer Implements IAtivacaoSAT.Cd_Usuario
        Public Property Ds_Login() As String Implements IAtivacaoSAT.Ds_Login

        ''' <summary>
        ''' Falls back to the server date and time when the column is null or no row exists.
        ''' </summary>
        <Display(Name:="Data do Cadastro")>
        Public Property Dt_Cadastro() As Date Implements IAtivacaoSAT.Dt_Cadastro

        ''' <summary>
        ''' Gravar overwrites this, together with Dt_Atualizacao, on every save.
        ''' </summary>
        <Display(Name:="Código do Usuário Alterou")>
        Public Property Cd_UsuarioAt() As Integer Implements IAtivacaoSAT.Cd_UsuarioAt
        Public Property Ds_LoginAt() As String Implements IAtivacaoSAT.Ds_LoginAt

        <Display(Name:="Data da Atualização")>
        Public Property Dt_Atualizacao() As Date Implements IAtivacaoSAT.Dt_Atualizacao

        ''' <summary>
        ''' Has no Required attribute, so it may stay empty. When it is set, Gravar stores it as
        ''' CD_ATIVACAO in place of Cd_Ativacao and writes a history row.
        ''' </summary>
        <Display(Name:="Código de Ativação Troca")>
        <StringLength(32, MinimumLength:=8, ErrorMessage:="O Código de Ativação deve conter no mínimo 8 caracteres e no máximo 32 caracteres.")>
        <DataType(DataType.Password)>
        Public Property Cd_Ativacao_Novo() As String Implements IAtivacaoSAT.Cd_Ativacao_Novo

        ''' <summary>
        ''' Sent to the equipment by TrocarCodigoDeAtivacao and stored in the history row.
        ''' </summary>
        <Display(Name:="Código do Motivo Alteração")>
        Public Property Cd_Motivo() As Integer Implements IAtivacaoSAT.Cd_Motivo

        ''' <summary>
        ''' Set to True by AtivarEquipamentoSAT when the equipment answers with result 4000 or 4003.
        ''' </summary>
        <Display(Name:="Status de Ativação do Equipamento")>
        Public Property X_Ativado() As Boolean Implements IAtivacaoSAT.X_Ativado

        <Display(Name:="Layout do arquivo gerado")>
        Public Property Layout() As String Implements IAtivacaoSAT.Layout

        ''' <summary>
        ''' Stored as X_ATIVO_MFE. When Gravar is called with mfe True, it skips validation
        ''' entirely.
        ''' </summary>
        Public Property Ativo() As Boolean Implements IAtivacaoSAT.Ativo

        ''' <summary>
        ''' Within this class, only Novo and Localizar use it, to get an instance on which to call
        ''' CarregarDadosAtivacao.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Only company and branch are set. Every other property keeps its type default until
        ''' loaded or assigned.
        ''' </summary>
        Public Sub New(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer)
            Me.Cd_Empresa = CodigoEmpresa
            Me.Cd_Filial = CodigoFilial
        End Sub

        ''' <summary>
        ''' Fills and returns a new AtivacaoSAT, not Me, so the instance it is called on is left
        ''' unchanged. On an exception, the partly filled new object is still returned.
        ''' </summary>
        Public Function CarregarDadosAtivacao(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As IAtivacaoSAT Implements IAtivacaoSAT.CarregarDadosAtivacao
            Dim rs As New ADODB.Recordset
            Dim strSql As String = String.Empty
            Dim Ativador As IAtivacaoSAT
            Ativador = New AtivacaoSAT(CodigoEmpresa, CodigoFilial)
            Try
                With rs
                    ' 1 is the ADODB open state. The same check guards the Close in Finally.
                    If (.State = 1) Then .Close()
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client cursor gives a real RecordCount, which the found/not found test
                    ' below relies on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    strSql = "SELECT * FROM DBO.SEL_SAT_ATIVACAO WHERE (CD_EMPRESA = " & Ativador.Cd_Empresa & ") AND (CD_FILIAL = " & Ativador.Cd_Filial & ")"
                    .Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    ' Only the current row is read, so if several rows match the company and
                    ' branch, the first one wins.
                    If (.RecordCount > 0) Then
                        ' Each column falls back to 0 or Nothing when it holds DBNull, so a partly
                        ' filled row still loads.
                        Ativador.Cd_Id = If(IsDBNull(.Fields("CD_ID").Value) = False, .Fields("CD_ID").Value, 0)
                        Ativador.Cd_Empresa = If(IsDBNull(.Fields("CD_EMPRESA").Value) = False, .Fields("CD_EMPRESA").Value, 0)
                        Ativador.Cd_Filial = If(IsDBNull(.Fields("CD_FILIAL").Value) = False, .Fields("CD_FILIAL").Value, 0)
                        ' The decoded value then passes through the Nr_CnpjCpf setter, which
                        ' strips its punctuation.
                        Ativador.Nr_CnpjCpf = If(IsDBNull(.Fields("NR_CNPJCPF").Value) = False, Crypto.clsCrypto(.Fields("NR_CNPJCPF").Value, False), Nothing)

                        'Não Criptografado
                        Ativador.Nr_CnpjCpf_Entidade = If(IsDBNull(.Fields("NR_CPFCNPJ_ENTIDADE").Value) = False, .Fields("NR_CPFCNPJ_ENTIDADE").Value.ToString().Replace(".", "").Replace("/", "").Replace("-", ""), Nothing)
                        Ativador.Cd_Equipamento = If(IsDBNull(.Fields("CD_EQUIPAMENTO").Value) = False, .Fields("CD_EQUIPAMENTO").Value, 0)
                        Ativador.Cd_Ativacao = If(IsDBNull(.Fields("CD_ATIVACAO").Value) = False, .Fields("CD_ATIVACAO").Value, Nothing)
                        Ativador.Cd_UF_IBGE = If(IsDBNull(.Fields("CD_UF_IBGE").Value) = False, .Fields("CD_UF_IBGE").Value, 0)
                        Ativador.Nr_Subcomando = If(IsDBNull(.Fields("NR_SUBCOMANDO").Value) = False, .Fields("NR_SUBCOMANDO").Value, 0)
                        Ativador.Ds_CSR = If(IsDBNull(.Fields("DS_CSR").Value) = False, .Fields("DS_CSR").Value, Nothing)
                        Ativador.Cd_Usuario = If(IsDBNull(.Fields("CD_USUARIO").Value) = False, .Fields("CD_USUARIO").Value, 0)
                        Ativador.Ds_Login = If(IsDBNull(.Fields("DS_LOGIN").Value) = False, .Fields("DS_LOGIN").Value, Nothing)
                        Ativador.Dt_Cadastro = If(IsDBNull(.Fields("DT_CADASTRO").Value) = False, .Fields("DT_CADASTRO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Ativador.Cd_UsuarioAt = If(IsDBNull(.Fields("CD_USUARIOAT").Value) = False, .Fields("CD_USUARIOAT").Value, 0)
                        Ativador.Ds_LoginAt = If(IsDBNull(.Fields("DS_LOGINAT").Value) = False, .Fields("DS_LOGINAT").Value, Nothing)
                        Ativador.Dt_Atualizacao = If(IsDBNull(.Fields("DT_ATUALIZACAO").Value) = False, .Fields("DT_ATUALIZACAO").Value, Funcoes.Busca_DataHora_Servidor(4))
                        Ativador.X_Ativado = If(IsDBNull(.Fields("X_ATIVADO").Value) = False, CBool(.Fields("X_ATIVADO").Value), False)
                        ' These two columns are read without the DBNull check used for the columns
                        ' above.
                        Ativador.Layout = .Fields("DS_LAYOUT").Value
                        Ativador.Ativo = .Fields("X_ATIVO_MFE").Value
                    Else
                        ' No row found: returns a blank record stamped with the current user and
                        ' server times. Cd_Id stays 0, so a later Gravar inserts instead of
                        ' updating.
                        Ativador.Cd_Equipamento = 0
                        Ativador.Cd_Usuario = Variaveis.Codigo_Usuario
                        Ativador.Dt_Cadastro = Funcoes.Busca_DataHora_Servidor(4)
                        Ativador.Cd_UsuarioAt = Variaveis.Codigo_Usuario
                        Ativador.Dt_Atualizacao = Funcoes.Busca_DataHora_Servidor(4)
                    End If
                End With
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                ' Only the trace built from the exception is used. GetFrame(0) is its top frame,
                ' and the file line number is 0 when no symbol file is present.
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
                ' Clearing rs makes the Finally block skip Close after a failure.
                rs = Nothing
            Finally
                If rs IsNot Nothing AndAlso rs.State = 1 Then rs.Close()
            End Try
            Return Ativador
        End Function

        ''' <summary>
        ''' Returns a record whose Cd_Id is 0 when the company and branch have no saved activation.
        ''' </summary>
        Public Shared Function Novo(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As IAtivacaoSAT
            Return New AtivacaoSAT().CarregarDadosAtivacao(CodigoEmpresa, CodigoFilial)
        End Function

        ''' <summary>
        ''' Reloads using only the Cd_Empresa and Cd_Filial of the argument. Its other values,
        ''' including unsaved edits, are not copied into the returned object.
        ''' </summary>
        Public Shared Function Localizar(ByVal Ativador As IAtivacaoSAT) As IAtivacaoSAT
            Return New AtivacaoSAT().CarregarDadosAtivacao(Ativador.Cd_Empresa, Ativador.Cd_Filial)
        End Function

        ''' <summary>
        ''' Appends one row to TBL_SAT_CODIGO_ATIVACAO_HISTORICO recording an activation code
        ''' change. Gravar calls it after saving a new code.
        ''' </summary>
        Public Shared Sub Gravar_Log_Ativacao(ByVal DadosSAT As IAtivacaoSAT)
            Dim rs As New ADODB.Recordset
            Dim strSql As String = String.Empty
            Dim NumeroSessao As Integer = 0
            Try
                ' The history row is tagged with a session number from the equipment's generator,
                ' not with the session of the change command itself.
                NumeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                With rs
                    If (.State = 1) Then .Close()
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    If (.State = 0) Then
                        ' The CD_ID = -1 filter serves only to open a recordset on the table to
                        ' which AddNew appends. The insert below runs only when that filter
                        ' returned no rows.
                        strSql = "SELECT * FROM DBO.TBL_SAT_CODIGO_ATIVACAO_HISTORICO WHERE (CD_ID =  -1)"
                        .Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                        strSql = String.Empty
                    End If
                    If (.RecordCount <= 0) Then
                        .AddNew()
                        .Fields("CD_SESSAO").Value = NumeroSessao
                        ' Old and new codes come straight from the object. Gravar does not copy
                        ' Cd_Ativacao_Novo into Cd_Ativacao, so the old value is still there.
                        .Fields("CD_ATIVACAO_VELHO").Value = DadosSAT.Cd_Ativacao
                        .Fields("CD_ATIVACAO_NOVO").Value = DadosSAT.Cd_Ativacao_Novo
                        .Fields("CD_MOTIVO").Value = DadosSAT.Cd_Motivo
                        .Fields("DT_TROCA").Value = Funcoes.Busca_DataHora_Servidor(4)
                        .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                        .Update()
                    End If
                End With
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
                rs = Nothing
            Finally
                If rs IsNot Nothing AndAlso rs.State = 1 Then rs.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Inserts when Cd_Id is 0 and updates the row with that CD_ID otherwise. With mfe False,
        ''' an object that fails ValidarDados is not saved, and the only feedback is the message box
        ''' ValidarDados shows.
        ''' </summary>
        Public Shared Sub Gravar(ByVal Ativador As IAtivacaoSAT, ByVal mfe As Boolean)
            Dim rs As New ADODB.Recordset
            Dim strSql As String = String.Empty
            Try
                If Not mfe AndAlso Not Ativador.ValidarDados(Ativador) Then
                    Return
                End If
                With rs
                    If (.State = 1) Then .Close()
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    If (.State = 0) Then
                        ' For a new record this opens the CD_ID = 0 selection only as a target for
                        ' AddNew.
                        strSql = "SELECT * FROM DBO.TBL_SAT_ATIVACAO WHERE (CD_ID = " & If(Ativador.Cd_Id > 0, Ativador.Cd_Id, 0) & ")"
                        .Open(strSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                        strSql = String.Empty
                    End If
                    ' Creator fields are stamped on the object as well as the row, so the caller
                    ' sees the same values that were saved.
                    If (Ativador.Cd_Id = 0) Then
                        .AddNew()
                        Ativador.Cd_Usuario = Variaveis.Codigo_Usuario
                        Ativador.Dt_Cadastro = Funcoes.Busca_DataHora_Servidor(4)
                        .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                        .Fields("DT_CADASTRO").Value = Ativador.Dt_Cadastro
                    End If
                    ' These columns are written on both insert and update.
                    .Fields("CD_EMPRESA").Value = Ativador.Cd_Empresa
                    .Fields("CD_FILIAL").Value = Ativador.Cd_Filial
                    .Fields("CD_EQUIPAMENTO").Value = Ativador.Cd_Equipamento
                    .Fields("NR_SUBCOMANDO").Value = Ativador.Nr_Subcomando
                    .Fields("X_ATIVO_MFE").Value = Ativador.Ativo
                    .Fields("CD_UF_IBGE").Value = Ativador.Cd_UF_IBGE
                    If Not IsNothing(Ativador.Ds_CSR) AndAlso Not String.IsNullOrEmpty(Ativador.Ds_CSR) Then
                        .Fields("DS_CSR").Value = Ativador.Ds_CSR
                    Else
                        .Fields("DS_CSR").Value = DBNull.Value
                    End If
                    ' The update stamp is refreshed on every save, on both the object and the row.
                    Ativador.Cd_UsuarioAt = Variaveis.Codigo_Usuario
                    Ativador.Dt_Atualizacao = Funcoes.Busca_DataHora_Servidor(4)
                    .Fields("CD_USUARIOAT").Value = Ativador.Cd_UsuarioAt
                    .Fields("DT_ATUALIZACAO").Value = Ativador.Dt_Atualizacao
                    .Fields("X_ATIVADO").Value = Ativador.X_Ativado
                    ' A non-empty new code takes priority. With Cd_Ativacao "abcd1234" and
                    ' Cd_Ativacao_Novo "wxyz9876", CD_ATIVACAO becomes "wxyz9876" and the history
                    ' row records old "abcd1234" and new "wxyz9876".
                    If Not IsNothing(Ativador.Cd_Ativacao_Novo) AndAlso Not String.IsNullOrEmpty(Ativador.Cd_Ativacao_Novo) Then
                        .Fields("CD_ATIVACAO").Value = Ativador.Cd_Ativacao_Novo
                    Else
                        .Fields("CD_ATIVACAO").Value = Ativador.Cd_Ativacao
                    End If
                    .Fields("DS_LAYOUT").Value = Ativador.Layout
                    .Update()
                    ' Reads back the CD_ID of the row just inserted, so later Gravar calls on the
                    ' same object update it instead of inserting again.
                    If (Ativador.Cd_Id = 0) Then Ativador.Cd_Id = .Fields("CD_ID").Value
                    ' The history row is written only after the main row's Update succeeds. A
                    ' failure there is handled inside Gravar_Log_Ativacao and does not undo the
                    ' main save.
                    If Not IsNothing(Ativador.Cd_Ativacao_Novo) AndAlso Not String.IsNullOrEmpty(Ativador.Cd_Ativacao_Novo) Then
                        Gravar_Log_Ativacao(Ativador)
                    End If
                End With
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
                rs = Nothing
            Finally
                If rs IsNot Nothing AndAlso rs.State = 1 Then rs.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns False, after a message box, when Validacao.Validar reports any result. Because
        ''' the result starts as True, an exception during validation leaves the object counted as
        ''' valid.
        ''' </summary>
        Public Function ValidarDados(ByVal Obj As Object) As Boolean Implements IAtivacaoSAT.ValidarDados
            Dim Eventos As IEnumerable(Of ValidationResult)
            ValidarDados = True
            Try
                Eventos = Validacao.Validar(Obj)
                If Eventos.Count > 0 Then
                    ValidarDados = False
                    MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Returns the message of the first validation result whose MemberNames contains Campo,
        ''' matched case-sensitively against the public property names of AtivacaoSAT. For example,
        ''' "Cd_Equipamento" with value 0 returns its Range message. An unknown name or a valid
        ''' field gives an empty string.
        ''' </summary>
        Public Function ValidarCampo(ByVal Obj As Object, ByVal Campo As String) As String Implements IAtivacaoSAT.ValidarCampo
            Dim Eventos As IEnumerable(Of ValidationResult)
            ValidarCampo = String.Empty
            Try
                Eventos = Validacao.Validar(Obj)
                If Eventos.Count > 0 Then
                    Dim props As System.Reflection.PropertyInfo() = GetType(AtivacaoSAT).GetProperties()
                    For Each prop As System.Reflection.PropertyInfo In props
                        If prop.Name.Equals(Campo) Then
                            ' The same Where query runs twice: once to test for a match and once
                            ' to read its message.
                            If Not IsNothing(Eventos.Where(Function(err) err.MemberNames.Contains(prop.Name.ToString)).FirstOrDefault) Then
                                ValidarCampo = Eventos.Where(Function(err) err.MemberNames.Contains(prop.Name.ToString)).FirstOrDefault.ErrorMessage
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
        End Function

        ''' <summary>
        ''' Turns an equipment reply into labelled lines. Positions 0 to 4 are session, result,
        ''' message, SEFAZ code and SEFAZ message. Position 5 is shown as CSR for results 4004, 4000
        ''' and 4003 and otherwise goes to the log text, and later positions are appended to the log
        ''' text after a "|". It then writes the whole reply to LogRetornoSAT.
        ''' </summary>
        Private Function MontarRetornoTexto(ByVal Metodo As String, ByVal Sessao As Integer, ByVal Retorno() As String, Optional ByVal UltimaSessao As String = "")
            Dim i As Integer = 0
            Dim RetornoMensagem As New StringBuilder
            Dim TextoLog As New StringBuilder
            Dim IdComando As Integer = 0
            Try
                ' IdComando stays 0 when the first field is not numeric. A non-numeric second
                ' field makes Convert.ToInt32 throw, so nothing is shown or logged and the text is
                ' empty.
                If IsNumeric(Retorno(0)) Then
                    IdComando = Convert.ToInt32(Retorno(1))
                End If
                ' The counter advances even for empty fields and the port error text, so each
                ' field keeps its position. For {"12","4000","ok","","","CSR1","a","b"}, the text
                ' shows session 12, result 4000, message ok and CSR CSR1, and the log text is
                ' "|a|b".
                For Each campo As String In Retorno
                    ' The port error text can appear at any position. It is replaced by the
                    ' accented message and never reaches the position-based labels.
                    If campo.Equals("Erro ao tentar abrir a porta de comunicacao!!") Then
                        RetornoMensagem.AppendLine("Erro ao tentar abrir a porta de comunicação!!")
                    ElseIf String.IsNullOrEmpty(campo) = False Then
                        Select Case i
                            Case 0
                                'NUMERO SESSAO
                                RetornoMensagem.AppendLine("Número da Sessão: " & campo)
                                If Not String.IsNullOrEmpty(UltimaSessao) Then
                                    RetornoMensagem.AppendLine("Última Sessão: " & UltimaSessao)
                                End If
                            Case 1
                                'RESULTADO
                                If String.IsNullOrEmpty(campo) = False Then
                                    RetornoMensagem.AppendLine("Retorno: " & campo)
                                End If
                            Case 2
                                'MENSAGEM
                                If String.IsNullOrEmpty(campo) = False Then
                                    RetornoMensagem.AppendLine("Mensagem: " & campo)
                                End If
                            Case 3
                                'CODIGO MENSAGEM SEFAZ
                                If String.IsNullOrEmpty(campo) = False Then
                                    RetornoMensagem.AppendLine("Código da Mensagem SEFAZ: " & campo)
                                End If
                            Case 4
                                'MENSAGEM SEFAZ
                                If String.IsNullOrEmpty(campo) = False Then
                                    RetornoMensagem.AppendLine("Mensagem SEFAZ: " & campo)
                                End If
                            Case 5
                                If Not String.IsNullOrEmpty(campo) AndAlso (IdComando = 4004 OrElse IdComando = 4000 OrElse IdComando = 4003) Then
                                    RetornoMensagem.AppendLine("CSR: " & campo)
                                ElseIf String.IsNullOrEmpty(campo) = False Then
                                    TextoLog.Append(campo) 'JOGAR NO LOG DE BANCO DE DADOS
                                End If
                            Case Else
                                TextoLog.Append("|").Append(campo)
                        End Select
                    End If
                    i += 1
                Next
                'Grava Log de Retorno do Equipamento SAT
                Call LogRetornoSAT.Gravar(Cd_Empresa, Cd_Filial, Metodo, Sessao, Retorno, TextoLog.ToString)
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return RetornoMensagem.ToString
        End Function

        ''' <summary>
        ''' Always starts with the header line. A numeric first field with at least two fields gets
        ''' the detailed text. Anything else shows the Sessao argument and the raw first field and
        ''' is logged with no extra log text. An empty or Nothing array throws at Retorno(0), so
        ''' only the header is returned.
        ''' </summary>
        Public Function RetornoMensagem(ByVal Metodo As String, ByVal Sessao As Integer, ByVal Retorno() As String, Optional ByVal UltimaSessao As String = "") As String
            Dim Mensagem As New StringBuilder
            Try
                Mensagem.AppendLine("Resultado da Operação: ")
                If IsNumeric(Retorno(0)) AndAlso Retorno.Length > 1 Then
                    Mensagem.AppendLine(MontarRetornoTexto(Metodo, Sessao, Retorno, UltimaSessao))
                Else
                    Mensagem.AppendLine("Número da Sessão: " & Sessao)
                    Mensagem.AppendLine("Retorno: " & Retorno(0))
                    'Grava Log de Retorno do Equipamento SAT
                    Call LogRetornoSAT.Gravar(Cd_Empresa, Cd_Filial, Metodo, Sessao, Retorno, Nothing)
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Mensagem.ToString
        End Function

        ''' <summary>
        ''' Sends subcommand, activation code, entity CNPJ/CPF and UF code. If the result field is
        ''' 4000 or 4003, the record is marked activated and saved with validation, so an invalid
        ''' object stays unsaved even though the equipment answered.
        ''' </summary>
        Public Function AtivarEquipamentoSAT() As String Implements IAtivacaoSAT.AtivarEquipamentoSAT
            Dim Retorno() As String
            Dim Mensagem As String = String.Empty
            Dim NumeroSessao As Integer = 0
            Try
                NumeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                Retorno = Variaveis.EquipamentoSAT.AtivarSAT(NumeroSessao,
                                                   Nr_Subcomando,
                                                   Cd_Ativacao,
                                                   Nr_CnpjCpf_Entidade,
                                                   Cd_UF_IBGE)
                Mensagem = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, NumeroSessao, Retorno)
                ' The message was assigned before this conversion, so a reply without a second
                ' field still returns its text after the exception is handled.
                If Convert.ToInt32(Retorno(1)) = 4000 OrElse Convert.ToInt32(Retorno(1)) = 4003 Then
                    X_Ativado = True
                    Gravar(Me, False)
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Mensagem
        End Function

        ''' <summary>
        ''' Cd_Ativacao_Novo is passed in both of the last two argument positions. This does not
        ''' touch the database, so the new code is stored, and the history row written, only when
        ''' Gravar runs afterwards with Cd_Ativacao_Novo set.
        ''' </summary>
        Public Function TrocarCodigoDeAtivacao() As String Implements IAtivacaoSAT.TrocarCodigoDeAtivacao
            Dim Retorno() As String
            Dim Mensagem As String = String.Empty
            Dim NumeroSessao As Integer = 0
            Try
                NumeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                Retorno = Variaveis.EquipamentoSAT.TrocarCodigoDeAtivacao(NumeroSessao,
                                                                Cd_Ativacao,
                                                                Cd_Motivo,
                                                                Cd_Ativacao_Novo,
                                                                Cd_Ativacao_Novo)
                Mensagem = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, NumeroSessao, Retorno)
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Mensagem
        End Function

        ''' <summary>
        ''' Draws session numbers until one is not 0 and differs from the value Busca_Campo_Tabela
        ''' returns from TBL_SAT_LOGS_RETORNO for that session and the current Variaveis company and
        ''' branch. If the lookup throws, the last number drawn is returned unchecked.
        ''' </summary>
        Private Function NumeroDeSessao()
            Dim Sessao As Integer = 0
            Dim Ult As String = String.Empty
            Try
                Do
                    Sessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                    Ult = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "TOP 1000 SCD_SESSAO", "TBL_SAT_LOGS_RETORNO", "CD_SESSAO = " & Sessao & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial & " ORDER BY DT_CADASTRO DESC", "", "", False)
                Loop While Ult.Equals(Sessao.ToString) OrElse Sessao = 0
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Sessao
        End Function

        ''' <summary>
        ''' The only command here that does not send Cd_Ativacao. The result is both shown in a
        ''' message box and returned.
        ''' </summary>
        Public Function ConsultarSAT() As String Implements IAtivacaoSAT.ConsultarSAT
            Dim Retorno() As String
            Dim Mensagem As String = String.Empty
            Dim NumeroSessao As Integer = 0
            Try
                NumeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                Retorno = Variaveis.EquipamentoSAT.ConsultarSAT(NumeroSessao)
                Mensagem = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, NumeroSessao, Retorno)
                If Not String.IsNullOrEmpty(Mensagem) Then
                    MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    MsgBox("Não Houve nenhum Retorno do Equipamento SAT CF-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Mensagem
        End Function

        Public Function ConsultarNumeroSessao() As String Implements IAtivacaoSAT.ConsultarNumeroSessao
            Dim Retorno() As String
            Dim Mensagem As String = String.Empty
            Dim UltimaSessao As Integer = 0
            Dim NumeroSessao As Integer = 0
            Try
                ' The last session logged for this company and branch is sent to the equipment as
                ' the session to query. It is also shown as "Última Sessão", converted to text, so
                ' 0 shows up as "0" rather than being omitted.
                UltimaSessao = LogRetornoSAT.UltimaSessao(Cd_Empresa, Cd_Filial)
                NumeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                Retorno = Variaveis.EquipamentoSAT.ConsultarNumeroSessao(NumeroSessao, Cd_Ativacao, UltimaSessao)
                Mensagem = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, NumeroSessao, Retorno, UltimaSessao)
                If Not String.IsNullOrEmpty(Mensagem) Then
                    MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    MsgBox("Não Houve nenhum Retorno do Equipamento SAT CF-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Mensagem
        End Function

        Public Function ConsultarStatusOperacional() As String Implements IAtivacaoSAT.ConsultarStatusOperacional
            Dim Retorno() As String
            Dim Mensagem As String = String.Empty
            Dim NumeroSessao As Integer = 0
            Try
                NumeroSessao = Variaveis.EquipamentoSAT.GeraNumeroSessao
                ' Sends only the session number and the current activation code. The reply is
                ' shown and returned like the other queries.
                Retorno = Variaveis.EquipamentoSAT.ConsultarStatusOperacional(NumeroSessao, Cd_Ativacao)
                Mensagem = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, NumeroSessao, Retorno)
                If Not String.IsNullOrEmpty(Mensagem) Then
                    MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    MsgBox("Não Houve nenhum Retorno do Equipamento SAT CF-e.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            End Try
            Return Mensagem
        End Function

        Public Function TesteFimAFim() As String Implements IAtivacaoSAT.TesteFimAFim
            Dim Retorno() As String
            Dim Arquivo As New OpenFileDialog
            Dim Mensagem As String = String.Empty
            Dim UltimaSessao As Integer = 0
            ' Called before the Try, so a failure here is not handled by this method's Catch. It
            ' also runs when the user then cancels the dialog.
            Dim NumeroDeSessao As Integer = Variaveis.EquipamentoSAT.GeraNumeroSessao()
            Try
                UltimaSessao = LogRetornoSAT.UltimaSessao(Cd_Empresa, Cd_Filial)
                Arquivo.Title = "Selecione o Arquivo XML de Venda para o Teste Fim-a-Fim SAT CF-e"
                Arquivo.InitialDirectory = My.Application.Info.DirectoryPath
                ' The text before the pipe is the label and the text after it is the pattern, so
                ' only .xml files are listed.
                Arquivo.Filter = "*.xml | *.xml"
                If Arquivo.ShowDialog = DialogResult.OK Then
                    ' The whole chosen file is read as text and sent as the sale XML together with
                    ' the current activation code.
                    Retorno = Variaveis.EquipamentoSAT.TesteFimAFim(NumeroDeSessao, Cd_Ativacao, IO.File.ReadAllText(Arquivo.FileName))
                    ' A non-numeric first field skips RetornoMensagem, so no log row is written
                    ' and the warning shows the raw first field instead.
                    If IsNumeric(Retorno(0)) Then
                        Mensagem = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, NumeroDeSessao, Retorno, UltimaSessao)
                    End If
                    If Not String.IsNullOrEmpty(Mensagem) Then
                        MsgBox(Mensagem, MsgBoxStyle.Information, My.Application.Info.Title)
                    Else
                        MsgBox("Houve algum problema ao tentar comunicar com o Equipamento SAT CF-e." & vbNewLine & "Retorno: " & Retorno(0), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            Catch ex As Exception
                Dim msgErro As StackTrace
                msgErro = New StackTrace(True)
                msgErro = New StackTrace(ex, True)
                Call Trata_Erros(ex.Message & vbNewLine &
                                    "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine &
                                    "Linha: " & msgErro.GetFrame(0).GetFileLineNumber().ToString(), GetType(AtivacaoSAT).Name, Nothing)
            Finally
                ' Disposes the dialog on every path, including cancel and failure.
                Arquivo.Dispose()
            End Try
            Return Mensagem
        End Function

    End Class
End Namespace
