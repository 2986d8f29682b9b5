' Decides which export filters on frm_Exportar_Outros can be used for the export type picked in
' cmb_TipoArquivo. Configura_Filtros first puts a few controls back to a default state. A Select
' Case on the combo's SelectedIndex then turns filter groups on or off: product, group, subgroup,
' brand, entity, unit and branch, plus the price table combo, the resale code and the period
' dates. For types 26 and 28 it also fills the period from a month. The only state is the controls
' themselves, so each call starts from what the previous call left, and exceptions go to
' Procedures.Trata_Erros.
Imports NFe.Classes
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.Object
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Classes
Imports nMivorio.Utils.Arquivo
Imports nMivorio.Configuracoes.Arquivo
Imports System.Reflection
Imports Mivorio.GeradorArquivoTexto.Layouts


Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads only cmb_TipoArquivo.SelectedIndex and, for types 26 and 28, the current date from the
    ''' clock. It writes Enabled and Visible on the form's controls and, in those two cases, also
    ''' Text and SelectedIndex. It never clears the text of a filter box, so a value typed into
    ''' txt_Produto, txt_Entidade or any other filter stays there while the box is disabled. Running
    ''' it twice in a row with the same index writes the same values, apart from the dates read from
    ''' the clock.
    ''' </summary>
    Private Sub Configura_Filtros()

        ' Any exception leaves the method at that statement, for example cmbMeses refusing a
        ' SelectedIndex in case 26. The assignments already made keep their values, the rest of
        ' the case is skipped, and the message goes to the handler below.
        Try

            ' Desabilitar tudo e depois gerar de acordo com o tipo do arquivo
            gb_Detalhamento_Livro.Visible = False
            ' These two group boxes, the export options and the period are the only controls reset
            ' before the Select. Every case that shows a group box relies on this reset to hide it
            ' again when another type is picked, the options hidden by case 28 come back the same
            ' way, and so do the dates that cases 15, 16, 17 and 26 disable.
            gb_Ramo_Atividade.Visible = False
            ' Only Visible is reset for ckd_Opcoes and Label2, not Enabled. Cases 21 and 23
            ' disable them and case 22 enables them, so after type 21 or 23 they stay shown but
            ' disabled for every later type until type 22 is picked.
            ckd_Opcoes.Visible = True
            ' Label2 is written together with ckd_Opcoes, to the same value, in every case that
            ' writes either of them.
            Label2.Visible = True
            ' The period boxes are enabled here, but their Text is never reset. Dates written by
            ' cases 26 and 28 remain in txt_DtInicial and txt_DtFinal after another type is
            ' picked.
            txt_DtInicial.Enabled = True
            lbDataInicial.Enabled = True
            txt_DtFinal.Enabled = True
            lbDataFinal.Enabled = True

            ' Each case changes only the controls it names. Every other control keeps the Enabled
            ' or Visible state left by the previous selection. The only exceptions are the controls
            ' reset above. When adding or changing a case, set every filter it depends on
            ' explicitly.
            Select Case cmb_TipoArquivo.SelectedIndex

                ' Each case number is the position of a type in cmb_TipoArquivo, so inserting or
                ' removing an item there moves every later type onto the wrong case. An index with
                ' no case gets only the reset above and keeps every other control as it was: -1
                ' when nothing is selected, 27, or anything above 28. For type 0 the four product
                ' filters and the entity filter are on, while unit, price table and resale code
                ' are off.
                Case 0 ' Relação de Produtos

                    ' Each filter is made of four controls: the lab_ caption, the btn_ lookup
                    ' button, the txt_ box and the lbl_ label. Every case writes the four of a
                    ' group to the same state.
                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    ' Product, group, subgroup and brand are switched separately. Types 12 and 13
                    ' turn subgroup on while group stays off, and type 4 turns on subgroup alone.
                    lab_Grupo.Enabled = True
                    btn_Grupo.Enabled = True
                    txt_Grupo.Enabled = True
                    lbl_Grupo.Enabled = True
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = True
                    btn_Marca.Enabled = True
                    txt_Marca.Enabled = True
                    lbl_Marca.Enabled = True

                    ' The entity filter is enabled only for types 0, 1, 12 and 28. Every other
                    ' case turns it off, except type 19, which does not write it.
                    lab_Entidade.Enabled = True
                    btn_Entidade.Enabled = True
                    txt_Entidade.Enabled = True
                    lbl_Entidade.Enabled = True

                    ' The unit filter and cmb_UsarTabelaPreco are enabled only for types 4 and 13.
                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    ' The resale code box and its caption are enabled only for types 16 and 25.
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 1 keeps only the entity filter, so it differs from type 0 in the product,
                ' group, subgroup and brand filters alone. Type 28 sets these same filters the
                ' same way.
                Case 1 ' Empresa

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = True
                    btn_Entidade.Enabled = True
                    txt_Entidade.Enabled = True
                    lbl_Entidade.Enabled = True

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Cases 2, 3, 5 to 8, 10, 11 and 18 disable every filter listed. They leave the dates
                ' enabled, and branch, ckd_Opcoes and Label7 as they were.
                Case 2 ' Serviço de saída

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 3 writes exactly the values of type 2, and so do types 5 to 8, 10, 11 and
                ' 18. A change meant for all of them has to be repeated in each of these cases.
                Case 3 ' Informação Complementar da Nota

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 4 opens only the subgroup filter among the product filters, together with
                ' the unit filter and cmb_UsarTabelaPreco. Type 13 opens the same unit and price
                ' controls and enables Label7, but this case does not write Label7, so Label7
                ' keeps the state of the previous selection.
                Case 4 ' Mensagem da nota

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = True
                    btn_Unidade.Enabled = True
                    lbl_Unidade.Enabled = True
                    lab_Unidade.Enabled = True
                    ' cmb_UsarTabelaPreco follows the unit filter in every case that writes them.
                    ' Both are on for types 4 and 13 and both are off everywhere else they are
                    ' written.
                    cmb_UsarTabelaPreco.Enabled = True
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Types 5 to 8 repeat the writes of type 2 one for one. Types 15, 17, 20 and 26
                ' start from the same list and then also change dates, branch or month controls.
                Case 5 ' Histórico

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                Case 6 ' Serviços avulsos

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                Case 7 ' Serv Avulsos Obrig Acess

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                Case 8 ' Serv Avulsos Não Soc Med

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 9 turns on the four product filters without the entity filter. Type 14
                ' writes exactly the same values, and types 16 and 25 add the resale code to this
                ' set and differ in the dates.
                Case 9 ' Produtos Iniciais

                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    lab_Grupo.Enabled = True
                    btn_Grupo.Enabled = True
                    txt_Grupo.Enabled = True
                    lbl_Grupo.Enabled = True
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = True
                    btn_Marca.Enabled = True
                    txt_Marca.Enabled = True
                    lbl_Marca.Enabled = True

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 10 disables every product filter, unlike types 9, 12, 13 and 14, which
                ' enable some of them. Both dates stay enabled from the reset.
                Case 10 ' Posição do Produto no Mês

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 11 writes the same values as type 2, and both period dates stay enabled
                ' from the reset at the top.
                Case 11 ' Preço / Produtos Tributar 2

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 12 enables product, subgroup and entity but not group or brand. A subgroup
                ' can therefore be chosen while the group box stays disabled.
                Case 12 ' Estoque Valorizado por Produto Analítico 

                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = True
                    btn_Entidade.Enabled = True
                    txt_Entidade.Enabled = True
                    lbl_Entidade.Enabled = True

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 13 enables product, subgroup and brand and leaves group and entity off. It
                ' is the only type besides 4 with the unit filter and the price table combo
                ' enabled.
                Case 13 ' Estoque Valorizado por Produto Sintético

                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = True
                    btn_Marca.Enabled = True
                    txt_Marca.Enabled = True
                    lbl_Marca.Enabled = True

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = True
                    btn_Unidade.Enabled = True
                    lbl_Unidade.Enabled = True
                    lab_Unidade.Enabled = True
                    cmb_UsarTabelaPreco.Enabled = True
                    ' Label7 is enabled only here. Cases 21 to 24 disable it and every other case
                    ' leaves it unchanged, so after those types it stays disabled until type 13 is
                    ' picked.
                    Label7.Enabled = True
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 14 writes exactly the values of type 9. Changing one of the two cases does
                ' not change the other.
                Case 14 ' Posição do Produto / Grupo

                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    lab_Grupo.Enabled = True
                    btn_Grupo.Enabled = True
                    txt_Grupo.Enabled = True
                    lbl_Grupo.Enabled = True
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = True
                    btn_Marca.Enabled = True
                    txt_Marca.Enabled = True
                    lbl_Marca.Enabled = True

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 15 is the type 2 setup with the final date box turned off. The initial date
                ' stays enabled from the reset.
                Case 15 ' Atendimentos Aberto

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    ' Only the final date box is disabled, not its label lbDataFinal.
                    txt_DtFinal.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 16 enables product, group, subgroup, brand and the resale code. It disables
                ' the final date and its label while leaving the initial date enabled. Type 25 is
                ' the same except that both dates stay enabled.
                Case 16 ' Relação dos Produtos / Valor de Compra

                    ' Here the label lbDataFinal is disabled along with the box, whereas type 15
                    ' disables only the box.
                    txt_DtFinal.Enabled = False
                    lbDataFinal.Enabled = False
                    lbl_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    lab_Grupo.Enabled = True
                    btn_Grupo.Enabled = True
                    txt_Grupo.Enabled = True
                    lbl_Grupo.Enabled = True
                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = True
                    btn_Marca.Enabled = True
                    txt_Marca.Enabled = True
                    lbl_Marca.Enabled = True

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = True
                    lab_Cod_Revenda.Enabled = True

                ' Types 17 and 26 are the only ones that disable both dates. Unlike 26, this case
                ' writes no Text into them, so they still show the last dates typed or filled.
                Case 17 ' Mov de Produtos de Terceiros

                    ' Both date fields and their labels are disabled here, until the reset at the
                    ' top enables them for the next type picked.
                    txt_DtInicial.Enabled = False
                    lbDataInicial.Enabled = False
                    txt_DtFinal.Enabled = False
                    lbDataFinal.Enabled = False
                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 18 writes the same values as type 2, leaving both period dates enabled.
                Case 18 ' Retenções Tributárias

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Type 19 turns off the product, group, subgroup, brand, unit and resale code
                ' filters and shows gb_Detalhamento_Livro. It is the only case that makes that
                ' group box visible, and the reset at the top hides it again. The entity filter is
                ' not written here, so it keeps the state of the previous selection.
                Case 19 ' Livro Diário Microempresa
                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    txt_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                    ' These four unit writes repeat the ones just above with the same values.
                    ' cmb_UsarTabelaPreco is written only here in this case.
                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    gb_Detalhamento_Livro.Visible = True
                ' Type 20 is the only case that writes the branch controls lab_Filial, btn_Filial,
                ' txt_Filial and lbl_Filial. Its other filters are set as in type 2.
                Case 20

                    lab_Filial.Enabled = False
                    btn_Filial.Enabled = False
                    txt_Filial.Enabled = False
                    lbl_Filial.Enabled = False

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False


                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False

                ' Types 21 to 24 disable every filter, Label7 and the resale code, and set
                ' gb_Detalhamento_Livro.Enabled to False. They differ only in ckd_Opcoes and
                ' Label2: 21 and 23 disable them, 22 enables them and 24 leaves them alone.
                Case 21 ' Produto Como Componente 

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    Label7.Enabled = False

                    gb_Detalhamento_Livro.Enabled = False
                    gb_Detalhamento_Livro.Visible = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False
                    ' Disabling ckd_Opcoes keeps it on screen, since the reset set Visible to
                    ' True. Only case 28 hides it.
                    ckd_Opcoes.Enabled = False
                    Label2.Enabled = False

                ' Type 22 writes the same values as 21 and 23, except that it enables ckd_Opcoes
                ' and Label2. It is the only case that enables them.
                Case 22 ' NCM

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    Label7.Enabled = False

                    gb_Detalhamento_Livro.Enabled = False
                    gb_Detalhamento_Livro.Visible = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False
                    ckd_Opcoes.Enabled = True
                    Label2.Enabled = True

                ' Type 23 writes exactly the values of type 21.
                Case 23

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    Label7.Enabled = False

                    gb_Detalhamento_Livro.Enabled = False
                    gb_Detalhamento_Livro.Visible = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False
                    ckd_Opcoes.Enabled = False
                    Label2.Enabled = False

                ' Type 24 writes the filter, Label7, group box and resale code values of type 21.
                Case 24 ' Impostos do produto

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    Label7.Enabled = False

                    gb_Detalhamento_Livro.Enabled = False
                    gb_Detalhamento_Livro.Visible = False
                    txt_Cod_Revenda.Enabled = False
                    ' Unlike cases 21 to 23, this case does not enable or disable ckd_Opcoes or
                    ' Label2. That state comes from the previous selection.
                    lab_Cod_Revenda.Enabled = False


                ' Type 25 sets the same filters as type 16, resale code included, but leaves both
                ' period dates enabled. txt_DtFinal is written True again, and lbDataFinal stays
                ' enabled from the reset.
                Case 25 ' Produtos Inicial Com Codigo de Revenda
                    txt_DtFinal.Enabled = True
                    lbl_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    lab_Grupo.Enabled = True
                    btn_Grupo.Enabled = True
                    txt_Grupo.Enabled = True
                    lbl_Grupo.Enabled = True
                    lab_Produto.Enabled = True
                    btn_Produto.Enabled = True
                    txt_Produto.Enabled = True
                    lbl_Produto.Enabled = True
                    lab_SubGrupo.Enabled = True
                    btn_SubGrupo.Enabled = True
                    txt_SubGrupo.Enabled = True
                    lbl_SubGrupo.Enabled = True
                    lab_Marca.Enabled = True
                    btn_Marca.Enabled = True
                    txt_Marca.Enabled = True
                    lbl_Marca.Enabled = True

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    txt_Cod_Revenda.Enabled = True
                    lab_Cod_Revenda.Enabled = True

                ' Type 26 disables every filter and both dates, and shows gb_Ramo_Atividade and
                ' the month picker. It then fills the disabled date boxes with the first and last
                ' day of the month selected in cmbMeses, which is set to the current month.
                Case 26 ' MOVIMENTO AUXILIAR DE COMBUSTÍVEIS – MACOM

                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False

                    lab_Entidade.Enabled = False
                    btn_Entidade.Enabled = False
                    txt_Entidade.Enabled = False
                    lbl_Entidade.Enabled = False

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    ' gb_Ramo_Atividade is shown only for this type. The reset at the top hides it
                    ' for all others, and case 28 also sets it hidden.
                    gb_Ramo_Atividade.Visible = True
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False
                    ' The dates are disabled but still receive Text below. For this type the
                    ' period comes from cmbMeses and the clock rather than from typing.
                    txt_DtFinal.Enabled = False
                    lbDataFinal.Enabled = False
                    txt_DtInicial.Enabled = False
                    lbDataInicial.Enabled = False
                    ' The month combo and its label are enabled only for this type, and shown
                    ' again where case 28 disabled and hid them.
                    lbDataMovimentacao.Enabled = True
                    cmbMeses.Enabled = True
                    lbDataMovimentacao.Visible = True
                    cmbMeses.Visible = True
                    ' Selects the current month, counting from index 0: in March, Month is 3 and
                    ' the index is 2. The combo needs at least twelve items. Otherwise, setting an
                    ' index past its last item throws ArgumentOutOfRangeException, and the catch
                    ' below reports it before the dates are filled. Each time type 26 is picked,
                    ' any month chosen earlier is replaced by the current one.
                    cmbMeses.SelectedIndex = DateTime.Now.Month - 1

                    ' The month is read back from the combo and shifted to the range 1 to 12, so
                    ' index 2 gives iMes 3.
                    Dim iMes = cmbMeses.SelectedIndex + 1
                    ' Assigning a DateTime to Text converts it to a string in the current
                    ' culture's date format. Because the time part is midnight, only the date
                    ' appears. For iMes 3 this is the first of March of the current year.
                    txt_DtInicial.Text = New DateTime(DateTime.Now.Year, iMes, 1)
                    ' DaysInMonth gives the last day: 31 for March, 30 for April, and 28 or 29 for
                    ' February depending on whether the current year is a leap year.
                    txt_DtFinal.Text = New DateTime(DateTime.Now.Year, iMes, DateTime.DaysInMonth(DateTime.Now.Year, iMes))


                ' Type 28 keeps only the entity filter and enables both dates. It hides the month
                ' picker together with ckd_Opcoes and Label2, and fills the period with the
                ' current calendar month.
                Case 28


                    lab_Produto.Enabled = False
                    btn_Produto.Enabled = False
                    txt_Produto.Enabled = False
                    lbl_Produto.Enabled = False
                    lab_Grupo.Enabled = False
                    btn_Grupo.Enabled = False
                    txt_Grupo.Enabled = False
                    lbl_Grupo.Enabled = False
                    lab_SubGrupo.Enabled = False
                    btn_SubGrupo.Enabled = False
                    txt_SubGrupo.Enabled = False
                    lbl_SubGrupo.Enabled = False
                    lab_Marca.Enabled = False
                    btn_Marca.Enabled = False
                    txt_Marca.Enabled = False
                    lbl_Marca.Enabled = False


                    ' Entity is the only product or entity filter enabled for this type.
                    lab_Entidade.Enabled = True
                    btn_Entidade.Enabled = True
                    txt_Entidade.Enabled = True
                    lbl_Entidade.Enabled = True

                    txt_Unidade.Enabled = False
                    btn_Unidade.Enabled = False
                    lbl_Unidade.Enabled = False
                    lab_Unidade.Enabled = False
                    cmb_UsarTabelaPreco.Enabled = False
                    gb_Ramo_Atividade.Visible = False
                    txt_Cod_Revenda.Enabled = False
                    lab_Cod_Revenda.Enabled = False
                    ' The dates are enabled again here, matching the reset, so the period filled
                    ' below can be edited in the boxes.
                    txt_DtFinal.Enabled = True
                    lbDataFinal.Enabled = True
                    txt_DtInicial.Enabled = True
                    lbDataInicial.Enabled = True
                    ' lbDataMovimentacao is enabled and cmbMeses disabled, but both are hidden
                    ' just below. Neither state shows until case 26 writes them again.
                    lbDataMovimentacao.Enabled = True
                    cmbMeses.Enabled = False
                    ' Case 28 hides the month controls instead of only disabling them. Case 26
                    ' shows them again.
                    lbDataMovimentacao.Visible = False
                    cmbMeses.Visible = False

                    ' In VB, CInt(True) is -1 and CInt(False) is 0. In January the comparison is
                    ' True and the index becomes -1, which leaves no month selected. In any other
                    ' month it is 0, the first item. Either way the combo is hidden at this point,
                    ' and the dates below come from the clock, not from this selection.
                    cmbMeses.SelectedIndex = CInt(DateTime.Now.Month = 1)
                    ' These are hidden too, until the reset at the top shows them for the next
                    ' type picked. Cases 21 to 23 change only their Enabled state.
                    ckd_Opcoes.Visible = False
                    Label2.Visible = False

                    ' Fills the period with the current month from the clock. On any day in April
                    ' the boxes get the first and the thirtieth of April of the current year, in
                    ' the same text format as case 26.
                    txt_DtInicial.Text = New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1)
                    ' DaysInMonth uses the same year and month, so the final date is that month's
                    ' last day, for example the 31st in December.
                    txt_DtFinal.Text = New DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.DaysInMonth(DateTime.Now.Year, DateTime.Now.Month))

            End Select

        Catch ex As Exception

            ' Reports the exception message followed by a line naming the method, obtained by
            ' reflection, which here is Configura_Filtros, together with the form's Name. The
            ' exception is caught here rather than passed to the caller.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

    End Sub

End Class
