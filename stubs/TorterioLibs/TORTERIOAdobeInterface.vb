' Stand-in for the maker's Adobe Acrobat automation (TORTERIO.TORTERIOTools.TORTERIOAdobeInterface).
' Acrobat is a host program that can't be had here: it is never available, so callers take their
' no-Adobe path.
Namespace Global.TORTERIO.TORTERIOTools
    Public Class TORTERIOAdobeInterface
        Public Sub New()
        End Sub

        ''' <summary>Always False: there is no Acrobat to attach to.</summary>
        Public Function initAdobeObj(Arg As Object) As Boolean
            Return False
        End Function

        Public Function rotateDocument(SourceFile As String, DestFile As String) As Boolean
            Return False
        End Function

        Public Sub myFinalize(Arg As Object)
        End Sub

        ''' <summary>Reports through the message store that Acrobat is not available.</summary>
        Public Shared Sub testAdobeRemoteServer()
            TORTERIOMessaging.MessageAdd("Adobe Acrobat automation is not available", "TORTERIO.TORTERIOTools.TORTERIOAdobeInterface.testAdobeRemoteServer", Nothing, TORTERIOMessaging.MsgTypes.Warning)
            TORTERIOMessaging.MessagesShow(TORTERIOMessaging.MessagesLastID() - 1)
        End Sub
    End Class
End Namespace
