' Stand-in for the CAD host's API, namespace BricscadDb: only the members the plug-in calls.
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

    Public Class AcadPViewportClass
    End Class

    Public Enum AcPlotPaperUnits
        acMillimeters = 1
        acPixels = 2
    End Enum

    Public Enum AcPlotRotation
        ac0degrees = 0
        ac90degrees = 1
    End Enum

    Public Enum AcPlotScale
        acScaleToFit = 0
    End Enum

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
