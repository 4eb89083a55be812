' Stand-in for the CAD host's API, namespace Bricscad.EditorInput: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.EditorInput
    Public Class Editor
        Public ReadOnly Property IsQuiescent As Boolean
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Throw New NotImplementedException()
        End Function
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Throw New NotImplementedException()
        End Function
        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Throw New NotImplementedException()
        End Function
        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            Throw New NotImplementedException()
        End Sub
        Public Sub Regen()
            Throw New NotImplementedException()
        End Sub
        Public Sub SwitchToModelSpace()
            Throw New NotImplementedException()
        End Sub
        Public Sub SetCurrentView(value As ViewTableRecord)
            Throw New NotImplementedException()
        End Sub
        Public Event EnteringQuiescentState As EventHandler
    End Class

    Public Class KeywordCollection
        Public Sub Add(globalName As String)
            Throw New NotImplementedException()
        End Sub
        Public Property [Default] As String
    End Class

    Public Class PromptDoubleOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
        End Sub
        Public Property AllowNegative As Boolean
        Public Property AllowZero As Boolean
        Public Property DefaultValue As Double
    End Class

    Public Class PromptDoubleResult
        Inherits Bricscad.EditorInput.PromptResult
        Public ReadOnly Property Value As Double
    End Class

    Public Class PromptKeywordOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
        End Sub
        Public Property AllowArbitraryInput As Boolean
        Public Property AllowNone As Boolean
    End Class

    Public MustInherit Class PromptOptions
        Public Property AppendKeywordsToMessage As Boolean
        Public ReadOnly Property Keywords As KeywordCollection
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
    End Class

    Public Enum PromptStatus
        OK = 5100
        Keyword = -5005
    End Enum

    Public Class PromptStringOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
        End Sub
        Public Property AllowSpaces As Boolean
    End Class

    Public MustInherit Class SelectionSet
        Implements System.Collections.IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
        Public ReadOnly Property Count As Integer
        Public MustOverride Function GetObjectIds() As ObjectId()
    End Class

End Namespace
