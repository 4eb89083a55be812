' Stand-in for the CAD host's API, namespace Bricscad.ApplicationServices: the application, its open
' drawings (documents) and, in CadStandIn.CommandLine, the command line that the host program drives.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Namespace Global.Bricscad.ApplicationServices
    Public Class Application
        Private Shared ReadOnly pDocuments As New DocumentCollection
        Private Shared pMainWindow As Bricscad.Windows.Window
        Private Shared ReadOnly pAcadApplication As New BricscadApp.AcadApplicationClass
        Private Shared ReadOnly pPublisher As New Bricscad.Publishing.Publisher
        ' The system variables the plug-in reads and sets, with the host's defaults.
        Private Shared ReadOnly pSystemVariables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"FILEDIA", 1}, {"CMDDIA", 1}, {"BACKGROUNDPLOT", 2}, {"ACADVER", "18.2"}, {"TARGET", New Double() {0, 0, 0}}}

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return pDocuments
            End Get
        End Property

        ''' <summary>The host's main window: the primary screen's working area.</summary>
        Public Shared ReadOnly Property MainWindow As Bricscad.Windows.Window
            Get
                If pMainWindow Is Nothing Then
                    Dim area = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
                    pMainWindow = New Bricscad.Windows.Window With {.Location = area.Location, .Size = area.Size}
                End If
                Return pMainWindow
            End Get
        End Property

        Public Shared ReadOnly Property Version As Version
            Get
                Return New Version(CStr(pSystemVariables("ACADVER")))
            End Get
        End Property

        ''' <summary>The COM application object (BricscadApp.AcadApplication).</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return pAcadApplication
            End Get
        End Property

        Public Shared ReadOnly Property Publisher As Bricscad.Publishing.Publisher
            Get
                Return pPublisher
            End Get
        End Property

        ''' <summary>Unknown names return Nothing.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Dim value As Object = Nothing
            pSystemVariables.TryGetValue(name, value)
            Return value
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            If Not pSystemVariables.ContainsKey(name) Then Throw New ArgumentException("Unknown system variable " & name)
            pSystemVariables(name) = value
        End Sub

        ''' <summary>
        ''' Shows the form modally. The host may answer it from its command input, one line at a time:
        ''' "ControlName=text" sets a control's text, "OK" or "Cancel" closes the dialog with that result;
        ''' when no input is left the dialog is cancelled.
        ''' </summary>
        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    Dim line As String = Nothing
                    If Not Global.CadStandIn.CommandLine.TryReadLine(line) Then Return
                    Global.CadStandIn.CommandLine.Write(formToShow.Text & "> " & If(line, "*Cancel*") & vbLf)
                    Dim eq = If(line Is Nothing, -1, line.IndexOf("="c))
                    If eq > 0 Then
                        For Each c In formToShow.Controls.Find(line.Substring(0, eq).Trim, True)
                            c.Text = line.Substring(eq + 1)
                        Next
                    ElseIf line IsNot Nothing AndAlso line.Trim.ToUpper = "OK" Then
                        formToShow.DialogResult = System.Windows.Forms.DialogResult.OK
                    Else
                        formToShow.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    End If
                End Sub
            Try
                timer.Start()
                Return formToShow.ShowDialog()
            Finally
                timer.Dispose()
            End Try
        End Function
    End Class

    Public Class CommandEventArgs
        Inherits System.EventArgs
        Public Sub New(globalCommandName As String)
            Me.GlobalCommandName = globalCommandName
        End Sub
        Public ReadOnly Property GlobalCommandName As String
    End Class

    Public Class Document
        Private Shared pDrawingCount As Integer
        Private ReadOnly pAcadDocument As BricscadApp.AcadDocumentClass

        Friend Sub New(db As Database, fileName As String)
            Database = db
            If String.IsNullOrEmpty(fileName) Then
                pDrawingCount += 1
                Name = "Drawing" & pDrawingCount & ".dwg"
            Else
                Name = System.IO.Path.GetFullPath(fileName)
            End If
            Editor = New Bricscad.EditorInput.Editor(Me)
            pAcadDocument = New BricscadApp.AcadDocumentClass(Me)
        End Sub

        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Bricscad.EditorInput.Editor
        ''' <summary>The full path of a drawing read from a file, "DrawingN.dwg" for a new one.</summary>
        Public Property Name As String
            Get
                Return pName
            End Get
            Friend Set(value As String)
                pName = value
            End Set
        End Property
        Private pName As String

        ''' <summary>The running command's name in upper case, "" when no command runs.</summary>
        Public ReadOnly Property CommandInProgress As String
            Get
                Return Global.CadStandIn.CommandLine.Running
            End Get
        End Property

        Public ReadOnly Property TransactionManager As Teigha.DatabaseServices.TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        ''' <summary>The COM document (BricscadApp.AcadDocument).</summary>
        Public ReadOnly Property AcadDocument As Object
            Get
                Return pAcadDocument
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function

        ''' <summary>Queues the text as typed input; the host runs it after the current command ends.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Global.CadStandIn.CommandLine.Send(command)
        End Sub

        Public Sub CloseAndDiscard()
            Application.DocumentManager.Close(Me)
        End Sub

        Public Sub CloseAndSave(fileName As String)
            Database.SaveAs(fileName, DwgVersion.Current)
            Name = System.IO.Path.GetFullPath(fileName)
            Application.DocumentManager.Close(Me)
        End Sub

        Friend Sub OnCommandEnded(globalName As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(globalName))
        End Sub

        Friend Sub OnImpliedSelectionChanged()
            RaiseEvent ImpliedSelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Event CommandEnded As CommandEventHandler
        Public Event ImpliedSelectionChanged As EventHandler
    End Class

    Public Class DocumentCollection
        Implements System.Collections.IEnumerable
        Private ReadOnly pDocs As New List(Of Document)
        Private pActive As Document

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pDocs.ToList.GetEnumerator
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return pDocs.Count
            End Get
        End Property

        ''' <summary>Setting it switches to that open drawing, as clicking its tab does.</summary>
        Public Property MdiActiveDocument As Document
            Get
                Return pActive
            End Get
            Set(value As Document)
                Activate(value)
            End Set
        End Property

        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Dim db As New Database(False, True)
            db.ReadDwgFile(fileName, If(forReadOnly, System.IO.FileShare.Read, System.IO.FileShare.ReadWrite), True, "")
            Return Activate(New Document(db, fileName))
        End Function

        ''' <summary>A new drawing from the template file, or the default drawing when the name is empty.</summary>
        Public Function Add(templateFileName As String) As Document
            Dim db As Database
            If String.IsNullOrEmpty(templateFileName) Then
                db = New Database(True, False)
            Else
                db = New Database(False, True)
                db.ReadDwgFile(templateFileName, FileOpenMode.OpenForReadAndAllShare, True, "")
            End If
            Return Activate(New Document(db, Nothing))
        End Function

        Public Function Open(fileName As String) As Document
            Return Open(fileName, False)
        End Function

        Private Function Activate(doc As Document) As Document
            If Not pDocs.Contains(doc) Then pDocs.Add(doc)
            pActive = doc
            HostApplicationServices.WorkingDatabase = doc.Database
            RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(doc))
            Return doc
        End Function

        Friend Sub Close(doc As Document)
            If Not pDocs.Contains(doc) Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            pDocs.Remove(doc)
            If pActive Is doc Then
                pActive = Nothing
                HostApplicationServices.WorkingDatabase = Nothing
                If pDocs.Count > 0 Then Activate(pDocs(pDocs.Count - 1))
            End If
        End Sub

        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits System.EventArgs
        Public Sub New(document As Document)
            Me.Document = document
        End Sub
        Public ReadOnly Property Document As Document
    End Class

    ''' <summary>The stand-in runs one command at a time, so a lock has nothing to hold.</summary>
    Public Class DocumentLock
        Implements System.IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
End Namespace

Namespace Global.CadStandIn
    ''' <summary>
    ''' The host's command line: the registered commands, the typed input that commands and prompts
    ''' read (one line each), the text queued with SendStringToExecute, and the text written back.
    ''' </summary>
    Partial Public NotInheritable Class CommandLine
        Private Shared ReadOnly pCommands As New Dictionary(Of String, Reflection.MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly pInstances As New Dictionary(Of Type, Object)
        Private Shared ReadOnly pInput As New LinkedList(Of String)
        Private Shared ReadOnly pSent As New Queue(Of String)
        Private Shared ReadOnly pRunning As New Stack(Of String)

        ''' <summary>Everything written to the command line.</summary>
        Public Shared ReadOnly Property Transcript As New System.Text.StringBuilder
        ''' <summary>Where the command line is shown (standard output).</summary>
        Public Shared Property Output As IO.TextWriter = Console.Out
        ''' <summary>Lines typed by a user; Nothing when only queued input is read (tests).</summary>
        Public Shared Property LiveInput As Concurrent.BlockingCollection(Of String)
        ''' <summary>Whether answers are written back after their prompt (input that is not typed at a terminal).</summary>
        Public Shared Property Echo As Boolean = True

        ''' <summary>True when no input is queued and none will come.</summary>
        Public Shared ReadOnly Property AtEnd As Boolean
            Get
                Return pInput.Count = 0 AndAlso (LiveInput Is Nothing OrElse LiveInput.IsCompleted)
            End Get
        End Property

        Public Shared ReadOnly Property Running As String
            Get
                Return If(pRunning.Count > 0, pRunning.Peek, "")
            End Get
        End Property

        Public Shared Sub Write(text As String)
            Transcript.Append(text)
            Output.Write(text)
            Output.Flush()
        End Sub

        ''' <summary>Queues lines of prompt input after those already queued.</summary>
        Public Shared Sub AddInput(lines As IEnumerable(Of String))
            For Each line In lines
                pInput.AddLast(line)
            Next
        End Sub

        Public Shared Sub ClearInput()
            pInput.Clear()
        End Sub

        ''' <summary>Takes the next line without waiting; False when none is there yet. line is Nothing at the end of input.</summary>
        Public Shared Function TryReadLine(ByRef line As String) As Boolean
            If pInput.Count > 0 Then
                line = pInput.First.Value
                pInput.RemoveFirst()
                Return True
            End If
            line = Nothing
            If LiveInput Is Nothing OrElse LiveInput.IsCompleted Then Return True
            Return LiveInput.TryTake(line)
        End Function

        ''' <summary>Writes the prompt and returns the answer, echoed; Nothing at the end of input or on "*Cancel*". Windows stay live while it waits.</summary>
        Public Shared Function ReadLine(prompt As String, Optional whileWaiting As Action = Nothing) As String
            Write(prompt)
            Dim line As String = Nothing
            Do Until TryReadLine(line)
                System.Windows.Forms.Application.DoEvents()
                If whileWaiting IsNot Nothing Then whileWaiting()
                System.Threading.Thread.Sleep(20)
            Loop
            If line Is Nothing OrElse line = "*Cancel*" Then
                Write(If(line Is Nothing AndAlso AtEnd, vbLf, "*Cancel*" & vbLf))
                Return Nothing
            End If
            If Echo Then Write(line & vbLf) Else Transcript.Append(line & vbLf)
            Return line
        End Function

        ''' <summary>Registers the assembly's CommandMethods and calls its IExtensionApplication.Initialize; a failed Initialize is written out and gives False.</summary>
        Public Shared Function Load(asm As Reflection.Assembly) As Boolean
            Dim types As Type() = Register(asm)
            For Each t In types.Where(Function(x) GetType(IExtensionApplication).IsAssignableFrom(x) AndAlso x.IsClass AndAlso Not x.IsAbstract)
                Try
                    CType(Activator.CreateInstance(t), IExtensionApplication).Initialize()
                Catch ex As System.Exception
                    Dim inner = If(TypeOf ex Is Reflection.TargetInvocationException, ex.InnerException, ex)
                    Write(vbLf & "Failed to load " & asm.GetName.Name & ": " & t.FullName & ".Initialize: " & inner.Message & vbLf)
                    Return False
                End Try
            Next
            Return True
        End Function

        ''' <summary>Registers the assembly's CommandMethods only (tests behind the licence: Initialize's refusal would stay for the process); gives its types.</summary>
        Public Shared Function Register(asm As Reflection.Assembly) As Type()
            Dim types As Type()
            Try
                types = asm.GetTypes
            Catch ex As Reflection.ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray
            End Try
            For Each t In types
                For Each m In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance)
                    For Each a In Reflection.CustomAttributeData.GetCustomAttributes(m)
                        If a.AttributeType Is GetType(CommandMethodAttribute) Then pCommands(CStr(a.ConstructorArguments(0).Value)) = m
                    Next
                Next
            Next
            Return types
        End Function

        ''' <summary>Queues text as typed input ("\r" or "\n" separate the lines), run after the current command.</summary>
        Public Shared Sub Send(text As String)
            pSent.Enqueue(text)
        End Sub

        ''' <summary>Runs the queued text.</summary>
        Public Shared Sub RunSent()
            Do While pSent.Count > 0
                RunLines(pSent.Dequeue)
            Loop
        End Sub

        ''' <summary>Runs the text as typed input: each of its lines that no prompt takes is run as a command.</summary>
        Public Shared Sub RunLines(text As String)
            Dim lines = text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(CChar(vbCr)).ToList
            If lines.Count > 1 AndAlso lines.Last = "" Then lines.RemoveAt(lines.Count - 1)
            Dim n As Integer = lines.Count
            For i = lines.Count - 1 To 0 Step -1
                pInput.AddFirst(lines(i))
            Next
            Do While n > 0 AndAlso pInput.Count > 0
                Dim line = pInput.First.Value
                pInput.RemoveFirst()
                Dim before = pInput.Count
                Execute(line)
                n -= 1 + Math.Max(0, before - pInput.Count)
            Loop
        End Sub

        ''' <summary>Runs one typed command line (a name, case-insensitive; text after a space is the first answer).</summary>
        Public Shared Sub Execute(commandLine As String)
            Dim name = If(commandLine, "").Trim
            If name = "" Then Return
            If Not name.StartsWith("(") AndAlso name.Contains(" ") Then
                pInput.AddFirst(name.Substring(name.IndexOf(" "c) + 1))
                name = name.Substring(0, name.IndexOf(" "c))
            End If
            Dim key = name.TrimStart("_"c, "-"c, "."c)
            Dim method As Reflection.MethodInfo = Nothing
            Dim doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            pRunning.Push(key.ToUpper)
            Try
                If key.ToUpper = "NETLOAD" Then
                    NetLoad()
                ElseIf key.ToUpper = "PUBLISH" Then
                    Publish()
                ElseIf key.ToUpper = "REGEN" AndAlso doc IsNot Nothing Then
                    doc.Editor.Regen()
                ElseIf key.ToUpper = "UNDO" AndAlso doc IsNot Nothing Then
                    Undo(doc)
                ElseIf RunHostCommand(name, key) Then
                ElseIf pCommands.TryGetValue(key, method) Then
                    Dim target As Object = Nothing
                    If Not method.IsStatic AndAlso Not pInstances.TryGetValue(method.DeclaringType, target) Then
                        target = Activator.CreateInstance(method.DeclaringType)
                        pInstances(method.DeclaringType) = target
                    End If
                    method.Invoke(target, Nothing)
                Else
                    Write("Unknown command """ & name & """." & vbLf)
                End If
            Catch ex As Reflection.TargetInvocationException
                Write(vbLf & "Command " & key & " failed: " & ex.InnerException.GetType.FullName & ": " & ex.InnerException.Message & vbLf)
            Finally
                pRunning.Pop()
            End Try
            doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If doc IsNot Nothing Then
                doc.OnCommandEnded(key.ToUpper)
                If pRunning.Count = 0 Then doc.Editor.OnEnteringQuiescentState()
            End If
        End Sub

        ''' <summary>UNDO: takes the number of steps; the drawing goes back to its last undo mark (StartUndoMark).</summary>
        Private Shared Sub Undo(doc As Bricscad.ApplicationServices.Document)
            ReadLine("Enter the number of operations to undo <1>: ")
            Dim com = DirectCast(doc.AcadDocument, BricscadApp.AcadDocumentClass)
            If com.UndoMark Is Nothing Then Return
            Dim name = doc.Database.FileNameValue
            Teigha.DatabaseServices.DwgFile.Read(doc.Database, com.UndoMark)
            doc.Database.FileNameValue = name
            IO.File.Delete(com.UndoMark)
            com.UndoMark = Nothing
        End Sub

        ''' <summary>-PUBLISH: the sheets of the sheet list (DSD) named at the prompt go to its target file, on the host's PDF device.</summary>
        Private Shared Sub Publish()
            Dim path = ReadLine("Enter name of sheet list: ")
            If String.IsNullOrWhiteSpace(path) Then Return
            Dim dsd As New Bricscad.PlottingServices.DsdData
            dsd.ReadDsd(path)
            Bricscad.ApplicationServices.Application.Publisher.PublishExecute(dsd, New Bricscad.PlottingServices.PlotConfig("Print As PDF.pc3"))
        End Sub

        Private Shared Sub NetLoad()
            Dim path = ReadLine("Assembly file name: ")
            If String.IsNullOrWhiteSpace(path) Then Return
            If Not IO.File.Exists(path) Then
                Write("NETLOAD failed: file not found: " & path & vbLf)
                Return
            End If
            Try
                Load(Reflection.Assembly.LoadFrom(path))
            Catch ex As System.Exception
                Write("NETLOAD failed: " & path & ": " & ex.Message & vbLf)
            End Try
        End Sub
    End Class
End Namespace
