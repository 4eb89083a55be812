' Working replacement for the maker's library TORTERIO.TORTERIOTools.TORTERIOResStrings: resource
' strings read from an SQLite database, table ResStrings(ResKey TEXT, LanguageCode TEXT, ResText TEXT),
' and applied to control trees and their ToolTips.
Imports System.Data.SQLite
Imports System.Windows.Forms

Namespace Global.TORTERIO.TORTERIOTools
    Public Class TORTERIOResStrings
        Private pConn As SQLiteConnection
        Private pLanguageCode As String = ""

        ' The key and the text last written, per control (and per ToolTip and control). Shared,
        ' because a language switch makes a new instance: translating again starts from the key,
        ' unless the program has put another text in since.
        Private Shared ReadOnly pTexts As New Dictionary(Of Object, String())

        Public Sub New()
        End Sub

        ''' <summary>Opens the resource database and selects the language. False (and a message) when it can't be opened.</summary>
        Public Function setResDatabase_SQLite(DbFileName As String, LanguageCode As String, Flag As Boolean) As Boolean
            myFinalize()
            Try
                pConn = New SQLiteConnection(ISHDBConnTools.SQLiteFileToOLEConnectionString(DbFileName))
                pConn.Open()
                pLanguageCode = LanguageCode
            Catch ex As Exception
                pConn = Nothing
                TORTERIOMessaging.MessageAdd("Resource database '" & DbFileName & "' could not be opened", "TORTERIO.TORTERIOTools.TORTERIOResStrings.setResDatabase_SQLite", ex, TORTERIOMessaging.MsgTypes.mfilter_Files)
            End Try
            Return IsInitialized
        End Function

        Public ReadOnly Property IsInitialized As Boolean
            Get
                Return pConn IsNot Nothing
            End Get
        End Property

        ''' <summary>The text of Key in the current language, or Key itself when there is none.</summary>
        Public Function getResStr(Key As String) As String
            If pConn Is Nothing OrElse String.IsNullOrEmpty(Key) Then Return Key
            Using cmd As New SQLiteCommand("SELECT ResText FROM ResStrings WHERE ResKey = @key AND LanguageCode = @lang", pConn)
                cmd.Parameters.AddWithValue("@key", Key)
                cmd.Parameters.AddWithValue("@lang", pLanguageCode)
                Dim res As Object = cmd.ExecuteScalar()
                Return If(res Is Nothing OrElse IsDBNull(res) OrElse CStr(res) = "", Key, CStr(res))
            End Using
        End Function

        ''' <summary>Translates the Text of Ctrl and all its children, and their texts in the given ToolTips.</summary>
        Public Sub translateControls(Ctrl As Control, Optional ToolTips As ToolTip() = Nothing)
            If Ctrl Is Nothing Then Return
            Dim translated As String = translate(Ctrl, Ctrl.Text)
            If translated <> Ctrl.Text Then Ctrl.Text = translated
            If ToolTips IsNot Nothing Then
                For Each tt As ToolTip In ToolTips
                    If tt Is Nothing Then Continue For
                    Dim tip As String = tt.GetToolTip(Ctrl)
                    If tip <> "" Then tt.SetToolTip(Ctrl, translate(Tuple.Create(tt, Ctrl), tip))
                Next
            End If
            For Each child As Control In Ctrl.Controls
                translateControls(child, ToolTips)
            Next
        End Sub

        Private Function translate(Owner As Object, Current As String) As String
            If String.IsNullOrEmpty(Current) Then Return Current
            Dim entry As String() = Nothing
            If Not pTexts.TryGetValue(Owner, entry) OrElse entry(1) <> Current Then entry = {Current, ""}
            entry(1) = getResStr(entry(0))
            pTexts(Owner) = entry
            Return entry(1)
        End Function

        ''' <summary>Closes the resource database.</summary>
        Public Sub myFinalize()
            If pConn IsNot Nothing Then pConn.Dispose()
            pConn = Nothing
        End Sub
    End Class
End Namespace
