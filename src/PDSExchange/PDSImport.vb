' PLACEHOLDER (issue 12 replaces it)
Namespace PDSExchange
    Public Class PDSImport
        Public Shared SymbolDirectory As String
        Public Shared Function Import(ConfigFile As String, TemplateFile As String, SourceDb As Teigha.DatabaseServices.Database, DestDir As String, ImportType As String, EraseDimensions As Boolean, ByRef LayoutName As String) As String
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
