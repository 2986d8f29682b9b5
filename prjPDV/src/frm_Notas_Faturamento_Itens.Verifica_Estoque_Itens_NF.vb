' Checks whether the quantity on each row of the item grid fits the stock on hand, and wires two
' buttons on the item form. Verifica_Estoque_Itens_NF goes through dgv_Detalhamento one row at a
' time. For each row it asks TBL_CME whether stock applies, then queries kardex views for the
' material or lot balance. When the shared X_Controle_por_Almoxarifado flag is 1, it also queries
' the warehouse balance. Each shortfall is added to a single message that is shown once after the
' loop. One ADODB recordset, Tabela, is reused for every query and has to be closed before it is
' reopened.
Imports System.Math
Imports ADODB

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when no row produced a shortfall message. When an exception is caught, the
    ''' function name is never assigned, so the result falls back to the Boolean default, False.
    ''' </summary>
    Private Function Verifica_Estoque_Itens_NF() As Boolean

        Dim Tabela As ADODB.Recordset = Nothing

        Try

            ' These variables carry one grid row's values into the SQL text. Lot, warehouse and
            ' quantity are kept as numeric strings and converted implicitly wherever they are
            ' compared with numbers.
            Dim Codigo_CME As Long = 0
            Dim Codigo_Material As Long = 0
            Dim Codigo_Filial As Long = 0
            Dim Quantidade As String = "0"
            Dim Codigo_Lote As String = "0"
            Dim Codigo_Almoxarifado As String = "0"
            Dim Valida As Boolean = True
            Dim Mensagem As String = ""

            ' The branch comes from the parent form's text box. Empty or non-numeric text makes
            ' CDbl throw, which ends the whole check through the Catch with a False result.
            Codigo_Filial = CDbl(frm_Notas_Faturamento.ed_Filial.Text)

            For i As Integer = 0 To dgv_Detalhamento.RowCount - 1

                ' Convert.ToString turns Nothing or DBNull into an empty string, and Val of that
                ' is 0. A row without a material therefore queries material 0 and does not throw.
                Codigo_Material = Val(Convert.ToString(dgv_Detalhamento.Rows(i).Cells.Item("CD_MATERIAL").Value))

                ' Any non-numeric cell is replaced by zero. A CME of 0 means stock is processed, a
                ' lot of 0 selects the plain material query, and a warehouse of 0 skips the
                ' warehouse check.
                If Not IsNumeric(dgv_Detalhamento.Rows(i).Cells.Item("CD_CME").Value) Then
                    Codigo_CME = "0"
                Else
                    Codigo_CME = dgv_Detalhamento.Rows(i).Cells.Item("CD_CME").Value
                End If

                If Not IsNumeric(dgv_Detalhamento.Rows(i).Cells.Item("NR_QUANTIDADE").Value) Then
                    Quantidade = "0"
                Else
                    Quantidade = dgv_Detalhamento.Rows(i).Cells.Item("NR_QUANTIDADE").Value
                End If

                If Not IsNumeric(dgv_Detalhamento.Rows(i).Cells.Item("CD_LOTE").Value) Then
                    Codigo_Lote = "0"
                Else
                    Codigo_Lote = dgv_Detalhamento.Rows(i).Cells.Item("CD_LOTE").Value
                End If

                If Not IsNumeric(dgv_Detalhamento.Rows(i).Cells.Item("CD_ALMOXARIFADO").Value) Then
                    Codigo_Almoxarifado = "0"
                Else
                    Codigo_Almoxarifado = dgv_Detalhamento.Rows(i).Cells.Item("CD_ALMOXARIFADO").Value
                End If

                If Not IsNumeric(Codigo_Lote) Then
                    Codigo_Lote = "0"
                End If

                If Not IsNumeric(Codigo_Almoxarifado) Then
                    Codigo_Almoxarifado = "0"
                End If

                ' DoEvents lets the status bar repaint while the loop is still running on the UI
                ' thread.
                frm_Principal.st_Status.Text = "Aguarde... Verificando Natureza Processa Estoque."
                Application.DoEvents()

                Dim Processa_CME As Boolean = False

                ' When a CME is given, its X_ESTOQUE flag decides whether this row is checked at
                ' all. Rows without a CME are always checked.
                If Codigo_CME > 0 Then
                    Processa_CME = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_ESTOQUE", "TBL_CME", "CD_CME = " & Codigo_CME, "", "", False)
                Else
                    Processa_CME = True
                End If

                If Processa_CME Then

                    frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque Disponível."
                    Application.DoEvents()

                    Tabela = New ADODB.Recordset
                    Dim SQL As String = ""

                    With Tabela

                        .ActiveConnection = CnBanco
                        ' A client-side cursor makes RecordCount return the real row count rather
                        ' than -1, and the checks below depend on that.
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Codigo_Lote is a string here, so it is converted to a number for this
                        ' comparison. With no lot, the material's total in the branch is read from
                        ' SEL_CONSULTA_ESTOQUE_KARDEX. With a lot, entries minus exits are summed
                        ' for that lot, filtered also by the shared Codigo_Empresa.
                        If Codigo_Lote <= 0 Then
                            SQL = "SELECT CD_MATERIAL, DS_MATERIAL, NR_ESTOQUE AS NR_ESTOQUE_DISPONIVEL FROM DBO.SEL_CONSULTA_ESTOQUE_KARDEX WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_MATERIAL = " & Codigo_Material
                        Else
                            SQL = "SELECT CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL, SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE_DISPONIVEL " &
                                  "FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_LOTES WHERE (CD_MATERIAL = " & Codigo_Material & ") AND (CD_LOTE = " & Codigo_Lote & ") " &
                                  "AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") GROUP BY CD_LOTE, DS_LOTE, CD_MATERIAL, DS_MATERIAL"
                        End If

                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Tabela, SQL)

                        SQL = String.Empty

                        If .RecordCount > 0 Then

                            If Codigo_Lote <= 0 Then

                                ' Quantidade is converted from text for the comparison. For
                                ' example, 5 in stock against a quantity of "8" gives 5 < 8, so
                                ' this row's details are appended.
                                If CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < Quantidade Then

                                    ' Only the first shortfall gets a heading line, and the
                                    ' heading comes from whichever check failed first. Later
                                    ' shortfalls are appended after a blank line, with details
                                    ' only.
                                    If Trim(Mensagem) <> "" Then
                                        Mensagem = Mensagem & vbNewLine & vbNewLine & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value &
                                                   vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                    .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value
                                    Else
                                        Mensagem = "Quantidade Solicitada Indisponível no Estoque." & vbNewLine & vbNewLine & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value &
                                                   vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                    .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value
                                    End If

                                End If

                            Else

                                ' This is the same test as the material branch, but the lot's code
                                ' and description are added so the user can see which lot fell
                                ' short.
                                If CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < Quantidade Then

                                    If Trim(Mensagem) <> "" Then
                                        Mensagem = Mensagem & vbNewLine & vbNewLine & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value &
                                                   vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                    .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine & "LOTE: " & .Fields("CD_LOTE").Value & " - " & .Fields("DS_LOTE").Value
                                    Else
                                            Mensagem = "Quantidade Solicitada Indisponível no Lote." & vbNewLine & vbNewLine & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value &
                                                   vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                    .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine & "LOTE: " & .Fields("CD_LOTE").Value & " - " & .Fields("DS_LOTE").Value
                                    End If

                                End If

                            End If

                        Else

                            ' By this point Codigo_Lote always holds numeric text. So any empty
                            ' result, with or without a lot, adds an entry showing the literal
                            ' "0,00" as the available stock, and the codes come from the grid
                            ' instead of the database.
                            If IsNumeric(Codigo_Lote) Then

                                If Trim(Mensagem) <> "" Then
                                    Mensagem = Mensagem & vbNewLine & vbNewLine & "Estoque Disponível: " & "0,00" &
                                               vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                Codigo_Material & vbNewLine & "LOTE: " & Codigo_Lote
                                Else
                                    Mensagem = "Não Existe Estoque para o Lote Solicitado." & vbNewLine & vbNewLine & "Estoque Disponível: " & "0,00" &
                                               vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                Codigo_Material & vbNewLine & "LOTE: " & Codigo_Lote
                                End If

                            End If

                        End If

                        ' The warehouse check runs in addition to the material or lot check, so
                        ' one row can add two entries to the message.
                        If X_Controle_por_Almoxarifado = 1 Then

                            If Codigo_Almoxarifado > 0 Then

                                ' The open recordset from the first query is closed here, because
                                ' ADO raises an error when an open recordset is opened again.
                                ' State 1 is adStateOpen.
                                If .State = 1 Then .Close()

                                ' This sums entries minus exits for the material in this
                                ' warehouse, branch and company, grouped to a single row per
                                ' warehouse.
                                SQL = "SELECT CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL, SUM(NR_ENTRADA) - SUM(NR_SAIDA) AS NR_ESTOQUE_DISPONIVEL " &
                                      "FROM DBO.SEL_MATERIAIS_KARDEX_ESTOQUE_ALMOXARIFADO WHERE (CD_MATERIAL = " & Codigo_Material &
                                      ") AND (CD_ALMOXARIFADO = " & Codigo_Almoxarifado & ") AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa &
                                      ") GROUP BY CD_ALMOXARIFADO, DS_ALMOXARIFADO, CD_MATERIAL, DS_MATERIAL"

                                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Tabela, SQL)

                                SQL = String.Empty

                                ' A warehouse with no kardex rows at all is reported as zero
                                ' stock, using the grid's codes, just as in the lot case above.
                                If .RecordCount > 0 Then

                                    If CDbl(.Fields("NR_ESTOQUE_DISPONIVEL").Value) < Quantidade Then

                                        If Trim(Mensagem) <> "" Then
                                            Mensagem = Mensagem & vbNewLine & vbNewLine & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value &
                                                       vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                        .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine & "ALMOXARIFADO: " & .Fields("CD_ALMOXARIFADO").Value & " - " & .Fields("DS_ALMOXARIFADO").Value
                                        Else
                                                Mensagem = "Quantidade Solicitada Indisponível no Almoxarifado." & vbNewLine & vbNewLine & "Estoque Disponível: " & .Fields("NR_ESTOQUE_DISPONIVEL").Value &
                                                       vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                        .Fields("CD_MATERIAL").Value & " - " & .Fields("DS_MATERIAL").Value & vbNewLine & "ALMOXARIFADO: " & .Fields("CD_ALMOXARIFADO").Value & " - " & .Fields("DS_ALMOXARIFADO").Value
                                        End If

                                    End If

                                Else

                                        If Trim(Mensagem) <> "" Then
                                            Mensagem = Mensagem & vbNewLine & vbNewLine & "Estoque Disponível: " & "0,00" &
                                                   vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                    Codigo_Material & vbNewLine & "ALMOXARIFADO: " & Codigo_Almoxarifado
                                        Else
                                            Mensagem = "Não Existe Estoque para o Almoxarifado Solicitado." & vbNewLine & vbNewLine & "Estoque Disponível: " & "0,00" &
                                                       vbNewLine & "Quantidade Solicitada: " & Quantidade & vbNewLine & "PRODUTO: " &
                                                        Codigo_Material & vbNewLine & "ALMOXARIFADO: " & Codigo_Almoxarifado
                                        End If


                                End If

                            End If

                        End If

                        ' Closes whichever query ran last, so the next row can reopen the same
                        ' object.
                        .Close()

                    End With

                    Tabela = Nothing

                    ' The shared frm_Chamou is cleared and the status bar is reset after each row
                    ' that was checked.
                    frm_Chamou = ""
                    frm_Principal.st_Status.Text = "Pronto."

                End If

            Next

            ' The message is shown once, after every row has been checked, so all shortfalls reach
            ' the user together.
            If Trim(Mensagem) <> "" Then
                Valida = False
                MsgBox(Mensagem, vbExclamation, My.Application.Info.Title)
            End If

            Verifica_Estoque_Itens_NF = Valida

        Catch ex As Exception
            ' Any exception goes to Trata_Erros along with this function's name. Closing Tabela
            ' afterwards makes sure a failed query does not leave the recordset open.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            If Tabela IsNot Nothing AndAlso Tabela.State = 1 Then Tabela.Close()
        End Try

    End Function

    Private Sub btn_Detalhamento_Controle_Exportacao_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Controle_Exportacao.Click

    End Sub

    Private Sub btn_Excluir_Item_Click(sender As Object, e As EventArgs) Handles btn_Excluir_Item.Click

        Try
            ' Sends the key that Busca_Descricao_Tecla maps to Cd_Excluir, in braces in SendKeys
            ' syntax. Clicking the button therefore goes through the same handling as pressing
            ' that key on the form.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Excluir_Multiplos_Click(sender As Object, e As EventArgs) Handles btn_Excluir_Multiplos.Click

    End Sub

End Class
