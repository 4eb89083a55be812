Imports TORTERIO.TORTERIOTools
Imports TORTERIO.Symbolica.SymbolicaAcad

Public Class HostStartTests
    ''' <summary>The start: the licence server refuses, so Initialize fails and SymbolicaLoad builds no UI.</summary>
    <Fact>
    Public Sub StartStopsAtTheLicenceAndSymbolicaLoadRefuses()
        TORTERIOMessaging.clearMessages()
        Dim start = CadStandIn.CommandLine.Transcript.Length

        Assert.False(SymbolicaHost.Host.LoadPlugin(GetType(Symbolica_UiMain).Assembly))
        Assert.Contains("Licensing Error", CadStandIn.CommandLine.Transcript.ToString(start, CadStandIn.CommandLine.Transcript.Length - start))

        Dim lastId = TORTERIOMessaging.MessagesLastID()
        SymbolicaHost.Host.RunCommand("symbolicaload")
        Dim file = IO.Path.GetTempFileName()
        TORTERIOMessaging.exportMessages(file, TORTERIOMessaging.MsgTypes.All, False, False, False, lastId)
        Assert.Contains("SYMBOLICA-License", IO.File.ReadAllText(file))
        Assert.Null(Symbolica_UiMain.MainUI)
        IO.File.Delete(file)
    End Sub
End Class
