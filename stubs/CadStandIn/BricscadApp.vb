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

Namespace Global.BricscadApp
    ''' <summary>The host's COM application object.</summary>
    Public Class AcadApplicationClass
        Implements AcadApplication
        Public ReadOnly Property Name As String Implements IAcadApplication.Name
            Get
                Return "SymbolicaHost"
            End Get
        End Property
        Public ReadOnly Property Preferences As AcadPreferences Implements IAcadApplication.Preferences
        Public Sub ZoomExtents() Implements IAcadApplication.ZoomExtents
        End Sub
        ''' <summary>Runs the command text at once, as typed input.</summary>
        Public Sub RunCommand(Command As String) Implements IAcadApplication.RunCommand
            Global.CadStandIn.CommandLine.RunLines(Command)
        End Sub
    End Class

    ''' <summary>The COM document object of a Bricscad.ApplicationServices.Document.</summary>
    Public Class AcadDocumentClass
        Implements AcadDocument
        Private ReadOnly pDoc As Bricscad.ApplicationServices.Document
        Friend Sub New(doc As Bricscad.ApplicationServices.Document)
            pDoc = doc
        End Sub
        Public ReadOnly Property Name As String Implements IAcadDocument.Name
            Get
                Return System.IO.Path.GetFileName(pDoc.Name)
            End Get
        End Property
        Public ReadOnly Property FullName As String Implements IAcadDocument.FullName
            Get
                Return If(System.IO.Path.IsPathRooted(pDoc.Name), pDoc.Name, "")
            End Get
        End Property
        Public ReadOnly Property Application As AcadApplication Implements IAcadDocument.Application
            Get
                Return CType(Bricscad.ApplicationServices.Application.AcadApplication, AcadApplication)
            End Get
        End Property
        Public ReadOnly Property ModelSpace As BricscadDb.AcadModelSpace Implements IAcadDocument.ModelSpace
        Public ReadOnly Property Layouts As BricscadDb.AcadLayouts Implements IAcadDocument.Layouts
        Public ReadOnly Property PlotConfigurations As BricscadDb.AcadPlotConfigurations Implements IAcadDocument.PlotConfigurations
        Public ReadOnly Property Plot As IAcadPlot Implements IAcadDocument.Plot
        Public Function GetVariable(name As String) As Object Implements IAcadDocument.GetVariable
            Return Bricscad.ApplicationServices.Application.GetSystemVariable(name)
        End Function
        Public Sub SetVariable(name As String, value As Object) Implements IAcadDocument.SetVariable
            Bricscad.ApplicationServices.Application.SetSystemVariable(name, value)
        End Sub
        ''' <summary>Queues the command text like Document.SendStringToExecute.</summary>
        Public Sub SendCommand(command As String) Implements IAcadDocument.SendCommand
            pDoc.SendStringToExecute(command, True, False, True)
        End Sub
        Public Sub StartUndoMark() Implements IAcadDocument.StartUndoMark
        End Sub
        Public Sub EndUndoMark() Implements IAcadDocument.EndUndoMark
        End Sub
    End Class
End Namespace
