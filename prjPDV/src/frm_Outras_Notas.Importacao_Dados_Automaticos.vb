' Builds an outras-notas note from documents picked in a search form, with the path chosen by the
' document type: a simples remessa copies one sale, and return types 1 to 6 copy sales, purchase
' entry notes or other emitted notes. Each path reads the type's settings, opens a search, takes
' the chosen codes from ed_Lancamento_Faturamento and Me.Tag, checks for notes already made from
' them, fills the header boxes and calls Gravar(0), which saves the header and puts the new code
' in lbl_Cod. Items are then inserted by SQL under that code and rescaled from the user's
' TMP_DEVOLUCOES_AUTOMATICAS rows, so Gravar must run before any item step.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Reflection
Imports Microsoft.SqlServer.Server
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.DLLNET
Imports Mivorio.Empresarial.Design.Interfaces
Imports Mivorio.Empresarial.Entities.Enumeradores
Imports Mivorio.Empresarial.Entities.Estruturas
Imports Mivorio.Empresarial.Utilitarios
Imports Pririro.Fiscal
Imports nMivorio.SATCFe
Imports System.Web.Services
Imports ADODB
Imports Mivorio.Empresarial.Design.ViewModels

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments. Every input comes from form controls (txt_TipoDoc,
    ''' ed_Lancamento_Faturamento, Me.Tag), from shared values such as Codigo_Usuario,
    ''' Codigo_Empresa and Codigo_Filial, and from the rows the search forms leave in
    ''' TMP_DEVOLUCOES_AUTOMATICAS. Any error thrown anywhere in the body, including inside Gravar's
    ''' callers' SQL, ends in the single Catch at the bottom, which reports it through Trata_Erros
    ''' and returns. Statements already executed by CnBanco.Execute before the error are not undone
    ''' by anything in this method.
    ''' </summary>
    Private Sub Importacao_Dados_Automaticos()
        Try
            ' Cleared at the start so that the "#"-separated list of origins split in the 5/6
            ' branch holds only what the search opened during this run puts there, and not origins
            ' left by an earlier import.
            Variaveis.Ds_Origem_Nota_Devolucao = String.Empty
            ' A fresh list replaces Lista_Documentos_Importados on every run. Each imported item
            ' in the return branches adds one entry to it, and the whole list is handed to
            ' Gerar_Documentos_Importados after the items are saved, so entries from a previous
            ' import must not survive into this one.
            Dim _Documentos_Importados As List(Of Documentos_Importados) = New List(Of Documentos_Importados)
            Lista_Documentos_Importados = _Documentos_Importados

            ' Without a numeric document type there is nothing to look up, and the type's SQL
            ' below concatenates txt_TipoDoc.Text directly, so the method returns here before
            ' opening anything.
            If Not IsNumeric(txt_TipoDoc.Text) Then
                Exit Sub
            End If

            ' This local Recordset shares its name with the form-level TbNotaEmitida that Gravar
            ' opens and updates. Inside this method the bare name means this local object; the
            ' form's recordset is reached only through Me.TbNotaEmitida. The aliases
            ' TbTipoDocs_Remessa and TbDocsEmitidos are assigned this same object, so
            ' Abrir_RecordSet is called with TbNotaEmitida while the rows are read through the
            ' alias.
            Dim TbNotaEmitida As Recordset = New Recordset
            ' CD_CME_Devolucao and Descricao_CME_Devolucao start as the document type's stock
            ' nature and are written into items whenever no per-item return nature is found. In
            ' the remessa loop they can also be replaced item by item from the tax grade.
            Dim Descricao_CME_Devolucao As String = "", CD_CME_Devolucao As Int64 = 0, SQL As String = ""
            Dim CD_Carteira As String = ""
            Dim CD_Forma_Pagamento As String = ""
            Dim CD_Operacao_Devolucao As Int64 = 0
            Dim CD_Vendedor As String = ""
            Dim X_Simples_Remessa As Boolean = False
            Dim X_Zerar_Frete As Boolean = False

            ' Looks up the entity linked to the current filial (Codigo_Filial, Codigo_Empresa)
            ' through TBL_EMPRESAS_FILIAIS. Its code is kept in CD_Vendedor and is written as
            ' CD_VENDEDOR only by the entry-note branch (types 3 and 4); the sale and emitted-note
            ' branches copy CD_VENDEDOR from the source item rows instead.
            Dim TbVendedor As New Recordset
            With TbVendedor
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            SQL = "SELECT B.CD_ENTIDADE AS CD_VENDEDOR, B.DS_ENTIDADE AS DS_ENTIDADE FROM TBL_EMPRESAS_FILIAIS A INNER JOIN  TBL_ENTIDADES B ON A.CD_ENTIDADE = B.CD_ENTIDADE WHERE A.CD_FILIAL = " & Codigo_Filial & " AND A.CD_EMPRESA = " & Codigo_Empresa & "" & ""
            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbVendedor, SQL)
            SQL = String.Empty

            ' With no filial row, CD_Vendedor stays the empty string it was declared with; only
            ' the first row is read when several match.
            If TbVendedor.RecordCount > 0 Then
                CD_Vendedor = TbVendedor.Fields("CD_VENDEDOR").Value
            End If

            ' Closed and released right away, since the vendor code is the only value needed from
            ' this query.
            TbVendedor.Close()
            TbVendedor = Nothing

            ' Reads the document type's default wallet and payment form, its return kind
            ' (CD_TIPO_DEVOLUCAO), whether it is a simples remessa and whether source freight is
            ' to be ignored. These five values decide which branch runs and how the header boxes
            ' are filled.
            If IsNumeric(txt_TipoDoc.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
                Application.DoEvents()

                Dim TbTipoDoc As Recordset = New Recordset
                With TbTipoDoc
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                SQL = "SELECT CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_TIPO_DEVOLUCAO, X_ZERAR_FRETE_DOCUMENTO_ORIGEM, " &
                      "X_SIMPLES_REMESSA FROM DBO.TBL_TIPO_DOCUMENTOS WHERE (CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbTipoDoc, SQL)
                SQL = String.Empty

                If TbTipoDoc.RecordCount > 0 Then
                    ' A NULL default wallet or payment form becomes "", which later fails
                    ' IsNumeric and makes the header take the wallet or payment form of the source
                    ' document instead.
                    If Not IsDBNull(TbTipoDoc.Fields("CD_CARTEIRA").Value) Then
                        CD_Carteira = TbTipoDoc.Fields("CD_CARTEIRA").Value
                    Else
                        CD_Carteira = ""
                    End If

                    If Not IsDBNull(TbTipoDoc.Fields("CD_FORMA_PAGAMENTO").Value) Then
                        CD_Forma_Pagamento = TbTipoDoc.Fields("CD_FORMA_PAGAMENTO").Value
                    Else
                        CD_Forma_Pagamento = ""
                    End If

                    ' These three columns are assigned without a DBNull test, unlike the two
                    ' above. A NULL in any of them raises a cast error that goes to the Catch at
                    ' the end of the method.
                    CD_Operacao_Devolucao = TbTipoDoc.Fields("CD_TIPO_DEVOLUCAO").Value
                    X_Simples_Remessa = TbTipoDoc.Fields("X_SIMPLES_REMESSA").Value
                    X_Zerar_Frete = TbTipoDoc.Fields("X_ZERAR_FRETE_DOCUMENTO_ORIGEM").Value
                Else
                    ' With no document type row, the return kind becomes 0 and X_Simples_Remessa
                    ' keeps its False default, so the method goes to the return branch and leaves
                    ' at the CD_Operacao_Devolucao = 0 test without importing anything.
                    CD_Carteira = ""
                    CD_Forma_Pagamento = ""
                    CD_Operacao_Devolucao = 0
                End If

                TbTipoDoc.Close()
                TbTipoDoc = Nothing
            End If

            ' The simples remessa path takes precedence over the return kind: when
            ' X_SIMPLES_REMESSA is set the whole return Select below is skipped, whatever
            ' CD_TIPO_DEVOLUCAO holds. Answering No to the prompt leaves the form untouched.
            If X_Simples_Remessa = True Then
                If MsgBox("Tipo de Documento Configurado para Simples Remessa!" & vbCr & "Confirma Buscar Lançamento de Venda para Gerar Remessa?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

                frm_Principal.st_Status.Text = "Informe o Número da Nota de Venda."
                Application.DoEvents()

                ' frm_Nome carries this form's name with the suffix "_Importar_Dados_Automaticos"
                ' and is set immediately before Centra_Pesquisa opens the sale search, so the
                ' search sees this caller's name at the moment it opens.
                frm_Nome = Me.Name & "_Importar_Dados_Automaticos"
                Call Centra_Pesquisa(frm_PesqNotas_Faturamento, "frm_Notas_Faturamento")

                If txt_TipoDoc.Enabled = True Then txt_TipoDoc.Focus()

                ' After the search returns, a non-numeric ed_Lancamento_Faturamento is taken as no
                ' sale chosen. The document type boxes are cleared and focus goes back to
                ' txt_TipoDoc, so the user starts again from the type.
                If Not IsNumeric(ed_Lancamento_Faturamento.Text) Then
                    txt_TipoDoc.Text = ""
                    lbl_TipoDoc.Text = ""
                    lbl_Operacao.Text = ""
                    txt_TipoDoc.Focus()

                    Exit Sub
                End If

                ' TbTipoDocs_Remessa is the same object as the local TbNotaEmitida. Setting its
                ' connection and client cursor here prepares that object for every Abrir_RecordSet
                ' call below that passes TbNotaEmitida, and RecordCount is only reliable on a
                ' client-side cursor.
                Dim TbTipoDocs_Remessa As Recordset = TbNotaEmitida
                With TbTipoDocs_Remessa
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                frm_Principal.st_Status.Text = "Aguarde... Verificando Remessas Existentes."
                Application.DoEvents()

                If TbTipoDocs_Remessa.State = 1 Then TbTipoDocs_Remessa.Close()

                ' A remessa counts as already made when a note in SEL_NOTAS_EMITIDAS has this sale
                ' in CD_NOTA_FATURAMENTO_IMPORTADA, has X_SIMPLES_REMESSA = 1 and CD_STATUS = 2.
                ' Gravar writes ed_Lancamento_Faturamento into CD_NOTA_FATURAMENTO_IMPORTADA for
                ' simples remessa types, which is what makes a saved remessa findable here.
                SQL = "SELECT CD_NOTA, CD_NOTA_FATURAMENTO_IMPORTADA FROM DBO.SEL_NOTAS_EMITIDAS WHERE " &
                        "(CD_NOTA_FATURAMENTO_IMPORTADA = " & ed_Lancamento_Faturamento.Text & ") AND " &
                        "(X_SIMPLES_REMESSA = 1) AND (CD_STATUS = 2)"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                SQL = String.Empty

                ' When a remessa exists, No opens the first matching note (first row's CD_NOTA)
                ' through Localizar and stops; Yes calls Novo(0) and goes on to build another
                ' remessa for the same sale.
                If TbTipoDocs_Remessa.RecordCount > 0 Then
                    If MsgBox("Remessa já Existente para o Documento Selecionado!" & vbCr & "Confirma Gerar Novo Lançamento de Remessa?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then

                        Codigo_Pesquisado = TbTipoDocs_Remessa.Fields("CD_NOTA").Value
                        Call Localizar()

                        TbTipoDocs_Remessa.Close()
                        TbNotaEmitida = Nothing
                        Exit Sub
                    Else
                        Call Novo(0)

                    End If

                    TbTipoDocs_Remessa.Close()
                Else
                    TbTipoDocs_Remessa.Close()
                End If

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza do Tipo de Documento."
                Application.DoEvents()

                ' The stock nature (CME) is taken from the document type through the join with
                ' TBL_CME. A missing join row or a non-numeric CD_CME stops the import with a
                ' message before any header is saved.
                If TbTipoDocs_Remessa.State = 1 Then TbTipoDocs_Remessa.Close()

                SQL = "SELECT dbo.TBL_CME.CD_CME, dbo.TBL_CME.DS_CME FROM dbo.TBL_TIPO_DOCUMENTOS INNER JOIN dbo.TBL_CME ON dbo.TBL_TIPO_DOCUMENTOS.CD_CME = " &
                      "dbo.TBL_CME.CD_CME WHERE (DBO.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                SQL = String.Empty

                If TbTipoDocs_Remessa.RecordCount > 0 AndAlso IsNumeric(TbTipoDocs_Remessa.Fields("CD_CME").Value) Then
                    CD_CME_Devolucao = TbTipoDocs_Remessa.Fields("CD_CME").Value
                    Descricao_CME_Devolucao = TbTipoDocs_Remessa.Fields("DS_CME").Value
                Else
                    Call MsgBox("Atenção! Natureza de Estoque Não Informado no Cadastro de Tipo de Documento. Operação Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Importando NF Faturamento Cab."
                Application.DoEvents()

                If TbTipoDocs_Remessa.State = 1 Then TbTipoDocs_Remessa.Close()

                ' The sale header is read by CD_LANCAMENTO. If the sale row is not found, neither
                ' the header fill, Gravar nor the item copy runs, and the flow goes straight to
                ' the partial-return cleanup below.
                SQL = "SELECT CD_LANCAMENTO, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_DOCUMENTO, DT_EMISSAO, VL_FRETE, " &
                      "VL_SEGURO, VL_OUTRAS, VL_DESCONTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " &
                      Trim(ed_Lancamento_Faturamento.Text) + ")"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                SQL = String.Empty

                If TbTipoDocs_Remessa.RecordCount > 0 Then

                    txt_Entidade.Text = TbTipoDocs_Remessa.Fields("CD_CLIENTE").Value

                    ' A numeric wallet on the document type wins over the sale's wallet; for
                    ' example a type wallet of "7" is used even when the sale has wallet 3, while
                    ' a blank type wallet lets 3 through. Payment form follows the same precedence
                    ' just below.
                    If IsNumeric(CD_Carteira) Then
                        txt_Carteira.Text = CD_Carteira
                    Else
                        txt_Carteira.Text = TbTipoDocs_Remessa.Fields("CD_CARTEIRA").Value
                    End If

                    If IsNumeric(CD_Forma_Pagamento) Then
                        txt_FrPagto.Text = CD_Forma_Pagamento
                    Else
                        txt_FrPagto.Text = TbTipoDocs_Remessa.Fields("CD_FORMA_PAGAMENTO").Value
                    End If

                    Dim _Cancel As New CancelEventArgs

                    ed_Lancamento_Faturamento.Text = TbTipoDocs_Remessa.Fields("CD_LANCAMENTO").Value
                    ' Freight is copied from the sale only when X_ZERAR_FRETE_DOCUMENTO_ORIGEM is
                    ' off; with it on, txt_VlFrete_NF keeps whatever value the form already had.
                    ' Insurance, other charges and discount are always copied.
                    If X_Zerar_Frete = False Then
                        txt_VlFrete_NF.Text = TbTipoDocs_Remessa.Fields("VL_FRETE").Value
                    End If
                    txt_VlSeguro.Text = TbTipoDocs_Remessa.Fields("VL_SEGURO").Value
                    txt_VlOutras.Text = TbTipoDocs_Remessa.Fields("VL_OUTRAS").Value
                    txt_VlDesconto.Text = TbTipoDocs_Remessa.Fields("VL_DESCONTO").Value
                    ' The observation is replaced, not appended, with the sale's document number
                    ' and emission date, unlike the return branches, which append when txt_OBS
                    ' already has text.
                    txt_OBS.Text = "REMESSA DE NOTA FISCAL Nº: " & TbTipoDocs_Remessa.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbTipoDocs_Remessa.Fields("DT_EMISSAO").Value

                    ' Gravar saves the header from the boxes just filled and, for a new note, puts
                    ' the new CD_NOTA into lbl_Cod and Codigo_Pesquisado. The item inserts below
                    ' take lbl_Cod.Text as CD_NOTA, so they depend on this save having produced a
                    ' code.
                    Call Gravar(0)
                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens NF Faturamento."
                    Application.DoEvents()

                    If TbTipoDocs_Remessa.State = 1 Then TbTipoDocs_Remessa.Close()

                    ' All items of the sale are read here, with no filter from
                    ' TMP_DEVOLUCOES_AUTOMATICAS; trimming to the selected items happens
                    ' afterwards with the NOT IN delete.
                    SQL = "SELECT CD_ITEM, CD_MATERIAL, DS_MATERIAL, CD_LOTE, CD_ALMOXARIFADO, DS_UNIDADE, NR_QUANTIDADE, " &
                          "VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, AL_ICMS, Al_ICMS_SUBST, AL_MARGEM_SUBST, " &
                          "AL_IPI, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, PR_REDUCAO, CD_VENDEDOR FROM " &
                          "DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE (CD_LANCAMENTO = " & ed_Lancamento_Faturamento.Text + ")"
                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                    SQL = String.Empty

                    If TbTipoDocs_Remessa.RecordCount > 0 Then

                        Dim Ds_Grade = New DataSet
                        ' Me.TbNotaEmitida is the form-level recordset that Gravar and Localizar
                        ' use, not the local of the same name, which at this point holds the sale
                        ' items. Its DS_UF_ENTIDADE value is passed to Get_Grade_Tributaria for
                        ' every item.
                        Dim DS_UF_Empresa As String = Me.TbNotaEmitida.Fields("DS_UF_ENTIDADE").Value
                        Dim PR_REDUCAO As String = 0, PR_REDUCAO_ST As String = 0, PR_MARGEM_CALCULADA As String = 0, AL_ICMS As String = 0, Al_ICMS_SUBST As String = 0

                        ' Al_PIS and Al_COFINS are not local to this method. They are reset to 0
                        ' once before the loop, and each item can only raise them (see the
                        ' positive tests below), so the value an item writes can come from an
                        ' earlier item's grade.
                        Al_COFINS = 0
                        Al_PIS = 0

                        Do While Not TbTipoDocs_Remessa.EOF
                            ' Get_Grade_Tributaria returns a DataSet for the entity, material, UF
                            ' and document type. Three outcomes pick three insert shapes: a first
                            ' table with rows, a first table with no rows, or no table at all.
                            Ds_Grade = Get_Grade_Tributaria(Me, "", txt_Entidade.Text, TbTipoDocs_Remessa.Fields("CD_MATERIAL").Value, DS_UF_Empresa, False, txt_TipoDoc.Text, 1)

                            If Ds_Grade.Tables.Count > 0 Then
                                If Ds_Grade.Tables(0).Rows.Count > 0 Then
                                    ' With grade rows, the item's CME comes from the grade's
                                    ' simples remessa columns and overwrites CD_CME_Devolucao. The
                                    ' variable is not restored afterwards, so a later item whose
                                    ' grade has no rows inserts the CME set by this item, not the
                                    ' document type's.
                                    CD_CME_Devolucao = Ds_Grade.Tables(0).Rows(0)("CD_CME_SIMPLES_REMESSA").ToString
                                    Descricao_CME_Devolucao = Ds_Grade.Tables(0).Rows(0)("DS_CME_SIMPLES_REMESSA").ToString
                                    PR_REDUCAO = Ds_Grade.Tables(0).Rows(0)("NR_PERCENTUAL_RED_ICMS").ToString
                                    PR_REDUCAO_ST = Ds_Grade.Tables(0).Rows(0)("NR_PERCENTUAL_RED_ICMSST").ToString
                                    PR_MARGEM_CALCULADA = Ds_Grade.Tables(0).Rows(0)("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                    AL_ICMS = Ds_Grade.Tables(0).Rows(0)("AL_ICMS").ToString
                                    Al_ICMS_SUBST = Ds_Grade.Tables(0).Rows(0)("AL_ICMS_SUBST").ToString
                                    ' The PIS and COFINS rates are read as text and compared with
                                    ' 0 by Visual Basic conversion; only a rate above 0 replaces
                                    ' the current value. For example, an item with grade PIS 1,65
                                    ' followed by one with grade PIS 0 writes 1.65 for both.
                                    If Ds_Grade.Tables(0).Rows(0)("AL_PIS").ToString > 0 Then
                                        Al_PIS = Ds_Grade.Tables(0).Rows(0)("AL_PIS").ToString
                                    End If
                                    If Ds_Grade.Tables(0).Rows(0)("AL_COFINS").ToString > 0 Then
                                        Al_COFINS = Ds_Grade.Tables(0).Rows(0)("AL_COFINS").ToString
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    Application.DoEvents()

                                    ' Numbers are formatted with the workstation's decimal comma,
                                    ' so each one passes through Replace(",", ".") to become a SQL
                                    ' literal; 12,5 becomes 12.5. VL_DESCONTO_ITEM is PR_DESCONTO
                                    ' × VL_TOTAL / 100, so 10 and 250 give 25. A NULL lot or
                                    ' warehouse becomes the literal NULL, and text values have
                                    ' single quotes doubled and a NULL turned into "" by the & "".
                                    CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    "(" &
                                                    "    CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "         CD_MATERIAL, " &
                                                    "                        CD_LOTE, " &
                                                    "                        CD_ALMOXARIFADO, " &
                                                    "                        DS_CME, " &
                                                    "           DS_MATERIAL, " &
                                                    "                           DS_UNIDADE, " &
                                                    "                           NR_QUANTIDADE, " &
                                                    "                                            VL_UNITARIO, " &
                                                    "                                            VL_TOTAL, " &
                                                    "                                            VL_DESCONTO_ITEM, " &
                                                    "                                            PR_DESCONTO, " &
                                                    "                              AL_PIS, " &
                                                    "                                      AL_COFINS, " &
                                                    "                                            AL_ICMS, " &
                                                    "                                Al_ICMS_SUBST, " &
                                                    "                             AL_MARGEM_SUBST, " &
                                                    "                             AL_IPI, " &
                                                    "                                            VL_FRETE, " &
                                                    "                                            VL_SEGURO, " &
                                                    "                                            VL_OUTRAS, " &
                                                    "                                            VL_DESCONTO_RATEADO, " &
                                                    "                                            PR_REDUCAO, " &
                                                    "                                            PR_REDUCAO_ST, " &
                                                    "                                            CD_VENDEDOR) VALUES " &
                                                    "                                    (" & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & TbTipoDocs_Remessa.Fields("CD_ITEM").Value & ", " & CD_CME_Devolucao & ", " & TbTipoDocs_Remessa.Fields("CD_MATERIAL").Value & ", " & IIf(IsDBNull(TbTipoDocs_Remessa.Fields("CD_LOTE").Value), "NULL", TbTipoDocs_Remessa.Fields("CD_LOTE").Value) & ", " & IIf(IsDBNull(TbTipoDocs_Remessa.Fields("CD_ALMOXARIFADO").Value), "NULL", TbTipoDocs_Remessa.Fields("CD_ALMOXARIFADO").Value) & ", '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', '" & Replace(TbTipoDocs_Remessa.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" & Replace(TbTipoDocs_Remessa.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & Replace(TbTipoDocs_Remessa.Fields("NR_QUANTIDADE").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_UNITARIO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_TOTAL").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_DESCONTO").Value * TbTipoDocs_Remessa.Fields("VL_TOTAL").Value / 100, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_DESCONTO").Value, ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(AL_ICMS), ",", ".") & ", " & Replace(CDbl(Al_ICMS_SUBST), ",", ".") & ", " & Replace(CDbl(PR_MARGEM_CALCULADA), ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("AL_IPI").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_FRETE").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_SEGURO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_OUTRAS").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_DESCONTO_RATEADO").Value, ",", ".") & ", " & Replace(CDbl(PR_REDUCAO), ",", ".") & ", " & Replace(CDbl(PR_REDUCAO_ST), ",", ".") & ", " & TbTipoDocs_Remessa.Fields("CD_VENDEDOR").Value & ")")
                                Else
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                    Application.DoEvents()

                                    ' Grade table with no rows: the CME falls back to
                                    ' CD_CME_Devolucao, ICMS, ST, margin and reduction rates come
                                    ' from the sale item itself, PIS and COFINS come from the
                                    ' shared Al_PIS and Al_COFINS, and no PR_REDUCAO_ST column is
                                    ' written.
                                    CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    "(" &
                                                    "    CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "         CD_MATERIAL, " &
                                                    "                        CD_LOTE, " &
                                                    "                        CD_ALMOXARIFADO, " &
                                                    "                        DS_CME, " &
                                                    "           DS_MATERIAL, " &
                                                    "                           DS_UNIDADE, " &
                                                    "                           NR_QUANTIDADE, " &
                                                    "                                            VL_UNITARIO, " &
                                                    "                                            VL_TOTAL, " &
                                                    "                                            VL_DESCONTO_ITEM, " &
                                                    "                                            PR_DESCONTO, " &
                                                    "                              AL_PIS, " &
                                                    "                                      AL_COFINS, " &
                                                    "                                            AL_ICMS, " &
                                                    "                                      Al_ICMS_SUBST, " &
                                                    "                                            AL_MARGEM_SUBST, " &
                                                    "                                            AL_IPI, " &
                                                    "                                            VL_FRETE, " &
                                                    "                                            VL_SEGURO, " &
                                                    "                                            VL_OUTRAS, " &
                                                    "                                            VL_DESCONTO_RATEADO, " &
                                                    "                                            PR_REDUCAO, " &
                                                    "                                            CD_VENDEDOR) VALUES " &
                                                    "                                    (" & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & TbTipoDocs_Remessa.Fields("CD_ITEM").Value & ", " & CD_CME_Devolucao & ", " & TbTipoDocs_Remessa.Fields("CD_MATERIAL").Value & ", " & IIf(IsDBNull(TbTipoDocs_Remessa.Fields("CD_LOTE").Value), "NULL", TbTipoDocs_Remessa.Fields("CD_LOTE").Value) & ", " & IIf(IsDBNull(TbTipoDocs_Remessa.Fields("CD_ALMOXARIFADO").Value), "NULL", TbTipoDocs_Remessa.Fields("CD_ALMOXARIFADO").Value) & ", '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', '" & Replace(TbTipoDocs_Remessa.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" & Replace(TbTipoDocs_Remessa.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & Replace(TbTipoDocs_Remessa.Fields("NR_QUANTIDADE").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_UNITARIO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_TOTAL").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_DESCONTO").Value * TbTipoDocs_Remessa.Fields("VL_TOTAL").Value / 100, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_DESCONTO").Value, ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " ,  " &
                                                    Replace(TbTipoDocs_Remessa.Fields("AL_ICMS").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("Al_ICMS_SUBST").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("AL_MARGEM_SUBST").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("AL_IPI").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_FRETE").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_SEGURO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_OUTRAS").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_DESCONTO_RATEADO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_REDUCAO").Value, ",", ".") & ", " & TbTipoDocs_Remessa.Fields("CD_VENDEDOR").Value & ")")
                                End If
                            Else

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                Application.DoEvents()


                                ' No grade table at all: the same as the previous shape but
                                ' without AL_PIS and AL_COFINS in the column list, so those two
                                ' columns get whatever the table's defaults give.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    "(" &
                                                    "    CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "         CD_MATERIAL, " &
                                                    "                        CD_LOTE, " &
                                                    "                        CD_ALMOXARIFADO, " &
                                                    "                        DS_CME, " &
                                                    "           DS_MATERIAL, " &
                                                    "                           DS_UNIDADE, " &
                                                    "                           NR_QUANTIDADE, " &
                                                    "                                            VL_UNITARIO, " &
                                                    "                                            VL_TOTAL, " &
                                                    "                                            VL_DESCONTO_ITEM, " &
                                                    "                                            PR_DESCONTO, " &
                                                    "                                            AL_ICMS, " &
                                                    "                                            Al_ICMS_SUBST, " &
                                                    "                                            AL_MARGEM_SUBST, " &
                                                    "                                            AL_IPI, " &
                                                    "                                            VL_FRETE, " &
                                                    "                                            VL_SEGURO, " &
                                                    "                                            VL_OUTRAS, " &
                                                    "                                            VL_DESCONTO_RATEADO, " &
                                                    "                                            PR_REDUCAO, " &
                                                    "                                            CD_VENDEDOR) VALUES " &
                                                    "                                    (" & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & TbTipoDocs_Remessa.Fields("CD_ITEM").Value & ", " & CD_CME_Devolucao & ", " & TbTipoDocs_Remessa.Fields("CD_MATERIAL").Value & ", " & IIf(IsDBNull(TbTipoDocs_Remessa.Fields("CD_LOTE").Value), "NULL", TbTipoDocs_Remessa.Fields("CD_LOTE").Value) & ", " & IIf(IsDBNull(TbTipoDocs_Remessa.Fields("CD_ALMOXARIFADO").Value), "NULL", TbTipoDocs_Remessa.Fields("CD_ALMOXARIFADO").Value) & ", '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', '" & Replace(TbTipoDocs_Remessa.Fields("DS_MATERIAL").Value & "", "'", "''") & "', '" & Replace(TbTipoDocs_Remessa.Fields("DS_UNIDADE").Value & "", "'", "''") & "', " & Replace(TbTipoDocs_Remessa.Fields("NR_QUANTIDADE").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_UNITARIO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_TOTAL").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_DESCONTO").Value * TbTipoDocs_Remessa.Fields("VL_TOTAL").Value / 100, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_DESCONTO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("AL_ICMS").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("Al_ICMS_SUBST").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("AL_MARGEM_SUBST").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("AL_IPI").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_FRETE").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_SEGURO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_OUTRAS").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("VL_DESCONTO_RATEADO").Value, ",", ".") & ", " & Replace(TbTipoDocs_Remessa.Fields("PR_REDUCAO").Value, ",", ".") & ", " & TbTipoDocs_Remessa.Fields("CD_VENDEDOR").Value & ")")
                            End If
                            TbTipoDocs_Remessa.MoveNext()
                        Loop

                        ' Codigo_Pesquisado here is the value Gravar left: Gravar sets it to the
                        ' saved note's code right before its last Localizar. The hash therefore
                        ' covers the items just inserted under that note.
                        Call GravarMD5($"CD_NOTA = {Codigo_Pesquisado}", "TBL_NOTAS_EMITIDAS_ITENS")

                    End If

                End If

                ' Only the alias is released; the local TbNotaEmitida still holds the object and
                ' is closed at the end of the method.
                TbTipoDocs_Remessa = Nothing

                Dim TbDevolucaoParcial As Recordset = New Recordset
                With TbDevolucaoParcial
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With


                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Devolução Parcial."
                Application.DoEvents()

                If TbDevolucaoParcial.State = 1 Then TbDevolucaoParcial.Close()

                ' Items whose CD_ITEM has no row for this user in TMP_DEVOLUCOES_AUTOMATICAS are
                ' selected for deletion. The remessa inserts copied the sale's CD_ITEM unchanged,
                ' which is what lets them match TMP rows by CD_ITEM. With no TMP rows for the
                ' user, NOT IN over an empty set matches every item of the note.
                SQL = "SELECT CD_ITEM FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & lbl_Cod.Text & ") AND CD_ITEM NOT IN (SELECT CD_ITEM FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS " &
                      "WHERE CD_USUARIO = " & Codigo_Usuario & ")"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbDevolucaoParcial, SQL)
                SQL = String.Empty

                If TbDevolucaoParcial.RecordCount > 0 Then
                    Do While Not TbDevolucaoParcial.EOF
                        frm_Principal.st_Status.Text = "Aguarde... Excluindo não Importados - Devolução Parcial."
                        Application.DoEvents()

                        ' One DELETE per unselected item, each limited to this note by CD_NOTA.
                        CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE (CD_ITEM = " & TbDevolucaoParcial.Fields("CD_ITEM").Value & ") AND (CD_NOTA = " & lbl_Cod.Text & ")")

                        TbDevolucaoParcial.MoveNext()
                    Loop

                End If

                If TbDevolucaoParcial.State = 1 Then TbDevolucaoParcial.Close()

                ' Each TMP row sets the imported quantity of the matching item. For example,
                ' VL_UNITARIO 10 with NR_QUANTIDADE_IMPORTAR 3 gives VL_TOTAL 30 and NR_QUANTIDADE
                ' 3, and with PR_DESCONTO 5 the second UPDATE gives VL_DESCONTO_ITEM 1.5. The
                ' quantity is formatted through CDbl and Replace like the inserts above.
                SQL = "SELECT CD_ITEM, NR_QUANTIDADE_IMPORTAR FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE (CD_USUARIO = " & Codigo_Usuario & ")"
                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbDevolucaoParcial, SQL)
                SQL = String.Empty

                If TbDevolucaoParcial.RecordCount > 0 Then
                    Do While Not TbDevolucaoParcial.EOF
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Quantidades - Devolução Parcial."
                        Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_TOTAL = VL_UNITARIO * " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & ", NR_QUANTIDADE = " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & " WHERE CD_ITEM = " & TbDevolucaoParcial.Fields("CD_ITEM").Value & " AND CD_NOTA = " & lbl_Cod.Text)
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_DESCONTO_ITEM = ((VL_UNITARIO * " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & "* PR_DESCONTO)/100) WHERE CD_ITEM = " & TbDevolucaoParcial.Fields("CD_ITEM").Value & " AND CD_NOTA = " & lbl_Cod.Text)

                        TbDevolucaoParcial.MoveNext()
                    Loop

                    ' Rehashed once after all quantity updates, and only when there were TMP rows
                    ' to apply.
                    Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")
                End If

                If TbDevolucaoParcial.State = 1 Then TbDevolucaoParcial.Close()
                TbDevolucaoParcial = Nothing
                frm_Principal.st_Status.Text = "Aguarde... Buscando Descontos - Devolução Parcial."
                Application.DoEvents()

                ' Header discount for the remessa is the sum of VL_DESCONTO_RATEADO over all of
                ' this user's TMP rows. A non-numeric result, as when there are no rows, is taken
                ' as 0 and written as VL_DESCONTO 0.
                Dim Valor_Desconto As String = Sum_Campo_Tabela("VL_DESCONTO_RATEADO", "TMP_DEVOLUCOES_AUTOMATICAS", "CD_USUARIO = " & Codigo_Usuario)
                If Not IsNumeric(Valor_Desconto) Then Valor_Desconto = "0"

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Descontos - Devolução Parcial."
                Application.DoEvents()

                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = " & Replace(CDbl(Valor_Desconto), ",", ".") & " WHERE CD_NOTA = " & lbl_Cod.Text)
                Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")

                ' Reloads the saved note so the form shows the trimmed items and the new header
                ' discount.
                If IsNumeric(lbl_Cod.Text) Then
                    Codigo_Pesquisado = lbl_Cod.Text
                    Call Localizar()
                End If
            Else
                ' Return kind 0 means the document type is neither a remessa nor a return, so
                ' nothing is imported.
                If CD_Operacao_Devolucao = 0 Then Exit Sub

                ' Me.Tag is emptied before any search so that the "#"-separated codes split after
                ' the search are only those the search put there during this run.
                Me.Tag = ""
                ' Split on an empty string yields a one-element array holding "", which every
                ' IsNumeric test below skips, so loops over ds_Notas_Importadas run no body until
                ' a search fills Me.Tag. _ds_Origem_Nota_Devolucao is only filled in the 5/6
                ' branch.
                Dim Valor_Desconto As String = "0", ds_Notas_Importadas() As String = Split("", ""), _ds_Origem_Nota_Devolucao() As String = Split("", "")

                ' CD_Operacao_Devolucao is an Int64; Trim turns it into text and each Case
                ' compares it back as a number. Kinds 1/2 copy sales, 3/4 copy purchase entry
                ' notes and 5/6 copy sales or other emitted notes; the even kinds are partial
                ' returns, which get the quantity rescaling after this Select.
                Select Case Trim(CD_Operacao_Devolucao)
                    Case 1, 2
                        frm_Principal.st_Status.Text = "Informe o Número da Nota de Venda."
                        Application.DoEvents()

                        frm_Nome = Me.Name & "_Importar_Dados_Automaticos"
                        ' The search takes a caller left over (a DANFE printed before leaves its
                        ' own) before this one.
                        frm_Chamou = String.Empty
                        Call Centra_Pesquisa(frm_PesqNotas_Faturamento, "frm_Notas_Faturamento")

                        If txt_TipoDoc.Enabled = True Then txt_TipoDoc.Focus()

                        ' The search is expected to leave a numeric code in
                        ' ed_Lancamento_Faturamento; anything else is treated as cancelled and the
                        ' type fields are cleared.
                        If Not IsNumeric(ed_Lancamento_Faturamento.Text) Then
                            txt_TipoDoc.Text = ""
                            lbl_TipoDoc.Text = ""
                            lbl_Operacao.Text = ""
                            txt_TipoDoc.Focus()
                            Exit Sub
                        End If

                        ' Each element of the split Tag is one selected source note. With a Tag
                        ' such as "101#205", the loops below handle 101 and 205 in that order;
                        ' empty or non-numeric elements are skipped.
                        ds_Notas_Importadas = Split(Me.Tag, "#")

                        Dim TbDocsEmitidos As Recordset = TbNotaEmitida
                        With TbDocsEmitidos
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Devoluções Existentes."
                        Application.DoEvents()

                        ' Before anything is saved, each selected sale is checked for a note with
                        ' CD_STATUS = 2 that already has it in CD_NOTA_FATURAMENTO_IMPORTADA, the
                        ' column Gravar fills from ed_Lancamento_Faturamento for kinds 1 and 2.
                        For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                            If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                            If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()
                            SQL = "SELECT CD_NOTA, CD_NOTA_FATURAMENTO_IMPORTADA FROM DBO.TBL_NOTAS_EMITIDAS WHERE " &
                                  "(CD_NOTA_FATURAMENTO_IMPORTADA = " & ds_Notas_Importadas(X) & ") AND (CD_STATUS = 2)"
                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                            SQL = String.Empty

                            If TbDocsEmitidos.RecordCount > 0 Then

                                ' For a partial return (kind 2), No opens the existing note and
                                ' stops the whole import; Yes calls Novo(0) and moves on to the
                                ' next selected sale, so several partial returns of one sale are
                                ' allowed.
                                If Trim(CD_Operacao_Devolucao) = 2 Then
                                    If MsgBox("Documento já Existente em Devolução Parcial!" & vbCr & "Confirma Gerar Novo Lançamento de Devolução Parcial?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then

                                        Codigo_Pesquisado = TbDocsEmitidos.Fields("CD_NOTA").Value
                                        Call Localizar()

                                        TbDocsEmitidos.Close()
                                        TbNotaEmitida = Nothing

                                        Exit Sub
                                    Else
                                        Call Novo(0)
                                        Continue For

                                    End If

                                Else
                                    ' For a full return (kind 1), any earlier return stops the
                                    ' import whatever the answer: Yes opens the existing note, No
                                    ' calls Novo(2), and both then leave the method.
                                    If MsgBox("Documento já Existente em Devolução." & vbCr & "Deseja Visualizar o Lançamento?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                                        Codigo_Pesquisado = TbDocsEmitidos.Fields("CD_NOTA").Value
                                        Call Localizar()
                                    Else
                                        Call Novo(2)

                                    End If

                                    TbDocsEmitidos.Close()
                                    TbNotaEmitida = Nothing
                                    Exit Sub
                                End If
                            Else
                                TbDocsEmitidos.Close()
                            End If
                        Next

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza do Tipo de Documento."
                        Application.DoEvents()

                        If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                        ' The document type's own CME is the fallback nature for items whose
                        ' source CME has no return nature configured. Without a numeric CME the
                        ' import stops before the header is saved.
                        SQL = "SELECT dbo.TBL_CME.CD_CME, dbo.TBL_CME.DS_CME FROM dbo.TBL_TIPO_DOCUMENTOS INNER JOIN dbo.TBL_CME ON dbo.TBL_TIPO_DOCUMENTOS.CD_CME = " &
                              "dbo.TBL_CME.CD_CME WHERE (DBO.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"
                        Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                        SQL = String.Empty

                        If TbDocsEmitidos.RecordCount > 0 AndAlso IsNumeric(TbDocsEmitidos.Fields("CD_CME").Value) Then
                            CD_CME_Devolucao = TbDocsEmitidos.Fields("CD_CME").Value
                            Descricao_CME_Devolucao = TbDocsEmitidos.Fields("DS_CME").Value
                        Else
                            Call MsgBox("Atenção! Natureza de Estoque Não Informado no Cadastro de Tipo de Documento. Operação Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Exit Sub
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Importando NF Faturamento Cab."
                        Application.DoEvents()

                        ' The header boxes are filled from every selected sale in turn. Entity,
                        ' wallet, payment form and ed_Lancamento_Faturamento are overwritten each
                        ' time, so the last sale found decides them, while freight, insurance,
                        ' other charges and discount accumulate.
                        For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                            If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                            If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()
                            SQL = "SELECT CD_LANCAMENTO, CD_CLIENTE, CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_DOCUMENTO, DT_EMISSAO, VL_FRETE, " &
                                  "VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " & ds_Notas_Importadas(X) & ")"
                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                            SQL = String.Empty

                            If TbDocsEmitidos.RecordCount > 0 Then

                                txt_Entidade.Text = TbDocsEmitidos.Fields("CD_CLIENTE").Value

                                If IsNumeric(CD_Carteira) Then
                                    txt_Carteira.Text = CD_Carteira
                                Else
                                    txt_Carteira.Text = TbDocsEmitidos.Fields("CD_CARTEIRA").Value
                                End If

                                If IsNumeric(CD_Forma_Pagamento) Then
                                    txt_FrPagto.Text = CD_Forma_Pagamento
                                Else
                                    txt_FrPagto.Text = TbDocsEmitidos.Fields("CD_FORMA_PAGAMENTO").Value
                                End If

                                Dim _Cancel As New CancelEventArgs

                                ed_Lancamento_Faturamento.Text = TbDocsEmitidos.Fields("CD_LANCAMENTO").Value
                                ' This discount sum is filtered by user only, not by the current
                                ' CD_LANCAMENTO, and a non-numeric result is taken as 0.
                                Dim Valor_Desconto_Item As String = Sum_Campo_Tabela("VL_DESCONTO_RATEADO", "TMP_DEVOLUCOES_AUTOMATICAS", "CD_USUARIO = " & Codigo_Usuario)
                                If Not IsNumeric(Valor_Desconto_Item) Then Valor_Desconto_Item = "0"

                                ' Freight adds onto the current box value unless X_Zerar_Frete is
                                ' set; for example a box at 0 and sales with freight 30 and 20 end
                                ' at 50. Insurance and other charges accumulate the same way with
                                ' no flag.
                                If X_Zerar_Frete = False Then
                                    txt_VlFrete_NF.Text = CDbl(txt_VlFrete_NF.Text) + CDbl(TbDocsEmitidos.Fields("VL_FRETE").Value)
                                End If

                                txt_VlSeguro.Text = CDbl(txt_VlSeguro.Text) + CDbl(TbDocsEmitidos.Fields("VL_SEGURO").Value)
                                txt_VlOutras.Text = CDbl(txt_VlOutras.Text) + CDbl(TbDocsEmitidos.Fields("VL_OUTRAS").Value)
                                txt_VlDesconto.Text = CDbl(txt_VlDesconto.Text) + CDbl(Valor_Desconto_Item)

                                ' Despite its name, Valor_Desconto accumulates the source sales'
                                ' VL_PRODUTOS; for sales of 300 and 200 it ends at 500. It is used
                                ' after the totals procedure to scale freight for a partial
                                ' return.
                                Valor_Desconto = CDbl(Valor_Desconto) + CDbl(TbDocsEmitidos.Fields("VL_PRODUTOS").Value)

                                ' The first sale starts the observation text and each further sale
                                ' appends ", NOTA FISCAL Nº: … EMITIDA EM …", so a return of two
                                ' sales lists both documents in one line.
                                If Trim(txt_OBS.Text) = "" Then
                                    txt_OBS.Text = "DEVOLUÇÃO DA SUA NOTA FISCAL Nº: " & TbDocsEmitidos.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbDocsEmitidos.Fields("DT_EMISSAO").Value
                                Else
                                    txt_OBS.Text = txt_OBS.Text & ", NOTA FISCAL Nº: " & TbDocsEmitidos.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbDocsEmitidos.Fields("DT_EMISSAO").Value
                                End If
                            End If

                        Next

                        ' Gravar saves the header and, for kinds 1 and 2, writes
                        ' ed_Lancamento_Faturamento, now the last sale read, into
                        ' CD_NOTA_FATURAMENTO_IMPORTADA. If Gravar leaves without saving (disabled
                        ' save button, validation errors, closed period), lbl_Cod stays
                        ' non-numeric and the item import below is skipped.
                        Call Gravar(0)

                        If IsNumeric(lbl_Cod.Text) Then
                            ' Item numbers of the new note start at 1 and run on across all
                            ' selected sales and their services; for example two items from sale
                            ' 101 and one from sale 205 get 1, 2 and 3.
                            Dim Id_Item_Devolucao As Int64 = 1

                            For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                                If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                                frm_Principal.st_Status.Text = "Aguarde... Importando Materiais."
                                Application.DoEvents()

                                If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                                ' Only items the user marked in TMP_DEVOLUCOES_AUTOMATICAS for
                                ' this sale are read, matched by CD_LANCAMENTO, CD_USUARIO and
                                ' CD_ITEM.
                                SQL = "SELECT NR_DOCUMENTO, ISNULL(NR_CHAVE_NFE, '') AS NR_CHAVE_NFE, CD_ID, CD_CME, CD_ITEM, CD_MATERIAL, " &
                                      "DT_EMISSAO, DS_MATERIAL, CD_LOTE, CD_ALMOXARIFADO, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, " &
                                      "VL_DESCONTO_ITEM, PR_DESCONTO, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, CD_VENDEDOR, " &
                                      "DS_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, " &
                                      "PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                      "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, PR_COMISSAO FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS WHERE " &
                                      "(CD_LANCAMENTO = " & ds_Notas_Importadas(X) & ") AND CD_ITEM IN(SELECT CD_ITEM FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE " &
                                      "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " " &
                                      "AND CD_USUARIO = " & Codigo_Usuario & ")"
                                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                                SQL = String.Empty

                                If TbDocsEmitidos.RecordCount > 0 Then
                                    Dim Sql2 As String = ""

                                    Do While Not TbDocsEmitidos.EOF

                                        ' Sql2 is declared before the item loop and is only
                                        ' reassigned when the source CME is numeric, so an item
                                        ' without a CME reuses the return nature found for the
                                        ' previous item of the same sale.
                                        If IsNumeric(TbDocsEmitidos.Fields("CD_CME").Value) Then
                                            Sql2 = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CME_DEVOLUCAO", "TBL_CME", "CD_CME = " & TbDocsEmitidos.Fields("CD_CME").Value)
                                        End If

                                        ' With a return nature configured on the source CME, the
                                        ' nature's description, tax situation and CFOP texts are
                                        ' rebuilt from TBL_CME and TBL_CFOP instead of being
                                        ' copied from the sale item.
                                        If IsNumeric(Sql2) Then
                                            Dim DS_CME As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CME", "TBL_CME", "CD_CME = " & Sql2)
                                            Dim DS_Situação_Tributaria As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & Sql2)

                                            Dim NR_IE As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Entidade.Text)
                                            Dim Entidade_Contribuinte As Boolean = False
                                            Dim _CFOP As String = ""
                                            Dim _DS_CFOP As String = ""
                                            Dim DS_NATUREZA As String = ""
                                            ' Only an NR_IE equal to the exact text "ISENTO"
                                            ' selects the non-contributor CFOP; any other value,
                                            ' including an empty one, selects the contributor
                                            ' CFOP.
                                            If NR_IE = "ISENTO" Then
                                                Entidade_Contribuinte = False
                                            Else
                                                Entidade_Contribuinte = True
                                            End If

                                            If Entidade_Contribuinte = True Then
                                                _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                            Else
                                                _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                            End If

                                            ' A non-numeric CFOP leaves DS_NATUREZA and _DS_CFOP
                                            ' as "", which are written as empty strings.
                                            ' Verifica_UF_Filial_Entidade returning True picks the
                                            ' DS_CFOP_DENTRO text, False picks DS_CFOP_FORA.
                                            If IsNumeric(_CFOP) Then
                                                DS_NATUREZA = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_NATUREZA_RESUMIDA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Entidade.Text) Then
                                                    _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_DENTRO", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                Else
                                                    _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_FORA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                End If
                                            End If

                                            ' The new row is copied server-side with INSERT …
                                            ' SELECT from the sale item found by CD_LANCAMENTO and
                                            ' CD_ID. CD_ITEM takes Id_Item_Devolucao and CD_CME
                                            ' the return nature, while the source's CD_ITEM,
                                            ' CD_CME and CD_ID go to CD_ITEM_DEVOLUCAO,
                                            ' CD_CME_DEVOLUCAO and CD_ID_ITEM_DEVOLUCAO; the
                                            ' partial-return rescaling later finds items through
                                            ' CD_ID_ITEM_DEVOLUCAO.
                                            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    " ( CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                    "                                      CD_ITEM_DEVOLUCAO, " &
                                                    "        CD_CME_DEVOLUCAO, " &
                                                    "        CD_ID_ITEM_DEVOLUCAO, " &
                                                    "        CD_MATERIAL, " &
                                                    "        CD_LOTE, " &
                                                    "         CD_ALMOXARIFADO, " &
                                                    "                     DS_CME, " &
                                                    "       DS_MATERIAL, " &
                                                    "       DS_UNIDADE, " &
                                                    "       NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    " VL_FRETE, " &
                                                    " VL_SEGURO, " &
                                                    " VL_OUTRAS, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        DS_SITTRIBUTARIA, " &
                                                    "        DS_NATUREZA, " &
                                                    "        DS_CFOP, " &
                                                    "        AL_ICMS, " &
                                                    "                    AL_ICMS_ANTIGA, " &
                                                    "        AL_ICMS_SUBST, " &
                                                    "        AL_MARGEM_SUBST, " &
                                                    "        AL_IPI, " &
                                                    "        AL_PIS, " &
                                                    "        AL_COFINS, " &
                                                    "        PR_REDUCAO, " &
                                                    "        PR_REDUCAO_ST, " &
                                                    "        VL_BASE_ICMS, " &
                                                    "        VL_BASE_ICMS_SUBST, " &
                                                    "        VL_ICMS, " &
                                                    "        VL_ICMS_SUBST, " &
                                                    "        VL_BASE_IPI, " &
                                                    "        VL_IPI, " &
                                                    "        VL_PIS, " &
                                                    "        VL_COFINS, " &
                                                    "        VL_ISENTAS_ICMS, " &
                                                    "        VL_OUTRAS_ICMS, " &
                                                    "        PR_LUCRO_CALCULADO, " &
                                                    "        VL_MARGEM_CALCULADA, " &
                                                    "        PR_MARGEM_CALCULADA, " &
                                                    "        PR_COMISSAO, " &
                                                    "                       CD_UNIDADE_CONVERSAO, " &
                                                    "        VL_UNITARIO_CONVERTIDO, " &
                                                    "        NR_QUANTIDADE_CONVERTIDA, " &
                                                    "        AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS) " &
                                                    "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & Sql2 & ", " & ds_Notas_Importadas(X) & ", " &
                                                    "CD_ITEM, " &
                                                    "          CD_CME, " &
                                                    "          CD_ID, " &
                                                    "               CD_MATERIAL, " &
                                                    "         CD_LOTE, " &
                                                    "                  CD_ALMOXARIFADO, " &
                                                    "         '" & Replace(DS_CME, "'", "''") & "', " &
                                                    "        DS_MATERIAL, " &
                                                    "        DS_UNIDADE, " &
                                                    "        NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    " VL_FRETE, " &
                                                    " VL_SEGURO, " &
                                                    " VL_OUTRAS, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        '" & Replace(DS_Situação_Tributaria, "'", "''") & "', " &
                                                    "        '" & Replace(DS_NATUREZA, "'", "''") & "', " &
                                                    "        '" & Replace(_DS_CFOP, "'", "''") & "', " &
                                                    "        AL_ICMS, " &
                                                    "                    AL_ICMS_ANTIGA, " &
                                                    "        AL_ICMS_SUBST, " &
                                                    "        AL_MARGEM_SUBST, " &
                                                    "        AL_IPI, " &
                                                    "        AL_PIS, " &
                                                    "        AL_COFINS, " &
                                                    "        PR_REDUCAO, " &
                                                    "        PR_REDUCAO_ST, " &
                                                    "        VL_BASE_ICMS, " &
                                                    "        VL_BASE_ICMS_SUBST, " &
                                                    "        VL_ICMS, " &
                                                    "        VL_ICMS_SUBST, " &
                                                    "        VL_BASE_IPI, " &
                                                    "        VL_IPI, " &
                                                    "        VL_PIS, " &
                                                    "        VL_COFINS, " &
                                                    "        VL_ISENTAS_ICMS, " &
                                                    "        VL_OUTRAS_ICMS, " &
                                                    "        PR_LUCRO_CALCULADO, " &
                                                    "        VL_MARGEM_CALCULADA, " &
                                                    "        PR_MARGEM_CALCULADA, " &
                                                    "        PR_COMISSAO,  " &
                                                    "                       CD_UNIDADE_CONVERSAO, " &
                                                    "        VL_UNITARIO_CONVERTIDO, " &
                                                    "        NR_QUANTIDADE_CONVERTIDA, AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS  FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS  WHERE " &
                                                    "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                            ' Each inserted item is recorded with its new item
                                            ' number, the source item and sale, origin code 1 and
                                            ' the source's NF-e key, date and document number.
                                            ' TbNotaEmitida here is the local recordset, the same
                                            ' object as TbDocsEmitidos, so the values come from
                                            ' the current source row.
                                            Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                            .Cod_Item = Id_Item_Devolucao,
                                                                            .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                            .Cod_Nota = lbl_Cod.Text,
                                                                            .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                            .Cod_Origem = 1,
                                                                            .Is_Servico = 0,
                                                                            .Is_Devolucao = 1,
                                                                            .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                            .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                            .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                        Else
                                            ' Without a return nature, the item gets the document
                                            ' type's CME and description, and the tax situation,
                                            ' nature and CFOP texts are copied from the sale item
                                            ' unchanged.
                                            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    " ( CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                    "                                      CD_ITEM_DEVOLUCAO, " &
                                                    "        CD_CME_DEVOLUCAO, " &
                                                    "        CD_ID_ITEM_DEVOLUCAO, " &
                                                    "        CD_MATERIAL, " &
                                                    "        CD_LOTE, " &
                                                    "         CD_ALMOXARIFADO, " &
                                                    "                     DS_CME, " &
                                                    "       DS_MATERIAL, " &
                                                    "       DS_UNIDADE, " &
                                                    "       NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    " VL_FRETE, " &
                                                    " VL_SEGURO, " &
                                                    " VL_OUTRAS, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        DS_SITTRIBUTARIA, " &
                                                    "        DS_NATUREZA, " &
                                                    "        DS_CFOP, " &
                                                    "        AL_ICMS, " &
                                                    "        AL_ICMS_ANTIGA, " &
                                                    "        AL_ICMS_SUBST, " &
                                                    "        AL_MARGEM_SUBST, " &
                                                    "        AL_IPI, " &
                                                    "        AL_PIS, " &
                                                    "        AL_COFINS, " &
                                                    "        PR_REDUCAO, " &
                                                    "        PR_REDUCAO_ST, " &
                                                    "        VL_BASE_ICMS, " &
                                                    "        VL_BASE_ICMS_SUBST, " &
                                                    "        VL_ICMS, " &
                                                    "        VL_ICMS_SUBST, " &
                                                    "        VL_BASE_IPI, " &
                                                    "        VL_IPI, " &
                                                    "        VL_PIS, " &
                                                    "        VL_COFINS, " &
                                                    "        VL_ISENTAS_ICMS, " &
                                                    "        VL_OUTRAS_ICMS, " &
                                                    "        PR_LUCRO_CALCULADO, " &
                                                    "        VL_MARGEM_CALCULADA, " &
                                                    "        PR_MARGEM_CALCULADA, " &
                                                    "        PR_COMISSAO, " &
                                                    "                       CD_UNIDADE_CONVERSAO, " &
                                                    "        VL_UNITARIO_CONVERTIDO, " &
                                                    "        NR_QUANTIDADE_CONVERTIDA, " &
                                                    "        AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS) " &
                                                    "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & CD_CME_Devolucao & ", " & ds_Notas_Importadas(X) & ", " &
                                                    "CD_ITEM, " &
                                                    "          CD_CME, " &
                                                    "          CD_ID, " &
                                                    "               CD_MATERIAL, " &
                                                    "         CD_LOTE, " &
                                                    "                  CD_ALMOXARIFADO, " &
                                                    "         '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', " &
                                                    "        DS_MATERIAL, " &
                                                    "        DS_UNIDADE, " &
                                                    "        NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    " VL_FRETE, " &
                                                    " VL_SEGURO, " &
                                                    " VL_OUTRAS, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        DS_SITTRIBUTARIA, " &
                                                    "        DS_NATUREZA, " &
                                                    "        DS_CFOP, " &
                                                    "        AL_ICMS, " &
                                                    "        AL_ICMS_ANTIGA, " &
                                                    "        AL_ICMS_SUBST, " &
                                                    "        AL_MARGEM_SUBST, " &
                                                    "        AL_IPI, " &
                                                    "        AL_PIS, " &
                                                    "        AL_COFINS, " &
                                                    "        PR_REDUCAO, " &
                                                    "        PR_REDUCAO_ST, " &
                                                    "        VL_BASE_ICMS, " &
                                                    "        VL_BASE_ICMS_SUBST, " &
                                                    "        VL_ICMS, " &
                                                    "        VL_ICMS_SUBST, " &
                                                    "        VL_BASE_IPI, " &
                                                    "        VL_IPI, " &
                                                    "        VL_PIS, " &
                                                    "        VL_COFINS, " &
                                                    "        VL_ISENTAS_ICMS, " &
                                                    "        VL_OUTRAS_ICMS, " &
                                                    "        PR_LUCRO_CALCULADO, " &
                                                    "        VL_MARGEM_CALCULADA, " &
                                                    "        PR_MARGEM_CALCULADA, " &
                                                    "        PR_COMISSAO,  " &
                                                    "                       CD_UNIDADE_CONVERSAO, " &
                                                    "        VL_UNITARIO_CONVERTIDO, " &
                                                    "        NR_QUANTIDADE_CONVERTIDA, AL_DIFERIMENTO_IBS_MUNICIPAL,VL_DIFERIMENTO_IBS_MUNICIPAL,AL_DIFERIMENTO_IBS_ESTADUAL,VL_DIFERIMENTO_IBS_ESTADUAL,AL_DIFERIMENTO_CBS,VL_DIFERIMENTO_CBS FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS  WHERE " &
                                                    "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                            Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                            .Cod_Item = Id_Item_Devolucao,
                                                                            .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                            .Cod_Nota = lbl_Cod.Text,
                                                                            .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                            .Cod_Origem = 1,
                                                                            .Is_Servico = 0,
                                                                            .Is_Devolucao = 1,
                                                                            .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                            .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                            .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                        End If
                                        ' The counter advances once per inserted item, whichever
                                        ' insert shape ran.
                                        Id_Item_Devolucao = Id_Item_Devolucao + 1
                                        TbDocsEmitidos.MoveNext()
                                    Loop

                                    ' One hash refresh per sale, after all of its items are in.
                                    Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")
                                End If

                                ' Services are imported only when X_Devolucao_Servicos is set, and
                                ' they continue the same item numbering after the materials of the
                                ' same sale.
                                If X_Devolucao_Servicos = True Then
                                    frm_Principal.st_Status.Text = "Aguarde... Importando Serviços."
                                    Application.DoEvents()

                                    If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                                    ' Services are read through the join with the sale header so
                                    ' that each row also carries NR_DOCUMENTO, DT_EMISSAO and
                                    ' NR_CHAVE_NFE for the imported-documents list. This query has
                                    ' no TMP_DEVOLUCOES_AUTOMATICAS filter, so every service of
                                    ' the sale is copied.
                                    SQL = "SELECT CD_ID, CD_ITEM, CD_SERVICO, CD_CME, " &
                                          " DS_SERVICO, DS_UNIDADE, DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.NR_QUANTIDADE, VL_UNITARIO, " &
                                          "DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO_ITEM, " &
                                          "VL_DESCONTO_RATEADO, DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_VENDEDOR, DS_NATUREZA, DS_CFOP, DT_EMISSAO, " &
                                          "NR_DOCUMENTO, ISNULL(NR_CHAVE_NFE, '') AS NR_CHAVE_NFE FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " &
                                          "INNER JOIN DBO.TBL_NOTAS_FATURAMENTO ON ( DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = " & ds_Notas_Importadas(X) & ") " &
                                          "AND DBO.TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = DBO.TBL_NOTAS_FATURAMENTO.CD_LANCAMENTO "
                                    Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                                    SQL = String.Empty

                                    If TbDocsEmitidos.RecordCount > 0 Then
                                        Dim Sql2 As String = ""

                                        Do While Not TbDocsEmitidos.EOF

                                            If IsNumeric(TbDocsEmitidos.Fields("CD_CME").Value) Then
                                                Sql2 = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CME_DEVOLUCAO", "TBL_CME", "CD_CME = " & TbDocsEmitidos.Fields("CD_CME").Value)
                                            End If

                                            If IsNumeric(Sql2) Then
                                                Dim DS_CME As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CME", "TBL_CME", "CD_CME = " & Sql2)
                                                Dim DS_Situação_Tributaria As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & Sql2)

                                                Dim NR_IE As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Entidade.Text)
                                                Dim Entidade_Contribuinte As Boolean = False
                                                Dim _CFOP As String = ""
                                                Dim _DS_CFOP As String = ""
                                                Dim DS_NATUREZA As String = ""
                                                If NR_IE = "ISENTO" Then
                                                    Entidade_Contribuinte = False
                                                Else
                                                    Entidade_Contribuinte = True
                                                End If

                                                If Entidade_Contribuinte = True Then
                                                    _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                                Else
                                                    _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                                End If

                                                If IsNumeric(_CFOP) Then
                                                    DS_NATUREZA = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_NATUREZA_RESUMIDA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                    If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Entidade.Text) Then
                                                        _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_DENTRO", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                    Else
                                                        _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_FORA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                    End If
                                                End If

                                                ' A service goes into the same items table:
                                                ' CD_SERVICO is stored in CD_MATERIAL, DS_SERVICO in
                                                ' DS_MATERIAL and PR_DESCONTO_ITEM in PR_DESCONTO,
                                                ' with no tax rate or base columns copied.
                                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    " ( CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                    "                                      CD_ITEM_DEVOLUCAO, " &
                                                    "        CD_CME_DEVOLUCAO, " &
                                                    "        CD_ID_ITEM_DEVOLUCAO, " &
                                                    "        CD_MATERIAL, " &
                                                    "                DS_SITTRIBUTARIA, " &
                                                    "        DS_CME, " &
                                                    "       DS_MATERIAL, " &
                                                    "       DS_UNIDADE, " &
                                                    "       NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        DS_NATUREZA, " &
                                                    "        DS_CFOP) " &
                                                    "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & Sql2 & ", " & ds_Notas_Importadas(X) & ", " &
                                                    "CD_ITEM, " &
                                                    "          CD_CME, " &
                                                    "          CD_ID, " &
                                                    "               CD_SERVICO, " &
                                                    "        '" & Replace(DS_Situação_Tributaria, "'", "''") & "', " &
                                                    "        '" & Replace(DS_CME, "'", "''") & "', " &
                                                    "        DS_SERVICO, " &
                                                    "        DS_UNIDADE, " &
                                                    "        NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO_ITEM, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        '" & Replace(DS_NATUREZA, "'", "''") & "', " &
                                                    "        '" & Replace(_DS_CFOP, "'", "''") & "' FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS  WHERE " &
                                                    "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                                ' Service entries differ from material entries only
                                                ' by Is_Servico = 1.
                                                Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                                .Cod_Item = Id_Item_Devolucao,
                                                                                .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                                .Cod_Nota = lbl_Cod.Text,
                                                                                .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                                .Cod_Origem = 1,
                                                                                .Is_Servico = 1,
                                                                                .Is_Devolucao = 1,
                                                                                .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                                .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                                .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                            Else
                                                ' Without a return nature, the service gets the
                                                ' document type's CME and keeps the sale's nature
                                                ' and CFOP texts; no tax situation column is written
                                                ' in this shape.
                                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                    " ( CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                    "                                      CD_ITEM_DEVOLUCAO, " &
                                                    "        CD_CME_DEVOLUCAO, " &
                                                    "        CD_ID_ITEM_DEVOLUCAO, " &
                                                    "        CD_MATERIAL, " &
                                                    "        DS_CME, " &
                                                    "       DS_MATERIAL, " &
                                                    "       DS_UNIDADE, " &
                                                    "       NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        DS_NATUREZA, " &
                                                    "        DS_CFOP) " &
                                                    "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & CD_CME_Devolucao & ", " & ds_Notas_Importadas(X) & ", " &
                                                    "CD_ITEM, " &
                                                    "          CD_CME, " &
                                                    "          CD_ID, " &
                                                    "               CD_SERVICO, " &
                                                    "        '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', " &
                                                    "        DS_SERVICO, " &
                                                    "        DS_UNIDADE, " &
                                                    "        NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO_ITEM, " &
                                                    "        VL_DESCONTO_RATEADO, " &
                                                    "        CD_VENDEDOR, " &
                                                    "        DS_NATUREZA, " &
                                                    "        DS_CFOP FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS  WHERE " &
                                                    "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                                Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                                .Cod_Item = Id_Item_Devolucao,
                                                                                .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                                .Cod_Nota = lbl_Cod.Text,
                                                                                .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                                .Cod_Origem = 1,
                                                                                .Is_Servico = 1,
                                                                                .Is_Devolucao = 1,
                                                                                .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                                .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                                .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                            End If

                                            Id_Item_Devolucao = Id_Item_Devolucao + 1
                                            TbDocsEmitidos.MoveNext()
                                        Loop

                                        Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")

                                    End If

                                End If

                            Next

                        End If

                        TbDocsEmitidos = Nothing

                        If IsNumeric(lbl_Cod.Text) Then
                            ' Gerar_Documentos_Importados receives the form and every item
                            ' recorded above, but only when Gravar produced a note code.
                            Call Gerar_Documentos_Importados(Me, Lista_Documentos_Importados)

                            Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If

                    ' Return of purchase entry notes. The structure follows kinds 1 and 2, but
                    ' sources are TBL_COMPRAS_NOTAFISCAL_ENTRADA and its items, the entity is the
                    ' supplier, and no services are imported.
                    Case 3, 4
                        frm_Principal.st_Status.Text = "Escolha a Nota Fiscal de Entrada."
                        Application.DoEvents()

                        frm_Nome = Me.Name & "_Importar_Dados_Automaticos"
                        Call Centra_Pesquisa(frm_PesqNotaFiscal_Entrada, "frm_NotaFiscal_Entrada")

                        If txt_TipoDoc.Enabled = True Then txt_TipoDoc.Focus()

                        If Not IsNumeric(ed_Lancamento_Faturamento.Text) Then
                            txt_TipoDoc.Text = ""
                            lbl_TipoDoc.Text = ""
                            lbl_Operacao.Text = ""
                            txt_TipoDoc.Focus()
                            Exit Sub
                        End If

                        ds_Notas_Importadas = Split(Me.Tag, "#")

                        Dim TbDocsEmitidos As Recordset = TbNotaEmitida
                        With TbDocsEmitidos
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Devoluções Existentes."
                        Application.DoEvents()

                        For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                            If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                            If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()
                            ' An entry note counts as already returned when a note with CD_STATUS
                            ' = 2 has it in CD_NOTA_ENTRADA_IMPORTADA, which Gravar fills from
                            ' ed_Lancamento_Faturamento for kinds 3 and 4. Kind 4 is the partial
                            ' return.
                            SQL = "SELECT CD_NOTA, CD_NOTA_ENTRADA_IMPORTADA FROM DBO.TBL_NOTAS_EMITIDAS WHERE " &
                                  "(CD_NOTA_ENTRADA_IMPORTADA = " & ds_Notas_Importadas(X) &
                                  ") AND (CD_STATUS = 2)"
                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                            SQL = String.Empty

                            If TbDocsEmitidos.RecordCount > 0 Then
                                If Trim(CD_Operacao_Devolucao) = 4 Then
                                    If MsgBox("Documento já Existente em Devolução Parcial!" &
                                          vbCr & "Confirma Gerar Novo Lançamento de Devolução Parcial?" _
                                          , vbQuestion + vbYesNo,
                                          My.Application.Info.Title) = vbNo Then

                                        Codigo_Pesquisado = TbDocsEmitidos.Fields("CD_NOTA").Value
                                        Call Localizar()

                                        TbDocsEmitidos.Close()
                                        TbNotaEmitida = Nothing
                                        Exit Sub
                                    Else
                                        Call Novo(0)
                                        Continue For

                                    End If
                                Else
                                    If MsgBox("Documento já Existente em Devolução." & vbCr & "Deseja Visualizar o Lançamento?",
                                                vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                                        Codigo_Pesquisado = TbDocsEmitidos.Fields("CD_NOTA").Value
                                        Call Localizar()
                                    Else
                                        Call Novo(2)
                                    End If

                                    TbDocsEmitidos.Close()
                                    TbNotaEmitida = Nothing
                                    Exit Sub
                                End If
                            Else
                                TbDocsEmitidos.Close()
                            End If
                        Next

                        If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()
                        ' Only RecordCount is tested here, so a document type with a non-numeric
                        ' CD_CME in the join row is not stopped by this check as it is in the
                        ' other branches.
                        SQL = "SELECT dbo.TBL_CME.CD_CME, dbo.TBL_CME.DS_CME FROM dbo.TBL_TIPO_DOCUMENTOS INNER JOIN dbo.TBL_CME ON dbo.TBL_TIPO_DOCUMENTOS.CD_CME = " &
                              "dbo.TBL_CME.CD_CME WHERE (DBO.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"
                        Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                        SQL = String.Empty

                        If TbDocsEmitidos.RecordCount > 0 Then
                            CD_CME_Devolucao = TbDocsEmitidos.Fields("CD_CME").Value
                            Descricao_CME_Devolucao = TbDocsEmitidos.Fields("DS_CME").Value
                        Else
                            Call MsgBox("Atenção! Natureza de Estoque Não Informado no Cadastro de Tipo de Documento. Operação Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Exit Sub
                        End If

                        ' When this document type flag is set, each item's unit text can be
                        ' replaced by the abbreviation of its conversion unit.
                        X_Utiliza_Abreviatura_Un_Conversao = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "X_UTILIZA_ABREVIATURA_UNIDADE_CONVERSAO", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text)

                        frm_Principal.st_Status.Text = "Aguarde... Importando Notas de Entrada Cab."
                        Application.DoEvents()

                        For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                            If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                            If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()
                            ' The entry note header supplies the supplier, freight (VL_FRETENF),
                            ' insurance, other charges, its own header discount and VL_MATERIAIS,
                            ' which accumulates in Valor_Desconto for the later freight scaling.
                            SQL = "SELECT CD_ENTRADA, CD_FORNECEDOR, NR_DOCUMENTO, DT_EMISSAO, VL_FRETENF, VL_SEGURO, VL_OUTRAS, " &
                                  "VL_DESCONTO, CD_CARTEIRA, CD_FORMA_PAGAMENTO, VL_MATERIAIS FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE (CD_ENTRADA = " & ds_Notas_Importadas(X) & ")"
                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                            SQL = String.Empty

                            If TbDocsEmitidos.RecordCount > 0 Then
                                txt_Entidade.Text = TbDocsEmitidos.Fields("CD_FORNECEDOR").Value

                                If IsNumeric(CD_Carteira) Then
                                    txt_Carteira.Text = CD_Carteira
                                Else
                                    txt_Carteira.Text = TbDocsEmitidos.Fields("CD_CARTEIRA").Value
                                End If

                                If IsNumeric(CD_Forma_Pagamento) Then
                                    txt_FrPagto.Text = CD_Forma_Pagamento
                                Else
                                    txt_FrPagto.Text = TbDocsEmitidos.Fields("CD_FORMA_PAGAMENTO").Value
                                End If
                                ed_Lancamento_Faturamento.Text = TbDocsEmitidos.Fields("CD_ENTRADA").Value
                                If X_Zerar_Frete = False Then
                                    txt_VlFrete_NF.Text = CDbl(txt_VlFrete_NF.Text) + CDbl(TbDocsEmitidos.Fields("VL_FRETENF").Value)
                                End If
                                txt_VlSeguro.Text = CDbl(txt_VlSeguro.Text) + CDbl(TbDocsEmitidos.Fields("VL_SEGURO").Value)
                                txt_VlOutras.Text = CDbl(txt_VlOutras.Text) + CDbl(TbDocsEmitidos.Fields("VL_OUTRAS").Value)
                                ' Unlike the sale branches, the discount added here is the entry
                                ' note header's VL_DESCONTO, not a sum from
                                ' TMP_DEVOLUCOES_AUTOMATICAS.
                                txt_VlDesconto.Text = CDbl(txt_VlDesconto.Text) + CDbl(TbDocsEmitidos.Fields("VL_DESCONTO").Value)

                                Valor_Desconto = CDbl(Valor_Desconto) + CDbl(TbDocsEmitidos.Fields("VL_MATERIAIS").Value)

                                If Trim(txt_OBS.Text) = "" Then
                                    txt_OBS.Text = "DEVOLUÇÃO DA NOTA FISCAL Nº: " & TbDocsEmitidos.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbDocsEmitidos.Fields("DT_EMISSAO").Value
                                Else
                                    txt_OBS.Text = txt_OBS.Text & ", NOTA FISCAL Nº: " & TbDocsEmitidos.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbDocsEmitidos.Fields("DT_EMISSAO").Value
                                End If
                            End If

                        Next

                        ' Gravar saves the header and, for kinds 3 and 4, stores the last entry
                        ' note read in CD_NOTA_ENTRADA_IMPORTADA; a non-numeric lbl_Cod afterwards
                        ' skips the item import.
                        Call Gravar(0)

                        If IsNumeric(lbl_Cod.Text) Then
                            Dim Id_Item_Devolucao As Int64 = 1

                            For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                                If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                                frm_Principal.st_Status.Text = "Aguarde... Importando Itens Nota Entrada."
                                Application.DoEvents()

                                If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()
                                ' Entry items are read from the view with the supplier's CNPJ,
                                ' series, UF, modality code and emission date, which go into the
                                ' imported-documents list. PR_REDUCAO is also selected as
                                ' PR_REDUCAO_ST, and the inserts likewise write PR_REDUCAO into
                                ' both columns.
                                SQL = "SELECT NR_DOCUMENTO, ISNULL(NR_CHAVE_NFE, '') AS NR_CHAVE_NFE, CD_ID, CD_ITEM, CD_CME, " &
                                       " CD_MATERIAL, CD_LOTE, CD_ALMOXARIFADO, DS_MATERIAL, CD_UNIDADE_CONVERSAO, DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, " &
                                       "CD_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, " &
                                       "AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO AS PR_REDUCAO_ST, " &
                                       "VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, " &
                                       "VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, NR_CPFCNPJ_FORNECEDOR, DS_SERIE, DS_ESPECIE, DS_UF_FORNECEDOR, DT_EMISSAO, " &
                                       "CD_SINTEGRA FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE " &
                                      "(CD_ENTRADA = " & ds_Notas_Importadas(X) & ") AND CD_ITEM IN(SELECT CD_ITEM FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE " &
                                      "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " " &
                                      "AND CD_USUARIO = " & Codigo_Usuario & ")"
                                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                                SQL = String.Empty

                                If TbDocsEmitidos.RecordCount > 0 Then
                                    Dim Sql2 As String = ""

                                    Do While Not TbDocsEmitidos.EOF
                                        Dim descricao_unidade As String = ""

                                        Dim SQL_Abreviatura As String = ""
                                        ' The abbreviation is used only when the flag is on, the
                                        ' item has a numeric conversion unit and the lookup
                                        ' returns non-blank text; for example an empty
                                        ' DS_ABREVIATURA falls back to the item's DS_UNIDADE.
                                        If X_Utiliza_Abreviatura_Un_Conversao Then
                                            If IsNumeric(TbDocsEmitidos.Fields("CD_UNIDADE_CONVERSAO").Value) Then
                                                SQL_Abreviatura = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_ABREVIATURA", "TBL_MATERIAIS_UNIDADE", "CD_UNIDADE = " & TbDocsEmitidos.Fields("CD_UNIDADE_CONVERSAO").Value)
                                            End If
                                        End If
                                        If Not Trim(SQL_Abreviatura) = "" Then
                                            descricao_unidade = SQL_Abreviatura
                                        Else
                                            descricao_unidade = TbDocsEmitidos.Fields("DS_UNIDADE").Value
                                        End If

                                        If IsNumeric(TbDocsEmitidos.Fields("CD_CME").Value) Then
                                            Sql2 = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CME_DEVOLUCAO", "TBL_CME", "CD_CME = " & TbDocsEmitidos.Fields("CD_CME").Value)
                                        End If

                                        If IsNumeric(Sql2) Then
                                            Dim DS_CME As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CME", "TBL_CME", "CD_CME = " & Sql2)
                                            Dim DS_Situacao_Tributaria As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & Sql2)

                                            Dim NR_IE As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Entidade.Text)
                                            Dim Entidade_Contribuinte As Boolean = False
                                            Dim _CFOP As String = ""
                                            Dim _DS_CFOP As String = ""
                                            Dim DS_NATUREZA As String = ""
                                            If NR_IE = "ISENTO" Then
                                                Entidade_Contribuinte = False
                                            Else
                                                Entidade_Contribuinte = True
                                            End If

                                            If Entidade_Contribuinte = True Then
                                                _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                            Else
                                                _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                            End If

                                            If IsNumeric(_CFOP) Then
                                                DS_NATUREZA = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_NATUREZA_RESUMIDA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Entidade.Text) Then
                                                    _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_DENTRO", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                Else
                                                    _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_FORA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                End If
                                            End If

                                            ' Entry items carry no seller, so CD_VENDEDOR is the
                                            ' filial's entity read at the start. Conversion unit,
                                            ' converted unit price and converted quantity are
                                            ' copied so the partial rescaling can recompute the
                                            ' converted quantity.
                                            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                     "( CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "                               CD_LANCAMENTO_DEVOLUCAO, " &
                                                    "                                         CD_ITEM_DEVOLUCAO, " &
                                                    "        CD_ID_ITEM_DEVOLUCAO, " &
                                                    "        CD_CME_DEVOLUCAO, " &
                                                    "        CD_MATERIAL, " &
                                                    "        CD_LOTE, " &
                                                    "         CD_ALMOXARIFADO, " &
                                                    "                     DS_CME, " &
                                                    "       DS_MATERIAL, " &
                                                    "       DS_UNIDADE, " &
                                                    "       NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, CD_VENDEDOR, " &
                                                    "            DS_SITTRIBUTARIA, " &
                                                    "                  DS_NATUREZA, " &
                                                    "             DS_CFOP, " &
                                                    " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                    "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                    "VL_OUTRAS_ICMS, " &
                                                    " CD_UNIDADE_CONVERSAO, VL_UNITARIO_CONVERTIDO, NR_QUANTIDADE_CONVERTIDA) " &
                                                    "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & Sql2 & ", " & ds_Notas_Importadas(X) & ", " &
                                                    "CD_ITEM, " &
                                                    "           CD_ID, " &
                                                    "           CD_CME, " &
                                                    "           CD_MATERIAL, " &
                                                    "           CD_LOTE, " &
                                                    "           CD_ALMOXARIFADO, " &
                                                    "           '" & Replace(DS_CME, "'", "''") & "', " &
                                                    "        DS_MATERIAL, " &
                                                    "              '" & Replace(descricao_unidade, "'", "''") & "', " &
                                                    "        NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " & CD_Vendedor & ",  " &
                                                    "      '" & Replace(DS_Situacao_Tributaria, "'", "''") & "', " &
                                                    "      '" & Replace(DS_NATUREZA, "'", "''") & "', " &
                                                    "      '" & Replace(_DS_CFOP, "'", "''") & "', " &
                                                    " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO,   " &
                                                    " VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, VL_BASE_IPI, " &
                                                    "VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                    "VL_OUTRAS_ICMS, " &
                                                    " CD_UNIDADE_CONVERSAO, VL_UNITARIO_CONVERTIDO, NR_QUANTIDADE_CONVERTIDA FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                                                    "WHERE (CD_ENTRADA = " & ds_Notas_Importadas(X) & ") AND (CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value & ")")

                                            ' Entry-note entries use origin code 5 and also carry
                                            ' the supplier's CNPJ, series, UF and CD_SINTEGRA as
                                            ' modality, which the sale branches do not provide.
                                            Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                            .Cod_Item = Id_Item_Devolucao,
                                                                            .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                            .Cod_Nota = lbl_Cod.Text,
                                                                            .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                            .Cod_Origem = 5,
                                                                            .Is_Servico = 0,
                                                                            .Is_Devolucao = 1,
                                                                            .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                            .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value,
                                                                            .NR_CNPJ = TbNotaEmitida.Fields("NR_CPFCNPJ_FORNECEDOR").Value,
                                                                            .Nr_Serie = TbNotaEmitida.Fields("DS_SERIE").Value,
                                                                            .modalidade = TbNotaEmitida.Fields("CD_SINTEGRA").Value,
                                                                            .Ds_UF = TbNotaEmitida.Fields("DS_UF_FORNECEDOR").Value,
                                                                            .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value
                                                                            })

                                        Else
                                            ' Without a return nature, the item gets the document
                                            ' type's CME, and the source's CD_SITTRIBUTARIA is
                                            ' written into DS_SITTRIBUTARIA.
                                            CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                     "( CD_USUARIO, " &
                                                    "            CD_USUARIOAT, " &
                                                    "         CD_NOTA, " &
                                                    "                 CD_ITEM, " &
                                                    "                        CD_CME, " &
                                                    "                               CD_LANCAMENTO_DEVOLUCAO, " &
                                                    "                                         CD_ITEM_DEVOLUCAO, " &
                                                    "        CD_ID_ITEM_DEVOLUCAO, " &
                                                    "        CD_CME_DEVOLUCAO, " &
                                                    "        CD_MATERIAL, " &
                                                    "        CD_LOTE, " &
                                                    "         CD_ALMOXARIFADO, " &
                                                    "                     DS_CME, " &
                                                    "       DS_MATERIAL, " &
                                                    "       DS_UNIDADE, " &
                                                    "       NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, CD_VENDEDOR, " &
                                                    "            DS_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, " &
                                                    " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                    "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                    "VL_OUTRAS_ICMS, " &
                                                    " CD_UNIDADE_CONVERSAO, VL_UNITARIO_CONVERTIDO, NR_QUANTIDADE_CONVERTIDA) " &
                                                    "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & CD_CME_Devolucao & ", " & ds_Notas_Importadas(X) & ", " &
                                                    "CD_ITEM, " &
                                                    "           CD_ID, " &
                                                    "           CD_CME, " &
                                                    "           CD_MATERIAL, " &
                                                    "           CD_LOTE, " &
                                                    "           CD_ALMOXARIFADO, " &
                                                    "           '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', " &
                                                    "        DS_MATERIAL, " &
                                                    "              '" & Replace(descricao_unidade, "'", "''") & "', " &
                                                    "        NR_QUANTIDADE, " &
                                                    " VL_UNITARIO, " &
                                                    " VL_TOTAL, " &
                                                    " VL_DESCONTO_ITEM, " &
                                                    "        PR_DESCONTO, " & CD_Vendedor & ",  " &
                                                    "        CD_SITTRIBUTARIA, DS_NATUREZA, DS_CFOP, " &
                                                    " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                    "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                    "VL_OUTRAS_ICMS, " &
                                                    " CD_UNIDADE_CONVERSAO, VL_UNITARIO_CONVERTIDO, NR_QUANTIDADE_CONVERTIDA FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " &
                                                    "WHERE (CD_ENTRADA = " & ds_Notas_Importadas(X) & ") AND (CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value & ")")

                                            Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                        .Cod_Item = Id_Item_Devolucao,
                                                                        .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                        .Cod_Nota = lbl_Cod.Text,
                                                                        .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                        .Cod_Origem = 5,
                                                                        .Is_Servico = 0,
                                                                        .Is_Devolucao = 1,
                                                                        .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                        .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value,
                                                                        .NR_CNPJ = TbNotaEmitida.Fields("NR_CPFCNPJ_FORNECEDOR").Value,
                                                                        .Nr_Serie = TbNotaEmitida.Fields("DS_SERIE").Value,
                                                                        .modalidade = TbNotaEmitida.Fields("CD_SINTEGRA").Value,
                                                                        .Ds_UF = TbNotaEmitida.Fields("DS_UF_FORNECEDOR").Value,
                                                                        .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value
                                                                        })

                                        End If
                                        Id_Item_Devolucao = Id_Item_Devolucao + 1
                                        TbDocsEmitidos.MoveNext()
                                    Loop

                                    Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")
                                End If
                            Next
                        End If

                        TbDocsEmitidos = Nothing

                        If IsNumeric(lbl_Cod.Text) Then
                            Call Gerar_Documentos_Importados(Me, Lista_Documentos_Importados)

                            Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If

                    ' Return of sales or of other emitted notes, chosen per selected document. The
                    ' search leaves the codes in Me.Tag and a parallel "#"-separated list of
                    ' origins in Ds_Origem_Nota_Devolucao, where "NFV" marks a sale and any other
                    ' text an emitted note.
                    Case 5, 6
                        frm_Principal.st_Status.Text = "Informe o Número da Nota de Venda."
                        Application.DoEvents()

                        frm_Nome = Me.Name & "_Importar_Dados_Automaticos"
                        Call Centra_Pesquisa(frm_PesqNotas_Faturamento_Outras, "")

                        If txt_TipoDoc.Enabled = True Then txt_TipoDoc.Focus()

                        If Not IsNumeric(ed_Lancamento_Faturamento.Text) Then
                            txt_TipoDoc.Text = ""
                            lbl_TipoDoc.Text = ""
                            lbl_Operacao.Text = ""
                            txt_TipoDoc.Focus()
                            Exit Sub
                        End If

                        ' The two split arrays are read with the same index X, so element X of the
                        ' origins belongs to element X of the codes; for example "101#88" with
                        ' "NFV#NFE" treats 101 as a sale and 88 as an emitted note.
                        ds_Notas_Importadas = Split(Me.Tag, "#")
                        _ds_Origem_Nota_Devolucao = Split(Variaveis.Ds_Origem_Nota_Devolucao, "#")

                        Dim TbDocsEmitidos As Recordset = TbNotaEmitida
                        With TbDocsEmitidos
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        frm_Principal.st_Status.Text = "Aguarde... Verificando Devoluções Existentes."
                        Application.DoEvents()

                        For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                            If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                            If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                            ' The duplicate check looks in CD_NOTA_FATURAMENTO_IMPORTADA for sales
                            ' and CD_NOTA_IMPORTADA for emitted notes. Unlike the other branches,
                            ' it has no CD_STATUS filter, so notes in any status count as existing
                            ' returns.
                            If _ds_Origem_Nota_Devolucao(X) = "NFV" Then
                                SQL = "SELECT CD_NOTA, CD_NOTA_FATURAMENTO_IMPORTADA FROM DBO.TBL_NOTAS_EMITIDAS WHERE " &
                                      "(CD_NOTA_FATURAMENTO_IMPORTADA = " & ds_Notas_Importadas(X) & ")"
                            Else
                                SQL = "SELECT CD_NOTA, CD_NOTA_IMPORTADA FROM DBO.TBL_NOTAS_EMITIDAS WHERE " &
                                      "(CD_NOTA_IMPORTADA = " & ds_Notas_Importadas(X) & ")"
                            End If

                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                            SQL = String.Empty

                            If TbDocsEmitidos.RecordCount > 0 Then
                                ' Kind 6 is the partial return: Yes calls Novo(0) and checks the
                                ' next document, No opens the existing note and stops. For kind 5
                                ' any existing return stops the import after showing it or calling
                                ' Novo(2).
                                If Trim(CD_Operacao_Devolucao) = 6 Then
                                    If MsgBox("Lançamento [" & ds_Notas_Importadas(X) & "] já Existente em Devolução Parcial!" &
                                              vbCr & "Confirma Gerar Novo Lançamento de Devolução Parcial?" _
                                              , vbQuestion + vbYesNo,
                                              My.Application.Info.Title) = vbNo Then

                                        Codigo_Pesquisado = TbDocsEmitidos.Fields("CD_NOTA").Value
                                        Call Localizar()

                                        TbDocsEmitidos.Close()
                                        TbNotaEmitida = Nothing
                                        Exit Sub
                                    Else
                                        Call Novo(0)
                                        Continue For

                                    End If
                                Else
                                    If MsgBox("Lançamento [" & ds_Notas_Importadas(X) & "] já Existente em Devolução." & vbCr & "Deseja Visualizar o Lançamento?",
                                              vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                                        Codigo_Pesquisado = TbDocsEmitidos.Fields("CD_NOTA").Value
                                        Call Localizar()
                                    Else
                                        Call Novo(2)
                                    End If

                                    TbDocsEmitidos.Close()
                                    TbNotaEmitida = Nothing
                                    Exit Sub
                                End If
                            Else
                                TbDocsEmitidos.Close()
                            End If
                        Next

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Natureza do Tipo de Documento."
                        Application.DoEvents()

                        If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                        ' The document type's CME is the fallback nature, and only IsNumeric on
                        ' the field guards it here.
                        SQL = "SELECT dbo.TBL_CME.CD_CME, dbo.TBL_CME.DS_CME FROM dbo.TBL_TIPO_DOCUMENTOS INNER JOIN dbo.TBL_CME ON dbo.TBL_TIPO_DOCUMENTOS.CD_CME = " &
                              "dbo.TBL_CME.CD_CME WHERE (DBO.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO = " & txt_TipoDoc.Text & ")"
                        Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                        SQL = String.Empty

                        If IsNumeric(TbDocsEmitidos.Fields("CD_CME").Value) Then
                            CD_CME_Devolucao = TbDocsEmitidos.Fields("CD_CME").Value
                            Descricao_CME_Devolucao = TbDocsEmitidos.Fields("DS_CME").Value
                        Else
                            Call MsgBox("Atenção! Natureza de Estoque não Configurada no Cadastro de Tipo de Documento. Operação Cancelada.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                            Exit Sub
                        End If

                        frm_Principal.st_Status.Text = "Aguarde... Importando NF Faturamento Cab."
                        Application.DoEvents()

                        For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                            If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                            If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                            ' Emitted notes are read with CD_NOTA and CD_ENTIDADE aliased to
                            ' CD_LANCAMENTO and CD_CLIENTE, so the header fill below reads the
                            ' same field names for both origins.
                            If _ds_Origem_Nota_Devolucao(X) = "NFV" Then
                                SQL = "SELECT CD_LANCAMENTO, " &
                                      "            CD_CLIENTE, " &
                                      "               CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_DOCUMENTO, DT_EMISSAO, VL_FRETE, " &
                                      "VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = " & ds_Notas_Importadas(X) & ")"
                            Else
                                SQL = "SELECT CD_NOTA AS CD_LANCAMENTO, " &
                                      " CD_ENTIDADE AS CD_CLIENTE, " &
                                      "CD_CARTEIRA, CD_FORMA_PAGAMENTO, NR_DOCUMENTO, DT_EMISSAO, VL_FRETE, " &
                                      "VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS FROM DBO.TBL_NOTAS_EMITIDAS   " &
                                      " WHERE (CD_NOTA       = " & ds_Notas_Importadas(X) & ")"
                            End If

                            Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                            SQL = String.Empty

                            If TbDocsEmitidos.RecordCount > 0 Then

                                txt_Entidade.Text = TbDocsEmitidos.Fields("CD_CLIENTE").Value

                                If IsNumeric(CD_Carteira) Then
                                    txt_Carteira.Text = CD_Carteira
                                Else
                                    txt_Carteira.Text = TbDocsEmitidos.Fields("CD_CARTEIRA").Value
                                End If

                                If IsNumeric(CD_Forma_Pagamento) Then
                                    txt_FrPagto.Text = CD_Forma_Pagamento
                                Else
                                    txt_FrPagto.Text = TbDocsEmitidos.Fields("CD_FORMA_PAGAMENTO").Value
                                End If

                                ed_Lancamento_Faturamento.Text = TbDocsEmitidos.Fields("CD_LANCAMENTO").Value

                                ' Here the discount is per document: the user's TMP rows for this
                                ' CD_LANCAMENTO summing quantity times unit discount; for example
                                ' 4 units at 2.50 add 10 to txt_VlDesconto.
                                Dim Valor_Desconto_Item As String = Sum_Campo_Tabela("(NR_QUANTIDADE_IMPORTAR  * VL_DESCONTO_RATEADO_UNITARIO)", "TMP_DEVOLUCOES_AUTOMATICAS", "CD_USUARIO = " & Codigo_Usuario & " AND CD_LANCAMENTO = " & TbDocsEmitidos.Fields("CD_LANCAMENTO").Value)
                                If Not IsNumeric(Valor_Desconto_Item) Then Valor_Desconto_Item = "0"

                                If X_Zerar_Frete = False Then
                                    txt_VlFrete_NF.Text = CDbl(txt_VlFrete_NF.Text) + CDbl(TbDocsEmitidos.Fields("VL_FRETE").Value)
                                End If
                                txt_VlSeguro.Text = CDbl(txt_VlSeguro.Text) + CDbl(TbDocsEmitidos.Fields("VL_SEGURO").Value)
                                txt_VlOutras.Text = CDbl(txt_VlOutras.Text) + CDbl(TbDocsEmitidos.Fields("VL_OUTRAS").Value)
                                txt_VlDesconto.Text = CDbl(txt_VlDesconto.Text) + CDbl(Valor_Desconto_Item)

                                Valor_Desconto = CDbl(Valor_Desconto) + CDbl(TbDocsEmitidos.Fields("VL_PRODUTOS").Value)

                                If Trim(txt_OBS.Text) = "" Then
                                    txt_OBS.Text = "DEVOLUÇÃO DA SUA NOTA FISCAL Nº: " & TbDocsEmitidos.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbDocsEmitidos.Fields("DT_EMISSAO").Value
                                Else
                                    txt_OBS.Text = txt_OBS.Text & ", NOTA FISCAL Nº: " & TbDocsEmitidos.Fields("NR_DOCUMENTO").Value & " EMITIDA EM " & TbDocsEmitidos.Fields("DT_EMISSAO").Value
                                End If
                            End If
                        Next

                        ' Codigo_Pesquisado is kept before Gravar because Gravar overwrites it
                        ' with the saved note's code; its value at this point is stored in the new
                        ' header as the imported-note code.
                        Dim CD_Nota_Importada As Int64 = Codigo_Pesquisado

                        Call Gravar(0)

                        If IsNumeric(lbl_Cod.Text) Then
                            ' Codigo_Pesquisado is restored to the imported-note code, and it
                            ' stays so until the final Localizar of this branch sets it to
                            ' lbl_Cod.
                            Codigo_Pesquisado = CD_Nota_Importada
                            Dim Id_Item_Devolucao As Int64 = 1
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Código da Nota Importada."
                            Application.DoEvents()

                            ' Only the origin of the first element decides which header column
                            ' receives CD_Nota_Importada, even when the selection mixes sales and
                            ' emitted notes.
                            If _ds_Origem_Nota_Devolucao(0) = "NFV" Then
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_NOTA_FATURAMENTO_IMPORTADA = " & CD_Nota_Importada & " WHERE CD_NOTA = " & lbl_Cod.Text)
                            Else
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET CD_NOTA_IMPORTADA             = " & CD_Nota_Importada & " WHERE CD_NOTA = " & lbl_Cod.Text)
                            End If
                            Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")

                            For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                                If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                                frm_Principal.st_Status.Text = "Aguarde... Importando Materiais."
                                Application.DoEvents()

                                If TbDocsEmitidos.State = 1 Then TbDocsEmitidos.Close()

                                If _ds_Origem_Nota_Devolucao(X) = "NFV" Then
                                    ' Sale items come from SEL_NOTAS_FATURAMENTO_ITENS by
                                    ' CD_LANCAMENTO, and emitted-note items from
                                    ' SEL_NOTAS_EMITIDAS_ITENS by CD_NOTA; both are filtered by
                                    ' the TMP rows whose CD_LANCAMENTO holds the selected code.
                                    SQL = "SELECT NR_DOCUMENTO, ISNULL(NR_CHAVE_NFE, '') AS NR_CHAVE_NFE, CD_ID, CD_ITEM, CD_MATERIAL, CD_CME, DS_MATERIAL, CD_LOTE, CD_ALMOXARIFADO, " &
                                       "DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, VL_FRETE, VL_SEGURO, " &
                                       "VL_OUTRAS, VL_DESCONTO_RATEADO, CD_VENDEDOR, DS_SITTRIBUTARIA, " &
                                       "DS_NATUREZA, DS_CFOP, AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, " &
                                       "PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                       "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, DT_EMISSAO FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS WHERE " &
                                       "(CD_LANCAMENTO = " & ds_Notas_Importadas(X) & ") AND CD_ITEM IN(SELECT CD_ITEM FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE " &
                                       "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " " &
                                       "AND CD_USUARIO = " & Codigo_Usuario & ")"
                                Else
                                    SQL = "SELECT NR_DOCUMENTO, ISNULL(NR_CHAVE_NFE, '') AS NR_CHAVE_NFE, CD_ID, CD_ITEM, CD_MATERIAL, CD_CME,  DS_MATERIAL, CD_LOTE, CD_ALMOXARIFADO, " &
                                       "DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_DESCONTO_ITEM, PR_DESCONTO, VL_FRETE, VL_SEGURO, " &
                                       "VL_OUTRAS, VL_DESCONTO_RATEADO, CD_VENDEDOR, DS_SITTRIBUTARIA, " &
                                       "DS_NATUREZA, DS_CFOP, AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, " &
                                       "PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                       "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, VL_OUTRAS_ICMS, DT_EMISSAO FROM DBO.SEL_NOTAS_EMITIDAS_ITENS    WHERE " &
                                       "(CD_NOTA       = " & ds_Notas_Importadas(X) & ") AND CD_ITEM IN(SELECT CD_ITEM FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE " &
                                       "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " " &
                                       "AND CD_USUARIO = " & Codigo_Usuario & ")"
                                End If

                                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbNotaEmitida, SQL)
                                SQL = String.Empty

                                If TbDocsEmitidos.RecordCount > 0 Then
                                    Dim Sql2 As String = ""

                                    Do While Not TbDocsEmitidos.EOF

                                        If IsNumeric(TbDocsEmitidos.Fields("CD_CME").Value) Then
                                            Sql2 = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CME_DEVOLUCAO", "TBL_CME", "CD_CME = " & TbDocsEmitidos.Fields("CD_CME").Value)
                                        End If

                                        ' Four insert shapes come from two choices: whether the
                                        ' source CME has a return nature (rebuilt CME, tax
                                        ' situation, nature and CFOP texts, or the type's CME with
                                        ' copied texts), and the origin, which picks the source
                                        ' table and the origin code of the list entry.
                                        If IsNumeric(Sql2) Then
                                            Dim DS_CME As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CME", "TBL_CME", "CD_CME = " & Sql2)
                                            Dim DS_Situação_Tributaria As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_SITTRIBUTARIA", "TBL_CME", "CD_CME = " & Sql2)

                                            Dim NR_IE As String = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & txt_Entidade.Text)
                                            Dim Entidade_Contribuinte As Boolean = False
                                            Dim _CFOP As String = ""
                                            Dim _DS_CFOP As String = ""
                                            Dim DS_NATUREZA As String = ""
                                            If NR_IE = "ISENTO" Then
                                                Entidade_Contribuinte = False
                                            Else
                                                Entidade_Contribuinte = True
                                            End If

                                            If Entidade_Contribuinte = True Then
                                                _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                            Else
                                                _CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "CD_CFOP_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Sql2)
                                            End If

                                            If IsNumeric(_CFOP) Then
                                                DS_NATUREZA = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_NATUREZA_RESUMIDA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                If Verifica_UF_Filial_Entidade(Codigo_Filial, txt_Entidade.Text) Then
                                                    _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_DENTRO", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                Else
                                                    _DS_CFOP = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CFOP_FORA", "TBL_CFOP", "CD_CFOP = " & _CFOP)
                                                End If
                                            End If
                                            ' This branch copies the tax columns from the source
                                            ' but not the margin, profit, old ICMS, conversion or
                                            ' deferral columns that the kinds 1 and 2 inserts
                                            ' copy.
                                            If _ds_Origem_Nota_Devolucao(X) = "NFV" Then
                                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                " ( CD_USUARIO, " &
                                                "            CD_USUARIOAT, " &
                                                "         CD_NOTA, " &
                                                "                 CD_ITEM, " &
                                                "                        CD_CME, " &
                                                "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                "                                      CD_ITEM_DEVOLUCAO, " &
                                                "        CD_CME_DEVOLUCAO, " &
                                                "        CD_ID_ITEM_DEVOLUCAO, " &
                                                "                           CD_MATERIAL, " &
                                                "        CD_LOTE, " &
                                                "         CD_ALMOXARIFADO, " &
                                                "                     DS_CME, " &
                                                "       DS_MATERIAL, " &
                                                "       DS_UNIDADE, " &
                                                "       NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "                            CD_VENDEDOR, " &
                                                "                           DS_SITTRIBUTARIA, " &
                                                "                             DS_NATUREZA, " &
                                                "                                        DS_CFOP, " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS) " &
                                                "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & Sql2 & ", " & ds_Notas_Importadas(X) & ", " &
                                                "CD_ITEM, " &
                                                "          CD_CME, " &
                                                "          CD_ID, " &
                                                "                    CD_MATERIAL, " &
                                                "         CD_LOTE, " &
                                                "                  CD_ALMOXARIFADO, " &
                                                "         '" & Replace(DS_CME, "'", "''") & "', " &
                                                "        DS_MATERIAL, " &
                                                "        DS_UNIDADE, " &
                                                "        NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "        CD_VENDEDOR, " &
                                                "        '" & Replace(DS_Situação_Tributaria, "'", "''") & "', " &
                                                "        '" & Replace(DS_NATUREZA, "'", "''") & "', " &
                                                "        '" & Replace(_DS_CFOP, "'", "''") & "', " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS  WHERE " &
                                                "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                                ' Sale sources are recorded with origin code 1, the
                                                ' same as in the kinds 1 and 2 branch.
                                                Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                                .Cod_Item = Id_Item_Devolucao,
                                                                                .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                                .Cod_Nota = lbl_Cod.Text,
                                                                                .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                                .Cod_Origem = 1,
                                                                                .Is_Servico = 0,
                                                                                .Is_Devolucao = 1,
                                                                                .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                                .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                                .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                                Id_Item_Devolucao = Id_Item_Devolucao + 1
                                            Else
                                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                " ( CD_USUARIO, " &
                                                "            CD_USUARIOAT, " &
                                                "         CD_NOTA, " &
                                                "                 CD_ITEM, " &
                                                "                        CD_CME, " &
                                                "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                "                                      CD_ITEM_DEVOLUCAO, " &
                                                "        CD_CME_DEVOLUCAO, " &
                                                "        CD_ID_ITEM_DEVOLUCAO, " &
                                                "        CD_MATERIAL, " &
                                                "        CD_LOTE, " &
                                                "         CD_ALMOXARIFADO, " &
                                                "                     DS_CME, " &
                                                "       DS_MATERIAL, " &
                                                "       DS_UNIDADE, " &
                                                "       NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "                            CD_VENDEDOR, " &
                                                "                           DS_SITTRIBUTARIA, " &
                                                "                             DS_NATUREZA, " &
                                                "                                        DS_CFOP, " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS) " &
                                                "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & Sql2 & ", " & ds_Notas_Importadas(X) & ", " &
                                                "CD_ITEM, " &
                                                "          CD_CME, " &
                                                "          CD_ID, " &
                                                "                    CD_MATERIAL, " &
                                                "         CD_LOTE, " &
                                                "                  CD_ALMOXARIFADO, " &
                                                "         '" & Replace(DS_CME, "'", "''") & "', " &
                                                "        DS_MATERIAL, " &
                                                "        DS_UNIDADE, " &
                                                "        NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "        CD_VENDEDOR, " &
                                                "        '" & Replace(DS_Situação_Tributaria, "'", "''") & "', " &
                                                "        '" & Replace(DS_NATUREZA, "'", "''") & "', " &
                                                "        '" & Replace(_DS_CFOP, "'", "''") & "', " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS FROM DBO.TBL_NOTAS_EMITIDAS_ITENS  WHERE " &
                                                "CD_NOTA = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                                ' Emitted-note sources are recorded with origin code
                                                ' 3.
                                                Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                                .Cod_Item = Id_Item_Devolucao,
                                                                                .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                                .Cod_Nota = lbl_Cod.Text,
                                                                                .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                                .Cod_Origem = 3,
                                                                                .Is_Servico = 0,
                                                                                .Is_Devolucao = 1,
                                                                                .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                                .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                                .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                                Id_Item_Devolucao = Id_Item_Devolucao + 1
                                            End If

                                            ' Items with a return nature refresh the hash right
                                            ' after their insert, and the whole item set is hashed
                                            ' again once the document's loop ends.
                                            Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")
                                        Else

                                            If _ds_Origem_Nota_Devolucao(X) = "NFV" Then
                                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                " ( CD_USUARIO, " &
                                                "            CD_USUARIOAT, " &
                                                "         CD_NOTA, " &
                                                "                 CD_ITEM, " &
                                                "                        CD_CME, " &
                                                "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                "                                      CD_ITEM_DEVOLUCAO, " &
                                                "        CD_CME_DEVOLUCAO, " &
                                                "        CD_ID_ITEM_DEVOLUCAO, " &
                                                "        CD_MATERIAL, " &
                                                "        CD_LOTE, " &
                                                "         CD_ALMOXARIFADO, " &
                                                "                     DS_CME, " &
                                                "       DS_MATERIAL, " &
                                                "       DS_UNIDADE, " &
                                                "       NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "                            CD_VENDEDOR, " &
                                                "                           DS_SITTRIBUTARIA, " &
                                                "                             DS_NATUREZA, " &
                                                "                                        DS_CFOP, " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS) " &
                                                "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & CD_CME_Devolucao & ", " & ds_Notas_Importadas(X) & ", " &
                                                "CD_ITEM, " &
                                                "           CD_CME, " &
                                                "           CD_ID, " &
                                                "     CD_MATERIAL, " &
                                                "        CD_LOTE, " &
                                                "         CD_ALMOXARIFADO, " &
                                                "                     '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', " &
                                                "        DS_MATERIAL, " &
                                                "        DS_UNIDADE, " &
                                                "        NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "        CD_VENDEDOR, " &
                                                "        DS_SITTRIBUTARIA, " &
                                                "        DS_NATUREZA, " &
                                                "        DS_CFOP, " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS  WHERE " &
                                                "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                                Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                                .Cod_Item = Id_Item_Devolucao,
                                                                                .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                                .Cod_Nota = lbl_Cod.Text,
                                                                                .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                                .Cod_Origem = 1,
                                                                                .Is_Servico = 0,
                                                                                .Is_Devolucao = 1,
                                                                                .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                                .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                                .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                                Id_Item_Devolucao = Id_Item_Devolucao + 1
                                            Else
                                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS " &
                                                " ( CD_USUARIO, " &
                                                "            CD_USUARIOAT, " &
                                                "         CD_NOTA, " &
                                                "                 CD_ITEM, " &
                                                "                        CD_CME, " &
                                                "        CD_LANCAMENTO_DEVOLUCAO, " &
                                                "                                      CD_ITEM_DEVOLUCAO, " &
                                                "        CD_CME_DEVOLUCAO, " &
                                                "        CD_ID_ITEM_DEVOLUCAO, " &
                                                "        CD_MATERIAL, " &
                                                "        CD_LOTE, " &
                                                "         CD_ALMOXARIFADO, " &
                                                "                     DS_CME, " &
                                                "       DS_MATERIAL, " &
                                                "       DS_UNIDADE, " &
                                                "       NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "        CD_VENDEDOR, " &
                                                "        DS_SITTRIBUTARIA, " &
                                                "        DS_NATUREZA, " &
                                                "        DS_CFOP, " &
                                                "        AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS) " &
                                                "SELECT                                 " & Codigo_Usuario & ", " & Codigo_Usuario & "," & lbl_Cod.Text & ", " & Id_Item_Devolucao & ", " & CD_CME_Devolucao & ", " & ds_Notas_Importadas(X) & ", " &
                                                "CD_ITEM, " &
                                                "          CD_CME, " &
                                                "          CD_ID, " &
                                                "                    CD_MATERIAL, " &
                                                "         CD_LOTE, " &
                                                "                  CD_ALMOXARIFADO, " &
                                                "         '" & Replace(Descricao_CME_Devolucao, "'", "''") & "', " &
                                                "        DS_MATERIAL, " &
                                                "        DS_UNIDADE, " &
                                                "        NR_QUANTIDADE, " &
                                                " VL_UNITARIO, " &
                                                " VL_TOTAL, " &
                                                " VL_DESCONTO_ITEM, " &
                                                "        PR_DESCONTO, " &
                                                " VL_FRETE, " &
                                                " VL_SEGURO, " &
                                                " VL_OUTRAS, " &
                                                "        VL_DESCONTO_RATEADO, " &
                                                "        CD_VENDEDOR, " &
                                                "        DS_SITTRIBUTARIA, " &
                                                "        DS_NATUREZA, " &
                                                "        DS_CFOP, " &
                                                " AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST, AL_IPI, AL_PIS, AL_COFINS, PR_REDUCAO, PR_REDUCAO_ST, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " &
                                                "VL_BASE_IPI, VL_IPI, VL_PIS, VL_COFINS, VL_ISENTAS_ICMS, " &
                                                "VL_OUTRAS_ICMS FROM DBO.TBL_NOTAS_EMITIDAS_ITENS  WHERE " &
                                                "CD_NOTA = " & ds_Notas_Importadas(X) & " AND CD_ID = " & TbDocsEmitidos.Fields("CD_ID").Value)

                                                Lista_Documentos_Importados.Add(New Documentos_Importados With {
                                                                                .Cod_Item = Id_Item_Devolucao,
                                                                                .Cod_Item_Origem = TbNotaEmitida.Fields("CD_ITEM").Value,
                                                                                .Cod_Nota = lbl_Cod.Text,
                                                                                .Cod_Lancamento_Origem = ds_Notas_Importadas(X),
                                                                                .Cod_Origem = 3,
                                                                                .Is_Servico = 0,
                                                                                .Is_Devolucao = 1,
                                                                                .nrChave_NFe = TbNotaEmitida.Fields("NR_CHAVE_NFE").Value,
                                                                                .Dt_Emissao = TbNotaEmitida.Fields("DT_EMISSAO").Value,
                                                                                .nrDocumento = TbNotaEmitida.Fields("NR_DOCUMENTO").Value})

                                                Id_Item_Devolucao = Id_Item_Devolucao + 1
                                            End If
                                        End If
                                        TbDocsEmitidos.MoveNext()
                                    Loop

                                    Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")
                                End If
                            Next
                        End If

                        TbDocsEmitidos = Nothing

                        If IsNumeric(lbl_Cod.Text) Then
                            Call Gerar_Documentos_Importados(Me, Lista_Documentos_Importados)

                            Codigo_Pesquisado = lbl_Cod.Text
                            Call Localizar()
                        End If

                End Select

                ' The rescaling and discount steps below run for any return kind, but only when
                ' lbl_Cod holds a saved note code.
                Dim TbDevolucaoParcial As Recordset = New Recordset
                With TbDevolucaoParcial
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                If IsNumeric(lbl_Cod.Text) Then
                    Select Case CD_Operacao_Devolucao
                        ' Partial returns (2, 4, 6) replace copied quantities with the quantities
                        ' the user chose. Each TMP row for the document and user is matched to
                        ' note items by CD_ID_ITEM_DEVOLUCAO, which the inserts filled with the
                        ' source row's CD_ID.
                        Case 2, 4, 6

                            For X As Integer = 0 To ds_Notas_Importadas.Count - 1

                                If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Devolução Parcial."
                                Application.DoEvents()

                                If TbDevolucaoParcial.State = 1 Then TbDevolucaoParcial.Close()

                                SQL = "SELECT CD_ITEM, CD_ID_ITEM, NR_QUANTIDADE_IMPORTAR, PR_LUCRO_CALCULADO_UNITARIO, " &
                                      "VL_MARGEM_CALCULADA_UNITARIO, PR_MARGEM_CALCULADA_UNITARIO, VL_DESCONTO_RATEADO_UNITARIO FROM DBO.TMP_DEVOLUCOES_AUTOMATICAS WHERE " &
                                      "(CD_LANCAMENTO = " & ds_Notas_Importadas(X) & ") AND " &
                                      "(CD_USUARIO = " & Codigo_Usuario & ")"
                                Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbDevolucaoParcial, SQL)
                                SQL = String.Empty

                                If TbDevolucaoParcial.RecordCount > 0 Then
                                    Dim TbValor_Dupla_Conversao As New Recordset
                                    With TbValor_Dupla_Conversao
                                        .ActiveConnection = CnBanco
                                        .CursorLocation = CursorLocationEnum.adUseClient
                                    End With

                                    Do While Not TbDevolucaoParcial.EOF
                                        With TbValor_Dupla_Conversao
                                            If TbValor_Dupla_Conversao.State = 1 Then TbValor_Dupla_Conversao.Close()
                                        End With
                                        ' NR_FATOR_CONVERSAO comes back as 0 when the item has
                                        ' none, because of the ISNULL.
                                        SQL = "SELECT CD_ITEM, (ISNULL(NR_FATOR_CONVERSAO, 0)) AS NR_FATOR_CONVERSAO FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE " &
                                              "(CD_NOTA = " & lbl_Cod.Text & ") AND (CD_ID_ITEM_DEVOLUCAO = " & TbDevolucaoParcial.Fields("CD_ID_ITEM").Value & ")"
                                        Call Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, TbValor_Dupla_Conversao, SQL)
                                        SQL = String.Empty

                                        If TbValor_Dupla_Conversao.RecordCount > 0 Then

                                            Do While Not TbValor_Dupla_Conversao.EOF
                                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Quantidades - Devolução Parcial."
                                                Application.DoEvents()

                                                ' For example, importing 3 units at VL_UNITARIO 20
                                                ' with PR_DESCONTO 10 gives VL_DESCONTO_ITEM 6,
                                                ' VL_TOTAL 60 and NR_QUANTIDADE 3.
                                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET " &
                                                        "VL_DESCONTO_ITEM = (VL_UNITARIO * " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & " * PR_DESCONTO) / 100, " &
                                                        "VL_TOTAL = VL_UNITARIO * " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & ", " &
                                                        "NR_QUANTIDADE = " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & " " &
                                                        "WHERE CD_ITEM = " & TbValor_Dupla_Conversao.Fields("CD_ITEM").Value & " AND " &
                                                        "CD_ID_ITEM_DEVOLUCAO = " & TbDevolucaoParcial.Fields("CD_ID_ITEM").Value & " AND CD_NOTA = " & lbl_Cod.Text)

                                                ' This statement runs after the one above on
                                                ' purpose: VL_MARGEM_CALCULADA and
                                                ' PR_LUCRO_CALCULADO multiply the already updated
                                                ' NR_QUANTIDADE by the unit values. With 3 units, a
                                                ' unit margin of 1.5 gives 4.5, and a conversion
                                                ' factor of 12 gives NR_QUANTIDADE_CONVERTIDA 36 (0
                                                ' when the factor is NULL).
                                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET " &
                                                        "VL_MARGEM_CALCULADA = NR_QUANTIDADE * " & Replace(CDbl(TbDevolucaoParcial.Fields("VL_MARGEM_CALCULADA_UNITARIO").Value), ",", ".") & ", " &
                                                        "NR_QUANTIDADE_CONVERTIDA  = " & Replace(CDbl(TbValor_Dupla_Conversao.Fields("NR_FATOR_CONVERSAO").Value), ",", ".") & " * " & Replace(CDbl(TbDevolucaoParcial.Fields("NR_QUANTIDADE_IMPORTAR").Value), ",", ".") & " , " &
                                                        "PR_LUCRO_CALCULADO = NR_QUANTIDADE * " & Replace(CDbl(TbDevolucaoParcial.Fields("PR_LUCRO_CALCULADO_UNITARIO").Value), ",", ".") & " " &
                                                        "WHERE CD_ITEM = " & TbValor_Dupla_Conversao.Fields("CD_ITEM").Value & " AND " &
                                                        "CD_ID_ITEM_DEVOLUCAO = " & TbDevolucaoParcial.Fields("CD_ID_ITEM").Value & " AND CD_NOTA = " & lbl_Cod.Text)

                                                TbValor_Dupla_Conversao.MoveNext()
                                            Loop

                                            Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS_ITENS")

                                        End If

                                        TbDevolucaoParcial.MoveNext()
                                    Loop
                                    If TbValor_Dupla_Conversao.State = 1 Then TbValor_Dupla_Conversao.Close()
                                End If

                            Next

                            If TbDevolucaoParcial.State = 1 Then TbDevolucaoParcial.Close()

                            ' This sum covers every TMP row of the user, not only the selected
                            ' documents; a zero or non-numeric result leaves VL_DESCONTO as Gravar
                            ' saved it.
                            Dim Valor_Desconto_Parcial As String = Sum_Campo_Tabela("VL_DESCONTO_RATEADO_UNITARIO * NR_QUANTIDADE_IMPORTAR", "TMP_DEVOLUCOES_AUTOMATICAS", "(CD_USUARIO = " & Codigo_Usuario & ")")
                            If Not IsNumeric(Valor_Desconto_Parcial) Then Valor_Desconto_Parcial = "0"

                            If Valor_Desconto_Parcial > 0 Then
                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = " & Replace(CDbl(Valor_Desconto_Parcial), ",", ".") & " WHERE CD_NOTA = " & lbl_Cod.Text)
                                Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")
                            End If

                    End Select

                    ' Full returns (1, 3, 5) set VL_DESCONTO to the sum of VL_DESCONTO_RATEADO
                    ' over the selected documents, document by document. Kinds 2 and 6 set it to
                    ' unit discount times imported quantity, which overwrites the value written
                    ' just above; kind 4 keeps that earlier value.
                    Select Case CD_Operacao_Devolucao
                        Case 1, 3, 5

                            Dim total_desconto As String = "0"
                            For X As Integer = 0 To ds_Notas_Importadas.Count - 1
                                If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                                Dim Valor_Desconto_Lancamento As String = "0"
                                frm_Principal.st_Status.Text = "Aguarde... Buscando Descontos - Devolução Parcial."
                                Application.DoEvents()

                                Valor_Desconto_Lancamento = Sum_Campo_Tabela("VL_DESCONTO_RATEADO", "TMP_DEVOLUCOES_AUTOMATICAS", "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_USUARIO = " & Codigo_Usuario)
                                If Not IsNumeric(Valor_Desconto_Lancamento) Then Valor_Desconto_Lancamento = "0"

                                total_desconto = CDbl(total_desconto) + CDbl(Valor_Desconto_Lancamento)

                            Next

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Descontos - Devolução Parcial."
                            Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = " & Replace(CDbl(total_desconto), ",", ".") & " WHERE CD_NOTA = " & lbl_Cod.Text)
                            Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")

                        Case 2, 6

                            Dim total_desconto As String = "0"
                            For X As Integer = 0 To ds_Notas_Importadas.Count - 1
                                If Not IsNumeric(ds_Notas_Importadas(X)) Then Continue For

                                Dim Valor_Desconto_Lancamento As String = "0"
                                frm_Principal.st_Status.Text = "Aguarde... Buscando Descontos - Devolução Parcial."
                                Application.DoEvents()

                                Valor_Desconto_Lancamento = Sum_Campo_Tabela("VL_DESCONTO_RATEADO_UNITARIO * NR_QUANTIDADE_IMPORTAR", "TMP_DEVOLUCOES_AUTOMATICAS", "CD_LANCAMENTO = " & ds_Notas_Importadas(X) & " AND CD_USUARIO = " & Codigo_Usuario)
                                If Not IsNumeric(Valor_Desconto_Lancamento) Then Valor_Desconto_Lancamento = "0"

                                total_desconto = CDbl(total_desconto) + CDbl(Valor_Desconto_Lancamento)

                            Next

                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Descontos - Devolução Parcial."
                            Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_DESCONTO = " & Replace(CDbl(total_desconto), ",", ".") & " WHERE CD_NOTA = " & lbl_Cod.Text)
                            Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")

                    End Select

                    Select Case CD_Operacao_Devolucao

                        Case 1, 2, 3, 4, 5, 6

                            ' For any return kind, freight is zeroed in the saved header when
                            ' X_Importar_VlFrete_Devolucao is off and
                            ' X_Zerar_Frete_Documento_Origem is on. These are separate flags from
                            ' the local X_Zerar_Frete used while filling the boxes.
                            If X_Importar_VlFrete_Devolucao = False AndAlso X_Zerar_Frete_Documento_Origem = True Then
                                frm_Principal.st_Status.Text = "Aguarde... Zerando Valor Frete."
                                Application.DoEvents()

                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_FRETE = 0 WHERE CD_NOTA = " & lbl_Cod.Text)
                                Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")
                            End If

                    End Select

                End If

                If IsNumeric(lbl_Cod.Text) Then
                    Select Case CD_Operacao_Devolucao
                        Case 1, 2, 3, 4, 5, 6, 7
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Totais Parciais."
                            Application.DoEvents()

                            ' SP_TOTAL_NOTAS_EMITIDAS runs with the note code after every item and
                            ' discount change, and Localizar reloads the form so ed_VlProdutos
                            ' shows the stored products total used just below. Kind 7 imports
                            ' nothing in the Select above but still reaches this step when a saved
                            ' note is on the form.
                            CnBanco.Execute("SP_TOTAL_NOTAS_EMITIDAS " & lbl_Cod.Text)

                            If IsNumeric(lbl_Cod.Text) Then
                                Codigo_Pesquisado = lbl_Cod.Text
                                Call Localizar()
                            End If

                            ' Freight is scaled only when the split Tag has exactly two elements,
                            ' the freight box is above 0 and a saved note exists; the scaling
                            ' itself needs the returned products total to be below the source
                            ' total kept in Valor_Desconto.
                            If ds_Notas_Importadas.Count = 2 AndAlso CDbl(txt_VlFrete_NF.Text) > 0 AndAlso IsNumeric(lbl_Cod.Text) Then

                                Select Case CD_Operacao_Devolucao
                                    Case 1, 2, 3, 4, 5, 6
                                        If CDbl(ed_VlProdutos.Text) < CDbl(Valor_Desconto) Then
                                            ' This inner Try keeps a failure in the freight
                                            ' adjustment from ending the import; it is reported
                                            ' separately and the observation step still runs.
                                            Try

                                                ' The ratio is returned products over source
                                                ' products; for example 200 of 500 gives 0.4, and
                                                ' freight 50 becomes 20, which is then saved and
                                                ' reloaded.
                                                Dim Valor_Desconto_Unitario_Frete As String = CDbl(ed_VlProdutos.Text) / CDbl(Valor_Desconto)
                                                txt_VlFrete_NF.Text = CDbl(txt_VlFrete_NF.Text) * CDbl(Valor_Desconto_Unitario_Frete)

                                                frm_Principal.st_Status.Text = "Aguarde... Ajusta Valor do Frete - Devolução."
                                                Application.DoEvents()

                                                CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET VL_FRETE = " & Replace(CDbl(txt_VlFrete_NF.Text), ",", ".") & " WHERE CD_NOTA = " & lbl_Cod.Text)
                                                Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")

                                                Codigo_Pesquisado = lbl_Cod.Text
                                                Call Localizar()
                                            Catch ex As Exception
                                                Call Trata_Erros("Falha ao Ajustar Valor do Frete." & vbCrLf & ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
                                            End Try
                                        End If


                                End Select
                            End If

                    End Select

                End If
                If IsNumeric(lbl_Cod.Text) Then

                    ' Get_Regra_OBS_Tipo_DOC builds the observation from the note, the current
                    ' text and rule kind 2. With existing text, an empty result keeps that text;
                    ' with a blank box the result is taken as it comes, even when empty.
                    If Not Trim(txt_OBS.Text) = "" Then
                        Dim Obs As String = Get_Regra_OBS_Tipo_DOC(lbl_Cod.Text, txt_OBS.Text, 2)
                        If Obs <> "" Then txt_OBS.Text = Obs
                    Else
                        txt_OBS.Text = Get_Regra_OBS_Tipo_DOC(lbl_Cod.Text, txt_OBS.Text, 2)
                    End If

                    If Not Trim(txt_OBS.Text) = "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observação Devolução."
                        Application.DoEvents()

                        ' Only a non-blank observation is written, trimmed and with single quotes
                        ' doubled, followed by a hash refresh and a reload.
                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DS_OBS = '" & Replace(RTrim(Trim(txt_OBS.Text)), "'", "''") & "' WHERE CD_NOTA = " & lbl_Cod.Text)
                        Call GravarMD5($"CD_NOTA = {lbl_Cod.Text}", "TBL_NOTAS_EMITIDAS")

                        Codigo_Pesquisado = lbl_Cod.Text
                        Call Localizar()

                    End If
                End If

            End If

            ' Reset on every normal exit from the import; early Exit Sub paths leave the method
            ' before reaching these lines.
            CD_CME_Devolucao = 0
            Descricao_CME_Devolucao = String.Empty

            ' Closes the local recordset that every alias above pointed to; the form-level
            ' TbNotaEmitida used by Gravar is not touched here.
            If TbNotaEmitida.State = 1 Then TbNotaEmitida.Close()
            TbNotaEmitida = Nothing

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Any error in the body ends here; it is reported with the method name and the form
            ' name, and nothing already written to the database is reversed.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub


End Class
