<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Relatorio_Padrao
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
        Me.bar_Menu = New System.Windows.Forms.ToolStrip()
        Me.btn_Grupo = New System.Windows.Forms.ToolStripButton()
        Me.Viewer = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.bar_Menu.SuspendLayout()
        Me.SuspendLayout()
        '
        'bar_Menu
        '
        Me.bar_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn_Grupo})
        Me.bar_Menu.Name = "bar_Menu"
        Me.bar_Menu.TabIndex = 0
        '
        'btn_Grupo
        '
        Me.btn_Grupo.CheckOnClick = True
        Me.btn_Grupo.Name = "btn_Grupo"
        Me.btn_Grupo.Text = "Grupos"
        '
        'Viewer
        '
        Me.Viewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Viewer.Name = "Viewer"
        Me.Viewer.TabIndex = 1
        '
        'frm_Relatorio_Padrao
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.Viewer)
        Me.Controls.Add(Me.bar_Menu)
        Me.KeyPreview = True
        Me.Name = "frm_Relatorio_Padrao"
        Me.Text = "Impressão"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents bar_Menu As System.Windows.Forms.ToolStrip
    Friend WithEvents btn_Grupo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Viewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class
