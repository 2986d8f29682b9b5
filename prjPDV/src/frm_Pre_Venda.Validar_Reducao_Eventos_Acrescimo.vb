' Looks up the ICMS reduction percentage for a product and wires the pre-sale form's surcharge and
' discount text boxes and price-table search button. Validar_Reducao queries SEL_MATERIAIS by
' material code, barcode or identification code, limited to active non-service items visible to
' the current branch. When the linked-identification flag is set and nothing is found, it runs a
' second query with an extra clause. The surcharge and discount KeyDown handlers keep the two
' values from both being above "0,00" by resetting the field being typed in.
Imports ADODB
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios
Imports System.Reflection

Partial Public Class frm_Pre_Venda
    Inherits System.Windows.Forms.Form

    Public Sub Validar_Reducao(ByVal Cod_Produto As String)

        Try

            Dim Rst_Reducao As New Recordset
            Dim T_SQL As String

            ' Doubling single quotes keeps a code such as O'X inside the SQL string literals
            ' below.
            Dim Cod_Produto_Sql As String = Replace(Cod_Produto, "'", "''")
            ' CD_MATERIAL is compared unquoted, so only an all-digit code is used as is; e.g.
            ' "00123" stays "00123", while "789AB" or an empty code becomes NULL, and an equality
            ' with NULL matches no row.
            Dim Cod_Material_Sql As String = If(Not String.IsNullOrEmpty(Cod_Produto) AndAlso Cod_Produto.All(Function(c) c >= "0"c AndAlso c <= "9"c), Cod_Produto, "NULL")

            With Rst_Reducao

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The branch filter accepts rows with no branch, an exact branch, or the branch
                ' inside a semicolon list at the middle, end or start; e.g. "01;05;07" matches
                ' branch 05 through '%;05;%'.
                T_SQL = "SELECT NR_PERCENTUAL_RED_ICMS " &
                              "FROM DBO.SEL_MATERIAIS " &
                              "WHERE (X_SERVICO = 0) AND " &
                                    "(CD_MATERIAL = " & Cod_Material_Sql & " OR " &
                                     "CD_CODBARRA = '" & Cod_Produto_Sql & "' OR " &
                                     "CD_IDENTIFICACAO = '" & Cod_Produto_Sql & "') AND " &
                                    "(X_ATIVO = 1) AND " &
                                    "(CD_FILIAL_MATERIAL IS NULL OR " &
                                     "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " &
                                     "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " &
                                     "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Reducao, T_SQL) : T_SQL = String.Empty

                ' The fallback runs only when the flag is set and the first query found no row.
                If X_Pesquisa_Cod_Identificacao_Vinculado AndAlso .RecordCount = 0 Then

                    ' State 1 is adStateOpen; the recordset is closed before it is reopened with
                    ' the new query.
                    If .State = 1 Then .Close()

                    ' Same query as above, with the text from Get_Materiais_Codigo_Identificacao
                    ' inserted inside the code OR group, just before its closing parenthesis.
                    T_SQL = "SELECT NR_PERCENTUAL_RED_ICMS " &
                              "FROM DBO.SEL_MATERIAIS " &
                              "WHERE (X_SERVICO = 0) AND " &
                                    "(CD_MATERIAL = " & Cod_Material_Sql & " OR " &
                                     "CD_CODBARRA = '" & Cod_Produto_Sql & "' OR " &
                                     "CD_IDENTIFICACAO = '" & Cod_Produto_Sql & "'" &
                                     Get_Materiais_Codigo_Identificacao(Cod_Produto, False, "") & ") AND " &
                                    "(X_ATIVO = 1) AND " &
                                    "(CD_FILIAL_MATERIAL IS NULL OR " &
                                     "CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR " &
                                     "CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR " &
                                     "CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"

                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Reducao, T_SQL) : T_SQL = String.Empty
                End If

                ' With no row Pr_Reducao_ICMS keeps its previous value; with several rows the
                ' first one is used.
                If .RecordCount > 0 Then
                    Pr_Reducao_ICMS = .Fields("NR_PERCENTUAL_RED_ICMS").Value
                End If

                .Close()
            End With

            Rst_Reducao = Nothing

        Catch ex As Exception
            ' Errors go to Trata_Erros with the method name and are not rethrown.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "FrmPesquisa"

    Private Sub btn_Tabela_Preco_Click(sender As Object, e As EventArgs) Handles btn_Tabela_Preco.Click

        Try
            ' frm_Nome receives at most the first 17 characters of the form name.
            frm_Nome = Mid(Me.Name, 1, 17)

            Call Centra_Pesquisa(frm_PesqTabela_Preco, "frm_Tabela_Precos")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "TextBox"

    Private Sub txt_VlAcrescimo_GotFocus(sender As Object, e As EventArgs) Handles txt_VlAcrescimo.GotFocus

        Call ComFocus(txt_VlAcrescimo, "Valor do Acréscimo.", 0)
    End Sub

    Private Sub txt_VlAcrescimo_LostFocus(sender As Object, e As EventArgs) Handles txt_VlAcrescimo.LostFocus

        Call SemFocus(txt_VlAcrescimo, 1)
    End Sub

    Private Sub txt_VlAcrescimo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlAcrescimo.KeyPress

        ' NumerosD gets the character code and the current text of the focused control, and its
        ' result replaces the typed character.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), ActiveControl.Text))
    End Sub

    Private Sub txt_VlAcrescimo_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles txt_VlAcrescimo.Validating

        Try
            ' When the text equals txt_DescCampo, Formata_Campos is skipped.
            If txt_VlAcrescimo.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlDesconto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlDesconto.KeyDown

        ' Both values are compared as text against "0,00"; when both are above it, the discount is
        ' reset and the surcharge stays.
        If txt_VlAcrescimo.Text > "0,00" AndAlso txt_VlDesconto.Text > "0,00" Then

            MsgBox("Já Existe Valor de Acréscimo Informado na Pré-Venda Atual!" & vbNewLine &
                   "Não é Permitido Informar Valor de Desconto.",
                   vbExclamation,
                   My.Application.Info.Title)

            txt_VlDesconto.Text = "0,00"
        End If
    End Sub

    Private Sub txt_VlAcrescimo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_VlAcrescimo.KeyDown

        ' Mirror of the discount check: here the surcharge is reset and the discount is kept.
        If txt_VlDesconto.Text > "0,00" AndAlso txt_VlAcrescimo.Text > "0,00" Then

            MsgBox("Já Existe Valor de Desconto Informado na Pré-Venda Atual!" & vbNewLine &
                   "Não é Permitido Informar Valor de Acréscimo.",
                   vbExclamation,
                   My.Application.Info.Title)

            txt_VlAcrescimo.Text = "0,00"
        End If
    End Sub

#End Region

End Class
