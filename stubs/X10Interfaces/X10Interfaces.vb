' Stand-in for the X10 host program's interface library X10Interfaces, which is not on these
' machines. It holds only what the plug-in uses; Info.Show does the host's part on the console.
Namespace X10Interfaces

    Public Enum EnumPluginType
        Output
    End Enum

    Public Enum EnumInfowichtigkeit
        Warnung
    End Enum

    Public Structure StrucAction
        Public ActionID As Integer
        Public Description As String
    End Structure

    Public Interface IHost
    End Interface

    Public Interface IOutput
        ReadOnly Property HasOptionWindow() As Boolean
        ReadOnly Property PluginID() As Integer
        ReadOnly Property PluginName() As String
        ReadOnly Property PluginType() As EnumPluginType
        Function CatchAddinfo(ByRef TheAction As StrucAction, ByVal IsEdit As Boolean) As Boolean
        Sub ExecuteAction(ByRef ActionID As Integer, ByRef AdditionalInformation As String)
        Function GetActionList() As String()
        Sub ShowOptions()
        Sub LoadPlugin(ByRef mHost As IHost)
        Sub UnloadPlugin()
    End Interface

    Public Module modInfo
        Public Class Info
            ''' <summary>Shows a message to the user: one console line, importance and text.</summary>
            Public Shared Sub Show(ByVal Wichtigkeit As EnumInfowichtigkeit, ByVal Text As String)
                Console.WriteLine(Wichtigkeit.ToString() & ": " & Text)
            End Sub
        End Class
    End Module
End Namespace
