' Event handlers for a material search form, where typing, the field and method combos, the grid
' and the tabs start searches through Pesquisar and load stock or price-table details for the
' selected row. Load reads the system default settings to decide whether the stock panel shows.
' Shown restores the stored field and method, reads more settings and branches on the calling form
' (frm_Chamou). For some callers it copies that form's product text in and searches at once. Most
' handlers send exceptions to Trata_Erros with the handler name, so the form stays open.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports prjPDV_Funcoes.Funcoes
Imports prjPDV_Procedimentos.Procedures
Imports ADODB
Imports prjPDV_Variaveis.Variaveis
Imports prjPDV_Classes.Classes
Partial Public Class frm_PesqMateriais_Gravar_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only Enter starts a search here; every other key goes on to the KeyPress filter.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            ' The filter depends on the selected search field. Field 0 passes the character
            ' through Numeros, every other field through Letras. The returned value replaces the
            ' typed character.
            Select Case cmb_Campos.SelectedIndex
                Case 0 'codigo
                    ' The character goes in as its numeric code, and the number Numeros returns is
                    ' turned back into a Char.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case Else 'se não for código, então apenas letras 
                    e.KeyChar = CChar(Letras(e.KeyChar))
            End Select
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            ' Changing the method only searches again when the text is not blank, so an empty
            ' search never runs from this event.
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                ' Fields 0 and 3 lock the method combo. Any field change clears the text, because
                ' KeyPress accepts different characters for each field.
                Case 0, 3
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select
            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        ' Works as a pair with ComFocus in GotFocus, passing 1 here and 0 there.
        SemFocus(txt_Texto, 1)
    End Sub

    Private Sub frm_PesqMateriais_Gravar_Itens_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Alinha_Header()

            Carrega_Configuracoes_Filial()

            ' Clears the previous results before the form is shown.
            Ds_Pesquisa.Clear()

            Dim Ds_Configuracoes_Padrao_Sistema As New DataSet
            Ds_Configuracoes_Padrao_Sistema = Get_Configuracoes_Padrao_Sistema()

            ' The flag is read only when the settings query returns a table with at least one row.
            ' Otherwise X_Exibir_Estoque keeps its previous value. CBool fails on text it cannot
            ' convert, which jumps to Trata_Erros and skips the panel step.
            If Ds_Configuracoes_Padrao_Sistema.Tables.Count > 0 Then
                If Ds_Configuracoes_Padrao_Sistema.Tables(0).Rows.Count > 0 Then
                    X_Exibir_Estoque = CBool(Ds_Configuracoes_Padrao_Sistema.Tables(0).Rows(0)("X_EXIBIR_ESTOQUE_PESQUISA_MATERIAIS").ToString)
                End If
            End If

            If X_Exibir_Estoque = True Then
                pnl_Estoque.Visible = True
            Else
                pnl_Estoque.Visible = False
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_PesqMateriais_Gravar_Itens_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()
            Dicas_BarraMenu(Me, Nav_Bar)
            Carrega_Configuracoes_Formulario(Me)

            ' With no caller recorded, this form's own name is used, so none of the caller cases
            ' below match.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Setting SelectedIndex fires the combo handlers in this order. The field change
            ' clears the text, and then the method change sees blank text and does not search. The
            ' index only changes if it differs from the current one.
            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

            Dim Ds_Configuracoes_Padrao_Sistema As New DataSet
            Ds_Configuracoes_Padrao_Sistema = Get_Configuracoes_Padrao_Sistema()

            ' Same empty-result guard as in Load. A missing row leaves both flags unchanged.
            If Ds_Configuracoes_Padrao_Sistema.Tables.Count > 0 Then
                If Ds_Configuracoes_Padrao_Sistema.Tables(0).Rows.Count > 0 Then
                    X_Pesquisa_Cod_Identificacao_Vinculado = CBool(Ds_Configuracoes_Padrao_Sistema.Tables(0).Rows(0)("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString)
                    X_Cod_Identificacao_OBS = CBool(Ds_Configuracoes_Padrao_Sistema.Tables(0).Rows(0)("X_IDENTIFICACAO_MATERIAL_OBS").ToString)
                End If
            End If

            ' Each case handles one calling form. Any other caller skips straight to the reset and
            ' the conditional search.
            Select Case frm_Chamou

                Case "frm_Rel_Compras"
                    ' Names the report field that Get_Campo_Digitado_Relatorios works with. It is
                    ' cleared again after this Select.
                    txt_Relatorio = "txt_Produto"
                    Get_Campo_Digitado_Relatorios()

                Case "frm_Orcamentos_Balcao"
                    ' Fills the search only when the caller's product text is non-blank and not
                    ' numeric. For example, "PARAFUSO" selects field 1, which clears the text,
                    ' then method 1, which finds blank text and does not search. The text is then
                    ' copied in. "123" leaves the defaults untouched.
                    If Not IsNumeric(frm_Orcamentos_Balcao.txt_Produto.Text) AndAlso Trim(frm_Orcamentos_Balcao.txt_Produto.Text) <> "" Then
                        X_Pesquisa_Nome_Digitado = True
                        cmb_Campos.SelectedIndex = 1
                        cmb_Metodo.SelectedIndex = 1
                        txt_Texto.Text = frm_Orcamentos_Balcao.txt_Produto.Text
                    End If

                Case "frm_Orcamentos_Itens"
                    If Not IsNumeric(frm_Orcamentos_Itens.txt_Produto.Text) AndAlso Trim(frm_Orcamentos_Itens.txt_Produto.Text) <> "" Then
                        X_Pesquisa_Nome_Digitado = True
                        cmb_Campos.SelectedIndex = 1
                        cmb_Metodo.SelectedIndex = 1
                        txt_Texto.Text = frm_Orcamentos_Itens.txt_Produto.Text
                    End If

            End Select

            ' Clears the report links after use, so a later opening of this form does not pick
            ' them up.
            txt_Relatorio = ""
            lbl_Relatorio = ""

            ' Runs a single search with the prefilled text. X_Pesquisa_Nome_Digitado is not reset
            ' here, so a value left over from an earlier set also triggers this search.
            If X_Pesquisa_Nome_Digitado = True Then
                Pesquisar()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            ' Sends the configured search key as a keystroke. Its name is wrapped in braces, so
            ' "F5" becomes "{F5}". The key then goes to whichever control has focus.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Selecionar()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv_Pesquisa.CellContentClick
        ' Dispatches on the tab caption text, so renaming a tab breaks this match. Stock loads
        ' only when the setting allows it.
        Select Case tab_Principal.SelectedTab.Text
            Case "Estoque por Filial"
                If X_Exibir_Estoque = True Then
                    Get_Estoque()
                End If
            Case "Tabela de Preço"
                Get_Tabela_Preco()
        End Select
    End Sub

    Private Sub dgv_Pesquisa_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.SelectionChanged
        ' The RowCount guard skips loading details when the grid is empty, for example while
        ' results are cleared or rebound.
        If dgv_Pesquisa.RowCount > 0 Then
            Select Case tab_Principal.SelectedTab.Text
                Case "Estoque por Filial"
                    If X_Exibir_Estoque = True Then
                        Get_Estoque()
                    End If
                Case "Tabela de Preço"
                    Get_Tabela_Preco()
            End Select
        End If
    End Sub

    Private Sub dgv_Pesquisa_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
        Try
            ' A row whose X_ATIVO_EXTENSO cell shows "Não" gets a MistyRose background on its row
            ' style. Other values never reset that colour.
            If (dgv_Pesquisa.Columns(e.ColumnIndex).Name = "X_ATIVO_EXTENSO" AndAlso e.Value IsNot Nothing AndAlso e.Value.ToString() = "Não") Then
                dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.MistyRose
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown

    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try
            ' Passes the materials table and the search procedure behind this grid.
            Informacao_Tabelas(Me, "TBL_MATERIAIS", "SEL_MATERIAIS_PESQUISA")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same caption-based dispatch as the grid events, so opening a tab loads details for
    ''' the current row.
    ''' </summary>
    Private Sub tab_Principal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tab_Principal.Click
        Select Case tab_Principal.SelectedTab.Text
            Case "Estoque por Filial"
                If X_Exibir_Estoque = True Then
                    Get_Estoque()
                End If
            Case "Tabela de Preço"
                Get_Tabela_Preco()
        End Select
    End Sub

    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        ' Shows the hint text while the box has focus. SemFocus handles leaving it.
        ComFocus(txt_Texto, "Texto para Pesquisar.", 0)
    End Sub

End Class
