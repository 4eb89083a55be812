' Stand-in for the CAD host's API, namespace Teigha.Runtime: only the members the plug-in calls.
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
            Get
                Return If(IsDisposed, IntPtr.Zero, New IntPtr(1))
            End Get
        End Property
        Public ReadOnly Property IsDisposed As Boolean
        Public Sub Dispose() Implements IDisposable.Dispose
            If IsDisposed Then Return
            DeleteUnmanagedObject()
            _IsDisposed = True
        End Sub
        Protected Overridable Sub DeleteUnmanagedObject()
        End Sub
    End Class

    Public Class Exception
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>Run-time class of a drawing object; DxfName is its DXF type ("TEXT", "INSERT", ...).</summary>
    Public Class RXClass
        Inherits Teigha.Runtime.RXObject
        Friend Sub New(dxfName As String)
            Me.DxfName = dxfName
        End Sub
        Public ReadOnly Property DxfName As String
    End Class

    Public Class RXObject
        Inherits Teigha.Runtime.DisposableWrapper
        ''' <summary>Copies the other object's data into this one (the drawing objects override it).</summary>
        Public Overridable Sub CopyFrom(other As RXObject)
            Throw New Teigha.Runtime.Exception("eNotApplicable")
        End Sub
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
