' Working replacement for the maker's library, namespace TORTERIO.TORTERIOAcadConn: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class AcadVersionSpecific
        Public Shared Function acedSetCurrentVPort(VpPtr As IntPtr) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function acedEvaluateLisp(LispExpr As String, ByRef Result As IntPtr) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function getAcadDocCOM(Doc As Document, Flag As Boolean) As BricscadApp.AcadDocument
            Throw New NotImplementedException()
        End Function
        Public Shared Function getAppWindowLocation(Win As Bricscad.Windows.Window) As System.Drawing.Point
            Throw New NotImplementedException()
        End Function
        Public Shared Function getAppWindowSize(Win As Bricscad.Windows.Window) As System.Drawing.Size
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class OMVspecific
        Public Shared Function getSkAttributes(Tr As Transaction, Db As Database) As AttributeCollection
            Throw New NotImplementedException()
        End Function
        Public Shared Function getSkBlockRefID(Tr As Transaction, Db As Database) As ObjectId
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class TORTERIOAcadTextLesbar
        Public Shared Function TextLesbar(CfgFileName As String, Flag1 As Boolean, Flag2 As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class TORTERIOAcConn
        Public Shared Function AcConnect() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Sub AcDisConnect()
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub AcSendCommand(Command As String)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub AcSendCommandPrompt()
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub AcSendMessage(Msg As String, Optional Flag1 As Boolean = True, Optional Flag2 As Boolean = False, Optional Flag3 As Boolean = True)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub AcSetFocus()
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub PaletteSetUnDock(PalSet As Bricscad.Windows.PaletteSet)
            Throw New NotImplementedException()
        End Sub
        Public Shared Function running32BIT(Flag As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared ReadOnly Property AcadAppCOM As BricscadApp.AcadApplication
        Public Shared ReadOnly Property AcadDocCOM As BricscadApp.AcadDocument
        Public Shared ReadOnly Property AcadDocCOLL As DocumentCollection
        Public Shared ReadOnly Property AcadDocument_Current As Document
        Public Shared ReadOnly Property AcadDocEditor_Current As Editor
        Public Shared ReadOnly Property AcadDocDatabase_Current As Database
        Public Shared ReadOnly Property AcadApp_VersionMain As String
        Public Shared ReadOnly Property AcadApp_VersionMinor As String
    End Class

    Public Class TORTERIOAcLayout
        Public Shared Function ViewportFreezeLayer(Tr As Transaction, ViewportId As ObjectId, LayerName As String) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class TORTERIOAcTools
        Public Shared Function BlockNameToFullName(Tr As Transaction, Doc As Document, BlockName As String, SearchDirs As String(), Flag As Boolean) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefGetAttRef(Tr As Transaction, Atts As AttributeCollection, Tag As String, Mode As OpenMode) As AttributeReference
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefGetAttRef(Tr As Transaction, BlockRefId As ObjectId, Tag As String, Mode As OpenMode) As AttributeReference
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefGetAttRefLike(Tr As Transaction, Atts As AttributeCollection, TagPattern As String, Mode As OpenMode) As AttributeReference
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefGetAttValue(Tr As Transaction, Atts As AttributeCollection, Tag As String) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefGetAttValueLike(Tr As Transaction, Atts As AttributeCollection, TagPattern As String) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefInsert(Tr As Transaction, Space As BlockTableRecord, BlockName As String, Position As Point3d, LayerId As ObjectId, Scale As Scale3d, Rotation As Double, Flag As Boolean, MsgType As TORTERIO.TORTERIOTools.TORTERIOMessaging.MsgTypes) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Shared Function BlockRefInsert(Tr As Transaction, Doc As Document, Space As BlockTableRecord, BlockFileName As String, Position As Point3d, LayerId As ObjectId, Scale As Scale3d, Rotation As Double, Flag As Boolean) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Shared Sub BlockRefMove(Tr As Transaction, BlockRef As BlockReference, NewPosition As Point3d)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub BlockRefScale(Tr As Transaction, BlockRef As BlockReference, Factor As Double)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub BlockRefSetAttValue(Tr As Transaction, Atts As AttributeCollection, Tag As String, Value As String, Optional Flag1 As Boolean = False, Optional Flag2 As Boolean = False)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub BlockRefUpdateAttPositions(Tr As Transaction, BlockRef As BlockReference)
            Throw New NotImplementedException()
        End Sub
        Public Shared Function createLayer(Tr As Transaction, Db As Database, LayerName As String, Optional ColorIndex As Short = 7, Optional LineWeight As LineWeight = LineWeight.ByLayer, Optional Value6 As Double = 0, Optional Linetype As String = "", Optional Flag8 As Boolean = False, Optional Flag9 As Boolean = True, Optional Value10 As Short = 0) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Shared Function getAngle(P1 As Point3d, P2 As Point3d) As Double
            Throw New NotImplementedException()
        End Function
        Public Shared Function getBlockName(Tr As Transaction, BlockRef As BlockReference, Optional Flag As Boolean = True) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function getDirName(FullFileName As String) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function getFileName(FullFileName As String, WithExtension As Boolean) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function getEntityByObjectID(Tr As Transaction, Id As ObjectId, Mode As OpenMode) As Entity
            Throw New NotImplementedException()
        End Function
        Public Shared Function getExtents(Db As Database, Flag As Boolean) As Double()
            Throw New NotImplementedException()
        End Function
        Public Shared Function getIntersectPoints(Ent1 As Entity, Ent2 As Entity, Mode As Intersect) As Point3dCollection
            Throw New NotImplementedException()
        End Function
        Public Shared Function getLinetypeDef(Tr As Transaction, Db As Database, LinetypeName As String, Mode As OpenMode) As LinetypeTableRecord
            Throw New NotImplementedException()
        End Function
        Public Shared Function getModelSpace(Tr As Transaction, Db As Database, Mode As OpenMode) As BlockTableRecord
            Throw New NotImplementedException()
        End Function
        Public Shared Function getNearestPointInCollection(Pnt As Point3d, Pnts As Point3dCollection) As Point3d
            Throw New NotImplementedException()
        End Function
        Public Shared Function getObjectByObjectID(Tr As Transaction, Id As ObjectId, Optional Mode As OpenMode = OpenMode.ForRead) As DBObject
            Throw New NotImplementedException()
        End Function
        Public Shared Function getObjectExtents(Ent As Entity, ByRef MinPoint As Point3d, ByRef MaxPoint As Point3d) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function getPolarPoint(BasePoint As Point3d, Distance As Double, Angle As Double) As Point3d
            Throw New NotImplementedException()
        End Function
        Public Shared Function getSelectionSet_atPoint(Ed As Editor, Pnt As Point3d, Tolerance As Double) As ObjectIdCollection
            Throw New NotImplementedException()
        End Function
        Public Shared Function getSelectionSet_ByBlockNames(Ed As Editor, BlockNames As String, LayerNames As String, Flag1 As Boolean, Flag2 As Boolean, Optional PromptStr As String = "") As SelectionSet
            Throw New NotImplementedException()
        End Function
        Public Shared Function getSelectionSet_ByObjectType(Ed As Editor, ObjectTypes As String, LayerNames As String, Flag1 As Boolean, Flag2 As Boolean, Optional PromptStr As String = "") As SelectionSet
            Throw New NotImplementedException()
        End Function
        Public Shared Function getSelectionSet_Fence(Ed As Editor, LayerNames As String, Flag As Boolean, FencePoints As Point3dCollection) As SelectionSet
            Throw New NotImplementedException()
        End Function
        Public Shared Function getTextPositionPoint(TextObj As DBText) As Point3d
            Throw New NotImplementedException()
        End Function
        Public Shared Function getTiffCoords(Obj As DBObject, PlotOrigin As Point3d, PlotSizePixel As Double(), ScaleToPixel As Double) As Point3d
            Throw New NotImplementedException()
        End Function
        Public Shared Function getVector(Ed As Editor, PromptStr As String, ByRef BasePoint As Point3d, ByRef ResultPoint As Point3d) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function getVector(Ed As Editor, PromptStr1 As String, PromptStr2 As String, ByRef BasePoint As Point3d, ByRef ResultPoint As Point3d) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function getWindow(Ed As Editor, PromptStr1 As String, PromptStr2 As String, ByRef Points As Point3dCollection) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function getXRefFullnamesInDwg(FullFileName As String, ByRef XRefColl As Microsoft.VisualBasic.Collection) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Function selectSingle_byGeomName(Tr As Transaction, Doc As Document, PromptStr As String, TypeName As String, Optional Mode As OpenMode = OpenMode.ForRead, Optional Value6 As Integer = -1, Optional ByRef PickedPoint As Point3d = Nothing) As DBObject
            Throw New NotImplementedException()
        End Function
        Public Shared Function selectSingle_byGeomName(Tr As Transaction, Doc As Document, PromptStr As String, TypeNames As String(), Optional Mode As OpenMode = OpenMode.ForRead, Optional Value6 As Integer = -1, Optional ByRef PickedPoint As Point3d = Nothing) As DBObject
            Throw New NotImplementedException()
        End Function
        Public Shared Function selectSingleNested_byGeomName(Tr As Transaction, Doc As Document, PromptStr As String, TypeName As String, Optional Mode As OpenMode = OpenMode.ForRead, Optional RejectMsg As String = "") As DBObject
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class TORTERIODwgCompare
        Public Shared Function markEntitiesMS(Db As Database, Str As String) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
