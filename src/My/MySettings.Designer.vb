Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.7.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TORTERIOAcadAppsPath() As String
            Get
                Return CType(Me("TORTERIOAcadAppsPath"),String)
            End Get
            Set
                Me("TORTERIOAcadAppsPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property AppForm_COMB_ExportConfigVersion() As String
            Get
                Return CType(Me("AppForm_COMB_ExportConfigVersion"),String)
            End Get
            Set
                Me("AppForm_COMB_ExportConfigVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("en-US")>  _
        Public Property SymbolicaLanguageCode() As String
            Get
                Return CType(Me("SymbolicaLanguageCode"),String)
            End Get
            Set
                Me("SymbolicaLanguageCode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SymbolicaNET\symbolica_std16x16.ico")>  _
        Public Property SymbolicaIconFileName() As String
            Get
                Return CType(Me("SymbolicaIconFileName"),String)
            End Get
            Set
                Me("SymbolicaIconFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SymbolicaNET\resources\res.mdb")>  _
        Public Property ResourceFileName() As String
            Get
                Return CType(Me("ResourceFileName"),String)
            End Get
            Set
                Me("ResourceFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ELVONIA_TiffFileOut.pc3")>  _
        Public Property ELVONIATiffPlotPC3Name() As String
            Get
                Return CType(Me("ELVONIATiffPlotPC3Name"),String)
            End Get
            Set
                Me("ELVONIATiffPlotPC3Name") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("X_BRA_ALG_____V")>  _
        Public Property ELVONIAPlot_ViewPortLayer() As String
            Get
                Return CType(Me("ELVONIAPlot_ViewPortLayer"),String)
            End Get
            Set
                Me("ELVONIAPlot_ViewPortLayer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SK-EDMS_ELVONIA-PK_STANDARD_OHNE-AENDERUNGEN*")>  _
        Public Property OMVspec_TitleBlockNames() As String
            Get
                Return CType(Me("OMVspec_TitleBlockNames"),String)
            End Get
            Set
                Me("OMVspec_TitleBlockNames") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\Symbols\ELVONIA")>  _
        Public Property Symbolica_SymbolBaseDirectory() As String
            Get
                Return CType(Me("Symbolica_SymbolBaseDirectory"),String)
            End Get
            Set
                Me("Symbolica_SymbolBaseDirectory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("*")>  _
        Public Property Symbolica_ExportCOOLayer() As String
            Get
                Return CType(Me("Symbolica_ExportCOOLayer"),String)
            End Get
            Set
                Me("Symbolica_ExportCOOLayer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ELVONIAVersion() As Boolean
            Get
                Return CType(Me("ELVONIAVersion"),Boolean)
            End Get
            Set
                Me("ELVONIAVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Symbolica_DoEventsAfterInsert() As Boolean
            Get
                Return CType(Me("Symbolica_DoEventsAfterInsert"),Boolean)
            End Get
            Set
                Me("Symbolica_DoEventsAfterInsert") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Symbolica_GripGeomAfterInsert() As Boolean
            Get
                Return CType(Me("Symbolica_GripGeomAfterInsert"),Boolean)
            End Get
            Set
                Me("Symbolica_GripGeomAfterInsert") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Symbolica_ELVONIAInternalActivate() As Boolean
            Get
                Return CType(Me("Symbolica_ELVONIAInternalActivate"),Boolean)
            End Get
            Set
                Me("Symbolica_ELVONIAInternalActivate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Symbolica_AttSetWidth_LastInput() As Double
            Get
                Return CType(Me("Symbolica_AttSetWidth_LastInput"),Double)
            End Get
            Set
                Me("Symbolica_AttSetWidth_LastInput") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AppForm_RAD_PlotFunctions_ToPlotter() As Boolean
            Get
                Return CType(Me("AppForm_RAD_PlotFunctions_ToPlotter"),Boolean)
            End Get
            Set
                Me("AppForm_RAD_PlotFunctions_ToPlotter") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AppForm_RAD_PlotFunctions_PlotCurrentDwg() As Boolean
            Get
                Return CType(Me("AppForm_RAD_PlotFunctions_PlotCurrentDwg"),Boolean)
            End Get
            Set
                Me("AppForm_RAD_PlotFunctions_PlotCurrentDwg") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AppForm_CHK_SingleCharToTextLine_AlignFit() As Boolean
            Get
                Return CType(Me("AppForm_CHK_SingleCharToTextLine_AlignFit"),Boolean)
            End Get
            Set
                Me("AppForm_CHK_SingleCharToTextLine_AlignFit") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AppForm_CHK_RescaleAttributes_SetTextWidth() As Boolean
            Get
                Return CType(Me("AppForm_CHK_RescaleAttributes_SetTextWidth"),Boolean)
            End Get
            Set
                Me("AppForm_CHK_RescaleAttributes_SetTextWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AppForm_CHK_RescaleAttributes_ScaleAttPos() As Boolean
            Get
                Return CType(Me("AppForm_CHK_RescaleAttributes_ScaleAttPos"),Boolean)
            End Get
            Set
                Me("AppForm_CHK_RescaleAttributes_ScaleAttPos") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AppForm_CHK_PlotFunctions_ScaleLineWeight() As Boolean
            Get
                Return CType(Me("AppForm_CHK_PlotFunctions_ScaleLineWeight"),Boolean)
            End Get
            Set
                Me("AppForm_CHK_PlotFunctions_ScaleLineWeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AcEvent_GripAfterModified() As Boolean
            Get
                Return CType(Me("AcEvent_GripAfterModified"),Boolean)
            End Get
            Set
                Me("AcEvent_GripAfterModified") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AcEvent_GripAfterAppend() As Boolean
            Get
                Return CType(Me("AcEvent_GripAfterAppend"),Boolean)
            End Get
            Set
                Me("AcEvent_GripAfterAppend") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property Symbolica_AppFormELVONIADwgPrepareSource() As String
            Get
                Return CType(Me("Symbolica_AppFormELVONIADwgPrepareSource"),String)
            End Get
            Set
                Me("Symbolica_AppFormELVONIADwgPrepareSource") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property Symbolica_AppFormELVONIADwgPrepareDest() As String
            Get
                Return CType(Me("Symbolica_AppFormELVONIADwgPrepareDest"),String)
            End Get
            Set
                Me("Symbolica_AppFormELVONIADwgPrepareDest") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Symbolica_DwgPrepare_ContinueOnXRefError() As Boolean
            Get
                Return CType(Me("Symbolica_DwgPrepare_ContinueOnXRefError"),Boolean)
            End Get
            Set
                Me("Symbolica_DwgPrepare_ContinueOnXRefError") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ZNR")>  _
        Public Property OMVspec_TitleBlockAttNames_ZNR() As String
            Get
                Return CType(Me("OMVspec_TitleBlockAttNames_ZNR"),String)
            End Get
            Set
                Me("OMVspec_TitleBlockAttNames_ZNR") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MRP-NR")>  _
        Public Property OMVspec_TitleBlockAttNames_PROJNR() As String
            Get
                Return CType(Me("OMVspec_TitleBlockAttNames_PROJNR"),String)
            End Get
            Set
                Me("OMVspec_TitleBlockAttNames_PROJNR") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AE")>  _
        Public Property OMVspec_TitleBlockAttNames_REV() As String
            Get
                Return CType(Me("OMVspec_TitleBlockAttNames_REV"),String)
            End Get
            Set
                Me("OMVspec_TitleBlockAttNames_REV") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("BEZEICHNUNG")>  _
        Public Property OMVspec_TitleBlockAttNames_BEZ() As String
            Get
                Return CType(Me("OMVspec_TitleBlockAttNames_BEZ"),String)
            End Get
            Set
                Me("OMVspec_TitleBlockAttNames_BEZ") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Symbolica_DwgPrepare_ContinueOnDwgError() As Boolean
            Get
                Return CType(Me("Symbolica_DwgPrepare_ContinueOnDwgError"),Boolean)
            End Get
            Set
                Me("Symbolica_DwgPrepare_ContinueOnDwgError") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SK-EDMS_AENDERUNG_BLOCK")>  _
        Public Property OMVspec_RevisionBlockNames() As String
            Get
                Return CType(Me("OMVspec_RevisionBlockNames"),String)
            End Get
            Set
                Me("OMVspec_RevisionBlockNames") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AEND-TEXT;DAT;GEZ;GEPR")>  _
        Public Property OMVspec_RevisionBlockAttsToClear() As String
            Get
                Return CType(Me("OMVspec_RevisionBlockAttsToClear"),String)
            End Get
            Set
                Me("OMVspec_RevisionBlockAttsToClear") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("GEPR;GEZ;DAT")>  _
        Public Property OMVspec_TitleBlockAttsToClear() As String
            Get
                Return CType(Me("OMVspec_TitleBlockAttsToClear"),String)
            End Get
            Set
                Me("OMVspec_TitleBlockAttsToClear") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("*|X_SKO_*;*|X_LEG_*;*|X_BRA_*")>  _
        Public Property OMVspec_XRefBorderLayersToFreeze() As String
            Get
                Return CType(Me("OMVspec_XRefBorderLayersToFreeze"),String)
            End Get
            Set
                Me("OMVspec_XRefBorderLayersToFreeze") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")>  _
        Public Property Symbolica_DwgComp_ResColor_NEW() As Global.System.Drawing.Color
            Get
                Return CType(Me("Symbolica_DwgComp_ResColor_NEW"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Symbolica_DwgComp_ResColor_NEW") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Fuchsia")>  _
        Public Property Symbolica_DwgComp_ResColor_MODIFIED() As Global.System.Drawing.Color
            Get
                Return CType(Me("Symbolica_DwgComp_ResColor_MODIFIED"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Symbolica_DwgComp_ResColor_MODIFIED") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Yellow")>  _
        Public Property Symbolica_DwgComp_ResColor_ERASED() As Global.System.Drawing.Color
            Get
                Return CType(Me("Symbolica_DwgComp_ResColor_ERASED"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Symbolica_DwgComp_ResColor_ERASED") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OMVspec_InternalToolsEnable() As String
            Get
                Return CType(Me("OMVspec_InternalToolsEnable"),String)
            End Get
            Set
                Me("OMVspec_InternalToolsEnable") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OMVspec_InternalToolsEnableDate() As String
            Get
                Return CType(Me("OMVspec_InternalToolsEnableDate"),String)
            End Get
            Set
                Me("OMVspec_InternalToolsEnableDate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Silver")>  _
        Public Property OMVspec_XRefLayerColorDefault() As Global.System.Drawing.Color
            Get
                Return CType(Me("OMVspec_XRefLayerColorDefault"),Global.System.Drawing.Color)
            End Get
            Set
                Me("OMVspec_XRefLayerColorDefault") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\SymbolicaNET\PdsImport\PDSExchangeCfg.SQLite")>  _
        Public Property Symbolica_PdsImport_ConfigFile() As String
            Get
                Return CType(Me("Symbolica_PdsImport_ConfigFile"),String)
            End Get
            Set
                Me("Symbolica_PdsImport_ConfigFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\SymbolicaNET\PdsImport\Template.dwg")>  _
        Public Property Symbolica_PdsImport_Template() As String
            Get
                Return CType(Me("Symbolica_PdsImport_Template"),String)
            End Get
            Set
                Me("Symbolica_PdsImport_Template") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property Symbolica_PdsImport_DirectorySource() As String
            Get
                Return CType(Me("Symbolica_PdsImport_DirectorySource"),String)
            End Get
            Set
                Me("Symbolica_PdsImport_DirectorySource") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property Symbolica_PdsImport_DirectoryDest() As String
            Get
                Return CType(Me("Symbolica_PdsImport_DirectoryDest"),String)
            End Get
            Set
                Me("Symbolica_PdsImport_DirectoryDest") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Symbolica_PdsImport_CurrentFileOnly() As Boolean
            Get
                Return CType(Me("Symbolica_PdsImport_CurrentFileOnly"),Boolean)
            End Get
            Set
                Me("Symbolica_PdsImport_CurrentFileOnly") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PDS")>  _
        Public Property Symbolica_PdsImport_Type() As String
            Get
                Return CType(Me("Symbolica_PdsImport_Type"),String)
            End Get
            Set
                Me("Symbolica_PdsImport_Type") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\SymbolicaNET\HeatingCircuits.xls")>  _
        Public Property Symbolica_Heizkreise_BaseFileName() As String
            Get
                Return CType(Me("Symbolica_Heizkreise_BaseFileName"),String)
            End Get
            Set
                Me("Symbolica_Heizkreise_BaseFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DE")>  _
        Public Property OMVspec_HeatingBlockLanguage() As String
            Get
                Return CType(Me("OMVspec_HeatingBlockLanguage"),String)
            End Get
            Set
                Me("OMVspec_HeatingBlockLanguage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\Symbols\ELVONIA\HEATINGCIRCUIT\HC_SK_DescriptionBlock_E.dwg")>  _
        Public Property OMVspec_HeatingBlockEnglish() As String
            Get
                Return CType(Me("OMVspec_HeatingBlockEnglish"),String)
            End Get
            Set
                Me("OMVspec_HeatingBlockEnglish") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\Symbols\ELVONIA\HEATINGCIRCUIT\HC_SK_DescriptionBlock_D.dwg")>  _
        Public Property OMVspec_HeatingBlockGerman() As String
            Get
                Return CType(Me("OMVspec_HeatingBlockGerman"),String)
            End Get
            Set
                Me("OMVspec_HeatingBlockGerman") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\Symbols\ELVONIA\HEATINGCIRCUIT\HC_DivDescription.dwg")>  _
        Public Property OMVspec_HeatingBlock_DivDescription() As String
            Get
                Return CType(Me("OMVspec_HeatingBlock_DivDescription"),String)
            End Get
            Set
                Me("OMVspec_HeatingBlock_DivDescription") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\Symbols\ELVONIA\HEATINGCIRCUIT\HC_SectionStart_")>  _
        Public Property OMVspec_HeatingBlock_Start_PREFIX() As String
            Get
                Return CType(Me("OMVspec_HeatingBlock_Start_PREFIX"),String)
            End Get
            Set
                Me("OMVspec_HeatingBlock_Start_PREFIX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>\Symbols\ELVONIA\HEATINGCIRCUIT\HC_SectionEnd_")>  _
        Public Property OMVspec_HeatingBlock_End_PREFIX() As String
            Get
                Return CType(Me("OMVspec_HeatingBlock_End_PREFIX"),String)
            End Get
            Set
                Me("OMVspec_HeatingBlock_End_PREFIX") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("H_ALG_GRA_BES_")>  _
        Public Property OMVspec_HeatingLayer_Graphic() As String
            Get
                Return CType(Me("OMVspec_HeatingLayer_Graphic"),String)
            End Get
            Set
                Me("OMVspec_HeatingLayer_Graphic") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("H_ALG_TXT_BES_")>  _
        Public Property OMVspec_HeatingLayer_Text() As String
            Get
                Return CType(Me("OMVspec_HeatingLayer_Text"),String)
            End Get
            Set
                Me("OMVspec_HeatingLayer_Text") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property OMVspec_HeatingColor() As Integer
            Get
                Return CType(Me("OMVspec_HeatingColor"),Integer)
            End Get
            Set
                Me("OMVspec_HeatingColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ACAD_ISO02W100")>  _
        Public Property OMVspec_HeatingLinetype_Graphic() As String
            Get
                Return CType(Me("OMVspec_HeatingLinetype_Graphic"),String)
            End Get
            Set
                Me("OMVspec_HeatingLinetype_Graphic") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CONTINUOUS")>  _
        Public Property OMVspec_HeatingLinetype_Text() As String
            Get
                Return CType(Me("OMVspec_HeatingLinetype_Text"),String)
            End Get
            Set
                Me("OMVspec_HeatingLinetype_Text") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.25")>  _
        Public Property OMVspec_HeatingLinetypeScale_Graphic() As Double
            Get
                Return CType(Me("OMVspec_HeatingLinetypeScale_Graphic"),Double)
            End Get
            Set
                Me("OMVspec_HeatingLinetypeScale_Graphic") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("R2_ORACLE")>  _
        Public Property OMVspec_TagDbConnectType() As String
            Get
                Return CType(Me("OMVspec_TagDbConnectType"),String)
            End Get
            Set
                Me("OMVspec_TagDbConnectType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT * FROM Q_SymbolicaFinal")>  _
        Public Property OMVspec_TagDbConnect_R1QueryStr_MDB1() As String
            Get
                Return CType(Me("OMVspec_TagDbConnect_R1QueryStr_MDB1"),String)
            End Get
            Set
                Me("OMVspec_TagDbConnect_R1QueryStr_MDB1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT * FROM Q_SymbolicaFinal")>  _
        Public Property OMVspec_TagDbConnect_R1QueryStr_MDB2() As String
            Get
                Return CType(Me("OMVspec_TagDbConnect_R1QueryStr_MDB2"),String)
            End Get
            Set
                Me("OMVspec_TagDbConnect_R1QueryStr_MDB2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT TAG as ORA_TAG, SPPID_TAG AS ORA_NAME, DESCRIPTION as ORA_DESCRIPTION, I_GUID"& _ 
            " AS ORA_SAPID, PLANTCODE as ORA_PLANTCODE, PLANTCODEMEMBER as ORA_PLANTCODEMEMBE"& _ 
            "R, TAGSTATUS"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"FROM ELVONIA_AUSTRIAPIDP1_OM_TO_SYMBOLICA;")>  _
        Public Property OMVspec_TagDbConnect_R2QueryStr_SQLite() As String
            Get
                Return CType(Me("OMVspec_TagDbConnect_R2QueryStr_SQLite"),String)
            End Get
            Set
                Me("OMVspec_TagDbConnect_R2QueryStr_SQLite") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SELECT "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"replace(concat(concat(';',TAG),';'),'; ',';') as ORA_TAG,"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"replace(concat(concat(';',PLANTCOD"& _ 
            "E),';'),'; ',';') as ORA_PLANTCODE,"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"replace(concat(concat(';',I_GUID),';'),'; ',';') as ORA_SAP"& _ 
            "ID,"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"replace(concat(concat(';',DESCRIPTION),';'),'; ',';') as ORA_DESCRIPTION,"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"PLANTCODEMEMBER as ORA_PLANTCODEMEMBER,"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"SPPID_TAG as ORA_NAME,"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"TAGSTATUS"& _ 
            " as ORA_TAGSTATUS "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"FROM OM_TO_SYMBOLICA WHERE PLANTITEMTYPE <> 'Pipe Run'")>  _
        Public Property OMVspec_TagDbConnect_R2QueryStr_Oracle() As String
            Get
                Return CType(Me("OMVspec_TagDbConnect_R2QueryStr_Oracle"),String)
            End Get
            Set
                Me("OMVspec_TagDbConnect_R2QueryStr_Oracle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=ORAOLEDB.ORACLE;Data Source=(DESCRIPTION=(ADDRESS_LIST=(ADDRESS=(PROTOCOL="& _ 
            "TCP)(HOST=db-server.example)(PORT=1805)))(CONNECT_DATA=(SERVER=DEDICATED)(SERVICE_NAM"& _ 
            "E=SPPID)));User Id=ELVONIA_AUSTRIAPIDP1;Password=YOUR_PASSWORD;")>  _
        Public Property OMVspec_TagDbConnect_R2ConnStr_Oracle() As String
            Get
                Return CType(Me("OMVspec_TagDbConnect_R2ConnStr_Oracle"),String)
            End Get
            Set
                Me("OMVspec_TagDbConnect_R2ConnStr_Oracle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\")>  _
        Public Property Symbolica_PlotFunctionsFolder() As String
            Get
                Return CType(Me("Symbolica_PlotFunctionsFolder"),String)
            End Get
            Set
                Me("Symbolica_PlotFunctionsFolder") = value
            End Set
        End Property
    End Class
End Namespace
