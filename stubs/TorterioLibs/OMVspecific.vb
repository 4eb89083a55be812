' Generated skeleton, not a replacement of the maker's library: OMVspecific is the project's own
' gap, which another part of the work fills in src/.
Imports Teigha.DatabaseServices

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class OMVspecific
        Public Shared Function getSkAttributes(Tr As Transaction, Db As Database) As AttributeCollection
            Throw New NotImplementedException()
        End Function
        Public Shared Function getSkBlockRefID(Tr As Transaction, Db As Database) As ObjectId
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
