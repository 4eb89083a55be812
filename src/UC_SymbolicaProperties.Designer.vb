<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_SymbolicaProperties
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_SymbolicaProperties))
        Me.ToolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PAN_ConfigMain = New System.Windows.Forms.Panel()
        Me.PG_Properties = New System.Windows.Forms.PropertyGrid()
        Me.L_Caption01 = New System.Windows.Forms.Label()
        Me.ToolTipSubInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.PAN_ConfigMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTipMain
        '
        Me.ToolTipMain.AutomaticDelay = 200
        Me.ToolTipMain.ToolTipTitle = "Function"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'PAN_ConfigMain
        '
        Me.PAN_ConfigMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_ConfigMain.Controls.Add(Me.PG_Properties)
        Me.PAN_ConfigMain.Controls.Add(Me.L_Caption01)
        resources.ApplyResources(Me.PAN_ConfigMain, "PAN_ConfigMain")
        Me.PAN_ConfigMain.Name = "PAN_ConfigMain"
        '
        'PG_Properties
        '
        resources.ApplyResources(Me.PG_Properties, "PG_Properties")
        Me.PG_Properties.Name = "PG_Properties"
        Me.PG_Properties.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PG_Properties.ToolbarVisible = False
        '
        'L_Caption01
        '
        Me.L_Caption01.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.L_Caption01, "L_Caption01")
        Me.L_Caption01.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_Caption01.Name = "L_Caption01"
        '
        'ToolTipSubInfo
        '
        Me.ToolTipSubInfo.AutoPopDelay = 20000
        Me.ToolTipSubInfo.InitialDelay = 2000
        Me.ToolTipSubInfo.ReshowDelay = 2000
        '
        'UC_SymbolicaProperties
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PAN_ConfigMain)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "UC_SymbolicaProperties"
        Me.PAN_ConfigMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTipSubInfo As System.Windows.Forms.ToolTip
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PAN_ConfigMain As System.Windows.Forms.Panel
    Friend WithEvents L_Caption01 As System.Windows.Forms.Label
    Friend WithEvents PG_Properties As System.Windows.Forms.PropertyGrid

End Class
