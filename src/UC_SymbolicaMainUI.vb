' Declares the designer-managed part of a Windows Forms user control, which holds the buttons,
' panels and label it hosts and a flag marking its loading phase, with the BricsCAD application
' and window namespaces imported for the class.
Imports TORTERIO_BricsCADConn.TORTERIO_BricsCADConn
Imports BricsCAD.ApplicationServices
Imports Bricscad.Windows

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UC_SymbolicaMainUI
    Inherits System.Windows.Forms.UserControl

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared Friend WithEvents so handlers in any part of this partial class can bind through
    ''' Handles clauses, and assigning a new Button to the field moves those bindings to it
    ''' automatically.
    ''' </summary>
    Friend WithEvents CMD_HCBlockInsert_HCStart As System.Windows.Forms.Button
    Friend WithEvents CMD_HCBlockInsert_HCEnd As System.Windows.Forms.Button
    Friend WithEvents CMD_HCBlockInsert_HCPLine As System.Windows.Forms.Button
    Friend WithEvents CMD_HCPrint As System.Windows.Forms.Button
    Friend WithEvents CMD_ElvoniaInternal_WinGuardPrep As System.Windows.Forms.Button
    Friend WithEvents CMD_ElvoniaInternal_WinGuardPrepBatch As System.Windows.Forms.Button
    ''' <summary>
    ''' Like the buttons, the panels and label are class-level WithEvents fields, so code anywhere
    ''' in the partial class can reach them by name and handle their events.
    ''' </summary>
    Friend WithEvents PAN_Space02 As System.Windows.Forms.Panel
    Friend WithEvents PAN_PlantCodeAddOns As System.Windows.Forms.Panel
    Friend WithEvents PAN_Space01 As System.Windows.Forms.Panel
    Friend WithEvents PAN_Tools1 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents PAN_WinGuardSepLine As System.Windows.Forms.Panel
    Friend WithEvents L_WinGuard As System.Windows.Forms.Label

    ''' <summary>
    ''' True from construction until the end of UC_SymbolicaMainUI_Load, so the values the designer
    ''' sets do not fire handlers that overwrite the stored settings.
    ''' </summary>
    Private pIsLoading As Boolean = True

End Class
