' Stand-in for the CAD host's API, namespace Teigha.Colors: only the members the plug-in calls.
Namespace Global.Teigha.Colors
    ''' <summary>A drawing colour: by layer, by block, an index of the 256-colour table (ACI) or a true colour.</summary>
    Public Class Color
        Private ReadOnly method As ColorMethod
        Private ReadOnly index As Short
        Private ReadOnly rgb As System.Drawing.Color

        Private Sub New(method As ColorMethod, index As Short, rgb As System.Drawing.Color)
            Me.method = method
            Me.index = index
            Me.rgb = rgb
        End Sub

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, 0, System.Drawing.Color.FromArgb(red, green, blue))
        End Function

        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            If colorMethod = ColorMethod.ByAci AndAlso colorIndex = 256 Then colorMethod = ColorMethod.ByLayer
            If colorMethod = ColorMethod.ByAci AndAlso colorIndex = 0 Then colorMethod = ColorMethod.ByBlock
            Return New Color(colorMethod, colorIndex, AciValue(colorIndex))
        End Function

        Public ReadOnly Property ColorMethod As ColorMethod
            Get
                Return method
            End Get
        End Property

        ''' <summary>The ACI index; 256 by layer, 0 by block.</summary>
        Public ReadOnly Property ColorIndex As Short
            Get
                Select Case method
                    Case ColorMethod.ByLayer : Return 256
                    Case ColorMethod.ByBlock : Return 0
                    Case Else : Return index
                End Select
            End Get
        End Property

        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return rgb
            End Get
        End Property

        ''' <summary>"BYLAYER", "BYBLOCK", the index ("1") or "r,g,b"; equal colours give equal strings.</summary>
        Public Overrides Function ToString() As String
            Select Case method
                Case ColorMethod.ByLayer : Return "BYLAYER"
                Case ColorMethod.ByBlock : Return "BYBLOCK"
                Case ColorMethod.ByColor : Return rgb.R & "," & rgb.G & "," & rgb.B
                Case Else : Return index.ToString()
            End Select
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Color AndAlso obj.ToString() = ToString()
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return ToString().GetHashCode()
        End Function

        ''' <summary>Reads back what ToString wrote.</summary>
        Friend Shared Function Parse(text As String) As Color
            Select Case text
                Case "BYLAYER" : Return FromColorIndex(ColorMethod.ByLayer, 256)
                Case "BYBLOCK" : Return FromColorIndex(ColorMethod.ByBlock, 0)
            End Select
            Dim parts = text.Split(","c)
            If parts.Length = 3 Then Return FromRgb(CByte(parts(0)), CByte(parts(1)), CByte(parts(2)))
            Return FromColorIndex(ColorMethod.ByAci, CShort(text))
        End Function

        ''' <summary>The RGB value of an ACI index: 1-9 and the greys 250-255 from the table, 10-249 by hue and shade.</summary>
        Private Shared Function AciValue(i As Integer) As System.Drawing.Color
            Dim basic = {"0,0,0", "255,0,0", "255,255,0", "0,255,0", "0,255,255", "0,0,255", "255,0,255", "255,255,255", "128,128,128", "192,192,192"}
            Dim greys = {51, 91, 132, 173, 214, 255}
            If i >= 0 AndAlso i <= 9 Then
                Dim p = basic(i).Split(","c)
                Return System.Drawing.Color.FromArgb(CInt(p(0)), CInt(p(1)), CInt(p(2)))
            End If
            If i >= 250 AndAlso i <= 255 Then Return System.Drawing.Color.FromArgb(greys(i - 250), greys(i - 250), greys(i - 250))
            If i < 10 OrElse i > 249 Then Return System.Drawing.Color.Black
            Dim hue = ((i \ 10) - 1) * 15.0
            Dim shade = i Mod 10
            Dim value = {1.0, 0.65, 0.5, 0.3, 0.15}(shade \ 2)
            Dim saturation = If(shade Mod 2 = 0, 1.0, 0.5)
            Dim channel = Function(n As Double) As Integer
                              Dim k = (n + hue / 60) Mod 6
                              Return CInt(255 * value * (1 - saturation * Math.Max(0, Math.Min(Math.Min(k, 4 - k), 1))))
                          End Function
            Return System.Drawing.Color.FromArgb(channel(5), channel(3), channel(1))
        End Function
    End Class

    ''' <summary>
    ''' The library's enumeration goes on past ByAci with ByPen, Foreground, LayerOff, LayerFrozen
    ''' and None; this stub has only these four methods, so colours of those kinds cannot be made
    ''' here.
    ''' </summary>
    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
    End Enum

End Namespace
