' Stand-in for the CAD host's API, namespace BricscadApp: only the members the plug-in calls.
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
