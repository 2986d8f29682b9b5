' Updates the PDV's document rows with the discount, change, surcharge and cancellation amounts
' held in its TBL_PDV row. It also logs screen data and stamps last-sale dates on products and
' customers. Every query is keyed by the text of st_PDV, so that label must already hold the PDV
' code. Each UPDATE on a keyed row is followed by Procedures.GravarMD5 with the same key filter.
' The exception is the customer update, which has no such call.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Drawing.Text
Imports System.Reflection
Imports System.Linq
Imports System.Threading.Thread
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.DBO

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Declarações Variaveis"

#End Region

#Region "Rotina - Cadastros Padrão"

    ''' <summary>
    ''' Two independent rules run for every lançamento, first in TBL_PDV_DEMAIS_DOCUMENTOS and then
    ''' in TMP_PDV_DEMAIS_DOCUMENTOS. Ds_Origem "AD" copies the discount, change and surcharge onto
    ''' the row. CD_STATUS 4 writes VL_TOTAL_CUPOM as the cancellation and zeroes the other three.
    ''' With "AD" and status 4 together, the zeroing runs after the copy in the same iteration, so
    ''' it wins.
    ''' </summary>
    Private Sub GravarDemaisDocumentos(ByVal Ds_Origem As String)
        Dim ID_Seq As String = String.Empty
        Dim VL_Desconto As String = String.Empty
        Dim VL_Troco As String = String.Empty
        Dim VL_Cancelamento As String = String.Empty

        Dim NR_Fena As Long

        Dim Dt_HR_Trans As String = String.Empty

        'Busca dados do Hardware
        Dim Hardware = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT CD_PDV, CD_STATUS, NR_CUPOM_FISCAL, VL_TOTAL_CUPOM, VL_DESCONTO, VL_TROCO, VL_ACRESCIMO FROM dbo.TBL_PDV WHERE CD_PDV = " & st_PDV.Text)

        ' When no TBL_PDV row matches, neither table is touched.
        If Hardware IsNot Nothing Then

            NR_Fena = Hardware.NR_CUPOM_FISCAL
            ID_Seq = Hardware.CD_PDV
            VL_Troco = Hardware.VL_TROCO

            ' Rows come back typed as Object, so Reg.CD_LANCAMENTO is resolved by late binding. A
            ' Nothing result becomes an empty list, so the loop simply does not run.
            Dim Filtros As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT CD_LANCAMENTO FROM dbo.TBL_PDV_DEMAIS_DOCUMENTOS WHERE CD_PDV = " & st_PDV.Text)
            If Filtros Is Nothing Then Filtros = New List(Of Object)()

            For Each Reg In Filtros
                If Ds_Origem = "AD" Then
                    VL_Desconto = Hardware.VL_DESCONTO
                    ' VL_Desconto is a String, and comparing it with 0 converts it to a number. A
                    ' zero or negative discount skips this branch and falls to the change-only
                    ' ElseIf.
                    If VL_Desconto > 0 Then

                        ' Converting with CDbl and back to text gives the current culture's
                        ' decimal comma. Replace turns it into the dot SQL expects. For example,
                        ' "12,50" becomes 12.5, then "12,5", then "12.5".
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_DESCONTO = " & Replace(CDbl(VL_Desconto), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")

                        ' Change is written whether or not there is a discount. This branch covers
                        ' the discount case and the ElseIf below covers the rest.
                        If CDbl(Hardware.VL_TROCO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_TROCO = " & Replace(CDbl(VL_Troco), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                    ElseIf CDbl(Hardware.VL_TROCO) > 0 Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_TROCO = " & Replace(CDbl(VL_Troco), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                    End If

                    ' Variaveis.Vl_Acrescimo is shared state, so this overwrites the surcharge
                    ' value that other code reads.
                    Variaveis.Vl_Acrescimo = Hardware.VL_ACRESCIMO
                    If Variaveis.Vl_Acrescimo > 0 Then
                        ' Unlike the CDbl path, the raw text is reformatted. Dots are removed as
                        ' thousands separators first, and then the comma becomes a dot. For
                        ' example, "1.234,56" becomes "1234,56" and then "1234.56".
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_ACRESCIMO = " & Variaveis.Vl_Acrescimo.Replace(".", "").Replace(",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                    End If
                End If
                ' This check does not depend on Ds_Origem, so a cancelled coupon is handled for
                ' any origin.
                If Hardware.CD_STATUS = 4 Then
                    VL_Cancelamento = Hardware.VL_TOTAL_CUPOM

                    If VL_Cancelamento > 0 Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_CANCELAMENTO = " & Replace(CDbl(VL_Cancelamento), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")

                        ' Each amount is zeroed only when the PDV row holds a positive value for
                        ' it, so zero amounts cause no update and no hash call.
                        If CDbl(Hardware.VL_DESCONTO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_DESCONTO = 0 WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                        If CDbl(Hardware.VL_TROCO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_TROCO = 0 WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                        If CDbl(Hardware.VL_ACRESCIMO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_DEMAIS_DOCUMENTOS SET VL_ACRESCIMO = 0 WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                    Else
                        ' A zero or negative coupon total leaves the whole method. The remaining
                        ' lançamentos and the entire TMP pass are then skipped.
                        Exit Sub
                    End If
                End If
            Next

            ' The same rules are repeated for the temporary table. This pass is reached only if
            ' the first loop did not exit early.
            Dim Filtros_Tmp As List(Of Object) = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)("SELECT CD_LANCAMENTO FROM dbo.TMP_PDV_DEMAIS_DOCUMENTOS WHERE CD_PDV = " & st_PDV.Text)
            If Filtros_Tmp Is Nothing Then Filtros_Tmp = New List(Of Object)()

            For Each Reg In Filtros_Tmp
                If Ds_Origem = "AD" Then
                    VL_Desconto = Hardware.VL_DESCONTO
                    If VL_Desconto > 0 Then

                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_DESCONTO = " & Replace(CDbl(VL_Desconto), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")

                        If CDbl(Hardware.VL_TROCO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_TROCO = " & Replace(CDbl(VL_Troco), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                    ElseIf CDbl(Hardware.VL_TROCO) > 0 Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_TROCO = " & Replace(CDbl(VL_Troco), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                    End If

                    Variaveis.Vl_Acrescimo = Hardware.VL_ACRESCIMO
                    If Variaveis.Vl_Acrescimo > 0 Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_ACRESCIMO = " & Variaveis.Vl_Acrescimo.Replace(".", "").Replace(",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                    End If
                End If
                If Hardware.CD_STATUS = 4 Then
                    VL_Cancelamento = Hardware.VL_TOTAL_CUPOM

                    If VL_Cancelamento > 0 Then
                        RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_CANCELAMENTO = " & Replace(CDbl(VL_Cancelamento), ",", ".") & " WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                        Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")

                        If CDbl(Hardware.VL_DESCONTO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_DESCONTO = 0 WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                        If CDbl(Hardware.VL_TROCO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_TROCO = 0 WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                        If CDbl(Hardware.VL_ACRESCIMO) > 0 Then
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TMP_PDV_DEMAIS_DOCUMENTOS SET VL_ACRESCIMO = 0 WHERE CD_LANCAMENTO = " & Reg.CD_LANCAMENTO)
                            Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Reg.CD_LANCAMENTO), "TBL_PDV_DEMAIS_DOCUMENTOS", "")
                        End If
                    Else
                        ' Here the exit skips only the TMP rows not yet processed, because the TBL
                        ' pass has already finished.
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub

#End Region

#Region "Rotina - Grava Vetor de Dados da Tela"

    ''' <summary>
    ''' The order matters. The previous snapshot is passed together with the current one, and then
    ''' the current snapshot becomes the previous one for the next call. An array length of 1 marks
    ''' the previous snapshot as not yet loaded, so the first call compares against the defaults.
    ''' </summary>
    Private Sub GravarLogTela()
        If Vetor_Dados_Anterior.Length = 1 Then Vetor_Dados_Anterior = CarregaVetorDadosTelaDefault()
        Vetor_Dados_Atual = CarregaVetorDadosTela(GetCurrentMethodName)

        Procedures.Grava_Vetor_Dados_Tela(Me, "TBL_PDV", st_PDV.Text, Vetor_Dados_Atual, Vetor_Dados_Anterior)

        Vetor_Dados_Anterior = Vetor_Dados_Atual
    End Sub

#End Region

#Region "Rotina - Atualiza Dados Última Venda"

    ''' <summary>
    ''' The date is the server login date formatted as a two-digit year, month and day. A
    ''' non-numeric Cod_Produto makes CLng throw before the update runs. The error goes to
    ''' Trata_Erros, and no hash is written.
    ''' </summary>
    Private Sub Atualiza_Data_Ultima_Venda_Produto(ByVal Cod_Produto As String)
        Try
            st_Status.Text = "Aguarde... Atualizando Dados Última Venda Do Produto: " & Cod_Produto
            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_MATERIAIS SET " &
                                         "DT_ULTIMA_VENDA = '" & Format(CDate(Variaveis.Dt_Servidor_Login), "yyMMdd") & "' " &
                                         "WHERE CD_MATERIAL = " & CLng(Cod_Produto))
            ' The key filter uses the code text as received, while the UPDATE used its CLng value.
            Procedures.GravarMD5(String.Format("CD_MATERIAL = {0}", Cod_Produto), "TBL_MATERIAIS", "")
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The customer comes from txt_Cliente and the amount from the subtotal label. An empty or
    ''' non-numeric customer makes CLng throw, and the error is passed to Trata_Erros.
    ''' </summary>
    Private Sub Atualiza_Data_Ultima_Venda_Cliente()
        Try
            st_Status.Text = "Aguarde... Atualizando Dados Última Venda Para o Cliente."
            ' The subtotal goes through the same round trip as the discount. For example,
            ' "1.234,50" becomes 1234.5, then "1234,5", then "1234.5".
            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_ENTIDADES SET " &
                                         "VL_ULTIMA_VENDA = " & Replace(CDbl(lbl_VlSubTotal_Venda.Text), ",", ".") & ", " &
                                         "DT_ULTIMA_VENDA = '" & Format(CDate(Variaveis.Dt_Servidor_Login), "yyMMdd") & "' " &
                                         "WHERE CD_ENTIDADE = " & CLng(txt_Cliente.Text))
        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
