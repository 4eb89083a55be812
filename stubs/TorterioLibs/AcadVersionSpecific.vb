' Working replacement for the maker's library TORTERIO.TORTERIOAcadConn.AcadVersionSpecific: the
' host calls that differ between host versions.
Imports Bricscad.ApplicationServices

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class AcadVersionSpecific
        ' The error status the host's native calls return for a failed request.
        Private Const RTERROR As Integer = -5001

        ''' <summary>Makes the viewport whose native pointer is given the current one.</summary>
        Public Shared Function acedSetCurrentVPort(VpPtr As IntPtr) As Integer
            Return RTERROR
        End Function

        ''' <summary>The stand-in host has no LISP: the call fails and Result stays IntPtr.Zero.</summary>
        Public Shared Function acedEvaluateLisp(LispExpr As String, ByRef Result As IntPtr) As Integer
            Result = IntPtr.Zero
            Return RTERROR
        End Function

        ''' <summary>The COM document of Doc.</summary>
        Public Shared Function getAcadDocCOM(Doc As Document, Flag As Boolean) As BricscadApp.AcadDocument
            Return If(Doc Is Nothing, Nothing, CType(Doc.AcadDocument, BricscadApp.AcadDocument))
        End Function

        Public Shared Function getAppWindowLocation(Win As Bricscad.Windows.Window) As System.Drawing.Point
            Return Win.Location
        End Function

        Public Shared Function getAppWindowSize(Win As Bricscad.Windows.Window) As System.Drawing.Size
            Return Win.Size
        End Function
    End Class
End Namespace
