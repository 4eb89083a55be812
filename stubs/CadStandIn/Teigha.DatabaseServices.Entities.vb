' Stand-in for the CAD host's API, namespace Teigha.DatabaseServices (entities): texts, attributes,
' block references, lines, polylines, viewports, with their transforms, extents and explode.
Imports Teigha.Geometry
Imports Teigha.Runtime
Namespace Global.Teigha.DatabaseServices
    ''' <summary>
    ''' Imitates the host's entity classes in memory. Each entity keeps its values as plain fields
    ''' and rewrites them in Transform when TransformBy is called. It gives corner points for
    ''' extents and straight pieces for intersections, and writes its values through File. Geometry
    ''' is worked only in the XY plane by the Geometry2d helpers. Text boxes are estimated from the
    ''' character count, and a block reference is bounded by its definition's entities placed by the
    ''' block transform.
    ''' </summary>
    Public MustInherit Class Entity
        Inherits Teigha.DatabaseServices.DBObject

        Public Property Layer As String = "0"
        ''' <summary>The layer record of Layer in the entity's database (the working database while detached).</summary>
        Public Property LayerId As ObjectId
            Get
                Dim db = If(Database, HostApplicationServices.WorkingDatabase)
                If db Is Nothing OrElse Not db.Table(db.LayerTableId).Has(Layer) Then Return ObjectId.Null
                Return db.Table(db.LayerTableId)(Layer)
            End Get
            Set(value As ObjectId)
                Layer = DirectCast(value.Target, LayerTableRecord).Name
            End Set
        End Property
        Public Property Color As Teigha.Colors.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByLayer, 256)
        Public Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
            Set(value As Integer)
                Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(value))
            End Set
        End Property
        Public Property Linetype As String = "ByLayer"
        Public Property Visible As Boolean = True

        Public Sub TransformBy(m As Matrix3d)
            Touch()
            Transform(m)
        End Sub
        Friend MustOverride Sub Transform(m As Matrix3d)

        ''' <summary>
        ''' In the real API, polylines, multiline texts and dimensions can be exploded. In this stub
        ''' every entity except a block reference throws eNotApplicable.
        ''' </summary>
        Public Overridable Sub Explode(entitySet As DBObjectCollection)
            Throw New Teigha.Runtime.Exception("eNotApplicable")
        End Sub

        ''' <summary>Nothing to draw: there is no screen.</summary>
        Public Sub Draw()
        End Sub

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim ext As New Extents3d(New Point3d(1.0E+20, 1.0E+20, 1.0E+20), New Point3d(-1.0E+20, -1.0E+20, -1.0E+20))
                AddToExtents(ext)
                If ext.MinPoint.X > ext.MaxPoint.X Then Throw New Teigha.Runtime.Exception("eInvalidExtents")
                Return ext
            End Get
        End Property

        ''' <summary>The corner points that bound the entity.</summary>
        Friend MustOverride Function Points() As List(Of Point3d)

        Friend Sub AddToExtents(ByRef ext As Extents3d)
            For Each p In Points()
                ext.AddPoint(p)
            Next
        End Sub

        ''' <summary>The straight pieces of the entity, for intersections (its outline box by default).</summary>
        Friend Overridable Function Segments() As List(Of Point3d())
            Dim pts = Points()
            If pts.Count = 0 Then Return New List(Of Point3d())
            Dim lo = New Extents3d(pts(0), pts(0))
            pts.ForEach(Sub(p) lo.AddPoint(p))
            Dim a = lo.MinPoint, c = lo.MaxPoint
            Dim b As New Point3d(c.X, a.Y, a.Z), d As New Point3d(a.X, c.Y, a.Z)
            Return New List(Of Point3d()) From {New Point3d() {a, b}, New Point3d() {b, c}, New Point3d() {c, d}, New Point3d() {d, a}}
        End Function

        ''' <summary>Adds the points where this entity's pieces cross the other's (ExtendArgument: the other's lines extended).</summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            ' Both graphic system markers are ignored here, whereas the real call uses them to
            ' pick subentities. Curves are cut as straight pieces, and other entities as their
            ' outline box, not their true shape.
            For Each s In Segments()
                For Each o In entityPointer.Segments()
                    Dim p = Geometry2d.Cross(s(0), s(1), o(0), o(1), intersectType = Intersect.ExtendThis OrElse intersectType = Intersect.ExtendBoth,
                                             intersectType = Intersect.ExtendArgument OrElse intersectType = Intersect.ExtendBoth)
                    If p.HasValue Then points.Add(p.Value)
                Next
            Next
        End Sub

        Friend Overrides Sub File(f As DwgFiler)
            f.Item("Layer", Layer)
            f.Item("Color", Color)
            f.Item("Linetype", Linetype)
            f.Item("Visible", Visible)
        End Sub
    End Class

    ''' <summary>Plane geometry helpers for the entities (x/y only, as the drawings are flat).</summary>
    Friend Module Geometry2d
        ''' <summary>The crossing of segments a-b and c-d; extendFirst/extendSecond treat them as endless lines.</summary>
        Function Cross(a As Point3d, b As Point3d, c As Point3d, d As Point3d, extendFirst As Boolean, extendSecond As Boolean) As Point3d?
            Dim r = a.GetVectorTo(b), s = c.GetVectorTo(d)
            Dim den = r.X * s.Y - r.Y * s.X
            If Math.Abs(den) < 1.0E-12 Then Return Nothing
            Dim t = ((c.X - a.X) * s.Y - (c.Y - a.Y) * s.X) / den
            Dim u = ((c.X - a.X) * r.Y - (c.Y - a.Y) * r.X) / den
            Const eps = 1.0E-9
            If Not extendFirst AndAlso (t < -eps OrElse t > 1 + eps) Then Return Nothing
            If Not extendSecond AndAlso (u < -eps OrElse u > 1 + eps) Then Return Nothing
            Return a + r * t
        End Function

        ''' <summary>The direction angle of a rotation after the transform, and the length the unit direction gets.</summary>
        Function TransformAngle(rotation As Double, m As Matrix3d, ByRef scale As Double) As Double
            Dim d = New Vector3d(Math.Cos(rotation), Math.Sin(rotation), 0).TransformBy(m)
            scale = d.Length
            Dim a = Math.Atan2(d.Y, d.X)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function

        ''' <summary>The four corners of a box of width w and height h from base point p, turned by rotation.</summary>
        Function Box(p As Point3d, w As Double, h As Double, rotation As Double, Optional down As Double = 0) As List(Of Point3d)
            Dim m = Matrix3d.Rotation(rotation, Vector3d.ZAxis, p)
            Return New List(Of Point3d) From {
                New Point3d(p.X, p.Y - down, p.Z).TransformBy(m), New Point3d(p.X + w, p.Y - down, p.Z).TransformBy(m),
                New Point3d(p.X + w, p.Y + h - down, p.Z).TransformBy(m), New Point3d(p.X, p.Y + h - down, p.Z).TransformBy(m)}
        End Function
    End Module

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Class DBText
        Inherits Teigha.DatabaseServices.Entity
        Friend TextValue As String = ""

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property
        Public Property TextString As String
            Get
                Return TextValue
            End Get
            Set(value As String)
                TextValue = If(value, "")
            End Set
        End Property
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double = 2.5
        Public Property WidthFactor As Double = 1
        Public Property Rotation As Double
        Public Property HorizontalMode As TextHorizontalMode
        Public Property VerticalMode As TextVerticalMode

        ''' <summary>Copies the text values (not the tag or the identity) from another text.</summary>
        Friend Sub CopyTextFrom(src As DBText)
            Layer = src.Layer : Color = src.Color : Linetype = src.Linetype : Visible = src.Visible
            TextValue = src.TextValue : Position = src.Position : AlignmentPoint = src.AlignmentPoint
            Height = src.Height : WidthFactor = src.WidthFactor : Rotation = src.Rotation
            HorizontalMode = src.HorizontalMode : VerticalMode = src.VerticalMode
        End Sub

        Friend Overrides Sub Transform(m As Matrix3d)
            Dim scale As Double
            Rotation = Geometry2d.TransformAngle(Rotation, m, scale)
            Height *= scale
            Position = Position.TransformBy(m)
            AlignmentPoint = AlignmentPoint.TransformBy(m)
        End Sub

        ''' <summary>
        ''' The text box, each character taken as 0.8 of the height wide: from Position for left, aligned
        ''' and fitted text (the last two as wide as Position to AlignmentPoint), else placed about AlignmentPoint.
        ''' </summary>
        Friend Overrides Function Points() As List(Of Point3d)
            Dim w = Math.Max(TextValue.Length, 1) * Height * WidthFactor * 0.8
            If HorizontalMode = TextHorizontalMode.TextAlign OrElse HorizontalMode = TextHorizontalMode.TextFit Then
                If AlignmentPoint <> Position Then w = Position.DistanceTo(AlignmentPoint)
                Return Geometry2d.Box(Position, w, Height, Rotation)
            End If
            If HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase Then Return Geometry2d.Box(Position, w, Height, Rotation)
            Dim across = {0, 0.5, 1, 0, 0.5}(HorizontalMode) * w
            Dim up = If(HorizontalMode = TextHorizontalMode.TextMid, 0.5, {0, 0, 0.5, 1}(VerticalMode)) * Height
            Dim start = AlignmentPoint + New Vector3d(-across * Math.Cos(Rotation) + up * Math.Sin(Rotation), -across * Math.Sin(Rotation) - up * Math.Cos(Rotation), 0)
            Return Geometry2d.Box(start, w, Height, Rotation)
        End Function

        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Text", TextValue)
            f.Item("Position", Position)
            f.Item("Alignment", AlignmentPoint)
            f.Item("Height", Height)
            f.Item("WidthFactor", WidthFactor)
            f.Item("Rotation", Rotation)
            f.Item("HorizontalMode", HorizontalMode)
            f.Item("VerticalMode", VerticalMode)
        End Sub
    End Class

    Public Class AttributeDefinition
        Inherits Teigha.DatabaseServices.DBText
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTDEF"
            End Get
        End Property
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        Public Property Constant As Boolean
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Tag", _Tag)
            f.Item("Invisible", _Invisible)
            f.Item("Constant", _Constant)
        End Sub
    End Class

    Public Class AttributeReference
        Inherits Teigha.DatabaseServices.DBText
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "ATTRIB"
            End Get
        End Property
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        ''' <summary>Takes text, tag and look from the definition, placed by the block reference's transform.</summary>
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            CopyTextFrom(attDef)
            Tag = attDef.Tag
            Invisible = attDef.Invisible
            Transform(blockTransform)
        End Sub
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Tag", _Tag)
            f.Item("Invisible", _Invisible)
        End Sub
    End Class

    ''' <summary>The attribute references of a block reference.</summary>
    Public Class AttributeCollection
        Inherits Teigha.Runtime.RXObject
        Implements System.Collections.IEnumerable
        Private ReadOnly owner As BlockReference
        Friend Sub New(owner As BlockReference)
            Me.owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return owner.AttributeIds.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return owner.AttributeIds(index)
            End Get
        End Property
        ''' <summary>Adds the attribute to the block reference's database, owned by the reference.</summary>
        Public Function AppendAttribute(attr As AttributeReference) As ObjectId
            If owner.Database Is Nothing Then Throw New Teigha.Runtime.Exception("eNoDatabase")
            owner.Touch()
            Dim id = owner.Database.AddObject(attr, owner.Id)
            owner.AttributeIds.Add(id)
            Return id
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return owner.AttributeIds.ToList().GetEnumerator()
        End Function
    End Class

    Public Class BlockReference
        Inherits Teigha.DatabaseServices.Entity
        Friend BlockId As ObjectId
        Friend AttributeIds As New List(Of ObjectId)

        Friend Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            BlockId = blockTableRecord
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "INSERT"
            End Get
        End Property
        Public Property Position As Point3d
        Public Property ScaleFactors As Scale3d = New Scale3d(1)
        Public Property Rotation As Double
        ''' <summary>Kept and filed; the stand-in's geometry stays in the XY plane.</summary>
        Public Property Normal As Vector3d = Vector3d.ZAxis
        ''' <summary>The name of the block definition.</summary>
        Public ReadOnly Property Name As String
            Get
                Dim btr = TryCast(BlockId.Target, BlockTableRecord)
                Return If(btr Is Nothing, "", btr.Name)
            End Get
        End Property
        Public Property BlockTableRecord As ObjectId
            Get
                Return BlockId
            End Get
            Set(value As ObjectId)
                BlockId = value
            End Set
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        ''' <summary>Definition coordinates to drawing coordinates: scale, then rotate, then move to Position.</summary>
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Return Matrix3d.Displacement(Point3d.Origin.GetVectorTo(Position)) *
                    Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) *
                    Matrix3d.Scaling(ScaleFactors, Point3d.Origin)
            End Get
        End Property

        Friend Function Definition() As BlockTableRecord
            Return TryCast(BlockId.Target, BlockTableRecord)
        End Function

        Friend Function Attributes() As IEnumerable(Of AttributeReference)
            Return AttributeIds.Select(Function(i) TryCast(i.Target, AttributeReference)).Where(Function(a) a IsNot Nothing AndAlso Not a.IsErased)
        End Function

        ''' <summary>Position, rotation and scale follow the transform, and so do the attributes.</summary>
        Friend Overrides Sub Transform(m As Matrix3d)
            Dim scale As Double
            Rotation = Geometry2d.TransformAngle(Rotation, m, scale)
            ScaleFactors = New Scale3d(ScaleFactors.X * scale, ScaleFactors.Y * scale, ScaleFactors.Z * scale)
            Position = Position.TransformBy(m)
            For Each a In Attributes()
                a.TransformBy(m)
            Next
        End Sub

        Friend Overrides Function Points() As List(Of Point3d)
            Dim result As New List(Of Point3d)
            Dim def = Definition()
            If def IsNot Nothing Then
                Dim t = BlockTransform
                For Each ent In def.Entities().Where(Function(e) TypeOf e IsNot AttributeDefinition)
                    result.AddRange(ent.Points().Select(Function(p) p.TransformBy(t)))
                Next
                If def.XrefDatabase IsNot Nothing Then
                    Dim xdb = def.XrefDatabase
                    If xdb.Extmin.X <= xdb.Extmax.X Then result.AddRange({xdb.Extmin.TransformBy(t), xdb.Extmax.TransformBy(t)})
                End If
            End If
            For Each a In Attributes().Where(Function(x) Not x.Invisible)
                result.AddRange(a.Points())
            Next
            Return result
        End Function

        ''' <summary>The definition's entities placed by the block transform; attribute references come out as texts.</summary>
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            Dim t = BlockTransform
            ' The real call returns the definition's attribute definitions and leaves out the
            ' attribute references. This stub skips the definitions and instead turns each visible
            ' reference into a plain text.
            For Each ent In Definition().Entities().Where(Function(e) TypeOf e IsNot AttributeDefinition)
                Dim piece = DirectCast(ent.Clone(), Entity)
                piece.Transform(t)
                entitySet.Add(piece)
            Next
            For Each a In Attributes().Where(Function(x) Not x.Invisible)
                Dim text As New DBText
                text.CopyTextFrom(a)
                entitySet.Add(text)
            Next
        End Sub

        Friend Overrides Function CopyState() As DBObject
            Dim c = DirectCast(MyBase.CopyState(), BlockReference)
            c.AttributeIds = New List(Of ObjectId)(AttributeIds)
            Return c
        End Function

        ''' <summary>A detached copy holds no attributes: those belong to the original.</summary>
        Public Overrides Function Clone() As Object
            Dim c = DirectCast(MyBase.Clone(), BlockReference)
            c.AttributeIds.Clear()
            Return c
        End Function

        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Block", BlockId)
            f.Item("Position", Position)
            f.Item("Scale", ScaleFactors)
            f.Item("Rotation", Rotation)
            f.Item("Normal", Normal)
            f.Item("Attributes", AttributeIds)
        End Sub
    End Class

    Public Class MText
        Inherits Teigha.DatabaseServices.Entity
        Friend ContentsValue As String = ""

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "MTEXT"
            End Get
        End Property
        ''' <summary>The text with its formatting codes.</summary>
        Public Property Contents As String
            Get
                Return ContentsValue
            End Get
            Set(value As String)
                ContentsValue = If(value, "")
            End Set
        End Property
        ''' <summary>The plain text: formatting codes removed, paragraph breaks as new lines.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim s = System.Text.RegularExpressions.Regex.Replace(ContentsValue, "\\P", vbCrLf)
                s = System.Text.RegularExpressions.Regex.Replace(s, "\\[A-Za-z][^;\\{}]*;", "")
                s = System.Text.RegularExpressions.Regex.Replace(s, "\\[LlOoKk]", "")
                s = System.Text.RegularExpressions.Regex.Replace(s, "(?<!\\)[{}]", "")
                Return s.Replace("\{", "{").Replace("\}", "}").Replace("\\", "\")
            End Get
        End Property
        Public Property Location As Point3d
        Public Property TextHeight As Double = 2.5
        Public Property Width As Double
        Public Property Rotation As Double

        Friend Overrides Sub Transform(m As Matrix3d)
            Dim scale As Double
            Rotation = Geometry2d.TransformAngle(Rotation, m, scale)
            TextHeight *= scale
            Width *= scale
            Location = Location.TransformBy(m)
        End Sub

        ''' <summary>The box hanging below Location (top left), lines 5/3 of the height apart.</summary>
        Friend Overrides Function Points() As List(Of Point3d)
            Dim lines = Text.Split({vbCrLf}, StringSplitOptions.None)
            Dim w = If(Width > 0, Width, Math.Max(1, lines.Max(Function(l) l.Length)) * TextHeight * 0.8)
            Dim h = lines.Length * TextHeight * 5 / 3
            Return Geometry2d.Box(Location, w, h, Rotation, h)
        End Function

        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Contents", ContentsValue)
            f.Item("Location", Location)
            f.Item("Height", TextHeight)
            f.Item("Width", Width)
            f.Item("Rotation", Rotation)
        End Sub
    End Class

    ''' <summary>A line or polyline: a path through its vertices.</summary>
    Public MustInherit Class Curve
        Inherits Teigha.DatabaseServices.Entity
        Friend MustOverride Function Vertices() As List(Of Point3d)

        Public Overridable Property StartPoint As Point3d
            Get
                Return Vertices().First()
            End Get
            Set(value As Point3d)
                Throw New Teigha.Runtime.Exception("eNotApplicable")
            End Set
        End Property
        Public Overridable Property EndPoint As Point3d
            Get
                Return Vertices().Last()
            End Get
            Set(value As Point3d)
                Throw New Teigha.Runtime.Exception("eNotApplicable")
            End Set
        End Property

        Friend Overrides Function Points() As List(Of Point3d)
            Return Vertices()
        End Function

        Friend Overrides Function Segments() As List(Of Point3d())
            Dim v = Vertices()
            Return Enumerable.Range(0, Math.Max(0, v.Count - 1)).Select(Function(i) New Point3d() {v(i), v(i + 1)}).ToList()
        End Function

        ''' <summary>The distance along the path to the point of the path nearest to point.</summary>
        Public Function GetDistAtPoint(point As Point3d) As Double
            ' The real call throws eInvalidInput for a point that is not on the curve. This stub
            ' accepts any point and measures to its nearest point on the path.
            Dim best = Double.MaxValue, result = 0.0, walked = 0.0
            For Each s In Segments()
                Dim p = Nearest(s, point, False)
                If p.DistanceTo(point) < best Then
                    best = p.DistanceTo(point)
                    result = walked + s(0).DistanceTo(p)
                End If
                walked += s(0).DistanceTo(s(1))
            Next
            Return result
        End Function

        ''' <summary>The point at distance value along the path; outside 0..length fails as in the real API.</summary>
        Public Function GetPointAtDist(value As Double) As Point3d
            Dim walked = 0.0
            For Each s In Segments()
                Dim l = s(0).DistanceTo(s(1))
                If value <= walked + l + 1.0E-9 AndAlso value >= -1.0E-9 Then
                    Return If(l = 0, s(0), s(0) + s(0).GetVectorTo(s(1)) * ((value - walked) / l))
                End If
                walked += l
            Next
            Throw New Teigha.Runtime.Exception("eInvalidInput")
        End Function

        Private Shared Function Nearest(s As Point3d(), p As Point3d, extend As Boolean) As Point3d
            Dim d = s(0).GetVectorTo(s(1))
            Dim l2 = d.X * d.X + d.Y * d.Y + d.Z * d.Z
            If l2 = 0 Then Return s(0)
            Dim v = s(0).GetVectorTo(p)
            Dim t = (v.X * d.X + v.Y * d.Y + v.Z * d.Z) / l2
            If Not extend Then t = Math.Max(0, Math.Min(1, t))
            Return s(0) + d * t
        End Function
    End Class

    Public Class Line
        Inherits Teigha.DatabaseServices.Curve
        Friend StartValue As Point3d
        Friend EndValue As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            StartValue = pointer1
            EndValue = pointer2
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LINE"
            End Get
        End Property
        Public Overrides Property StartPoint As Point3d
            Get
                Return StartValue
            End Get
            Set(value As Point3d)
                StartValue = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return EndValue
            End Get
            Set(value As Point3d)
                EndValue = value
            End Set
        End Property
        Friend Overrides Function Vertices() As List(Of Point3d)
            Return New List(Of Point3d) From {StartValue, EndValue}
        End Function
        Friend Overrides Sub Transform(m As Matrix3d)
            StartValue = StartValue.TransformBy(m)
            EndValue = EndValue.TransformBy(m)
        End Sub
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Start", StartValue)
            f.Item("End", EndValue)
        End Sub
    End Class

    ''' <summary>A lightweight polyline of straight segments (bulges and widths are not kept).</summary>
    Public Class Polyline
        Inherits Teigha.DatabaseServices.Curve
        Friend VertexList As New List(Of Point3d)
        Public Sub New()
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LWPOLYLINE"
            End Get
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return VertexList.Count
            End Get
        End Property
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            VertexList.Insert(index, New Point3d(pt.X, pt.Y, If(VertexList.Count > 0, VertexList(0).Z, 0)))
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return New Point2d(VertexList(index).X, VertexList(index).Y)
        End Function
        Friend Overrides Function Vertices() As List(Of Point3d)
            Return New List(Of Point3d)(VertexList)
        End Function
        Friend Overrides Sub Transform(m As Matrix3d)
            VertexList = VertexList.Select(Function(p) p.TransformBy(m)).ToList()
        End Sub
        Friend Overrides Function CopyState() As DBObject
            Dim c = DirectCast(MyBase.CopyState(), Polyline)
            c.VertexList = New List(Of Point3d)(VertexList)
            Return c
        End Function
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Vertices", VertexList)
        End Sub
    End Class

    Public Class Viewport
        Inherits Teigha.DatabaseServices.Entity
        Public Sub New()
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "VIEWPORT"
            End Get
        End Property
        Public Property CenterPoint As Point3d
        Public Property Width As Double
        Public Property Height As Double
        Public Property ViewCenter As Point2d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property CustomScale As Double = 1
        Public Property [On] As Boolean
        Friend FrozenLayers As New List(Of ObjectId)
        ''' <summary>1 for the first viewport of its layout (the paper-space view), then 2, 3...; -1 while detached.</summary>
        Public ReadOnly Property Number As Integer
            Get
                Dim space = TryCast(Owner.Target, BlockTableRecord)
                If space Is Nothing Then Return -1
                Return space.Entities().OfType(Of Viewport)().ToList().IndexOf(Me) + 1
            End Get
        End Property
        Public Overrides ReadOnly Property AcadObject As Object
            Get
                Return New BricscadDb.AcadPViewportClass()
            End Get
        End Property
        ''' <summary>Freezes the layers (ids) in this viewport only.</summary>
        Public Sub FreezeLayersInViewport(layerIds As IEnumerator)
            Touch()
            While layerIds.MoveNext()
                If Not FrozenLayers.Contains(layerIds.Current) Then FrozenLayers.Add(layerIds.Current)
            End While
        End Sub
        Public Function IsLayerFrozenInViewport(layerId As ObjectId) As Boolean
            Return FrozenLayers.Contains(layerId)
        End Function
        Friend Overrides Function CopyState() As DBObject
            Dim c = DirectCast(MyBase.CopyState(), Viewport)
            c.FrozenLayers = New List(Of ObjectId)(FrozenLayers)
            Return c
        End Function
        Friend Overrides Sub Transform(m As Matrix3d)
            Dim scale As Double
            Geometry2d.TransformAngle(0, m, scale)
            Width *= scale
            Height *= scale
            CenterPoint = CenterPoint.TransformBy(m)
        End Sub
        Friend Overrides Function Points() As List(Of Point3d)
            Return Geometry2d.Box(CenterPoint - New Vector3d(Width / 2, Height / 2, 0), Width, Height, 0)
        End Function
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Center", CenterPoint)
            f.Item("Width", Width)
            f.Item("Height", Height)
            f.Item("ViewCenter", ViewCenter)
            f.Item("ViewDirection", ViewDirection)
            f.Item("CustomScale", CustomScale)
            f.Item("On", [On])
            f.Item("FrozenLayers", FrozenLayers)
        End Sub
    End Class

    ''' <summary>A dimension (what the code does with them is erase them).</summary>
    Public MustInherit Class Dimension
        Inherits Teigha.DatabaseServices.Entity
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "DIMENSION"
            End Get
        End Property
    End Class

    ''' <summary>A dimension along the line between two points, its line through DimLinePoint.</summary>
    Public Class AlignedDimension
        Inherits Teigha.DatabaseServices.Dimension
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The dimensionText and dimensionStyle arguments are dropped in this stub, while the real
        ''' constructor keeps them as the dimension's text and style.
        ''' </summary>
        Public Sub New(xLine1Point As Point3d, xLine2Point As Point3d, dimLinePoint As Point3d, dimensionText As String, dimensionStyle As ObjectId)
            Me.XLine1Point = xLine1Point
            Me.XLine2Point = xLine2Point
            Me.DimLinePoint = dimLinePoint
        End Sub
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Friend Overrides Sub Transform(m As Matrix3d)
            XLine1Point = XLine1Point.TransformBy(m)
            XLine2Point = XLine2Point.TransformBy(m)
            DimLinePoint = DimLinePoint.TransformBy(m)
        End Sub
        Friend Overrides Function Points() As List(Of Point3d)
            Return New List(Of Point3d) From {XLine1Point, XLine2Point, DimLinePoint}
        End Function
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("XLine1", _XLine1Point)
            f.Item("XLine2", _XLine2Point)
            f.Item("DimLine", _DimLinePoint)
        End Sub
    End Class

    Public Class SequenceEnd
        Inherits Teigha.DatabaseServices.DBObject
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "SEQEND"
            End Get
        End Property
    End Class

    Public Structure Extents3d
        Public Sub New(min As Point3d, max As Point3d)
            MinPoint = min
            MaxPoint = max
        End Sub
        Public ReadOnly Property MinPoint As Point3d
        Public ReadOnly Property MaxPoint As Point3d
        Public Sub AddPoint(pt As Point3d)
            _MinPoint = New Point3d(Math.Min(MinPoint.X, pt.X), Math.Min(MinPoint.Y, pt.Y), Math.Min(MinPoint.Z, pt.Z))
            _MaxPoint = New Point3d(Math.Max(MaxPoint.X, pt.X), Math.Max(MaxPoint.Y, pt.Y), Math.Max(MaxPoint.Z, pt.Z))
        End Sub
    End Structure

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    ''' <summary>
    ''' Only two of the real enumeration's members are given here. The fixed weights and ByBlock are
    ''' absent.
    ''' </summary>
    Public Enum LineWeight
        ByLayer = -1
        ByLineWeightDefault = -3
    End Enum

End Namespace
