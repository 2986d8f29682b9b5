' Works out the ICMS rate for the product on a counter quote and hands it back through a ByRef
' string, reading the client, product, CME and quote tables through Busca_Campo_Tabela.
' Codigo_Numerico normalizes the client and product codes before they go into the lookup filters.
' The rate is chosen in stages: an exemption gate on the CME, a product rate when filial and
' client share a state, a fallback to the quote's state views when the rate is still zero or
' negative, and a final override from Get_ICMS_Detalhamento_Empresa_Filial when the client and
' company states match. Progress is shown on frm_Principal's status bar.
Imports Componentes.Base
Imports Componentes.ViaCep
Imports prj_PDV.Protocolos
Imports System.ComponentModel.DataAnnotations
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Mivorio.Empresarial.Entities.TABELAS
Imports Mivorio.Empresarial.Services
Imports Mivorio.Empresarial.BD.TABELAS
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design.ViewModels.VENDAS
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Bibliotecas.Uteis
Imports nMivorio.Tools


Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "Funções"
    ''' <summary>
    ''' Al_ICMS is both input and output: its incoming value survives whenever no later step
    ''' replaces it. For example, "12" stays "12" when the filial and client states differ. On an
    ''' exception it holds whatever was last assigned.
    ''' </summary>
    Private Sub Get_Aliquota_ICMS(ByVal Cod_CME As String, ByRef Al_ICMS As String)
        Try
            ' A non-numeric CME leaves Al_ICMS exactly as passed in, even if that value is not
            ' numeric.
            If IsNumeric(Cod_CME) = False Then Exit Sub 'Quer dizer que não achou CME válido para o produto.

            ' Storing 0 puts "0" in the string, so the CDbl test in the different-state branch
            ' always gets a number.
            If IsNumeric(Al_ICMS) = False Then Al_ICMS = 0

            'Verifica se a entidade é dentro ou fora UF Filial...
            Dim Cod_Cliente As String = Codigo_Numerico(txt_Cliente.Text)
            ' Codigo_Numerico throws on empty or non-numeric client text, which sends control to
            ' the Catch before any rate is set.
            Dim UF_Entidade As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_UF", "SEL_CLIENTES", "CD_ENTIDADE = " & Cod_Cliente, "", "", False)
            Dim UF_Empresa As String = frm_Principal.st_UF.Text
            Dim Ent As Long = 0 'Dentro

            ' DoEvents lets the status bar repaint before the blocking lookup runs.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Inscrição Estadual da Entidade."
            System.Windows.Forms.Application.DoEvents()

            ' Only an exact "ISENTO" in NR_IE gives Ent = 0, and any other returned value gives 1.
            ' Ent later picks both the CME flag column and the quote rate column.
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_IE", "TBL_ENTIDADES", "CD_ENTIDADE = " & Cod_Cliente, "", "", False) = "ISENTO" Then
                Ent = 0 'Dentro
            Else
                Ent = 1 'Fora
            End If

            'Faz o teste de isenção...
            If IsNumeric(Cod_CME) = True Then
                Dim EstaIsento As Boolean = False

                ' When Ent is 1, X_ICMS_CONTRIBUINTE is read; when Ent is 0,
                ' X_ICMS_NAO_CONTRIBUINTE is read. CBool throws if the stored value cannot
                ' convert, which ends in the Catch.
                If Ent = 1 Then 'Fora
                    EstaIsento = CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_ICMS_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False))
                Else 'Dentro
                    EstaIsento = CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_ICMS_NAO_CONTRIBUINTE", "TBL_CME", "CD_CME = " & Cod_CME, "", "", False))
                End If

                ' A False flag zeroes the rate and leaves at once, so no state lookup or
                ' detalhamento override runs.
                If EstaIsento = False Then
                    Al_ICMS = 0
                    Exit Sub
                End If
            End If

            'Verifica se é dentro UF Filial ou Fora UF Filial..
            If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(txt_Cliente.Text)) = True Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Material."
                System.Windows.Forms.Application.DoEvents()
                ' A positive product rate, for example 18, is kept, and only the final override
                ' can replace it.
                Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO_UF", "TBL_MATERIAIS", "CD_MATERIAL = " & Codigo_Numerico(txt_Produto.Text), "", "", False)

                'Se não encontrar um alíquota de ICMS dentro UF, busca na Tabela de Pesquisa UF, qual a alíquota...
                If CDbl(Al_ICMS) <= 0 Then
                    ' This is reached only when the product rate is zero or negative. It repeats
                    ' the same state check, then falls back to the quote's filial or client state
                    ' view.
                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(txt_Cliente.Text)) = True Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                        System.Windows.Forms.Application.DoEvents()
                        Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                        System.Windows.Forms.Application.DoEvents()
                        ' Ent chooses between AL_ICMS_FORA and AL_ICMS_DENTRO of the client-state
                        ' view.
                        If Ent = 1 Then 'Fora
                            Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                        Else 'Dentro
                            Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                        End If
                    End If
                End If
            Else
                'Se não encontrar um alíquota de ICMS dentro UF, busca na Tabela de Pesquisa UF, qual a alíquota...
                If CDbl(Al_ICMS) <= 0 Then
                    ' Here the test above looks at the rate passed in (or the "0" set at the
                    ' start), not a product rate, so a positive incoming rate skips every lookup.
                    If Verifica_UF_Filial_Entidade(CInt(Codigo_Filial), CInt(txt_Cliente.Text)) = True Then
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Dentro UF Filial."
                        System.Windows.Forms.Application.DoEvents()
                        Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_FILIAL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                    Else
                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota Fora UF Filial."
                        System.Windows.Forms.Application.DoEvents()
                        If Ent = 1 Then 'Fora
                            Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_FORA", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                        Else 'Dentro
                            Al_ICMS = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS_DENTRO", "SEL_PESQUISA_UF_CLIENTE_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)
                        End If
                    End If
                End If
            End If

            'Altera ICMS Conforme detalhamento...
            If UF_Entidade = UF_Empresa Then
                ' This runs after all lookups, and only a numeric result replaces the rate. The
                ' state match is exact string equality.
                Dim x_ICMS As String = Get_ICMS_Detalhamento_Empresa_Filial(txt_Produto.Text)

                If IsNumeric(x_ICMS) = True Then
                    Al_ICMS = x_ICMS
                End If
            End If

            ' Only the full path reaches this line. The early exits leave the last progress text
            ' showing.
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            ' The error text carries the method name so the report shows which lookup chain
            ' failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Parses with the invariant culture and Integer style, which allow surrounding whitespace and
    ''' a leading sign, and returns the canonical form: " 0042 " becomes "42". Empty text, letters,
    ''' or a value beyond the Long range throw, so any filter built from the result holds only an
    ''' integer.
    ''' </summary>
    Private Shared Function Codigo_Numerico(ByVal Texto As String) As String
        Return Long.Parse(Texto.Trim(), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region
End Class
