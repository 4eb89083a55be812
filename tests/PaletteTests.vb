Imports System.ComponentModel
Imports System.Windows.Forms
Imports TORTERIO.Symbolica
Imports TORTERIO.Symbolica.SymbolicaAcad
Imports TORTERIO.TORTERIOTools

Public Class PaletteTests
    ''' <summary>
    ''' Reads the text of every page on the palette's tab control in tab order, so a test can
    ''' compare all titles as one array.
    ''' </summary>
    Private Shared Function TabTitles() As String()
        Return PaletteTabs().TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray
    End Function

    ''' <summary>
    ''' Searches the whole control tree under parent. Single fails the test if the name matches no
    ''' control or more than one, and the cast fails if the control found is not a T.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).Single, T)
    End Function

    ''' <summary>
    ''' The properties tab's grid row shown with the label, set as a user picks or types its value: through
    ''' the row's converter, as the .NET Framework's grid does (Mono's grid hands a picked text on unconverted).
    ''' </summary>
    Private Shared Sub SetGridValue(label As String, value As String)
        Dim row = GridRow(label)
        ' Mono's grid stores a typed text or a picked standard value as it is, without ConvertFrom.
        Dim converter = row.PropertyDescriptor.Converter
        ' Without standard values the typed text itself is stored. With them, the value stored is
        ' the one standard value whose converted text equals the given text.
        Dim picked As Object = value
        ' Single throws unless exactly one standard value converts to the text, so
        ' "German/Deutsch" must name exactly one entry in the language list.
        If converter.GetStandardValuesSupported() Then picked = converter.GetStandardValues().Cast(Of Object).Single(Function(v) converter.ConvertToString(v) = value)
        ' SetValue is looked up by reflection on the row's runtime type, because GridItem itself
        ' offers no way to set a value.
        row.GetType.GetMethod("SetValue").Invoke(row, {picked, Nothing})
    End Sub

    ''' <summary>The properties tab's grid row shown with the label.</summary>
    Private Shared Function GridRow(label As String) As GridItem
        ' Index 2 is the properties tab. It is selected before its grid is searched.
        PaletteTabs().SelectedIndex = 2
        Dim root As GridItem = Find(Of PropertyGrid)(PaletteTabs().TabPages(2), "PG_Properties").SelectedGridItem
        ' Climbs from whichever row is selected up to the root, so the search does not depend on
        ' the row an earlier step left selected.
        Do While root.Parent IsNot Nothing
            root = root.Parent
        Loop
        ' Rows are searched two levels down: the root's category items, then their rows. Single
        ' fails on a missing or duplicate label. Labels follow the language, so "Language
        ' selection" becomes "Sprachauswahl".
        Return root.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).Single(Function(i) i.Label = label)
    End Function

    <Fact>
    Public Sub StartUpStepsCopyPlotFilesAndFontsWithoutErrorAlsoOnALaterStart()
        ' The font target is the support path entry that ends in FONTS. Deleting the font first
        ' makes the first run really copy it.
        Dim files = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadAppCOM.Preferences.Files
        Dim font = IO.Path.Combine(files.SupportPath.Split(";"c).Single(Function(p) p.ToUpper.EndsWith("FONTS")), "ELVONIA.shx")
        If IO.File.Exists(font) Then IO.File.Delete(font)

        ' On the second start every file is already in place, and that start must still report no
        ' error.
        For Each run In {1, 2}
            TORTERIOMessaging.clearMessages()
            Start()
            Assert.False(TORTERIOMessaging.MessagesErrOccured(0))
        Next
        Assert.True(IO.File.Exists(font))
        Assert.True(IO.File.Exists(IO.Path.Combine(files.PrinterConfigPath, "ELVONIA_TiffFileOut.pc3")))
        Assert.True(IO.File.Exists(IO.Path.Combine(files.PrinterConfigPath, "PMP", "ELVONIA_PdfFileOut_AdobePro9.pmp")))
        Assert.True(IO.File.Exists(IO.Path.Combine(files.PrinterStyleSheetPath, "ELVONIA_BlackWhite.ctb")))
    End Sub

    <Fact>
    Public Sub StartUpStepsSkipAPdfDeviceWithoutItsPmpAndReportAFontTheFontsFolderLacks()
        Start()
        Dim files = TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcadAppCOM.Preferences.Files
        ' A temporary apps folder that holds only what this test needs, so both steps see a
        ' partial set of files.
        Dim apps = IO.Path.Combine(IO.Path.GetTempPath(), "SymbolicaStartApps") & "/"
        IO.Directory.CreateDirectory(apps & "SymbolicaNET/PlotDescriptions")
        ' Only the PDF device's pc3 is copied, so its pmp is missing. The print config step then
        ' returns False without adding an error.
        IO.File.Copy(AppsPath & "SymbolicaNET/PlotDescriptions/ELVONIA_PdfFileOut_AdobePro9.pc3", apps & "SymbolicaNET/PlotDescriptions/ELVONIA_PdfFileOut_AdobePro9.pc3", True)
        IO.Directory.CreateDirectory(apps & "SymbolicaNET/fonts")
        IO.File.WriteAllText(apps & "SymbolicaNET/fonts/A.shx", "font A")
        IO.File.WriteAllText(apps & "SymbolicaNET/fonts/B.shx", "font B")
        ' A folder stands where font A would go, so A can't be copied; B can.
        Dim blocked = IO.Directory.CreateDirectory(IO.Path.Combine(files.SupportPath.Split(";"c).Single(Function(p) p.ToUpper.EndsWith("FONTS")), "A.shx"))
        ' Pointing the apps path at the temporary folder makes both initialisation steps read
        ' their source files from it.
        Settings.TORTERIOAcadAppsPath = apps
        TORTERIOMessaging.clearMessages()
        Try
            Assert.False(Symbolica_UiMain.SymbolicaInitialize.InitializeValues_PrintConfigFiles2())
            Assert.False(TORTERIOMessaging.MessagesErrOccured(0))
            ' The font step returns False and does report an error, because A.shx cannot be
            ' written over the blocking folder.
            Assert.False(Symbolica_UiMain.SymbolicaInitialize.InitializeValues_FontFiles())
            Assert.True(TORTERIOMessaging.MessagesErrOccured(0))
        Finally
            ' Runs even when an assertion fails, so later tests inherit neither the blocking
            ' folder nor the messages.
            blocked.Delete()
            TORTERIOMessaging.clearMessages()
        End Try
    End Sub

    <Fact>
    Public Sub LoadShowsFiveTabsTranslated()
        ' Starts under the German culture. Tab titles, labels, tooltips and button texts must all
        ' come out translated after the load.
        Start("de-DE")
        SymbolicaHost.Host.RunCommand("SymbolicaLoad")

        ' FindForm gives the window that hosts the tab control. That window must be visible once
        ' the load command has run.
        Assert.True(PaletteTabs().FindForm.Visible)
        Assert.Equal({"Hauptmenü", "ELVONIA-Export", "Einstellungen", "Entwicklungsumgebung", "DWG-Austausch"}, TabTitles())
        Dim main = Symbolica_UiMain.MainUI
        Assert.Equal("Werkzeuge", Find(Of Label)(main, "L_Tools").Text)
        Assert.Equal("Attribute skalieren", main.ToolTipMain.GetToolTip(Find(Of Button)(main, "CMD_RescaleAttributes_EXEC")))
        Assert.Equal("Weiter", Find(Of Button)(Symbolica_UiMain.ExportUI, "CMD_DwgPropsNext").Text)
    End Sub

    <Fact>
    Public Sub UnLoadThenLoadBringsThePaletteBackWhole()
        Start()
        SymbolicaHost.Host.RunCommand("SymbolicaLoad")
        ' The exchange control is kept from before the unload, so the test can check that the
        ' unload disposed it.
        Dim exchange = Symbolica_UiMain.ExchangeUI

        SymbolicaHost.Host.RunCommand("SymbolicaUnLoad")
        Assert.True(exchange.IsDisposed)
        SymbolicaHost.Host.RunCommand("SymbolicaLoad")

        Assert.Equal(5, TabTitles().Length)
        ' After the reload, the fifth tab holds a new control that is not disposed. That control
        ' is the very first control on its page.
        Assert.False(Symbolica_UiMain.ExchangeUI.IsDisposed)
        Assert.Same(Symbolica_UiMain.ExchangeUI, PaletteTabs().TabPages(4).Controls(0))
        Assert.True(PaletteTabs().FindForm.Visible)
    End Sub

    <Fact>
    Public Sub LanguageChangeOnThePropertiesTabRetranslatesAllTabs()
        Start()
        SymbolicaHost.Host.RunCommand("SymbolicaLoad")
        Assert.Equal("Main menu", TabTitles()(0))

        ' The German entry is picked through the converter. The stored code becomes de-AT, and
        ' every tab is retranslated, not only the properties tab.
        SetGridValue("Language selection", "German/Deutsch")

        Assert.Equal("de-AT", Settings.SymbolicaLanguageCode)
        Assert.Equal({"Hauptmenü", "ELVONIA-Export", "Einstellungen", "Entwicklungsumgebung", "DWG-Austausch"}, TabTitles())
        Assert.Equal("Entwicklungsumgebung", Find(Of Label)(PaletteTabs().TabPages(3), "L_Caption01").Text)
        Dim versions = Find(Of ComboBox)(Symbolica_UiMain.ExportUI, "COMB_ExportConfigVersion")
        Assert.Equal("Version der Exportkonfiguration", Symbolica_UiMain.ExportUI.ToolTipMain.GetToolTip(versions))
        Assert.StartsWith("Listet die Ordner", Symbolica_UiMain.ExportUI.ToolTipSubInfo.GetToolTip(versions))

        ' The row's label is now German, so the row is looked up by its translated label.
        SetGridValue("Sprachauswahl", "English")
        Assert.Equal("en-US", Settings.SymbolicaLanguageCode)
        Assert.Equal("Main menu", TabTitles()(0))

        ' Typed text that names no language, and a reset of the row, keep the language.
        Dim row = GridRow("Language selection")
        ' The converter turns a text that names no language into a value. Storing that value must
        ' leave en-US unchanged.
        row.GetType.GetMethod("SetValue").Invoke(row, {row.PropertyDescriptor.Converter.ConvertFromString("Klingon"), Nothing})
        Assert.Equal("en-US", Settings.SymbolicaLanguageCode)
        Dim grid = Find(Of PropertyGrid)(PaletteTabs().TabPages(2), "PG_Properties")
        ' ResetSelectedProperty acts on the selected row, so the language row is selected first.
        grid.SelectedGridItem = GridRow("Language selection")
        grid.ResetSelectedProperty()
        Assert.Equal("en-US", Settings.SymbolicaLanguageCode)
        Assert.Equal("Main menu", TabTitles()(0))
    End Sub

    <Fact>
    Public Sub PropertiesTabRefusesAMissingSymbolFolderAndKeepsValuesOverARestart()
        Start()
        SymbolicaHost.Host.RunCommand("SymbolicaLoad")
        ' A real temporary folder. Its missing subfolder is the value the grid must refuse.
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "SymbolicaSymbols")).FullName

        ' ClosingDialogs returns the texts of the dialogs shown during the edit. Exactly one, the
        ' refusal, is expected, and the setting keeps its placeholder default.
        Dim shown = ClosingDialogs(Sub() SetGridValue("SymbolBasicDirectory", folder & "/missing"))
        Assert.Equal({"Directory does not exist"}, shown)
        Assert.Equal("<TORTERIOAcadAppsPath>\Symbols\ELVONIA", Settings.Symbolica_SymbolBaseDirectory)

        SetGridValue("SymbolBasicDirectory", folder)
        ' Unloading and then Reload re-read the stored settings. The accepted folder must
        ' therefore have been saved, while the other settings keep their values.
        SymbolicaHost.Host.RunCommand("SymbolicaUnLoad")
        Settings.Reload()

        Assert.Equal(folder, Settings.Symbolica_SymbolBaseDirectory)
        Assert.Equal("ELVONIA_TiffFileOut.pc3", Settings.ELVONIATiffPlotPC3Name)
        Assert.Equal(AppsPath, Settings.TORTERIOAcadAppsPath)
    End Sub

    <Fact>
    Public Sub MainTabShowsTheStoredSettingsWithoutOverwritingThem()
        Start()
        ' These settings are stored before the load, so the main tab has to read them into its
        ' controls. PlotCurrentDwg set to False shows up as the multiple-drawings radio button
        ' being checked.
        Settings.OMVspec_HeatingBlockLanguage = "EN"
        Settings.AppForm_RAD_PlotFunctions_PlotCurrentDwg = False
        Settings.Symbolica_PlotFunctionsFolder = AppsPath
        SymbolicaHost.Host.RunCommand("SymbolicaLoad")
        Dim main = Symbolica_UiMain.MainUI

        ' Checked again after the load, to show that filling the controls wrote no different value
        ' back.
        Assert.Equal("EN", Settings.OMVspec_HeatingBlockLanguage)
        Assert.True(Find(Of RadioButton)(main, "OPT_HCLanguage_EN").Checked)
        Assert.True(Find(Of RadioButton)(main, "RAD_PlotFunctions_PlotMultipleDwgs").Checked)
        Assert.Equal(AppsPath, Find(Of TextBox)(main, "TXT_PlotFunctions_Directory").Text)
        Assert.Contains("ELVONIA_TiffFileOut.pc3", Find(Of ComboBox)(main, "COMB_PlotFunctions_PlotterList").Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub MessagesAreShownExportedAndCleared()
        Start()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "SymbolicaMessages", "critical.txt")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        ' One message under the files filter, which must then appear in the messages window.
        TORTERIOMessaging.MessageAdd("first message", "PaletteTests", Nothing, TORTERIOMessaging.MsgTypes.mfilter_Files)

        SymbolicaHost.Host.RunCommand("SymbolicaShowMessages")
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) f.Text = "Messages" AndAlso f.Controls(0).Text.Contains("first message"))

        ' An empty file name writes no file and keeps the messages, so the last ID stays non-zero.
        SymbolicaHost.Host.RunCommand("ExportMessagesCritical", "")
        Assert.False(IO.File.Exists(file))
        Assert.NotEqual(0L, TORTERIOMessaging.MessagesLastID())

        ' Exporting to a real file writes the messages and then empties the list, so the last ID
        ' drops to 0.
        SymbolicaHost.Host.RunCommand("ExportMessagesCritical", file)
        Assert.Contains("first message", IO.File.ReadAllText(file))
        Assert.Equal(0L, TORTERIOMessaging.MessagesLastID())

        TORTERIOMessaging.MessageAdd("second message", "PaletteTests")
        ' The clear command empties the list without exporting anything.
        SymbolicaHost.Host.RunCommand("ExportMessagesClear")
        Assert.Equal(0L, TORTERIOMessaging.MessagesLastID())
    End Sub

    <Fact>
    Public Sub HostProgramReportsTheRefusedLicenceAndSymbolicaLoadRefuses()
        ' RunHostProgram returns the host's output for the given commands. That output must show
        ' the licence refusal and no loaded main menu.
        Dim output = RunHostProgram("SymbolicaLoad", "QUIT")

        Assert.Contains("Initialize: Licensing Error", output)
        Assert.DoesNotContain("SYMBOLICA-Main menu loaded", output)
    End Sub
End Class
