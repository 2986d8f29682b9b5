' Writes the commission split for one invoice item into TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES,
' reading the launch, item, customer, product and seller codes from the form's text boxes. The
' customer's registered seller is compared with the seller typed on the form. When they differ and
' the company divides commissions, up to two plain rows are written (customer's seller, then form
' seller) and the method ends. Otherwise the seller's entries in
' TBL_ENTIDADES_VENDEDORES_COMISSOES supply one row per listed entity with its percentage,
' preferring entries for the product's subgroup. After the transaction on CnBanco is opened, all
' writes share it; it is committed on each normal exit and rolled back in the handler.
Imports System.Drawing.Drawing2D
Imports ADODB
Imports nMivorio.Configuracoes.BD
Imports nMivorio.Tools.Business
Imports prj_PDV.BLL
Imports prj_PDV.DAO
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Controle.DAO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Controle.Apresentacao.Materiais
Imports Mivorio.Empresarial.IBLL

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

#Region "Comissões"

    ''' <summary>
    ''' Takes no arguments; every input comes from ed_Lancamento, ed_Item, ed_Cliente, txt_Produto
    ''' and txt_Vendedor, so those boxes must already hold the item's codes when it is called.
    ''' </summary>
    Private Sub Comissao_Vendedor_Agrupado()
        Dim vlTransacao As Boolean = False
        Try
            ' Int64.Parse throws on a blank or non-numeric box, which lands in the handler before
            ' any transaction exists, so only the error is reported.
            Dim vlLancamento As Int64 = Int64.Parse(Me.ed_Lancamento.Text),
                vlItemVenda As Int64 = Int64.Parse(Me.ed_Item.Text),
                vlCliente As Int64 = Int64.Parse(Me.ed_Cliente.Text),
                vlProduto As Int64 = Int64.Parse(txt_Produto.Text),
                vlVendedor As Int64 = Int64.Parse(Me.txt_Vendedor.Text)
            ' Any existing commission row for this launch and item ends the method, so calling it
            ' again never adds duplicates. Rows here are written in a transaction, so if an
            ' error stops the method partway, the rows already written are undone and a retry
            ' writes this item again.
            If Funcoes.Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES", "CD_LANCAMENTO = " & vlLancamento & " AND CD_ITEM_VENDA = " & vlItemVenda) > 0 Then
                Exit Sub
            End If
            Call CnBanco.BeginTrans()
            ' The flag tells the handler whether a rollback is owed; it is cleared right after
            ' each commit so a later error cannot roll back a finished transaction.
            vlTransacao = True
            Dim vlMax As Int64,
                vlSubGrupo As String

            vlMax = 0
            ' The product's subgroup is read here but used only later, to pick subgroup-specific
            ' commission entries.
            vlSubGrupo = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_SUBGRUPO", "TBL_MATERIAIS", "CD_MATERIAL = " & vlProduto, "", "", False)

            Dim rs,
                rsAux As New Recordset,
                stSQL,
                vlVendedorCliente,
                vlVendedorSubGrupo As String

            stSQL = ""
            frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor Cliente."
            Application.DoEvents()
            vlVendedorCliente = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_VENDEDOR", "TBL_ENTIDADES", "CD_ENTIDADE = " & vlCliente, "", "", False)
            ' The customer's seller is compared as text with the seller box, so 7 against 7 skips
            ' the split, while any other value, including a non-numeric one, goes on to the
            ' company check.
            If vlVendedorCliente <> Me.txt_Vendedor.Text Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Divide Comissão."
                Application.DoEvents()
                ' The split only happens when the company's X_DIVIDE_COMISSAO_VENDEDOR converts to
                ' True; otherwise control falls through to the table-driven rules below even
                ' though the sellers differ.
                If CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "X_DIVIDE_COMISSAO_VENDEDOR", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)) = True Then
                    frm_Principal.st_Status.Text = "Aguarde... Gravando Comissão dos Vendedores."
                    Application.DoEvents()
                    ' The customer's seller gets CD_ITEM 1 only when the lookup returned a number;
                    ' neither split row carries PR_COMISSAO.
                    If IsNumeric(vlVendedorCliente) Then
                        Call CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES " &
                                             "(    CD_LANCAMENTO," & _
                                                "                 CD_ITEM_VENDA," & _
                                                "      CD_ITEM," & _
                                                "    CD_VENDEDOR," & _
                                                "                 CD_USUARIO," & _
                                                "            CD_USUARIOAT)" & _
                                             "VALUES" & _
                                                "                                                (" & vlLancamento & ", " & vlItemVenda & ", 1,      " & vlVendedorCliente & "," & Codigo_Usuario & "," & Codigo_Usuario & ")")
                        vlMax = 1
                    End If
                    ' vlMax makes the form's seller CD_ITEM 2 after a customer-seller row and
                    ' CD_ITEM 1 when that row was skipped, so item numbers have no gap.
                    Call CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES " &
                                         "(    CD_LANCAMENTO," & _
                                            "                 CD_ITEM_VENDA," & _
                                            "           CD_ITEM," & _
                                            "                      CD_VENDEDOR," & _
                                            "                 CD_USUARIO," & _
                                            "            CD_USUARIOAT)" & _
                                         "VALUES" & _
                                            "                                                (" & vlLancamento & ", " & vlItemVenda & ", " & CStr(vlMax + 1) & ", " & vlVendedor & "," & Codigo_Usuario & "," & Codigo_Usuario & ")")
                    ' This branch commits and returns on its own, so the subgroup rules below
                    ' never add rows to a split item.
                    Call CnBanco.CommitTrans()
                    vlTransacao = False
                    frm_Principal.st_Status.Text = "Pronto."
                    Exit Sub
                End If
            End If
            frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedores do Cliente por SubGrupo."
            Application.DoEvents()
            ' Counts the seller's entries tied to a specific subgroup; the count decides below
            ' whether the seller's entries may be used without a subgroup match.
            vlVendedorSubGrupo = CStr(Funcoes.Busca_Count("TBL_ENTIDADES_VENDEDORES_COMISSOES", "CD_VENDEDOR = " & vlVendedor & " AND CD_SUBGRUPO > 0"))
            If Not IsNumeric(vlVendedorSubGrupo) Then
                vlVendedorSubGrupo = 0
            End If
            frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedores do Cliente."
            Application.DoEvents()
            ' A seller with no entries goes straight to the commit, which closes the transaction
            ' with no rows written, so a later call will process this item again.
            If Funcoes.Busca_Count("TBL_ENTIDADES_VENDEDORES_COMISSOES", "CD_VENDEDOR = " & vlVendedor) > 0 Then
                With rs
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                    Me.st_Status.Text = "Aguarde... Buscando Vendedores por SubGrupo"
                    Application.DoEvents()
                    If .State = 1 Then .Close()
                    ' First choice: this seller's entries whose CD_SUBGRUPO equals the product's
                    ' subgroup.
                    stSQL = "SELECT * FROM DBO.TBL_ENTIDADES_VENDEDORES_COMISSOES WHERE CD_VENDEDOR = " & vlVendedor & " AND CD_SUBGRUPO = " & vlSubGrupo
                    Call Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, stSQL)
                    stSQL = ""
                    If .RecordCount > 0 Then
                        ' Item numbers restart at 1 for this list, replacing whatever vlMax held.
                        vlMax = 1
                        Me.st_Status.Text = "Aguarde... Gravando Comissão dos Vendedores."
                        Application.DoEvents()
                        Do While Not .EOF
                            ' Each entry becomes one row whose CD_VENDEDOR is the entry's
                            ' CD_ENTIDADE. The percentage is turned to text and any comma swapped
                            ' for a dot so SQL reads it as a decimal, e.g. 2,5 under a
                            ' comma-decimal culture becomes 2.5.
                            Call CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES " &
                                                "(    CD_LANCAMENTO," & _
                                                    "                 CD_ITEM_VENDA," & _
                                                    "          CD_ITEM," & _
                                                    "                   CD_VENDEDOR," & _
                                                    "                        CD_USUARIO," & _
                                                    "            CD_USUARIOAT," & _
                                                    "           PR_COMISSAO)" & _
                                                "VALUES" & _
                                                    "                                                (" & vlLancamento & ", " & vlItemVenda & "," & vlMax & ", " & _
                                                !CD_ENTIDADE.Value & "," & Codigo_Usuario & "," & Codigo_Usuario & ", " & _
                                                Replace(CStr(CDbl(!PR_COMISSAO.Value)), ",", ".") & ")")
                            vlMax = vlMax + 1
                            .MoveNext()
                        Loop
                    ElseIf vlVendedorSubGrupo <= 0 Then
                        ' Reached only when no entry matches the product's subgroup and the seller
                        ' has no subgroup-specific entries at all; a seller whose entries cover
                        ' only other subgroups gets nothing written for this item.
                        Me.st_Status.Text = "Aguarde... Buscando Vendedores"
                        Application.DoEvents()
                        If .State = 1 Then .Close()
                        ' Fallback: every entry of the seller regardless of subgroup, numbered
                        ' from 1 and written exactly as in the subgroup loop.
                        stSQL = "SELECT * FROM DBO.TBL_ENTIDADES_VENDEDORES_COMISSOES WHERE CD_VENDEDOR = " & vlVendedor
                        Call Procedures.Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, rs, stSQL)
                        stSQL = ""
                        If .RecordCount > 0 Then
                            vlMax = 1
                            Me.st_Status.Text = "Aguarde... Gravando Comissão dos Vendedores."
                            Application.DoEvents()
                            Do While Not .EOF
                                Call CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS_COMISSOES " &
                                                    "(    CD_LANCAMENTO," & _
                                                        "                 CD_ITEM_VENDA," & _
                                                        "          CD_ITEM," & _
                                                        "                   CD_VENDEDOR," & _
                                                        "                        CD_USUARIO," & _
                                                        "            CD_USUARIOAT," & _
                                                        "           PR_COMISSAO)" & _
                                                    "VALUES" & _
                                                        "                                                (" & vlLancamento & ", " & vlItemVenda & "," & vlMax & ", " & _
                                                    !CD_ENTIDADE.Value & "," & Codigo_Usuario & "," & Codigo_Usuario & ", " & _
                                                    Replace(CStr(CDbl(!PR_COMISSAO.Value)), ",", ".") & ")")
                                vlMax = vlMax + 1
                                .MoveNext()
                            Loop
                        End If
                    End If
                    ' Closes the recordset left open by whichever query ran last before the
                    ' reference is released.
                    .Close()
                    rs = Nothing
                End With
            End If
            ' Commits whatever rows the chosen path wrote, which may be none.
            Call CnBanco.CommitTrans()
            vlTransacao = False
            Me.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' Rolls back only when a transaction was begun and not yet committed, as the flag
            ' records.
            If vlTransacao Then
                vlTransacao = False
                Call CnBanco.RollbackTrans()
            End If
            ' The message gets the method name appended before it goes to Trata_Erros along with
            ' this form's name.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

End Class
