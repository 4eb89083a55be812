' Stand-in for the CAD host's API, namespace Teigha.GraphicsInterface: only the members the plug-in calls.
Namespace Global.Teigha.GraphicsInterface
    ''' <summary>
    ''' Bold, CharacterSet and PitchAndFamily are Friend here and cannot be read by the plug-in,
    ''' unlike the host's API, where they are public.
    ''' </summary>
    Public Structure FontDescriptor
        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            Me.TypeFace = typeFace
            Me.Bold = bold
            Me.Italic = italic
            Me.CharacterSet = characterSet
            Me.PitchAndFamily = pitchAndFamily
        End Sub
        Public ReadOnly Property TypeFace As String
        Friend ReadOnly Property Bold As Boolean
        Public ReadOnly Property Italic As Boolean
        Friend ReadOnly Property CharacterSet As Integer
        Friend ReadOnly Property PitchAndFamily As Integer
    End Structure

End Namespace
