' Stand-in for the CAD host's API, namespace Bricscad.Publishing: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.Publishing
    Public Class Publisher
        Public Sub PublishExecute(dsdData As Bricscad.PlottingServices.DsdData, plotConfig As Bricscad.PlottingServices.PlotConfig)
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
