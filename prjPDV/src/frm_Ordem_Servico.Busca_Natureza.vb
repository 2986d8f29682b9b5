' Finds a service's CME code and description for the service-order form by trying three sources in
' turn: a per-company view, the material's own row, and then the material's subgroup. Each stage
' opens a client-side ADODB recordset through Abrir_RecordSet. It then reads the DUF or FUF column
' pair, depending on what Verifica_UF_Filial_Entidade returns for the current branch and the
' customer in txt_Cliente. The first stage that yields a numeric code fills both ByRef outputs and
' exits. Exceptions are passed to Trata_Erros.
Imports System.Reflection
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Mivorio.Empresarial.Negocios.Operacao.Servicos
Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cod_CME and Ds_CME work as outputs. They are assigned only when some stage finds a numeric
    ''' code, so otherwise the caller's values stay unchanged.
    ''' </summary>
    Private Sub Busca_Natureza(ByVal Cod_Servico As Long, ByRef Cod_CME As String, ByRef Ds_CME As String)
        Try
            If Not IsNumeric(Cod_Servico) Then Exit Sub
            Dim Tabela As ADODB.Recordset
            Dim Sql As String = ""
            Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS_CME_EMPRESA WHERE CD_MATERIAL = " & _
                  Cod_Servico & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa
            Tabela = New ADODB.Recordset
            With Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor gives a real RecordCount, so the RecordCount > 0 test below
                ' is meaningful.
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Sql)
            Sql = String.Empty
            ' Only the current (first) row is read. A True result from Verifica_UF_Filial_Entidade
            ' selects the DUF columns, and False selects the FUF columns.
            If Tabela.RecordCount > 0 Then
                If Verifica_UF_Filial_Entidade(Variaveis.Codigo_Filial, txt_Cliente.Text) Then
                    ' A non-numeric value, such as a database Null, is not assigned. Control falls
                    ' through to the next source.
                    If IsNumeric(Tabela.Fields("CD_CME_DUF").Value) Then
                        Cod_CME = Tabela.Fields("CD_CME_DUF").Value
                        Ds_CME = Tabela.Fields("DS_CME_DUF").Value
                        ' Variaveis.txt_DescCampo is cleared only when this first stage succeeds.
                        ' The later stages leave it as it was.
                        Variaveis.txt_DescCampo = ""
                        Tabela.Close()
                        Tabela = Nothing
                        Exit Sub
                    End If
                Else
                    If IsNumeric(Tabela.Fields("CD_CME_FUF").Value) Then
                        Cod_CME = Tabela.Fields("CD_CME_FUF").Value
                        Ds_CME = Tabela.Fields("DS_CME_FUF").Value
                        Variaveis.txt_DescCampo = ""
                        Tabela.Close()
                        Tabela = Nothing
                        Exit Sub
                    End If
                End If
            End If
            ' Reached when the view has no row or the chosen code is not numeric. The recordset is
            ' replaced with a new one for the material-table fallback.
            Tabela.Close()
            Tabela = Nothing
            Tabela = New ADODB.Recordset
            With Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' The second source reads the codes stored directly on the material row, without the
            ' company filter used above.
            Sql = "SELECT CD_CME_DUF, CD_CME_FUF FROM DBO.TBL_MATERIAIS WHERE CD_MATERIAL = " & CStr(Cod_Servico) & ""
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Sql)
            Sql = String.Empty
            If Tabela.RecordCount > 0 Then
                If Verifica_UF_Filial_Entidade(Variaveis.Codigo_Filial, txt_Cliente.Text) Then
                    If IsNumeric(Tabela.Fields("CD_CME_DUF").Value) Then
                        Cod_CME = Tabela.Fields("CD_CME_DUF").Value
                        ' Unlike the view, this table carries no description, so it is fetched
                        ' from TBL_CME by the code just found. For example, code 12 gives the
                        ' filter "CD_CME = 12".
                        Ds_CME = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False)
                        Tabela.Close()
                        Tabela = Nothing
                        Exit Sub
                    End If
                Else
                    If IsNumeric(Tabela.Fields("CD_CME_FUF").Value) Then
                        Cod_CME = Tabela.Fields("CD_CME_FUF").Value
                        Ds_CME = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False)
                        Tabela.Close()
                        Tabela = Nothing
                        Exit Sub
                    End If
                End If
            End If
            ' The material row had no usable code for the selected side, so the search moves on to
            ' the subgroup.
            Tabela.Close()
            Tabela = Nothing
            Tabela = New ADODB.Recordset
            With Tabela
                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With
            ' The third source joins the material to its subgroup on CD_SUBGRUPO and reads the
            ' subgroup's DUF/FUF codes.
            Sql = "SELECT dbo.TBL_MATERIAIS.CD_MATERIAL, dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_DUF, " & _
                "dbo.TBL_MATERIAIS_SUBGRUPO.CD_CME_FUF " & _
                "FROM dbo.TBL_MATERIAIS INNER JOIN dbo.TBL_MATERIAIS_SUBGRUPO ON " & _
                "dbo.TBL_MATERIAIS.CD_SUBGRUPO = dbo.TBL_MATERIAIS_SUBGRUPO.CD_SUBGRUPO WHERE " & _
                "dbo.TBL_MATERIAIS.CD_MATERIAL = " & CStr(Cod_Servico) & ""
            Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Tabela, Sql)
            Sql = String.Empty
            If Tabela.RecordCount > 0 Then
                If Verifica_UF_Filial_Entidade(Variaveis.Codigo_Filial, txt_Cliente.Text) Then
                    If IsNumeric(Tabela.Fields("CD_CME_DUF").Value) Then
                        Cod_CME = Tabela.Fields("CD_CME_DUF").Value
                        ' The description is looked up the same way as in the second stage, using
                        ' the subgroup's code.
                        Ds_CME = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False)
                        Tabela.Close()
                        Tabela = Nothing
                        Exit Sub
                    End If
                Else
                    If IsNumeric(Tabela.Fields("CD_CME_FUF").Value) Then
                        Cod_CME = Tabela.Fields("CD_CME_FUF").Value
                        Ds_CME = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_CME", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False)
                        Tabela.Close()
                        Tabela = Nothing
                        Exit Sub
                    End If
                End If
            End If
            ' Reached when none of the three sources produced a numeric code, so both outputs keep
            ' their incoming values.
            Tabela.Close()
            Tabela = Nothing
        Catch ex As Exception
            ' The message includes the method name, so the handler's report identifies where the
            ' lookup failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
End Class
