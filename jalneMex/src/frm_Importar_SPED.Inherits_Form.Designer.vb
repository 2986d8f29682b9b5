Partial Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

End Class
