' Two nested property lists turn AutoCAD colors into System.Drawing colors and register each one
' as a Color-typed entry on the inherited type descriptor. One list is keyed by a plain name and
' the other by layer name. Both apply the same rule: any grey, black or white color is replaced by
' the configured default, so only colors with a hue pass through unchanged.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOAcadConn

Public Class F_XRefLayerColor

#Region "innerClasses"
    Private Class myColorList
        Inherits TORTERIOTypeDescriptor.TORTERIOTypeDesc

        Public Overloads Sub AddProperty(ByVal Name As String, ByVal NewColor As Autodesk.AutoCAD.Colors.Color)
            Dim tmpDrawColor As System.Drawing.Color

            tmpDrawColor = System.Drawing.Color.FromArgb(NewColor.ColorValue.R, NewColor.ColorValue.G, NewColor.ColorValue.B)

            ' Equal R, G and B means the color has no hue, as in 128,128,128 or 0,0,0, so it takes
            ' the configured default instead.
            If tmpDrawColor.R = tmpDrawColor.G AndAlso _
               tmpDrawColor.G = tmpDrawColor.B Then
                tmpDrawColor = My.Settings.OMVspec_XRefLayerColorDefault
            End If
            MyBase.AddProperty(Name, Name, GetType(System.Drawing.Color), Name, tmpDrawColor)
        End Sub

    End Class

    Private Class myLayerList
        Inherits TORTERIOTypeDescriptor.TORTERIOTypeDesc
        Public Overloads Sub AddProperty(ByVal LayerName As String, ByVal NewColor As Autodesk.AutoCAD.Colors.Color)
            Dim tmpDrawColor As System.Drawing.Color

            tmpDrawColor = System.Drawing.Color.FromArgb(NewColor.ColorValue.R, NewColor.ColorValue.G, NewColor.ColorValue.B)

            If tmpDrawColor.R = tmpDrawColor.G AndAlso _
               tmpDrawColor.G = tmpDrawColor.B Then
                tmpDrawColor = My.Settings.OMVspec_XRefLayerColorDefault
            End If
            ' The layer name is passed in three argument positions of the base AddProperty, so one
            ' string names, labels and describes the entry.
            MyBase.AddProperty(LayerName, LayerName, GetType(System.Drawing.Color), LayerName, tmpDrawColor)
        End Sub
    End Class
#End Region

End Class
