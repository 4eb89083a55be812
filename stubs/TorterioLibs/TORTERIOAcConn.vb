' Working replacement for the maker's library TORTERIO.TORTERIOAcadConn.TORTERIOAcConn: the
' connection to the running CAD host (application, documents, COM objects, command line).
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Namespace Global.TORTERIO.TORTERIOAcadConn
    Public Class TORTERIOAcConn
        ''' <summary>True when the host's document manager can be reached.</summary>
        Public Shared Function AcConnect() As Boolean
            Return Application.DocumentManager IsNot Nothing
        End Function

        ''' <summary>Nothing is held between calls, so there is nothing to release.</summary>
        Public Shared Sub AcDisConnect()
        End Sub

        ''' <summary>Queues the text on the active document's command line, as typed input.</summary>
        Public Shared Sub AcSendCommand(Command As String)
            AcadDocument_Current.SendStringToExecute(Command, True, False, False)
        End Sub

        ''' <summary>Writes a fresh command prompt.</summary>
        Public Shared Sub AcSendCommandPrompt()
            AcSendMessage("Command: ")
        End Sub

        ''' <summary>Writes Msg to the command line, on a new line when NewLine is True; DoEvents lets it show at once.</summary>
        Public Shared Sub AcSendMessage(Msg As String, Optional NewLine As Boolean = True, Optional DoEvents As Boolean = False, Optional Flag3 As Boolean = True)
            Dim ed As Editor = AcadDocEditor_Current
            If ed Is Nothing Then Return
            ed.WriteMessage(If(NewLine, vbLf, "") & Msg)
            If DoEvents Then System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>The stand-in host has no drawing window to focus.</summary>
        Public Shared Sub AcSetFocus()
        End Sub

        Public Shared Sub PaletteSetUnDock(PalSet As Bricscad.Windows.PaletteSet)
            PalSet.Dock = Bricscad.Windows.DockSides.None
        End Sub

        Public Shared Function running32BIT(Flag As Boolean) As Boolean
            Return IntPtr.Size = 4
        End Function

        Public Shared ReadOnly Property AcadAppCOM As BricscadApp.AcadApplication
            Get
                Return CType(Application.AcadApplication, BricscadApp.AcadApplication)
            End Get
        End Property

        Public Shared ReadOnly Property AcadDocCOM As BricscadApp.AcadDocument
            Get
                Return AcadVersionSpecific.getAcadDocCOM(AcadDocument_Current, False)
            End Get
        End Property

        Public Shared ReadOnly Property AcadDocCOLL As DocumentCollection
            Get
                Return Application.DocumentManager
            End Get
        End Property

        Public Shared ReadOnly Property AcadDocument_Current As Document
            Get
                Return If(Application.DocumentManager Is Nothing, Nothing, Application.DocumentManager.MdiActiveDocument)
            End Get
        End Property

        Public Shared ReadOnly Property AcadDocEditor_Current As Editor
            Get
                Return If(AcadDocument_Current Is Nothing, Nothing, AcadDocument_Current.Editor)
            End Get
        End Property

        Public Shared ReadOnly Property AcadDocDatabase_Current As Database
            Get
                Return If(AcadDocument_Current Is Nothing, Nothing, AcadDocument_Current.Database)
            End Get
        End Property

        ''' <summary>The host's major version as text, e.g. "18".</summary>
        Public Shared ReadOnly Property AcadApp_VersionMain As String
            Get
                Return Application.Version.Major.ToString
            End Get
        End Property

        Public Shared ReadOnly Property AcadApp_VersionMinor As String
            Get
                Return Application.Version.Minor.ToString
            End Get
        End Property
    End Class
End Namespace
