' Stand-in for the CAD program (the host): it loads the plug-in, registers its commands, calls its
' Initialize as the CAD program does on load, opens a drawing, and runs typed commands and prompt
' answers from standard input. No drawing window, no rendering.
Imports Bricscad.ApplicationServices
Imports Cmd = CadStandIn.CommandLine
Namespace Global.SymbolicaHost
    Public NotInheritable Class Host
        ''' <summary>Registers the assembly's commands and calls its Initialize; a failed Initialize is reported and gives False.</summary>
        Public Shared Function LoadPlugin(asm As Reflection.Assembly) As Boolean
            Return Cmd.Load(asm)
        End Function

        Public Shared Function NewDrawing() As Document
            Return Application.DocumentManager.Add("")
        End Function

        Public Shared Function OpenDrawing(path As String) As Document
            Return Application.DocumentManager.Open(path)
        End Function

        ''' <summary>
        ''' Runs the typed command with the answers as its prompt input, then what it queued to
        ''' execute; returns the text written to the command line meanwhile. An empty command line
        ''' runs only the queued text. Opens a new drawing first when none is open.
        ''' </summary>
        Public Shared Function RunCommand(commandLine As String, ParamArray answers() As String) As String
            Dim start = Cmd.Transcript.Length
            If Application.DocumentManager.MdiActiveDocument Is Nothing Then NewDrawing()
            Cmd.AddInput(answers)
            Try
                Cmd.Execute(commandLine)
                Cmd.RunSent()
            Finally
                Cmd.ClearInput()
            End Try
            Return Cmd.Transcript.ToString(start, Cmd.Transcript.Length - start)
        End Function

        ''' <summary>SymbolicaHost [--plugin path] [drawing]: commands and answers are read from standard input until its end or QUIT.</summary>
        <STAThread>
        Public Shared Function Main(args As String()) As Integer
            Dim plugin = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORTERIOSymbolica.dll")
            Dim drawing As String = Nothing
            For i = 0 To args.Length - 1
                If args(i) = "--plugin" AndAlso i + 1 < args.Length Then
                    i += 1
                    plugin = args(i)
                Else
                    drawing = args(i)
                End If
            Next

            Dim lines As New Concurrent.BlockingCollection(Of String)
            Dim reader As New Threading.Thread(Sub()
                                                   Dim line = Console.In.ReadLine
                                                   Do While line IsNot Nothing
                                                       lines.Add(line)
                                                       line = Console.In.ReadLine
                                                   Loop
                                                   lines.CompleteAdding()
                                               End Sub) With {.IsBackground = True}
            reader.Start()
            Cmd.LiveInput = lines
            Cmd.Echo = Console.IsInputRedirected

            Try
                If drawing Is Nothing Then NewDrawing() Else OpenDrawing(drawing)
            Catch ex As Exception
                Cmd.Write("Cannot open " & drawing & ": " & ex.Message & vbLf)
                NewDrawing()
            End Try
            Try
                LoadPlugin(Reflection.Assembly.LoadFrom(plugin))
            Catch ex As Exception
                Cmd.Write("Cannot load " & plugin & ": " & ex.Message & vbLf)
            End Try

            Do
                Cmd.RunSent()
                ' What the palette's buttons queue runs while the host waits for a command.
                Dim line = Cmd.ReadLine(vbLf & "Command: ", AddressOf Cmd.RunSent)
                If line Is Nothing Then
                    If Cmd.AtEnd Then Exit Do
                ElseIf line.Trim.ToUpper = "QUIT" OrElse line.Trim.ToUpper = "EXIT" Then
                    Exit Do
                Else
                    Cmd.Execute(line)
                End If
            Loop
            Return 0
        End Function
    End Class
End Namespace
