' Stand-in for the CAD host's API, namespace Bricscad.Publishing: publishing a DSD list writes the
' records of all its sheets (see CadStandIn.PlotRecord) into the destination file; no picture.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.Publishing
    Public Class Publisher
        Public Sub PublishExecute(dsdData As Bricscad.PlottingServices.DsdData, plotConfig As Bricscad.PlottingServices.PlotConfig)
            Dim lines As New List(Of String)
            For Each entry In dsdData.Entries
                Dim doc = Application.DocumentManager.Cast(Of Document).FirstOrDefault(Function(d) String.Equals(d.Database.Filename, entry.DwgName, StringComparison.OrdinalIgnoreCase))
                Dim db = If(doc IsNot Nothing, doc.Database, New Database(False, True))
                If doc Is Nothing Then db.ReadDwgFile(entry.DwgName, System.IO.FileShare.Read, True, "")
                Dim config As New BricscadDb.AcadPlotConfigurationClass(entry.Layout, False)
                config.CopyFrom(New BricscadDb.AcadLayoutClass(db, entry.Layout))
                config.ConfigName = plotConfig.DeviceName
                lines.AddRange(Global.CadStandIn.PlotRecord.Lines(db, entry.Layout, config))
            Next
            System.IO.File.WriteAllLines(dsdData.DestinationName, lines)
        End Sub
    End Class
End Namespace
