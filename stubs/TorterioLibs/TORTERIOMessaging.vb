' Working replacement for the maker's library TORTERIO.TORTERIOTools.TORTERIOMessaging: the
' process-wide message store (add, filter, show in a window, export to a text file).
Imports System.Windows.Forms

Namespace Global.TORTERIO.TORTERIOTools
    Public Class TORTERIOMessaging

        <Flags>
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

        ' The bits that mark a message as an error for MessagesErrOccured. Warning, Exclamation,
        ' Default, Standard, Data and DebugInfo messages are not errors.
        Private Const ErrorTypes As MsgTypes = MsgTypes.Error Or MsgTypes.Err Or MsgTypes.Exception Or MsgTypes.ExceptionError

        Private Class Message
            Public ID As Long
            Public Time As Date
            Public Text As String
            Public Source As String
            Public ExText As String
            Public Type As MsgTypes
            Public Params As String()

            Public Overrides Function ToString() As String
                Dim s As String = Time.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & Type.ToString & vbTab & Text & vbTab & Source & vbTab & ExText
                If Params IsNot Nothing Then s &= vbTab & String.Join(";", Params)
                Return s.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ")
            End Function
        End Class

        Private Shared ReadOnly pMessages As New List(Of Message)
        Private Shared pNextID As Long = 1

        ' Filter 0 and All take every message, Undefined ones included; any other filter takes the
        ' messages that share a bit with it.
        Private Shared Function Matches(Msg As Message, Filter As MsgTypes, SinceID As Long) As Boolean
            Return Msg.ID > SinceID AndAlso (Filter = 0 OrElse Filter = MsgTypes.All OrElse (Msg.Type And Filter) <> 0)
        End Function

        Private Shared Function getMessages(SinceID As Long, Filter As MsgTypes) As List(Of Message)
            SyncLock pMessages
                Return pMessages.FindAll(Function(m) Matches(m, Filter, SinceID))
            End SyncLock
        End Function

        Public Shared Sub MessageAdd(Msg As String, Source As String, Optional Ex As Object = Nothing, Optional MsgType As MsgTypes = MsgTypes.Err, Optional Flag As Boolean = False, Optional Params As String() = Nothing)
            Dim sEx As String = ""
            If TypeOf Ex Is System.Exception Then
                sEx = DirectCast(Ex, System.Exception).Message
            ElseIf TypeOf Ex Is ErrObject Then
                sEx = DirectCast(Ex, ErrObject).Description
            ElseIf Ex IsNot Nothing Then
                sEx = Ex.ToString
            End If
            SyncLock pMessages
                pMessages.Add(New Message With {.ID = pNextID, .Time = Now, .Text = Msg, .Source = Source, .ExText = sEx, .Type = MsgType, .Params = Params})
                pNextID += 1
            End SyncLock
        End Sub

        ''' <summary>MessageAdd with the calling method as the source.</summary>
        Public Shared Sub MessageAdd2(Msg As String, Optional Ex As Object = Nothing, Optional MsgType As MsgTypes = MsgTypes.Err, Optional Flag As Boolean = False, Optional Params As String() = Nothing)
            Dim caller As Reflection.MethodBase = New StackFrame(1).GetMethod()
            MessageAdd(Msg, If(caller Is Nothing, "", caller.DeclaringType.FullName & "." & caller.Name), Ex, MsgType, Flag, Params)
        End Sub

        ''' <summary>The id of the newest message that matches Filter, 0 when there is none.</summary>
        Public Shared Function MessagesLastID(Optional Filter As MsgTypes = MsgTypes.All) As Long
            Dim found As List(Of Message) = getMessages(0, Filter)
            Return If(found.Count = 0, 0, found(found.Count - 1).ID)
        End Function

        ''' <summary>True when a message with an error bit was added after SinceID.</summary>
        Public Shared Function MessagesErrOccured(SinceID As Long) As Boolean
            Return getMessages(SinceID, ErrorTypes).Count > 0
        End Function

        ''' <summary>
        ''' Lists the matching messages newer than SinceID (-1 = all) in a window that does not
        ''' block the caller. Nothing is shown when none match.
        ''' </summary>
        Public Shared Sub MessagesShow(Optional SinceID As Long = -1, Optional Filter As MsgTypes = MsgTypes.All, Optional Owner As Object = Nothing, Optional Flag1 As Boolean = False, Optional Flag2 As Boolean = False)
            Dim found As List(Of Message) = getMessages(SinceID, Filter)
            If found.Count = 0 Then Return
            Dim frm As New Form With {.Text = "Messages", .Width = 700, .Height = 300, .ShowInTaskbar = False}
            Dim list As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
            list.Lines = found.ConvertAll(Function(m) m.ToString).ToArray
            frm.Controls.Add(list)
            frm.Show()
            list.Select(0, 0)
        End Sub

        Public Shared Sub clearMessages()
            SyncLock pMessages
                pMessages.Clear()
            End SyncLock
        End Sub

        ''' <summary>Writes the matching messages newer than SinceID (-1 = all) to a new text file, one a line.</summary>
        Public Shared Sub exportMessages(FileName As String, Filter As MsgTypes, Flag1 As Boolean, Flag2 As Boolean, Flag3 As Boolean, SinceID As Long)
            IO.File.WriteAllLines(FileName, getMessages(SinceID, Filter).ConvertAll(Function(m) m.ToString))
        End Sub

        ''' <summary>The ELVONIA identifiers of an object, as the Params of MessageAdd.</summary>
        Public Shared Function getElvoniaParamArr(TagNummerNorm As String, SapGuid As String, RufName As String, HandleHex As String, DwgFileName As String) As String()
            Return {TagNummerNorm, SapGuid, RufName, HandleHex, DwgFileName}
        End Function
    End Class
End Namespace
