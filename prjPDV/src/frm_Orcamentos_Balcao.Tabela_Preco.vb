' Handles the counter quote form's history toggle, its price-table code box and an ICMS reduction
' lookup. The price-table box takes filtered keystrokes, opens a search form on the search key or
' button, and on leaving checks the code against TBL_TABELA_PRECOS. A found code shows its
' description in the header label and clears the error. An unknown code shows an error and keeps
' focus. Validar_Reducao reads a product's ICMS reduction percentage, widening the search to
' linked identification codes when X_Pesquisa_Cod_Identificacao_Vinculado allows it. It returns
' the caller's default when nothing matches.
Imports System.ComponentModel
Imports System.Runtime.InteropServices.ComTypes
Imports nMivorio.Framework.RegistroWindows
Imports prj_PDV.Mivorio.SuporteOnline.Data.Entities
Imports Mivorio.Empresarial.Repositorio

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Private Sub btn_Historico_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Historico.Click
        Try
            ' Each click flips the tab's visibility, so two clicks restore the original state.
            If Me.tab_Principal.Visible = False Then
                Me.tab_Principal.Visible = True
            Else
                Me.tab_Principal.Visible = False
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "Tabela de Preco"
    Private Sub txt_Tabela_Preco_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tabela_Preco.GotFocus
        Call ComFocus(txt_Tabela_Preco, "Código da Tabela de Preços.", 1)
    End Sub

    Private Sub txt_Tabela_Preco_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tabela_Preco.LostFocus
        Call SemFocus(txt_Tabela_Preco, 1)
    End Sub

    Private Sub txt_Tabela_Preco_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tabela_Preco.KeyDown
        Try
            ' The search key does the same as clicking the search button.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Tabela_Preco_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tabela_Preco_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tabela_Preco.KeyPress
        ' Each typed character goes through Numeros by its character code, and the result replaces
        ' the key.
        e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
    End Sub

    Private Sub txt_Tabela_Preco_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tabela_Preco.Validating
        Try
            Dim Wcon As ADODB.Recordset   'Armazena as Consultas realizadas.
            Dim Cmd As String             'Armazena Comando Sql

            ' No lookup runs while the box holds the Variaveis.txt_DescCampo text.
            If txt_Tabela_Preco.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tabela_Preco.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço."
                ' Lets the status text paint before the query runs.
                Application.DoEvents()

                Wcon = New ADODB.Recordset
                With Wcon
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' The client cursor makes RecordCount below the real row count.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    '1) Pesquisa "txt_Tabela_Preco" ao Sair do Campo
                    Cmd = "SELECT DS_TABELA_PRECO " & _
                          "FROM DBO.TBL_TABELA_PRECOS " & _
                          "WHERE CD_TABELA_PRECO = " & txt_Tabela_Preco.Text
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Wcon, Cmd)
                    Cmd = ""
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "Nenhum Registro com este Código.")
                        ' Cancelling keeps focus in the box until a valid code is entered.
                        e.Cancel = True
                    Else
                        lbl_Tabela_Preco_Cabecalho.Text = .Fields("DS_TABELA_PRECO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
                    End If
                    .Close()
                End With
                Wcon = Nothing

            Else
                ' A non-numeric entry clears the description and the error without querying.
                lbl_Tabela_Preco_Cabecalho.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Tabela_Preco_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Tabela_Preco.Click
        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqTabela_Preco, "frm_Tabela_Precos")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Pr_Reducao_ICMS is the default that is returned when no row matches or an error occurs.
    ''' </summary>
    Private Function Validar_Reducao(ByVal Cod_Produto As String, ByVal Pr_Reducao_ICMS As String) As String
        Try
            Dim wcon As ADODB.Recordset
            Dim Cmd As String
            ' Doubling single quotes keeps the code inside its SQL literal. For example, O'X
            ' becomes O''X.
            Dim Cod_Produto_Sql As String = Replace(Cod_Produto, "'", "''")
            ' A non-numeric code becomes NULL, so CD_MATERIAL never matches and only the barcode
            ' or identification can. For example, ABC123 gives CD_MATERIAL = NULL.
            Dim Cod_Material_Sql As String = If(IsNumeric(Cod_Produto), Cod_Produto, "NULL")

            wcon = New ADODB.Recordset
            With wcon
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only active, non-service materials of this branch match. CD_FILIAL_MATERIAL is
                ' null, equal to the branch, or a semicolon list holding it. For example, 1;3;5
                ' matches branch 3 through '%;3;%', branch 1 through '1;%' and branch 5 through
                ' '%;5'.
                Cmd = "SELECT NR_PERCENTUAL_RED_ICMS " & _
                      "FROM DBO.SEL_MATERIAIS " & _
                      "WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & Cod_Material_Sql & " OR CD_CODBARRA = '" & Cod_Produto_Sql & "' OR CD_IDENTIFICACAO = '" & Cod_Produto_Sql & "') " & _
                      "AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, wcon, Cmd)
                Cmd = ""

                'Pesquisa Por Materiais Com Código de Identificação Vinculado !!!
                'Por Exemplo o Código 'X' é Referente Aos Códigos 'Y' e Z'. Se o Código 'X' for Digitado Pega o Código de Identificação 
                '(Y - Milk Max Chocolate) e Permite Vender Somente Mais o Código 'Z', Até Mesmo Porque Só o Código Z Possui Estoque, Isso Serve 
                'Para Pet Shop e Farmácia Onde Comprimidos Fechados Possuem Estoque, Porém São Vendidos Comprimidos Unitários.
                If X_Pesquisa_Cod_Identificacao_Vinculado = True AndAlso .RecordCount = 0 Then
                    ' The same recordset is reused for the second query, so it must be closed
                    ' before it is reopened.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                    ' Same filters as the first query, with the output of
                    ' Get_Materiais_Codigo_Identificacao added inside the code OR group.
                    Cmd = "SELECT NR_PERCENTUAL_RED_ICMS " & _
                          "FROM DBO.SEL_MATERIAIS " & _
                          "WHERE (X_SERVICO = 0) AND (CD_MATERIAL = " & Cod_Material_Sql & " OR CD_CODBARRA = '" & Cod_Produto_Sql & "' OR CD_IDENTIFICACAO = '" & Cod_Produto_Sql & "'" & Get_Materiais_Codigo_Identificacao(Cod_Produto, False, "") & ") " & _
                          "AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, wcon, Cmd)
                    Cmd = ""
                End If

                ' When several rows match, the first row's percentage is used.
                If .RecordCount > 0 Then
                    Pr_Reducao_ICMS = .Fields("NR_PERCENTUAL_RED_ICMS").Value
                End If
                .Close()
            End With
            wcon = Nothing
            ' Returns the percentage found, or the unchanged default.
            Return Pr_Reducao_ICMS
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
            Return Pr_Reducao_ICMS
        End Try
    End Function

End Class
