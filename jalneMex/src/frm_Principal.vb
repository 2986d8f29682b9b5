' Exposes public shared fields that any code can read or assign without a form instance, so each
' value is a single copy shared across the whole program.
Imports nMivorio_SPEDImportar
Imports System
Imports nMivorio.Repositorios.Principal
Imports nMivorio.Repositorios.Classes.Principal
Imports nMivorio.Negocios
Imports nMivorio.Negocios.Principal
Imports Mivorio.Empresarial.Code
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios


Public Class frm_Principal

    ''' <summary>
    ''' Until assigned, each string field is Nothing and the Int64 field is zero.
    ''' </summary>
    Public Shared Dt_Final_Relatorios As String
    Public Shared Dt_Inicial_Relatorios As String
    Public Shared X_Sintetico_Relatorios As Int64
    Public Shared Nr_Pagina_Relatorios As String
    Public Shared Pr_Juros_Relatorios As String
    Public Shared Ds_Valor_Filtro_Inventario As String
    Public Shared Nr_Livro_Inventario As String


End Class
