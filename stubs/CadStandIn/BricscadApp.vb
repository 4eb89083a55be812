' Stand-in for the CAD host's COM API, namespace BricscadApp: the application object with its
' preferences (folders on this machine, under ~/.symbolica-host), the document object and plotting.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.BricscadApp
    Public Interface AcadApplication
        Inherits BricscadApp.IAcadApplication
    End Interface

    Public Interface AcadPreferences
        ReadOnly Property Files As AcadPreferencesFiles
        ReadOnly Property Display As AcadPreferencesDisplay
    End Interface

    Public Interface AcadPreferencesDisplay
        Property LayoutCreateViewport As Boolean
    End Interface

    Public Interface AcadPreferencesFiles
        Property PrinterConfigPath As String
        Property PrinterStyleSheetPath As String
        Property SupportPath As String
    End Interface

    Public Interface IAcadApplication
        ReadOnly Property Name As String
        ReadOnly Property Preferences As AcadPreferences
        Sub ZoomExtents()
        Sub RunCommand(Command As String)
    End Interface

    Public Interface IAcadDocument
        ReadOnly Property Name As String
        ReadOnly Property FullName As String
        ReadOnly Property Application As AcadApplication
        ReadOnly Property ModelSpace As BricscadDb.AcadModelSpace
        ReadOnly Property Layouts As BricscadDb.AcadLayouts
        ReadOnly Property PlotConfigurations As BricscadDb.AcadPlotConfigurations
        ReadOnly Property Plot As IAcadPlot
        Function GetVariable(name As String) As Object
        Sub SetVariable(name As String, value As Object)
        Sub SendCommand(command As String)
        Sub StartUndoMark()
        Sub EndUndoMark()
    End Interface

    Public Interface IAcadPlot
        Property QuietErrorMode As Boolean
        Function PlotToFile(plotFile As String, Optional plotConfig As Object = Nothing) As Boolean
        Function PlotToDevice(Optional plotConfig As Object = Nothing) As Boolean
    End Interface

    Public Interface AcadDocument
        Inherits IAcadDocument
    End Interface
End Namespace

Namespace Global.BricscadApp
    ''' <summary>The host's COM application object.</summary>
    Public Class AcadApplicationClass
        Implements AcadApplication
        Public ReadOnly Property Name As String Implements IAcadApplication.Name
            Get
                Return "SymbolicaHost"
            End Get
        End Property
        Public ReadOnly Property Preferences As AcadPreferences = New AcadPreferencesClass Implements IAcadApplication.Preferences
        ''' <summary>
        ''' Empty, so the view never changes; the host zooms to the drawing's extents.
        ''' </summary>
        Public Sub ZoomExtents() Implements IAcadApplication.ZoomExtents
        End Sub
        ''' <summary>Runs the command text at once, as typed input.</summary>
        Public Sub RunCommand(Command As String) Implements IAcadApplication.RunCommand
            Global.CadStandIn.CommandLine.RunLines(Command)
        End Sub
    End Class

    Public Class AcadPreferencesClass
        Implements AcadPreferences
        Public ReadOnly Property Files As AcadPreferencesFiles = New AcadPreferencesFilesClass Implements AcadPreferences.Files
        Public ReadOnly Property Display As AcadPreferencesDisplay = New AcadPreferencesDisplayClass Implements AcadPreferences.Display
    End Class

    Public Class AcadPreferencesDisplayClass
        Implements AcadPreferencesDisplay
        Public Property LayoutCreateViewport As Boolean = True Implements AcadPreferencesDisplay.LayoutCreateViewport
    End Class

    ''' <summary>
    ''' The host's folders, made on first use under ~/.symbolica-host: plotters (with PMP and the
    ''' host's own "Print As PDF.pc3"), plot styles, and the support path "support;FONTS".
    ''' </summary>
    Public Class AcadPreferencesFilesClass
        Implements AcadPreferencesFiles
        Public Sub New()
            Dim root = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".symbolica-host")
            PrinterConfigPath = System.IO.Path.Combine(root, "plotters")
            PrinterStyleSheetPath = System.IO.Path.Combine(root, "plotstyles")
            Dim support = System.IO.Path.Combine(root, "support"), fonts = System.IO.Path.Combine(root, "FONTS")
            SupportPath = support & ";" & fonts
            For Each folder In {System.IO.Path.Combine(PrinterConfigPath, "PMP"), PrinterStyleSheetPath, support, fonts}
                System.IO.Directory.CreateDirectory(folder)
            Next
            Dim pdf = System.IO.Path.Combine(PrinterConfigPath, "Print As PDF.pc3")
            If Not System.IO.File.Exists(pdf) Then System.IO.File.WriteAllText(pdf, "description=PDF file output" & vbLf)
        End Sub
        ''' <summary>Also the folder whose devices Teigha's PlotSettingsValidator lists.</summary>
        Public Property PrinterConfigPath As String Implements AcadPreferencesFiles.PrinterConfigPath
            Get
                Return PlotSettingsValidator.PrinterConfigPath
            End Get
            Set(value As String)
                PlotSettingsValidator.PrinterConfigPath = value
            End Set
        End Property
        Public Property PrinterStyleSheetPath As String Implements AcadPreferencesFiles.PrinterStyleSheetPath
        Public Property SupportPath As String Implements AcadPreferencesFiles.SupportPath
    End Class

    ''' <summary>The COM document object of a Bricscad.ApplicationServices.Document.</summary>
    Public Class AcadDocumentClass
        Implements AcadDocument
        Private ReadOnly pLayouts As New Dictionary(Of String, BricscadDb.AcadLayoutClass)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(doc As Bricscad.ApplicationServices.Document)
            Document = doc
            Plot = New AcadPlotClass(Me)
        End Sub
        Friend ReadOnly Property Document As Bricscad.ApplicationServices.Document
        Public ReadOnly Property Name As String Implements IAcadDocument.Name
            Get
                Return System.IO.Path.GetFileName(Document.Name)
            End Get
        End Property
        Public ReadOnly Property FullName As String Implements IAcadDocument.FullName
            Get
                Return If(System.IO.Path.IsPathRooted(Document.Name), Document.Name, "")
            End Get
        End Property
        Public ReadOnly Property Application As AcadApplication Implements IAcadDocument.Application
            Get
                Return CType(Bricscad.ApplicationServices.Application.AcadApplication, AcadApplication)
            End Get
        End Property

        ''' <summary>The COM layout of the drawing's layout with that name (one object per name).</summary>
        Friend Function GetLayout(layoutName As String) As BricscadDb.AcadLayoutClass
            Dim l As BricscadDb.AcadLayoutClass = Nothing
            If Not pLayouts.TryGetValue(layoutName, l) Then
                l = New BricscadDb.AcadLayoutClass(Document.Database, layoutName)
                pLayouts(layoutName) = l
            End If
            Return l
        End Function

        Public ReadOnly Property ModelSpace As BricscadDb.AcadModelSpace Implements IAcadDocument.ModelSpace
            Get
                Return New BricscadDb.AcadModelSpaceClass(GetLayout("Model"))
            End Get
        End Property

        ''' <summary>The drawing's layouts, from its layout dictionary.</summary>
        Public ReadOnly Property Layouts As BricscadDb.AcadLayouts Implements IAcadDocument.Layouts
            Get
                Dim list = Document.Database.Layouts.Select(Function(l) CType(GetLayout(l.LayoutName), BricscadDb.AcadLayout)).ToList
                Return New BricscadDb.AcadLayoutsClass(list)
            End Get
        End Property

        Public ReadOnly Property PlotConfigurations As BricscadDb.AcadPlotConfigurations = New BricscadDb.AcadPlotConfigurationsClass Implements IAcadDocument.PlotConfigurations
        Public ReadOnly Property Plot As IAcadPlot Implements IAcadDocument.Plot
        Public Function GetVariable(name As String) As Object Implements IAcadDocument.GetVariable
            Return Bricscad.ApplicationServices.Application.GetSystemVariable(name)
        End Function
        Public Sub SetVariable(name As String, value As Object) Implements IAcadDocument.SetVariable
            Bricscad.ApplicationServices.Application.SetSystemVariable(name, value)
        End Sub
        ''' <summary>Queues the command text like Document.SendStringToExecute.</summary>
        Public Sub SendCommand(command As String) Implements IAcadDocument.SendCommand
            Document.SendStringToExecute(command, True, False, True)
        End Sub
        ''' <summary>The drawing as it was at StartUndoMark, in the stand-in's file form: the host's UNDO goes back to it.</summary>
        Friend UndoMark As String
        Public Sub StartUndoMark() Implements IAcadDocument.StartUndoMark
            UndoMark = System.IO.Path.GetTempFileName()
            Teigha.DatabaseServices.DwgFile.Write(Document.Database, UndoMark)
        End Sub
        ''' <summary>
        ''' Does nothing. The file written by StartUndoMark stays the undo point. The host instead
        ''' closes here the group of operations begun at the mark.
        ''' </summary>
        Public Sub EndUndoMark() Implements IAcadDocument.EndUndoMark
        End Sub
    End Class

    ''' <summary>Plots the current layout with its settings: writes a record of the plot, no picture.</summary>
    Public Class AcadPlotClass
        Implements IAcadPlot
        Private ReadOnly pDoc As AcadDocumentClass
        Friend Sub New(doc As AcadDocumentClass)
            pDoc = doc
        End Sub
        ''' <summary>
        ''' Stored only, so it changes nothing; the plot methods here neither raise nor show plot
        ''' errors.
        ''' </summary>
        Public Property QuietErrorMode As Boolean Implements IAcadPlot.QuietErrorMode

        Private Function Settings(plotConfig As Object) As BricscadDb.AcadPlotConfigurationClass
            ' Anything other than a plot configuration object falls back to the current layout's
            ' settings. So a device name passed as text, which the host's COM plot methods accept
            ' as the configuration to use, is ignored here.
            Return If(TryCast(plotConfig, BricscadDb.AcadPlotConfigurationClass), pDoc.GetLayout(pDoc.Document.Database.CurrentLayoutName))
        End Function

        Public Function PlotToFile(plotFile As String, Optional plotConfig As Object = Nothing) As Boolean Implements IAcadPlot.PlotToFile
            Global.CadStandIn.PlotRecord.Write(plotFile, pDoc.Document.Database, pDoc.Document.Database.CurrentLayoutName, Settings(plotConfig))
            Return True
        End Function

        ''' <summary>
        ''' A file device (PDF, TIFF) writes the drawing's name with .pdf or .tif into the folder its
        ''' .pc3 names ("folder="), else beside the drawing; other devices write nothing.
        ''' </summary>
        Public Function PlotToDevice(Optional plotConfig As Object = Nothing) As Boolean Implements IAcadPlot.PlotToDevice
            Dim config = Settings(plotConfig)
            Dim ext = Global.CadStandIn.PlotRecord.FileExtension(config.ConfigName)
            Dim file = System.IO.Path.ChangeExtension(pDoc.Document.Name, ext)
            Dim folder = Global.CadStandIn.PlotRecord.DeviceSetting(config.ConfigName, "folder")
            If folder <> "" Then file = System.IO.Path.Combine(folder, System.IO.Path.GetFileName(file))
            If ext <> "" Then PlotToFile(file, config)
            Return True
        End Function
    End Class
End Namespace
