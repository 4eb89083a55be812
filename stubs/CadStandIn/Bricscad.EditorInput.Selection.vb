' Stand-in for the CAD host's API: selection sets, selection filters (Bricscad.EditorInput) and
' their typed values (Teigha.DatabaseServices.TypedValue), and the editor's entity and selection prompts.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports CommandLine = CadStandIn.CommandLine
Imports System.Text.RegularExpressions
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

Namespace Global.Teigha.DatabaseServices
    ''' <summary>A DXF group code with its value.</summary>
    Public Structure TypedValue
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
    End Structure
End Namespace

Namespace Global.Bricscad.EditorInput
    ''' <summary>
    ''' Entities pass when every value matches: 0 the DXF type, 2 the block name (block references),
    ''' 8 the layer, 410 the layout ("Model" for model space); texts are lists of wildcard patterns
    ''' ("*", "?", "#", "@", "[...]", a leading "~" negates, "," separates).
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly pValues As TypedValue()
        Public Sub New(value As TypedValue())
            For Each v In value
                ' Selection filters in the host also take other group codes, such as colour (62)
                ' and the -4 logical grouping operators. This stub throws ArgumentException for
                ' any code other than 0, 2, 8 and 410.
                If Not {0, 2, 8, 410}.Contains(v.TypeCode) Then Throw New ArgumentException("The stand-in filters on group codes 0, 2, 8 and 410 only, not " & v.TypeCode)
            Next
            pValues = value
        End Sub
        Public Function GetFilter() As TypedValue()
            Return pValues
        End Function

        Friend Function Accepts(tr As Transaction, id As ObjectId) As Boolean
            Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Return False
            For Each v In pValues
                Dim text As String
                Select Case v.TypeCode
                    Case 0 : text = id.ObjectClass.DxfName
                    Case 2
                        Dim br = TryCast(ent, BlockReference)
                        If br Is Nothing Then Return False
                        text = br.Name
                    Case 8 : text = ent.Layer
                    Case Else : text = LayoutName(tr, ent.OwnerId)
                End Select
                If Not WildcardMatch(text, CStr(v.Value)) Then Return False
            Next
            Return True
        End Function

        Friend Shared Function LayoutName(tr As Transaction, spaceId As ObjectId) As String
            Dim space = CType(tr.GetObject(spaceId, OpenMode.ForRead), BlockTableRecord)
            If String.Equals(space.Name, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then Return "Model"
            Return If(space.LayoutId.IsNull, "", CType(tr.GetObject(space.LayoutId, OpenMode.ForRead), Layout).LayoutName)
        End Function

        Friend Shared Function WildcardMatch(value As String, patterns As String) As Boolean
            For Each p In patterns.Split(","c)
                Dim negate = p.StartsWith("~")
                Dim rx = Regex.Replace(If(negate, p.Substring(1), p), "`.|\[[^\]]*\]|.", AddressOf Translate)
                If Regex.IsMatch(If(value, ""), "^(?:" & rx & ")$", RegexOptions.IgnoreCase) Xor negate Then Return True
            Next
            Return False
        End Function

        Private Shared Function Translate(m As Match) As String
            If m.Value.StartsWith("`") Then Return Regex.Escape(m.Value.Substring(1))
            If m.Value.Length > 1 Then Return m.Value.Replace("[~", "[^")
            Select Case m.Value
                Case "*" : Return ".*"
                Case "?" : Return "."
                Case "#" : Return "[0-9]"
                Case "@" : Return "[A-Za-z]"
                Case "." : Return "[^A-Za-z0-9]"
                Case Else : Return Regex.Escape(m.Value)
            End Select
        End Function
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select entities"
        Public Property MessageForRemoval As String = "Remove entities"
        ''' <summary>
        ''' GetSelection in this stub only stores SingleOnly, AllowDuplicates and
        ''' RejectObjectsOnLockedLayers and never reads them. The host's prompt honours them; for
        ''' example, it ends after one pick when SingleOnly is True.
        ''' </summary>
        Public Property SingleOnly As Boolean
        Public Property AllowDuplicates As Boolean
        Public Property RejectObjectsOnLockedLayers As Boolean
    End Class

    Public Class PromptSelectionResult
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
    End Class

    Public Class PromptEntityOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Private ReadOnly pAllowed As New List(Of Tuple(Of Type, Boolean))
        Private pReject As String = "Invalid selection."
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' The stub's pick never reads this, so it accepts entities on locked layers either way.
        ''' The host rejects such entities while this is False.
        ''' </summary>
        Public Property AllowObjectOnLockedLayer As Boolean
        Public Sub SetRejectMessage(message As String)
            pReject = message
        End Sub
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            pAllowed.Add(Tuple.Create(type, exactMatch))
        End Sub
        Public Sub RemoveAllowedClass(type As Type)
            pAllowed.RemoveAll(Function(a) a.Item1 Is type)
        End Sub
        Friend Function Allows(obj As DBObject) As Boolean
            Return pAllowed.Count = 0 OrElse pAllowed.Any(Function(a) If(a.Item2, obj.GetType Is a.Item1, a.Item1.IsInstanceOfType(obj)))
        End Function
        Friend Overrides ReadOnly Property RejectText As String
            Get
                Return pReject
            End Get
        End Property
    End Class

    Public Class PromptNestedEntityOptions
        Inherits Bricscad.EditorInput.PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Friend Overrides ReadOnly Property RejectText As String
            Get
                Return "Invalid selection."
            End Get
        End Property
    End Class

    Public Class PromptEntityResult
        Inherits Bricscad.EditorInput.PromptResult
        Friend Sub New(status As PromptStatus, text As String, id As ObjectId, pickedPoint As Point3d)
            MyBase.New(status, text)
            ObjectId = id
            Me.PickedPoint = pickedPoint
        End Sub
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
    End Class

    Public Class PromptNestedEntityResult
        Inherits Bricscad.EditorInput.PromptEntityResult
        Friend Sub New(status As PromptStatus, text As String, id As ObjectId, pickedPoint As Point3d)
            MyBase.New(status, text, id, pickedPoint)
        End Sub
    End Class

    ''' <summary>
    ''' Entity picks are typed as the entity's handle in hex (the pick point is the entity's
    ''' position); selections as handles separated by spaces, or "ALL".
    ''' </summary>
    Partial Public Class Editor
        ''' <summary>The object with the handle typed in hex; ObjectId.Null when there is none.</summary>
        Private Function FromHandle(text As String) As ObjectId
            Dim value As Long
            If Not Long.TryParse(text, Globalization.NumberStyles.HexNumber, Nothing, value) Then Return ObjectId.Null
            Try
                Return Document.Database.GetObjectId(False, New Handle(value), 0)
            Catch ex As System.Exception
                Return ObjectId.Null
            End Try
        End Function

        ''' <summary>Where an entity is picked: its insertion or start point, else the corner of its extents.</summary>
        Private Shared Function PickPoint(obj As DBObject) As Point3d
            If TypeOf obj Is BlockReference Then Return CType(obj, BlockReference).Position
            If TypeOf obj Is DBText Then Return CType(obj, DBText).Position
            If TypeOf obj Is MText Then Return CType(obj, MText).Location
            If TypeOf obj Is Curve Then Return CType(obj, Curve).StartPoint
            Return If(TypeOf obj Is Entity, CType(obj, Entity).GeometricExtents.MinPoint, Point3d.Origin)
        End Function

        Private Function Pick(Of T As PromptEntityResult)(options As PromptOptions, allows As Func(Of DBObject, Boolean), make As Func(Of PromptStatus, String, ObjectId, Point3d, T)) As T
            Return Prompt(options, Function(s, text) make(s, text, ObjectId.Null, Point3d.Origin),
                          Function(line)
                              Dim id = FromHandle(line.Trim)
                              If id.IsNull OrElse id.IsErased Then Return Nothing
                              Using tr = Document.Database.TransactionManager.StartTransaction
                                  Dim obj = tr.GetObject(id, OpenMode.ForRead)
                                  Return If(allows(obj), make(PromptStatus.OK, line, id, PickPoint(obj)), Nothing)
                              End Using
                          End Function)
        End Function

        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Return Pick(options, Function(o) TypeOf o Is Entity AndAlso options.Allows(o), Function(s, t, id, p) New PromptEntityResult(s, t, id, p))
        End Function

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function

        ''' <summary>Any entity, also one inside a block definition or an attribute of a block reference.</summary>
        Public Function GetNestedEntity(options As PromptNestedEntityOptions) As PromptNestedEntityResult
            Return Pick(options, Function(o) TypeOf o Is Entity, Function(s, t, id, p) New PromptNestedEntityResult(s, t, id, p))
        End Function

        Public Function GetNestedEntity(message As String) As PromptNestedEntityResult
            Return GetNestedEntity(New PromptNestedEntityOptions(message))
        End Function

        ''' <summary>The entities of the model space and of every layout that pass the filter.</summary>
        Private Function Entities(filter As SelectionFilter, Optional spaceOnly As ObjectId = Nothing) As List(Of ObjectId)
            Dim ids As New List(Of ObjectId)
            Dim db = Document.Database
            Using tr = db.TransactionManager.StartTransaction
                For Each btrId As ObjectId In CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr = CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                    If Not btr.IsLayout OrElse (Not spaceOnly.IsNull AndAlso Not btrId.Equals(spaceOnly)) Then Continue For
                    For Each id As ObjectId In btr
                        If Not id.IsErased AndAlso (filter Is Nothing OrElse filter.Accepts(tr, id)) Then ids.Add(id)
                    Next
                Next
            End Using
            Return ids
        End Function

        Private Shared Function Result(ids As IEnumerable(Of ObjectId)) As PromptSelectionResult
            Dim arr = ids.ToArray
            Return New PromptSelectionResult(If(arr.Length > 0, PromptStatus.OK, PromptStatus.Error), If(arr.Length > 0, SelectionSet.FromObjectIds(arr), Nothing))
        End Function

        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim line = CommandLine.ReadLine(If(options Is Nothing, "Select entities", options.MessageForAdding) & ": ")
            If line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            If line.Trim.ToUpper = "ALL" Then Return Result(Entities(filter))
            Dim ids As New List(Of ObjectId)
            Using tr = Document.Database.TransactionManager.StartTransaction
                For Each h In line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim id = FromHandle(h)
                    If id.IsNull OrElse id.IsErased OrElse Not TypeOf tr.GetObject(id, OpenMode.ForRead) Is Entity Then
                        CommandLine.Write("*Invalid selection* " & h & vbLf)
                    ElseIf (filter Is Nothing OrElse filter.Accepts(tr, id)) AndAlso Not ids.Contains(id) Then
                        ids.Add(id)
                    End If
                Next
            End Using
            Return Result(ids)
        End Function

        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(Nothing, Nothing)
        End Function

        Public Function GetSelection(options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(options, Nothing)
        End Function

        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(Nothing, filter)
        End Function

        Public Function SelectAll() As PromptSelectionResult
            Return Result(Entities(Nothing))
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return Result(Entities(filter))
        End Function

        ''' <summary>Entities of the current space whose extents touch the window.</summary>
        Public Function SelectCrossingWindow(pt1 As Point3d, pt2 As Point3d, Optional filter As SelectionFilter = Nothing) As PromptSelectionResult
            ' Only bounding boxes are compared here, not the drawn geometry. An entity whose
            ' extents reach into the window is selected even when all its lines stay outside,
            ' unlike the host's crossing selection.
            Return Result(InCurrentSpace(filter, Function(ext) ext.MinPoint.X <= Math.Max(pt1.X, pt2.X) AndAlso ext.MaxPoint.X >= Math.Min(pt1.X, pt2.X) AndAlso
                                                               ext.MinPoint.Y <= Math.Max(pt1.Y, pt2.Y) AndAlso ext.MaxPoint.Y >= Math.Min(pt1.Y, pt2.Y)))
        End Function

        ''' <summary>Entities of the current space whose extents a segment of the fence crosses.</summary>
        Public Function SelectFence(fence As Point3dCollection, Optional filter As SelectionFilter = Nothing) As PromptSelectionResult
            Dim pts = fence.Cast(Of Point3d).ToList
            ' Like the crossing window, this tests each fence segment against the entity's extents
            ' box rather than its actual geometry. So an entity can be selected here that the
            ' host's fence would miss.
            Return Result(InCurrentSpace(filter, Function(ext) Enumerable.Range(0, Math.Max(0, pts.Count - 1)).Any(Function(i) SegmentTouchesBox(pts(i), pts(i + 1), ext))))
        End Function

        Private Function InCurrentSpace(filter As SelectionFilter, touches As Func(Of Extents3d, Boolean)) As IEnumerable(Of ObjectId)
            Dim ids = Entities(filter, Document.Database.CurrentSpaceId)
            Using tr = Document.Database.TransactionManager.StartTransaction
                Return ids.Where(Function(id) touches(CType(tr.GetObject(id, OpenMode.ForRead), Entity).GeometricExtents)).ToList
            End Using
        End Function

        ''' <summary>Clips the segment to the box (Liang-Barsky) in x and y.</summary>
        Private Shared Function SegmentTouchesBox(a As Point3d, b As Point3d, box As Extents3d) As Boolean
            Dim t0 = 0.0, t1 = 1.0
            Dim d = {b.X - a.X, b.Y - a.Y}, lo = {box.MinPoint.X - a.X, box.MinPoint.Y - a.Y}, hi = {box.MaxPoint.X - a.X, box.MaxPoint.Y - a.Y}
            For k = 0 To 1
                If d(k) = 0 Then
                    If lo(k) > 0 OrElse hi(k) < 0 Then Return False
                Else
                    Dim ta = lo(k) / d(k), tb = hi(k) / d(k)
                    t0 = Math.Max(t0, Math.Min(ta, tb))
                    t1 = Math.Min(t1, Math.Max(ta, tb))
                End If
            Next
            Return t0 <= t1
        End Function

        ''' <summary>The objects last set with SetImpliedSelection (the pickfirst set).</summary>
        Public Function SelectImplied() As PromptSelectionResult
            Return Result(pImplied.Where(Function(id) Not id.IsErased))
        End Function
    End Class
End Namespace
