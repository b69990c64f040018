Partial Class sendback
    Inherits System.Windows.Forms.Form

End Class
