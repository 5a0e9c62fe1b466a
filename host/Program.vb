Imports System.Windows

''' <summary>
''' Plays the browser plug-in's part: starts the part that the argument names and prints its screen,
''' then clicks the menu item whose header is each line of standard input.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim apps As New Dictionary(Of String, Func(Of Application)) From {
            {"TelerikDocing", Function() New TelerikDocing.App()},
            {"LocationModule", Function() New LocationModule.App()}}
        If args.Length = 0 OrElse Not apps.ContainsKey(args(0)) Then
            Console.Error.WriteLine("usage: host TelerikDocing|LocationModule")
            Environment.Exit(2)
        End If
        Dim app = apps(args(0))()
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
