' Handles the item form's vendor, reduction percentage, customs value, IOF and lot fields and the
' item grid's double-click, and loads user, branch and company settings into form-level variables.
' The text boxes share one pattern: KeyPress swaps the typed character for the one Numeros or
' Numerosd returns, GotFocus and LostFocus call ComFocus and SemFocus, and Validating skips work
' while the text still equals txt_DescCampo. Each settings loader opens a client-side ADO
' recordset on CnBanco through Abrir_RecordSet, copies one row into variables and closes it.
' Exceptions go to Trata_Erros together with the method's name.
Imports System.ComponentModel
Imports ADODB
Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    Private Sub txt_PrReducao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrReducao.KeyPress
        ' Unlike Numeros, Numerosd also receives the box's current text, so the character code it
        ' returns can depend on what is already typed; the keystroke is replaced by that returned
        ' code.
        e.KeyChar = Convert.ToChar(Numerosd(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub


    Private Sub txt_PrReducao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrReducao.LostFocus
        SemFocus(txt_PrReducao, 1)
    End Sub


    Private Sub txt_PrReducao_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_PrReducao.Validating
        '/ /// ////Se não foi feita mudanca nao faz a validaçao.////
        Try
            If txt_PrReducao.Text = txt_DescCampo Then Exit Sub

            ' The same argument-less Formata_Campos call follows the customs value, IOF and unit
            ' conversion edits, so a change in any of these fields goes through one shared
            ' formatting step.
            Formata_Campos()

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub txt_Vendedor_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Vendedor.GotFocus
        ComFocus(txt_Vendedor, "Código do Vendedor.", 0)
    End Sub


    Private Sub txt_Vendedor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Vendedor.LostFocus
        SemFocus(txt_Vendedor, 1)
    End Sub


    Private Sub txt_Vendedor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        ' Numeros gets only the key's character code and no current text, so its result depends on
        ' the single key; the lot field uses the same call.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            ' When the pressed key equals the configured Cd_Campo_Pesq key, the vendor search
            ' opens just as a click on btn_Vendedor would, with the KeyEventArgs passed as its
            ' EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then btn_Vendedor_Click(Sender, e)
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Only the no-vendor-found branch sets e.Cancel, so an empty or non-numeric code shows an
    ''' error but still lets focus leave the box.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Vendedor.Validating
        Try
            ' The empty check comes before the unchanged-text check, so clearing the code always
            ' clears the vendor name as well.
            If txt_Vendedor.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""
                Exit Sub
            End If

            '/ /// ////Se não foi feita mudanca nao faz a validaçao.////
            If txt_Vendedor.Text = txt_DescCampo Then Exit Sub

            ' Non-numeric text skips the query and goes to the Else branch, which clears the name
            ' and shows the required message.
            If IsNumeric(txt_Vendedor.Text) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                ' DoEvents lets the status bar repaint before the synchronous query blocks the UI
                ' thread.
                System.Windows.Forms.Application.DoEvents()

                '/ /// ////Declaração dos Objetos do Acess.////
                Dim Rst_Pesquisa As New Recordset
                Dim St_Sql As String
                With Rst_Pesquisa
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The row must be a vendor (X_VENDEDOR = 1) and visible to the current branch:
                    ' DS_FILIAIS_ACESSO is null, equals Codigo_Filial, or holds it in a semicolon
                    ' list. Wrapping both sides in semicolons makes the match exact; with '2;5;7'
                    ' and branch 5 the test is ';2;5;7;' LIKE '%;5;%', which matches, while branch
                    ' 57 does not. Get_Filtro_Entidade_Filial appends further text to the WHERE
                    ' clause.
                    St_Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor.Text & " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial & ";%')" & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa, St_Sql)

                    St_Sql = ""

                    ' No match sets e.Cancel below, which keeps focus in the box until a valid
                    ' code is typed or the box is emptied.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        e.Cancel = True
                    Else
                        '/ /// ////Carga do Nome da Entidade.////
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value

                        '/ /// ////Apaga o erro na Table caso exista.////
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    End If
                    ' The recordset is closed on both branches before the reference is released.
                    .Close()
                End With
                '/ /// ////Destruição dos Objetos e Váriaveis do Acess.////
                Rst_Pesquisa = Nothing
            Else
                lbl_Vendedor.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub btn_Vendedor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Vendedor.Click
        Try
            'Câmara que guarda o nome do formulário.
            frm_Nome = Me.Name

            'Carga no frm_PesqEntidades e Entidades Clientes e Fornecedores.
            frm_PesqEntidades.Text = "Pesquisa Vendedores"


            ' frm_Nome and the caption are set before Centra_Pesquisa receives frm_PesqEntidades
            ' with the key 'frm_Vendedor', so both are already in place when the search form is
            ' handled.
            Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "Funções do DataGrid"

    Private Sub dgv_Detalhamento_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        Try
            With dgv_Detalhamento
                ' iTopRow is captured before the empty-grid exit and before Localizar runs;
                ' Carrega_Grid_Itens reads this same iTopRow and Linha_Atual to reselect the row
                ' and restore scrolling after a reload.
                iTopRow = .FirstDisplayedScrollingRowIndex
                If dgv_Detalhamento.RowCount <= 0 Then Exit Sub
                '/ /// ////Atribuição do código Pesquisado pela variável global.////
                Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_ITEM").Value
                '/ /// ////Número da linha no Grid.////
                Linha_Atual = dgv_Detalhamento.CurrentRow.Index
                '/ /// ////Botão para chamar a pesquisa do Código.
                Localizar()
                ' Restoring the first visible row and selecting the first cell of Linha_Atual puts
                ' the view back where the double-click happened, whatever Localizar changed;
                ' Linha_Atual must still be a valid row index here.
                .FirstDisplayedScrollingRowIndex = iTopRow
                dgv_Detalhamento.Rows(Linha_Atual).Cells(0).Selected = True
            End With
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Copies four permission fields of the user Codigo_Usuario from TBL_USUARIOS into form
    ''' variables. There is no RecordCount test: with no matching row the first field read raises,
    ''' the Catch reports it, and the four variables keep their previous values.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Usuario()
        Try
            '/ /// ////Configurações de Usuário.
            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações do Usuário."
            Application.DoEvents()

            '/ /// ////Declaração dos Objetos do Acess.////
            Dim Rst_Pesquisa As New Recordset, St_Sql As String = ""
            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                '/ /// ////SQL de Pesquisa "SET".////
                St_Sql = "SELECT X_PERMITIR_INFORMAR_ALMOXARIFADO, X_COMISSAO_NF, X_ALTERAR_CME, X_ALTERAR_ICMS, PR_MAXIMO_DESCONTO_SAIDAS FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = " & Codigo_Usuario
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa, St_Sql)
                St_Sql = ""

                X_Altera_ICMS = .Fields("X_ALTERAR_ICMS").Value
                X_Altera_CME = .Fields("X_ALTERAR_CME").Value
                Pr_Maximo_Desconto_Usuario = .Fields("PR_MAXIMO_DESCONTO_SAIDAS").Value
                X_Permitir_Usuario_Almoxarifado = .Fields("X_PERMITIR_INFORMAR_ALMOXARIFADO").Value

                '/ /// ////Fecha o RecordSet.////
                .Close()
            End With
            '/ /// ////Destruição dos Objetos e Váriaveis do Acess.////
            Rst_Pesquisa = Nothing
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the branch settings from SEL_EMPRESAS_FILIAIS_PESQUISA for the branch typed in
    ''' frm_Outras_Notas.ed_Filial and Codigo_Empresa: decimal places, ST calculation methods, the
    ''' sale-name flag, RENASEM and the default warehouse. It reads both the branch and the
    ''' operation label from frm_Outras_Notas, so that form must already hold them.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()
        Try
            '/ /// ////Configurações de Filial.
            st_Status.Text = "Aguarde... Carregando Configurações Filial."
            Application.DoEvents()

            '/ /// ////Declaração dos Objetos do Acess.////
            Dim Rst_Pesquisa As New Recordset, St_Sql As String = ""
            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                '/ /// ////SQL de Pesquisa "SET".////
                St_Sql = "SELECT NR_CASAS_DECIMAIS_QUANTIDADES, NR_CASAS_DECIMAIS_VALOR_UNITARIO, NR_CASAS_DECIMAIS_QUANTIDADES_ENTRADA, NR_CASAS_DECIMAIS_VALOR_UNITARIO_ENTRADA, NR_METODO_CALCULO_ST, NR_METODO_CALCULO_ST_BASE, X_NOME_VENDA_MATERIAIS, " & _
                         "NR_RENASEM, CD_ALMOXARIFADO_PADRAO, DS_ALMOXARIFADO_PADRAO FROM DBO.SEL_EMPRESAS_FILIAIS_PESQUISA WHERE CD_FILIAL = " & frm_Outras_Notas.ed_Filial.Text & " AND " & _
                         "CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa, St_Sql)
                St_Sql = ""

                '/ /// ////Carga das variáveis vindas da filial, numero de casas decimais.////
                '/ /// ////Dependendo a operação aponta para um campo de quantidade diferente.////
                If .RecordCount > 0 Then
                    ' Notes whose operation label is exactly 'SAÍDA' use the output decimal
                    ' settings and any other label uses the entry ones; a non-numeric column
                    ' leaves the previous value instead of overwriting it.
                    If frm_Outras_Notas.lbl_Operacao.Text = "SAÍDA" Then
                        If IsNumeric(.Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value) = True Then Numero_Casas_Decimais_Quantidade = .Fields("NR_CASAS_DECIMAIS_QUANTIDADES").Value
                        If IsNumeric(.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value) = True Then Numero_Casas_Decimais_Vl_Unitario = .Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO").Value
                    Else
                        If IsNumeric(.Fields("NR_CASAS_DECIMAIS_QUANTIDADES_ENTRADA").Value) = True Then Numero_Casas_Decimais_Quantidade = .Fields("NR_CASAS_DECIMAIS_QUANTIDADES_ENTRADA").Value
                        If IsNumeric(.Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO_ENTRADA").Value) = True Then Numero_Casas_Decimais_Vl_Unitario = .Fields("NR_CASAS_DECIMAIS_VALOR_UNITARIO_ENTRADA").Value
                    End If

                    '/ /// ////Mostra no grid a descrição ou o nome de venda do produto.////
                    If .Fields("X_NOME_VENDA_MATERIAIS").Value = True Then
                        X_Nome_Venda_Produto = True
                    Else
                        X_Nome_Venda_Produto = False
                    End If

                    '/ /// ////Verifica se a Filial possui RENASEM (Registro Nacional de Sementes e Mudas).////
                    If IsDBNull(.Fields("NR_RENASEM").Value) = False Then
                        Ds_Renasem = .Fields("NR_RENASEM").Value
                    Else
                        Ds_Renasem = ""
                    End If

                    '/ /// ////Carrega as variáveis vindas da filial com os métodos
                    '/ //// do calculo da Substituição Tributária.////
                    Nr_Metodo_Calculo_ST = .Fields("NR_METODO_CALCULO_ST").Value
                    Nr_Metodo_Calculo_ST_Base = .Fields("NR_METODO_CALCULO_ST_BASE").Value
                Else
                    ' With no branch row every setting falls back to fixed defaults: two decimal
                    ' places for quantity and unit value, ST methods 0, the description rather
                    ' than the sale name, and an empty RENASEM; the default warehouse is left as
                    ' it was.
                    Nr_Metodo_Calculo_ST = 0
                    Nr_Metodo_Calculo_ST_Base = 0
                    X_Nome_Venda_Produto = False
                    Numero_Casas_Decimais_Quantidade = 2
                    Numero_Casas_Decimais_Vl_Unitario = 2
                    Ds_Renasem = ""
                End If
                '/ /// ////Coloca o numero de casas decimais nas caixas no grid.////
                If Numero_Casas_Decimais_Quantidade > 0 Then dgv_Detalhamento.Columns("NR_QUANTIDADE").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Quantidade
                If Numero_Casas_Decimais_Vl_Unitario > 0 Then dgv_Detalhamento.Columns("VL_UNITARIO").DefaultCellStyle.Format = "n" & Numero_Casas_Decimais_Vl_Unitario
                ' RecordCount is tested again because this step runs after both branches; the
                ' warehouse code and description are overwritten only when the code is numeric.
                If .RecordCount > 0 AndAlso IsNumeric(.Fields("CD_ALMOXARIFADO_PADRAO").Value) = True Then
                    Cod_Almoxarifado_Padrao = .Fields("CD_ALMOXARIFADO_PADRAO").Value
                    Ds_Almoxarifado_Padrao = .Fields("DS_ALMOXARIFADO_PADRAO").Value
                End If

                '/ /// ////Fecha o RecordSet.////
                .Close()
            End With
            '/ /// ////Destruição dos Objetos e Váriaveis do Acess.////
            Rst_Pesquisa = Nothing
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Dados_Importacao_DI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Dados_Importacao_DI.Click

    End Sub

    Private Sub btn_Dados_Importacao_Adicao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Dados_Importacao_Adicao.Click

    End Sub

    Private Sub txt_VlAduaneiro_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_VlAduaneiro.GotFocus
        ComFocus(txt_VlAduaneiro, "Valor de Despesas Aduaneiras.", 0)
    End Sub

    'While the user types in the text box, dos not allow characters.
    Private Sub txt_VlAduaneiro_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_VlAduaneiro.KeyPress
        e.KeyChar = Convert.ToChar(Numerosd(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub


    Private Sub txt_VlAduaneiro_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_VlAduaneiro.LostFocus
        SemFocus(txt_VlAduaneiro, 1)
    End Sub


    Private Sub txt_VlAduaneiro_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_VlAduaneiro.Validating
        '/ /// ////Se não foi feita mudanca nao faz a validaçao.////
        Try
            If txt_VlAduaneiro.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_IOF_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_IOF.GotFocus
        ComFocus(txt_IOF, "Valor do Imposto sobre Operações Financeiras.", 0)
    End Sub

    'While the user types in the text box, dos not allow characters.
    Private Sub txt_IOF_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_IOF.KeyPress
        e.KeyChar = Convert.ToChar(Numerosd(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub


    Private Sub txt_IOF_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_IOF.LostFocus
        SemFocus(txt_IOF, 1)
    End Sub


    Private Sub txt_IOF_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_IOF.Validating
        '/ /// ////Se não foi feita mudanca nao faz a validaçao.////
        Try
            If txt_IOF.Text = txt_DescCampo Then Exit Sub

            Formata_Campos()

        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Reads three company flags from TBL_EMPRESAS for Codigo_Empresa and stores each one as the
    ''' integer 1 when the column is True and 0 otherwise; like the user loader, it has no test for
    ''' a missing row.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Empresa()
        Try
            '/ /// ////Configuração de Empresa.
            st_Status.Text = "Aguarde... Carregando Configurações Empresa."
            Application.DoEvents()

            '/ /// ////Declaração dos Objetos do Acess.////
            Dim Rst_Pesquisa As New Recordset, St_Sql As String = ""
            With Rst_Pesquisa
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                '/ /// ////SQL de Pesquisa "SET".////
                St_Sql = "SELECT X_USA_CONTROLE_LOTES, " & _
                         "X_USA_CONTROLE_ALMOXARIFADO, " & _
                        "X_NATUREZA_ESTOQUE_USUARIO " & _
                         "FROM DBO.TBL_EMPRESAS WHERE " & _
                         "CD_EMPRESA = " & Codigo_Empresa
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Pesquisa, St_Sql)
                St_Sql = ""

                ' Any value other than True, such as False, becomes 0.
                If .Fields("X_USA_CONTROLE_LOTES").Value = True Then
                    Usa_Controle_por_Lote = 1
                Else
                    Usa_Controle_por_Lote = 0
                End If

                If .Fields("X_USA_CONTROLE_ALMOXARIFADO").Value = True Then
                    Usa_Controle_por_Almoxarifado = 1
                Else
                    Usa_Controle_por_Almoxarifado = 0
                End If

                If .Fields("X_NATUREZA_ESTOQUE_USUARIO").Value = True Then
                    Usa_Controle_Natureza_Estoque = 1
                Else
                    Usa_Controle_Natureza_Estoque = 0
                End If

                '/ /// ////Fecha o RecordSet.////
                .Close()
            End With
            '/ /// ////Destruição dos Objetos e Váriaveis do Acess.////
            Rst_Pesquisa = Nothing
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub txt_Lote_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Lote.GotFocus
        ComFocus(txt_Lote, "Código do Lote.", 0)
    End Sub

    ''' <summary>
    ''' Same search-key shortcut as the vendor field, here opening the lot search through
    ''' btn_Lote_Click.
    ''' </summary>
    Private Sub txt_Lote_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Lote.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Lote_Click(sender, e)
        Catch Excecao As Exception
            Trata_Erros(Excecao.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    'While the user types in the text box, dos not allow characters.
    Private Sub txt_Lote_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Lote.KeyPress
        ' Lot codes use Numeros with only the key code, exactly like the vendor code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Lote_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lote.LostFocus
        SemFocus(txt_Lote, 1)
    End Sub

End Class
