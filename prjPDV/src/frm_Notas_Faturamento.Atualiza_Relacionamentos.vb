' Propagates an invoice's completion to the order, quote and service order linked to it. The
' single method reads the invoice row by launch code, then walks three independent branches
' (order, quote, service order), each also following that record's own links to the other two
' kinds. The order receives the status code flagged for finalization, and quotes and service
' orders receive status 2. Each quote or service-order update is followed by a GravarMD5 call for
' the same key and table, and the status bar is refreshed throughout. Any failure calls
' Transacao_Cancelar, closes the recordset and reports through Trata_Erros.
Imports System.Management
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports nMivorio.Configuracoes
Imports Mivorio.TEF
Imports System.Security
Imports System.Security.Cryptography
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.Tools.ExceptionsTools
Imports nMivorio.Configuracoes.Logging

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form


    Private Sub Atualiza_Relacionamentos(ByVal Cod_Lancamento As String)
        Dim Rst_Notas As ADODB.Recordset = Nothing
        Try
            ' Normalizes the code before it is concatenated into SQL, e.g. "00123" becomes "123".
            ' Text that cannot convert to Long throws here and goes straight to the Catch block.
            Cod_Lancamento = CLng(Cod_Lancamento).ToString()

            Rst_Notas = New ADODB.Recordset
            Dim SQLr As String = ""
            Dim Auto_Vinculado As Integer = 0

            With Rst_Notas
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor is what makes RecordCount below a real count; with a
                ' server-side cursor ADO can report -1.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQLr = "SELECT CD_PEDIDO, CD_ORCAMENTO, CD_ORDEM_SERVICO " &
                "FROM DBO.TBL_NOTAS_FATURAMENTO " &
                "WHERE (CD_LANCAMENTO = " & Cod_Lancamento & ")"

                Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Notas, SQLr)
                SQLr = String.Empty
                ' With no invoice row for this code, nothing is updated and the recordset is
                ' simply closed.
                If .RecordCount > 0 Then

                    ' Looked up once and reused by both order updates; those updates run only when
                    ' this result is numeric.
                    Dim Cd_Status_Final As String = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_STATUS", "TBL_STATUS_GLOBAL", "X_FINALIZACAO = 1", "", "", False)

                    Dim Cd_Pedido As String = ""
                    Dim Cd_Orcamento As String = ""
                    Dim Cd_OS_Orcamento As String = ""

                    ' DoEvents lets the status bar repaint during this synchronous work, but it
                    ' also lets the form process other UI events before the method finishes.
                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Pedido Vinculado."
                    Application.DoEvents()

                    If IsNumeric(.Fields("CD_PEDIDO").Value) Then
                        ' Two-step lookup into the same variable: first the order's status code,
                        ' then on the next line that code's description, which is what gets
                        ' compared with "PARCIAL".
                        Cd_Pedido = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_STATUS", "TBL_PEDIDOS", "CD_PEDIDO = " & .Fields("CD_PEDIDO").Value, "", "", False)

                        Cd_Pedido = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_STATUS", "TBL_STATUS_GLOBAL", "CD_STATUS = " & Cd_Pedido, "", "", False)

                        ' And (not AndAlso) evaluates both sides. The order is finalized only when
                        ' a finalization status exists and the order is not partial.
                        If IsNumeric(Cd_Status_Final) And Cd_Pedido <> "PARCIAL" Then

                            ' Counts item and service rows that tie this invoice launch to order
                            ' lines.
                            Dim Auto_Vinculado_Itens As Integer = Busca_Count("TBL_PEDIDOS_ITENS_FATURAMENTO", "CD_LANCAMENTO_FATURAMENTO = " & Cod_Lancamento)

                            Auto_Vinculado = Busca_Count("TBL_PEDIDOS_SERVICOS_FATURAMENTO", "CD_LANCAMENTO_FATURAMENTO = " & Cod_Lancamento)

                            ' Only when neither table links this launch is the order status
                            ' overwritten. For example, with 3 linked item rows and 0 service
                            ' rows, the order keeps its current status.
                            If Auto_Vinculado_Itens = 0 And Auto_Vinculado = 0 Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Pedido: " & .Fields("CD_PEDIDO").Value
                                Application.DoEvents()
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET CD_STATUS = " & Cd_Status_Final & " WHERE CD_PEDIDO = " & .Fields("CD_PEDIDO").Value)
                            End If

                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado Pedido: " & .Fields("CD_PEDIDO").Value & "."
                        Application.DoEvents()
                        ' Follows the order's own link to a quote, so a quote is updated even when
                        ' the invoice row leaves CD_ORCAMENTO empty.
                        Cd_Orcamento = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ORCAMENTO", "TBL_PEDIDOS", "CD_PEDIDO = " & .Fields("CD_PEDIDO").Value, "", "", False)

                        If IsNumeric(Cd_Orcamento) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & Cd_Orcamento
                            Application.DoEvents()
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & Cd_Orcamento)
                            ' Same key filter and table as the UPDATE just run; each quote or
                            ' service-order update in this method is paired with this call in that
                            ' order.
                            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cd_Orcamento), "TBL_ORCAMENTOS", "")
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe OS Vinculado Pedido: " & .Fields("CD_PEDIDO").Value & "."
                        Application.DoEvents()
                        ' Same pattern as the quote lookup, but reading the service order linked
                        ' from the order row.
                        Cd_OS_Orcamento = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ORDEM_SERVICO", "TBL_PEDIDOS", "CD_PEDIDO = " & .Fields("CD_PEDIDO").Value, "", "", False)

                        If IsNumeric(Cd_OS_Orcamento) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço: " & Cd_OS_Orcamento
                            Application.DoEvents()
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & Cd_OS_Orcamento)
                            GravarMD5(String.Format("CD_ORDEM = {0}", Cd_OS_Orcamento), "TBL_ORDEM_SERVICO", "")
                        End If
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                    Application.DoEvents()
                    ' This branch runs regardless of the order branch, so a record reached both
                    ' ways can receive the same update twice with the same values.
                    If IsNumeric(.Fields("CD_ORCAMENTO").Value) Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & .Fields("CD_ORCAMENTO").Value
                        Application.DoEvents()
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value)
                        GravarMD5(String.Format("CD_ORCAMENTO = {0}", Rst_Notas.Fields("CD_ORCAMENTO").Value), "TBL_ORCAMENTOS", "")

                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Pedido Vinculado Orçamento: " & .Fields("CD_ORCAMENTO").Value & "."
                        Application.DoEvents()
                        ' Cd_Pedido is reused and now holds an order code taken from the quote,
                        ' not a status description.
                        Cd_Pedido = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_PEDIDO", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value, "", "", False)

                        If IsNumeric(Cd_Pedido) Then
                            ' Unlike the invoice's own order branch, this path has neither the
                            ' PARCIAL check nor the linked-item count.
                            If IsNumeric(Cd_Status_Final) Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & Cd_Pedido
                                Application.DoEvents()
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_PEDIDOS SET CD_STATUS = " & Cd_Status_Final & " WHERE CD_PEDIDO = " & Cd_Pedido)
                            End If
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe OS Vinculado Orçamento: " & .Fields("CD_ORCAMENTO").Value & "."
                        Application.DoEvents()
                        ' Reads the service order linked from the quote, independently of the one
                        ' linked from the order.
                        Cd_OS_Orcamento = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ORDEM_SERVICO", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & .Fields("CD_ORCAMENTO").Value, "", "", False)

                        If IsNumeric(Cd_OS_Orcamento) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço: " & Cd_OS_Orcamento
                            Application.DoEvents()
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & Cd_OS_Orcamento)
                            GravarMD5(String.Format("CD_ORDEM = {0}", Cd_OS_Orcamento), "TBL_ORDEM_SERVICO", "")
                        End If

                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe OS Vinculado."
                    Application.DoEvents()
                    ' Third branch: the invoice's own service order, then the quote that service
                    ' order points to.
                    If IsNumeric(.Fields("CD_ORDEM_SERVICO").Value) Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço: " & .Fields("CD_ORDEM_SERVICO").Value
                        Application.DoEvents()
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & .Fields("CD_ORDEM_SERVICO").Value)
                        GravarMD5(String.Format("CD_ORDEM = {0}", Rst_Notas.Fields("CD_ORDEM_SERVICO").Value), "TBL_ORDEM_SERVICO", "")

                        frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado OS: " & .Fields("CD_ORDEM_SERVICO").Value & "."
                        Application.DoEvents()

                        ' Here the link runs in reverse, from service order to quote, through
                        ' TBL_ORDEM_SERVICO.CD_ORCAMENTO.
                        Cd_Orcamento = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ORCAMENTO", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & .Fields("CD_ORDEM_SERVICO").Value, "", "", False)

                        If IsNumeric(Cd_Orcamento) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento: " & Cd_Orcamento
                            Application.DoEvents()
                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & Cd_Orcamento)
                            GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cd_Orcamento), "TBL_ORCAMENTOS", "")
                        End If
                    End If
                End If

                ' The recordset is closed here on the success path and in the Catch on failure.
                .Close()
                ' Releasing the reference after closing stops the Catch cleanup from touching this
                ' recordset again.
                Rst_Notas = Nothing

            End With
        Catch ex As Exception
            ' Transacao_Cancelar is wrapped so that an exception it raises cannot skip the
            ' recordset cleanup or the error report.
            Try
                Transacao_Cancelar(Me)
            Catch ex2 As Exception
            End Try
            Try
                ' The failure may have happened before the open or after the close, so the
                ' recordset is closed only when it exists and is still open.
                If Rst_Notas IsNot Nothing AndAlso Rst_Notas.State = ADODB.ObjectStateEnum.adStateOpen Then
                    Rst_Notas.Close()
                End If
                Rst_Notas = Nothing
            Catch ex3 As Exception
            End Try
            ' Appends the method name to the message so the report shows which routine failed.
            ' Form name is passed separately.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
