<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sendback
    Inherits System.Windows.Forms.Form

End Class
