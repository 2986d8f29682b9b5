' Event handlers for the budget form's lookup fields: work (obra), contact, currency, budget type,
' price table, email and exchange-rate value, plus a helper that looks up an ICMS reduction
' percentage. Each code field uses the same steps: GotFocus and LostFocus call ComFocus and
' SemFocus, KeyPress passes each key through Numeros, and the search key Cd_Campo_Pesq opens the
' field's search form. Validating then queries the typed code over the shared connection CnBanco
' and either fills the matching description label or sets an ErrorProvider message and cancels the
' focus change. The search buttons set the shared frm_Nome or frm_Chamou before calling
' Centra_Pesquisa, so the caller is recorded before the search form opens.
Imports ADODB

Imports Microsoft.VisualBasic.FileIO

Imports System.Data.SqlClient

Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.SuporteOnline

Imports System.ComponentModel
Imports Mivorio.Empresarial.Design

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq runs the same search as clicking btn_Obra; the
    ''' KeyEventArgs is passed on as the click's EventArgs.
    ''' </summary>
    Private Sub txt_Obra_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Obra.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Obra_Click(sender, e)
        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the handler's own name, found by
            ' reflection, so the log shows which event failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Checks that a typed work code exists and shows its description; cancelling keeps focus in
    ''' the box until the code is valid or cleared.
    ''' </summary>
    Private Sub txt_Obra_Validating(sender As Object, e As CancelEventArgs) Handles txt_Obra.Validating
        Try
            ' When the text equals txt_DescCampo, the handler returns at once, so no query runs
            ' and the label and error state stay as they are.
            If txt_Obra.Text = txt_DescCampo Then Exit Sub
            ' Non-numeric text, including an empty box, is not rejected: the Else branch only
            ' clears the label and any error, so emptying the box is how the user drops the work.
            If IsNumeric(txt_Obra.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Obra."
                ' DoEvents lets the status bar repaint the waiting message before the query blocks
                ' the UI thread.
                Application.DoEvents()
                Dim oCmd As String
                Dim Mr_Obra As Recordset
                Mr_Obra = New Recordset
                With Mr_Obra
                    .ActiveConnection = CnBanco
                    ' 3 is the ADO client-side cursor, which loads the rows locally so RecordCount
                    ' below gives a real count instead of -1.
                    .CursorLocation = 3
                    oCmd = "SELECT DS_OBRA FROM DBO.TBL_OBRAS WHERE CD_OBRA = " & txt_Obra.Text
                    ' Open is retried as long as Get_DeadLock returns True. When it returns False
                    ' the loop ends without an open recordset, and the RecordCount access that
                    ' follows raises an error that the outer Catch reports.
                    Do While True
                        Try
                            .Open(oCmd, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit Do
                        Catch ex As Exception
                            If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message & vbNewLine & "Comando: " & oCmd) = False Then Exit Do
                        End Try
                    Loop
                    oCmd = ""
                    ' No row for the code: the box is flagged and e.Cancel = True stops focus from
                    ' leaving it.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Obra.Text = .Fields("DS_OBRA").Value
                        ' Passing an empty message clears any error left on the box by an earlier
                        ' failed lookup.
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
                    End If
                    ' The recordset is closed only after the description has been copied into the
                    ' label.
                    .Close()
                End With
                Mr_Obra = Nothing
            Else
                lbl_Obra.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The suffix added to frm_Nome is what tells apart the fields that all open the same
    ''' frm_PesqPadrao (_Obras, _Moeda, _Tipo_Orcamento); it is assigned before Centra_Pesquisa so
    ''' it is in place when the search form opens.
    ''' </summary>
    Private Sub btn_Obra_Click(sender As Object, e As EventArgs) Handles btn_Obra.Click
        Try
            frm_Nome = Me.Name & "_Obras"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Obras")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio.Click
        ' When Set_Registro_Bloqueado returns True, the handler stops before any unit value is
        ' recalculated from average cost.
        If Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) Then Exit Sub

        Call Atualizar_Valor_Unitario_Com_Base_Custo_Medio()
    End Sub
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto.Click
        ' Uses the same lock check as the average-cost button, then recalculates unit values from
        ' the product's registered sale price.
        If Set_Registro_Bloqueado(True, 1, TbOrcamentos, Me) Then Exit Sub

        Call Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto(True, True)
    End Sub
    Private Sub btn_Importar_Lancamentos_Anteriores_Click(sender As Object, e As EventArgs) Handles btn_Importar_Lancamentos_Anteriores.Click
    End Sub
    Private Sub btn_Importar_Doc_Click(sender As Object, e As EventArgs) Handles btn_Importar_Doc.Click
        ' Import is offered only once lbl_Cod holds a numeric code. frm_Chamou, not frm_Nome,
        ' records the calling form here.
        If IsNumeric(lbl_Cod.Text) Then
            frm_Chamou = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Importar_Arquivos)
        End If
    End Sub
    Private Sub txt_Contato_GotFocus(sender As Object, e As EventArgs) Handles txt_Contato.GotFocus
        ' The second argument is the hint text passed to ComFocus; the third is 1 here, while the
        ' email, currency and rate fields pass False.
        Call ComFocus(txt_Contato, "Código do Obra.", 1)
    End Sub
    Private Sub txt_Contato_LostFocus(sender As Object, e As EventArgs) Handles txt_Contato.LostFocus
        Call SemFocus(txt_Contato, 1)
    End Sub
    Private Sub txt_Contato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Contato.KeyPress
        ' The typed character is replaced by whatever code Numeros returns for it, so any
        ' filtering of the key happens inside Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Contato_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Contato.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Contato_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup as the work field, against TBL_ENTIDADES_CONTATOS. The query matches on the
    ''' contact code alone and does not filter by the client in txt_Cliente.
    ''' </summary>
    Private Sub txt_Contato_Validating(sender As Object, e As CancelEventArgs) Handles txt_Contato.Validating
        Try
            If txt_Contato.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Contato.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Contato."
                Application.DoEvents()
                Dim oCmd As String
                Dim Mr_Obra As Recordset
                Mr_Obra = New Recordset
                With Mr_Obra
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                    oCmd = "SELECT DS_CONTATO FROM DBO.TBL_ENTIDADES_CONTATOS WHERE CD_CONTATO = " & txt_Contato.Text
                    Do While True
                        Try
                            .Open(oCmd, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit Do
                        Catch ex As Exception
                            ' Same deadlock retry as the work lookup. A False from Get_DeadLock
                            ' leaves the recordset closed and sends control to the outer Catch.
                            If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message & vbNewLine & "Comando: " & oCmd) = False Then Exit Do
                        End Try
                    Loop
                    oCmd = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Contato, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Contato.Text = .Fields("DS_CONTATO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Contato, "")
                    End If
                    .Close()
                End With
                Mr_Obra = Nothing
            Else
                lbl_Contato.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Contato, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The contact search needs a numeric client first. Without one, txt_Cliente is flagged and the
    ''' search form is not opened.
    ''' </summary>
    Private Sub btn_Contato_Click(sender As Object, e As EventArgs) Handles btn_Contato.Click
        Try
            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Cliente é Obrigatório")
                Exit Sub
            End If
            ' Unlike the other search buttons, frm_Nome gets the bare form name, and a dedicated
            ' form, frm_Pesq_Contatos, is opened instead of frm_PesqPadrao.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_Pesq_Contatos, "frm_Contatos")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Email_GotFocus(sender As Object, e As EventArgs) Handles txt_Email.GotFocus
        Call ComFocus(txt_Email, "Endereço de Email.", False)
    End Sub
    Private Sub txt_Email_LostFocus(sender As Object, e As EventArgs) Handles txt_Email.LostFocus
        Call SemFocus(txt_Email, 1)
    End Sub
    ''' <summary>
    ''' Email is not checked for format. Any non-blank text clears the box's error, and a blank box
    ''' leaves whatever error it already had.
    ''' </summary>
    Private Sub txt_Email_Validating(sender As Object, e As CancelEventArgs) Handles txt_Email.Validating
        If Trim(txt_Email.Text) <> "" Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Email, "")
        End If
    End Sub
    Private Sub txt_Moeda_GotFocus(sender As Object, e As EventArgs) Handles txt_Moeda.GotFocus
        Call ComFocus(txt_Moeda, "Código da Moeda.", False)
    End Sub
    Private Sub txt_Moeda_LostFocus(sender As Object, e As EventArgs) Handles txt_Moeda.LostFocus
        Call SemFocus(txt_Moeda, 1)
    End Sub
    Private Sub txt_Moeda_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Moeda.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Moeda_Click(sender, e)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Moeda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Moeda.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Same check as the other codes, but the query goes through the shared Abrir_RecordSet helper
    ''' instead of an inline retry loop, and a match also refreshes the exchange rate.
    ''' </summary>
    Private Sub txt_Moeda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Moeda.Validating
        Try
            If txt_Moeda.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Moeda.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Moeda."
                Application.DoEvents()
                Dim Mr_Moeda As New Recordset
                Dim oCmd As String
                With Mr_Moeda
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                    ' The description comes from SEL_FINANCEIRO_MOEDAS, the same source the
                    ' currency search form is opened for.
                    oCmd = "SELECT DS_MOEDA FROM DBO.SEL_FINANCEIRO_MOEDAS WHERE CD_MOEDA = " & txt_Moeda.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Mr_Moeda, oCmd)

                    oCmd = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Moeda.Text = .Fields("DS_MOEDA").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
                        ' Get_Cotacao_Moeda runs only after a code has been confirmed, so an
                        ' unknown currency never triggers a rate lookup.
                        Call Get_Cotacao_Moeda()
                    End If
                    .Close()
                End With
                Mr_Moeda = Nothing
            Else
                lbl_Moeda.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Moeda, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Moeda_Click(sender As Object, e As EventArgs) Handles btn_Moeda.Click
        Try
            frm_Nome = Me.Name & "_Moeda"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Financeiro_Moedas")
            ' The rate lookup runs right after Centra_Pesquisa returns, and only if txt_Moeda then
            ' holds a number.
            If IsNumeric(txt_Moeda.Text) Then Call Get_Cotacao_Moeda()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Tipo_Orcamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Orcamento.GotFocus
        Call ComFocus(txt_Tipo_Orcamento, "Código do Tipo de Orçamento.", 1)
    End Sub
    Private Sub txt_Tipo_Orcamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Orcamento.LostFocus
        Call SemFocus(txt_Tipo_Orcamento, 1)
    End Sub
    Private Sub txt_Tipo_Orcamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tipo_Orcamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Tipo_Orcamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo_Orcamento.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Tipo_Orcamento_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Budget-type lookup with the same inline deadlock retry and cancel-on-miss behaviour as the
    ''' work field.
    ''' </summary>
    Private Sub txt_Tipo_Orcamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tipo_Orcamento.Validating
        Try
            If txt_Tipo_Orcamento.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Tipo_Orcamento.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo Orçamento."
                Application.DoEvents()
                Dim oCmd As String
                Dim Mr_Obra As Recordset
                Mr_Obra = New Recordset
                With Mr_Obra
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                    ' The code is looked up in TBL_TIPO_ORCAMENTO, and the matching
                    ' DS_TIPO_ORCAMENTO goes to lbl_Tipo_Orcamento.
                    oCmd = "SELECT DS_TIPO_ORCAMENTO FROM DBO.TBL_TIPO_ORCAMENTO WHERE CD_TIPO_ORCAMENTO = " & txt_Tipo_Orcamento.Text
                    Do While True
                        Try
                            .Open(oCmd, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                            Exit Do
                        Catch ex As Exception
                            If Get_DeadLock(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, ex.Message & vbNewLine & "Comando: " & oCmd) = False Then Exit Do
                        End Try
                    Loop
                    oCmd = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_Tipo_Orcamento.Text = .Fields("DS_TIPO_ORCAMENTO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "")
                    End If
                    .Close()
                End With
                Mr_Obra = Nothing
            Else
                lbl_Tipo_Orcamento.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Tipo_Orcamento_Click(sender As Object, e As EventArgs) Handles btn_Tipo_Orcamento.Click
        Try
            ' The _Tipo_Orcamento suffix lets the shared frm_PesqPadrao be told apart from its
            ' work and currency uses.
            frm_Nome = Me.Name & "_Tipo_Orcamento"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Tipo_Orcamento")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tabela_Preco_GotFocus(sender As Object, e As EventArgs) Handles txt_Tabela_Preco.GotFocus
        Call ComFocus(txt_Tabela_Preco, "Código da Tabela de Preços.", 1)
    End Sub
    Private Sub txt_Tabela_Preco_LostFocus(sender As Object, e As EventArgs) Handles txt_Tabela_Preco.LostFocus
        Call SemFocus(txt_Tabela_Preco, 1)
    End Sub
    Private Sub txt_Tabela_Preco_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tabela_Preco.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Tabela_Preco_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Tabela_Preco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tabela_Preco.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Price-table lookup, opened through Abrir_RecordSet like the currency field. A miss cancels
    ''' validation; blank or non-numeric text clears the label.
    ''' </summary>
    Private Sub txt_Tabela_Preco_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tabela_Preco.Validating
        Try
            If txt_Tabela_Preco.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tabela_Preco.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço."
                Application.DoEvents()
                Dim Mr_Obra As New Recordset
                Dim oCmd As String
                With Mr_Obra
                    .ActiveConnection = CnBanco
                    .CursorLocation = 3
                    oCmd = "SELECT DS_TABELA_PRECO FROM DBO.TBL_TABELA_PRECOS WHERE CD_TABELA_PRECO = " & txt_Tabela_Preco.Text
                    ' Abrir_RecordSet receives the method and form names, the recordset and the
                    ' command, so failures are reported against this handler.
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Mr_Obra, oCmd)

                    oCmd = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
                    End If
                    .Close()
                End With
                Mr_Obra = Nothing
            Else
                lbl_Tabela_Preco.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ICMS reduction percentage of an active, non-service material matching
    ''' Cod_Produto for the current branch. If nothing matches or an error occurs, it returns the
    ''' Pr_Reducao_ICMS passed in. The parameter is ByVal, so overwriting it only changes the value
    ''' returned, never the caller's variable.
    ''' </summary>
    Private Function Validar_Reducao(ByVal Cod_Produto As String, ByVal Pr_Reducao_ICMS As String) As String
        Try
            Dim Mr_Reducao_ICMS As New Recordset
            Dim oCmd As String
            ' CD_MATERIAL is compared as a number, so a non-numeric code becomes NULL, and "=
            ' NULL" never matches in SQL. For example, "1234" is tried as a material number and as
            ' text, while "AB-12" is matched only by barcode or identification.
            Dim Cod_Material_Sql As String = If(IsNumeric(Cod_Produto), Cod_Produto, "NULL")
            ' Doubling apostrophes keeps the code inside its quoted literal; O'X becomes 'O''X'.
            Dim Cod_Produto_Sql As String = Replace(Cod_Produto, "'", "''")
            With Mr_Reducao_ICMS
                .ActiveConnection = CnBanco
                .CursorLocation = 3

                ' The branch filter accepts a material with no branch, an exact branch, or a
                ' semicolon-separated list holding the branch. For example, with Codigo_Filial
                ' "3", a CD_FILIAL_MATERIAL of "1;3" matches LIKE '%;3', "3;5" matches LIKE
                ' '3;%' and "1;3;5" matches LIKE '%;3;%'.
                oCmd = "SELECT NR_PERCENTUAL_RED_ICMS " & _
                       "FROM DBO.SEL_MATERIAIS " & _
                       "WHERE (X_SERVICO = 0) AND " & _
                       "(CD_MATERIAL = " & Cod_Material_Sql & " OR CD_CODBARRA = '" & Cod_Produto_Sql & "' OR CD_IDENTIFICACAO = '" & Cod_Produto_Sql & "') AND " & _
                       "(X_ATIVO = 1) AND " & _
                       "(" & _
                       "CD_FILIAL_MATERIAL IS NULL OR " & _
                       "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " & _
                       "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR " & _
                       "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " & _
                       "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%'" & _
                       ")"
                ' First attempt: exact match on material number, barcode or identification code.
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Mr_Reducao_ICMS, oCmd)
                oCmd = ""

                ' The second, wider search runs only when X_Pesquisa_Cod_Identificacao_Vinculado
                ' is True and the first query found nothing.
                If X_Pesquisa_Cod_Identificacao_Vinculado = True AndAlso .RecordCount = 0 Then
                    ' The same recordset object is reused, so it must be closed before it is
                    ' opened again. The State check avoids closing one that never opened.
                    If .State = ObjectStateEnum.adStateOpen Then .Close()

                    ' The text from Get_Materiais_Codigo_Identificacao is inserted before the
                    ' parenthesis that closes the code conditions. It must therefore be empty or
                    ' begin with an operator that extends that OR group, or the SQL breaks.
                    oCmd = "SELECT NR_PERCENTUAL_RED_ICMS " & _
                           "FROM DBO.SEL_MATERIAIS " & _
                           "WHERE (X_SERVICO = 0) AND " & _
                           "(CD_MATERIAL = " & Cod_Material_Sql & " OR CD_CODBARRA = '" & Cod_Produto_Sql & "' OR CD_IDENTIFICACAO = '" & Cod_Produto_Sql & "'" & Get_Materiais_Codigo_Identificacao(Cod_Produto, False, "") & ") AND " & _
                           "(X_ATIVO = 1) AND " & _
                           "(" & _
                           "CD_FILIAL_MATERIAL IS NULL OR " & _
                           "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " & _
                           "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR " & _
                           "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " & _
                           "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%'" & _
                           ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Mr_Reducao_ICMS, oCmd)
                    oCmd = ""
                End If

                ' Only the first row's percentage is used when several materials match. With no
                ' rows, the incoming value is kept.
                If .RecordCount > 0 Then Pr_Reducao_ICMS = .Fields("NR_PERCENTUAL_RED_ICMS").Value
                .Close()
            End With
            Mr_Reducao_ICMS = Nothing
            Validar_Reducao = Pr_Reducao_ICMS
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            ' Any error is logged and the caller still gets the value it passed in, so the
            ' calculation can continue with the previous percentage.
            Validar_Reducao = Pr_Reducao_ICMS
        End Try
    End Function

    Private Sub txt_VlCotacao_GotFocus(sender As Object, e As EventArgs) Handles txt_VlCotacao.GotFocus
        ' The rate field passes False as ComFocus's third argument, like the email and currency
        ' fields.
        Call ComFocus(txt_VlCotacao, "Valor da Cotação da Moeda.", False)
    End Sub
    Private Sub txt_VlCotacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlCotacao.KeyPress
        ' NumerosD also gets the current text of the active control, which is this focused rate
        ' box, so whether a key is accepted can depend on what is already typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub
    Private Sub txt_VlCotacao_LostFocus(sender As Object, e As EventArgs) Handles txt_VlCotacao.LostFocus
        Call SemFocus(txt_VlCotacao, 1)
    End Sub
    ''' <summary>
    ''' Rate edits are never rejected here: e.Cancel is not set, and any text other than
    ''' txt_DescCampo just triggers Formata_Campos to reformat the form's fields.
    ''' </summary>
    Private Sub txt_VlCotacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlCotacao.Validating
        Try
            If txt_VlCotacao.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
