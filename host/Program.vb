Imports System.Windows

''' <summary>
''' Plays the browser plug-in's part: starts the part that the argument names and prints its screen,
''' then clicks the menu item whose header is each line of standard input.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim app As Application = Nothing
        Select Case args.FirstOrDefault()
            Case "TelerikDocing"
                app = New TelerikDocing.App()
            Case "LocationModule"
                app = New LocationModule.App()
            Case Else
                Console.Error.WriteLine("usage: host TelerikDocing|LocationModule")
                Environment.Exit(2)
        End Select
        PluginRuntime.Start(app)
        Console.Write(PluginRuntime.Screen())
        Dim header = Console.ReadLine()
        Do While header IsNot Nothing
            If PluginRuntime.Click(header) Then
                Console.WriteLine("-- clicked " & header)
                Console.Write(PluginRuntime.Screen())
                PluginRuntime.RunQueuedWork()
                Console.WriteLine("-- queued work run")
                Console.Write(PluginRuntime.Screen())
            Else
                Console.WriteLine("-- no menu item " & header)
            End If
            header = Console.ReadLine()
        Loop
        PluginRuntime.Exit()
    End Sub
End Module
