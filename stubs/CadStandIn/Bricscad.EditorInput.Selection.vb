' Stand-in for the CAD host's API: selection sets, selection filters (Bricscad.EditorInput) and
' their typed values (Teigha.DatabaseServices.TypedValue), and the editor's entity and selection prompts.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports CommandLine = CadStandIn.CommandLine
Namespace Global.Bricscad.EditorInput
    Public MustInherit Class SelectionSet
        Implements System.Collections.IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetObjectIds.GetEnumerator
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return GetObjectIds.Length
            End Get
        End Property
        Public MustOverride Function GetObjectIds() As ObjectId()

        Public Shared Function FromObjectIds(ids As ObjectId()) As SelectionSet
            Return New IdSelectionSet(ids)
        End Function

        Private Class IdSelectionSet
            Inherits SelectionSet
            Private ReadOnly pIds As ObjectId()
            Public Sub New(ids As ObjectId())
                pIds = ids
            End Sub
            Public Overrides Function GetObjectIds() As ObjectId()
                Return CType(pIds.Clone, ObjectId())
            End Function
        End Class
    End Class
End Namespace
