' Holds module-wide state shared by the configuration form and the ECF routines. This covers the
' value every FiscNet call passes as its driver handle, the printer identification and taxpayer
' fields, the software-house data, and the serial settings. All of them are public fields that any
' routine can assign, and a reader sees whatever value was stored last.
Imports System.Runtime
Imports Pririro.Fiscal
Module Variaveis

  Public ImpressoraECF As ECF.ImpressoraFiscal
  ''' <summary>
  ''' In this single declaration all four names are Integer.
  ''' </summary>
  Public iSt1, iAck, iSt2, iSt3 As Integer
  Public iRetorno As Integer
  ''' <summary>
  ''' FiscNet_Limpa_Parametros resets this to 0 before each command, and it is then passed as the
  ''' handle to every DLLG2 call.
  ''' </summary>
  Public iRetorno_FiscNet As Long
  Public Nr_Usuario_ECF As String = "01"
  Public Codigo_Modelo_Impressora As Long

  Public INT_Retorno As Integer

  Public Nr_Bits As Integer
  Public Nr_Porta As String
  Public Cd_Impressora As String
  Public Nr_Fabricacao As String
  Public Nr_CNPJ_ECF As String = ""
  Public Nr_IE_ECF As String = ""
  Public Nr_IM_ECF As String = ""
  Public Ds_Tipo_ECF As String = ""
  Public Ds_Marca_ECF As String = ""
  Public Ds_Modelo_ECF As String = ""
  Public Ds_Firmware_ECF As String = ""
  Public Data_Hora_SW_ECF As String = ""
  Public Data_Hora_Usuario_SW_ECF As String = ""
  Public Ds_MFA_ECF As String = ""
  Public Ds_MFA_Adicional_ECF As String = ""
  Public Nr_Caixa_ECF As String = ""
  Public Nr_Fabricacao_ECF As String = ""
  Public Flag_ECF As String = "1"
  Public Ds_Versao_ER_ECF As String = "0112"
  Public txt_DescCampo As String
  Public Nr_Codigo_Impressora_PDV As String = ""
  Public Ds_Impressora_NF As String = ""
  Public Mensagem_Conferencia_PAFECF As String = ""

  Public Cnpj_Software_House_PAFECF As String = ""
  Public IE_Software_House_PAFECF As String = ""
  Public IM_Software_House_PAFECF As String = ""
  Public Nome_Software_House_PAFECF As String = ""
  Public Nome_Aplicativo_Software_House_PAFECF As String = ""

  Public Ds_Erro_FiscNet As String = ""
  Public Circuntancia_FiscNet As String = ""

  Public Nr_Velocidade_Porta As Integer = 115200 'para o modo de comunicação por RS232, velocidade definida em 115200 é a máxima recomendada
  Public X_Cupom_Aberto As Boolean = False
  Public Nr_Codigo_Nacional_ECF As String = ""

  Public X_Autorizou_Credito As Boolean = False

  Public Ds_Ultima_Conexao As String = String.Empty

End Module
