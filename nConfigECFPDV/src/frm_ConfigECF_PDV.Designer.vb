<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_ConfigECF_PDV
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.menu = New System.Windows.Forms.MenuStrip()
        Me.mnu_Teste_ECF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programacao = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programa_Aliquota = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programa_Forma_Pagto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programa_Relatorio_Gerencial = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Programa_Totalizador_Nao_Fiscal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Autoriza_Credito = New System.Windows.Forms.ToolStripMenuItem()
        Me.lb_Log = New System.Windows.Forms.ListBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.menu.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'menu
        '
        Me.menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Teste_ECF, Me.mnu_Programacao, Me.mnu_Autoriza_Credito})
        Me.menu.Location = New System.Drawing.Point(0, 0)
        Me.menu.Name = "menu"
        Me.menu.Size = New System.Drawing.Size(584, 24)
        Me.menu.TabIndex = 0
        '
        'mnu_Teste_ECF
        '
        Me.mnu_Teste_ECF.Name = "mnu_Teste_ECF"
        Me.mnu_Teste_ECF.Text = "&Teste ECF"
        '
        'mnu_Programacao
        '
        Me.mnu_Programacao.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Programa_Aliquota, Me.mnu_Programa_Forma_Pagto, Me.mnu_Programa_Relatorio_Gerencial, Me.mnu_Programa_Totalizador_Nao_Fiscal})
        Me.mnu_Programacao.Name = "mnu_Programacao"
        Me.mnu_Programacao.Text = "&Programação"
        '
        'mnu_Programa_Aliquota
        '
        Me.mnu_Programa_Aliquota.Name = "mnu_Programa_Aliquota"
        Me.mnu_Programa_Aliquota.Text = "Alíquotas ICMS/ISS"
        '
        'mnu_Programa_Forma_Pagto
        '
        Me.mnu_Programa_Forma_Pagto.Name = "mnu_Programa_Forma_Pagto"
        Me.mnu_Programa_Forma_Pagto.Text = "Formas de Pagamento"
        '
        'mnu_Programa_Relatorio_Gerencial
        '
        Me.mnu_Programa_Relatorio_Gerencial.Name = "mnu_Programa_Relatorio_Gerencial"
        Me.mnu_Programa_Relatorio_Gerencial.Text = "Relatórios Gerenciais"
        '
        'mnu_Programa_Totalizador_Nao_Fiscal
        '
        Me.mnu_Programa_Totalizador_Nao_Fiscal.Name = "mnu_Programa_Totalizador_Nao_Fiscal"
        Me.mnu_Programa_Totalizador_Nao_Fiscal.Text = "Totalizadores Não Fiscais"
        '
        'mnu_Autoriza_Credito
        '
        Me.mnu_Autoriza_Credito.Name = "mnu_Autoriza_Credito"
        Me.mnu_Autoriza_Credito.Text = "&Autoriza Crédito"
        '
        'lb_Log
        '
        Me.lb_Log.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_Log.FormattingEnabled = True
        Me.lb_Log.Name = "lb_Log"
        Me.lb_Log.TabIndex = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.TabIndex = 2
        '
        'st_Status
        '
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Text = "Pronto."
        '
        'frm_ConfigECF_PDV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.Controls.Add(Me.lb_Log)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.menu)
        Me.MainMenuStrip = Me.menu
        Me.Name = "frm_ConfigECF_PDV"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração ECF PDV"
        Me.menu.ResumeLayout(False)
        Me.menu.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents menu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu_Teste_ECF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programacao As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programa_Aliquota As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programa_Forma_Pagto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programa_Relatorio_Gerencial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Programa_Totalizador_Nao_Fiscal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Autoriza_Credito As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lb_Log As System.Windows.Forms.ListBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Status As System.Windows.Forms.ToolStripStatusLabel

End Class
