' Stand-in for the CAD host's API, namespace Bricscad.PlottingServices: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.PlottingServices
    Public Class DsdData
        Implements System.IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub New()
        End Sub
        Public Property DestinationName As String
        Public Property ProjectPath As String
        Public Property LogFilePath As String
        Public Property SheetType As SheetType
        Public Sub SetDsdEntryCollection(entryCollection As DsdEntryCollection)
            Throw New NotImplementedException()
        End Sub
        Public Sub WriteDsd(filePath As String)
            Throw New NotImplementedException()
        End Sub
        Public Sub ReadDsd(filePath As String)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class DsdEntry
        Implements System.IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub New()
        End Sub
        Public Property DwgName As String
        Public Property Layout As String
        Public Property Title As String
        Public Property Nps As String
        Public Property NpsSourceDwg As String
    End Class

    Public Class DsdEntryCollection
        Implements System.IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub New()
        End Sub
        Public Function Add(entry As DsdEntry) As Integer
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class PlotConfig
    End Class

    Public Class PlotConfigManager
        Public Shared Function SetCurrentConfig(deviceName As String) As PlotConfig
            Throw New NotImplementedException()
        End Function
    End Class

    Public Enum SheetType
        MultiDwgMultiSheet = 7
    End Enum

End Namespace
