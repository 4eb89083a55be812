' Stand-in for the CAD host's API, namespace Bricscad.ApplicationServices: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.ApplicationServices
    Public Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
        Public Shared ReadOnly Property MainWindow As Bricscad.Windows.Window
        Public Shared ReadOnly Property Version As Version
        Public Shared Function GetSystemVariable(name As String) As Object
            Throw New NotImplementedException()
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Throw New NotImplementedException()
        End Sub
        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Throw New NotImplementedException()
        End Function
        Public Shared ReadOnly Property Publisher As Bricscad.Publishing.Publisher
    End Class

    Public Class CommandEventArgs
        Inherits System.EventArgs
        Public ReadOnly Property GlobalCommandName As String
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Bricscad.EditorInput.Editor
        Public ReadOnly Property Name As String
        Public ReadOnly Property CommandInProgress As String
        Public ReadOnly Property TransactionManager As Teigha.DatabaseServices.TransactionManager
        Public ReadOnly Property AcadDocument As Object
        Public Function LockDocument() As DocumentLock
            Throw New NotImplementedException()
        End Function
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public Sub CloseAndDiscard()
            Throw New NotImplementedException()
        End Sub
        Public Sub CloseAndSave(fileName As String)
            Throw New NotImplementedException()
        End Sub
        Public Event CommandEnded As CommandEventHandler
        Public Event ImpliedSelectionChanged As EventHandler
    End Class

    Public Class DocumentCollection
        Implements System.Collections.IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
        Public ReadOnly Property MdiActiveDocument As Document
        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Throw New NotImplementedException()
        End Function
        Public Function Add(templateFileName As String) As Document
            Throw New NotImplementedException()
        End Function
        Public Function Open(fileName As String) As Document
            Throw New NotImplementedException()
        End Function
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits System.EventArgs
    End Class

    Public Class DocumentLock
        Implements System.IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
End Namespace
