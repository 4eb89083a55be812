' Stand-in for the CAD host's COM API, namespace BricscadDb: layouts and plot configurations, with
' the devices of the host's plotter folder and a fixed ISO A-series media list; CadStandIn.PlotRecord
' writes what a plot would print as a small text file.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.BricscadDb
    Public Interface AcadLayout
        Inherits BricscadDb.IAcadLayout
    End Interface

    Public Interface AcadLayouts
        Inherits System.Collections.IEnumerable
    End Interface

    Public Interface AcadModelSpace
        ReadOnly Property Layout As AcadLayout
    End Interface

    Public Interface AcadPlotConfiguration
        Inherits BricscadDb.IAcadPlotConfiguration
    End Interface

    Public Interface AcadPlotConfigurations
        Function Item(Index As Object) As AcadPlotConfiguration
        Function Add(Name As String, Optional ModelType As Object = Nothing) As AcadPlotConfiguration
    End Interface

    ''' <summary>The COM object of a paper-space viewport.</summary>
    Public Class AcadPViewportClass
    End Class

    ''' <summary>
    ''' The COM enumeration also has acInches = 0, which this stub lacks.
    ''' </summary>
    Public Enum AcPlotPaperUnits
        acMillimeters = 1
        acPixels = 2
    End Enum

    ''' <summary>
    ''' Only two of the four COM rotations are here; ac180degrees and ac270degrees are missing.
    ''' </summary>
    Public Enum AcPlotRotation
        ac0degrees = 0
        ac90degrees = 1
    End Enum

    ''' <summary>
    ''' Only fit-to-sheet is here; the COM enumeration also lists the standard scales, such as
    ''' ac1_1, which this stub cannot express.
    ''' </summary>
    Public Enum AcPlotScale
        acScaleToFit = 0
    End Enum

    ''' <summary>
    ''' Only acWindow is here; the COM enumeration also has acDisplay, acExtents, acLimits and
    ''' acView, numbered 0 to 3, and acLayout, numbered 5.
    ''' </summary>
    Public Enum AcPlotType
        acWindow = 4
    End Enum

    Public Interface IAcadLayout
        Inherits BricscadDb.IAcadPlotConfiguration
    End Interface

    Public Interface IAcadPlotConfiguration
        ReadOnly Property Name As String
        Property ConfigName As String
        Property CanonicalMediaName As String
        Property PaperUnits As AcPlotPaperUnits
        Property PlotType As AcPlotType
        Property PlotRotation As AcPlotRotation
        Property PlotHidden As Boolean
        Property StandardScale As AcPlotScale
        Property StyleSheet As String
        Sub RefreshPlotDeviceInfo()
        Function GetPlotDeviceNames() As Object
        Function GetCanonicalMediaNames() As Object
        Function GetLocaleMediaName(name As String) As String
        Sub GetPaperSize(ByRef Width As Double, ByRef Height As Double)
        Sub SetWindowToPlot(LowerLeft As Object, UpperRight As Object)
        Sub GetWindowToPlot(ByRef LowerLeft As Object, ByRef UpperRight As Object)
        Sub SetCustomScale(Numerator As Double, Denominator As Double)
        Sub GetCustomScale(ByRef Numerator As Double, ByRef Denominator As Double)
        Sub CopyFrom(pPlotConfig As AcadPlotConfiguration)
    End Interface

End Namespace

Namespace Global.BricscadDb
    ''' <summary>A named page setup; its device, media, units, rotation, plot type and style sheet are kept in a Teigha PlotSettings.</summary>
    Public Class AcadPlotConfigurationClass
        Implements AcadPlotConfiguration
        Private ReadOnly pOwn As PlotSettings
        Private pWindow As Double() = {0, 0, 0, 0}
        Private pScale As Double() = {1, 1}

        Public Sub New(name As String, modelType As Boolean)
            Me.Name = name
            pOwn = New PlotSettings(modelType)
        End Sub
        Public ReadOnly Property Name As String Implements IAcadPlotConfiguration.Name
        Friend Overridable ReadOnly Property Settings As PlotSettings
            Get
                Return pOwn
            End Get
        End Property
        ''' <summary>The device: "None" or a .pc3 file of the plotter folder; a raster device (with "dpi=") measures paper in pixels.</summary>
        Public Property ConfigName As String Implements IAcadPlotConfiguration.ConfigName
            Get
                Return Settings.DeviceName
            End Get
            Set(value As String)
                If Not PlotSettingsValidator.DeviceNames.Contains(value, StringComparer.OrdinalIgnoreCase) Then Throw New ArgumentException("Invalid plot device " & value)
                Settings.DeviceName = value
                Settings.PaperUnits = If(Global.CadStandIn.PlotRecord.DeviceSetting(value, "dpi") <> "", PlotPaperUnit.Pixels, PlotPaperUnit.Millimeters)
            End Set
        End Property
        Public Property CanonicalMediaName As String Implements IAcadPlotConfiguration.CanonicalMediaName
            Get
                Return Settings.MediaName
            End Get
            Set(value As String)
                If Not PlotSettingsValidator.MediaNames(Settings.DeviceName).Contains(value) Then Throw New ArgumentException("Invalid media " & value)
                Settings.MediaName = value
            End Set
        End Property
        Public Property PaperUnits As AcPlotPaperUnits Implements IAcadPlotConfiguration.PaperUnits
            Get
                Return CType(Settings.PaperUnits, AcPlotPaperUnits)
            End Get
            Set(value As AcPlotPaperUnits)
                Settings.PaperUnits = CType(value, PlotPaperUnit)
            End Set
        End Property
        Public Property PlotType As AcPlotType Implements IAcadPlotConfiguration.PlotType
            Get
                Return CType(Settings.PlotTypeValue, AcPlotType)
            End Get
            Set(value As AcPlotType)
                Settings.PlotTypeValue = CType(value, Teigha.DatabaseServices.PlotType)
            End Set
        End Property
        Public Property PlotRotation As AcPlotRotation Implements IAcadPlotConfiguration.PlotRotation
            Get
                Return CType(Settings.RotationValue, AcPlotRotation)
            End Get
            Set(value As AcPlotRotation)
                Settings.RotationValue = CType(value, Teigha.DatabaseServices.PlotRotation)
            End Set
        End Property
        Public Property StyleSheet As String Implements IAcadPlotConfiguration.StyleSheet
            Get
                Return Settings.StyleSheet
            End Get
            Set(value As String)
                Settings.StyleSheet = value
            End Set
        End Property
        Public Property PlotHidden As Boolean Implements IAcadPlotConfiguration.PlotHidden
        ''' <summary>
        ''' The COM property keeps and returns the standard scale it is given. Here the getter
        ''' always answers acScaleToFit, and the setter ignores its value and only turns the
        ''' standard scale on.
        ''' </summary>
        Public Property StandardScale As AcPlotScale Implements IAcadPlotConfiguration.StandardScale
            Get
                Return AcPlotScale.acScaleToFit
            End Get
            Set(value As AcPlotScale)
                Settings.StandardScale = True
            End Set
        End Property

        ''' <summary>
        ''' This body is empty here, while the COM method refreshes the plot device, media and plot
        ''' style information to match the system.
        ''' </summary>
        Public Sub RefreshPlotDeviceInfo() Implements IAcadPlotConfiguration.RefreshPlotDeviceInfo
        End Sub
        Public Function GetPlotDeviceNames() As Object Implements IAcadPlotConfiguration.GetPlotDeviceNames
            Return PlotSettingsValidator.DeviceNames.ToArray
        End Function
        Public Function GetCanonicalMediaNames() As Object Implements IAcadPlotConfiguration.GetCanonicalMediaNames
            Return PlotSettingsValidator.MediaNames(ConfigName).ToArray
        End Function
        Public Function GetLocaleMediaName(name As String) As String Implements IAcadPlotConfiguration.GetLocaleMediaName
            Return PlotSettingsValidator.LocaleName(name)
        End Function
        ''' <summary>The media's width and height in the paper units (pixels at the device's dpi).</summary>
        Public Sub GetPaperSize(ByRef Width As Double, ByRef Height As Double) Implements IAcadPlotConfiguration.GetPaperSize
            Dim dpi = Global.CadStandIn.PlotRecord.DeviceSetting(ConfigName, "dpi")
            Dim factor = If(PaperUnits = AcPlotPaperUnits.acPixels AndAlso dpi <> "", Double.Parse(dpi, Globalization.CultureInfo.InvariantCulture) / 25.4, 1)
            Width = Settings.PlotPaperSize.X * factor
            Height = Settings.PlotPaperSize.Y * factor
        End Sub
        Public Sub SetWindowToPlot(LowerLeft As Object, UpperRight As Object) Implements IAcadPlotConfiguration.SetWindowToPlot
            pWindow = {CDbl(LowerLeft(0)), CDbl(LowerLeft(1)), CDbl(UpperRight(0)), CDbl(UpperRight(1))}
        End Sub
        Public Sub GetWindowToPlot(ByRef LowerLeft As Object, ByRef UpperRight As Object) Implements IAcadPlotConfiguration.GetWindowToPlot
            LowerLeft = New Double() {pWindow(0), pWindow(1)}
            UpperRight = New Double() {pWindow(2), pWindow(3)}
        End Sub
        Public Sub SetCustomScale(Numerator As Double, Denominator As Double) Implements IAcadPlotConfiguration.SetCustomScale
            pScale = {Numerator, Denominator}
            Settings.StandardScale = False
        End Sub
        Public Sub GetCustomScale(ByRef Numerator As Double, ByRef Denominator As Double) Implements IAcadPlotConfiguration.GetCustomScale
            Numerator = pScale(0)
            Denominator = pScale(1)
        End Sub
        Public Sub CopyFrom(pPlotConfig As AcadPlotConfiguration) Implements IAcadPlotConfiguration.CopyFrom
            Dim other = CType(pPlotConfig, AcadPlotConfigurationClass)
            Dim modelType = Settings.ModelTypeValue
            Settings.CopyFrom(other.Settings)
            Settings.ModelTypeValue = modelType
            pWindow = CType(other.pWindow.Clone, Double())
            pScale = CType(other.pScale.Clone, Double())
            PlotHidden = other.PlotHidden
        End Sub
    End Class

    ''' <summary>The COM side of a drawing's layout: its settings are those of the Teigha Layout of that name.</summary>
    Public Class AcadLayoutClass
        Inherits AcadPlotConfigurationClass
        Implements AcadLayout
        Private ReadOnly pDb As Database
        Public Sub New(db As Database, name As String)
            MyBase.New(name, name = "Model")
            pDb = db
        End Sub
        Friend Overrides ReadOnly Property Settings As PlotSettings
            Get
                Return pDb.Layouts.First(Function(l) String.Equals(l.LayoutName, Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class AcadLayoutsClass
        Implements AcadLayouts
        Private ReadOnly pLayouts As List(Of AcadLayout)
        Friend Sub New(layouts As List(Of AcadLayout))
            pLayouts = layouts
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pLayouts.GetEnumerator
        End Function
    End Class

    Public Class AcadModelSpaceClass
        Implements AcadModelSpace
        Friend Sub New(layout As AcadLayout)
            Me.Layout = layout
        End Sub
        Public ReadOnly Property Layout As AcadLayout Implements AcadModelSpace.Layout
    End Class

    Public Class AcadPlotConfigurationsClass
        Implements AcadPlotConfigurations
        Private ReadOnly pItems As New List(Of AcadPlotConfiguration)
        ''' <summary>By name or index; a missing one throws.</summary>
        Public Function Item(Index As Object) As AcadPlotConfiguration Implements AcadPlotConfigurations.Item
            If TypeOf Index Is String Then
                Dim found = pItems.FirstOrDefault(Function(c) String.Equals(c.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New ArgumentException("No plot configuration " & CStr(Index))
                Return found
            End If
            Return pItems(CInt(Index))
        End Function
        Public Function Add(Name As String, Optional ModelType As Object = Nothing) As AcadPlotConfiguration Implements AcadPlotConfigurations.Add
            Dim config As New AcadPlotConfigurationClass(Name, ModelType IsNot Nothing AndAlso CBool(ModelType))
            pItems.Add(config)
            Return config
        End Function
    End Class
End Namespace

Namespace Global.CadStandIn
    ''' <summary>What a plot writes: a small text file recording the sheet, no picture.</summary>
    Public NotInheritable Class PlotRecord
        ''' <summary>A "key=value" line of the device's .pc3 file (dpi: raster resolution; folder: where a file device writes); "" when absent.</summary>
        Public Shared Function DeviceSetting(device As String, key As String) As String
            Dim file = IO.Path.Combine(PlotSettingsValidator.PrinterConfigPath, If(device, ""))
            If String.IsNullOrEmpty(device) OrElse Not IO.File.Exists(file) Then Return ""
            Dim line = IO.File.ReadAllLines(file).FirstOrDefault(Function(l) l.Trim.StartsWith(key & "=", StringComparison.OrdinalIgnoreCase))
            Return If(line Is Nothing, "", line.Substring(line.IndexOf("="c) + 1).Trim)
        End Function

        ''' <summary>".pdf" or ".tif" for a device that plots to a file of that kind, "" otherwise.</summary>
        Public Shared Function FileExtension(device As String) As String
            Dim name = If(device, "").ToUpper
            Return If(name.Contains("PDF"), ".pdf", If(name.Contains("TIF"), ".tif", ""))
        End Function

        ''' <summary>Writes what the plot of the layout would print. The folder is found regardless of case, as on the CAD program's file system.</summary>
        Public Shared Sub Write(fileName As String, db As Database, layoutName As String, config As BricscadDb.AcadPlotConfigurationClass)
            IO.File.WriteAllLines(IO.Path.Combine(FolderIgnoringCase(IO.Path.GetDirectoryName(IO.Path.GetFullPath(fileName))), IO.Path.GetFileName(fileName)), Lines(db, layoutName, config))
        End Sub

        Private Shared Function FolderIgnoringCase(folder As String) As String
            If IO.Directory.Exists(folder) Then Return folder
            Dim parent = IO.Path.GetDirectoryName(folder)
            If parent Is Nothing Then Return folder
            parent = FolderIgnoringCase(parent)
            Dim name = IO.Path.GetFileName(folder)
            Dim found = If(IO.Directory.Exists(parent), IO.Directory.GetDirectories(parent).FirstOrDefault(Function(d) String.Equals(IO.Path.GetFileName(d), name, StringComparison.OrdinalIgnoreCase)), Nothing)
            Return If(found, IO.Path.Combine(parent, name))
        End Function

        ''' <summary>The record of one plotted sheet: drawing, layout, device, media, window, scale and the model-space entity count.</summary>
        Public Shared Function Lines(db As Database, layoutName As String, config As BricscadDb.AcadPlotConfigurationClass) As List(Of String)
            Dim ll As Object = Nothing, ur As Object = Nothing, num As Double, den As Double
            config.GetWindowToPlot(ll, ur)
            config.GetCustomScale(num, den)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Return New List(Of String) From {
                "PLOT", "drawing=" & db.Filename, "layout=" & layoutName, "device=" & config.ConfigName,
                "media=" & config.CanonicalMediaName, "plottype=" & config.Settings.PlotType.ToString,
                String.Format(inv, "window={0},{1},{2},{3}", ll(0), ll(1), ur(0), ur(1)),
                "rotation=" & config.Settings.PlotRotation.ToString,
                "scale=" & If(config.Settings.UseStandardScale, "fit", String.Format(inv, "{0}:{1}", num, den)),
                "stylesheet=" & config.StyleSheet, "entities=" & ModelSpaceEntityCount(db)}
        End Function

        Private Shared Function ModelSpaceEntityCount(db As Database) As Integer
            Dim n As Integer = 0
            Using tr = db.TransactionManager.StartTransaction
                Dim bt = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                For Each id As ObjectId In CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    If Not id.IsErased Then n += 1
                Next
            End Using
            Return n
        End Function
    End Class
End Namespace
