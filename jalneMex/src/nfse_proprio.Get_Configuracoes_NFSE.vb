' Reads the NFS-e settings for the current branch and company into variables assigned here,
' normalizes them, and separately returns the configured NFS-e environment. Both methods query
' CnBanco through a client-side ADODB recordset filtered by Codigo_Filial and Codigo_Empresa.
' Before querying, each method writes progress to st_Status and calls Application.DoEvents so the
' label repaints before the query blocks. Errors in either method go to Trata_Erros and are not
' rethrown.
Imports jalneMex.Variaveis
Imports jalneMex.Procedures

Partial Public Class nfse_proprio



    ''' <summary>
    ''' CnBanco must be open and Codigo_Filial and Codigo_Empresa set before calling, since both
    ''' codes are concatenated straight into the WHERE clause; on an error, the variables keep
    ''' whatever was assigned before it.
    ''' </summary>
    Sub Get_Configuracoes_NFSE()

        Dim Qr_Busca_Cfg_NFSE As ADODB.Recordset = Nothing

        Try

            st_Status.Text = "Aguarde... Consultando Configurações NFS-e."
            Application.DoEvents()

            Dim Ds_Sql As String

            Qr_Busca_Cfg_NFSE = New ADODB.Recordset
            Qr_Busca_Cfg_NFSE.ActiveConnection = CnBanco
            ' 3 is adUseClient; a client-side cursor makes RecordCount report the real row count,
            ' which the test below depends on.
            Qr_Busca_Cfg_NFSE.CursorLocation = 3

            Ds_Sql = "SELECT NR_CPFCNPJ, DS_SENHA, DS_CODIGO_NFSE, NR_INSCMUNICIPAL_FILIAL, DS_CIDADE_FILIAL, DS_UF_FILIAL, " & _
                     "DS_CHAVE_NFSE, DS_URL_NFSE " & _
                     "FROM DBO.SEL_NFSE_CONFIGURACOES " & _
                     "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            Qr_Busca_Cfg_NFSE.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            Ds_Sql = String.Empty

            ' Only the current, first row is read; any further rows for the same branch and
            ' company are ignored.
            If Qr_Busca_Cfg_NFSE.RecordCount > 0 Then

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("NR_CPFCNPJ").Value) Then
                    Nr_CPF_Responsavel = Qr_Busca_Cfg_NFSE.Fields("NR_CPFCNPJ").Value
                Else
                    Nr_CPF_Responsavel = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("DS_SENHA").Value) Then
                    Ds_Senha_NFSE = Qr_Busca_Cfg_NFSE.Fields("DS_SENHA").Value
                Else
                    Ds_Senha_NFSE = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("DS_CODIGO_NFSE").Value) Then
                    Ds_Codigo_Cidade_NFSE = Qr_Busca_Cfg_NFSE.Fields("DS_CODIGO_NFSE").Value
                Else
                    Ds_Codigo_Cidade_NFSE = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("NR_INSCMUNICIPAL_FILIAL").Value) Then
                    Nr_IM_Filial = Qr_Busca_Cfg_NFSE.Fields("NR_INSCMUNICIPAL_FILIAL").Value
                Else
                    Nr_IM_Filial = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("DS_CIDADE_FILIAL").Value) Then
                    Ds_Cidade_NFSE = Qr_Busca_Cfg_NFSE.Fields("DS_CIDADE_FILIAL").Value
                Else
                    Ds_Cidade_NFSE = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("DS_UF_FILIAL").Value) Then
                    Ds_UF_NFSE = Qr_Busca_Cfg_NFSE.Fields("DS_UF_FILIAL").Value
                Else
                    Ds_UF_NFSE = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("DS_CHAVE_NFSE").Value) Then
                    Ds_Chave_Acesso_NFSE = Qr_Busca_Cfg_NFSE.Fields("DS_CHAVE_NFSE").Value
                Else
                    Ds_Chave_Acesso_NFSE = ""
                End If

                If Not IsDBNull(Qr_Busca_Cfg_NFSE.Fields("DS_URL_NFSE").Value) Then
                    Ds_URL_NFSE = Qr_Busca_Cfg_NFSE.Fields("DS_URL_NFSE").Value
                Else
                    Ds_URL_NFSE = ""
                End If

            Else
                ' With no configuration row every value is blank, so the cleanup below still runs
                ' and the CPF/CNPJ falls back to the placeholder.
                Nr_CPF_Responsavel = ""
                Ds_Senha_NFSE = ""
                Ds_Codigo_Cidade_NFSE = ""
                Nr_IM_Filial = ""
                Ds_Cidade_NFSE = ""
                Ds_UF_NFSE = ""
                Ds_Chave_Acesso_NFSE = ""
                Ds_URL_NFSE = ""
            End If

            ' City and state are trimmed, passed through TirarAcento, stripped of all spaces and
            ' lowercased, so an unaccented " Porto Alegre " ends as "portoalegre".
            Ds_Cidade_NFSE = Trim(Ds_Cidade_NFSE)
            Ds_Cidade_NFSE = TirarAcento(Ds_Cidade_NFSE)
            Ds_Cidade_NFSE = Replace(Ds_Cidade_NFSE, " ", "")

            Ds_UF_NFSE = Trim(Ds_UF_NFSE)
            Ds_UF_NFSE = TirarAcento(Ds_UF_NFSE)
            Ds_UF_NFSE = Replace(Ds_UF_NFSE, " ", "")
            Ds_UF_NFSE = If(Ds_UF_NFSE, "").ToLower

            Ds_Cidade_NFSE = If(Ds_Cidade_NFSE, "").ToLower

            ' Dots, dashes and slashes are removed, so "4.314-902" becomes "4314902"; anything
            ' still non-numeric, including an empty code, is replaced by 0.
            Ds_Codigo_Cidade_NFSE = Trim(Ds_Codigo_Cidade_NFSE)
            Ds_Codigo_Cidade_NFSE = Replace(Ds_Codigo_Cidade_NFSE, ".", "")
            Ds_Codigo_Cidade_NFSE = Replace(Ds_Codigo_Cidade_NFSE, "-", "")
            Ds_Codigo_Cidade_NFSE = Replace(Ds_Codigo_Cidade_NFSE, "/", "")

            If Not IsNumeric(Ds_Codigo_Cidade_NFSE) Then
                Ds_Codigo_Cidade_NFSE = 0
            End If

            ' The same punctuation stripping turns "123.456.789-09" into "12345678909"; an empty
            ' result gets the placeholder "99999999999".
            Nr_CPF_Responsavel = Trim(Nr_CPF_Responsavel)
            Nr_CPF_Responsavel = Replace(Nr_CPF_Responsavel, ".", "")
            Nr_CPF_Responsavel = Replace(Nr_CPF_Responsavel, "-", "")
            Nr_CPF_Responsavel = Replace(Nr_CPF_Responsavel, "/", "")

            If Trim(Nr_CPF_Responsavel) = "" Then
                Nr_CPF_Responsavel = "99999999999"
            End If

            Qr_Busca_Cfg_NFSE.Close()
            ' Clearing the reference makes the Finally block skip a second Close on the normal
            ' path, so Finally closes the recordset only when an exception left it open.
            Qr_Busca_Cfg_NFSE = Nothing

            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' On failure st_Status keeps the waiting message, because "Pronto." is set only on
            ' success.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If Qr_Busca_Cfg_NFSE IsNot Nothing AndAlso (Qr_Busca_Cfg_NFSE.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                Qr_Busca_Cfg_NFSE.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns NR_AMBIENTE from the first matching row of the TBL_NFSE_CONFIGURACOES table, not the
    ''' view read above, as a String, and leaves st_Status at its waiting text.
    ''' </summary>
    Function Ambiente_NFSE() As String

        Try

            st_Status.Text = "Aguarde... Consultando Ambiente NFS-e."
            Application.DoEvents()

            Dim Qr_Busca_Cfg_NFSE As New ADODB.Recordset : Dim Ds_Sql As String = ""

            Qr_Busca_Cfg_NFSE.ActiveConnection = CnBanco
            Qr_Busca_Cfg_NFSE.CursorLocation = 3

            Ds_Sql = "SELECT NR_AMBIENTE FROM DBO.TBL_NFSE_CONFIGURACOES " & _
                     "WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            Qr_Busca_Cfg_NFSE.Open(Ds_Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            Ds_Sql = String.Empty

            ' With no row the user is warned, the message names homologation, and "2" is returned.
            If Qr_Busca_Cfg_NFSE.RecordCount <= 0 Then

                Qr_Busca_Cfg_NFSE.Close()
                MsgBox("Ambiente NFSE não está Configurado para a Filial Atual." & vbCr &
                       "[ AMBIENTE DE HOMOLOGAÇÃO ]", vbCritical + vbOKOnly, My.Application.Info.Title)
                Ambiente_NFSE = "2" : Exit Function

            Else
                ' A NULL NR_AMBIENTE cannot convert to String and throws; the Catch then runs and
                ' the function returns Nothing, as it does for any other error here.
                Ambiente_NFSE = Qr_Busca_Cfg_NFSE.Fields("NR_AMBIENTE").Value
                Qr_Busca_Cfg_NFSE.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

End Class
