' Defines a per-item tax record and the routine that refreshes the invoice-item totals panel.
' Impostos_Produtos keeps one product's ICMS, ST margin and reduction figures as text, keyed by
' launch, product, entity and UF. Carrega_Valores_Item sums the item rows of the launch in
' ed_Lancamento, optionally for a single item, from one aggregate query. It copies the sums into
' the total text boxes, then calls Formata_Campos.
Imports ADODB



Imports prj_PDV.ConexaoBd

Imports Mivorio.Empresarial.Bibliotecas.Teclas
Imports Mivorio.Empresarial.BD
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class frm_Notas_Faturamento_Itens
    Inherits System.Windows.Forms.Form

    Public Class Impostos_Produtos
        Public Cod_Lancamento As String = ""
        Public Produto As String = ""
        Public Entidade As String = ""
        Public UF As String = ""
        Public Cod_CME As String = ""
        Public Ds_CME As String = ""
        ''' <summary>
        ''' The numeric defaults here are stored as the text "0", while Pr_Reducao_ICMS_ST starts as
        ''' an empty string.
        ''' </summary>
        Public Aliquota_ICMS As String = 0
        Public Aliquota_ICMS_ST As String = 0
        Public Aliquota_Margem_ST As String = 0
        Public Pr_Reducao_ICMS As String = 0
        Public Pr_Reducao_ICMS_ST As String = ""

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets only the four keys; every CME and rate field is reset, so Pr_Reducao_ICMS_ST
        ''' becomes "0" rather than "".
        ''' </summary>
        Public Sub New(ByVal pCod_Lancamento As String, ByVal pProduto As String, ByVal pEntidade As String, ByVal pUF As String)
            Cod_Lancamento = pCod_Lancamento
            Produto = pProduto
            Entidade = pEntidade
            UF = pUF
            Cod_CME = ""
            Ds_CME = ""

            Aliquota_ICMS = 0
            Aliquota_ICMS_ST = 0
            Aliquota_Margem_ST = 0
            Pr_Reducao_ICMS = 0
            Pr_Reducao_ICMS_ST = 0
        End Sub
    End Class

    Public Sub Carrega_Valores_Item(ByVal Cd_Item As String)
        Dim rs As New Recordset
        Dim SQL As String = ""
        Dim sCompl_SQL As String = ""

        Try

            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            ' Lets the status text repaint before the blocking query runs.
            System.Windows.Forms.Application.DoEvents()

            ' A blank Cd_Item totals the whole launch; "7" adds " AND (CD_ITEM = 7) ". Non-numeric
            ' text makes CLng throw, which the Catch reports.
            If Trim(Cd_Item) <> "" Then
                sCompl_SQL = " AND (CD_ITEM = " & CLng(Cd_Item) & ") "
            End If

            With rs
                ' State 1 means already open, so reopening doesn't fail.
                If .State = 1 Then .Close()

                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes RecordCount hold the real row count checked below.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' HAVING COUNT(*) > 0 returns no row when nothing matches, so the boxes keep their
                ' earlier values instead of showing zeros.
                SQL = "SELECT SUM(NR_QUANTIDADE) AS NR_QUANTIDADE, ISNULL(SUM(VL_PIS),0) AS VL_PIS, ISNULL(SUM(VL_COFINS),0) AS VL_COFINS, " &
                      "ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS, ISNULL(SUM(VL_BASE_ICMS),0) AS VL_BASE_ICMS, " &
                      "ISNULL(SUM(VL_BASE_ICMS_SUBST),0) AS VL_BASE_ICMS_SUBST, ISNULL(SUM(VL_ICMS),0) AS VL_ICMS, " &
                      "ISNULL(SUM(VL_IPI),0) AS VL_IPI, ISNULL(SUM(VL_ICMS_SUBST),0)  AS VL_ICMS_SUBST, " &
                      "ISNULL(SUM(VL_DESCONTO_ITEM),0) AS VL_DESCONTO FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS " &
                      "WHERE (CD_LANCAMENTO = " & CLng(ed_Lancamento.Text) & ")" & sCompl_SQL & " HAVING COUNT(*) > 0"

                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty


                If .RecordCount > 0 Then

                    ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                    ed_TotalVlBase_ICMS.Text = .Fields("Vl_BASE_ICMS").Value
                    ed_TotalVlBase_ICMSSubst.Text = .Fields("Vl_BASE_ICMS_SUBST").Value
                    ed_TotalVl_ICMS.Text = .Fields("VL_ICMS").Value
                    ed_TotalVl_ICMSSubst.Text = .Fields("VL_ICMS_SUBST").Value
                    ed_TotalVl_IPI.Text = .Fields("Vl_IPI").Value
                    ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
                    ed_TotalVl_PIS.Text = .Fields("VL_PIS").Value
                    ed_TotalVl_Cofins.Text = .Fields("VL_COFINS").Value
                    ed_TotalVl_Desconto.Text = .Fields("VL_DESCONTO").Value
                    ' The net total is products minus discount, for example 150 - 10 = 140.
                    ed_VlTotal_Liquido.Text = CDbl(.Fields("VL_PRODUTOS").Value) - CDbl(.Fields("VL_DESCONTO").Value)

                End If
            End With

            rs.Close()
            rs = Nothing

            Formata_Campos()

        Catch ex As System.Exception
            ' Appends the failing method's name to the message.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
