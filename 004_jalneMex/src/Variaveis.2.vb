Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.IntegracaoTributario

' The member of Variaveis whose type comes from the maker's libraries (005).
Partial Public Module Variaveis

    Public ConexaoBancoDadosFireBird As GerenciadorFirebirdPostgreSql

End Module
