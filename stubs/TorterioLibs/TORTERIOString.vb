' Working replacement for the maker's library TORTERIO.TORTERIOTools.TORTERIOString: string parts and counts.
Namespace Global.TORTERIO.TORTERIOTools
    Public Class TORTERIOString
        ''' <summary>How often Chars occurs in Str.</summary>
        Public Shared Function TORTERIO_CharCount(Str As String, Chars As String) As Integer
            If String.IsNullOrEmpty(Str) OrElse String.IsNullOrEmpty(Chars) Then Return 0
            Return (Str.Length - Str.Replace(Chars, "").Length) \ Chars.Length
        End Function

        ''' <summary>The Index-th part (0-based, -1 = the last) of Str split at Separator; "" when there is none.</summary>
        Public Shared Function TORTERIO_StringPart(Str As String, Index As Integer, Separator As String) As String
            Dim parts As String() = Split(If(Str, ""), Separator)
            If Index = -1 Then Index = parts.Length - 1
            Return If(Index >= 0 AndAlso Index < parts.Length, parts(Index), "")
        End Function
    End Class
End Namespace
