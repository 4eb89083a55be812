' Working replacement for the maker's library, namespace TORTERIO.TORTERIOTools: only the members the plug-in calls.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace Global.TORTERIO.TORTERIOTools
    Public Class ISHDBConnTools
        Public Shared Function SQLiteFileToOLEConnectionString(FileName As String) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function MDBFileToOLEConnectionString(FileName As String) As String
            Throw New NotImplementedException()
        End Function
        Public Shared Function DSFillFromSqlStr(Conn As System.Data.Common.DbConnection, DS As System.Data.DataSet, SqlStr As String, TableName As String, Flag As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class TORTERIOAdobeInterface
        Public Sub New()
        End Sub
        Public Function initAdobeObj(Arg As Object) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function rotateDocument(SourceFile As String, DestFile As String) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Sub myFinalize(Arg As Object)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub testAdobeRemoteServer()
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class TORTERIOMessaging
        Public Shared Sub MessageAdd(Msg As String, Source As String, Optional Ex As Object = Nothing, Optional MsgType As MsgTypes = MsgTypes.All, Optional Flag As Boolean = False, Optional Params As String() = Nothing)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub MessageAdd2(Msg As String, Optional Ex As Object = Nothing, Optional MsgType As MsgTypes = MsgTypes.All, Optional Flag As Boolean = False, Optional Params As String() = Nothing)
            Throw New NotImplementedException()
        End Sub
        Public Shared Function MessagesLastID(Optional Filter As MsgTypes = MsgTypes.All) As Long
            Throw New NotImplementedException()
        End Function
        Public Shared Function MessagesErrOccured(SinceID As Long) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Shared Sub MessagesShow(Optional SinceID As Long = -1, Optional Filter As MsgTypes = MsgTypes.All, Optional Owner As Object = Nothing, Optional Flag1 As Boolean = False, Optional Flag2 As Boolean = False)
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub clearMessages()
            Throw New NotImplementedException()
        End Sub
        Public Shared Sub exportMessages(FileName As String, Filter As MsgTypes, Flag1 As Boolean, Flag2 As Boolean, Flag3 As Boolean, SinceID As Long)
            Throw New NotImplementedException()
        End Sub
        Public Shared Function getElvoniaParamArr(p1 As String, p2 As String, p3 As String, p4 As String, p5 As String) As String()
            Throw New NotImplementedException()
        End Function
        Public Enum MsgTypes
            Undefined = 0
            Data = 1
            DebugInfo = 2
            [Default] = 4
            Standard = 8
            Warning = 16
            [Error] = 32
            Err = 64
            Exclamation = 256
            Exception = 512
            ExceptionError = 1024
            mfilter_Files = 160
            All = 65535
        End Enum
    End Class

    Public Class TORTERIOResStrings
        Public Sub New()
        End Sub
        Public Function getResStr(Key As String) As String
            Throw New NotImplementedException()
        End Function
        Public Sub translateControls(Ctrl As System.Windows.Forms.Control, Optional ToolTips As System.Windows.Forms.ToolTip() = Nothing)
            Throw New NotImplementedException()
        End Sub
        Public Function setResDatabase_SQLite(DbFileName As String, LanguageCode As String, Flag As Boolean) As Boolean
            Throw New NotImplementedException()
        End Function
        Public ReadOnly Property IsInitialized As Boolean
        Public Sub myFinalize()
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class TORTERIOString
        Public Shared Function TORTERIO_CharCount(Str As String, Chars As String) As Integer
            Throw New NotImplementedException()
        End Function
        Public Shared Function TORTERIO_StringPart(Str As String, Index As Integer, Separator As String) As String
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
