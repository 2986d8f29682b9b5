Imports nMivorio.IntegracaoContabil.Contabilidade
Imports nMivorio.IntegracaoContabil
Imports ADODB
Imports System.IO.TextReader
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios

Namespace Contabilidade

    Partial Public Class LancamentoContabil
        Inherits LancamentoCtbQE

    End Class
End Namespace
