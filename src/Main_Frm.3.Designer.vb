Partial Class Main_Frm
    Inherits System.Windows.Forms.Form

End Class
