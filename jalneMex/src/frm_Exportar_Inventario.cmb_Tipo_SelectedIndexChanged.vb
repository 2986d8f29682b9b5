' Reconfigures the inventory export form's filter inputs each time the user picks a different
' export type in cmb_Tipo. The single handler first saves the chosen item's text in the form field
' Ds_Tipo_Arquivo and clears the shared Variaveis.ErrorProvider. It then uses the selected index,
' from 0 to 19, to switch the date range, product, entity, company and branch inputs on or off.
' Inputs that a type turns off are mostly blanked as well. The company and branch boxes are
' refilled every time from Variaveis.Codigo_Empresa and Variaveis.Codigo_Filial. Each index has
' its own hard-coded block, so adding or reordering items in cmb_Tipo must be matched here.
Imports Mivorio.Empresarial.Negocios
Imports ADODB

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fires on every selection change, including one made from code. For each index from 0 to 19,
    ''' the matching case assigns Enabled on the same sixteen controls. The enabled layout therefore
    ''' depends only on the new index and never on the previous one. Some texts are not reset,
    ''' though: both dates in most cases, and the product and description labels in indexes 1 and 2.
    ''' These can carry over from the earlier selection.
    ''' </summary>
    Private Sub cmb_Tipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Tipo.SelectedIndexChanged
        ' Stores the item's display text, not its position. The Select Case below goes by
        ' position, so each item's text and its index must stay paired in the combo's item list
        ' for the two to agree.
        Ds_Tipo_Arquivo = Me.cmb_Tipo.SelectedItem.ToString
        ' Clear removes every error icon and message the shared ErrorProvider holds, on any
        ' control. Warnings raised against inputs of the previous type therefore do not stay next
        ' to controls that may now be disabled or blanked.
        Variaveis.ErrorProvider.Clear()

        ' Dispatch is by zero-based position in the item list. Indexes 3 through 18 share one
        ' identical block, while 0, 1, 2 and 19 each differ. There is no Case Else, so an index
        ' above 19 matches nothing and leaves every control as the previous selection set it.
        Select Case cmb_Tipo.SelectedIndex
            ' Index 0 is the narrowest layout. Only the start date is open. The end date, product,
            ' entity, company and branch are all locked, and the end date, product, entity and
            ' both description labels are blanked.
            Case 0
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = False
                ' The end date text is emptied only in this case. Every other case leaves both
                ' date texts as they are, even index 19, which disables both date boxes.
                Me.txt_DtFinal.Text = ""
                Me.txt_DtFinal.Enabled = False
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                ' Company and branch are fully locked here, lookup buttons included. This is the
                ' only index where txt_Filial, btn_Filial and btn_Empresa are disabled, so the
                ' values used are the defaults written a few lines below.
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = False
                Me.lbl_Filiais.Enabled = False
                Me.lbl_Empresas.Enabled = False
                Me.btn_Empresa.Enabled = False
                Me.btn_Filial.Enabled = False
                ' Refills company and branch from the defaults held in Variaveis, replacing
                ' anything typed or looked up under another type. Every case from 0 to 19 ends
                ' with this same pair of assignments.
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                ' The company and branch descriptions are blanked to match the freshly reset
                ' codes.
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Index 1 opens the date range and the product filter. The entity filter is closed and
            ' blanked.
            Case 1
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                ' Product is enabled without clearing txt_Produto or lbl_Produto. A product chosen
                ' under index 2 is still there after switching to index 1. Coming from index 0 or
                ' from 3 to 19, the product arrives already empty, because those cases blank it.
                Me.txt_Produto.Enabled = True
                Me.btn_Produto.Enabled = True
                Me.lbl_Produtos.Enabled = True
                ' Entity is disabled and its code and description are emptied. Going from index 2
                ' to index 1 therefore drops the entity but keeps the product.
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.lbl_Entidades.Enabled = False
                ' From index 1 onward, the company text box stays read-only while btn_Empresa and
                ' lbl_Empresas are enabled. The company code is not typed in directly, but its
                ' button remains usable. The branch box is editable alongside its button.
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                ' Unlike index 0 and indexes 3 to 19, lbl_Empresa and lbl_Filial are not cleared
                ' in this case. They keep whatever text they held while the codes underneath are
                ' reset to the defaults.
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
            ' Index 2 is the most open layout: date range, product and entity are all enabled, and
            ' none of their texts is cleared. Going from 1 to 2 keeps the product, and going from
            ' 2 to 1 blanks only the entity.
            Case 2
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Enabled = True
                Me.btn_Produto.Enabled = True
                Me.lbl_Produtos.Enabled = True
                ' The entity filter, with its text box, button and caption, is enabled only for
                ' this index. Every other case disables it and empties both txt_Entidade and
                ' lbl_Entidade.
                Me.btn_Entidade.Enabled = True
                Me.txt_Entidade.Enabled = True
                Me.lbl_Entidades.Enabled = True
                ' Same company and branch arrangement as index 1: company read-only with its
                ' button on, branch editable.
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                ' As in index 1, the codes are reset but lbl_Empresa and lbl_Filial keep their
                ' earlier text.
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
            ' Indexes 3 to 18 all run this block. It gives a full date range, no product or entity
            ' filter, and company and branch reset to defaults with their description labels
            ' blanked.
            Case 3
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                ' Product and entity are cleared as well as disabled. A value picked under index 1
                ' or 2 is therefore gone if the user later returns to index 1 or 2.
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                ' As from index 1 onward, the company text stays read-only while its button and
                ' caption are enabled. The branch box is editable.
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                ' The codes are reset first and then the descriptions are blanked. For example, a
                ' branch typed under index 5 reverts to Variaveis.Codigo_Filial as soon as index 6
                ' is chosen.
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Index 4 repeats the index 3 block line for line. A layout change meant for a group
            ' of these types has to be made in each copy it should affect.
            Case 4
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Same layout as indexes 3 and 4. Both dates are enabled, but their texts are not
            ' reset, so dates entered earlier carry over.
            Case 5
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Identical to index 3. Choosing it after index 2 disables and empties the product and
            ' entity that index 2 had left open.
            Case 6
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 7
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Identical to index 3. Switching among indexes 3 to 18 still rewrites every control.
            ' The visible effect is only that company and branch snap back to the defaults and
            ' their labels are blanked.
            Case 8
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 9
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 10
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 11
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Identical to index 3. The product and entity buttons are disabled along with their
            ' text boxes, so no lookup can refill them while this type is selected.
            Case 12
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 13
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 14
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 15
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Identical to index 3.
            Case 16
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            Case 17
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Last of the shared block. The next case differs from it only in the four date
            ' controls.
            Case 18
                Me.txt_DtInicial.Enabled = True
                Me.lbl_Data_Ini.Enabled = True
                Me.lbl_Data_Fim.Enabled = True
                Me.txt_DtFinal.Enabled = True
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
            ' Index 19 matches indexes 3 to 18 except that the date range is closed too. Branch
            ' and the company button remain as the only inputs the user can change.
            Case 19
                ' Both date boxes and their captions are disabled, but their text is not cleared.
                ' Dates typed under an earlier type stay visible in the greyed-out boxes.
                Me.txt_DtInicial.Enabled = False
                Me.lbl_Data_Ini.Enabled = False
                Me.lbl_Data_Fim.Enabled = False
                Me.txt_DtFinal.Enabled = False
                Me.txt_Produto.Text = ""
                Me.txt_Produto.Enabled = False
                Me.btn_Produto.Enabled = False
                Me.lbl_Produto.Text = ""
                Me.lbl_Produtos.Enabled = False
                Me.btn_Entidade.Enabled = False
                Me.txt_Entidade.Text = ""
                Me.lbl_Entidades.Enabled = False
                Me.lbl_Entidade.Text = ""
                Me.txt_Entidade.Enabled = False
                Me.txt_Empresa.Enabled = False
                ' The branch box stays editable even here, as in every index except 0.
                Me.txt_Filial.Enabled = True
                Me.lbl_Filiais.Enabled = True
                Me.lbl_Empresas.Enabled = True
                Me.btn_Empresa.Enabled = True
                Me.btn_Filial.Enabled = True
                ' As in every case, the company and branch codes are refilled from Variaveis and
                ' then their descriptions are blanked. This leaves the form matching the defaults
                ' whichever index came before.
                Me.txt_Empresa.Text = Variaveis.Codigo_Empresa
                Me.txt_Filial.Text = Variaveis.Codigo_Filial
                Me.lbl_Empresa.Text = ""
                Me.lbl_Filial.Text = ""
        End Select
    End Sub

End Class
