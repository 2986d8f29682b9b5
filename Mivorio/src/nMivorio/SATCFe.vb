' Lists the SAT devices the program supports, exposes their codes and display names for selection
' lists, and drives a device through its native library. A caller gets a driver from SAT.Factory,
' takes a fresh number from GeraNumeroSessao for each call, and passes it to one of the device
' functions. Each of those functions goes through Responder, which reads the library's ANSI reply,
' optionally appends it to a log, and splits it into fields. Every SAT instance shares the random
' generator and the queue of recent session numbers. ObterNumeroDocumento reads the CF-e XML file
' the device returned.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace nMivorio.SATCFe

    ''' <summary>The SAT devices the program can drive; the value is the code kept in the activation data.</summary>
    Public Enum ListaDeEquipamentos As Byte
        ''' <summary>
        ''' The number in each Equipamento attribute matches the member's value. EquipamentosSAT
        ''' sorts by the attribute's Id, not by the enum value, so a new member should keep the two
        ''' equal or the list order will drift from the codes.
        ''' </summary>
        <Equipamento(0, "0 - EMULADOR S@T SEFAZ")> Emulador = 0
        <Equipamento(1, "1 - BEMATECH - RB-1000 FI")> Bematech = 1
        <Equipamento(2, "2 - ELGIN - LINKER S@T")> ElginLinker = 2
        <Equipamento(3, "3 - SWEDA - SS-1000")> Sweda = 3
        <Equipamento(4, "4 - TANCA - TS-1000")> Tanca = 4
        <Equipamento(5, "5 - DIMEP - D-SAT")> Dimep = 5
        <Equipamento(6, "6 - CONTROL ID - SAT iD")> ControlId = 6
        <Equipamento(7, "7 - EPSON - SAT A10")> Epson = 7
    End Enum

    ''' <summary>Code and display name of a SAT device.</summary>
    <AttributeUsage(AttributeTargets.Field)>
    Public Class EquipamentoAttribute
        Inherits Attribute

        Public Sub New(ByVal id As Integer, ByVal equipamento As String)
            Me.Id = id
            Me.Equipamento = equipamento
        End Sub

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Equipamento As String

        ''' <summary>
        ''' Returning the display name means a list bound to these attributes shows text such as "2
        ''' - ELGIN - LINKER S@T" with no DisplayMember set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Equipamento
        End Function
    End Class

    ''' <summary>The devices of ListaDeEquipamentos, in code order, for the selection lists.</summary>
    Public Class EquipamentosSAT
        Public ReadOnly Property Implementados As List(Of EquipamentoAttribute)
            Get
                ' Public Static fields of an enum are exactly its members, because the hidden
                ' value__ field is an instance field. Members without an EquipamentoAttribute are
                ' dropped. The reflection runs again and builds a new list on every read of the
                ' property.
                Return GetType(ListaDeEquipamentos).GetFields(BindingFlags.Public Or BindingFlags.Static).
                    Select(Function(f) f.GetCustomAttribute(Of EquipamentoAttribute)()).
                    Where(Function(a) a IsNot Nothing).OrderBy(Function(a) a.Id).ToList()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The functions of a SAT device (the SEFAZ specification). Each returns the device's reply
    ''' split at "|": session number, return code, message, and the fields of each function.
    ''' </summary>
    Public Interface ISAT
        Function GeraNumeroSessao() As Integer
        Function AtivarSAT(numeroSessao As Integer, subComando As Integer, codigoDeAtivacao As String, cnpj As String, cUF As Integer) As String()
        Function ComunicarCertificadoICPBRASIL(numeroSessao As Integer, codigoDeAtivacao As String, certificado As String) As String()
        Function EnviarDadosVenda(numeroSessao As Integer, codigoDeAtivacao As String, dadosVenda As String) As String()
        Function CancelarUltimaVenda(numeroSessao As Integer, codigoDeAtivacao As String, chave As String, dadosCancelamento As String) As String()
        Function ConsultarSAT(numeroSessao As Integer) As String()
        Function TesteFimAFim(numeroSessao As Integer, codigoDeAtivacao As String, dadosVenda As String) As String()
        Function ConsultarStatusOperacional(numeroSessao As Integer, codigoDeAtivacao As String) As String()
        Function ConsultarNumeroSessao(numeroSessao As Integer, codigoDeAtivacao As String, cNumeroDeSessao As Integer) As String()
        Function ConfigurarInterfaceDeRede(numeroSessao As Integer, codigoDeAtivacao As String, dadosConfiguracao As String) As String()
        Function AssociarAssinatura(numeroSessao As Integer, codigoDeAtivacao As String, cnpjValue As String, assinaturaCNPJs As String) As String()
        Function AtualizarSoftwareSAT(numeroSessao As Integer, codigoDeAtivacao As String) As String()
        Function BloquearSAT(numeroSessao As Integer, codigoDeAtivacao As String) As String()
        Function DesbloquearSAT(numeroSessao As Integer, codigoDeAtivacao As String) As String()
        Function TrocarCodigoDeAtivacao(numeroSessao As Integer, codigoDeAtivacao As String, opcao As Integer, novoCodigo As String, confNovoCodigo As String) As String()
        ''' <summary>
        ''' This takes the path of the XML file written from the device's reply, not the reply text.
        ''' It returns Nothing instead of throwing when the file or the number is absent.
        ''' </summary>
        Function ObterNumeroDocumento(arquivoRetorno As String) As Integer?
    End Interface

    ''' <summary>
    ''' Drives a SAT device through the manufacturer's library, installed beside the program as
    ''' dllsat.dll.
    ''' </summary>
    Public Class SAT
        Implements ISAT

        ''' <summary>
        ''' Declare Ansi sends the strings as ANSI. Each function returns a pointer to a text buffer
        ''' that Responder reads with PtrToStringAnsi; nothing in this class frees that buffer.
        ''' </summary>
        Private Declare Ansi Function SAT_AtivarSAT Lib "dllsat.dll" Alias "AtivarSAT" (numeroSessao As Integer, subComando As Integer, codigoDeAtivacao As String, CNPJ As String, cUF As Integer) As IntPtr
        Private Declare Ansi Function SAT_ComunicarCertificadoICPBRASIL Lib "dllsat.dll" Alias "ComunicarCertificadoICPBRASIL" (numeroSessao As Integer, codigoDeAtivacao As String, certificado As String) As IntPtr
        Private Declare Ansi Function SAT_EnviarDadosVenda Lib "dllsat.dll" Alias "EnviarDadosVenda" (numeroSessao As Integer, codigoDeAtivacao As String, dadosVenda As String) As IntPtr
        Private Declare Ansi Function SAT_CancelarUltimaVenda Lib "dllsat.dll" Alias "CancelarUltimaVenda" (numeroSessao As Integer, codigoDeAtivacao As String, chave As String, dadosCancelamento As String) As IntPtr
        Private Declare Ansi Function SAT_ConsultarSAT Lib "dllsat.dll" Alias "ConsultarSAT" (numeroSessao As Integer) As IntPtr
        Private Declare Ansi Function SAT_TesteFimAFim Lib "dllsat.dll" Alias "TesteFimAFim" (numeroSessao As Integer, codigoDeAtivacao As String, dadosVenda As String) As IntPtr
        Private Declare Ansi Function SAT_ConsultarStatusOperacional Lib "dllsat.dll" Alias "ConsultarStatusOperacional" (numeroSessao As Integer, codigoDeAtivacao As String) As IntPtr
        Private Declare Ansi Function SAT_ConsultarNumeroSessao Lib "dllsat.dll" Alias "ConsultarNumeroSessao" (numeroSessao As Integer, codigoDeAtivacao As String, cNumeroDeSessao As Integer) As IntPtr
        Private Declare Ansi Function SAT_ConfigurarInterfaceDeRede Lib "dllsat.dll" Alias "ConfigurarInterfaceDeRede" (numeroSessao As Integer, codigoDeAtivacao As String, dadosConfiguracao As String) As IntPtr
        Private Declare Ansi Function SAT_AssociarAssinatura Lib "dllsat.dll" Alias "AssociarAssinatura" (numeroSessao As Integer, codigoDeAtivacao As String, CNPJvalue As String, assinaturaCNPJs As String) As IntPtr
        Private Declare Ansi Function SAT_AtualizarSoftwareSAT Lib "dllsat.dll" Alias "AtualizarSoftwareSAT" (numeroSessao As Integer, codigoDeAtivacao As String) As IntPtr
        Private Declare Ansi Function SAT_BloquearSAT Lib "dllsat.dll" Alias "BloquearSAT" (numeroSessao As Integer, codigoDeAtivacao As String) As IntPtr
        Private Declare Ansi Function SAT_DesbloquearSAT Lib "dllsat.dll" Alias "DesbloquearSAT" (numeroSessao As Integer, codigoDeAtivacao As String) As IntPtr
        Private Declare Ansi Function SAT_TrocarCodigoDeAtivacao Lib "dllsat.dll" Alias "TrocarCodigoDeAtivacao" (numeroSessao As Integer, codigoDeAtivacao As String, opcao As Integer, novoCodigo As String, confNovoCodigo As String) As IntPtr

        ''' <summary>
        ''' Both fields are Shared, so every driver instance draws from one generator and one
        ''' history. GeraNumeroSessao locks on the queue, which guards both fields, because Random
        ''' is not thread-safe.
        ''' </summary>
        Private Shared ReadOnly _aleatorio As New Random()
        ''' <summary>
        ''' Holds the most recent session numbers, oldest first, and never more than 100.
        ''' </summary>
        Private Shared ReadOnly _sessoesUsadas As New Queue(Of Integer)

        Public ReadOnly Property Equipamento As ListaDeEquipamentos
        Public ReadOnly Property GravarLog As Boolean

        ''' <summary>
        ''' The constructor is private, so instances come only from Factory, which checks the device
        ''' code first.
        ''' </summary>
        Private Sub New(ByVal equipamento As ListaDeEquipamentos, ByVal gravarLog As Boolean)
            Me.Equipamento = equipamento
            Me.GravarLog = gravarLog
        End Sub

        ''' <summary>The driver of the chosen device; with gravarLog every call and reply goes to SAT\sat.log.</summary>
        Public Shared Function Factory(ByVal equipamento As ListaDeEquipamentos, ByVal gravarLog As Boolean) As ISAT
            ' An out-of-range code cast into the enum, such as CType(9, ListaDeEquipamentos), is
            ' rejected here with the number in the message. Without this check it would only show
            ' up later, in the log.
            If Not [Enum].IsDefined(GetType(ListaDeEquipamentos), equipamento) Then
                Throw New ArgumentException("Equipamento SAT não implementado: " & CInt(equipamento))
            End If
            Return New SAT(equipamento, gravarLog)
        End Function

        ''' <summary>A six-digit session number not used in the last 100 calls, as the specification asks.</summary>
        Public Function GeraNumeroSessao() As Integer Implements ISAT.GeraNumeroSessao
            SyncLock _sessoesUsadas
                Dim numero As Integer
                Do
                    ' The upper bound of Random.Next is exclusive, so the range is 100000 to
                    ' 999999 and the number always has six digits.
                    numero = _aleatorio.Next(100000, 1000000)
                Loop While _sessoesUsadas.Contains(numero)
                _sessoesUsadas.Enqueue(numero)
                ' After the 101st number is queued, the oldest is removed. A number can therefore
                ' come back once 100 newer ones have been issued.
                If _sessoesUsadas.Count > 100 Then _sessoesUsadas.Dequeue()
                Return numero
            End SyncLock
        End Function

        ''' <summary>
        ''' Every device function passes through here, so logging and splitting behave the same for
        ''' all of them. The chamada delegate performs the native call itself, so the call happens
        ''' inside this method.
        ''' </summary>
        Private Function Responder(ByVal funcao As String, ByVal chamada As Func(Of IntPtr)) As String()
            ' PtrToStringAnsi returns Nothing for a null pointer. The next line turns that into an
            ' empty string so Split still works.
            Dim resposta = Marshal.PtrToStringAnsi(chamada())
            ' An empty reply splits into a one-element array holding "", so callers always receive
            ' at least one element.
            If resposta Is Nothing Then resposta = ""
            If GravarLog Then
                Dim pasta = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SAT")
                ' CreateDirectory does nothing if the folder already exists. It is needed because
                ' AppendAllText does not create missing folders.
                Directory.CreateDirectory(pasta)
                ' Each log line holds the current time, the device's enum name (for example
                ' ElginLinker), the function name and the raw reply before it is split. The file
                ' is opened and closed on every call.
                File.AppendAllText(Path.Combine(pasta, "sat.log"), String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}: {3}{4}", Now, Equipamento, funcao, resposta, Environment.NewLine))
            End If
            ' The split keeps empty fields. For example, "123456||texto" gives three elements, the
            ' middle one empty, so field positions stay fixed.
            Return resposta.Split("|"c)
        End Function

        Public Function AtivarSAT(numeroSessao As Integer, subComando As Integer, codigoDeAtivacao As String, cnpj As String, cUF As Integer) As String() Implements ISAT.AtivarSAT
            ' The lambda captures the arguments and does not call the library until Responder
            ' invokes it. All the functions below follow this same pattern.
            Return Responder("AtivarSAT", Function() SAT_AtivarSAT(numeroSessao, subComando, codigoDeAtivacao, cnpj, cUF))
        End Function

        Public Function ComunicarCertificadoICPBRASIL(numeroSessao As Integer, codigoDeAtivacao As String, certificado As String) As String() Implements ISAT.ComunicarCertificadoICPBRASIL
            Return Responder("ComunicarCertificadoICPBRASIL", Function() SAT_ComunicarCertificadoICPBRASIL(numeroSessao, codigoDeAtivacao, certificado))
        End Function

        Public Function EnviarDadosVenda(numeroSessao As Integer, codigoDeAtivacao As String, dadosVenda As String) As String() Implements ISAT.EnviarDadosVenda
            Return Responder("EnviarDadosVenda", Function() SAT_EnviarDadosVenda(numeroSessao, codigoDeAtivacao, dadosVenda))
        End Function

        Public Function CancelarUltimaVenda(numeroSessao As Integer, codigoDeAtivacao As String, chave As String, dadosCancelamento As String) As String() Implements ISAT.CancelarUltimaVenda
            Return Responder("CancelarUltimaVenda", Function() SAT_CancelarUltimaVenda(numeroSessao, codigoDeAtivacao, chave, dadosCancelamento))
        End Function

        Public Function ConsultarSAT(numeroSessao As Integer) As String() Implements ISAT.ConsultarSAT
            Return Responder("ConsultarSAT", Function() SAT_ConsultarSAT(numeroSessao))
        End Function

        Public Function TesteFimAFim(numeroSessao As Integer, codigoDeAtivacao As String, dadosVenda As String) As String() Implements ISAT.TesteFimAFim
            Return Responder("TesteFimAFim", Function() SAT_TesteFimAFim(numeroSessao, codigoDeAtivacao, dadosVenda))
        End Function

        Public Function ConsultarStatusOperacional(numeroSessao As Integer, codigoDeAtivacao As String) As String() Implements ISAT.ConsultarStatusOperacional
            Return Responder("ConsultarStatusOperacional", Function() SAT_ConsultarStatusOperacional(numeroSessao, codigoDeAtivacao))
        End Function

        Public Function ConsultarNumeroSessao(numeroSessao As Integer, codigoDeAtivacao As String, cNumeroDeSessao As Integer) As String() Implements ISAT.ConsultarNumeroSessao
            Return Responder("ConsultarNumeroSessao", Function() SAT_ConsultarNumeroSessao(numeroSessao, codigoDeAtivacao, cNumeroDeSessao))
        End Function

        Public Function ConfigurarInterfaceDeRede(numeroSessao As Integer, codigoDeAtivacao As String, dadosConfiguracao As String) As String() Implements ISAT.ConfigurarInterfaceDeRede
            Return Responder("ConfigurarInterfaceDeRede", Function() SAT_ConfigurarInterfaceDeRede(numeroSessao, codigoDeAtivacao, dadosConfiguracao))
        End Function

        Public Function AssociarAssinatura(numeroSessao As Integer, codigoDeAtivacao As String, cnpjValue As String, assinaturaCNPJs As String) As String() Implements ISAT.AssociarAssinatura
            Return Responder("AssociarAssinatura", Function() SAT_AssociarAssinatura(numeroSessao, codigoDeAtivacao, cnpjValue, assinaturaCNPJs))
        End Function

        Public Function AtualizarSoftwareSAT(numeroSessao As Integer, codigoDeAtivacao As String) As String() Implements ISAT.AtualizarSoftwareSAT
            Return Responder("AtualizarSoftwareSAT", Function() SAT_AtualizarSoftwareSAT(numeroSessao, codigoDeAtivacao))
        End Function

        Public Function BloquearSAT(numeroSessao As Integer, codigoDeAtivacao As String) As String() Implements ISAT.BloquearSAT
            Return Responder("BloquearSAT", Function() SAT_BloquearSAT(numeroSessao, codigoDeAtivacao))
        End Function

        Public Function DesbloquearSAT(numeroSessao As Integer, codigoDeAtivacao As String) As String() Implements ISAT.DesbloquearSAT
            Return Responder("DesbloquearSAT", Function() SAT_DesbloquearSAT(numeroSessao, codigoDeAtivacao))
        End Function

        Public Function TrocarCodigoDeAtivacao(numeroSessao As Integer, codigoDeAtivacao As String, opcao As Integer, novoCodigo As String, confNovoCodigo As String) As String() Implements ISAT.TrocarCodigoDeAtivacao
            Return Responder("TrocarCodigoDeAtivacao", Function() SAT_TrocarCodigoDeAtivacao(numeroSessao, codigoDeAtivacao, opcao, novoCodigo, confNovoCodigo))
        End Function

        ''' <summary>The CF-e number (ide/nCFe) of a CF-e XML returned by the device, or Nothing when it holds none.</summary>
        Public Function ObterNumeroDocumento(arquivoRetorno As String) As Integer? Implements ISAT.ObterNumeroDocumento
            ' A missing file gives Nothing, but a file that is present and not valid XML makes
            ' XDocument.Load throw.
            If Not File.Exists(arquivoRetorno) Then Return Nothing
            ' Comparing LocalName ignores the XML namespace, so nCFe is found whether or not the
            ' CF-e declares one. The first match in document order is used.
            Dim numero = XDocument.Load(arquivoRetorno).Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "nCFe")
            Dim valor As Integer
            ' An empty or non-numeric nCFe gives Nothing. Leading zeros are accepted, so "000123"
            ' gives 123.
            If numero Is Nothing OrElse Not Integer.TryParse(numero.Value, valor) Then Return Nothing
            Return valor
        End Function

    End Class

End Namespace

Namespace nMivorio.SATCFe.Enums

    ''' <summary>The certificate a SAT device is told to use (ComunicarCertificadoICPBRASIL).</summary>
    Public Enum TipoDeCertificado
        ''' <summary>
        ''' The Description attribute carries the display text. Numbering starts at 1, so a default
        ''' (zero) TipoDeCertificado matches neither member.
        ''' </summary>
        <ComponentModel.Description("AC-SAT/SEFAZ")> AcSatSefaz = 1
        <ComponentModel.Description("ICP-Brasil")> IcpBrasil = 2
    End Enum

End Namespace
