' PLACEHOLDER (issue 8 replaces it)
Public Class F_DbConnectSettings
    Inherits System.Windows.Forms.Form
    Friend WithEvents COMB_ConnectionType As New ComboBox
    Friend WithEvents TXT_ConnectionString As New TextBox
    Friend WithEvents TXT_QueryStr As New TextBox
End Class
