' Reads a weight from a serial scale and wraps the native fiscal printer driver libraries so the
' configuration screens can query the ECF. Urano_LeBalanca opens a port, writes one control
' character, waits, and cuts a fixed slice from the reply. The FiscNet functions all work on the
' shared iRetorno_FiscNet value from Variaveis. Each one clears the parameters, adds one
' parameter, executes a command, then fetches and checks the reply through
' FiscNet_Verifica_iRetorno_Impressora. Progress is shown on the status label of
' frm_ConfigECF_PDV, and Application.DoEvents lets it repaint during the blocking calls.
Imports System
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports Pririro.Fiscal
Imports System.Threading

Module Urano_ECF

  ''' <summary>
  ''' Returns 0 with StrValor holding the slice, or -1 after passing the exception message to
  ''' Trata_Erros. The baud and stop-bit strings go through CInt, so non-numeric text raises an
  ''' exception and takes the -1 path.
  ''' </summary>
  Function Urano_LeBalanca(ByVal strPorta As String, ByVal strBaud As String, ByVal srtStopBits As String, ByRef StrValor As String) As Integer
    Dim ptrPorta As System.IO.Ports.SerialPort
    ptrPorta = New System.IO.Ports.SerialPort
    Try
      ptrPorta.PortName = strPorta
      ptrPorta.BaudRate = CInt(strBaud)
      ptrPorta.StopBits = CInt(srtStopBits)
      ptrPorta.Open()

      Dim StrComando As String = ""
      StrComando = Chr(4)
      ptrPorta.Write(StrComando)
      ' ReadExisting returns only bytes that are already buffered and does not wait, so the reply
      ' must arrive during this pause.
      Thread.Sleep(1500)
      StrValor = ptrPorta.ReadExisting()
      ' Mid is 1-based, so this keeps characters 32 through 38 of the reply. A reply shorter than
      ' 32 characters gives an empty string, and a reply of 35 characters gives only its last
      ' four.
      StrValor = Mid(StrValor, 32, 7)
      ptrPorta.Close()
      ptrPorta = Nothing
      StrComando = String.Empty
      Return 0
    Catch ex As Exception
      Trata_Erros(ex.Message)
      Return -1
    Finally
      ' Finally runs on both paths. On success the variable is already Nothing, so this only
      ' closes a port left open when an exception struck after Open.
      If ptrPorta IsNot Nothing AndAlso ptrPorta.IsOpen Then ptrPorta.Close()
    End Try
  End Function

  ''' <summary>
  ''' These Declare bindings call straight into the named native libraries, so a DLL that cannot be
  ''' loaded surfaces as an exception at the first call, not at startup.
  ''' </summary>
  Declare Function DLLReadLeMemorias Lib "Leitura.dll" (ByVal szPortaSerial As String, ByVal szNomeArquivo As String, ByVal szSerieECF As String, ByVal bAguardaConcluirLeitura As String) As Integer
  Declare Function DLLATO17GeraArquivo Lib "ATO17.dll" (ByVal szArquivoBinario As String, ByVal szArquivoTexto As String, ByVal szPeriodoIni As String, ByVal szPeriodoFIM As String, TipoPeriodo As Byte, ByVal szUsuario As String, ByVal szTipoLeitura As String) As Integer
  Declare Sub DLLReadDefineBaudRate Lib "Leitura.dll" (InBaudRate As Integer)

  Declare Function DLLG2_Versao Lib "DLLG2.dll" (ByVal Versao As String, TamVersao As Integer) As String
  Declare Function DLLG2_IniciaDriver Lib "DLLG2.dll" (ByVal Canal As String) As Integer
  Declare Function DLLG2_ConfiguraDriver Lib "DLLG2.dll" (Handle As Integer, Speed As Integer) As Integer
  Declare Function DLLG2_ObtemCodErro Lib "DLLG2.dll" (Handle As Integer) As Integer
  Declare Function DLLG2_ObtemNomeErro Lib "DLLG2.dll" (Handle As Integer, ByVal NomeErro As String, TamNomeErro As Integer) As String
  Declare Function DLLG2_ObtemCircunstancia Lib "DLLG2.dll" (Handle As Integer, ByVal Circunstancia As String, TamNomeCircunstancia As Integer) As String
  Declare Function DLLG2_ObtemRetornos Lib "DLLG2.dll" (Handle As Integer, ByVal Retornos As String, TamRetorno As Integer) As String
  Declare Sub DLLG2_DefineTimeout Lib "DLLG2.dll" (Handle As Integer, TempoMaximo As Integer)
  Declare Function DLLG2_LeTimeout Lib "DLLG2.dll" (Handle As Integer) As Integer
  Declare Function DLLG2_ExecutaComando Lib "DLLG2.dll" (Handle As Integer, ByVal Comando As String) As Long
  Declare Function DLLG2_EncerraDriver Lib "DLLG2.dll" (Handle As Integer) As Integer
  Declare Sub DLLG2_SetaArquivoLog Lib "DLLG2.dll" (ByVal NomeArquivo As String)
  Declare Function DLLG2_ObtemNomeLog Lib "DLLG2.dll" (ByVal NomeArquivo As String, TamNomeArquivo As Integer) As String
  Declare Sub DLLG2_LimpaParams Lib "DLLG2.dll" (Handle As Integer)
  Declare Function DLLG2_ListaParams Lib "DLLG2.dll" (Handle As Integer, ByVal LstParams As String, TamLstParams As Integer) As String
  Declare Sub DLLG2_AdicionaParam Lib "DLLG2.dll" (Handle As Integer, ByVal NomeParam As String, ByVal ValorParam As String, TipoParam As Integer)
  Declare Function DLLG2_TotalRetornos Lib "DLLG2.dll" (Handle As Integer) As Integer
  Declare Function DLLG2_Retorno Lib "DLLG2.dll" (Handle As Integer, Indice As Integer, ByVal NomeRetorno As String, TamNomeRetorno As Integer, ByVal ValorRetorno As String, TamValorRetorno As Integer) As Integer
  Declare Function DLLG2_LeRegistrador Lib "DLLG2.dll" (Handle As Integer, ByVal NomeRegistrador As String, ByVal NomeComando As String, TamNomeComando As Integer) As Integer

  ''' <summary>
  ''' Returns True when the driver's error name is "OK" or empty, and False otherwise. A critical
  ''' message box is shown only if X_Mostrar_MSG is set. When an exception is caught no Return runs,
  ''' so the function yields the Boolean default False.
  ''' </summary>
  Public Function FiscNet_Verifica_iRetorno_Impressora(ByVal Ds_Funcao As String, Optional ByVal X_Mostrar_MSG As Boolean = True) As Boolean
    Try
      Dim Ds_Codigo_Erro As String = ""
      Dim Ds_Nome_Erro As String = ""
      Dim Ds_Circunstancia_Erro As String = ""

      ' Clearing parameters also sets iRetorno_FiscNet to 0, so the three queries below run
      ' against that value.
      FiscNet_Limpa_Parametros()

      Ds_Codigo_Erro = DLLG2_ObtemCodErro(iRetorno_FiscNet)
      Ds_Nome_Erro = DLLG2_ObtemNomeErro(iRetorno_FiscNet, "coderro", 0)
      Ds_Circunstancia_Erro = DLLG2_ObtemCircunstancia(iRetorno_FiscNet, "circunst", 0)

      ' An empty error name counts as success here, just like "OK".
      If (Ds_Nome_Erro <> "OK") And (Ds_Nome_Erro <> "") Then
        If X_Mostrar_MSG = True Then MsgBox("Erro: " & Ds_Codigo_Erro & " - " & Ds_Nome_Erro & vbNewLine & "Circunstancia: " & Ds_Circunstancia_Erro, MsgBoxStyle.Critical, My.Application.Info.Title)
        ' The cursor goes back to the default on both branches.
        Cursor.Current = Cursors.Default
        Return False
      Else
        Cursor.Current = Cursors.Default
        Return True
      End If

    Catch ex As Exception
      Trata_Erros(ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Every command in this module calls this before adding its own parameter, so values added for
  ''' an earlier command are cleared from the driver's list first.
  ''' </summary>
  Public Sub FiscNet_Limpa_Parametros()
    iRetorno_FiscNet = 0
    DLLG2_LimpaParams(CInt(iRetorno_FiscNet))
  End Sub

  ''' <summary>
  ''' Runs one read command with a single named parameter and puts the cleaned reply in Retorno,
  ''' returning True on success. The prefix that is removed depends on Comando. LeNaoFiscal and
  ''' LeMeioPagamento skip both error checks and keep the raw reply, apart from the quote and #
  ''' removal. An exception goes to Trata_Erros, and the function then yields False.
  ''' </summary>
  Public Function FiscNet_Obtem_Retornos(ByRef Retorno As String, ByVal Funcao As String, ByVal Comando As String, ByVal Parametro As String, ByVal Variavel As String, ByVal Tipo As Long, Optional ByVal X_Mostrar_MSG As Boolean = True) As Boolean
    Try
      Dim Retorno_Aux() As String
      Dim ds_Campos As String = ""

      frm_ConfigECF_PDV.st_Status.Text = "Aguarde... Lendo Retornos da ECF."
      Application.DoEvents()

      FiscNet_Limpa_Parametros()
      DLLG2_AdicionaParam(iRetorno_FiscNet, Parametro, Variavel, Tipo)
      DLLG2_ExecutaComando(iRetorno_FiscNet, Comando)

      Select Case Comando
        Case "LeNaoFiscal", "LeMeioPagamento"

        Case Else
          ' X_Mostrar_MSG is passed here, so a failed check at this step shows its message box
          ' only when the caller asks for it.
          If Not FiscNet_Verifica_iRetorno_Impressora(Funcao & vbNewLine & Comando & ": " & Variavel, X_Mostrar_MSG) Then Return False
      End Select

      Select Case Comando

        Case "LeData"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
          Retorno = Replace(Retorno, "ValorData=", "")

        Case "LeHora"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
          Retorno = Replace(Retorno, "ValorHora=", "")

        Case "LeTexto"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
          Retorno = Replace(Retorno, "ValorTexto=", "")

        Case "LeInteiro"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
          Retorno = Replace(Retorno, "ValorInteiro=", "")

        Case "LeIndicador"
          Dim Retorno_Indicador As String
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
          ' Only the second space-separated token is kept, whichever of the two prefixes it
          ' carries. For a reply "A=1 ValorNumericoIndicador=5" the result is "5". A reply with no
          ' space makes index 1 out of range and ends in the Catch.
          Retorno_Aux = Split(Retorno, " ")

          Retorno_Indicador = Retorno_Aux(1)
          Retorno = Replace(Retorno_Indicador, "ValorNumericoIndicador=", "")
          Retorno = Replace(Retorno, "ValorTextoIndicador=", "")

        Case "LeMoeda"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)
          Retorno = Replace(Retorno, "ValorMoeda=", "")

        Case "LeImpressao"

          Dim ValorTextoImpressao As String = ""

          ' Output is read in chunks of up to 256 characters, and the command is run again for
          ' each chunk. The loop ends when a chunk of exactly 2 characters or an empty chunk comes
          ' back, or an exception occurs.
          Do
            frm_ConfigECF_PDV.st_Status.Text = "Aguarde... Lendo Retorno Serial ECF."
            Application.DoEvents()

            ValorTextoImpressao = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 256)    'Neste caso 256 caracteres é o maximo permitido para essa funçao
            ValorTextoImpressao = Replace(ValorTextoImpressao, "TextoImpressao=", "")
            ' The length test is made after the prefix is removed, and the chunk that stops the
            ' loop is never appended.
            If Len(ValorTextoImpressao) = 2 OrElse Len(ValorTextoImpressao) = 0 Then Exit Do

            ' Retorno is appended to, not reset, so any text already in the caller's variable
            ' stays at the front.
            Retorno = Retorno & ValorTextoImpressao
            FiscNet_Limpa_Parametros()
            DLLG2_AdicionaParam(iRetorno_FiscNet, Parametro, Variavel, Tipo)
            DLLG2_ExecutaComando(iRetorno_FiscNet, Comando)
            ValorTextoImpressao = ""
          Loop

          Retorno = Retorno

        Case "LeNaoFiscal"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)

        Case "LeMeioPagamento"
          Retorno = DLLG2_ObtemRetornos(iRetorno_FiscNet, "", 0)

      End Select

      ' Quotes and # characters are stripped from every command's reply, including the text
      ' assembled by the LeImpressao loop.
      Retorno = Replace(Retorno, Chr(34), "")  ' Retira Aspas Duplas
      Retorno = Replace(Retorno, "#", "")  ' Retira #

      Select Case Comando
        Case "LeNaoFiscal", "LeMeioPagamento"

        Case Else
          ' This second check comes after the reply has been stored, so Retorno may already be
          ' filled even when False is returned.
          If Not FiscNet_Verifica_iRetorno_Impressora(Funcao & vbNewLine & "DLLG2_ObtemRetornos - " & Comando & ": " & Variavel, X_Mostrar_MSG) Then Return False
      End Select

      ' The ready text is set only on this path; early returns and exceptions leave the last
      ' "Aguarde" text on the label.
      frm_ConfigECF_PDV.st_Status.Text = "Pronto."
      Return True
    Catch ex As Exception
      Trata_Erros(ex.Message)
    End Try
  End Function

End Module
