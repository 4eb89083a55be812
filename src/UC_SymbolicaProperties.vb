' Hosts a property grid that edits the Symbolica user settings, picking one of two nested settings
' classes by the current language code so that labels, descriptions and categories appear in
' German or English. Both classes read and write the same My.Settings entries directly, so
' swapping the grid's object loses no values. Path and file properties test for existence after
' expanding the apps-path placeholder. When that test fails they keep the old value and show a
' message box. The language property goes through a converter that shows display names but stores
' culture codes. When it changes, the setter reloads resource strings and retranslates controls,
' and the grid's change handler then rebuilds the grid in the new language.
Imports System.ComponentModel
Imports TORTERIO.Symbolica.SymbolicaAcad.Symbolica_UiMain.SymbolicaInitialize

''' <summary>
''' Control for Symbolica-Properties
''' </summary>
''' <remarks></remarks>
Public Class UC_SymbolicaProperties

    ''' <summary>
    ''' Set to True only while the Load handler runs.
    ''' </summary>
    Private pIsLoading As Boolean = False  'shows, whether user-control is loading or not


#Region "privat Klassen für Property-Grid"
    ''' <summary>
    ''' German-labelled view of the settings. Its attributes drive the grid's display names,
    ''' grouping and descriptions, and DefaultValue decides which values the grid shows as unchanged
    ''' and what Reset restores.
    ''' </summary>
    Private Class PropertiesDE
        <DisplayName("Sprachauswahl")>
        <DefaultValue("de-AT")>
        <Description("Sprachauswahl für die Programmoberfläche/-meldungen von Symbolica, nicht von AutoCAD-Sprachversion abhängig")>
        <Category("Sprache")> <TypeConverter(GetType(UC_SymbolicaProperties.LanguageSelectConverter))>
        Public Property SymbolicaLanguageCode() As String
            Get
                Return My.Settings.SymbolicaLanguageCode
            End Get
            Set(ByVal Value As String)
                ' Only a real change stores the code, reloads the resource strings and
                ' retranslates the user controls. Picking the current language again does nothing.
                ' This instance is replaced by the grid's change handler right after the setter
                ' returns.
                If My.Settings.SymbolicaLanguageCode <> Value Then
                    My.Settings.SymbolicaLanguageCode = Value
                    InitializeValues_ResStrings()
                    SymbolicaAcad.Symbolica_UiMain.translateUserControls()
                End If
            End Set
        End Property

        <DisplayName("SymbolBasisVerzeichnis")>
        <DefaultValue("")>
        <Description("Verzeichnis, unter welchem die Symbole/Blockdefinitionen gespeichert sind")>
        <Category("Symbole")>
        Public Property SymbolBaseDirectory() As String
            Get
                Return My.Settings.Symbolica_SymbolBaseDirectory
            End Get
            Set(ByVal Value As String)
                ' The placeholder is replaced in any case, so "<torterioacadappspath>" matches as
                ' well, and the rest of the path keeps its case for file systems that heed it. Only
                ' the existence check uses the expanded path. The unexpanded text, placeholder
                ' included, is what gets stored. Example: "<TorterioAcadAppsPath>\Symbols" is
                ' checked as the apps path followed by "\Symbols", but saved exactly as typed.
                If My.Computer.FileSystem.DirectoryExists(Replace(Value, "<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath, Compare:=CompareMethod.Text)) Then
                    My.Settings.Symbolica_SymbolBaseDirectory = Value
                Else
                    ' On a missing directory the previous setting stays. An empty entry also fails
                    ' the existence test, so the base directory cannot be cleared from the grid.
                    MsgBox("Das angegebene Verzeichnis existiert nicht")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shows Boolean settings as "Ja"/"Nein" instead of True/False. Only the German class
        ''' attaches it.
        ''' </summary>
        Private Class TORTERIOTypeConv_Boolean
            Inherits System.ComponentModel.BooleanConverter
            Public Overrides Function ConvertFrom( _
                   ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                   ByVal culture As System.Globalization.CultureInfo, _
                   ByVal value As Object) As Object
                ' Any casing of "ja" gives True. Every other text, including "Nein" or a typo,
                ' gives False.
                Return (value.ToString.ToUpper = "JA")
            End Function
            Public Overrides Function ConvertTo( _
                   ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                   ByVal culture As System.Globalization.CultureInfo, _
                   ByVal value As Object, ByVal destinationType As System.Type) As Object
                ' Returns "Ja" or "Nein" whatever destination type is requested. The base
                ' converter's standard True/False values also pass through here, so the grid's
                ' dropdown lists these words.
                Return IIf(CBool(value), "Ja", "Nein").ToString
            End Function
        End Class

        ''' <summary>
        ''' Writes straight into the setting with no validation. The same holds for the other
        ''' Boolean property below.
        ''' </summary>
        <DisplayName("DoEventsAfterInsert")>
        <DefaultValue(True)>
        <Description("legt fest, ob nach Einsetzen eines Symbols die Textauswertung darunterliegender Geometrie ausgeführt werden soll")>
        <Category("Symbole")> <TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property DoEventsAfterInsert() As Boolean
            Get
                Return My.Settings.Symbolica_DoEventsAfterInsert
            End Get
            Set(ByVal Value As Boolean)
                My.Settings.Symbolica_DoEventsAfterInsert = Value
            End Set
        End Property

        <DisplayName("Geom-Aktivierung")>
        <DefaultValue(True)>
        <Description("legt fest, ob nach Einsetzen eines Symbols über bestehender Geometrie diese (zum effizienteren Löschen) markiert werden soll")>
        <Category("Symbole")> <TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property GripGeomAfterInsert() As Boolean
            Get
                Return My.Settings.Symbolica_GripGeomAfterInsert
            End Get
            Set(ByVal Value As Boolean)
                My.Settings.Symbolica_GripGeomAfterInsert = Value
            End Set
        End Property

        <DisplayName("PDSImport-ConfigDatei")>
        <DefaultValue("")>
        <Description("Dateiname für die Einstellungen bei PDS-Import (ELVONIA-intern)")>
        <Category("PDSImport")>
        Public Property Symbolica_PdsImport_ConfigFile() As String
            Get
                Return My.Settings.Symbolica_PdsImport_ConfigFile
            End Get
            Set(ByVal Value As String)
                ' Same placeholder expansion as the directory setter, but it tests for a file. The
                ' stored text stays unexpanded, and an empty entry is rejected.
                If My.Computer.FileSystem.FileExists(Replace(Value, "<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath, Compare:=CompareMethod.Text)) Then
                    My.Settings.Symbolica_PdsImport_ConfigFile = Value
                Else
                    MsgBox("Die angegebene Datei existiert nicht")
                End If
            End Set
        End Property

        <DisplayName("PDSImport-Vorlagendatei")>
        <DefaultValue("")>
        <Description("Dateiname für die Vorlagendatei mit Definitionen von Textstilen/Bemassungsstilen/... für PDS-Import (ELVONIA-intern)")>
        <Category("PDSImport")>
        Public Property Symbolica_PdsImport_Template() As String
            Get
                Return My.Settings.Symbolica_PdsImport_Template
            End Get
            Set(ByVal Value As String)
                If My.Computer.FileSystem.FileExists(Replace(Value, "<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath, Compare:=CompareMethod.Text)) Then
                    My.Settings.Symbolica_PdsImport_Template = Value
                Else
                    MsgBox("Die angegebene Datei existiert nicht")
                End If
            End Set
        End Property

        <DisplayName("ExportCOO-Layer")>
        <DefaultValue("*")>
        <Description("Layernamen als Filter vor COO-Export")>
        <Category("ELVONIAExport")>
        Public Property ExportCOOLayer() As String
            Get
                Return My.Settings.Symbolica_ExportCOOLayer
            End Get
            Set(ByVal Value As String)
                ' Blank or whitespace-only input falls back to "*", so the setting is never empty.
                ' Other input is stored trimmed, e.g. "  A* " becomes "A*".
                If Value.Trim.Length = 0 Then Value = "*"
                My.Settings.Symbolica_ExportCOOLayer = Value.Trim
            End Set
        End Property
    End Class

    ''' <summary>
    ''' English counterpart with the same property names and setters, which the change handler
    ''' depends on. Its Boolean properties carry no custom converter, so they show as True/False.
    ''' </summary>
    Private Class PropertiesEN
        <DisplayName("Language selection")>
        <DefaultValue("en-US")>
        <Description("Select language of Symbolica-userinterface/-messages, (independent from AutoCAD-language)")>
        <Category("Language")> <TypeConverter(GetType(UC_SymbolicaProperties.LanguageSelectConverter))>
        Public Property SymbolicaLanguageCode() As String
            Get
                Return My.Settings.SymbolicaLanguageCode
            End Get
            Set(ByVal Value As String)
                If My.Settings.SymbolicaLanguageCode <> Value Then
                    My.Settings.SymbolicaLanguageCode = Value
                    InitializeValues_ResStrings()
                    SymbolicaAcad.Symbolica_UiMain.translateUserControls()
                End If
            End Set
        End Property

        <DisplayName("SymbolBasicDirectory")>
        <DefaultValue("")>
        <Description("Directory, where the Symbole/Blockdefinitions are stored")>
        <Category("Symbols")>
        Public Property SymbolBaseDirectory() As String
            Get
                Return My.Settings.Symbolica_SymbolBaseDirectory
            End Get
            Set(ByVal Value As String)
                If My.Computer.FileSystem.DirectoryExists(Replace(Value, "<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath, Compare:=CompareMethod.Text)) Then
                    My.Settings.Symbolica_SymbolBaseDirectory = Value
                Else
                    MsgBox("Directory does not exist")
                End If
            End Set
        End Property

        <DisplayName("DoEventsAfterInsert")>
        <DefaultValue(True)>
        <Description("if set, after every Block-Insert/Copy/Move-action will Symbolica look for existing TextStrings underlaying to BlockAttributes and, if possible, transfer these TextValues into the BlockAttributes")>
        <Category("Symbols")>
        Public Property DoEventsAfterInsert() As Boolean
            Get
                Return My.Settings.Symbolica_DoEventsAfterInsert
            End Get
            Set(ByVal Value As Boolean)
                My.Settings.Symbolica_DoEventsAfterInsert = Value
            End Set
        End Property

        <DisplayName("Geom-Gripping")>
        <DefaultValue(True)>
        <Description("if set, after every Block-Insert/Copy/Move-action will Symbolica look for existing geometry underlaying to BlockReference and will grip it (to be more efficient with erase)")>
        <Category("Symbols")>
        Public Property GripGeomAfterInsert() As Boolean
            Get
                Return My.Settings.Symbolica_GripGeomAfterInsert
            End Get
            Set(ByVal Value As Boolean)
                My.Settings.Symbolica_GripGeomAfterInsert = Value
            End Set
        End Property

        <DisplayName("PDSImport-ConfigFile")>
        <DefaultValue("")>
        <Description("Filename with Properties for PDS-Import (ELVONIA-intern)")>
        <Category("PDSImport")>
        Public Property Symbolica_PdsImport_ConfigFile() As String
            Get
                Return My.Settings.Symbolica_PdsImport_ConfigFile
            End Get
            Set(ByVal Value As String)
                If My.Computer.FileSystem.FileExists(Replace(Value, "<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath, Compare:=CompareMethod.Text)) Then
                    My.Settings.Symbolica_PdsImport_ConfigFile = Value
                Else
                    MsgBox("File does not exist")
                End If
            End Set
        End Property

        <DisplayName("PDSImport-TemplateFile")>
        <DefaultValue("")>
        <Description("Filename of template-file with textstyles/dimensionstyles/... for PDS-Import (ELVONIA-intern)")>
        <Category("PDSImport")>
        Public Property Symbolica_PdsImport_Template() As String
            Get
                Return My.Settings.Symbolica_PdsImport_Template
            End Get
            Set(ByVal Value As String)
                If My.Computer.FileSystem.FileExists(Replace(Value, "<TORTERIOAcadAppsPath>", My.Settings.TORTERIOAcadAppsPath, Compare:=CompareMethod.Text)) Then
                    My.Settings.Symbolica_PdsImport_Template = Value
                Else
                    MsgBox("File does not exist")
                End If
            End Set
        End Property

        <DisplayName("ExportCOO-Layer")>
        <DefaultValue("*")>
        <Description("Layernames as Filter for COO-Export")>
        <Category("ELVONIAExport")>
        Public Property ExportCOOLayer() As String
            Get
                Return My.Settings.Symbolica_ExportCOOLayer
            End Get
            Set(ByVal Value As String)
                If Value.Trim.Length = 0 Then Value = "*"
                My.Settings.Symbolica_ExportCOOLayer = Value.Trim
            End Set
        End Property
    End Class
#End Region

    ''' <summary>
    ''' Lets the language property show readable names while My.Settings holds culture codes. The
    ''' grid lists the codes as standard values and renders them through ConvertTo. A chosen or
    ''' typed name comes back through ConvertFrom as its code.
    ''' </summary>
    Public Class LanguageSelectConverter
        Inherits System.ComponentModel.StringConverter

        ''' <summary>
        ''' pID and pNames are parallel arrays: entry i of one belongs to entry i of the other. Both
        ''' must keep the same length and order.
        ''' </summary>
        Private pID() As String = {"en-US", "de-AT"}
        Private pNames() As String = {"English", "German/Deutsch"}

        Public Overrides Function GetStandardValuesSupported( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' Turns on the dropdown. GetStandardValuesExclusive is not overridden, so the grid
            ' also accepts typed text, and ConvertFrom has to handle it.
            Return True
        End Function

        Public Overrides Function GetStandardValues( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            ' The list holds codes, not names. The grid converts each one through ConvertTo, so
            ' users see "English" and "German/Deutsch".
            Return New StandardValuesCollection(pID)
        End Function

        Public Overrides Function ConvertFrom( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object) As Object

            ' Starting from the stored code means an unmatched entry returns the current language,
            ' which the property setter then treats as no change. Example: "German/Deutsch"
            ' matches index 1 and returns "de-AT", while "Deutsch" alone matches nothing and
            ' returns the current code.
            Dim r As String = My.Settings.SymbolicaLanguageCode
            Dim bFoundOutValue As Boolean = False
            For i As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                ' Matching is exact and case-sensitive. Text not in pNames keeps the current
                ' language code, so nothing changes.
                If pNames(i) = CStr(value) Then
                    r = pID(i) : bFoundOutValue = True : Exit For
                End If
            Next
            Return r
        End Function

        Public Overrides Function ConvertTo( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, ByVal destinationType As System.Type) As Object

            Dim r As String = ""
            Dim bFoundOutValue As Boolean = False
            ' Looks the code up in pID and returns the name at the same index, e.g. "en-US" gives
            ' "English".
            For i As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                If pID(i) = CStr(value) Then
                    r = pNames(i) : bFoundOutValue = True : Exit For
                End If
            Next
            ' A code missing from pID, such as a bare "DE" that Load accepts, falls through to the
            ' base StringConverter, so the grid shows the raw code.
            If Not bFoundOutValue Then r = CStr(MyBase.ConvertTo(context, culture, value, destinationType))
            Return r
        End Function

    End Class

    Private Sub UC_SymbolicaProperties_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pIsLoading = True

        ' The comparison ignores case and accepts bare "EN"/"DE" as well as the full codes. Any
        ' other stored code leaves the grid without a selected object.
        Select Case My.Settings.SymbolicaLanguageCode.ToUpper
            Case "EN", "EN-US"
                Me.PG_Properties.SelectedObject = New PropertiesEN
            Case "DE", "DE-AT"
                Me.PG_Properties.SelectedObject = New PropertiesDE
        End Select

        pIsLoading = False
    End Sub

    Private Sub PG_Properties_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles PG_Properties.PropertyValueChanged
        ' Only a language change rebuilds the grid. The check relies on both classes using this
        ' exact property name. By the time this runs, the setter has stored the new code, so the
        ' Select picks the class for the new language. The fresh instance reads the same settings,
        ' so every other value carries over.
        If e.ChangedItem.PropertyDescriptor.Name = "SymbolicaLanguageCode" Then
            Select Case My.Settings.SymbolicaLanguageCode.ToUpper
                Case "EN", "EN-US"
                    Me.PG_Properties.SelectedObject = New PropertiesEN
                Case "DE", "DE-AT"
                    Me.PG_Properties.SelectedObject = New PropertiesDE
            End Select
        End If
    End Sub


    Sub myFinalize()
        ' The IsDisposed guard makes repeated calls harmless.
        If Not Me.IsDisposed Then Me.Dispose()
    End Sub

End Class
