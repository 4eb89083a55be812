' Stand-in for the CAD host's API, namespace Bricscad.Windows: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.Windows
    Public Enum DockSides
        None = 0
    End Enum

    Public Class Palette
        Public Property Name As String
    End Class

    Public Class PaletteSet
        Inherits Bricscad.Windows.Window
        Implements System.IDisposable
        Public Sub New(name As String, toolId As Guid)
        End Sub
        Public Function Add(name As String, control As System.Windows.Forms.Control) As Palette
            Throw New NotImplementedException()
        End Function
        Public Sub Activate(index As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Property Visible As Boolean
        Public Property Dock As DockSides
        Public Property DockEnabled As DockSides
        Default Public ReadOnly Property Item(index As Integer) As Palette
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public ReadOnly Property IsDisposed As Boolean
        Public Sub Close()
            Throw New NotImplementedException()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class Window
        Public Property Location As System.Drawing.Point
        Public Property Size As System.Drawing.Size
    End Class

End Namespace
