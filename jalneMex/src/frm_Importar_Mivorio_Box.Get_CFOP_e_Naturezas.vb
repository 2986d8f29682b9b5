' Loads every row of two lookup tables from the CnBanco_Box ADODB connection into the form's
' in-memory lists Lista_CFOP and Lista_Natureza, which later code can search without going back to
' the database. Both routines follow the same steps: post a status message, open a read-only query
' on the form-level recordset TbPesquisa_Dados, copy each non-null column into a new row object,
' add it to the list, then close the recordset and set it to Nothing. Because they share that one
' recordset field, they should run one after the other, never overlapped. Errors are caught,
' reported through Trata_Erros with the routine name, and not rethrown.
Imports nMivorio.Utils.Dates
Imports System
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Core = Mivorio.Empresarial.Repositorio.Core
Imports DBO = Mivorio.Empresarial.Repositorio.DBO
Imports MSCOMCTL = MRG.Controls.UI
Imports nMivorio.Configuracoes
Imports nMivorio.Utils
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Utilitarios


Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region "Subroutines"

    ''' <summary>
    ''' Rebuilds Lista_CFOP from scratch, so any earlier contents are dropped on each call. If an
    ''' error occurs partway through, the list keeps only the rows added before the failure.
    ''' </summary>
    Private Sub Get_CFOP()
        Try
            ' Holds the row being filled. A fresh instance is created after each Add, so every
            ' list entry is a separate object rather than many references to one.
            Dim Odt_CFOP As New CFOP_QE
            Lista_CFOP = New List(Of CFOP_QE)

            ' A new recordset is assigned to the shared form field, replacing whatever it held
            ' before.
            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando CFOP - PE."
            ' DoEvents lets the status label repaint before the query blocks the UI thread. It
            ' also processes any other pending window events at this point.
            Application.DoEvents()

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' A client-side cursor makes RecordCount return the real row count. ADO serves
                ' client cursors as static, so the dynamic cursor type requested in Open is not
                ' what is actually used.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim sSql As String
                sSql = "SELECT * FROM DBO.TBL_CFOP"
                .Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                sSql = String.Empty

                ' With zero rows, EOF is already true, so the loop would be skipped anyway. The
                ' check only makes the empty case explicit.
                If .RecordCount > 0 Then
                    While Not .EOF

                        ' Each IsDBNull guard avoids assigning DBNull to a typed property, which
                        ' would throw. When a column is NULL, the property keeps the default of
                        ' the freshly created object.
                        If Not IsDBNull(.Fields("CD_CFOP").Value) Then Odt_CFOP.CD_CFOP = .Fields("CD_CFOP").Value
                        If Not IsDBNull(.Fields("DS_CFOP_DENTRO").Value) Then Odt_CFOP.DS_CFOP_DENTRO = .Fields("DS_CFOP_DENTRO").Value
                        If Not IsDBNull(.Fields("DS_CFOP_FORA").Value) Then Odt_CFOP.DS_CFOP_FORA = .Fields("DS_CFOP_FORA").Value
                        If Not IsDBNull(.Fields("DS_NATUREZA_OPERACAO").Value) Then Odt_CFOP.DS_NATUREZA_OPERACAO = .Fields("DS_NATUREZA_OPERACAO").Value
                        If Not IsDBNull(.Fields("DS_NATUREZA_RESUMIDA").Value) Then Odt_CFOP.DS_NATUREZA_RESUMIDA = .Fields("DS_NATUREZA_RESUMIDA").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Odt_CFOP.DS_OBS = .Fields("DS_OBS").Value

                        ' The filled object is added before the variable is pointed at a new one.
                        ' Reversing these two lines would add empty objects to the list.
                        Lista_CFOP.Add(Odt_CFOP)
                        Odt_CFOP = New CFOP_QE
                        ' Without MoveNext, EOF never becomes true and the loop never ends.
                        .MoveNext()
                    End While
                End If

                ' Close, then clearing the field, leaves TbPesquisa_Dados as Nothing for the next
                ' routine, which creates its own.
                .Close()
                TbPesquisa_Dados = Nothing
            End With

        Catch ex As Exception
            ' The recordset may still be Nothing, or already closed, when the error happens.
            ' Calling Close only in the open state avoids raising a second exception inside the
            ' handler.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            ' The message is shown with the routine name appended. Since the exception is
            ' swallowed, the caller carries on with whatever partial list was built.
            Trata_Erros(ex.Message & vbNewLine &
                                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as Get_CFOP, applied to the natureza table. It rebuilds Lista_Natureza on every
    ''' call.
    ''' </summary>
    Private Sub Get_Naturezas()
        Try
            Dim Odt_Trans As New Naturezas_QE
            Lista_Natureza = New List(Of Naturezas_QE)

            TbPesquisa_Dados = New ADODB.Recordset
            st_Status.Text = "Aguarde... Carregando Naturezas Estoque - PE."
            Application.DoEvents()

            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim sSql As String
                sSql = "SELECT * FROM DBO.TBL_NATUREZAS"
                .Open(sSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                sSql = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF

                        ' Column and property names differ here: CD_NATUREZA fills CD_CME, and
                        ' later DS_NATUREZA fills DS_CME. Keep this mapping if either side is
                        ' renamed.
                        If Not IsDBNull(.Fields("CD_NATUREZA").Value) Then Odt_Trans.CD_CME = .Fields("CD_NATUREZA").Value
                        If Not IsDBNull(.Fields("CD_EMPRESA").Value) Then Odt_Trans.CD_EMPRESA = .Fields("CD_EMPRESA").Value
                        If Not IsDBNull(.Fields("CD_TRANSACAO").Value) Then Odt_Trans.CD_TRANSACAO = .Fields("CD_TRANSACAO").Value
                        If Not IsDBNull(.Fields("CD_CFOP_CONTRIBUINTE").Value) Then Odt_Trans.CD_CFOP_CONTRIBUINTE = .Fields("CD_CFOP_CONTRIBUINTE").Value
                        If Not IsDBNull(.Fields("CD_CFOP_NAO_CONTRIBUINTE").Value) Then Odt_Trans.CD_CFOP_NAO_CONTRIBUINTE = .Fields("CD_CFOP_NAO_CONTRIBUINTE").Value
                        If Not IsDBNull(.Fields("CD_CFOP_SERVICO").Value) Then Odt_Trans.CD_CFOP_SERVICO = .Fields("CD_CFOP_SERVICO").Value
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_IPI_ENTRADA").Value) Then Odt_Trans.CD_SITTRIBUTARIA_IPI_ENTRADA = .Fields("CD_SITTRIBUTARIA_IPI_ENTRADA").Value
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value) Then Odt_Trans.CD_SITTRIBUTARIA_IPI_SAIDA = .Fields("CD_SITTRIBUTARIA_IPI_SAIDA").Value
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value) Then Odt_Trans.CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA = .Fields("CD_SITTRIBUTARIA_PIS_COFINS_ENTRADA").Value
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value) Then Odt_Trans.CD_SITTRIBUTARIA_PIS_COFINS_SAIDA = .Fields("CD_SITTRIBUTARIA_PIS_COFINS_SAIDA").Value
                        If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value) Then Odt_Trans.CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS = .Fields("CD_TABELA_SPED_TIPO_CREDITO_PIS_COFINS").Value
                        If Not IsDBNull(.Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value) Then Odt_Trans.CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS = .Fields("CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS").Value
                        If Not IsDBNull(.Fields("DS_SITTRIBUTARIA").Value) Then Odt_Trans.DS_SITTRIBUTARIA = .Fields("DS_SITTRIBUTARIA").Value
                        If Not IsDBNull(.Fields("DS_NATUREZA").Value) Then Odt_Trans.DS_CME = .Fields("DS_NATUREZA").Value
                        If Not IsDBNull(.Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value) Then Odt_Trans.DS_EXTENSAO_CONTABIL_AVISTA = .Fields("DS_EXTENSAO_CONTABIL_AVISTA").Value

                        ' The NR_ and X_ columns are copied as stored. Any type conversion happens
                        ' implicitly on assignment, so a stored value that the property type
                        ' cannot accept will raise and end the load.
                        If Not IsDBNull(.Fields("NR_MOD_BC").Value) Then Odt_Trans.NR_MOD_BC = .Fields("NR_MOD_BC").Value
                        If Not IsDBNull(.Fields("NR_MOD_BCST").Value) Then Odt_Trans.NR_MOD_BCST = .Fields("NR_MOD_BCST").Value
                        If Not IsDBNull(.Fields("NR_TRIBUTACAO_ISSQN").Value) Then Odt_Trans.NR_TRIBUTACAO_ISSQN = .Fields("NR_TRIBUTACAO_ISSQN").Value
                        If Not IsDBNull(.Fields("CD_SITTRIBUTARIA_ISS").Value) Then Odt_Trans.CD_SITTRIBUTARIA_ISS = .Fields("CD_SITTRIBUTARIA_ISS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_BASE_ICMS").Value) Then Odt_Trans.DS_REGRA_BASE_ICMS = .Fields("DS_REGRA_BASE_ICMS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_VALOR_ICMS").Value) Then Odt_Trans.DS_REGRA_VALOR_ICMS = .Fields("DS_REGRA_VALOR_ICMS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_BASE_IPI").Value) Then Odt_Trans.DS_REGRA_BASE_IPI = .Fields("DS_REGRA_BASE_IPI").Value
                        If Not IsDBNull(.Fields("DS_REGRA_VALOR_IPI").Value) Then Odt_Trans.DS_REGRA_VALOR_IPI = .Fields("DS_REGRA_VALOR_IPI").Value
                        If Not IsDBNull(.Fields("DS_REGRA_BASE_PIS").Value) Then Odt_Trans.DS_REGRA_BASE_PIS = .Fields("DS_REGRA_BASE_PIS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_VALOR_PIS").Value) Then Odt_Trans.DS_REGRA_VALOR_PIS = .Fields("DS_REGRA_VALOR_PIS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_BASE_COFINS").Value) Then Odt_Trans.DS_REGRA_BASE_COFINS = .Fields("DS_REGRA_BASE_COFINS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_VALOR_COFINS").Value) Then Odt_Trans.DS_REGRA_VALOR_COFINS = .Fields("DS_REGRA_VALOR_COFINS").Value
                        If Not IsDBNull(.Fields("CD_TIPO_BASE_INSS").Value) Then Odt_Trans.CD_TIPO_BASE_INSS = .Fields("CD_TIPO_BASE_INSS").Value
                        If Not IsDBNull(.Fields("DS_REGRA_OBS_ITEM").Value) Then Odt_Trans.DS_REGRA_OBS_ITEM = .Fields("DS_REGRA_OBS_ITEM").Value
                        If Not IsDBNull(.Fields("X_ESTOQUE").Value) Then Odt_Trans.X_ESTOQUE = .Fields("X_ESTOQUE").Value
                        If Not IsDBNull(.Fields("X_FATURAMENTO").Value) Then Odt_Trans.X_FATURAMENTO = .Fields("X_FATURAMENTO").Value
                        If Not IsDBNull(.Fields("X_CUSTO_MEDIO").Value) Then Odt_Trans.X_CUSTO_MEDIO = .Fields("X_CUSTO_MEDIO").Value
                        If Not IsDBNull(.Fields("X_DESABILITA_CALCULO_IMPOSTOS").Value) Then Odt_Trans.X_DESABILITA_CALCULO_IMPOSTOS = .Fields("X_DESABILITA_CALCULO_IMPOSTOS").Value
                        If Not IsDBNull(.Fields("X_TOTAL_PRODUTO_NFE").Value) Then Odt_Trans.X_TOTAL_PRODUTO_NFE = .Fields("X_TOTAL_PRODUTO_NFE").Value
                        If Not IsDBNull(.Fields("X_SITTRIBUTARIA").Value) Then Odt_Trans.X_SITTRIBUTARIA = .Fields("X_SITTRIBUTARIA").Value

                        ' As in Get_CFOP, adding before re-creating the object keeps each list
                        ' entry distinct.
                        Lista_Natureza.Add(Odt_Trans)
                        Odt_Trans = New Naturezas_QE
                        .MoveNext()
                    End While
                End If

                ' Closing and releasing here leaves the shared recordset field empty once the
                ' natureza load finishes.
                .Close()
                TbPesquisa_Dados = Nothing
            End With

        Catch ex As Exception
            ' This mirrors the Get_CFOP handler: close only if still open, then report with the
            ' routine name without rethrowing.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Trata_Erros(ex.Message & vbNewLine &
                                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
