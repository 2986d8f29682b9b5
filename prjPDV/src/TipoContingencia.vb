''' <summary>
''' NaoConfigurada is 0, so an unset variable reads as not configured.
''' </summary>
Public Enum TipoContingencia
   NaoConfigurada = 0
   Manual = 1
   Automatica = 2
End Enum
