''' <summary>
''' Palette tab 3, the dev environment: Symbolica_UiMain creates it, hands it the palette set,
''' translates its caption and finalizes it with the other tabs.
''' </summary>
Public Class UC_SymbolicaDevEnv
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents L_Caption01 As New System.Windows.Forms.Label With {
        .Name = "L_Caption01", .Text = "DevEnv", .Dock = DockStyle.Top, .TextAlign = ContentAlignment.MiddleLeft,
        .BackColor = SystemColors.ControlDark, .ForeColor = SystemColors.InactiveBorder}

    Private pPaletteSet As Bricscad.Windows.PaletteSet

    Public Sub New()
        Me.Name = "UC_SymbolicaDevEnv"
        Me.Controls.Add(L_Caption01)
    End Sub

    Public Sub setOwnCombos(ByRef PalSet As Bricscad.Windows.PaletteSet)
        pPaletteSet = PalSet
    End Sub

    ''' <summary>
    ''' The IsDisposed check makes repeated calls harmless.
    ''' </summary>
    Public Sub myFinalize()
        pPaletteSet = Nothing
        If Not Me.IsDisposed Then Me.Dispose()
    End Sub
End Class
