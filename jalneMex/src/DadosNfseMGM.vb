' Plain data carrier for one service invoice. It holds login credentials, issuer, customer,
' billing installments, two groups of service lines and tax figures, all as auto-implemented
' properties with no logic. Other code fills it and reads it back, and nothing here checks formats
' or keeps fields consistent with each other.
Imports Mivorio.Empresarial.Utilitarios


''' <summary>
''' Holds the invoice data to send. Every value is kept as text, so the code that fills or reads
''' this object handles number and date formatting.
''' </summary>
Public Class DadosNfseMGM

    ''' <summary>
    ''' The login pair travels inside the same object as the invoice data, so whatever receives the
    ''' object for sending also receives these values.
    ''' </summary>
    Public Property Usuario As String
    Public Property Senha As String
    '
    Public Property CpfCnpjPrefeitura As String
    '
    Public Property CpfCnpjEmitente As String
    Public Property NumeroDocumento As String
    Public Property DataEmissao As String
    '
    Public Property CnpjTomador As String
    Public Property NomeTomador As String
    Public Property InscricaoEstadualTomador As String
    Public Property InscricaoMunicipalTomador As String
    Public Property EnderecoTomador As String
    Public Property NumeroTomador As String
    Public Property ComplementoTomador As String
    Public Property Bairro As String
    Public Property CidadeTomador As String
    Public Property EstadoTomador As String
    Public Property CepTomador As String
    Public Property TelefoneTomador As String
    Public Property EmailTomador As String
    '
    Public Property NumeroFatura() As String()
    Public Property VencimentoFatura() As String()
    Public Property ValorFatura() As String()
    '
    Public Property ItemListaServicoSimples() As String()
    Public Property ValoresServicosSimples() As String()
    Public Property AliquotasSimples() As String()
    '
    Public Property ItemListaServico() As String()
    Public Property ValoresServicos() As String()
    Public Property Aliquotas() As String()
    '
    Public Property DescricaoServicos As String
    Public Property LocalidadeExecucaoServico As String
    '
    Public Property IssRetido As String
    '
    Public Property ValorTotalNota As String
    Public Property BaseCalculoIss As String
    Public Property ValorRss As String
    '
    Public Property ValorIssRet As String
    Public Property DescontoIncondicionado As String
    Public Property DescontoCondicionado As String
    '
    Public Property BaseCalculoInss As String
    Public Property BaseCalculoIrrf As String
    Public Property BaseCalculoCsll As String
    Public Property BaseCalculoPis As String
    Public Property BaseCalculoCofins As String

    Public Property ValorInss As String
    Public Property ValorIrrf As String
    Public Property ValorCsll As String
    Public Property ValorPis As String
    Public Property ValorCofins As String

    Public Property AliquotaInss As String
    Public Property AliquotaIrrf As String
    Public Property AliquotaCsll As String
    Public Property AliquotaPis As String
    Public Property AliquotaCofins As String
    '
    Public Property DescricaoPaisExterior As String
    '
    Public Property DataAdesaoSimples As String

End Class
