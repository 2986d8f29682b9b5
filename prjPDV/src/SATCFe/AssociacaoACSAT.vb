' Keeps the SAT signature association for one company and branch: it loads it from the database,
' saves it back, checks it against the attribute rules on its properties and sends the signature
' to the SAT equipment. CarregarDadosAssinatura fills a fresh instance from the SEL_SAT_ASSINATURA
' view; Novo and Localizar only wrap it. Gravar writes to TBL_SAT_ASSINATURA, keyed by Cd_Id, so
' it should get an object that was loaded first. An object with Cd_Id 0 is inserted as a new row.
' Errors in every method go to Trata_Erros and are not rethrown, so callers get default or partial
' results instead of exceptions.
Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports System.Text
Imports ADODB
Imports prj_PDV.Mivorio.Main
Imports prj_PDV.Mivorio.Empresarial.Formulario
Imports prj_PDV.SATCFe.Modelo
Imports prj_PDV.Mivorio.Empresarial
Imports prj_PDV.Mivorio.Empresarial.BD
Imports prj_PDV.Mivorio.Empresarial.Utilitarios

Namespace SATCFe

Public Class AssociacaoACSAT
    Inherits BaseEnumToClass
    Implements IAssociacaoACSAT

    <Display(Name:="Código")>
    Public Property Cd_Id As Integer Implements IAssociacaoACSAT.Cd_Id

    <Display(Name:="Código da Empresa")>
    Public Property Cd_Empresa As Integer Implements IAssociacaoACSAT.Cd_Empresa

    Public Property Ds_Empresa As String Implements IAssociacaoACSAT.Ds_Empresa


    <Display(Name:="Código da Filial")>
    Public Property Cd_Filial As Integer Implements IAssociacaoACSAT.Cd_Filial

    Public Property Ds_Filial As String Implements IAssociacaoACSAT.Ds_Filial

    ''' <summary>
    ''' Validacao.Validar checks these attributes: the code must be present and 8 to 32 characters
    ''' long, and it is shown as a password.
    ''' </summary>
    <Display(Name:="Código de Ativação")>
    <StringLength(32, MinimumLength:=8, ErrorMessage:="O Código de Ativação deve conter 8 caracteres e no máximo 32 caracteres.")>
    <Required(ErrorMessage:="O Código de Ativação é Obrigatório e não pode ser vazio ou nulo.", AllowEmptyStrings:=False)>
    <DataType(DataType.Password)>
    Public Property Cd_Ativacao As String Implements IAssociacaoACSAT.Cd_Ativacao

    <Display(Name:="Assinatura Digital")>
    <Required(ErrorMessage:="Assinatura é Obrigatória e não pode ser vazio ou nulo.", AllowEmptyStrings:=False)>
    Public Property Ds_Assinatura As String Implements IAssociacaoACSAT.Ds_Assinatura

    <Display(Name:="Informações da Assinatura Digital")>
    Public Property Nr_CnpjCpf As String Implements IAssociacaoACSAT.Nr_CnpjCpf

    <Display(Name:="Código do Usuário")>
    Public Property Cd_Usuario As Integer Implements IAssociacaoACSAT.Cd_Usuario

    Public Property Ds_Login As String Implements IAssociacaoACSAT.Ds_Login

    <Display(Name:="Data do Cadastro")>
    Public Property Dt_Cadastro As DateTime Implements IAssociacaoACSAT.Dt_Cadastro

    <Display(Name:="Código do Usuário Alterou")>
    Public Property Cd_UsuarioAt As Integer Implements IAssociacaoACSAT.Cd_UsuarioAt

    Public Property Ds_LoginAt As String Implements IAssociacaoACSAT.Ds_LoginAt

    <Display(Name:="Data da Atualização")>
    Public Property Dt_Atualizacao As DateTime Implements IAssociacaoACSAT.Dt_Atualizacao

    ''' <summary>
    ''' Being private, this constructor is used only by the shared factories. They need a throwaway
    ''' instance to call CarregarDadosAssinatura, which builds its own result object.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Sub New(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer)

        Me.Cd_Empresa = CodigoEmpresa
        Me.Cd_Filial = CodigoFilial

    End Sub

#Region "Funções Comuns"

    ''' <summary>
    ''' The result is always a new instance built from the given codes. Only the first row found is
    ''' copied, and Cd_Ativacao is never loaded. If an error occurs, the object is still returned,
    ''' holding whatever was filled before the failure.
    ''' </summary>
    Public Function CarregarDadosAssinatura(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As IAssociacaoACSAT Implements IAssociacaoACSAT.CarregarDadosAssinatura
        Dim rsAssinatura As New ADODB.Recordset
        Dim sSql As String = String.Empty

        Dim lDadosAssinatura As IAssociacaoACSAT = New AssociacaoACSAT(CodigoEmpresa, CodigoFilial)

        Try

            With rsAssinatura
                ' A client-side cursor keeps RecordCount reliable for the found / not-found check
                ' below.
                If .State = 1 Then .Close()
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The two integer codes go into the SQL as text. Because they are typed Integer,
                ' only digits and a minus sign can appear.
                sSql = "SELECT * FROM DBO.SEL_SAT_ASSINATURA WHERE (CD_EMPRESA = " & lDadosAssinatura.Cd_Empresa & ") AND (CD_FILIAL = " & lDadosAssinatura.Cd_Filial & ")"

                .Open(sSql, System.Reflection.Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                If .RecordCount > 0 Then
                    ' A DB null becomes 0 or Nothing. A null date becomes the server's current
                    ' date and time instead.
                    lDadosAssinatura.Cd_Id = If(IsDBNull(.Fields("CD_ID").Value), 0, .Fields("CD_ID").Value)
                    lDadosAssinatura.Cd_Empresa = If(IsDBNull(.Fields("CD_EMPRESA").Value), 0, .Fields("CD_EMPRESA").Value)
                    lDadosAssinatura.Ds_Empresa = If(IsDBNull(.Fields("DS_EMPRESA").Value), 0, .Fields("DS_EMPRESA").Value)
                    lDadosAssinatura.Cd_Filial = If(IsDBNull(.Fields("CD_FILIAL").Value), 0, .Fields("CD_FILIAL").Value)
                    lDadosAssinatura.Ds_Filial = If(IsDBNull(.Fields("DS_FILIAL").Value), 0, .Fields("DS_FILIAL").Value)
                    lDadosAssinatura.Ds_Assinatura = If(IsDBNull(.Fields("DS_ASSINATURA").Value), Nothing, .Fields("DS_ASSINATURA").Value)
                    ' Dots, slashes and dashes are removed, so "11.222.333/0001-44" becomes
                    ' "11222333000144".
                    lDadosAssinatura.Nr_CnpjCpf = If(IsDBNull(.Fields("NR_CPFCNPJ").Value), Nothing, Replace(Replace(Replace(.Fields("NR_CPFCNPJ").Value, ".", ""), "/", ""), "-", ""))
                    lDadosAssinatura.Cd_Usuario = If(IsDBNull(.Fields("CD_USUARIO").Value), 0, .Fields("CD_USUARIO").Value)
                    lDadosAssinatura.Ds_Login = If(IsDBNull(.Fields("DS_LOGIN").Value), Nothing, .Fields("DS_LOGIN").Value)
                    lDadosAssinatura.Dt_Cadastro = If(IsDBNull(.Fields("DT_CADASTRO").Value), Busca_DataHora_Servidor(4), CDate(.Fields("DT_CADASTRO").Value))
                    lDadosAssinatura.Cd_UsuarioAt = If(IsDBNull(.Fields("CD_USUARIOAT").Value), 0, .Fields("CD_USUARIOAT").Value)
                    lDadosAssinatura.Ds_LoginAt = If(IsDBNull(.Fields("DS_LOGINAT").Value), Nothing, .Fields("DS_LOGINAT").Value)
                    lDadosAssinatura.Dt_Atualizacao = If(IsDBNull(.Fields("DT_ATUALIZACAO").Value), Busca_DataHora_Servidor(4), CDate(.Fields("DT_ATUALIZACAO").Value))
                Else
                    ' When no row exists, the object is prepared as a new record: Cd_Id stays 0
                    ' and the current user and server time are filled in as creator and updater.
                    lDadosAssinatura.Cd_Usuario = Codigo_Usuario
                    lDadosAssinatura.Dt_Cadastro = Busca_DataHora_Servidor(4)
                    lDadosAssinatura.Cd_UsuarioAt = Codigo_Usuario
                    lDadosAssinatura.Dt_Atualizacao = Busca_DataHora_Servidor(4)
                End If

                .Close()
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name & vbNewLine &
                             "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, Me.GetType().Name, Nothing)
            rsAssinatura = Nothing
        End Try

        Return lDadosAssinatura
    End Function

    Public Shared Function Novo(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As IAssociacaoACSAT
        Return New AssociacaoACSAT().CarregarDadosAssinatura(CodigoEmpresa, CodigoFilial)
    End Function

    ''' <summary>
    ''' Only the company and branch codes of the argument are used. The record is read from the
    ''' database again, not taken from the object passed in.
    ''' </summary>
    Public Shared Function Localizar(ByVal DadosAssinatura As IAssociacaoACSAT) As IAssociacaoACSAT
        Return New AssociacaoACSAT().CarregarDadosAssinatura(DadosAssinatura.Cd_Empresa, DadosAssinatura.Cd_Filial)
    End Function

    ''' <summary>
    ''' When mfe is True, attribute validation is skipped entirely. When it is False and validation
    ''' fails, nothing is written and the user has already seen a message box.
    ''' </summary>
    Public Shared Sub Gravar(ByVal DadosAssinatura As IAssociacaoACSAT, ByVal mfe As Boolean)
        Dim rsAssinatura As New ADODB.Recordset
        Dim sSql As String = String.Empty

        Try

            If mfe = False Then
                If DadosAssinatura.ValidarDados(DadosAssinatura) = False Then
                    Exit Sub
                End If
            End If

            With rsAssinatura
                If .State = 1 Then .Close()
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                If .State = 0 Then
                    ' With Cd_Id 0 this query matches no row, so the recordset opens empty and is
                    ' ready for AddNew below.
                    sSql = "SELECT * FROM DBO.TBL_SAT_ASSINATURA WHERE (CD_ID = " & If(DadosAssinatura.Cd_Id > 0, DadosAssinatura.Cd_Id, 0) & ")"
                    .Open(sSql, System.Reflection.Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    sSql = String.Empty
                End If

                ' Creator and creation date are set only on insert. On an update, the stored
                ' values are left as they are.
                If DadosAssinatura.Cd_Id = 0 Then
                    .AddNew()
                    DadosAssinatura.Cd_Usuario = Codigo_Usuario
                    DadosAssinatura.Dt_Cadastro = Busca_DataHora_Servidor(4)
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("DT_CADASTRO").Value = DadosAssinatura.Dt_Cadastro
                End If

                .Fields("CD_EMPRESA").Value = DadosAssinatura.Cd_Empresa
                .Fields("CD_FILIAL").Value = DadosAssinatura.Cd_Filial
                .Fields("DS_ASSINATURA").Value = DadosAssinatura.Ds_Assinatura

                ' The updater and update time are stamped on every save, both on the object and in
                ' the row, so the caller's object matches what was written.
                DadosAssinatura.Cd_UsuarioAt = Codigo_Usuario
                DadosAssinatura.Dt_Atualizacao = Busca_DataHora_Servidor(4)
                .Fields("CD_USUARIOAT").Value = DadosAssinatura.Cd_UsuarioAt
                .Fields("DT_ATUALIZACAO").Value = DadosAssinatura.Dt_Atualizacao

                .Update()
                ' For a new row, the CD_ID is read back from the updated record. A later Gravar on
                ' the same object then updates that row instead of inserting another.
                If DadosAssinatura.Cd_Id = 0 Then
                    DadosAssinatura.Cd_Id = .Fields("CD_ID").Value
                End If
                .Close()
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name & vbNewLine &
                             "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, GetType(AssociacaoACSAT).Name, Nothing)
            rsAssinatura = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Validates the object passed in, not Me. It returns False if any attribute rule fails,
    ''' showing a single generic message box instead of the individual errors.
    ''' </summary>
    Function ValidarDados(ByVal Obj As Object) As Boolean Implements IAssociacaoACSAT.ValidarDados
        Dim lRetorno As Boolean = True

        Try

            Dim ValidationErrors = Validacao.Validar(Obj)
            If ValidationErrors.Count > 0 Then
                lRetorno = False

                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name & vbNewLine & _
                             "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, GetType(AssociacaoACSAT).Name, Nothing)
        End Try

        Return lRetorno

    End Function

    ''' <summary>
    ''' Returns the first validation error message for the named property, or an empty string if
    ''' that property is valid or Campo is not a property name of this class.
    ''' </summary>
    Public Function ValidarCampo(ByVal Obj As Object, ByVal Campo As String) As String Implements IAssociacaoACSAT.ValidarCampo
        Dim lRetorno As String = String.Empty

        Try

            Dim ValidationErrors = Validacao.Validar(Obj)
            If ValidationErrors.Count > 0 Then
                For Each PropInfo As PropertyInfo In GetType(AssociacaoACSAT).GetProperties()
                    If PropInfo.Name.Equals(Campo) Then
                        If Not IsNothing(ValidationErrors.Where(Function(err) err.MemberNames.Contains(PropInfo.Name.ToString)).FirstOrDefault()) Then
                            lRetorno = ValidationErrors.Where(Function(err) err.MemberNames.Contains(PropInfo.Name.ToString)).FirstOrDefault().ErrorMessage
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name & vbNewLine & _
                             "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, GetType(AssociacaoACSAT).Name, Nothing)
        End Try

        Return lRetorno

    End Function

#End Region

#Region "Funções Pririro"

    ''' <summary>
    ''' Turns the positional array returned by the SAT equipment into readable lines and logs the
    ''' raw array with this instance's company and branch. Sessao is not used in this method.
    ''' </summary>
    Private Function RetornoMensagem(ByVal Metodo As String, ByVal Sessao As Integer, ByVal Retorno() As String) As String
        Dim rows As Integer = 0
        Dim lMsgResult As New StringBuilder

        Try
            lMsgResult.AppendLine("Retorno: ")
            ' rows counts every element, including empty ones, so each label stays tied to its
            ' position. Elements after position 4 are ignored. For example, {"123456", "",
            ' "Texto"} gives a session line, skips position 1 and adds "Mensagem: Texto".
            For Each x In Retorno
                If Not String.IsNullOrEmpty(x) Then
                    Select Case rows
                        Case 0
                            ' The session line is written only when position 0 is numeric.
                            If IsNumeric(x) Then
                                lMsgResult.AppendLine("Número da Sessão: " & x)
                            End If
                        Case 1
                            lMsgResult.AppendLine("Retorno: " & x)
                        Case 2
                            lMsgResult.AppendLine("Mensagem: " & x)
                        Case 3
                            lMsgResult.AppendLine("Código da Mensagem SEFAZ: " & x)
                        Case 4
                            lMsgResult.AppendLine("CSR " & x)
                    End Select
                End If

                rows += 1
            Next

            LogRetornoSAT.Gravar(Cd_Empresa, Cd_Filial, Metodo, SessaoSAT, Retorno, Nothing)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name & vbNewLine &
                             "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, GetType(LogRetornoSAT).Name, Nothing)
        End Try

        Return lMsgResult.ToString
    End Function

#Region "Metodos Extras"

    ''' <summary>
    ''' Returns the formatted reply, or an empty string if the equipment call or the formatting
    ''' throws. codEquipamento is not used here.
    ''' </summary>
    Public Function AssociarAssinatura(ByVal codEquipamento As String, ByVal codAtivacao As String, ByVal cnpjContribuinte As String, ByVal assinatura As String) As String Implements IAssociacaoACSAT.AssociarAssinatura
        Dim retorno() As String
        Dim msgResult As String = String.Empty
        Dim CnpjUser As String = String.Empty
        Dim intSessao As Integer = 0

        Try

            ' A new session number is generated for each call, and the same number is passed to
            ' RetornoMensagem.
            intSessao = EquipamentoSAT.GeraNumeroSessao()
            ' The equipment receives DS_CNPJ_Emissor and the taxpayer's document number joined
            ' into one string, in that order, with no separator.
            CnpjUser = DS_CNPJ_Emissor & cnpjContribuinte
            retorno = EquipamentoSAT.AssociarAssinatura(intSessao, codAtivacao, CnpjUser, assinatura)

            msgResult = RetornoMensagem(MethodInfo.GetCurrentMethod().Name, intSessao, retorno)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodInfo.GetCurrentMethod().Name & vbNewLine &
                             "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, GetType(AssociacaoACSAT).Name, Nothing)
        End Try

        Return msgResult
    End Function

#End Region

#End Region

End Class
End Namespace
