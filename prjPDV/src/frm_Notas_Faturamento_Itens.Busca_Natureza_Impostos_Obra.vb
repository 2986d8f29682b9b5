' Code-behind for the invoice-items form. It resolves a product's fiscal nature code through a
' cascade of lookups: company plus material, then material, then the material's subgroup, then the
' branch. It also handles the job-site code field: focus styling, key filtering, validation
' against the job table, and opening the search form. Two buttons start price and stock actions.
' It also checks a discount percentage against the user's limit, with an optional supervisor
' authorization.
Imports prj_PDV.TipoExcecao
Imports Mivorio.Empresarial.Entities.Empresarial
Imports Mivorio.Empresarial.Bibliotecas.PDV
Imports Mivorio.Empresarial.Repositorio
Imports prj_PDV.Constantes
Imports prj_PDV.Utilitarios

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Procedimentos"

    ''' <summary>
    ''' Fills Cod_CME and Ds_CME on the passed object, and stops at the first level that yields a
    ''' numeric code. When the product code is not numeric, no lookup runs and both properties keep
    ''' their incoming values.
    ''' </summary>
    Private Sub Busca_Natureza_Impostos_Produtos(ByVal Impostos_Produtos As Impostos_Produtos)
        Try
            'buscando cd_cm_duf e cd_cm_fuf conforme configuração
            st_Status.Text = "Aguarde... Buscando Natureza - Conforme Configurações."
            ' Lets the status label repaint before the blocking database queries start.
            System.Windows.Forms.Application.DoEvents()

            Dim Bl_Sql As String
            ' Stays "0" unless the material-only query returns a row, so in that case the subgroup
            ' query searches for CD_SUBGRUPO = 0.
            Dim wCd_Subgrupo As String = 0

            Dim wRes_Cd_Material As String = Impostos_Produtos.Produto

            Dim Tb_CME As New ADODB.Recordset
            Tb_CME.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor is used so that RecordCount gives a real count for the checks
            ' below.
            Tb_CME.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            'Pela Matéria
            If IsNumeric(wRes_Cd_Material) Then

                With Tb_CME
                    ' State 1 is the ADO open state. The same recordset object is reused for every
                    ' level, so it must be closed before it is reopened.
                    If .State = 1 Then .Close()

                    'empresa + material
                    Bl_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF " &
                             "FROM DBO.SEL_MATERIAIS_CME_EMPRESA " &
                             "WHERE CD_MATERIAL = " & wRes_Cd_Material &
                             " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa

                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_CME, Bl_Sql)
                    Bl_Sql = ""

                    If .RecordCount > 0 Then
                        ' A destination UF equal to the branch's UF selects the in-state columns
                        ' (DUF); any other UF selects the out-of-state columns (FUF). For example,
                        ' UF "SP" with a branch in "SP" reads CD_CME_DUF. Only a numeric column
                        ' value is copied, so a null leaves Cod_CME unset and lets the next level
                        ' run.
                        If Impostos_Produtos.UF = Ds_UF_Filial Then
                            'dentro do estado
                            If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                Impostos_Produtos.Cod_CME = .Fields("CD_CME_DUF").Value
                                Impostos_Produtos.Ds_CME = .Fields("DS_CME_DUF").Value
                            End If
                        Else
                            'fora do estado
                            If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                Impostos_Produtos.Cod_CME = .Fields("CD_CME_FUF").Value
                                Impostos_Produtos.Ds_CME = .Fields("DS_CME_FUF").Value
                            End If
                        End If
                    End If
                End With

                'todas as empresas + material - caso o passo anterior tenha retornado null, buca somente por material
                If Not IsNumeric(Impostos_Produtos.Cod_CME) Then

                    With Tb_CME
                        If .State = 1 Then .Close()

                        'material
                        Bl_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF, CD_SUBGRUPO " &
                                 "FROM DBO.SEL_MATERIAIS WHERE CD_MATERIAL = " & wRes_Cd_Material

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_CME, Bl_Sql)
                        Bl_Sql = ""

                        If .RecordCount > 0 Then
                            'carrega cd_subgrupo para ser usado no passo seguinte
                            wCd_Subgrupo = .Fields("CD_SUBGRUPO").Value
                            If Impostos_Produtos.UF = Ds_UF_Filial Then
                                'dentro do estado
                                If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                    Impostos_Produtos.Cod_CME = .Fields("CD_CME_DUF").Value
                                    Impostos_Produtos.Ds_CME = .Fields("DS_CME_DUF").Value
                                End If
                            Else
                                'fora do estado
                                If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                    Impostos_Produtos.Cod_CME = .Fields("CD_CME_FUF").Value
                                    Impostos_Produtos.Ds_CME = .Fields("DS_CME_FUF").Value
                                End If
                            End If
                        End If
                    End With
                End If

                'SE O MATERIAL NAO POSSUI NATUREZA CADASTRADA, VERIFICA O SUBGRUPO
                If Not IsNumeric(Impostos_Produtos.Cod_CME) Then

                    With Tb_CME
                        If .State = 1 Then .Close()

                        'subgrupo
                        Bl_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF " &
                                 "FROM DBO.SEL_MATERIAIS_SUBGRUPO " &
                                 "WHERE CD_SUBGRUPO = " & wCd_Subgrupo

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_CME, Bl_Sql)
                        Bl_Sql = ""

                        If .RecordCount > 0 Then
                            If Impostos_Produtos.UF = Ds_UF_Filial Then
                                'dentro do estado
                                If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                    Impostos_Produtos.Cod_CME = .Fields("CD_CME_DUF").Value
                                    Impostos_Produtos.Ds_CME = .Fields("DS_CME_DUF").Value
                                End If
                            Else
                                'fora do estado
                                If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                    Impostos_Produtos.Cod_CME = .Fields("CD_CME_FUF").Value
                                    Impostos_Produtos.Ds_CME = .Fields("DS_CME_FUF").Value
                                End If
                            End If
                        End If
                    End With
                End If

                'SE O SUBGRUPO NAO POSSUI NATUREZA CADASTRADA, VERIFICA A EMPRESA
                If Not IsNumeric(Impostos_Produtos.Cod_CME) Then

                    ' This is the last level. The branch identified by Variaveis.Codigo_Filial
                    ' supplies the fallback codes. If it also has none, Cod_CME is left as it was
                    ' before the call.
                    With Tb_CME
                        If .State = 1 Then .Close()

                        Bl_Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_EMPRESAS_FILIAIS " &
                                 "WHERE CD_FILIAL = " & Variaveis.Codigo_Filial

                        Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Tb_CME, Bl_Sql)
                        Bl_Sql = ""

                        If .RecordCount > 0 Then
                            If Impostos_Produtos.UF = Ds_UF_Filial Then
                                'dentro do estado
                                If IsNumeric(.Fields("CD_CME_DUF").Value) Then
                                    Impostos_Produtos.Cod_CME = .Fields("CD_CME_DUF").Value
                                    Impostos_Produtos.Ds_CME = .Fields("DS_CME_DUF").Value
                                End If
                            Else
                                'fora do estado
                                If IsNumeric(.Fields("CD_CME_FUF").Value) Then
                                    Impostos_Produtos.Cod_CME = .Fields("CD_CME_FUF").Value
                                    Impostos_Produtos.Ds_CME = .Fields("DS_CME_FUF").Value
                                End If
                            End If
                        End If
                    End With

                End If

            End If

            If Tb_CME.State = 1 Then Tb_CME.Close()
            ' The recordset is closed and released here only on the success path. Any exception
            ' skips straight to Trata_Erros.
            Tb_CME = Nothing

            st_Status.Text = "Pronto."
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Cod_Obra"

    Private Sub txt_Obra_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.GotFocus
        Call ComFocus(txt_Obra, "Código do Obra.", 1)
    End Sub

    Private Sub txt_Obra_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Obra.LostFocus
        Call SemFocus(txt_Obra, 1)
    End Sub

    Private Sub txt_Obra_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Obra.KeyPress
        ' Each typed character is replaced by the character whose code Numeros returns for the
        ' original key code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Obra_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Obra.KeyDown
        Try
            ' When the configured search key is pressed, the same search opens as with the button.
            If CInt(e.KeyCode) = Variaveis.Cd_Campo_Pesq Then
                Call btn_Obra_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Obra_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Obra.Validating

        Try
            ' The text equal to Variaveis.txt_DescCampo is treated as no input, and validation is
            ' skipped entirely.
            If txt_Obra.Text = Variaveis.txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Obra.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Obra."

                System.Windows.Forms.Application.DoEvents()

                Dim Bl_Sql As String

                Dim Tb_Obras As New ADODB.Recordset
                Tb_Obras.ActiveConnection = ConexaoBd.CnBanco
                Tb_Obras.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The typed text is already known to be numeric here, and it is appended directly
                ' as the CD_OBRA filter.
                Bl_Sql = "SELECT DS_OBRA FROM DBO.TBL_OBRAS WHERE CD_OBRA = " & txt_Obra.Text

                ' The open is retried for as long as Get_DeadLock returns True for the error. The
                ' loop ends on a successful open or when Get_DeadLock returns False.
                Do
                    Try
                        Tb_Obras.Open(Bl_Sql, System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Not Get_DeadLock(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) Then
                            Exit Do
                        End If
                    End Try
                Loop

                Bl_Sql = ""

                If Tb_Obras.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "Nenhum Regisro com este Código")
                    ' Cancelling keeps focus in the field until an existing job code is entered or
                    ' the field is cleared.
                    e.Cancel = True
                Else
                    lbl_Obra.Text = Tb_Obras.Fields("DS_OBRA").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")
                End If

                Tb_Obras.Close()
                Tb_Obras = Nothing

            Else
                ' Non-numeric or empty input is accepted. It clears the description and any error
                ' shown on the field.
                lbl_Obra.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_Obra, "")

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Obra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Obra.Click
        Try
            ' Records which form and field requested the search before the shared search form is
            ' shown.
            Variaveis.frm_Nome = Me.Name & "_Obras"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Obras")

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region
    Private Sub btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto_Click(sender As Object, e As EventArgs) Handles btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Dois_Cad_Produto.Click
        Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_VendaDois_Cad_Produto()
    End Sub

    Private Sub btn_VerificarEstoque_Itens_NF_Click(sender As Object, e As EventArgs) Handles btn_VerificarEstoque_Itens_NF.Click
        Try
            Verifica_Estoque_Itens_NF()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' There is no Try here, so a non-numeric percentage or limit makes CDbl fail and the exception
    ''' goes to the caller. The method returns no value and reports a rejection only through the
    ''' error provider on txt_PrDesconto.
    ''' </summary>
    Public Sub Validar_Desconto_Maximo_Saidas_Usuario()

        Get_lbl_Desconto_Condicao_Especial()

        ' A special-condition discount can override the user limit. For example, with a special
        ' value of 20, a typed discount of 15 and a user limit of 10, the method returns at once
        ' with no prompt and no error change.
        If X_Permitir_Desconto_Condicao_Especial_Superior_Usuario Then
            If Not Trim(lbl_Desconto_especial.Text) = "" Then
                If CDbl(lbl_Desconto_especial.Text) > 0 And
                   CDbl(txt_PrDesconto.Text) <= CDbl(lbl_Desconto_especial.Text) Then
                    Exit Sub
                End If
            End If
        End If

        ' A user limit of zero or less means no limit applies, so any discount passes.
        If Not CDbl(Pr_Maximo_Desconto_Usuario) > 0 Then Exit Sub

        ' Only strictly greater values are checked. With a limit of 10, a discount of 10 passes
        ' and 10.5 opens the prompt.
        If CDbl(txt_PrDesconto.Text) > CDbl(Pr_Maximo_Desconto_Usuario) Then
            Dim X_Resposta As MsgBoxResult
            X_Resposta = MsgBox("DESCONTO SUPERIOR AO PERMITIDO PARA O USUÁRIO ATUAL!" & vbNewLine & vbNewLine & "DESEJA AUTORIZAR CRÉDITO/VENDA?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title)
            If X_Resposta = MsgBoxResult.Yes Then
                Variaveis.frm_Chamou = Me.Name & "_Desconto_Maximo"
                ' The authorization form is expected to set Variaveis.X_Autorizou_Credito, which
                ' is read right after it returns. Variaveis.frm_Chamou tells it which caller and
                ' purpose started it.
                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If Not Variaveis.X_Autorizou_Credito Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                    Exit Sub
                Else
                    ' After authorization succeeds, any earlier discount error is cleared.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "")
                End If
            Else
                ' When the user declines to ask for authorization, the error marker is set the
                ' same way as for a refused authorization.
                Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto Superior ao Permitido para o Usuário Atual.")
                Exit Sub
            End If
        End If
    End Sub

End Class
