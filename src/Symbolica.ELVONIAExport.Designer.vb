<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_SymbolicaELVONIAExport
    Inherits System.Windows.Forms.UserControl

End Class
