''' <summary>
''' Orcamento is 0, so an unset variable defaults to it.
''' </summary>
Public Enum TipoDocumentoImportar
   Orcamento = 0
   OrdemServico = 1
End Enum
