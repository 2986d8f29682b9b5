' Checks whether the payment method typed in txt_FrPagto is allowed for every material on the
' service order shown in lbl_Cod. It loads the order's items through ADO, asks
' Funcoes.X_Forma_Pagamento_Autorizada_Material about each material, and builds one message
' listing every rejected item. If any item is rejected, it shows that message and marks the
' payment field with the main form's ErrorProvider.
Imports System.Data.SqlClient
Imports MRG.Controls.UI
Imports Mivorio.Business
Imports Mivorio
Imports Mivorio.Repository
Imports Mivorio.Business.Utils

Imports Mivorio.Empresarial

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

#Region "Ao carregar a Tela"
    ''' <summary>
    ''' Returns True when at least one item blocks the payment method, so callers treat True as
    ''' "stop".
    ''' </summary>
    Private Function Verificar_Itens_Autorizados_Fr_Pgto() As Boolean
        Dim Rst As New ADODB.Recordset
        Try
            ' A non-numeric code leaves the function with its default False, so the order counts
            ' as passing.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Function

            Dim Exibe_Mensagem As Boolean = False
            Dim Data_Hora_Servidor As DateTime = Funcoes.Busca_DataHora_Servidor(1)
            Dim Mensagem_Erro As String = "Forma de Pagamento não autorizada para materiais na lista." & vbNewLine
            Dim BuscaSQL As String = ""

            Application.DoEvents()

            With Rst
                .ActiveConnection = ConexaoBd.CnBanco
                ' The client-side cursor makes RecordCount an exact count before the loop reads
                ' the rows.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                BuscaSQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL " &
                           " FROM DBO.TBL_ORDEM_SERVICO_ITENS WHERE CD_ORDEM = " & lbl_Cod.Text
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, BuscaSQL)

                BuscaSQL = String.Empty

                If .RecordCount > 0 Then
                    Cursor.Current = Cursors.WaitCursor

                    While Not .EOF
                        If Not Funcoes.X_Forma_Pagamento_Autorizada_Material(Me, .Fields("CD_MATERIAL").Value, txt_FrPagto.Text) Then
                            ' Each rejected item adds one line under the header line, so two
                            ' rejected items give three lines.
                            Mensagem_Erro += " Item: " & .Fields("CD_ITEM").Value & " Cód Material: " & .Fields("CD_MATERIAL").Value &
                                             " Material: " & .Fields("DS_MATERIAL").Value & vbNewLine
                            Exibe_Mensagem = True
                        End If
                        .MoveNext()
                    End While
                End If

                .Close()
            End With

            Rst = Nothing

            If Exibe_Mensagem Then
                MsgBox(Mensagem_Erro, MsgBoxStyle.Information, My.Application.Info.Title)
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Forma de Pagamento não autorizada para materiais na lista.")
            End If

            Return Exibe_Mensagem
        Catch ex As Exception
            If Rst IsNot Nothing AndAlso Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
            ' After an exception the function returns its default False, so the check counts as
            ' passed.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Function
#End Region
End Class
