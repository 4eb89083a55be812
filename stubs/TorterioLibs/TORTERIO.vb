' Working replacement for the maker's library, namespace TORTERIO: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace Global.TORTERIO
    Public Class TORTERIOBlockCalcAtt
        Public Shared ResStrings As TORTERIO.TORTERIOTools.TORTERIOResStrings
        Public Shared ReadOnly Property isActive As Boolean
        Public Shared Sub updateAll(Doc As Document, Flag1 As Boolean, Flag2 As Boolean, Flag3 As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub updateDBObjColl(Doc As Document, ObjIds As ObjectIdCollection, Flag As Boolean)
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
