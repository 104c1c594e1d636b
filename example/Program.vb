' The example host: does the host program's part for the plug-in, as the X10 host would.
Module Program

    Private Class Host
        Implements X10Interfaces.IHost
    End Class

    Sub Main(ByVal args() As String)
        Dim plugin As X10Interfaces.IOutput = New X10WMP.clsWMP()
        Dim mHost As X10Interfaces.IHost = New Host()
        ' LoadPlugin has to run first, so that the plug-in holds the host object before any of its
        ' members are read or any action runs.
        plugin.LoadPlugin(mHost)
        Console.WriteLine(plugin.PluginName & " (" & plugin.PluginID & ")")
        ' With no arguments, each action name is printed after its array index, and that index is
        ' the ActionID that is passed back as an argument.
        If args.Length = 0 Then
            Dim actions = plugin.GetActionList()
            For i = 0 To actions.Length - 1
                Console.WriteLine(i & ": " & actions(i))
            Next
        End If
        For Each arg In args
            Dim action As New X10Interfaces.StrucAction
            action.ActionID = CInt(arg)
            ' CatchAddinfo fills in the Description of the ByRef action, which is printed before
            ' the action is executed.
            plugin.CatchAddinfo(action, False)
            Console.WriteLine(action.Description)
            plugin.ExecuteAction(action.ActionID, "")
        Next
        plugin.UnloadPlugin()
    End Sub
End Module
