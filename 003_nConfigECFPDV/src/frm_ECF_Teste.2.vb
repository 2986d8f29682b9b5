Option Explicit On

Partial Public Class frm_ECF_Teste
    Inherits System.Windows.Forms.Form

End Class
