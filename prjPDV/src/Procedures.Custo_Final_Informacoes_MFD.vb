' Recomputes a material's final cost from a cost-rule expression, stores it on both the material
' and the source document item, and records an MD5 for the changed rows. It also trims a fiscal
' memory file at a marker tag. Atualiza_Custo_Final places the rule inside a SQL subquery against
' a selection view, picking entry-invoice or issued-note tables by Origem. The status bar shows
' progress, and errors go to Trata_Erros.
Imports Pririro.Fiscal
Imports ADODB
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Drawing.Printing
Imports Mivorio.SuporteOnline
Imports nMivorio.SATCFe
Imports System.Security.Cryptography
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports System.IO

Partial Module Procedures

    ''' <summary>
    ''' Every argument is inserted as text into the SQL, so each must already be a valid SQL
    ''' expression or literal for its position.
    ''' </summary>
    Public Sub Atualiza_Custo_Final(ByVal Ds_Regra As String, ByVal Cod_Lancamento As String, ByVal Cod_Material As String, ByVal Cod_ID As String, ByVal Vl_Unitario_Convertido As String, ByVal Origem As Integer)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Custo Final"

            ' Removes every "@" so the rule reads as plain view column names.
            Ds_Regra = Replace(Ds_Regra, "@", "")

            ' The string is converted to a number for the comparison, and non-numeric text throws
            ' into the Catch. For example, with "12,5" the rule "VL_UNITARIO * NR_QUANTIDADE"
            ' becomes "VL_UNITARIO_CONVERTIDO * NR_QUANTIDADE_CONVERTIDA".
            If Vl_Unitario_Convertido > 0 Then

                Ds_Regra = Replace(Ds_Regra, "VL_UNITARIO", "VL_UNITARIO_CONVERTIDO")
                Ds_Regra = Replace(Ds_Regra, "NR_QUANTIDADE", "NR_QUANTIDADE_CONVERTIDA")

            End If

            ' Any Origem other than 1 or 2 runs no update, but the material's MD5 below is still
            ' recorded.
            Select Case Origem

                Case 1

                    ' The subquery selects the one item row matching the entry and ID. The
                    ' material is updated before the item itself.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_MATERIAIS                        SET VL_CUSTO_FINAL = " & "(SELECT " & Ds_Regra & " FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID & ")" & " WHERE CD_MATERIAL = " & Cod_Material)

                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS SET VL_CUSTO_FINAL = " & "(SELECT " & Ds_Regra & " FROM DBO.SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID & ")" & " WHERE CD_ENTRADA  = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID)

                Case 2

                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_MATERIAIS            SET VL_CUSTO_FINAL = " & "(SELECT " & Ds_Regra & " FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID & ")" & " WHERE CD_MATERIAL = " & Cod_Material)

                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_NOTAS_EMITIDAS_ITENS SET VL_CUSTO_FINAL = " & "(SELECT " & Ds_Regra & " FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID & ")" & " WHERE CD_NOTA     = " & Cod_Lancamento & " AND CD_ID = " & Cod_ID)

                    ' Only issued-note items get an MD5 recorded.
                    GravarMD5(String.Format("CD_NOTA = {0} AND CD_ID = {1}", Cod_Lancamento, Cod_ID), "TBL_NOTAS_EMITIDAS_ITENS", "")

            End Select

            GravarMD5(String.Format("CD_MATERIAL = {0}", Cod_Material), "TBL_MATERIAIS", "")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            ' When an exception occurs, "Pronto." is never set, so the status bar keeps the
            ' "Aguarde" text.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Remove todos os dados a partir da tag '<InformacoesSobreArquivo>',
    ''' que podem atrapalhar durante a autenticação.
    ''' </summary>
    ''' <param name="nomeArquivo">Nome do arquivo.</param>
    Private Sub RemoverInformacoesMFD(nomeArquivo As String)
        Dim conteudoArquivo As String

        If File.Exists(nomeArquivo) Then

            ' Cria um objeto StreamReader apontando para o arquivo.
            ' ATENÇÃO: Usado dentro de um bloco Using para que isto não fique
            '          "preso" pela aplicação durante sua execução.
            ' Leitura do arquivo.
            Using leitorDoArquivo As New StreamReader(nomeArquivo)

                ' Carrega todo o conteúdo do arquivo e fecha o arquivo.
                conteudoArquivo = leitorDoArquivo.ReadToEnd()

                ' Remove todo o conteúdo a partir da tag '<InformacoesSobreArquivo>'.
                Dim posicaoTag As Integer = conteudoArquivo.IndexOf("<InformacoesSobreArquivo>")
                ' If the tag is absent, the file is rewritten unchanged.
                If posicaoTag >= 0 Then
                    conteudoArquivo = conteudoArquivo.Remove(posicaoTag)
                End If
            End Using

            ' Regrava o arquivo.
            Using gravadorDoArquivo As New StreamWriter(nomeArquivo)
                ' The writer opens only after the reader's Using block has closed the file, so
                ' overwriting does not clash with the read handle.
                gravadorDoArquivo.Write(conteudoArquivo)
            End Using
        End If
    End Sub

End Module
