''' <summary>
''' Integer-coded option sets for device model, invoicing form, message-box type and button count,
''' default message button and message style; the explicit values, not declaration order, fix what
''' each member stores.
''' </summary>
Public Enum ModeloImpressora
   Pririro = 1
   Schalter = 2
   Daruma = 3
   Urano = 4
   Epson = 5
   ElginX5 = 6
   Sweda = 7
   ElginFitPadraoFiscnet = 8
   Nfce = 9
   PririroUsb = 10
   SatCfe = 11
   MfeCfe = 12
   ''' <summary>
   ''' Nenhum is 0, so an unset ModeloImpressora variable reads as Nenhum.
   ''' </summary>
   Nenhum = 0
End Enum

Public Enum FormaFaturamentoNfce
   Produtos = 1
   ProdutosServicos = 0
   Servicos = 2
End Enum

Public Enum MsgBoxTimerTipo
   Alerta = 0
   Informacao = 1
   Interrogacao = 2
End Enum

Public Enum MsgBoxTimerBotao
   Um = 1
   Dois = 2
   Tres = 3
   Quatro = 4
End Enum

Public Enum BotaoPadraoMensagem
   Cancelar = 0
   Nao = 1
   Ok = 2
   Padrao = 3
   Sim = 4
End Enum

Public Enum EstiloMensagem
   Ok = 0
   OkCancelar = 1
   SimNao = 2
   SimNaoCancelar = 3
End Enum
