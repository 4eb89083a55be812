' Stand-in for the CAD host's API, namespace Teigha.GraphicsInterface: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Teigha.GraphicsInterface
    Public Structure FontDescriptor
        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
        End Sub
        Public ReadOnly Property TypeFace As String
        Public ReadOnly Property Italic As Boolean
    End Structure

End Namespace
