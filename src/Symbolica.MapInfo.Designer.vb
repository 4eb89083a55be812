<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_XRefLayerColor
    Inherits System.Windows.Forms.Form

End Class
