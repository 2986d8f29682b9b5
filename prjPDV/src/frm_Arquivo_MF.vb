Imports System.IO
Imports Pririro.Fiscal
Imports Pririro
''' <summary>
''' Dialog that generates the fiscal-memory ("MF") file when confirmed.
''' </summary>
Public Class frm_Arquivo_MF

#Region "Atributos"

    Private ImpressoraECF As ECF.ImpressoraFiscal

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Botao para confirmar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_Confirmar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Confirmar.Click

        ' Only PririroException is caught here, so database or folder errors reach the caller.
        Try

            ' The PafEcf folder under the application directory is created before the file is
            ' generated. Nothing is created if it already exists.
            If Not Directory.Exists((My.Application.Info.DirectoryPath & "\PafEcf")) Then
                Directory.CreateDirectory((My.Application.Info.DirectoryPath & "\PafEcf"))
            End If

            frm_Chamou = "frm_Arquivo_MF"
            Dim dt_Fim_MF As Date
            Dim dt_Inicio_MF As Date? = buscarDataUltimaReducao()
            If dt_Inicio_MF Is Nothing Then Exit Sub
            dt_Fim_MF = retornarValorConsulta(Of DateTime)("SELECT TOP 1 DT_CUPOM_FISCAL FROM TBL_PDV ORDER BY DT_CUPOM_FISCAL ASC", , False)

            ' dt_Fim_MF holds the earliest receipt date and goes first; dt_Inicio_MF holds the
            ' latest daily closing and goes second. The "/" in "dd/MM/yyyy" is the current
            ' culture's date separator, not a fixed slash.
            Arquivo_MFD("MF", True, False, False, False, dt_Fim_MF.ToString("dd/MM/yyyy"), dt_Inicio_MF.Value.ToString("dd/MM/yyyy"))
            frm_Principal.lbl_Produto.Text = "Pronto."
            Exit Sub

        Catch eBem As PririroException

            Trata_Erros(eBem.Message &
                        vbNewLine & "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Buscar data da última redução
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function buscarDataUltimaReducao() As DateTime?
        Try

            ' Single quotes in the serial number are doubled so it stays inside the SQL string
            ' literal.
            Dim idImpressora As Integer = Busca_Campo_Tabela(Me.Name, Me.Name, "CD_IMPRESSORA", "DBO.TBL_PDV_IMPRESSORAS", "NR_SERIE = '" & Replace(Nr_Fabricacao, "'", "''") & "'", "", "", False)
            ' Takes the most recent daily closing for this printer only. If an error is handled
            ' below, the function returns Nothing.
            Return retornarValorConsulta(Of DateTime)($"SELECT TOP 1 DT_MOVIMENTO FROM TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = {idImpressora} ORDER BY DT_MOVIMENTO DESC", ,
                   False)

        Catch ex As Exception
            Trata_Erros(ex.Message &
                        vbNewLine & "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name)
        End Try
    End Function

    ''' <summary>
    ''' tecla enter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frm_Arquivo_MF_KeyPress(ByVal sender As System.Object,
                                        ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            Enter_Tab(Me, e)

        Catch ex As Exception

            Trata_Erros(ex.Message &
                        vbNewLine & "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' construtor da impressora
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frm_Arquivo_MF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ImpressoraECF = ECF.ImpressoraFiscal.Construir

        Catch ex As Exception

            Trata_Erros(ex.Message &
                        vbNewLine & "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod().Name,
                        Me.Name)

        End Try

    End Sub

    ''' <summary>
    ''' Botão para cancelar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        'Fecha o Formulário
        Me.Dispose()
    End Sub

#End Region

End Class
