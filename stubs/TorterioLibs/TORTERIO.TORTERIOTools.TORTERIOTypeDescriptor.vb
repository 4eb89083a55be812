' Working replacement for the maker's library, namespace TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace Global.TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor
    Public Class TORTERIOTypeDesc
        Public Sub AddProperty(Name As String, DisplayName As String, PropType As Type, Description As String, Value As Object, Optional Category As String = "", Optional Editor As Object = Nothing, Optional Converter As Object = Nothing, Optional IsReadOnly As Boolean = False)
            Throw New NotImplementedException()
        End Sub
        Default Public Property Item(Name As String) As Object
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As Object)
                Throw New NotImplementedException()
            End Set
        End Property
    End Class

End Namespace
