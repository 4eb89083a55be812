' Working replacement for the maker's library TORTERIO.TORTERIOAcadConn.TORTERIOAcTools: helpers
' over the CAD host's API (objects, attributes, block inserts, selections, picks, geometry, files).
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.TORTERIOTools

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class TORTERIOAcTools

#Region "Objects"
        ''' <summary>The object opened in Mode, or Nothing for a null, invalid or erased id.</summary>
        Public Shared Function getObjectByObjectID(Tr As Transaction, Id As ObjectId, Optional Mode As OpenMode = OpenMode.ForRead) As DBObject
            If Id.IsNull OrElse Not Id.IsValid OrElse Id.IsErased Then Return Nothing
            Return Tr.GetObject(Id, Mode)
        End Function

        Public Shared Function getEntityByObjectID(Tr As Transaction, Id As ObjectId, Mode As OpenMode) As Entity
            Return TryCast(getObjectByObjectID(Tr, Id, Mode), Entity)
        End Function

        Public Shared Function getModelSpace(Tr As Transaction, Db As Database, Mode As OpenMode) As BlockTableRecord
            Dim bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Return Tr.GetObject(bt(BlockTableRecord.ModelSpace), Mode)
        End Function

        ''' <summary>The linetype record, or Nothing when the linetype is not loaded.</summary>
        Public Shared Function getLinetypeDef(Tr As Transaction, Db As Database, LinetypeName As String, Mode As OpenMode) As LinetypeTableRecord
            Dim ltt As LinetypeTable = Tr.GetObject(Db.LinetypeTableId, OpenMode.ForRead)
            If Not ltt.Has(LinetypeName) Then Return Nothing
            Return Tr.GetObject(ltt(LinetypeName), Mode)
        End Function

        ''' <summary>The id of layer LayerName, made with the colour index, lineweight and (loaded) linetype given when it is missing.</summary>
        Public Shared Function createLayer(Tr As Transaction, Db As Database, LayerName As String, Optional ColorIndex As Short = 7, Optional LineWeight As LineWeight = LineWeight.ByLayer, Optional Value6 As Double = 0, Optional Linetype As String = "", Optional Flag8 As Boolean = False, Optional Flag9 As Boolean = True, Optional Value10 As Short = 0) As ObjectId
            Dim lt As LayerTable = Tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
            If lt.Has(LayerName) Then Return lt(LayerName)
            Dim ltr As New LayerTableRecord With {.Name = LayerName, .Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, ColorIndex), .LineWeight = LineWeight}
            If Linetype <> "" Then
                Dim ltDef As LinetypeTableRecord = getLinetypeDef(Tr, Db, Linetype, OpenMode.ForRead)
                If ltDef IsNot Nothing Then ltr.LinetypeObjectId = ltDef.ObjectId
            End If
            If Not lt.IsWriteEnabled Then lt.UpgradeOpen()
            Dim id As ObjectId = lt.Add(ltr)
            Tr.AddNewlyCreatedDBObject(ltr, True)
            Return id
        End Function
#End Region

#Region "Block references and attributes"
        ''' <summary>The attribute whose tag (any case) is Like TagPattern, opened in Mode; Nothing when there is none.</summary>
        Public Shared Function BlockRefGetAttRefLike(Tr As Transaction, Atts As AttributeCollection, TagPattern As String, Mode As OpenMode) As AttributeReference
            If Atts Is Nothing Then Return Nothing
            For Each id As ObjectId In Atts
                Dim att As AttributeReference = TryCast(getObjectByObjectID(Tr, id), AttributeReference)
                If att IsNot Nothing AndAlso att.Tag.ToUpper Like TagPattern.ToUpper Then Return Tr.GetObject(id, Mode)
            Next
            Return Nothing
        End Function

        Public Shared Function BlockRefGetAttRef(Tr As Transaction, Atts As AttributeCollection, Tag As String, Mode As OpenMode) As AttributeReference
            Return BlockRefGetAttRefLike(Tr, Atts, likeLiteral(Tag), Mode)
        End Function

        Public Shared Function BlockRefGetAttRef(Tr As Transaction, BlockRefId As ObjectId, Tag As String, Mode As OpenMode) As AttributeReference
            Dim br As BlockReference = TryCast(getObjectByObjectID(Tr, BlockRefId), BlockReference)
            Return If(br Is Nothing, Nothing, BlockRefGetAttRef(Tr, br.AttributeCollection, Tag, Mode))
        End Function

        ''' <summary>The value of the attribute with Tag; "" when there is none.</summary>
        Public Shared Function BlockRefGetAttValue(Tr As Transaction, Atts As AttributeCollection, Tag As String) As String
            Return BlockRefGetAttValueLike(Tr, Atts, likeLiteral(Tag))
        End Function

        Public Shared Function BlockRefGetAttValueLike(Tr As Transaction, Atts As AttributeCollection, TagPattern As String) As String
            Dim att As AttributeReference = BlockRefGetAttRefLike(Tr, Atts, TagPattern, OpenMode.ForRead)
            Return If(att Is Nothing, "", If(att.TextString, ""))
        End Function

        ''' <summary>Sets the value of the attribute with Tag; nothing happens when there is none.</summary>
        Public Shared Sub BlockRefSetAttValue(Tr As Transaction, Atts As AttributeCollection, Tag As String, Value As String, Optional Flag1 As Boolean = False, Optional Flag2 As Boolean = False)
            Dim att As AttributeReference = BlockRefGetAttRef(Tr, Atts, Tag, OpenMode.ForWrite)
            If att IsNot Nothing Then att.TextString = Value
        End Sub

        ' A tag as a Like pattern that matches only itself.
        Private Shared Function likeLiteral(Tag As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(Tag, "[\[?*#]", "[$0]")
        End Function

        ''' <summary>
        ''' Inserts a reference of the block definition BlockName into Space, with the attributes of
        ''' the definition when WithAttributes is True. A missing definition adds a message of
        ''' MsgType and gives ObjectId.Null.
        ''' </summary>
        Public Shared Function BlockRefInsert(Tr As Transaction, Space As BlockTableRecord, BlockName As String, Position As Point3d, LayerId As ObjectId, Scale As Scale3d, Rotation As Double, WithAttributes As Boolean, MsgType As TORTERIOMessaging.MsgTypes) As ObjectId
            Dim bt As BlockTable = Tr.GetObject(Space.Database.BlockTableId, OpenMode.ForRead)
            ' A drawing file's name is inserted as the block named like the file.
            If Not bt.Has(BlockName) AndAlso IO.File.Exists(BlockName) Then Return BlockRefInsert(Tr, Nothing, Space, BlockName, Position, LayerId, Scale, Rotation, WithAttributes)
            If Not bt.Has(BlockName) Then
                TORTERIOMessaging.MessageAdd("Block definition '" & BlockName & "' not found", "TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert", Nothing, MsgType)
                Return ObjectId.Null
            End If
            Dim br As New BlockReference(Position, bt(BlockName)) With {.ScaleFactors = Scale, .Rotation = Rotation}
            If LayerId.IsValid Then br.LayerId = LayerId
            If Not Space.IsWriteEnabled Then Space.UpgradeOpen()
            Space.AppendEntity(br)
            Tr.AddNewlyCreatedDBObject(br, True)
            If WithAttributes Then
                For Each id As ObjectId In CType(Tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    Dim def As AttributeDefinition = TryCast(Tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                    If def Is Nothing OrElse def.Constant Then Continue For
                    Dim att As New AttributeReference
                    att.SetAttributeFromBlock(def, br.BlockTransform)
                    att.TextString = def.TextString
                    br.AttributeCollection.AppendAttribute(att)
                    Tr.AddNewlyCreatedDBObject(att, True)
                Next
            End If
            Return br.ObjectId
        End Function

        ''' <summary>
        ''' Inserts the drawing file as a block named like the file. The definition is made from the
        ''' file's model space the first time; later inserts reuse it.
        ''' </summary>
        Public Shared Function BlockRefInsert(Tr As Transaction, Doc As Document, Space As BlockTableRecord, BlockFileName As String, Position As Point3d, LayerId As ObjectId, Scale As Scale3d, Rotation As Double, WithAttributes As Boolean) As ObjectId
            Dim blockName As String = getFileName(BlockFileName, False)
            Dim bt As BlockTable = Tr.GetObject(Space.Database.BlockTableId, OpenMode.ForRead)
            If Not bt.Has(blockName) Then
                Dim def As New BlockTableRecord With {.Name = blockName}
                If Not bt.IsWriteEnabled Then bt.UpgradeOpen()
                bt.Add(def)
                Tr.AddNewlyCreatedDBObject(def, True)
                copyModelSpace(Tr, BlockFileName, def)
            End If
            Return BlockRefInsert(Tr, Space, blockName, Position, LayerId, Scale, Rotation, WithAttributes, TORTERIOMessaging.MsgTypes.Err)
        End Function

        ''' <summary>Appends copies of the model-space entities of the drawing file to the block definition Def.</summary>
        Friend Shared Sub copyModelSpace(Tr As Transaction, FileName As String, Def As BlockTableRecord)
            Using sideDb As New Database(False, True)
                sideDb.ReadDwgFile(FileName, IO.FileShare.Read, True, "")
                Using sideTr As Transaction = sideDb.TransactionManager.StartTransaction()
                    For Each id As ObjectId In getModelSpace(sideTr, sideDb, OpenMode.ForRead)
                        Dim ent As Entity = TryCast(sideTr.GetObject(id, OpenMode.ForRead), Entity)
                        ' Nested block references point into the file's own block table, so they stay out.
                        If ent Is Nothing OrElse TypeOf ent Is BlockReference Then Continue For
                        Dim copy As Entity = CType(ent.Clone(), Entity)
                        Def.AppendEntity(copy)
                        Tr.AddNewlyCreatedDBObject(copy, True)
                    Next
                End Using
            End Using
        End Sub

        ''' <summary>The full name of BlockName.dwg in the first of SearchDirs holding it (with their sub-folders when SubDirs is True); "" when none does.</summary>
        Public Shared Function BlockNameToFullName(Tr As Transaction, Doc As Document, BlockName As String, SearchDirs As String(), SubDirs As Boolean) As String
            For Each dir As String In SearchDirs
                If String.IsNullOrEmpty(dir) OrElse Not IO.Directory.Exists(dir) Then Continue For
                Dim found As String() = IO.Directory.GetFiles(dir, BlockName & ".dwg", If(SubDirs, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly))
                If found.Length > 0 Then Return found(0)
            Next
            Return ""
        End Function

        ''' <summary>Moves the reference and its attributes so that it stands at NewPosition.</summary>
        Public Shared Sub BlockRefMove(Tr As Transaction, BlockRef As BlockReference, NewPosition As Point3d)
            transform(BlockRef, Matrix3d.Displacement(BlockRef.Position.GetVectorTo(NewPosition)))
        End Sub

        ''' <summary>Scales the reference and its attributes by Factor about its insertion point.</summary>
        Public Shared Sub BlockRefScale(Tr As Transaction, BlockRef As BlockReference, Factor As Double)
            transform(BlockRef, Matrix3d.Scaling(Factor, BlockRef.Position))
        End Sub

        ' A block reference takes its attributes along when it is transformed.
        Private Shared Sub transform(BlockRef As BlockReference, M As Matrix3d)
            If Not BlockRef.IsWriteEnabled Then BlockRef.UpgradeOpen()
            BlockRef.TransformBy(M)
        End Sub

        ''' <summary>Puts each attribute back where its definition places it, keeping its value.</summary>
        Public Shared Sub BlockRefUpdateAttPositions(Tr As Transaction, BlockRef As BlockReference)
            Dim defs As New Dictionary(Of String, AttributeDefinition)(StringComparer.OrdinalIgnoreCase)
            For Each id As ObjectId In CType(Tr.GetObject(BlockRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim def As AttributeDefinition = TryCast(Tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
                If def IsNot Nothing Then defs(def.Tag) = def
            Next
            For Each id As ObjectId In BlockRef.AttributeCollection
                Dim att As AttributeReference = Tr.GetObject(id, OpenMode.ForWrite)
                If Not defs.ContainsKey(att.Tag) Then Continue For
                Dim value As String = att.TextString
                att.SetAttributeFromBlock(defs(att.Tag), BlockRef.BlockTransform)
                att.TextString = value
            Next
        End Sub

        ''' <summary>The name of the reference's block definition.</summary>
        Public Shared Function getBlockName(Tr As Transaction, BlockRef As BlockReference, Optional Flag As Boolean = True) As String
            Return CType(Tr.GetObject(BlockRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
        End Function
#End Region

#Region "Selections and picks"
        ' The filter of a selection: DXF types or block names, layers, and model space only.
        Private Shared Function makeFilter(TypeCode As Integer, Names As String, LayerNames As String, ModelSpaceOnly As Boolean) As SelectionFilter
            Dim values As New List(Of TypedValue)
            If TypeCode = 2 Then values.Add(New TypedValue(0, "INSERT"))
            If Names <> "" Then values.Add(New TypedValue(TypeCode, Names))
            If LayerNames <> "" Then values.Add(New TypedValue(8, LayerNames))
            If ModelSpaceOnly Then values.Add(New TypedValue(410, "Model"))
            Return New SelectionFilter(values.ToArray)
        End Function

        ' Asks the user with PromptStr when Interactive is True, else takes every matching object.
        Private Shared Function getSelection(Ed As Editor, Filter As SelectionFilter, Interactive As Boolean, PromptStr As String) As SelectionSet
            Dim res As PromptSelectionResult
            If Interactive Then
                res = Ed.GetSelection(New PromptSelectionOptions With {.MessageForAdding = PromptStr}, Filter)
            Else
                res = Ed.SelectAll(Filter)
            End If
            Return If(res.Status = PromptStatus.OK, res.Value, Nothing)
        End Function

        ''' <summary>The objects of the comma-separated DXF types on the layers (wildcards allowed); Nothing when none or cancelled.</summary>
        Public Shared Function getSelectionSet_ByObjectType(Ed As Editor, ObjectTypes As String, LayerNames As String, ModelSpaceOnly As Boolean, Interactive As Boolean, Optional PromptStr As String = "") As SelectionSet
            Return getSelection(Ed, makeFilter(0, ObjectTypes, LayerNames, ModelSpaceOnly), Interactive, PromptStr)
        End Function

        ''' <summary>The block references of the comma-separated block names on the layers (wildcards allowed).</summary>
        Public Shared Function getSelectionSet_ByBlockNames(Ed As Editor, BlockNames As String, LayerNames As String, ModelSpaceOnly As Boolean, Interactive As Boolean, Optional PromptStr As String = "") As SelectionSet
            Return getSelection(Ed, makeFilter(2, BlockNames, LayerNames, ModelSpaceOnly), Interactive, PromptStr)
        End Function

        ''' <summary>The objects on the layers that the fence through FencePoints crosses.</summary>
        Public Shared Function getSelectionSet_Fence(Ed As Editor, LayerNames As String, ModelSpaceOnly As Boolean, FencePoints As Point3dCollection) As SelectionSet
            Dim res As PromptSelectionResult = Ed.SelectFence(FencePoints, makeFilter(0, "", LayerNames, ModelSpaceOnly))
            Return If(res.Status = PromptStatus.OK, res.Value, Nothing)
        End Function

        ''' <summary>The ids of the objects crossing the square of half-width Tolerance about Pnt; empty when none.</summary>
        Public Shared Function getSelectionSet_atPoint(Ed As Editor, Pnt As Point3d, Tolerance As Double) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            Dim d As New Vector3d(Tolerance, Tolerance, 0)
            Dim res As PromptSelectionResult = Ed.SelectCrossingWindow(Pnt - d, Pnt + d)
            If res.Status = PromptStatus.OK Then
                For Each id As ObjectId In res.Value.GetObjectIds
                    ids.Add(id)
                Next
            End If
            Return ids
        End Function

        ''' <summary>
        ''' Asks the user to pick one object whose .NET type name is one of TypeNames, again after a
        ''' wrong pick. Gives it opened in Mode and the pick point, or Nothing when cancelled.
        ''' </summary>
        Public Shared Function selectSingle_byGeomName(Tr As Transaction, Doc As Document, PromptStr As String, TypeNames As String(), Optional Mode As OpenMode = OpenMode.ForRead, Optional Value6 As Integer = -1, Optional ByRef PickedPoint As Point3d = Nothing) As DBObject
            Do
                Dim res As PromptEntityResult = Doc.Editor.GetEntity(New PromptEntityOptions(PromptStr))
                If res.Status <> PromptStatus.OK Then Return Nothing
                Dim obj As DBObject = Tr.GetObject(res.ObjectId, Mode)
                If TypeNames.Contains(obj.GetType.ToString) Then
                    PickedPoint = res.PickedPoint
                    Return obj
                End If
                Doc.Editor.WriteMessage(vbLf & "Wrong object type")
            Loop
        End Function

        Public Shared Function selectSingle_byGeomName(Tr As Transaction, Doc As Document, PromptStr As String, TypeName As String, Optional Mode As OpenMode = OpenMode.ForRead, Optional Value6 As Integer = -1, Optional ByRef PickedPoint As Point3d = Nothing) As DBObject
            Return selectSingle_byGeomName(Tr, Doc, PromptStr, {TypeName}, Mode, Value6, PickedPoint)
        End Function

        ''' <summary>As selectSingle_byGeomName, for an object nested in a block (an attribute); RejectMsg tells of a wrong pick.</summary>
        Public Shared Function selectSingleNested_byGeomName(Tr As Transaction, Doc As Document, PromptStr As String, TypeName As String, Optional Mode As OpenMode = OpenMode.ForRead, Optional RejectMsg As String = "") As DBObject
            Do
                Dim res As PromptNestedEntityResult = Doc.Editor.GetNestedEntity(New PromptNestedEntityOptions(PromptStr))
                If res.Status <> PromptStatus.OK Then Return Nothing
                Dim obj As DBObject = Tr.GetObject(res.ObjectId, Mode)
                If obj.GetType.ToString = TypeName Then Return obj
                Doc.Editor.WriteMessage(vbLf & If(RejectMsg = "", "Wrong object type", RejectMsg))
            Loop
        End Function

        ''' <summary>Asks for a point, rubber-banded from BasePoint; True with ResultPoint on OK.</summary>
        Public Shared Function getVector(Ed As Editor, PromptStr As String, ByRef BasePoint As Point3d, ByRef ResultPoint As Point3d) As Boolean
            Dim res As PromptPointResult = Ed.GetPoint(New PromptPointOptions(PromptStr) With {.UseBasePoint = True, .BasePoint = BasePoint})
            If res.Status <> PromptStatus.OK Then Return False
            ResultPoint = res.Value
            Return True
        End Function

        ''' <summary>Asks for a base point and then a second point from it; True with both on OK.</summary>
        Public Shared Function getVector(Ed As Editor, PromptStr1 As String, PromptStr2 As String, ByRef BasePoint As Point3d, ByRef ResultPoint As Point3d) As Boolean
            Dim res As PromptPointResult = Ed.GetPoint(New PromptPointOptions(PromptStr1))
            If res.Status <> PromptStatus.OK Then Return False
            BasePoint = res.Value
            Return getVector(Ed, PromptStr2, BasePoint, ResultPoint)
        End Function

        ''' <summary>Asks for two window corners and adds them to Points; True on OK.</summary>
        Public Shared Function getWindow(Ed As Editor, PromptStr1 As String, PromptStr2 As String, ByRef Points As Point3dCollection) As Boolean
            Dim res1 As PromptPointResult = Ed.GetPoint(New PromptPointOptions(PromptStr1))
            If res1.Status <> PromptStatus.OK Then Return False
            Dim res2 As PromptPointResult = Ed.GetCorner(New PromptCornerOptions(PromptStr2, res1.Value))
            If res2.Status <> PromptStatus.OK Then Return False
            Points.Add(res1.Value)
            Points.Add(res2.Value)
            Return True
        End Function
#End Region

#Region "Geometry"
        ''' <summary>The drawing extents as {minX, minY, maxX, maxY}.</summary>
        Public Shared Function getExtents(Db As Database, Flag As Boolean) As Double()
            Return {Db.Extmin.X, Db.Extmin.Y, Db.Extmax.X, Db.Extmax.Y}
        End Function

        ''' <summary>The extents of Ent; False when it has none.</summary>
        Public Shared Function getObjectExtents(Ent As Entity, ByRef MinPoint As Point3d, ByRef MaxPoint As Point3d) As Boolean
            Try
                Dim ext As Extents3d = Ent.GeometricExtents
                MinPoint = ext.MinPoint
                MaxPoint = ext.MaxPoint
                Return True
            Catch ex As Teigha.Runtime.Exception
                Return False
            End Try
        End Function

        ''' <summary>The visible insertion point: Position for left-aligned text, AlignmentPoint otherwise.</summary>
        Public Shared Function getTextPositionPoint(TextObj As DBText) As Point3d
            Return If(TextObj.HorizontalMode = TextHorizontalMode.TextLeft AndAlso TextObj.VerticalMode = TextVerticalMode.TextBase, TextObj.Position, TextObj.AlignmentPoint)
        End Function

        ''' <summary>The angle of P1 to P2 in radians, 0 to 2 pi.</summary>
        Public Shared Function getAngle(P1 As Point3d, P2 As Point3d) As Double
            Dim a As Double = Math.Atan2(P2.Y - P1.Y, P2.X - P1.X)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function

        Public Shared Function getPolarPoint(BasePoint As Point3d, Distance As Double, Angle As Double) As Point3d
            Return New Point3d(BasePoint.X + Distance * Math.Cos(Angle), BasePoint.Y + Distance * Math.Sin(Angle), BasePoint.Z)
        End Function

        Public Shared Function getIntersectPoints(Ent1 As Entity, Ent2 As Entity, Mode As Intersect) As Point3dCollection
            Dim pts As New Point3dCollection
            Ent1.IntersectWith(Ent2, Mode, pts, IntPtr.Zero, IntPtr.Zero)
            Return pts
        End Function

        Public Shared Function getNearestPointInCollection(Pnt As Point3d, Pnts As Point3dCollection) As Point3d
            Dim best As Point3d = Pnts(0)
            For Each p As Point3d In Pnts
                If Pnt.DistanceTo(p) < Pnt.DistanceTo(best) Then best = p
            Next
            Return best
        End Function
#End Region

#Region "Files"
        ' The position of the last folder separator (\ or /), -1 when there is none.
        Private Shared Function lastSeparator(FullFileName As String) As Integer
            Return FullFileName.LastIndexOfAny({"\"c, "/"c})
        End Function

        ''' <summary>The file name of a path, with or without its extension.</summary>
        Public Shared Function getFileName(FullFileName As String, WithExtension As Boolean) As String
            Dim name As String = FullFileName.Substring(lastSeparator(FullFileName) + 1)
            Dim dot As Integer = name.LastIndexOf("."c)
            Return If(WithExtension OrElse dot < 0, name, name.Substring(0, dot))
        End Function

        ''' <summary>The folder part of a path, "" when there is none.</summary>
        Public Shared Function getDirName(FullFileName As String) As String
            Return FullFileName.Substring(0, Math.Max(lastSeparator(FullFileName), 0))
        End Function

        ''' <summary>Adds the full names of the xrefs of the drawing file (relative ones taken from its folder); False when it can't be read.</summary>
        Public Shared Function getXRefFullnamesInDwg(FullFileName As String, ByRef XRefColl As Microsoft.VisualBasic.Collection) As Boolean
            Try
                Using db As New Database(False, True)
                    db.ReadDwgFile(FullFileName, IO.FileShare.Read, True, "")
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        For Each id As ObjectId In CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                            Dim btr As BlockTableRecord = tr.GetObject(id, OpenMode.ForRead)
                            If Not btr.IsFromExternalReference Then Continue For
                            Dim path As String = btr.PathName
                            If Not IO.Path.IsPathRooted(path) AndAlso Not path Like "?:*" Then path = IO.Path.Combine(getDirName(FullFileName), path)
                            XRefColl.Add(path)
                        Next
                    End Using
                End Using
                Return True
            Catch ex As System.Exception
                TORTERIOMessaging.MessageAdd("Error reading the xrefs of '" & FullFileName & "'", "TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.getXRefFullnamesInDwg", ex)
                Return False
            End Try
        End Function
#End Region
    End Class
End Namespace
