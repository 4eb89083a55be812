' Stand-in for the CAD host's API, namespace Bricscad.PlottingServices: publishing lists (DSD) kept
' in a plain text file of their own, and the current plot device.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.PlottingServices
    ''' <summary>A publishing list: the destination file and one entry per sheet.</summary>
    Public Class DsdData
        Implements System.IDisposable
        ''' <summary>
        ''' Empty, so Dispose releases nothing here. The host's class wraps a native object that
        ''' Dispose frees.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub New()
        End Sub
        Public Property DestinationName As String
        Public Property ProjectPath As String
        Public Property LogFilePath As String
        Public Property SheetType As SheetType
        Public ReadOnly Property Entries As New List(Of DsdEntry)

        Public Sub SetDsdEntryCollection(entryCollection As DsdEntryCollection)
            Entries.Clear()
            Entries.AddRange(entryCollection.Entries)
        End Sub

        Public Sub WriteDsd(filePath As String)
            Dim lines As New List(Of String) From {"[Target]", "DWF=" & DestinationName, "Type=" & CInt(SheetType),
                                                   "ProjectPath=" & ProjectPath, "LogFilePath=" & LogFilePath}
            For Each e In Entries
                lines.AddRange({"[Sheet]", "DWG=" & e.DwgName, "Layout=" & e.Layout, "Title=" & e.Title, "Setup=" & e.Nps, "OriginalSheetPath=" & e.NpsSourceDwg})
            Next
            System.IO.File.WriteAllLines(filePath, lines)
        End Sub

        ''' <summary>Reads a file written by WriteDsd or a sheet list with "[DWF6Sheet:name]" sections; a missing file throws.</summary>
        Public Sub ReadDsd(filePath As String)
            Entries.Clear()
            Dim entry As DsdEntry = Nothing
            For Each line In System.IO.File.ReadAllLines(filePath)
                If line = "[Sheet]" OrElse line.StartsWith("[DWF6Sheet:") Then
                    entry = New DsdEntry
                    Entries.Add(entry)
                    Continue For
                End If
                Dim eq = line.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim value = line.Substring(eq + 1).Trim
                Select Case line.Substring(0, eq).Trim
                    Case "DWF" : DestinationName = value
                    Case "Type" : SheetType = CType(CInt(value), SheetType)
                    Case "ProjectPath" : ProjectPath = value
                    Case "LogFilePath" : LogFilePath = value
                    Case "DWG" : entry.DwgName = value
                    Case "Layout" : entry.Layout = value
                    Case "Title" : entry.Title = value
                    Case "Setup" : entry.Nps = value
                    Case "OriginalSheetPath" : entry.NpsSourceDwg = value
                End Select
            Next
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
        Friend ReadOnly Property Entries As New List(Of DsdEntry)
        ''' <summary>Adds a copy of the entry.</summary>
        Public Function Add(entry As DsdEntry) As Integer
            Entries.Add(New DsdEntry With {.DwgName = entry.DwgName, .Layout = entry.Layout, .Title = entry.Title, .Nps = entry.Nps, .NpsSourceDwg = entry.NpsSourceDwg})
            Return Entries.Count - 1
        End Function
    End Class

    Public Class PlotConfig
        Friend Sub New(deviceName As String)
            Me.DeviceName = deviceName
        End Sub
        Public ReadOnly Property DeviceName As String
    End Class

    Public Class PlotConfigManager
        ''' <summary>The device must be a .pc3 of the host's plotter folder.</summary>
        Public Shared Function SetCurrentConfig(deviceName As String) As PlotConfig
            If Not PlotSettingsValidator.DeviceNames.Contains(deviceName, StringComparer.OrdinalIgnoreCase) Then Throw New Teigha.Runtime.Exception("Invalid plot device " & deviceName)
            Return New PlotConfig(deviceName)
        End Function
    End Class

    Public Enum SheetType
        ''' <summary>
        ''' This is the only member in this stub. The host's enum also has single-sheet and PDF
        ''' kinds, so any other number that ReadDsd casts stays without a name.
        ''' </summary>
        MultiDwgMultiSheet = 7
    End Enum
End Namespace
