' Converts AutoCAD colors into property lists of System.Drawing colors for the external reference
' layer color form, keeping only gray shades. The two nested classes differ only in the name of
' the key parameter. Each converts the color, swaps any non-gray result for a color read from the
' application settings, and registers it through the inherited AddProperty.
Option Explicit On
Option Strict On

Imports Autodesk.AutoCAD.Colors
Imports TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor


Partial Public Class F_XRefLayerColor

    Private Class myColorList : Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc
        Public Sub AddProperty(ByVal Name As String, ByVal NewColor As Autodesk.AutoCAD.Colors.Color)
            Dim tNewColor As System.Drawing.Color = Drawing.Color.FromArgb(NewColor.ColorValue.R, NewColor.ColorValue.G, NewColor.ColorValue.B)
            ' A color passes unchanged only when R, G and B are equal, so 128,128,128 stays as it
            ' is while 255,0,0 is replaced by the settings default.
            If tNewColor.R <> tNewColor.G OrElse tNewColor.G <> tNewColor.B Then
                tNewColor = My.Settings.OMVspec_XRefLayerColorDefault
            End If
            ' The name is passed in three argument positions, so it also serves as the key in this
            ' list.
            MyBase.AddProperty(Name, Name, GetType(System.Drawing.Color), Name, tNewColor, "", Nothing, Nothing)
        End Sub
    End Class

    Private Class myLayerList : Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc
        Public Sub AddProperty(ByVal LayerName As String, ByVal NewColor As Autodesk.AutoCAD.Colors.Color)
            Dim tNewColor As System.Drawing.Color = Drawing.Color.FromArgb(NewColor.ColorValue.R, NewColor.ColorValue.G, NewColor.ColorValue.B)
            ' The gray check here matches myColorList's, so a non-gray layer color also falls back
            ' to the settings default.
            If tNewColor.R <> tNewColor.G OrElse tNewColor.G <> tNewColor.B Then
                tNewColor = My.Settings.OMVspec_XRefLayerColorDefault
            End If
            MyBase.AddProperty(LayerName, LayerName, GetType(System.Drawing.Color), LayerName, tNewColor, "", Nothing, Nothing)
        End Sub

    End Class


End Class
