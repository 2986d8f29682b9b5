Imports System.IO
Imports System.Xml.Serialization
Imports Mivorio.Empresarial.Design.ViewModels.Faturamento.TransacoesTEF

''' <summary>
''' SiTef function codes that the PDV starts: a card payment, or the administrative (supervisor)
''' menu, whose slips go into a management report.
''' </summary>
Public Enum pdv_Transacao_Atual
    Pagamento = 0
    Supervisor = 110
End Enum

''' <summary>
''' Dedicated TEF through CliSiTef (the Sitef module). It starts a payment or the administrative
''' menu, answers the SiTef dialogue with frm_TEF_Dedicado (messages, yes/no, key press),
''' frm_TEF_Dedicado_Informar_Dados (typed data) and frm_TEF_Selecionar_Opcao (menus), keeps each
''' approved payment in Pagamentos_TEF with its slips in Sitef\N.tef and Sitef\N_Segundo.tef, and
''' confirms or undoes the transactions once the printer class has printed the slips
''' (Confirma_Cancela_Transacao_TEF). The object is saved to Sitef\Transacoes.xml after each
''' approval, so that Recuperar_Transacoes can finish it after a restart.
''' </summary>
Public Class TEF_Dedicado

    Public Class Pagamentos
        Public Ds_Forma_Pagamento As String = String.Empty
        Public Vl_Pagamento As String = String.Empty
        Public Nr_NSU As String = String.Empty
        ' Installments of the card payment; one unless the payment says otherwise.
        Public Nr_Parcelas As String = "1"
    End Class

    ' CliSiTef: 10000 asks for the next ContinuaFuncaoSiTefInterativo call.
    Private Const Continua_Funcao As Integer = 10000

    Private ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal

    Public Cd_PDV As Integer
    Public X_Consultou_PDV As Boolean
    Public Funcao As Integer
    Public Valor As String = "0"
    Public Valor_Total_Cupom As String = "0"
    Public Cupom_Fiscal As String = String.Empty
    Public Data_Fiscal As String = String.Empty
    Public Horario As String = String.Empty
    Public Operador As String = String.Empty
    Public Ds_Forma_Pagamento As String = String.Empty
    Public Cod_Forma_Pagamento As String = String.Empty
    Public X_Recebimento_Nao_Fiscal As Boolean
    Public X_Transacao_Efetivada As Boolean
    Public X_Pendente_Confirmacao As Boolean
    Public X_Iniciou_Pagamento As Boolean
    Public X_Cancelamento As Boolean
    Public Vl_Cancelamento As String = "0"
    Public Texto_Imprimir As String = String.Empty
    Public Cod_Retorno_Sitef As Integer
    Public Pagamentos_TEF As New List(Of Pagamentos)

    ' State of the running dialogue, read by the TEF forms.
    <XmlIgnore> Public X_Aguardar As Boolean
    <XmlIgnore> Public X_Continua As Integer
    <XmlIgnore> Public ProximoComando As Integer
    <XmlIgnore> Public TipoCampo As Integer
    <XmlIgnore> Public TipoTef As Mivorio.Empresarial.Entities.Faturamento.Enumeradores.TipoTef
    <XmlIgnore> Public TransacaoTefViewModel As New TransacaoTefViewModel

    Private Tamanho_Minimo As Integer
    Private Tamanho_Maximo As Integer
    Private Nr_NSU As String = String.Empty
    Private Via_Cliente As String = String.Empty
    Private Via_Estabelecimento As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal)
        ImpressoraECF = _ImpressoraECF
    End Sub

    Public Sub New(ByVal _ImpressoraECF As Pririro.Fiscal.ECF.ImpressoraFiscal, ByVal _Cd_PDV As Integer, ByVal _X_Consultou_PDV As Boolean)
        ImpressoraECF = _ImpressoraECF
        Cd_PDV = _Cd_PDV
        X_Consultou_PDV = _X_Consultou_PDV
    End Sub

    Public ReadOnly Property Get_Tamanho_Minimo As Integer
        Get
            Return Tamanho_Minimo
        End Get
    End Property

    Public ReadOnly Property Get_Tamanho_Maximo As Integer
        Get
            Return Tamanho_Maximo
        End Get
    End Property

    ''' <summary>
    ''' Sum of the approved card payments of this receipt ("1.234,50" style amounts).
    ''' </summary>
    Public ReadOnly Property Valor_Somado_TEF As Double
        Get
            Return Pagamentos_TEF.Sum(Function(P) Val(Replace(Replace(P.Vl_Pagamento, ".", ""), ",", ".")))
        End Get
    End Property

    ''' <summary>
    ''' Points CliSiTef at the SiTef server, store and terminal of this PDV.
    ''' </summary>
    Public Function Configura() As Boolean

        Try

            iRetorno_SITEF = ConfiguraIntSiTefInterativoEx(Ds_Endereco_IP, Ds_Codigo_Loja_SITEF, Ds_Numero_Terminal_SITEF, Ds_Configura_Resultado_SITEF, "")
            If iRetorno_SITEF = 0 Then Return True

            MsgBox("Não foi possível configurar o TEF (SiTef). Código de retorno: " & iRetorno_SITEF & ".", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "TEF_Dedicado", Nothing)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Card payment of Valor for the receipt. An approved payment is added to Pagamentos_TEF,
    ''' its slips written and the object saved, pending confirmation.
    ''' </summary>
    Public Sub Efetua_Pagamento_TEF()

        X_Iniciou_Pagamento = True
        X_Transacao_Efetivada = False
        Texto_Imprimir = String.Empty
        Nr_NSU = String.Empty

        Cod_Retorno_Sitef = Executar_Funcao(Funcao, Valor)

        If Cod_Retorno_Sitef = 0 Then

            Pagamentos_TEF.Add(New Pagamentos With {.Ds_Forma_Pagamento = Ds_Forma_Pagamento, .Vl_Pagamento = Valor, .Nr_NSU = Nr_NSU})
            Gravar_Comprovante(Pagamentos_TEF.Count - 1)
            X_Transacao_Efetivada = True
            Gravar_Transacoes(Me)

        End If

    End Sub

    ''' <summary>
    ''' The SiTef administrative menu (reprints, cancellations, reports). Its slips print in a
    ''' management report.
    ''' </summary>
    Public Sub Administrativo_SITEF()

        Funcao = pdv_Transacao_Atual.Supervisor
        Texto_Imprimir = String.Empty
        X_Cancelamento = False

        Cod_Retorno_Sitef = Executar_Funcao(Funcao, "")

        If Cod_Retorno_Sitef = 0 Then

            X_Transacao_Efetivada = True
            If Trim(Texto_Imprimir) <> "" Then Gravar_Comprovante(0)
            Gravar_Transacoes(Me)

        End If

    End Sub

    ''' <summary>
    ''' 1 confirms the transactions of this receipt at SiTef, 0 undoes them. The slips and the saved
    ''' object are removed either way.
    ''' </summary>
    Public Sub Confirma_Cancela_Transacao_TEF(ByVal Confirma As Integer)

        Try

            FinalizaTransacaoSiTefInterativo(Confirma, Cupom_Fiscal, Data_Fiscal, Horario)

            If Confirma <> 1 Then X_Transacao_Efetivada = False

            Dim Pasta As String = My.Application.Info.DirectoryPath & "\Sitef\"
            If Directory.Exists(Pasta) Then
                For Each Arquivo As String In Directory.GetFiles(Pasta, "*.tef")
                    File.Delete(Arquivo)
                Next
                If File.Exists(Pasta & "Transacoes.xml") Then File.Delete(Pasta & "Transacoes.xml")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "TEF_Dedicado", Nothing)
        End Try

    End Sub

    Public Function Get_Quantidade_TEF_Pendentes() As Integer
        Return ObtemQuantidadeTransacoesPendentes(Data_Fiscal, Cupom_Fiscal)
    End Function

    ''' <summary>
    ''' Keeps the operator from typing into the sale while the slips print.
    ''' </summary>
    Public Sub Bloquear_Teclado(ByVal Travar As Boolean)
        frm_Principal.Enabled = Not Travar
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Asks the customer's CPF/CNPJ while the pin pad shows the request. Returns the digits, or a
    ''' text with "Erro" when there is no pin pad or nothing was given.
    ''' </summary>
    Public Function SolicitaCPF_SITEF(ByVal X_Obrigatorio As Boolean) As String

        Try

            If VerificaPresencaPinPad() <> 1 Then Return "Erro: PinPad não encontrado."

            EscreveMensagemPermanentePinPad("INFORME O CPF/CNPJ")
            Tamanho_Minimo = If(X_Obrigatorio, 11, 0)
            Tamanho_Maximo = 14
            TipoCampo = 0

            Dim Documento As String = Ler_Dado("CPF/CNPJ do Cliente:")
            EscreveMensagemPermanentePinPad("")

            Documento = System.Text.RegularExpressions.Regex.Replace(Documento, "[^0-9]", String.Empty)
            If Documento = "" Then Return "Erro: CPF/CNPJ não informado."
            Return Documento

        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Runs one SiTef function to its end and returns CliSiTef's result (0 is approved).
    ''' </summary>
    Private Function Executar_Funcao(ByVal Cd_Funcao As Integer, ByVal Vl_Transacao As String) As Integer

        Try

            X_Continua = 0
            Via_Cliente = String.Empty
            Via_Estabelecimento = String.Empty
            Dim Retorno As Integer = IniciaFuncaoSiTefInterativo(Cd_Funcao, Vl_Transacao, Cupom_Fiscal, Data_Fiscal, Horario, Operador, "")
            Dim Buffer As String = Space(20000)
            Dim Continua As Integer = 0

            ' Each call hands SiTef the answer to the previous command (Buffer, Continua) and
            ' fetches the next one.
            Do While Retorno = Continua_Funcao

                Retorno = ContinuaFuncaoSiTefInterativo(ProximoComando, TipoCampo, Tamanho_Minimo, Tamanho_Maximo, Buffer, Buffer.Length, Continua)
                If Retorno <> Continua_Funcao Then Exit Do

                Dim Texto As String = Buffer.Split(Chr(0))(0).TrimEnd()
                Dim Resposta As String = ""
                Continua = 0

                Select Case ProximoComando

                    Case 0 ' valor devolvido pelo SiTef
                        Select Case TipoCampo
                            Case 121 : Via_Cliente = Texto : Texto_Imprimir &= Texto & vbNewLine
                            Case 122 : Via_Estabelecimento = Texto : Texto_Imprimir &= Texto & vbNewLine
                            Case 133 : Nr_NSU = Texto
                            Case 146 : X_Cancelamento = True : Vl_Cancelamento = Texto
                        End Select

                    Case 1 : frm_TEF_Dedicado.lbl_Informacoes_Operador.Text = Texto
                    Case 2 : frm_TEF_Dedicado.lbl_Informacoes_Cliente.Text = Texto
                    Case 3
                        frm_TEF_Dedicado.lbl_Informacoes_Operador.Text = Texto
                        frm_TEF_Dedicado.lbl_Informacoes_Cliente.Text = Texto
                    Case 4, 15 : frm_TEF_Dedicado.lbl_Informacao.Text = Texto
                    Case 11 : frm_TEF_Dedicado.lbl_Informacoes_Operador.Text = ""
                    Case 12 : frm_TEF_Dedicado.lbl_Informacoes_Cliente.Text = ""
                    Case 13
                        frm_TEF_Dedicado.lbl_Informacoes_Operador.Text = ""
                        frm_TEF_Dedicado.lbl_Informacoes_Cliente.Text = ""
                    Case 14, 16 : frm_TEF_Dedicado.lbl_Informacao.Text = ""

                    Case 20 ' pergunta sim/não: "0" sim, "1" não
                        Ds_Retorno_SITEF = "1"
                        Continua = Aguardar_Resposta(Texto, True)
                        Resposta = Ds_Retorno_SITEF

                    Case 21 ' menu "código:descrição;..."
                        Ds_Retorno_SITEF = Texto
                        Dim Menu As New frm_TEF_Selecionar_Opcao
                        Menu.Show()
                        Continua = Aguardar_Formulario(Menu)
                        Resposta = Ds_Retorno_SITEF

                    Case 22 ' mensagem até o operador confirmar
                        Continua = Aguardar_Resposta(Texto, False)

                    Case 23 ' o SiTef pergunta se o operador interrompeu
                        Application.DoEvents()
                        Continua = X_Continua

                    Case 29 To 35, 38, 41, 42 ' dado a digitar
                        Resposta = Ler_Dado(Texto)
                        Continua = X_Continua
                        If TipoCampo = 146 AndAlso Continua = 0 Then X_Cancelamento = True : Vl_Cancelamento = Resposta

                End Select

                X_Continua = 0
                Buffer = Left(Resposta & Chr(0) & Space(20000), 20000)

            Loop

            If Retorno <> 0 Then
                MsgBox("Transação TEF não efetuada. Código de retorno SiTef: " & Retorno & ".", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
            End If

            Return Retorno

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "TEF_Dedicado", Nothing)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Shows Texto on frm_TEF_Dedicado with Sim/Não (or Ok) and waits for the operator. Returns
    ''' the X_Continua the operator left (-1 when Escape was pressed).
    ''' </summary>
    Private Function Aguardar_Resposta(ByVal Texto As String, ByVal X_Sim_Nao As Boolean) As Integer

        With frm_TEF_Dedicado
            .lbl_Informacao.Text = Texto
            .btn_Sim.Visible = X_Sim_Nao
            .btn_Nao.Visible = X_Sim_Nao
            .btn_Ok.Visible = Not X_Sim_Nao
            X_Aguardar = True
            Do While X_Aguardar AndAlso X_Continua = 0
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
            .btn_Sim.Visible = False
            .btn_Nao.Visible = False
            .btn_Ok.Visible = False
        End With

        Return X_Continua

    End Function

    ''' <summary>
    ''' Asks the operator for the data SiTef wants (Texto is the prompt) and returns what was typed.
    ''' </summary>
    Private Function Ler_Dado(ByVal Texto As String) As String

        Ds_Retorno_SITEF = ""
        Dim Dados As New frm_TEF_Dedicado_Informar_Dados
        Dados.lbl_Informacao.Text = Texto
        Dados.Show()
        Aguardar_Formulario(Dados)
        Return Ds_Retorno_SITEF

    End Function

    ''' <summary>
    ''' Waits until the form accepts a value (it disposes itself) or the operator presses Escape.
    ''' </summary>
    Private Function Aguardar_Formulario(ByVal Formulario As Form) As Integer

        Do While Not Formulario.IsDisposed AndAlso X_Continua = 0
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        If Not Formulario.IsDisposed Then Formulario.Dispose()

        Return X_Continua

    End Function

    ''' <summary>
    ''' Writes the slips of payment Indice for the printer classes: Sitef\N.tef (customer copy, or
    ''' the only one) and Sitef\N_Segundo.tef (store copy).
    ''' </summary>
    Private Sub Gravar_Comprovante(ByVal Indice As Integer)

        Dim Pasta As String = My.Application.Info.DirectoryPath & "\Sitef\"
        If Not Directory.Exists(Pasta) Then Directory.CreateDirectory(Pasta)

        If Via_Cliente <> "" AndAlso Via_Estabelecimento <> "" Then
            File.WriteAllText(Pasta & Indice & ".tef", Via_Cliente)
            File.WriteAllText(Pasta & Indice & "_Segundo.tef", Via_Estabelecimento)
        Else
            File.WriteAllText(Pasta & Indice & ".tef", Texto_Imprimir)
        End If

    End Sub

End Class
