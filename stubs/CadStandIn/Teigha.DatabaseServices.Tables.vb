' Stand-in for the CAD host's API, namespace Teigha.DatabaseServices (tables): symbol tables and
' records (blocks, xrefs, layers, text styles, linetypes, views), the layout dictionary, layouts,
' plot settings and their validator.
Imports Teigha.Geometry
Imports Teigha.Runtime
Namespace Global.Teigha.DatabaseServices
    ''' <summary>A table of named records; names compare without case, erased records are skipped.</summary>
    Public MustInherit Class SymbolTable
        Inherits Teigha.DatabaseServices.DBObject
        Implements System.Collections.IEnumerable
        Friend Records As New List(Of ObjectId)

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim id = Find(key)
                If id.IsNull Then Throw New Teigha.Runtime.Exception("eKeyNotFound: " & key)
                Return id
            End Get
        End Property
        Public Function Has(key As String) As Boolean
            Return Not Find(key).IsNull
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return Records.Contains(id) AndAlso Not id.IsErased
        End Function
        Public Function Add(record As SymbolTableRecord) As ObjectId
            If Database Is Nothing Then Throw New Teigha.Runtime.Exception("eNoDatabase")
            If Has(record.Name) Then Throw New Teigha.Runtime.Exception("eDuplicateRecordName: " & record.Name)
            Touch()
            Dim id = Database.AddObject(record, Me.Id)
            Records.Add(id)
            Return id
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records.Where(Function(r) r.IsValid AndAlso Not r.IsErased).ToList().GetEnumerator()
        End Function
        Private Function Find(name As String) As ObjectId
            For Each r In Records
                Dim rec = TryCast(r.Target, SymbolTableRecord)
                If rec IsNot Nothing AndAlso Not rec.IsErased AndAlso String.Equals(rec.Name, name, StringComparison.OrdinalIgnoreCase) Then Return r
            Next
            Return ObjectId.Null
        End Function
        Friend Overrides Sub File(f As DwgFiler)
            f.Item("Records", Records)
        End Sub
    End Class

    Public Class BlockTable
        Inherits Teigha.DatabaseServices.SymbolTable
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "BLOCKTABLE"
            End Get
        End Property
    End Class

    Public Class LayerTable
        Inherits Teigha.DatabaseServices.SymbolTable
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LAYERTABLE"
            End Get
        End Property
    End Class

    Public Class TextStyleTable
        Inherits Teigha.DatabaseServices.SymbolTable
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "STYLETABLE"
            End Get
        End Property
    End Class

    Public Class LinetypeTable
        Inherits Teigha.DatabaseServices.SymbolTable
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LTYPETABLE"
            End Get
        End Property
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits Teigha.DatabaseServices.DBObject
        Friend NameValue As String = ""
        ''' <summary>Set when the xref that a dependent record ("XREF|NAME") comes from was found and read.</summary>
        Friend ResolvedValue As Boolean
        Public Property Name As String
            Get
                Return NameValue
            End Get
            Set(value As String)
                NameValue = value
            End Set
        End Property
        ''' <summary>True for records that come from an xref ("XREF|NAME").</summary>
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return NameValue.Contains("|")
            End Get
        End Property
        Public Overridable ReadOnly Property IsResolved As Boolean
            Get
                Return Not IsDependent OrElse ResolvedValue
            End Get
        End Property
        Friend Overrides Sub File(f As DwgFiler)
            f.Item("Name", NameValue)
        End Sub
    End Class

    ''' <summary>A block definition, model or paper space (IsLayout), or an xref (PathName).</summary>
    Public Class BlockTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Implements System.Collections.IEnumerable
        Public Shared ReadOnly ModelSpace As String = "*Model_Space"
        Public Shared ReadOnly PaperSpace As String = "*Paper_Space"
        Friend EntityIds As New List(Of ObjectId)
        Friend PathValue As String = ""
        Friend XrefFlag As Boolean
        Friend OverlayFlag As Boolean
        Friend LayoutIdValue As ObjectId
        ''' <summary>The xref's drawing, when it was found and read (not saved).</summary>
        Friend XrefDatabase As Database

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "BLOCK_RECORD"
            End Get
        End Property
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Not LayoutIdValue.IsNull
            End Get
        End Property
        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return XrefFlag
            End Get
        End Property
        Public ReadOnly Property IsFromOverlayReference As Boolean
            Get
                Return XrefFlag AndAlso OverlayFlag
            End Get
        End Property
        Public Overrides ReadOnly Property IsResolved As Boolean
            Get
                Return If(XrefFlag, XrefDatabase IsNot Nothing, MyBase.IsResolved)
            End Get
        End Property
        Public Property PathName As String
            Get
                Return PathValue
            End Get
            Set(value As String)
                PathValue = value
            End Set
        End Property
        Public ReadOnly Property LayoutId As ObjectId
            Get
                Return LayoutIdValue
            End Get
        End Property
        Public Function AppendEntity(entity As Entity) As ObjectId
            If Database Is Nothing Then Throw New Teigha.Runtime.Exception("eNoDatabase")
            Touch()
            Dim id = Database.AddObject(entity, Me.Id)
            EntityIds.Add(id)
            Return id
        End Function
        Public Function GetXrefDatabase(includeErased As Boolean) As Database
            Return XrefDatabase
        End Function
        ''' <summary>The references to this block in its database.</summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, includeErased As Boolean) As ObjectIdCollection
            Dim result As New ObjectIdCollection
            ' directOnly is never read here, so only references whose BlockId is this block itself
            ' are returned. In the host, directOnly False also returns the references to other
            ' blocks that contain this one.
            For Each ref In Database.AllObjects.OfType(Of BlockReference)()
                If ref.BlockId = Id AndAlso (includeErased OrElse Not ref.IsErased) Then result.Add(ref.Id)
            Next
            Return result
        End Function
        Private Function GetEnumeratorObj() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Function GetEnumerator() As BlockTableRecordEnumerator
            ' A resolved xref holds the model space entities of its drawing.
            If XrefDatabase IsNot Nothing Then Return DirectCast(XrefDatabase.Table(XrefDatabase.BlockTableId)(ModelSpace).Target, BlockTableRecord).GetEnumerator()
            Return New BlockTableRecordEnumerator(Entities().Select(Function(e) e.Id).ToList())
        End Function

        ''' <summary>The entities of the block that are not erased.</summary>
        Friend Function Entities() As List(Of Entity)
            Return EntityIds.Select(Function(i) TryCast(i.Target, Entity)).Where(Function(e) e IsNot Nothing AndAlso Not e.IsErased).ToList()
        End Function

        ''' <summary>
        ''' Reads the xref's drawing (PathName, relative to the host drawing's folder) when it exists,
        ''' and adds its layers as "XREF|LAYER" (kept with their state when they are there already).
        ''' </summary>
        Friend Sub Resolve()
            XrefDatabase = Nothing
            Dim path = PathValue
            If Not IO.Path.IsPathRooted(path) AndAlso Database.Filename <> "" Then path = IO.Path.Combine(IO.Path.GetDirectoryName(Database.Filename), path)
            If Not IO.File.Exists(path) OrElse IO.Path.GetFullPath(path) = If(Database.Filename = "", "", IO.Path.GetFullPath(Database.Filename)) Then Return
            Dim xdb As New Database(False, True)
            Try
                xdb.ReadDwgFile(path, IO.FileShare.Read, True, "")
            Catch ex As Teigha.Runtime.Exception
                Return
            End Try
            XrefDatabase = xdb
            Dim layers = Database.Table(Database.LayerTableId)
            For Each xlayer In xdb.Table(xdb.LayerTableId).Records.Select(Function(r) DirectCast(r.Target, LayerTableRecord))
                If xlayer.IsDependent OrElse xlayer.Name = "0" Then Continue For
                Dim name = NameValue & "|" & xlayer.Name
                If Not layers.Has(name) Then
                    layers.Add(New LayerTableRecord With {.Name = name, .Color = xlayer.Color, .IsFrozen = xlayer.IsFrozen, .IsOff = xlayer.IsOff, .IsLocked = xlayer.IsLocked})
                End If
                DirectCast(layers(name).Target, LayerTableRecord).ResolvedValue = True
            Next
        End Sub

        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Entities", EntityIds)
            f.Item("Path", PathValue)
            f.Item("Xref", XrefFlag)
            f.Item("Overlay", OverlayFlag)
            f.Item("Layout", LayoutIdValue)
        End Sub
    End Class

    Public Class BlockTableRecordEnumerator
        Implements System.Collections.IEnumerator, System.IDisposable
        Private ReadOnly ids As List(Of ObjectId)
        Private position As Integer = -1
        Friend Sub New(ids As List(Of ObjectId))
            Me.ids = ids
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Private ReadOnly Property CurrentObject As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Sub Reset() Implements IEnumerator.Reset
            position = -1
        End Sub
        Public ReadOnly Property Current As ObjectId
            Get
                Return ids(position)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            position += 1
            Return position < ids.Count
        End Function
    End Class

    Public Class LayerTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LAYER"
            End Get
        End Property
        Public Property Color As Teigha.Colors.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 7)
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
        Public Property IsOff As Boolean
        Public Property LinetypeObjectId As ObjectId
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("Color", _Color)
            f.Item("Frozen", _IsFrozen)
            f.Item("Locked", _IsLocked)
            f.Item("Off", _IsOff)
            f.Item("Linetype", _LinetypeObjectId)
            f.Item("LineWeight", _LineWeight)
        End Sub
    End Class

    Public Class TextStyleTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "STYLE"
            End Get
        End Property
        Public Property FileName As String = ""
        Public Property Font As Teigha.GraphicsInterface.FontDescriptor = New Teigha.GraphicsInterface.FontDescriptor("", False, False, 0, 0)
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("FileName", _FileName)
            Dim face = _Font.TypeFace, bold = _Font.Bold, italic = _Font.Italic, charset = _Font.CharacterSet, pitch = _Font.PitchAndFamily
            f.Item("TypeFace", face)
            f.Item("Bold", bold)
            f.Item("Italic", italic)
            f.Item("CharacterSet", charset)
            f.Item("PitchAndFamily", pitch)
            _Font = New Teigha.GraphicsInterface.FontDescriptor(face, bold, italic, charset, pitch)
        End Sub
    End Class

    Public Class LinetypeTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LTYPE"
            End Get
        End Property
        ''' <summary>The linetype names of the standard linetype files (acad.lin, acadiso.lin).</summary>
        Friend Shared Function StandardNames() As List(Of String)
            Dim names As New List(Of String) From {"CONTINUOUS", "DOT", "DIVIDE"}
            For Each basic In {"BORDER", "CENTER", "DASHDOT", "DASHED", "DIVIDE", "DOT", "HIDDEN", "PHANTOM"}
                names.AddRange({basic, basic & "2", basic & "X2"})
            Next
            For i = 2 To 15
                names.Add("ACAD_ISO" & i.ToString("00") & "W100")
            Next
            Return names.Distinct().ToList()
        End Function
    End Class

    Public Class ViewTableRecord
        Inherits Teigha.DatabaseServices.SymbolTableRecord
        Public Sub New()
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "VIEW"
            End Get
        End Property
        Public Property CenterPoint As Point2d
        Public Property Height As Double
        Public Property Width As Double
    End Class

    Public Structure DBDictionaryEntry
        Friend Sub New(key As String, value As ObjectId)
            Me.Key = key
            Me.Value = value
        End Sub
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
    End Structure

    ''' <summary>Named object ids (the layout dictionary).</summary>
    Public Class DBDictionary
        Inherits Teigha.DatabaseServices.DBObject
        Implements System.Collections.IEnumerable
        Friend Keys As New List(Of String)
        Friend Values As New List(Of ObjectId)
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "DICTIONARY"
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Keys.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Keys.Select(Function(k, i) New DBDictionaryEntry(k, Values(i))).ToList().GetEnumerator()
        End Function
        Public Function Contains(key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Public Function GetAt(key As String) As ObjectId
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Teigha.Runtime.Exception("eKeyNotFound: " & key)
            Return Values(i)
        End Function
        Public Function SetAt(key As String, value As ObjectId) As ObjectId
            Touch()
            Dim i = IndexOf(key)
            If i < 0 Then
                Keys.Add(key)
                Values.Add(value)
            Else
                Values(i) = value
            End If
            Return value
        End Function
        Public Sub Remove(key As String)
            ' Remove is a Sub here and returns nothing, while the host's Remove(key) returns the
            ' id of the entry it took out.
            Touch()
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Teigha.Runtime.Exception("eKeyNotFound: " & key)
            Keys.RemoveAt(i)
            Values.RemoveAt(i)
        End Sub
        Friend Function Ids() As List(Of ObjectId)
            Return Values.ToList()
        End Function
        Private Function IndexOf(key As String) As Integer
            Return Keys.FindIndex(Function(k) String.Equals(k, key, StringComparison.OrdinalIgnoreCase))
        End Function
        Friend Overrides Sub File(f As DwgFiler)
            f.Item("Keys", Keys)
            f.Item("Values", Values)
        End Sub
    End Class

    Public Enum PlotPaperUnit
        Millimeters = 1
        Pixels = 2
    End Enum

    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
    End Enum

    Public Enum PlotType
        Extents = 1
        Layout = 5
    End Enum

    ''' <summary>A page setup; the validator sets the device, media and the rest.</summary>
    Public Class PlotSettings
        Inherits Teigha.DatabaseServices.DBObject
        Friend ModelTypeValue As Boolean
        Friend DeviceName As String = "None"
        Friend MediaName As String = ""
        Friend PaperUnits As PlotPaperUnit = PlotPaperUnit.Millimeters
        Friend RotationValue As PlotRotation
        Friend PlotTypeValue As PlotType = PlotType.Layout
        Friend StandardScale As Boolean = True
        Friend StyleSheet As String = ""
        Friend ZoomToPaper As Boolean
        Friend ScaleLineweightsValue As Boolean
        Friend PrintLineweightsValue As Boolean = True
        Friend PlotStylesValue As Boolean = True

        Protected Sub New()
        End Sub
        Public Sub New(modelType As Boolean)
            ModelTypeValue = modelType
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "PLOTSETTINGS"
            End Get
        End Property
        Public ReadOnly Property ModelType As Boolean
            Get
                Return ModelTypeValue
            End Get
        End Property
        Public ReadOnly Property PlotConfigurationName As String
            Get
                Return DeviceName
            End Get
        End Property
        Public ReadOnly Property CanonicalMediaName As String
            Get
                Return MediaName
            End Get
        End Property
        Public ReadOnly Property PlotPaperUnits As PlotPaperUnit
            Get
                Return PaperUnits
            End Get
        End Property
        Public ReadOnly Property PlotRotation As PlotRotation
            Get
                Return RotationValue
            End Get
        End Property
        Public ReadOnly Property PlotType As PlotType
            Get
                Return PlotTypeValue
            End Get
        End Property
        Public ReadOnly Property UseStandardScale As Boolean
            Get
                Return StandardScale
            End Get
        End Property
        Public ReadOnly Property CurrentStyleSheet As String
            Get
                Return StyleSheet
            End Get
        End Property
        ''' <summary>The paper's width and height in millimetres, read from the media name ("..._(210.00_x_297.00_MM)").</summary>
        Public ReadOnly Property PlotPaperSize As Point2d
            Get
                ' The size is parsed only from the media name's text, so any name without the
                ' "_x_..._MM" pattern (the empty default included) gives 0,0. The host takes the
                ' size from the plot device's media data.
                Dim m = System.Text.RegularExpressions.Regex.Match(MediaName, "([0-9.]+)_x_([0-9.]+)_MM")
                If Not m.Success Then Return New Point2d(0, 0)
                Return New Point2d(Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
            End Get
        End Property
        Public Property ScaleLineweights As Boolean
            Get
                Return ScaleLineweightsValue
            End Get
            Set(value As Boolean)
                ScaleLineweightsValue = value
            End Set
        End Property
        Public Property PrintLineweights As Boolean
            Get
                Return PrintLineweightsValue
            End Get
            Set(value As Boolean)
                PrintLineweightsValue = value
            End Set
        End Property
        Public Property PlotPlotStyles As Boolean
            Get
                Return PlotStylesValue
            End Get
            Set(value As Boolean)
                PlotStylesValue = value
            End Set
        End Property
        ''' <summary>Takes the page setup of another PlotSettings or Layout (not its name or identity).</summary>
        Public Overrides Sub CopyFrom(other As RXObject)
            Dim src = DirectCast(other, PlotSettings)
            ModelTypeValue = src.ModelTypeValue : DeviceName = src.DeviceName : MediaName = src.MediaName
            PaperUnits = src.PaperUnits : RotationValue = src.RotationValue : PlotTypeValue = src.PlotTypeValue
            StandardScale = src.StandardScale : StyleSheet = src.StyleSheet : ZoomToPaper = src.ZoomToPaper
            ScaleLineweightsValue = src.ScaleLineweightsValue : PrintLineweightsValue = src.PrintLineweightsValue : PlotStylesValue = src.PlotStylesValue
        End Sub
        Friend Overrides Sub File(f As DwgFiler)
            f.Item("ModelType", ModelTypeValue)
            f.Item("Device", DeviceName)
            f.Item("Media", MediaName)
            f.Item("PaperUnits", PaperUnits)
            f.Item("PlotRotation", RotationValue)
            f.Item("PlotType", PlotTypeValue)
            f.Item("StandardScale", StandardScale)
            f.Item("StyleSheet", StyleSheet)
            f.Item("ZoomToPaper", ZoomToPaper)
            f.Item("ScaleLineweights", ScaleLineweightsValue)
            f.Item("PrintLineweights", PrintLineweightsValue)
            f.Item("PlotStyles", PlotStylesValue)
        End Sub
    End Class

    Public Class Layout
        Inherits Teigha.DatabaseServices.PlotSettings
        Friend Sub New()
        End Sub
        Friend Sub New(modelType As Boolean)
            MyBase.New(modelType)
        End Sub
        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "LAYOUT"
            End Get
        End Property
        Public Property LayoutName As String = ""
        Public Property TabOrder As Integer
        Public Property BlockTableRecordId As ObjectId
        Public ReadOnly Property TabSelected As Boolean
            Get
                Return Database IsNot Nothing AndAlso String.Equals(Database.CurrentLayoutName, LayoutName, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        ''' <summary>The viewports of the layout's space, the layout's own (number 1) first.</summary>
        Public Function GetViewports() As ObjectIdCollection
            Dim space = DirectCast(BlockTableRecordId.Target, BlockTableRecord)
            Return New ObjectIdCollection(space.Entities().OfType(Of Viewport)().Select(Function(v) v.Id).ToArray())
        End Function
        Friend Overrides Sub File(f As DwgFiler)
            MyBase.File(f)
            f.Item("LayoutName", _LayoutName)
            f.Item("TabOrder", _TabOrder)
            f.Item("Block", _BlockTableRecordId)
        End Sub
    End Class

    ''' <summary>The layouts of the working database (HostApplicationServices.WorkingDatabase).</summary>
    Public Class LayoutManager
        Inherits Teigha.Runtime.RXObject
        Private Shared ReadOnly instance As New LayoutManager
        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return instance
            End Get
        End Property
        Private ReadOnly Property Db As Database
            Get
                If HostApplicationServices.WorkingDatabase Is Nothing Then Throw New Teigha.Runtime.Exception("eNoDatabase")
                Return HostApplicationServices.WorkingDatabase
            End Get
        End Property
        Private ReadOnly Property Dictionary As DBDictionary
            Get
                Return DirectCast(Db.LayoutDictionaryId.Target, DBDictionary)
            End Get
        End Property
        ''' <summary>Setting it makes the layout current; a paper layout gets its own viewport the first time.</summary>
        Public Property CurrentLayout As String
            Get
                Return Db.CurrentLayoutName
            End Get
            Set(value As String)
                Dim layout = DirectCast(Dictionary.GetAt(value).Target, Layout)
                Db.CurrentLayoutName = layout.LayoutName
                If Not layout.ModelType AndAlso layout.GetViewports().Count = 0 Then
                    Dim space = DirectCast(layout.BlockTableRecordId.Target, BlockTableRecord)
                    Dim size = layout.PlotPaperSize
                    space.AppendEntity(New Viewport With {.CenterPoint = New Point3d(size.X / 2, size.Y / 2, 0), .Width = size.X, .Height = size.Y, .On = True})
                End If
            End Set
        End Property
        Public Sub SetCurrentLayoutId(layoutId As ObjectId)
            CurrentLayout = DirectCast(layoutId.Target, Layout).LayoutName
        End Sub
        ''' <summary>A new paper layout with its own paper-space block, last in tab order.</summary>
        Public Function CreateLayout(newName As String) As ObjectId
            If Dictionary.Contains(newName) Then Throw New Teigha.Runtime.Exception("eDuplicateKey: " & newName)
            Dim blocks = Db.Table(Db.BlockTableId)
            Dim n = 0
            While blocks.Has(BlockTableRecord.PaperSpace & n)
                n += 1
            End While
            Dim btrId = blocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace & n})
            Dim layout As New Layout(False) With {.LayoutName = newName, .BlockTableRecordId = btrId, .TabOrder = Dictionary.Count}
            Dim id = Db.AddObject(layout, Db.LayoutDictionaryId)
            DirectCast(btrId.Target, BlockTableRecord).LayoutIdValue = id
            Return Dictionary.SetAt(newName, id)
        End Function
        ''' <summary>Erases the layout and its block; the Model layout can't go.</summary>
        Public Sub DeleteLayout(delName As String)
            Dim layout = DirectCast(Dictionary.GetAt(delName).Target, Layout)
            If layout.ModelType Then Throw New Teigha.Runtime.Exception("eInvalidInput: the Model layout can't be deleted")
            Dictionary.Remove(delName)
            layout.BlockTableRecordId.Target.Erase()
            layout.Erase()
            If String.Equals(Db.CurrentLayoutName, layout.LayoutName, StringComparison.OrdinalIgnoreCase) Then Db.CurrentLayoutName = "Model"
        End Sub
        Public Function GetLayoutId(name As String) As ObjectId
            Return If(Dictionary.Contains(name), Dictionary.GetAt(name), ObjectId.Null)
        End Function
    End Class

    ''' <summary>Sets page setups; devices are the *.pc3 files in PrinterConfigPath, media a fixed ISO A-series list.</summary>
    Public Class PlotSettingsValidator
        Inherits Teigha.Runtime.RXObject
        Private Shared ReadOnly instance As New PlotSettingsValidator
        Public Shared ReadOnly Property Current As PlotSettingsValidator
            Get
                Return instance
            End Get
        End Property
        ''' <summary>The folder of the plotter configurations (the host sets it; Preferences.Files.PrinterConfigPath).</summary>
        Friend Shared Property PrinterConfigPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "SymbolicaPlotters")

        ''' <summary>The device's own media (its pc3's "media=" list, e.g. "A3q_(420.00_x_297.00_MM)"), then the ISO A0..A4 sheets, portrait and landscape, as canonical media names.</summary>
        Friend Shared Function MediaNames(Optional device As String = Nothing) As List(Of String)
            Dim sizes = {"A0", "841.00", "1189.00", "A1", "594.00", "841.00", "A2", "420.00", "594.00", "A3", "297.00", "420.00", "A4", "210.00", "297.00"}
            Dim names As New List(Of String)(Global.CadStandIn.PlotRecord.DeviceSetting(device, "media").Split({";"c}, StringSplitOptions.RemoveEmptyEntries))
            For i = 0 To sizes.Length - 1 Step 3
                names.Add("ISO_" & sizes(i) & "_(" & sizes(i + 1) & "_x_" & sizes(i + 2) & "_MM)")
                names.Add("ISO_" & sizes(i) & "_(" & sizes(i + 2) & "_x_" & sizes(i + 1) & "_MM)")
            Next
            Return names
        End Function
        ''' <summary>"None" and the names of the *.pc3 files in PrinterConfigPath.</summary>
        Friend Shared Function DeviceNames() As List(Of String)
            Dim names As New List(Of String) From {"None"}
            If IO.Directory.Exists(PrinterConfigPath) Then
                names.AddRange(IO.Directory.GetFiles(PrinterConfigPath, "*.pc3").Select(Function(p) IO.Path.GetFileName(p)).OrderBy(Function(n) n))
            End If
            Return names
        End Function

        Public Sub SetPlotConfigurationName(plotSet As PlotSettings, plotDeviceName As String, mediaName As String)
            If Not DeviceNames().Contains(plotDeviceName, StringComparer.OrdinalIgnoreCase) Then Throw New Teigha.Runtime.Exception("eInvalidInput: unknown device " & plotDeviceName)
            plotSet.DeviceName = plotDeviceName
            If Not String.IsNullOrEmpty(mediaName) Then
                Dim canonical = MediaNames(plotDeviceName).FirstOrDefault(Function(m) m = mediaName)
                If canonical Is Nothing Then Throw New Teigha.Runtime.Exception("eInvalidInput: unknown media " & mediaName)
                plotSet.MediaName = canonical
            End If
        End Sub
        Public Sub SetPlotPaperUnits(plotSet As PlotSettings, plotPaperUnit As PlotPaperUnit)
            plotSet.PaperUnits = plotPaperUnit
        End Sub
        Public Sub SetPlotRotation(plotSet As PlotSettings, plotRotation As PlotRotation)
            plotSet.RotationValue = plotRotation
        End Sub
        Public Sub SetPlotType(plotSet As PlotSettings, plotType As PlotType)
            plotSet.PlotTypeValue = plotType
        End Sub
        Public Sub SetUseStandardScale(plotSet As PlotSettings, useStandard As Boolean)
            plotSet.StandardScale = useStandard
        End Sub
        Public Sub SetCurrentStyleSheet(plotSet As PlotSettings, styleSheetName As String)
            plotSet.StyleSheet = styleSheetName
        End Sub
        Public Sub SetZoomToPaperOnUpdate(plotSet As PlotSettings, zoomToPaperOnUpdate As Boolean)
            plotSet.ZoomToPaper = zoomToPaperOnUpdate
        End Sub
        Public Function GetCanonicalMediaNameList(plotSet As PlotSettings) As System.Collections.Specialized.StringCollection
            Dim list As New System.Collections.Specialized.StringCollection
            list.AddRange(MediaNames(plotSet.DeviceName).ToArray())
            Return list
        End Function
        Public Function GetPlotDeviceList() As System.Collections.Specialized.StringCollection
            Dim list As New System.Collections.Specialized.StringCollection
            list.AddRange(DeviceNames().ToArray())
            Return list
        End Function
        Public Function GetLocaleMediaName(plotSet As PlotSettings, index As Integer) As String
            ' The display name is made by rewriting the canonical name (see LocaleName), while the
            ' host reads it from the device's own media descriptions.
            Return LocaleName(MediaNames(plotSet.DeviceName)(index))
        End Function
        Public Function GetLocaleMediaName(plotSet As PlotSettings, canonicalName As String) As String
            Return LocaleName(canonicalName)
        End Function
        ''' <summary>The display name of a media: "ISO A4 (210.00 x 297.00 mm)"; a device's own media by its name alone ("A3q").</summary>
        Friend Shared Function LocaleName(canonicalName As String) As String
            If Not canonicalName.StartsWith("ISO_") AndAlso canonicalName.Contains("_(") Then Return canonicalName.Substring(0, canonicalName.IndexOf("_("))
            Return canonicalName.Replace("_", " ").Replace(" MM)", " mm)")
        End Function
    End Class

End Namespace
