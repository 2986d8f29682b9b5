' Saves, reloads and clears one service line of a quote through the ADODB recordset
' TbOrcamentoServicos, which all three routines share. Gravar checks the fields through the main
' form's ErrorProvider, then inserts the row or updates the current one. It then refreshes totals,
' the MD5 records and the D4 register. After a new item it calls Novo(1) to clear the form; after
' an edit it sets Codigo_Pesquisado and calls Localizar to reload. Localizar reads
' Codigo_Pesquisado and frm_Orcamentos.lbl_Cod, reopens the recordset on the
' SEL_ORCAMENTOS_SERVICOS view and fills the controls. Novo clears the form but keeps department
' and subdepartment, and with Comando 2 closes the recordset.
Imports ADODB
Imports nMivorio.Tools.Procedures
Imports System.Management
Imports nMivorio.Tools.Funcoes
Imports nMivorio.Tools
Imports prj_PDV.Macro_Imports
Imports prj_PDV.Procedures
Imports prj_PDV.Funcoes
Imports prj_PDV.Variaveis

Partial Public Class frm_Orcamentos_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Whether lbl_ID holds a number decides the path: no ID means AddNew on a freshly opened
    ''' base-table recordset, an ID means the row left current by the last Localizar is overwritten
    ''' in place.
    ''' </summary>
    Private Sub Gravar(ByVal Comando As Byte)
        Try

            ' The enabled state of the save button gates the whole routine, so a call outside edit
            ' mode does nothing.
            If btn_Salvar.Enabled = False Then Exit Sub

            ' Moves focus off the active control before any value is read.
            SendKeys.Send("{TAB}")

            Formata_Campos()

            'Validando Campos Obrigatórios.
            frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
            Application.DoEvents()

            ' These checks only attach errors to controls and do not exit; all flagged fields are
            ' judged together by Verifica_ErrorProvider below.
            If IsNumeric(txt_Servico.Text) = False Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Servico, "Código do Produto é Obrigatório.")
            End If

            ' CDbl raises an exception on non-numeric text, so such input ends in the catch block
            ' rather than as a field error.
            If CDbl(txt_VlUnitario.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "O Valor Unitário deve ser Maior que Zero.")
            End If

            If CDbl(txt_NrQuantidade.Text) <= 0 Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrQuantidade, "A Quantidade deve ser Maior que Zero.")
            End If

            ' Returns silently when Get_Lancamento_Vencido reports True for the quote's due date.
            If Get_Lancamento_Vencido(frm_Orcamentos.txt_DtVencimento.Text, Me, True, False) = True Then Exit Sub

            ' The limit on days allowed for changes is only checked when the emission date parses
            ' as a date.
            If IsDate(ed_DtEmissao.Text) = True Then
                If Verifica_Dias_Alterar_Dados(Me, ed_DtEmissao.Text) = False Then Exit Sub
            End If

            ' The currency error is cleared first because the check below is conditional; without
            ' this, an error from an earlier attempt would remain after the quote loses its
            ' currency code.
            Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario_Moeda, "")

            ' The unit value in currency must be positive only when the quote has a numeric
            ' currency code.
            If IsNumeric(frm_Orcamentos.txt_Moeda.Text) Then
                If CDbl(txt_VlUnitario_Moeda.Text) <= 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario_Moeda, "O Valor Unitário Moeda deve ser Maior que Zero.")
                End If
            End If

            ' Runs before Verifica_ErrorProvider, so any error it sets on txt_Servico also blocks
            ' the save.
            Verifica_Permite_Item_Duplicado(lbl_ID.Text, txt_Servico, "CD_SERVICO", dgv_Detalhamento)

            '--------------------------------------------------------------------------------------------------
            'Verificando se Existem Campos com Erro de Preenchimento!
            '--------------------------------------------------------------------------------------------------
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then

                ' Nothing is written while any control still carries an error; focus goes to the
                ' first flagged control.
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!",
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                       My.Application.Info.Title)

                Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub

            Else

                Formata_Campos()

                frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
                Application.DoEvents()

                'Iniciando Processo de Carga...
                Call Loading_Inicia()

                Dim X_SQL As String = ""
                With TbOrcamentoServicos

                    ' State 0 is closed; the filter CD_ORCAMENTO = 0 returns no rows unless a
                    ' quote with code 0 exists, giving an empty, lockable recordset on the base
                    ' table to add into.
                    If .State = 0 Then
                        X_SQL = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = 0)"
                        .Open(X_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        X_SQL = vbNullString
                    ElseIf IsNumeric(lbl_ID.Text) = False Then '//Verifica Se Já Existe o Cadastro!
                        .Close()
                        X_SQL = "SELECT * FROM DBO.TBL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = 0)"
                        .Open(X_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                        X_SQL = vbNullString
                    End If

                    ' Reset each save; Gravar reads it after the update to choose between Novo(1)
                    ' and Localizar.
                    X_Novo_Registro_Item = False

                    ' CD_USUARIO is set only on insert, keeping the creator, while CD_USUARIOAT
                    ' below is set on every save.
                    If IsNumeric(lbl_ID.Text) = False Then
                        .AddNew()
                        .Fields("CD_USUARIO").Value = Codigo_Usuario    '//Código do Usuário!
                        ' The item number is looked up within the quote code shown on
                        ' frm_Orcamentos, and written to ed_Item so the D4 call and later steps
                        ' see it.
                        ed_Item.Text = Busca_MaxItem("CD_ITEM", "TBL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text)
                        X_Novo_Registro_Item = True
                    End If

                    .Fields("CD_ORCAMENTO").Value = ed_Orcamento.Text
                    .Fields("CD_ITEM").Value = ed_Item.Text
                    .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                    .Fields("CD_SERVICO").Value = txt_Servico.Text
                    .Fields("DS_SERVICO").Value = lbl_Servico.Text
                    .Fields("DS_UNIDADE").Value = lbl_Unidade.Text
                    ' Every numeric column is converted from display text; one bad value aborts
                    ' the whole save and the catch cancels the pending row.
                    .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrQuantidade.Text)
                    .Fields("VL_UNITARIO").Value = CDbl(txt_VlUnitario.Text)
                    .Fields("VL_TOTAL").Value = CDbl(ed_VlTotal.Text)
                    .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
                    .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)
                    .Fields("AL_ISS").Value = CDbl(txt_AliquotaISS.Text)
                    .Fields("VL_UNITARIO_MOEDA").Value = CDbl(txt_VlUnitario_Moeda.Text)
                    .Fields("VL_TOTAL_MOEDA").Value = CDbl(ed_VlTotal_Moeda.Text)

                    ' Optional codes become NULL when the text is not numeric, e.g. a blank price
                    ' table or department.
                    If IsNumeric(lbl_Tabela_Preco.Text) Then
                        .Fields("CD_TABELA_PRECO").Value = lbl_Tabela_Preco.Text
                    Else
                        .Fields("CD_TABELA_PRECO").Value = DBNull.Value
                    End If

                    If IsNumeric(txt_Departamento.Text) Then
                        .Fields("CD_DEPARTAMENTO").Value = txt_Departamento.Text
                    Else
                        .Fields("CD_DEPARTAMENTO").Value = DBNull.Value
                    End If

                    If IsNumeric(txt_SubDepartamento.Text) Then
                        .Fields("CD_SUBDEPARTAMENTO").Value = txt_SubDepartamento.Text
                    Else
                        .Fields("CD_SUBDEPARTAMENTO").Value = DBNull.Value
                    End If

                    ' Cod_Vendedor_Indicador is a shared variable, not a control on this form.
                    If IsNumeric(Cod_Vendedor_Indicador) Then
                        .Fields("CD_VENDEDOR_INDICADOR").Value = Cod_Vendedor_Indicador
                    Else
                        .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                    End If

                    ' Observation text that is empty or only spaces is stored as NULL.
                    If Trim(txt_OBS.Text) <> "" Then
                        .Fields("DS_OBS").Value = txt_OBS.Text
                    Else
                        .Fields("DS_OBS").Value = DBNull.Value
                    End If

                    .Fields("NR_ALTURA_ITEM").Value = CDbl(lbl_NrAltura.Text)
                    .Fields("NR_LARGURA_ITEM").Value = CDbl(lbl_NrLargura.Text)
                    .Fields("VL_M2").Value = CDbl(lbl_NrMetro_Quadrado.Text)
                    .Fields("VL_M2_CALCULADO").Value = CDbl(lbl_NrMetro_Quadrado_Calculado.Text)

                    ' DT_ATUALIZACAO is written on every save; DT_CADASTRO is not written here.
                    .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)  '//Data e Hora do Servidor.

                    ' Commits both the AddNew and the edit path; a failure lands in the catch,
                    ' which cancels the pending edit.
                    .Update()

                End With

                frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

                ' Totals are recalculated only after the row is stored, so they include this item.
                Carrega_Totais_Itens()

                '---------------------------------------------------------------------------------------
                'Atualizado MD5 de Proteção Contra Fraudes
                '---------------------------------------------------------------------------------------
                GravarMD5(String.Format("CD_ORCAMENTO = {0}", ed_Orcamento.Text), "TBL_ORCAMENTOS", "")
                ' Both MD5 records are rebuilt after the change. The D4 call that follows receives
                ' whether lbl_ID held an ID both as Boolean and as Byte, so an update passes True
                ' and 1 and an insert passes False and 0.
                GravarMD5(String.Format("CD_ORCAMENTO = {0}", ed_Orcamento.Text), "TBL_ORCAMENTOS_SERVICOS", "")

                'Atualizando Registro D4 (Fechamento do Dia) do Caixa
                Atualiza_Registro_D4(ed_Orcamento.Text,
                                     ed_Item.Text,
                                     "ORCAMENTO_SERVICO",
                                     CBool(IsNumeric(lbl_ID.Text)),
                                     Convert.ToByte(CBool(IsNumeric(lbl_ID.Text))))
                '---------------------------------------------------------------------------------------

                If X_Novo_Registro_Item = True Then

                    ' Comando 1 skips the save prompt and leaves the recordset open, so the form
                    ' is cleared for the next item of the same quote.
                    Call Novo(1)

                Else

                    'Atualizando Registro Para Ficar Igual ao Cadastrado.
                    Codigo_Pesquisado = CLng(ed_Item.Text)
                    ' Localizar exits when Codigo_Pesquisado is 0, so it is set first; reloading
                    ' shows the view's login names, descriptions and dates for the saved row.
                    Call Localizar()

                End If

                st_Status.Text = "Pronto."

            End If

        Catch ex As Exception

            ' State 1 is open; a pending AddNew or edit is cancelled so the shared recordset is
            ' not left in edit mode for the next save.
            If TbOrcamentoServicos.State = 1 AndAlso TbOrcamentoServicos.EditMode <> EditModeEnum.adEditNone Then TbOrcamentoServicos.CancelUpdate()

            ' The message carries the failing method's name for Trata_Erros.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Needs Codigo_Pesquisado set to the item number and frm_Orcamentos.lbl_Cod set to the quote
    ''' code; it consumes Codigo_Pesquisado by zeroing it.
    ''' </summary>
    Private Sub Localizar()
        Try

            ' A zero code means no search was requested, so the form is left unchanged.
            If Codigo_Pesquisado = 0 Then Exit Sub

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            'Iniciando Processo de Carga...
            Call Loading_Inicia()

            'Aplicando a Pesquisa na Rotina Localizar para Encontrar o Registro Adequado.
            Dim X_SQL As String = ""
            With TbOrcamentoServicos

                ' Closes whatever was open, including the base-table recordset Gravar used for an
                ' insert.
                If .State = 1 Then Call .Close()

                ' Built by concatenation, so a non-numeric quote code makes the statement invalid
                ' and ends in the catch block.
                X_SQL = "SELECT * FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE (CD_ORCAMENTO = " & frm_Orcamentos.lbl_Cod.Text & ") AND (CD_ITEM = " & Codigo_Pesquisado & ")"

                ' The view supplies login names and descriptions besides the stored columns.
                .Open(X_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                ' Zeroed right away so a later call without a new code exits at the first check.
                Codigo_Pesquisado = 0

                X_SQL = vbNullString

                ' With no matching row the controls keep their previous contents and only the
                ' buttons and loading indicator are reset.
                If .RecordCount <= 0 Then
                    Call Controla_Botoes(4)
                    Call Loading_Fim()
                    Exit Sub
                End If

                ' Guards skip NULL columns, leaving whatever text the control already held.
                If IsNumeric(.Fields("CD_ID").Value) Then lbl_ID.Text = .Fields("CD_ID").Value
                If IsNumeric(.Fields("CD_ITEM").Value) Then ed_Item.Text = .Fields("CD_ITEM").Value
                If IsNumeric(.Fields("CD_SERVICO").Value) Then txt_Servico.Text = .Fields("CD_SERVICO").Value
                If IsNumeric(.Fields("NR_QUANTIDADE").Value) Then txt_NrQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                If IsNumeric(.Fields("VL_UNITARIO").Value) Then txt_VlUnitario.Text = .Fields("VL_UNITARIO").Value
                If IsNumeric(.Fields("VL_TOTAL").Value) Then ed_VlTotal.Text = .Fields("VL_TOTAL").Value
                If IsNumeric(.Fields("AL_ISS").Value) Then txt_AliquotaISS.Text = .Fields("AL_ISS").Value

                If IsNumeric(.Fields("CD_TABELA_PRECO").Value) Then lbl_Tabela_Preco.Text = .Fields("CD_TABELA_PRECO").Value
                If IsNumeric(.Fields("CD_DEPARTAMENTO").Value) Then txt_Departamento.Text = .Fields("CD_DEPARTAMENTO").Value
                If IsNumeric(.Fields("CD_SUBDEPARTAMENTO").Value) Then txt_SubDepartamento.Text = .Fields("CD_SUBDEPARTAMENTO").Value

                If IsDBNull(.Fields("DS_OBS").Value) = False Then txt_OBS.Text = .Fields("DS_OBS").Value

                If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value

                If IsNumeric(.Fields("VL_UNITARIO_MOEDA").Value) Then txt_VlUnitario_Moeda.Text = .Fields("VL_UNITARIO_MOEDA").Value
                If IsNumeric(.Fields("VL_TOTAL_MOEDA").Value) Then ed_VlTotal_Moeda.Text = .Fields("VL_TOTAL_MOEDA").Value

                ' Assigned without a guard, so these columns must hold values for the load to
                ' finish.
                txt_VlDesconto.Text = .Fields("VL_DESCONTO").Value
                txt_PrDesconto.Text = .Fields("PR_DESCONTO").Value

                If IsNumeric(.Fields("NR_ALTURA_ITEM").Value) Then lbl_NrAltura.Text = .Fields("NR_ALTURA_ITEM").Value
                If IsNumeric(.Fields("NR_LARGURA_ITEM").Value) Then lbl_NrLargura.Text = .Fields("NR_LARGURA_ITEM").Value
                If IsNumeric(.Fields("VL_M2").Value) Then lbl_NrMetro_Quadrado.Text = .Fields("VL_M2").Value
                If IsNumeric(.Fields("VL_M2_CALCULADO").Value) Then lbl_NrMetro_Quadrado_Calculado.Text = .Fields("VL_M2_CALCULADO").Value

                st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                Application.DoEvents()

                If IsDBNull(.Fields("DS_LOGIN").Value) = False Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value

                'Verificando o Usuário Ultimo Alterou o Registro.
                If IsDBNull(.Fields("DS_LOGINAT").Value) = False Then
                    lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                End If

                'Apresentando Relacionamentos - Descrições.
                If IsDBNull(.Fields("DS_SERVICO").Value) = False Then lbl_Servico.Text = .Fields("DS_SERVICO").Value
                If IsDBNull(.Fields("DS_UNIDADE").Value) = False Then lbl_Unidade.Text = .Fields("DS_UNIDADE").Value
                ' The price table name is shown with a fixed prefix, e.g. "Venda Tabela de Preço:
                ' " followed by the table's description.
                If IsDBNull(.Fields("DS_TABELA_PRECO").Value) = False Then lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & .Fields("DS_TABELA_PRECO").Value
                If IsDBNull(.Fields("DS_DEPARTAMENTO").Value) = False Then lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                If IsDBNull(.Fields("DS_SUBDEPARTAMENTO").Value) = False Then lbl_SubDepartamento.Text = .Fields("DS_SUBDEPARTAMENTO").Value

            End With

            'Carrega Dados.
            Carrega_Dados_Cabecalho()
            ' Header and totals are loaded after the item fields so they reflect the quote as
            ' stored.
            Carrega_Totais_Itens()

            Call Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Comando 0 comes from the form and may offer to save first; Comando 1 comes from Gravar after
    ''' an insert; Comando 2 also closes the recordset to abandon the edit.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)
        Try

            '---------------------------------------------------------------------------------------------
            'Verificando o Status Caso Já Esteja Como Cancelado ou Exportado Então Não Permite Alterar.
            '---------------------------------------------------------------------------------------------
            If CDbl(frm_Orcamentos.ed_Status.Text) = 2 Then Exit Sub 'Cancelado.
            ' Status 2 and 4 stop the routine with no message, so cancelled or exported quotes
            ' keep their items unchanged.
            If CDbl(frm_Orcamentos.ed_Status.Text) = 4 Then Exit Sub 'Exportado.
            '---------------------------------------------------------------------------------------------

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            'Comando = 0 - Origem Form.
            If Comando = 0 Then

                ' These checks apply only to form-originated calls; Gravar calls Novo(1) directly.
                If btn_Novo.Enabled = False Then Exit Sub

                If btn_Editar.Enabled = False Then
                    ' A disabled edit button means the form is in edit mode; saving a new item
                    ' there runs Novo(1) inside Gravar, and this call then clears the form again.
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If

            End If

            'MD5 de Proteção do Registro.
            If IsNumeric(frm_Orcamentos.lbl_Cod.Text) Then
                ' The item log MD5 is refreshed only when the quote has a numeric code.
                Call MD5_Orcamento_Itens_LOG(frm_Orcamentos.lbl_Cod.Text, "")
            End If

            'Comando (2) Forçando Fechamento e Zerando as Variáveis para Cancelar a Edição do Registro!
            If Comando = 2 Then
                If TbOrcamentoServicos.State = 1 Then
                    ' With the recordset closed, the next Gravar opens a fresh base-table
                    ' recordset instead of writing into the last loaded row.
                    Call TbOrcamentoServicos.Close()
                End If
            End If

            'Armazena os Relacionamentos.
            Dim X_Cod_Departamento As String = txt_Departamento.Text
            ' Department values are copied before the calls below reset the form, so consecutive
            ' items can keep the same department.
            Dim X_Nome_Departamento As String = lbl_Departamento.Text

            Dim X_Cod_SubDepartamento As String = txt_SubDepartamento.Text
            Dim X_Nome_SubDepartamento As String = lbl_SubDepartamento.Text

            Type_Cast(Me)

            Formata_Campos()

            Controla_Botoes(1)

            'Restaura Relacionamentos a Partir da Variável.
            If IsNumeric(X_Cod_Departamento) Then
                ' Restored only when the saved code is numeric; otherwise the cleared values stay.
                txt_Departamento.Text = X_Cod_Departamento
                lbl_Departamento.Text = X_Nome_Departamento
            End If

            If IsNumeric(X_Cod_SubDepartamento) Then
                txt_SubDepartamento.Text = X_Cod_SubDepartamento
                lbl_SubDepartamento.Text = X_Nome_SubDepartamento
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name,
                             Me.Name, Nothing)

        End Try
    End Sub

End Class
