''' <summary>
''' Palette tab 3, the dev environment: Symbolica_UiMain creates it, hands it the palette set and
''' finalizes it with the other tabs.
''' </summary>
Public Class UC_SymbolicaDevEnv
    Inherits System.Windows.Forms.UserControl

    Private pPaletteSet As Bricscad.Windows.PaletteSet

    Public Sub setOwnCombos(PalSet As Bricscad.Windows.PaletteSet)
        pPaletteSet = PalSet
    End Sub

    Public Sub myFinalize()
        pPaletteSet = Nothing
        Me.Dispose()
    End Sub
End Class
