' Stand-in for the CAD host's API, namespace Teigha.Runtime: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Teigha.Runtime
    Public Enum CommandFlags
        UsePickSet = 2
        Session = 2097152
        Interruptible = 4194304
        NoBlockEditor = 33554432
    End Enum

    Public Class CommandMethodAttribute
        Inherits System.Attribute
        Public Sub New(globalName As String)
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
        End Sub
    End Class

    Public MustInherit Class DisposableWrapper
        Implements System.IDisposable
        Public ReadOnly Property UnmanagedObject As IntPtr
        Public ReadOnly Property IsDisposed As Boolean
        Public Sub Dispose() Implements IDisposable.Dispose
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class Exception
        Inherits System.Exception
        Public Sub New(message As String)
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Class RXClass
        Inherits Teigha.Runtime.RXObject
        Public ReadOnly Property DxfName As String
    End Class

    Public Class RXObject
        Inherits Teigha.Runtime.DisposableWrapper
        Public Overridable Sub CopyFrom(other As RXObject)
            Throw New NotImplementedException()
        End Sub
        Public Overridable Function Clone() As Object
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
