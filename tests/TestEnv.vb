Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOAcadConn

''' <summary>
''' Shared test setup. The licence stand-in always refuses, so tests start behind it: Start registers
''' the plug-in's commands with the host, points the apps folder at the checkout's src/Apps and runs
''' the start-up steps that Initialize would reach. Host.LoadPlugin runs Initialize, whose refusal
''' makes SymbolicaLoad refuse for the rest of the process: run the host program in a process of its
''' own for that (RunHostProgram).
''' </summary>
Public Module TestEnv
    Public ReadOnly Property Checkout As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    Public ReadOnly Property AppsPath As String = IO.Path.Combine(Checkout, "src", "Apps") & "/"

    Friend ReadOnly Property Settings As TORTERIO.Symbolica.My.MySettings
        Get
            Return TORTERIO.Symbolica.My.MySettings.Default
        End Get
    End Property

    ''' <summary>Unloads a palette left by an earlier test, resets the settings and runs the start-up steps with a drawing open.</summary>
    Public Sub Start(Optional languageCode As String = "en-US")
        CadStandIn.CommandLine.Register(GetType(Symbolica_UiMain).Assembly)
        Symbolica_UiMain.SymbolicaCommands.SymbolicaUnLoad()
        For Each f In Application.OpenForms.Cast(Of Form).ToList
            f.Dispose()
        Next
        Settings.Reset()
        Settings.TORTERIOAcadAppsPath = AppsPath
        Settings.SymbolicaLanguageCode = languageCode
        If Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument Is Nothing Then SymbolicaHost.Host.NewDrawing()
        TORTERIOAcConn.AcConnect()
        Symbolica_UiMain.SymbolicaInitialize.InitializeValues_ResStrings()
        Symbolica_UiMain.SymbolicaInitialize.InitializeValues_BlockCalcAtt()
        Symbolica_UiMain.SymbolicaInitialize.InitializeValues_PrintConfigFiles()
        Symbolica_UiMain.SymbolicaInitialize.InitializeValues_PrintConfigFiles2()
        Symbolica_UiMain.SymbolicaInitialize.InitializeValues_FontFiles()
    End Sub

    ''' <summary>
    ''' Start, then SymbolicaLoad with a fresh message store (an earlier test's error messages would
    ''' make it unload the palette again); the palette shows its main tab.
    ''' </summary>
    Public Sub Load(Optional languageCode As String = "en-US")
        Start(languageCode)
        TORTERIO.TORTERIOTools.TORTERIOMessaging.clearMessages()
        Symbolica_UiMain.SymbolicaCommands.SymbolicaLoad()
        PaletteTabs().SelectedIndex = 0
    End Sub

    ''' <summary>Saves a new drawing whose model space Fill fills.</summary>
    Public Function SaveDrawing(fileName As String, fill As Action(Of Transaction, BlockTableRecord)) As String
        Using db As New Database(True, False)
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                fill(tr, TORTERIOAcTools.getModelSpace(tr, db, OpenMode.ForWrite))
                tr.Commit()
            End Using
            db.SaveAs(fileName, DwgVersion.Current)
        End Using
        Return fileName
    End Function

    ''' <summary>The window that shows the palette set's tabs, once SymbolicaLoad has built it.</summary>
    Public Function PaletteTabs() As TabControl
        Return CType(Symbolica_UiMain.MainUI.Parent.Parent, TabControl)
    End Function

    ''' <summary>Runs the action and closes each modal dialog it opens (MsgBox); returns the dialogs' texts.</summary>
    Public Function ClosingDialogs(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim running As Boolean = True
        Dim closer As New Threading.Thread(Sub()
                                               Do While running
                                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                                       Dim field = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                                       texts.Add(If(field Is Nothing, f.Text, CStr(field.GetValue(f))))
                                                       f.Invoke(Sub() f.Close())
                                                   Next
                                                   Threading.Thread.Sleep(50)
                                               Loop
                                           End Sub)
        closer.Start()
        Try
            action()
        Finally
            running = False
            closer.Join()
        End Try
        Return texts
    End Function

    ''' <summary>Runs the host program (SymbolicaHost.exe beside the tests) with the lines as its standard input; returns what it wrote.</summary>
    Public Function RunHostProgram(ParamArray lines() As String) As String
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SymbolicaHost.exe") & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(psi)
            Dim errors = p.StandardError.ReadToEndAsync()
            For Each line In lines
                p.StandardInput.WriteLine(line)
            Next
            p.StandardInput.Close()
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output & errors.Result
        End Using
    End Function
End Module
