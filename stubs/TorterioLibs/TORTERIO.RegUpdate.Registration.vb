' Stand-in for the maker's licence server (TORTERIO.RegUpdate.Registration). It always refuses:
' no product, key, date or setting makes it pass.
Namespace Global.TORTERIO.RegUpdate.Registration
    Public Class Registration
        Public Shared Function TORTERIO_isregistered(Product As String, ProductCode As String, MajorVersion As String, BuildDate As String, Flag1 As Boolean, Flag2 As Boolean, Str As String, Flag3 As Boolean) As Boolean
            Return False
        End Function
    End Class
End Namespace
