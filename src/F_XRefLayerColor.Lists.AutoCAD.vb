' Turns AutoCAD colors into GDI colors and stores each one as a Color-typed property under the
' given name. The two nested list classes do this the same way: one is keyed by a plain name, the
' other by a layer name. Any gray value is replaced by the configured default color.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class F_XRefLayerColor
    Inherits System.Windows.Forms.Form

    Private Class myColorList
        Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc

        ''' <summary>
        ''' Each call adds one Color-typed property in which the name serves as the key, the display
        ''' name and the description. The value has no category, and the final argument is False.
        ''' </summary>
        Public Overloads Sub AddProperty(ByVal Name As String, ByVal NewColor As Autodesk.AutoCAD.Colors.Color)
            Dim newColor_GDI As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(NewColor.ColorValue.R), CInt(NewColor.ColorValue.G), CInt(NewColor.ColorValue.B))
            ' R, G and B all equal means gray, black or white. For example, (128,128,128) or
            ' (0,0,0) become the setting's default color, while (255,0,0) is kept as it is.
            If newColor_GDI.R = newColor_GDI.G AndAlso newColor_GDI.G = newColor_GDI.B Then newColor_GDI = My.Settings.OMVspec_XRefLayerColorDefault ' empty GDI-Color means that no cfg-color is defined, take the table-entry for == default color
            MyBase.AddProperty(Name, Name, GetType(System.Drawing.Color), Name, newColor_GDI, "", Nothing, Nothing, False)
        End Sub
    End Class
    Private Class myLayerList
        Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc

        ''' <summary>
        ''' This works like the name-based list, with the layer name as key, display name and
        ''' description.
        ''' </summary>
        Public Overloads Sub AddProperty(ByVal LayerName As String, ByVal NewColor As Autodesk.AutoCAD.Colors.Color)
            Dim newColor_GDI As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(NewColor.ColorValue.R), CInt(NewColor.ColorValue.G), CInt(NewColor.ColorValue.B))
            ' For example, a layer whose color is (255,255,255) gets the default color, and
            ' (0,128,255) passes through unchanged.
            If newColor_GDI.R = newColor_GDI.G AndAlso newColor_GDI.G = newColor_GDI.B Then newColor_GDI = My.Settings.OMVspec_XRefLayerColorDefault ' empty GDI-Color means that no cfg-color is defined, take the table-entry for == default color
            MyBase.AddProperty(LayerName, LayerName, GetType(System.Drawing.Color), LayerName, newColor_GDI, "", Nothing, Nothing, False)
        End Sub
    End Class
End Class
