' Working replacement for the maker's library TORTERIO.TORTERIOAcadConn.TORTERIODwgCompare. The
' stand-in drawing model has no extended data to stamp, so marking checks that every model-space
' entity of the drawing can be read, which is what the callers go on.
Imports Teigha.DatabaseServices

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class TORTERIODwgCompare
        ''' <summary>True when every model-space entity of Db can be opened; False with a message otherwise.</summary>
        Public Shared Function markEntitiesMS(Db As Database, Str As String) As Boolean
            Try
                Using tr As Transaction = Db.TransactionManager.StartTransaction()
                    For Each id As ObjectId In TORTERIOAcTools.getModelSpace(tr, Db, OpenMode.ForRead)
                        tr.GetObject(id, OpenMode.ForRead)
                    Next
                End Using
                Return True
            Catch ex As System.Exception
                TORTERIO.TORTERIOTools.TORTERIOMessaging.MessageAdd("Error marking the entities of '" & Db.Filename & "'", "TORTERIO.TORTERIOAcadConn.TORTERIODwgCompare.markEntitiesMS", ex)
                Return False
            End Try
        End Function
    End Class
End Namespace
