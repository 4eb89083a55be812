' Stand-in for the CAD host's API, namespace Teigha.Colors: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Teigha.Colors
    Public Class Color
        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Throw New NotImplementedException()
        End Function
        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            Throw New NotImplementedException()
        End Function
        Public ReadOnly Property ColorValue As System.Drawing.Color
    End Class

    Public Enum ColorMethod
        ByAci = 195
    End Enum

End Namespace
