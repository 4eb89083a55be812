' Stand-in for the CAD host's API, namespace Bricscad.EditorInput: the editor of a document, whose
' prompts read their answers from the host's command line (CadStandIn.CommandLine), one line each.
' Bricscad.EditorInput.Selection.vb holds the entity and selection prompts.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports CommandLine = CadStandIn.CommandLine
Namespace Global.Bricscad.EditorInput
    Partial Public Class Editor
        Private ReadOnly pImplied As New List(Of ObjectId)

        Friend Sub New(document As Document)
            Me.Document = document
        End Sub

        Public ReadOnly Property Document As Document

        ''' <summary>True only while no command runs.</summary>
        Public ReadOnly Property IsQuiescent As Boolean
            Get
                Return CommandLine.Running = ""
            End Get
        End Property

        Public Sub WriteMessage(message As String)
            CommandLine.Write(message)
        End Sub

        ''' <summary>
        ''' Reads answers until one is accepted: parse gives the result for a line or Nothing to ask
        ''' again. Keywords of the options are matched first; an empty line gives the default or None.
        ''' </summary>
        Private Function Prompt(Of T As PromptResult)(options As PromptOptions, make As Func(Of PromptStatus, String, T), parse As Func(Of String, T)) As T
            Do
                Dim line = CommandLine.ReadLine(options.FullMessage)
                If line Is Nothing Then Return make(PromptStatus.Cancel, Nothing)
                If line = "" AndAlso options.HasDefault Then line = options.DefaultText
                If line = "" AndAlso options.AllowNone Then Return make(PromptStatus.None, "")
                Dim kw = If(line = "", Nothing, options.Keywords.Match(line))
                If kw IsNot Nothing Then Return make(PromptStatus.Keyword, kw)
                Dim result = If(line = "", Nothing, parse(line))
                If result IsNot Nothing Then Return result
                CommandLine.Write(options.RejectText & vbLf)
            Loop
        End Function

        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line = CommandLine.ReadLine(options.FullMessage)
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, Nothing)
            If line = "" AndAlso options.UseDefaultValue Then line = options.DefaultValue
            If Not options.AllowSpaces AndAlso line.Contains(" ") Then line = line.Substring(0, line.IndexOf(" "c))
            Return New PromptResult(PromptStatus.OK, line)
        End Function

        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Return Prompt(options, Function(s, t) New PromptResult(If(s = PromptStatus.Keyword, PromptStatus.OK, s), t),
                          Function(line) If(options.AllowArbitraryInput, New PromptResult(PromptStatus.OK, line), Nothing))
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Return Prompt(options, Function(s, t) New PromptDoubleResult(s, t, 0),
                          Function(line)
                              Dim v As Double
                              If Not Double.TryParse(line, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) OrElse
                                 (v = 0 AndAlso Not options.AllowZero) OrElse (v < 0 AndAlso Not options.AllowNegative) Then Return Nothing
                              Return New PromptDoubleResult(PromptStatus.OK, line, v)
                          End Function)
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Return Prompt(options, Function(s, t) New PromptIntegerResult(s, t, 0),
                          Function(line)
                              Dim v As Integer
                              If Not Integer.TryParse(line, v) OrElse (v = 0 AndAlso Not options.AllowZero) OrElse (v < 0 AndAlso Not options.AllowNegative) Then Return Nothing
                              Return New PromptIntegerResult(PromptStatus.OK, line, v)
                          End Function)
        End Function

        ''' <summary>A point is typed "x,y" or "x,y,z".</summary>
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Return Prompt(options, Function(s, t) New PromptPointResult(s, t, Point3d.Origin),
                          Function(line)
                              Dim p As Point3d
                              Return If(ParsePoint(line, p), New PromptPointResult(PromptStatus.OK, line, p), Nothing)
                          End Function)
        End Function

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function

        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            ' Same as GetPoint in this stub. The host drags a rectangle from the base point while
            ' the corner is picked; here no rectangle is drawn and the base point plays no part.
            Return GetPoint(options)
        End Function

        Public Function GetCorner(message As String, basePoint As Point3d) As PromptPointResult
            Return GetPoint(New PromptCornerOptions(message, basePoint))
        End Function

        Friend Shared Function ParsePoint(text As String, ByRef p As Point3d) As Boolean
            Dim parts = text.Split(","c)
            Dim v(2) As Double
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            pImplied.Clear()
            If selectedObjects IsNot Nothing Then pImplied.AddRange(selectedObjects)
            Document.OnImpliedSelectionChanged()
        End Sub

        Public Sub Regen()
            ' Only prints the message; the host's Regen also redraws the drawing's display, which
            ' nothing here does.
            CommandLine.Write("Regenerating model." & vbLf)
        End Sub

        ''' <summary>
        ''' Empty here, so nothing changes; the host's editor makes model space current, as its
        ''' MSPACE command does.
        ''' </summary>
        Public Sub SwitchToModelSpace()
        End Sub

        ''' <summary>
        ''' Empty here, so the view record is ignored; the host makes it the view of the current
        ''' viewport.
        ''' </summary>
        Public Sub SetCurrentView(value As ViewTableRecord)
        End Sub

        Friend Sub OnEnteringQuiescentState()
            RaiseEvent EnteringQuiescentState(Me, EventArgs.Empty)
        End Sub

        Public Event EnteringQuiescentState As EventHandler
    End Class

    Public Class KeywordCollection
        Private ReadOnly pNames As New List(Of String)

        Public Sub Add(globalName As String)
            pNames.Add(globalName)
        End Sub

        Public Property [Default] As String

        Public ReadOnly Property Count As Integer
            Get
                Return pNames.Count
            End Get
        End Property

        ''' <summary>The keyword typed in full or by a unique beginning, case-insensitive; Nothing otherwise.</summary>
        Friend Function Match(text As String) As String
            Dim exact = pNames.FirstOrDefault(Function(k) String.Equals(k, text, StringComparison.OrdinalIgnoreCase))
            If exact IsNot Nothing Then Return exact
            Dim starts = pNames.Where(Function(k) k.StartsWith(text, StringComparison.OrdinalIgnoreCase)).ToList
            Return If(starts.Count = 1, starts(0), Nothing)
        End Function

        Public Overrides Function ToString() As String
            Return String.Join("/", pNames)
        End Function
    End Class

    Public MustInherit Class PromptNumericalOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNegative As Boolean = True
        Public Property AllowZero As Boolean = True
        Public Property UseDefaultValue As Boolean
        Friend Overrides ReadOnly Property HasDefault As Boolean
            Get
                Return UseDefaultValue
            End Get
        End Property
        Friend Overrides ReadOnly Property RejectText As String
            Get
                Return "Requires a number" & If(AllowZero, "", ", not zero") & If(AllowNegative, "", ", not negative") & "."
            End Get
        End Property
    End Class

    Public Class PromptDoubleOptions
        Inherits Bricscad.EditorInput.PromptNumericalOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property DefaultValue As Double
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return DefaultValue.ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property
    End Class

    Public Class PromptIntegerOptions
        Inherits Bricscad.EditorInput.PromptNumericalOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property DefaultValue As Integer
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return DefaultValue.ToString
            End Get
        End Property
    End Class

    Public Class PromptDoubleResult
        Inherits Bricscad.EditorInput.PromptResult
        Friend Sub New(status As PromptStatus, text As String, value As Double)
            MyBase.New(status, text)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Double
    End Class

    Public Class PromptIntegerResult
        Inherits Bricscad.EditorInput.PromptResult
        Friend Sub New(status As PromptStatus, text As String, value As Integer)
            MyBase.New(status, text)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Integer
    End Class

    Public Class PromptKeywordOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>globalKeywords: the keywords separated by spaces.</summary>
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords)
            For Each k In globalKeywords.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Keywords.Add(k)
            Next
        End Sub
        Public Property AllowArbitraryInput As Boolean
        Friend Overrides ReadOnly Property HasDefault As Boolean
            Get
                Return Not String.IsNullOrEmpty(Keywords.Default)
            End Get
        End Property
        Friend Overrides ReadOnly Property DefaultText As String
            Get
                Return Keywords.Default
            End Get
        End Property
        Friend Overrides ReadOnly Property RejectText As String
            Get
                Return "Invalid option keyword."
            End Get
        End Property
    End Class

    Public MustInherit Class PromptOptions
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        Public Property Message As String
        Public Property AllowNone As Boolean
        Public Property AppendKeywordsToMessage As Boolean
        Public ReadOnly Property Keywords As New KeywordCollection

        Friend ReadOnly Property FullMessage As String
            Get
                Dim text = Message
                If AppendKeywordsToMessage AndAlso Keywords.Count > 0 Then text &= " [" & Keywords.ToString & "]"
                If HasDefault Then text &= " <" & DefaultText & ">"
                Return text & If(text.TrimEnd.EndsWith(":"), "", ": ")
            End Get
        End Property
        Friend Overridable ReadOnly Property HasDefault As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Overridable ReadOnly Property DefaultText As String
            Get
                Return ""
            End Get
        End Property
        Friend Overridable ReadOnly Property RejectText As String
            Get
                Return "Invalid input."
            End Get
        End Property
    End Class

    Public Class PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String)
            Me.Status = status
            Me.StringResult = stringResult
        End Sub
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
    End Class

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        [Error] = -5001
        Cancel = -5002
        Keyword = -5005
    End Enum

    Public Class PromptStringOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowSpaces As Boolean
        Public Property DefaultValue As String
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptPointOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property BasePoint As Point3d
        ''' <summary>
        ''' Stored only, because GetPoint reads neither of these. The host draws a rubber-band line
        ''' from the base point while the point is picked.
        ''' </summary>
        Public Property UseBasePoint As Boolean
        Friend Overrides ReadOnly Property RejectText As String
            Get
                Return "Requires a point x,y or x,y,z."
            End Get
        End Property
    End Class

    Public Class PromptCornerOptions
        Inherits Bricscad.EditorInput.PromptPointOptions
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
            UseBasePoint = True
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits Bricscad.EditorInput.PromptResult
        Friend Sub New(status As PromptStatus, text As String, value As Point3d)
            MyBase.New(status, text)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Point3d
    End Class
End Namespace
