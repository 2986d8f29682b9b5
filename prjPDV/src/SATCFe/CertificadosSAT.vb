' Loads and saves the SAT certificate record for one company and branch, and picks
' digital-signature certificates from the current user's Windows store. CarregarDadosCertificado,
' reached through Novo or Localizar, reads the row from the SEL_SAT_CERTIFICADOS view into a fresh
' object. When no row exists, that object is stamped with the current user and server time
' instead. Gravar checks an object with ValidarDados, then inserts or updates TBL_SAT_CERTIFICADOS
' keyed by Cd_Id. EnviarCertificadoSAT and AssociarAssinatura pass data to the SAT device in
' Variaveis.EquipamentoSAT under a freshly generated session number, and RetornoMensagem turns the
' device reply into text and logs it. The certificate methods share the Certificado_Digital field,
' and most methods hand exceptions to Trata_Erros instead of rethrowing them.
Imports System.ComponentModel.DataAnnotations
Imports System.Management
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
Imports nMivorio.SATCFe.Enums
Imports Mivorio.SuporteOnline.Classes

Namespace SATCFe
''' <summary>
''' Each instance serves both as the table record (the properties below) and as the holder of a
''' chosen certificate in Certificado_Digital. The Id and Descricao set in CarregarCertificados are
''' not declared here, so they come from the BaseEnumToClass base.
''' </summary>
Public Class CertificadosSAT
    Inherits Modelo.BaseEnumToClass
    Implements ICertificadoSAT
#Region "Campos da Tabela"

    <Display(Name:="Código")>
    Public Property Cd_Id As Integer Implements ICertificadoSAT.Cd_Id
    <Display(Name:="Código da Empresa")>
    Public Property Cd_Empresa As Integer Implements ICertificadoSAT.Cd_Empresa
    <Display(Name:="Código da Filial")>
    Public Property Cd_Filial As Integer Implements ICertificadoSAT.Cd_Filial
    ''' <summary>
    ''' Under DataAnnotations validation, Required with AllowEmptyStrings False rejects Nothing,
    ''' empty and whitespace-only text, and StringLength accepts only 8 to 32 characters. A
    ''' 7-character code therefore fails, and Gravar stops before it touches the database.
    ''' </summary>
    <Display(Name:="Código de Ativação")>
    <StringLength(32, MinimumLength:=8, ErrorMessage:="O Código de Ativação deve conter 8 caracteres e no máximo 32 caracteres.")>
    <Required(ErrorMessage:="O Código de Ativação é Obrigatório e não pode ser vazio ou nulo.", AllowEmptyStrings:=False)>
    <DataType(DataType.Password)>
    Public Property Cd_Ativacao As String Implements ICertificadoSAT.Cd_Ativacao
    <Display(Name:="Informações do Certificado Digital")>
    Public Property Ds_Certificado As String Implements ICertificadoSAT.Ds_Certificado
    <Display(Name:="Código do Usuário")>
    Public Property Cd_Usuario As Integer Implements ICertificadoSAT.Cd_Usuario
    Public Property Ds_Login As String Implements ICertificadoSAT.Ds_Login
    <Display(Name:="Data do Cadastro")>
    Public Property Dt_Cadastro As Date Implements ICertificadoSAT.Dt_Cadastro
    <Display(Name:="Código do Usuário Alterou")>
    Public Property Cd_UsuarioAt As Integer Implements ICertificadoSAT.Cd_UsuarioAt
    Public Property Ds_LoginAt As String Implements ICertificadoSAT.Ds_LoginAt
    <Display(Name:="Data da Atualização")>
    Public Property Dt_Atualizacao As Date Implements ICertificadoSAT.Dt_Atualizacao

#End Region

    ''' <summary>
    ''' Holds the certificate chosen by Get_Certificado_SAT or Get_X509. A new X509Certificate2
    ''' starts with a zero Handle, and Get_Certificado_SAT reads that as meaning no certificate has
    ''' been chosen yet.
    ''' </summary>
    Dim Certificado_Digital As New X509Certificate2
    Dim Descricao_Certificado As String

#Region "Construtores e Inicializadores"

    ''' <summary>
    ''' Being private, it is used only inside this class: Novo and Localizar build a blank instance
    ''' just to call CarregarDadosCertificado, and CarregarCertificados builds its list items with
    ''' it.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the key pair. Every other property keeps its default until
    ''' CarregarDadosCertificado or the caller fills it.
    ''' </summary>
    Sub New(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer)
        Cd_Empresa = CodigoEmpresa
        Cd_Filial = CodigoFilial
    End Sub

    ''' <summary>
    ''' Ignores the state of the instance it is called on and returns a new object keyed by the
    ''' arguments. With a client-side cursor RecordCount holds a real count, so the If below can
    ''' tell an existing row from a missing one. If the view holds several rows for the pair, only
    ''' the first is read. The no-row branch leaves Cd_Id at 0, which is what makes Gravar insert
    ''' later.
    ''' </summary>
    Public Function CarregarDadosCertificado(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As ICertificadoSAT Implements ICertificadoSAT.CarregarDadosCertificado
        Dim Rst As New ADODB.Recordset
        Dim Sql As String = String.Empty
        Dim Obj As ICertificadoSAT = New CertificadosSAT(CodigoEmpresa, CodigoFilial)

        Try
            With Rst
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Both keys are Integers, so the concatenated text can only hold digits and a
                ' sign. For example, empresa 1 and filial 2 give "WHERE (CD_EMPRESA = 1) AND
                ' (CD_FILIAL = 2)".
                Sql = "SELECT * FROM DBO.SEL_SAT_CERTIFICADOS WHERE (CD_EMPRESA = " & Obj.Cd_Empresa & ")" &
                      " AND (CD_FILIAL = " & Obj.Cd_Filial & ")"

                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                If .RecordCount > 0 Then
                    ' Each column falls back when it is DBNull: numbers to 0, strings to Nothing
                    ' and dates to the server time from Busca_DataHora_Servidor(4). The returned
                    ' object therefore never carries DBNull.
                    Obj.Cd_Id = If(Not IsDBNull(.Fields("CD_ID").Value), Rst.Fields("CD_ID").Value, 0)
                    Obj.Cd_Empresa = If(Not IsDBNull(.Fields("CD_EMPRESA").Value), Rst.Fields("CD_EMPRESA").Value, 0)
                    Obj.Cd_Filial = If(Not IsDBNull(.Fields("CD_FILIAL").Value), Rst.Fields("CD_FILIAL").Value, 0)
                    Obj.Cd_Ativacao = If(Not IsDBNull(.Fields("CD_ATIVACAO").Value), Rst.Fields("CD_ATIVACAO").Value, Nothing)
                    Obj.Ds_Certificado = If(Not IsDBNull(.Fields("DS_CERTIFICADO").Value), Rst.Fields("DS_CERTIFICADO").Value, Nothing)
                    Obj.Cd_Usuario = If(Not IsDBNull(.Fields("CD_USUARIO").Value), Rst.Fields("CD_USUARIO").Value, 0)
                    Obj.Ds_Login = If(Not IsDBNull(.Fields("DS_LOGIN").Value), Rst.Fields("DS_LOGIN").Value, Nothing)
                    Obj.Dt_Cadastro = If(Not IsDBNull(.Fields("DT_CADASTRO").Value), CDate(Rst.Fields("DT_CADASTRO").Value), Busca_DataHora_Servidor(4))
                    Obj.Cd_UsuarioAt = If(Not IsDBNull(.Fields("CD_USUARIOAT").Value), Rst.Fields("CD_USUARIOAT").Value, 0)
                    Obj.Ds_LoginAt = If(Not IsDBNull(.Fields("DS_LOGINAT").Value), Rst.Fields("DS_LOGINAT").Value, Nothing)
                    Obj.Dt_Atualizacao = If(Not IsDBNull(.Fields("DT_ATUALIZACAO").Value), CDate(Rst.Fields("DT_ATUALIZACAO").Value), Busca_DataHora_Servidor(4))
                Else
                    ' With no stored row, the logged-in user (Codigo_Usuario) is set as both
                    ' creator and last editor, and both dates take the server time.
                    Obj.Cd_Usuario = Codigo_Usuario
                    Obj.Dt_Cadastro = Busca_DataHora_Servidor(4)
                    Obj.Cd_UsuarioAt = Codigo_Usuario
                    Obj.Dt_Atualizacao = Busca_DataHora_Servidor(4)
                End If
            End With
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
        Catch ex As Exception
            ' Frame 0 of a stack trace built from the exception gives the line where it was
            ' thrown, and that line number is appended to the logged message. On failure the
            ' object is still returned, holding whatever fields were set before the exception.
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
            Rst = Nothing
        End Try

        Return Obj
    End Function

    ''' <summary>
    ''' Returns the stored record for the pair, or a new unsaved one with Cd_Id 0 when none exists.
    ''' </summary>
    Public Shared Function Novo(ByVal CodigoEmpresa As Integer, ByVal CodigoFilial As Integer) As ICertificadoSAT
        Return New CertificadosSAT().CarregarDadosCertificado(CodigoEmpresa, CodigoFilial)
    End Function

    ''' <summary>
    ''' Reloads from the database using only the key of the given object; its other values,
    ''' including unsaved edits, are not read.
    ''' </summary>
    Public Shared Function Localizar(ByVal DadosCertificado As ICertificadoSAT) As ICertificadoSAT
        Return New CertificadosSAT().CarregarDadosCertificado(DadosCertificado.Cd_Empresa, DadosCertificado.Cd_Filial)
    End Function

    ''' <summary>
    ''' Writes the object back and updates it in place: the audit fields on every save, and Cd_Id
    ''' after an insert. A validation failure returns after ValidarDados has shown its message, and
    ''' database errors go to Trata_Erros. In neither case does the caller receive an exception or a
    ''' return value.
    ''' </summary>
    Public Shared Sub Gravar(ByVal DadosCertificado As ICertificadoSAT)
        Dim Rst As New ADODB.Recordset
        Dim Sql As String = String.Empty

        Try
            'Valida os dados antes de gravar.
            If Not DadosCertificado.ValidarDados(DadosCertificado) Then Exit Sub

            With Rst
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                If .State = ADODB.ObjectStateEnum.adStateClosed Then
                    ' A Cd_Id of 0 or below queries CD_ID = 0, and that recordset is the one
                    ' AddNew appends to. A positive Cd_Id opens that row so the assignments below
                    ' edit it in place.
                    Sql = "SELECT * FROM DBO.TBL_SAT_CERTIFICADOS WHERE (CD_ID = " & If(DadosCertificado.Cd_Id > 0, DadosCertificado.Cd_Id, 0) & ")"
                    .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                End If

                ' The creation user and date are set only on insert, so updates keep the original
                ' values. The new CD_ID is copied back to Cd_Id on DadosCertificado after the update.
                If DadosCertificado.Cd_Id = 0 Then
                    'Dados referentes ao cadastro do certificado
                    .AddNew()
                    'Dados do cadastro
                    DadosCertificado.Cd_Usuario = Codigo_Usuario
                    ' The same server time is written to both the object and the column, so the
                    ' two match after the save.
                    DadosCertificado.Dt_Cadastro = Busca_DataHora_Servidor(4)
                    .Fields("CD_USUARIO").Value = Codigo_Usuario
                    .Fields("DT_CADASTRO").Value = DadosCertificado.Dt_Cadastro
                End If

                'Dados do Certificado
                .Fields("CD_EMPRESA").Value = DadosCertificado.Cd_Empresa
                .Fields("CD_FILIAL").Value = DadosCertificado.Cd_Filial
                ' Nothing and an empty string both store DBNull, so clearing the certificate text
                ' erases the column.
                If Not IsNothing(DadosCertificado.Ds_Certificado) AndAlso Not String.IsNullOrEmpty(DadosCertificado.Ds_Certificado) Then
                    .Fields("DS_CERTIFICADO").Value = DadosCertificado.Ds_Certificado
                Else
                    .Fields("DS_CERTIFICADO").Value = DBNull.Value
                End If

                'Dados de Atualização do Usuário
                DadosCertificado.Cd_UsuarioAt = Codigo_Usuario
                ' Stamped on every save, insert or update, and copied to the object so the caller
                ' sees the values just written.
                DadosCertificado.Dt_Atualizacao = Busca_DataHora_Servidor(4)
                .Fields("CD_USUARIOAT").Value = DadosCertificado.Cd_UsuarioAt
                .Fields("DT_ATUALIZACAO").Value = DadosCertificado.Dt_Atualizacao
                ' Written as is; execution reaches this line only after ValidarDados reported no
                ' errors for the object.
                .Fields("CD_ATIVACAO").Value = DadosCertificado.Cd_Ativacao
                .Update()
                ' If CD_ID is still DBNull after Update, Cd_Id stays 0, and a later Gravar on the
                ' same object would insert again.
                If DadosCertificado.Cd_Id = 0 AndAlso Not IsDBNull(.Fields("CD_ID").Value) Then DadosCertificado.Cd_Id = CInt(.Fields("CD_ID").Value)
            End With
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
            If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
            Rst = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns False and shows a single generic message when Validacao.Validar reports any error;
    ''' per-field text is left to ValidarCampo. If validation itself throws, the error is logged and
    ''' True is still returned, so Gravar goes on to write.
    ''' </summary>
    Public Function ValidarDados(ByVal Obj As Object) As Boolean Implements ICertificadoSAT.ValidarDados
        Dim Resultado As Boolean = True

        Try
            'Verifica se exitem campos não Validados.
            If Validacao.Validar(Obj).Count > 0 Then
                Resultado = False
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Asks EquipamentoSAT for a new session number on each call and passes the activation code,
    ''' CNPJ and signature to the device. The result is the array the device layer returns, or
    ''' Nothing when an exception was logged.
    ''' </summary>
    Public Function AssociarAssinatura(ByVal CodigoAtivacao As String, ByVal CodigoEquipamento As Integer, ByVal CNPJValue As String, ByVal AssinaturaCNPJs As String) As String() Implements ICertificadoSAT.AssociarAssinatura
        Dim Retorno() As String = Nothing

        Try
            Retorno = Variaveis.EquipamentoSAT.AssociarAssinatura(Variaveis.EquipamentoSAT.GeraNumeroSessao, CodigoAtivacao, CNPJValue, AssinaturaCNPJs)

        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
        End Try

        Return Retorno
    End Function

    ''' <summary>
    ''' Returns the message of the first validation error whose MemberNames include Campo, or an
    ''' empty string when there is none. Property names are read from the AtivacaoSAT type, so Campo
    ''' yields a message only if it exactly matches a property name there (Equals is case-sensitive)
    ''' and some error names it.
    ''' </summary>
    Public Function ValidarCampo(ByVal Obj As Object, ByVal Campo As String) As String Implements ICertificadoSAT.ValidarCampo
        Dim Resultado As String = String.Empty

        Try
            Dim Erros = Validacao.Validar(Obj)
            If Erros.Count > 0 Then
                For Each pi As System.Reflection.PropertyInfo In GetType(AtivacaoSAT).GetProperties()
                    If pi.Name.Equals(Campo) AndAlso Not IsNothing(Erros.Where(Function(err) Enumerable.Contains(err.MemberNames, pi.Name.ToString)).FirstOrDefault) Then
                        Resultado = Erros.Where(Function(err) Enumerable.Contains(err.MemberNames, pi.Name.ToString)).FirstOrDefault.ErrorMessage
                    End If
                Next
            End If
        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
        End Try

        Return Resultado
    End Function

#End Region

#Region "Class Certificado"

    ''' <summary>
    ''' Runs the same dialog lookup as the outer Get_X509, but in its own instance.
    ''' Get_Certificado_SAT creates one per call and keeps only the certificate it returns.
    ''' </summary>
    Public Class Certificado
        Dim Certificado_Digital As New X509Certificate2
        Dim Descricao_Certificado As String

        ''' <summary>
        ''' Shows a single-selection dialog over the CurrentUser "MY" store, listing the
        ''' certificates whose key usage includes digital signature. Cancelling returns a reset,
        ''' empty certificate with Handle 0, which callers test for. Expiry only triggers a warning:
        ''' an expired certificate is still returned.
        ''' </summary>
        Public Function Get_X509() As X509Certificate2
            Try
                sProcessamento = "Aguarde... Buscando Certificado Digital."
                Dim orCert As New X509Store("MY", StoreLocation.CurrentUser)
                Dim Certificados As X509Certificate2Collection
                Dim Certificados_Validos As X509Certificate2Collection
                Dim Certificados_Selecionados As X509Certificate2Collection
                ' OpenExistingOnly fails instead of creating the store when it is missing. The
                ' Catch then returns the still-empty field.
                orCert.Open(OpenFlags.OpenExistingOnly)
                Certificados = orCert.Certificates
                Certificados_Validos = Certificados.Find(X509FindType.FindByTimeValid, DateTime.Now, False)
                Certificados_Selecionados = Certificados.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False)
                Certificados_Selecionados = X509Certificate2UI.SelectFromCollection(Certificados_Selecionados, "CERTIFICADO(S) DISPONÍVEL(IS)", "SELECIONE UM CERTIFICADO", X509SelectionFlag.SingleSelection)
                orCert.Close()
                sProcessamento = "Pronto."
                If Certificados_Selecionados.Count = 0 Then
                    Certificado_Digital.Reset()
                    Get_X509 = Certificado_Digital
                    Exit Function
                End If
                Certificado_Digital = Certificados_Selecionados.Item(0)
                Dim Dt_Atual As String = Format(DateTime.Now, "dd/MM/yyyy")
                ' NotAfter is rebuilt as a dd/MM/yyyy string, so both dates lose their time of day
                ' and DateDiff counts whole calendar days. For example, today being the 1st and
                ' NotAfter the 10th of the same month gives 9, which shows the under-30 warning.
                Dim Dt_Vencimento As String = Format(CDbl(Certificado_Digital.NotAfter.Day), "00") & "/" & Format(CDbl(Certificado_Digital.NotAfter.Month), "00") & "/" & Format(CDbl(Certificado_Digital.NotAfter.Year), "0000")
                ' The <= 0 test must come first, because negative counts would also satisfy < 30.
                ' Exactly 30 gets its own message, and 31 or more shows nothing.
                If DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) <= 0 Then
                    MsgBox("O CERTIFICADO DIGITAL ATUAL ENCONTRA-SE VENCIDO!" & Chr(13) & Chr(10) & "A LICENÇA DO CERTIFICADO DIGITAL DEVE SER RENOVADA COM O AGENTE AUTORIZADO." & Chr(13) & Chr(10) & "DATA VALIDADE DO CERTIFICADO: " & Dt_Vencimento & Chr(13) & Chr(10) & "DATA ATUAL: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ElseIf DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) < 30 Then
                    MsgBox("A VALIDADE DO CERTIFICADO DIGITAL EXPIRA EM MENOS DE 30 DIAS!" & Chr(13) & Chr(10) & "RENOVE A LICENÇA DO CERTIFICADO DIGITAL COM O AGENTE AUTORIZADO." & Chr(13) & Chr(10) & "DATA VALIDADE DO CERTIFICADO: " & Dt_Vencimento & Chr(13) & Chr(10) & "DATA ATUAL: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                ElseIf DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) = 30 Then
                    MsgBox("A VALIDADE DO CERTIFICADO DIGITAL EXPIRA EM 30 DIAS!" & Chr(13) & Chr(10) & "RENOVE A LICENÇA DO CERTIFICADO DIGITAL COM O AGENTE AUTORIZADO." & Chr(13) & Chr(10) & "DATA VALIDADE DO CERTIFICADO: " & Dt_Vencimento & Chr(13) & Chr(10) & "DATA ATUAL: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                End If

                Get_X509 = Certificado_Digital
            Catch e As Exception
                Get_X509 = Certificado_Digital
                Exit Function
            End Try
        End Function

    End Class

#End Region

#Region "Métodos do Equipamento SAT"

    ''' <summary>
    ''' Builds one item per TipoDeCertificado value. Id is the enum's integer, and Descricao is its
    ''' upper-cased description from ObterDescricao.
    ''' </summary>
    Public Shared Function CarregarCertificados() As List(Of CertificadosSAT)
        Dim Lista As New List(Of CertificadosSAT)
        Dim Item As New CertificadosSAT

        Try
            For Each valor In [Enum].GetValues(GetType(TipoDeCertificado))
                Item.Id = Convert.ToInt32(valor)
                Item.Descricao = ObterDescricao(CType(valor, TipoDeCertificado)).ToUpper
                Lista.Add(Item)
                ' A new instance is needed after each Add; reusing Item would leave the list
                ' holding one object several times, all showing the last value. On an exception
                ' the list built so far is returned.
                Item = New CertificadosSAT
            Next
        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)
        End Try

        Return Lista
    End Function

    ''' <summary>
    ''' Labels the first five positions of the device reply: session, SEFAZ return, message, message
    ''' code and CSR. Later positions are ignored. After formatting, the raw array is logged through
    ''' LogRetornoSAT.Gravar with this instance's Cd_Empresa and Cd_Filial and with
    ''' Variaveis.SessaoSAT.
    ''' </summary>
    Private Function RetornoMensagem(ByVal Metodo As String, ByVal Retorno() As String) As String
        Dim Indice As Integer = 0
        Dim Campos As New Text.StringBuilder

        Try
            Campos.AppendLine("Retorno: ")
            ' If Retorno is Nothing the loop throws, the error is logged, and only the "Retorno: "
            ' header comes back, with no LogRetornoSAT entry.
            For Each campo As String In Retorno
                ' Null or empty entries are skipped, but Indice still advances so each label stays
                ' tied to its position. For example, {"12", "", "Ok"} gives "Número da Sessão: 12"
                ' and then "Mensagem: Ok".
                If Not String.IsNullOrEmpty(campo) Then
                    Select Case Indice
                        Case 0 'Número da Sessão
                            Campos.AppendLine("Número da Sessão: " & campo)
                        Case 1 'Retorno da sessão SEFAZ
                            Campos.AppendLine("Retorno: " & campo)
                        Case 2 'Mensagem retornada pela sessão SEFAZ
                            Campos.AppendLine("Mensagem: " & campo)
                        Case 3 'Código da Mensagem retornada na Sessão SEFAZ
                            Campos.AppendLine("Código da Mensagem SEFAZ: " & campo)
                        Case 4 'CSR
                            Campos.AppendLine("CSR " & campo)
                    End Select
                End If
                Indice += 1
            Next

            LogRetornoSAT.Gravar(Cd_Empresa, Cd_Filial, Metodo, Variaveis.SessaoSAT, Retorno, Nothing)

        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(CertificadosSAT).Name, Nothing)
        End Try

        Return Campos.ToString
    End Function

    ''' <summary>Comunica o certificado de assinatura digital.</summary>
    ''' <returns>Retorna um texto com as seguintes informações: Número da Sessão, Retorno da Sessão SEFAZ, Mensagem retornada pela Sesão SEFAZ, Código da Mensagem retornada na Sesão SEFAZ e CSR</returns>
    Public Function EnviarCertificadoSAT() As String Implements ICertificadoSAT.EnviarCertificadoSAT
        Dim Retorno() As String
        Dim Resultado As String = String.Empty
        Dim SessaoSAT As Integer = 0

        Try
            SessaoSAT = Variaveis.EquipamentoSAT.GeraNumeroSessao
            ' The activation code comes from Variaveis.PDVSat, not from this object's Cd_Ativacao,
            ' while the certificate text is this object's Ds_Certificado. If an exception is
            ' logged, an empty string is returned.
            Retorno = Variaveis.EquipamentoSAT.ComunicarCertificadoICPBRASIL(SessaoSAT, Variaveis.PDVSat.Cd_Ativacao, Ds_Certificado)
            Resultado = RetornoMensagem(System.Reflection.MethodInfo.GetCurrentMethod.Name, Retorno)

        Catch ex As Exception
            Dim StackTrace As New StackTrace(True)
            StackTrace = New StackTrace(ex, True)
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & StackTrace.GetFrame(0).GetFileLineNumber.ToString, GetType(CertificadosSAT).Name, Nothing)
        End Try

        Return Resultado
    End Function

#End Region

#Region "Métodos de Certificado"

    ''' <summary>
    ''' Returns False when both the certificate service and the dialog yield no certificate. If
    ''' an exception is logged here, the result is False.
    ''' </summary>
    Public Function Get_Certificado_SAT() As Boolean
        Dim Resultado As Boolean = True

        Try
            ' Runs only while no certificate is held. Once a certificate with a non-zero handle is
            ' stored, later calls return True at once without asking again.
            If Certificado_Digital.Handle = 0 Then
                ' A null result from ObterUsoCentralCertificados counts as False and falls through
                ' to the selection dialog.
                If Variaveis.CentralCertificadosServico.ObterUsoCentralCertificados.GetValueOrDefault Then
                    Certificado_Digital = Variaveis.CentralCertificadosServico.ObterCertificadoParaAssinatura()
                Else
                    ' The dialog runs through a separate Certificado instance, so this instance's
                    ' Get_X509 is not involved; only the returned certificate is kept.
                    Dim CertificadoDigital As New Certificado
                    Certificado_Digital = CertificadoDigital.Get_X509
                End If

                ' A zero handle after either source means nothing was chosen, so the user is told
                ' and False is returned.
                If Certificado_Digital.Handle = 0 Then
                    Resultado = False
                    MsgBox("NENHUM CERTIFICADO DIGITAL SELECIONADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Function
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Resultado = False
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Uses the same dialog and expiry warnings as Certificado.Get_X509, but stores the choice in
    ''' this instance's Certificado_Digital, which a later Get_Certificado_SAT will keep.
    ''' </summary>
    Public Function Get_X509() As X509Certificate2
        Try
            sProcessamento = "Aguarde... Buscando Certificado Digital."
            Dim orCert As New X509Store("MY", StoreLocation.CurrentUser)
            Dim Certificados As X509Certificate2Collection
            Dim Certificados_Validos As X509Certificate2Collection
            Dim Certificados_Selecionados As X509Certificate2Collection
            orCert.Open(OpenFlags.OpenExistingOnly)
            Certificados = orCert.Certificates
            Certificados_Validos = Certificados.Find(X509FindType.FindByTimeValid, DateTime.Now, False)
            Certificados_Selecionados = Certificados.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False)
            Certificados_Selecionados = X509Certificate2UI.SelectFromCollection(Certificados_Selecionados, "CERTIFICADO(S) DISPONÍVEL(IS)", "SELECIONE UM CERTIFICADO", X509SelectionFlag.SingleSelection)
            orCert.Close()
            sProcessamento = "Pronto."
            If Certificados_Selecionados.Count = 0 Then
                ' Cancelling resets the shared field, which also clears any certificate this
                ' instance held before.
                Certificado_Digital.Reset()
                Get_X509 = Certificado_Digital
                Exit Function
            End If
            Certificado_Digital = Certificados_Selecionados.Item(0)
            Dim Dt_Atual As String = Format(DateTime.Now, "dd/MM/yyyy")
            Dim Dt_Vencimento As String = Format(CDbl(Certificado_Digital.NotAfter.Day), "00") & "/" & Format(CDbl(Certificado_Digital.NotAfter.Month), "00") & "/" & Format(CDbl(Certificado_Digital.NotAfter.Year), "0000")
            If DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) <= 0 Then
                MsgBox("O CERTIFICADO DIGITAL ATUAL ENCONTRA-SE VENCIDO!" & Chr(13) & Chr(10) & "A LICENÇA DO CERTIFICADO DIGITAL DEVE SER RENOVADA COM O AGENTE AUTORIZADO." & Chr(13) & Chr(10) & "DATA VALIDADE DO CERTIFICADO: " & Dt_Vencimento & Chr(13) & Chr(10) & "DATA ATUAL: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) < 30 Then
                MsgBox("A VALIDADE DO CERTIFICADO DIGITAL EXPIRA EM MENOS DE 30 DIAS!" & Chr(13) & Chr(10) & "RENOVE A LICENÇA DO CERTIFICADO DIGITAL COM O AGENTE AUTORIZADO." & Chr(13) & Chr(10) & "DATA VALIDADE DO CERTIFICADO: " & Dt_Vencimento & Chr(13) & Chr(10) & "DATA ATUAL: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) = 30 Then
                MsgBox("A VALIDADE DO CERTIFICADO DIGITAL EXPIRA EM 30 DIAS!" & Chr(13) & Chr(10) & "RENOVE A LICENÇA DO CERTIFICADO DIGITAL COM O AGENTE AUTORIZADO." & Chr(13) & Chr(10) & "DATA VALIDADE DO CERTIFICADO: " & Dt_Vencimento & Chr(13) & Chr(10) & "DATA ATUAL: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If

            Get_X509 = Certificado_Digital
        Catch e As Exception
            Get_X509 = Certificado_Digital
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Only a single space as the name opens the selection dialog. Any other value, including an
    ''' empty string, is matched against the subject distinguished name of the digital-signature
    ''' certificates without a dialog; such a name is what Busca_Nome_X509 returns. A cancel or no
    ''' match returns a reset certificate, and no expiry check is made here.
    ''' </summary>
    Public Function Busca_X509(ByVal Ds_Nome_Certificado As String) As X509Certificate2
        Dim Certificado As New X509Certificate2

        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Arquivo Digital X509."
            ' DoEvents lets the status text paint before the store is read and the dialog may
            ' block.
            Application.DoEvents()
            Dim orCert As New X509Store("MY", StoreLocation.CurrentUser)
            Dim Certificados As X509Certificate2Collection
            Dim Certificados_Validos As X509Certificate2Collection
            Dim Certificados_Selecionados As X509Certificate2Collection
            orCert.Open(OpenFlags.OpenExistingOnly)
            Certificados = New X509Certificate2Collection(orCert.Certificates)
            Certificados_Validos = New X509Certificate2Collection(Certificados.Find(X509FindType.FindByTimeValid, DateTime.Now, False))
            Certificados_Selecionados = New X509Certificate2Collection(Certificados.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False))

            If Ds_Nome_Certificado = " " Then
                Dim Cert_Colecao As New X509Certificate2Collection(X509Certificate2UI.SelectFromCollection(Certificados_Selecionados, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", X509SelectionFlag.SingleSelection))
                If Cert_Colecao.Count = 0 Then
                    Call Certificado.Reset()
                Else
                    Certificado = Cert_Colecao.Item(0)
                End If
            Else
                Dim Cert_Selecao As New X509Certificate2Collection(Certificados_Selecionados.Find(X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))
                If Cert_Selecao.Count = 0 Then
                    Call Certificado.Reset()
                Else
                    Certificado = Cert_Selecao.Item(0)
                End If
            End If
            orCert.Close()

            Busca_X509 = Certificado
        Catch e As Exception
            ' Errors return the certificate built so far, without logging.
            Busca_X509 = Certificado
        End Try
    End Function

    ''' <summary>
    ''' Lets the user pick a certificate and returns its subject distinguished name, or an empty
    ''' string on cancel. Unlike Get_X509, it takes today's date from the server
    ''' (Busca_DataHora_Servidor(1)) rather than the local clock, and it calls Loading_Fim before
    ''' the dialog opens.
    ''' </summary>
    Public Function Busca_Nome_X509(ByVal caminho As String) As String
        Dim Certificado As New X509Certificate2

        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Certificado Digital."
            Application.DoEvents()
            Call Loading_Fim()
            Dim orCert As New X509Store("MY", StoreLocation.CurrentUser)
            Dim Certificados As X509Certificate2Collection
            Dim Certificados_Validos As X509Certificate2Collection
            Dim Certificados_Selecionados As X509Certificate2Collection
            orCert.Open(OpenFlags.OpenExistingOnly)
            Certificados = orCert.Certificates
            Certificados_Validos = Certificados.Find(X509FindType.FindByTimeValid, DateTime.Now, False)
            Certificados_Selecionados = Certificados.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False)
            Certificados_Selecionados = X509Certificate2UI.SelectFromCollection(Certificados_Selecionados, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", X509SelectionFlag.SingleSelection)
            orCert.Close()
            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
            If Certificados_Selecionados.Count = 0 Then
                Call Certificado.Reset()
                Busca_Nome_X509 = ""
                Exit Function
            End If
            Certificado = Certificados_Selecionados.Item(0)
            ' Format$ keeps only the date part, so DateDiff counts whole days, and the same
            ' thresholds apply as in Get_X509.
            Dim Dt_Atual As String = Format$(Busca_DataHora_Servidor(1), "dd/MM/yyyy")
            Dim Dt_Vencimento As String = Format(CDbl(Certificado.NotAfter.Day), "00") & "/" & Format(CDbl(Certificado.NotAfter.Month), "00") & "/" & Format(CDbl(Certificado.NotAfter.Year), "0000")
            If DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) <= 0 Then
                MsgBox("O Certificado Digital Atual Encontra-se Vencido!" & Chr(13) & Chr(10) & "A Licença do Certificado Digital deve ser Renovada com o Agente Autorizado." & Chr(13) & Chr(10) & "Data Validade do Certificado: " & Dt_Vencimento & Chr(13) & Chr(10) & "Data Atual: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) < 30 Then
                MsgBox("A Validade do Certificado Digital Expira em Menos de 30 Dias!" & Chr(13) & Chr(10) & "Renove a Licença do Certificado Digital com o Agente Autorizado." & Chr(13) & Chr(10) & "Data Validade do Certificado: " & Dt_Vencimento & Chr(13) & Chr(10) & "Data Atual: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            ElseIf DateDiff(DateInterval.Day, CDate(Dt_Atual), CDate(Dt_Vencimento)) = 30 Then
                MsgBox("A Validade do Certificado Digital Expira em 30 Dias!" & Chr(13) & Chr(10) & "Renove a Licença do Certificado Digital com o Agente Autorizado." & Chr(13) & Chr(10) & "Data Validade do Certificado: " & Dt_Vencimento & Chr(13) & Chr(10) & "Data Atual: " & Dt_Atual, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            End If
            ' SubjectName.Name is the full distinguished name, the form that Busca_X509 searches
            ' by, not the common name alone.
            Busca_Nome_X509 = Certificado.SubjectName.Name
        Catch e As Exception
            ' On failure the error is logged and an empty string is returned, the same as when
            ' the user cancels.
            Call Trata_Erros(e.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)
            Busca_Nome_X509 = ""
        End Try
    End Function

#End Region

End Class
End Namespace
