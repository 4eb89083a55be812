' Two nested type-descriptor lists turn drawing colors into System.Drawing.Color properties keyed
' by a name. Both do the same conversion. Only the RGB channels of the Teigha color are kept, and
' any grey shade, including black and white, is replaced by the configured default before the
' property is added.
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools
Partial Public Class F_XRefLayerColor

    Private Class myColorList
        Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc

        Public Overloads Sub AddProperty(ByVal Name As String, _
                                         ByVal NewColor As Teigha.Colors.Color)
            Dim tmpClr As Drawing.Color = Drawing.Color.FromArgb(NewColor.ColorValue.R, _
                                                                 NewColor.ColorValue.G, _
                                                                 NewColor.ColorValue.B)
            ' Equal channels mark a grey. For example, RGB 128,128,128 becomes the default, while
            ' 128,128,129 is kept unchanged.
            If tmpClr.R = tmpClr.G AndAlso tmpClr.G = tmpClr.B Then tmpClr = My.Settings.OMVspec_XRefLayerColorDefault
            MyBase.AddProperty(Name, Name, GetType(System.Drawing.Color), Name, tmpClr, "", Nothing, Nothing, False)
        End Sub 'AddProperty
    End Class 'myColorList

    Private Class myLayerList
        Inherits TORTERIO.TORTERIOTools.TORTERIOTypeDescriptor.TORTERIOTypeDesc

        Public Overloads Sub AddProperty(ByVal LayerName As String, _
                                         ByVal NewColor As Teigha.Colors.Color)
            ' The same conversion as in myColorList, so layer entries and color entries show the
            ' same color for the same input.
            Dim tmpClr As Drawing.Color = Drawing.Color.FromArgb(NewColor.ColorValue.R, _
                                                                 NewColor.ColorValue.G, _
                                                                 NewColor.ColorValue.B)
            If tmpClr.R = tmpClr.G AndAlso tmpClr.G = tmpClr.B Then tmpClr = My.Settings.OMVspec_XRefLayerColorDefault
            MyBase.AddProperty(LayerName, LayerName, GetType(System.Drawing.Color), LayerName, tmpClr, "", Nothing, Nothing, False)
        End Sub 'AddProperty
    End Class 'myLayerList

End Class
