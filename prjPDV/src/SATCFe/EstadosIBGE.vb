' Builds the list of Brazilian states for selection controls from the ListaEstadosIBGE enum. The
' first entry is always a placeholder with Id 0, followed by the enum members sorted by their
' uppercased descriptions. If an error occurs, the list comes back with only the entries added
' before the failure.
Imports System.Reflection
Imports prj_PDV.SATCFe.Modelo

Namespace SATCFe
Public Class EstadosIBGE
    Inherits BaseEnumToClass

    Private Sub New()

    End Sub

    Public Shared Function CarregarEstadosIBGE() As List(Of EstadosIBGE)
        Dim lEstadosIBGE As New List(Of EstadosIBGE)

        Dim lEstadosIBGEOrd As New List(Of EstadosIBGE)
        Dim oEstadosIBGE As New EstadosIBGE

        Try


            oEstadosIBGE.Id = 0
            oEstadosIBGE.Descricao = "SELECIONE O ESTADO"

            lEstadosIBGE.Add(oEstadosIBGE)

            ' A new instance is created for each item. Reusing one object would make every list
            ' entry point to the same state.
            oEstadosIBGE = New EstadosIBGE
            For Each item In [Enum].GetValues(GetType(ListaEstadosIBGE))

                oEstadosIBGE.Id = Convert.ToInt32(item)
                oEstadosIBGE.Descricao = Funcoes.ObterDescricao(CType(item, ListaEstadosIBGE)).ToUpper

                lEstadosIBGEOrd.Add(oEstadosIBGE)
                oEstadosIBGE = New EstadosIBGE
            Next

            ' Only the enum items are sorted, so the placeholder stays first.
            lEstadosIBGE.AddRange(lEstadosIBGEOrd.OrderBy(Function(est As EstadosIBGE) est.Descricao).ToList)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name & vbNewLine & "Linha: " & New StackTrace(ex, True).GetFrame(0).GetFileLineNumber.ToString, GetType(AtivacaoSAT).Name, Nothing)

        End Try
        Return lEstadosIBGE
    End Function

End Class
End Namespace
