' PLACEHOLDER (issue 11 replaces it)
Public Class F_HeizKreise
    Inherits System.Windows.Forms.Form
    Public Property LtgNr As String
    Public ReadOnly Property XlsGridData As DataGridViewSelectedRowCollection
    Public Sub setLocation(Win As Bricscad.Windows.Window)
    End Sub
End Class
