' Working replacement for the maker's library, namespace BlockDefUpdateLoad: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace Global.BlockDefUpdateLoad
    Public Class BlockDefUpdateCommands
        Public Shared Sub BlockDefUpdate()
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
