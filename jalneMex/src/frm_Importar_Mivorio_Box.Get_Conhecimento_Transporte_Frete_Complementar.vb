' Loads complementary-freight transport-document rows, and the value components of each, from the
' Box database into lists on the form. Each loader replaces its list, shows a status message,
' opens a read-only client-side ADODB recordset on CnBanco_Box through the shared TbPesquisa_Dados
' field, copies each row into a new object, then closes and releases the recordset. CnBanco_Box
' must already be open before either method runs. Errors go to Trata_Erros with the method name.
#Region "Imports"
Imports ADODB
Imports System
Imports System.Convert
Imports System.Security.Cryptography
Imports nMivorio.Tools.Utils
Imports nMivorio.Configuracoes.ContratosProviders
Imports nMivorio.Configuracoes.Providers
Imports nMivorio.Configuracoes.BO
Imports nMivorio.Configuracoes.Utils
Imports System.Environment
Imports System.Collections.Generic

Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.BO
Imports Mivorio.Empresarial.Negocios.BO
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

#End Region

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

    Private Sub Get_Conhecimento_Transporte_Frete_Complementar()
        Try
            Dim qTabela As New Conhecimento_Transporte_Carga_Frete_Complementar_QE
            ' Assigning a new list instead of clearing the old one discards any earlier results.
            ' An empty table leaves the list empty, not Nothing.
            Lista_Conhecimento_Transporte_Carga_Frete_Complementar = New List(Of Conhecimento_Transporte_Carga_Frete_Complementar_QE)
            TbPesquisa_Dados = New Recordset
            st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento Complementar - PE."
            ' Lets the form repaint the status text before the blocking query runs.
            Application.DoEvents()
            Dim cSQL As String = ""
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' A client-side cursor makes RecordCount reliable. ADO also turns the requested
                ' dynamic cursor into a static one with this setting.
                .CursorLocation = CursorLocationEnum.adUseClient
                cSQL = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR ORDER BY CD_CONHECIMENTO"
                .Open(cSQL,, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                cSQL = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        qTabela.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
                        qTabela.NR_CHAVE_CTE_COMPLEMENTAR = .Fields("NR_CHAVE_CTE_COMPLEMENTAR").Value
                        qTabela.VL_PRESTACAO = .Fields("VL_PRESTACAO").Value
                        ' Only DS_OBS and DS_SITTRIBUTARIA are checked for DBNull, and they keep
                        ' the new object's default when null. The other columns are read as they
                        ' are and are expected to hold values.
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then
                            qTabela.DS_OBS = .Fields("DS_OBS").Value
                        End If
                        qTabela.PR_REDUCAO_BC_ICMS = .Fields("PR_REDUCAO_BC_ICMS").Value
                        qTabela.VL_BASE_ICMS = .Fields("VL_BASE_ICMS").Value
                        qTabela.VL_ICMS = .Fields("VL_ICMS").Value
                        qTabela.VL_CREDITO_OUTORGADO = .Fields("VL_CREDITO_OUTORGADO").Value
                        If Not IsDBNull(.Fields("DS_SITTRIBUTARIA").Value) Then
                            qTabela.DS_SITTRIBUTARIA = .Fields("DS_SITTRIBUTARIA").Value
                        End If
                        qTabela.X_SIMPLES_NACIONAL = .Fields("X_SIMPLES_NACIONAL").Value
                        qTabela.CD_CONHECIMENTO_COMPLEMENTAR = .Fields("CD_CONHECIMENTO_COMPLEMENTAR").Value
                        qTabela.CD_ITEM = .Fields("CD_ITEM").Value
                        qTabela.AL_ICMS = .Fields("AL_ICMS").Value
                        qTabela.DT_CADASTRO = .Fields("DT_CADASTRO").Value
                        qTabela.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value
                        qTabela.CD_ID = .Fields("CD_ID").Value
                        Lista_Conhecimento_Transporte_Carga_Frete_Complementar.Add(qTabela)
                        ' A fresh object after each Add keeps every list entry distinct. Reusing
                        ' qTabela would make every entry point to the same object, holding the
                        ' last row's values.
                        qTabela = New Conhecimento_Transporte_Carga_Frete_Complementar_QE
                        .MoveNext()
                    Loop
                End If
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            ' Closes only when the adStateOpen bit is set, because calling Close on a closed or
            ' never-opened recordset would raise a second error inside the handler.
            If TbPesquisa_Dados IsNot Nothing AndAlso (TbPesquisa_Dados.State And ObjectStateEnum.adStateOpen) <> 0 Then TbPesquisa_Dados.Close()
            ' Rows added before the failure stay in the list. The caller gets no other signal,
            ' because the Sub swallows the exception here.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub Get_Conhecimento_Transporte_Frete_Complementar_Valores()
        Try
            Dim qTabela As New Conhecimento_Transporte_Carga_Frete_Complementar_Valores_QE
            Lista_Conhecimento_Transporte_Carga_Frete_Complementar_Valores = New List(Of Conhecimento_Transporte_Carga_Frete_Complementar_Valores_QE)
            TbPesquisa_Dados = New Recordset
            st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento Complementar Valores - PE."
            Application.DoEvents()
            Dim cSQL As String = ""
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Sorting by CD_CONHECIMENTO keeps the components of one document next to each
                ' other in the list, in the same key order as the list built above.
                cSQL = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR_VALORES ORDER BY CD_CONHECIMENTO"
                .Open(cSQL,, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                cSQL = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        qTabela.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
                        qTabela.CD_ITEM_COMPLEMENTAR = .Fields("CD_ITEM_COMPLEMENTAR").Value
                        qTabela.CD_ITEM = .Fields("CD_ITEM").Value
                        ' No column in this table gets a DBNull check, so every field read here is
                        ' expected to be non-null.
                        qTabela.DS_COMPONENTE = .Fields("DS_COMPONENTE").Value
                        qTabela.VL_COMPONENTE = .Fields("VL_COMPONENTE").Value
                        qTabela.CD_ID = .Fields("CD_ID").Value
                        qTabela.DT_CADASTRO = .Fields("DT_CADASTRO").Value
                        qTabela.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value
                        Lista_Conhecimento_Transporte_Carga_Frete_Complementar_Valores.Add(qTabela)
                        qTabela = New Conhecimento_Transporte_Carga_Frete_Complementar_Valores_QE
                        .MoveNext()
                    Loop
                End If
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso (TbPesquisa_Dados.State And ObjectStateEnum.adStateOpen) <> 0 Then TbPesquisa_Dados.Close()
            ' Same handling as the first loader: the list keeps any rows read before the error,
            ' and the method name tells the two loaders apart in the report.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
