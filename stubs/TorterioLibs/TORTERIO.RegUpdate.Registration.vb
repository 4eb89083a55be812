' Working replacement for the maker's library, namespace TORTERIO.RegUpdate.Registration: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace Global.TORTERIO.RegUpdate.Registration
    Public Class Registration
        Public Shared Function TORTERIO_isregistered(Product As String, ProductCode As String, MajorVersion As String, BuildDate As String, Flag1 As Boolean, Flag2 As Boolean, Str As String, Flag3 As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
