' Stand-in for the CAD host's API, namespace Teigha.DatabaseServices: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Teigha.DatabaseServices
    Public Class AttributeCollection
        Inherits Teigha.Runtime.RXObject
        Implements System.Collections.IEnumerable
        Public ReadOnly Property Count As Integer
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Function AppendAttribute(attr As AttributeReference) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class AttributeDefinition
        Inherits Teigha.DatabaseServices.DBText
        Public Property Tag As String
    End Class

    Public Class AttributeReference
        Inherits Teigha.DatabaseServices.DBText
        Public Property Tag As String
        Public Property Invisible As Boolean
    End Class

    Public Class BlockReference
        Inherits Teigha.DatabaseServices.Entity
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
        End Sub
        Public Property Position As Point3d
        Public Property ScaleFactors As Scale3d
        Public Property Name As String
        Public ReadOnly Property BlockTableRecord As ObjectId
        Public ReadOnly Property AttributeCollection As AttributeCollection
    End Class

    Public Class BlockTable
        Inherits Teigha.DatabaseServices.SymbolTable
    End Class

    Public Class BlockTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Implements System.Collections.IEnumerable
        Public ReadOnly Property IsLayout As Boolean
        Public ReadOnly Property IsFromExternalReference As Boolean
        Public ReadOnly Property IsFromOverlayReference As Boolean
        Public Property PathName As String
        Public ReadOnly Property LayoutId As ObjectId
        Public Function AppendEntity(entity As Entity) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Function GetXrefDatabase(includeErased As Boolean) As Database
            Throw New NotImplementedException()
        End Function
        Public Function GetBlockReferenceIds(directOnly As Boolean, includeErased As Boolean) As ObjectIdCollection
            Throw New NotImplementedException()
        End Function
        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Function GetEnumerator() As BlockTableRecordEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class BlockTableRecordEnumerator
        Implements System.Collections.IEnumerator, System.IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Private ReadOnly Property CurrentObject As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Sub Reset() Implements IEnumerator.Reset
        End Sub
        Public ReadOnly Property Current As ObjectId
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Throw New NotImplementedException()
        End Function
    End Class

    Public MustInherit Class Curve
        Inherits Teigha.DatabaseServices.Entity
        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d
        Public Function GetDistAtPoint(point As Point3d) As Double
            Throw New NotImplementedException()
        End Function
        Public Function GetPointAtDist(value As Double) As Point3d
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Database
        Inherits Teigha.Runtime.DisposableWrapper
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
        End Sub
        Public ReadOnly Property Filename As String
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property LayoutDictionaryId As ObjectId
        Public ReadOnly Property CurrentSpaceId As ObjectId
        Public Property Clayer As ObjectId
        Public ReadOnly Property TransactionManager As TransactionManager
        Public ReadOnly Property Extmin As Point3d
        Public ReadOnly Property Extmax As Point3d
        Public Sub ReadDwgFile(fileName As String, mode As System.IO.FileShare, allowCPConversion As Boolean, password As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            Throw New NotImplementedException()
        End Sub
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub Save()
            Throw New NotImplementedException()
        End Sub
        Public Function AttachXref(fileName As String, blockName As String) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Sub LoadLineTypeFile(lineTypeName As String, fileName As String)
            Throw New NotImplementedException()
        End Sub
        Public Property Insunits As UnitsValue
        Public Property Orthomode As Boolean
        Public Property Mirrtext As Boolean
        Public Property Cecolor As Teigha.Colors.Color
        Public Property Celtype As ObjectId
        Public Property Celtscale As Double
        Public Sub CloseInput(closeFile As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public Event ObjectAppended As ObjectEventHandler
        Public Event ObjectModified As ObjectEventHandler
    End Class

    Public Class DBDictionary
        Inherits Teigha.DatabaseServices.DBObject
        Implements System.Collections.IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
        Public Function GetAt(key As String) As ObjectId
            Throw New NotImplementedException()
        End Function
    End Class

    Public MustInherit Class DBObject
        Inherits Teigha.DatabaseServices.Drawable
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property OwnerId As ObjectId
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Handle As Handle
        Public ReadOnly Property IsWriteEnabled As Boolean
        Public ReadOnly Property AcadObject As Object
        Public Sub UpgradeOpen()
            Throw New NotImplementedException()
        End Sub
        Public Sub [Erase]()
            Throw New NotImplementedException()
        End Sub
        Public Sub [Erase](eraseIt As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public ReadOnly Property IsAProxy As Boolean
    End Class

    Public Class DBObjectCollection
        Inherits Teigha.Runtime.DisposableWrapper
        Implements System.Collections.IEnumerable
        Public Sub New()
        End Sub
        Public ReadOnly Property Count As Integer
        Default Public Property Item(index As Integer) As DBObject
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As DBObject)
                Throw New NotImplementedException()
            End Set
        End Property
        Public Function Add(o As DBObject) As Integer
            Throw New NotImplementedException()
        End Function
        Public Sub Remove(o As DBObject)
            Throw New NotImplementedException()
        End Sub
        Public Sub RemoveAt(index As Integer)
            Throw New NotImplementedException()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class DBText
        Inherits Teigha.DatabaseServices.Entity
        Public Property TextString As String
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double
        Public Property WidthFactor As Double
        Public Property Rotation As Double
        Public Property HorizontalMode As TextHorizontalMode
    End Class

    Public Enum DwgVersion
        Current = 0
    End Enum

    Public MustInherit Class Entity
        Inherits Teigha.DatabaseServices.DBObject
        Public Property Layer As String
        Public Property LayerId As ObjectId
        Public Property Color As Teigha.Colors.Color
        Public Property ColorIndex As Integer
        Public Property Linetype As String
        Public Property Visible As Boolean
        Public Sub TransformBy(m As Matrix3d)
            Throw New NotImplementedException()
        End Sub
        Public Sub Explode(entitySet As DBObjectCollection)
            Throw New NotImplementedException()
        End Sub
        Public Sub Draw()
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Structure Extents3d
        Public Sub New(min As Point3d, max As Point3d)
        End Sub
        Public ReadOnly Property MinPoint As Point3d
    End Structure

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
    End Structure

    Public Class HostApplicationServices
        Public Shared Property WorkingDatabase As Database
    End Class

    Public Enum Intersect
        OnBothOperands = 0
        ExtendArgument = 2
    End Enum

    Public Class LayerTable
        Inherits Teigha.DatabaseServices.SymbolTable
    End Class

    Public Class LayerTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Public Property Color As Teigha.Colors.Color
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
        Public Property IsOff As Boolean
    End Class

    Public Class Layout
        Inherits Teigha.DatabaseServices.PlotSettings
        Public ReadOnly Property TabSelected As Boolean
        Public ReadOnly Property BlockTableRecordId As ObjectId
        Public Function GetViewports() As ObjectIdCollection
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class LayoutManager
        Inherits Teigha.Runtime.RXObject
        Public Shared ReadOnly Property Current As LayoutManager
        Public Property CurrentLayout As String
        Public Function CreateLayout(newName As String) As ObjectId
            Throw New NotImplementedException()
        End Function
        Public Sub DeleteLayout(delName As String)
            Throw New NotImplementedException()
        End Sub
        Public Function GetLayoutId(name As String) As ObjectId
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Line
        Inherits Teigha.DatabaseServices.Curve
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
        End Sub
    End Class

    Public Class LinetypeTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
    End Class

    Public Enum LineWeight
        ByLayer = -1
    End Enum

    Public Class MText
        Inherits Teigha.DatabaseServices.Entity
        Public Property Contents As String
        Public ReadOnly Property Text As String
        Public Property Location As Point3d
    End Class

    Public Class ObjectEventArgs
        Inherits System.EventArgs
        Public ReadOnly Property DBObject As DBObject
    End Class

    Public Structure ObjectId
        Public Shared ReadOnly Property Null As ObjectId
        Public ReadOnly Property IsNull As Boolean
        Public ReadOnly Property IsValid As Boolean
        Public ReadOnly Property IsErased As Boolean
        Public ReadOnly Property ObjectClass As RXClass
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Handle As Handle
        Public Function GetObject(mode As OpenMode) As DBObject
            Throw New NotImplementedException()
        End Function
        Public Overrides Function ToString() As String
            Throw New NotImplementedException()
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits Teigha.Runtime.DisposableWrapper
        Implements System.Collections.IEnumerable
        Public Sub New()
        End Sub
        Public ReadOnly Property Count As Integer
        Default Public Property Item(index As Integer) As ObjectId
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As ObjectId)
                Throw New NotImplementedException()
            End Set
        End Property
        Public Function Add(id As ObjectId) As Integer
            Throw New NotImplementedException()
        End Function
        Public Sub Remove(id As ObjectId)
            Throw New NotImplementedException()
        End Sub
        Public Function Contains(id As ObjectId) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Sub Clear()
            Throw New NotImplementedException()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum PlotPaperUnit
        Millimeters = 1
        Pixels = 2
    End Enum

    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
    End Enum

    Public Class PlotSettings
        Inherits Teigha.DatabaseServices.DBObject
        Protected Sub New()
        End Sub
        Public Sub New(modelType As Boolean)
        End Sub
        Public ReadOnly Property PlotPaperUnits As PlotPaperUnit
        Public ReadOnly Property PlotPaperSize As Point2d
        Public ReadOnly Property ModelType As Boolean
        Public Property ScaleLineweights As Boolean
        Public Property PrintLineweights As Boolean
        Public Property PlotPlotStyles As Boolean
    End Class

    Public Class PlotSettingsValidator
        Inherits Teigha.Runtime.RXObject
        Public Shared ReadOnly Property Current As PlotSettingsValidator
        Public Sub SetPlotConfigurationName(plotSet As PlotSettings, plotDeviceName As String, mediaName As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetPlotPaperUnits(plotSet As PlotSettings, plotPaperUnit As PlotPaperUnit)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetPlotRotation(plotSet As PlotSettings, plotRotation As PlotRotation)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetPlotType(plotSet As PlotSettings, plotType As PlotType)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetUseStandardScale(plotSet As PlotSettings, useStandard As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetCurrentStyleSheet(plotSet As PlotSettings, styleSheetName As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub SetZoomToPaperOnUpdate(plotSet As PlotSettings, zoomToPaperOnUpdate As Boolean)
            Throw New NotImplementedException()
        End Sub
        Public Function GetCanonicalMediaNameList(plotSet As PlotSettings) As System.Collections.Specialized.StringCollection
            Throw New NotImplementedException()
        End Function
        Public Function GetPlotDeviceList() As System.Collections.Specialized.StringCollection
            Throw New NotImplementedException()
        End Function
        Public Function GetLocaleMediaName(plotSet As PlotSettings, index As Integer) As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Enum PlotType
        Extents = 1
    End Enum

    Public Class SequenceEnd
        Inherits Teigha.DatabaseServices.DBObject
    End Class

    Public MustInherit Class SymbolTable
        Inherits Teigha.DatabaseServices.DBObject
        Implements System.Collections.IEnumerable
        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Throw New NotImplementedException()
        End Function
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits Teigha.DatabaseServices.DBObject
        Public Property Name As String
        Public ReadOnly Property IsDependent As Boolean
        Public ReadOnly Property IsResolved As Boolean
    End Class

    Public Enum TextHorizontalMode
        TextFit = 5
    End Enum

    Public Class TextStyleTable
        Inherits Teigha.DatabaseServices.SymbolTable
    End Class

    Public Class TextStyleTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Public Property FileName As String
        Public Property Font As Teigha.GraphicsInterface.FontDescriptor
    End Class

    Public Class Transaction
        Inherits Teigha.Runtime.RXObject
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Throw New NotImplementedException()
        End Function
        Public Sub Commit()
            Throw New NotImplementedException()
        End Sub
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class TransactionManager
        Inherits Teigha.Runtime.RXObject
        Public Function StartTransaction() As Transaction
            Throw New NotImplementedException()
        End Function
        Public ReadOnly Property TopTransaction As Transaction
        Public ReadOnly Property NumberOfActiveTransactions As Integer
    End Class

    Public Class Viewport
        Inherits Teigha.DatabaseServices.Entity
        Public Sub New()
        End Sub
        Public Property CenterPoint As Point3d
        Public Property Width As Double
        Public Property Height As Double
        Public Property ViewCenter As Point2d
        Public Property ViewDirection As Vector3d
        Public Property CustomScale As Double
        Public Property [On] As Boolean
        Public ReadOnly Property Number As Integer
    End Class

    Public Class ViewTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Public Sub New()
        End Sub
        Public Property CenterPoint As Point2d
        Public Property Height As Double
        Public Property Width As Double
    End Class

    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)
    Public Enum UnitsValue
        Undefined = 0
        Millimeters = 4
    End Enum
    Public MustInherit Class Drawable
        Inherits Teigha.Runtime.RXObject
    End Class
End Namespace
