' Lets the host remote-control a running Windows Media Player by posting window messages to the
' main window of the first "wmplayer" process. NeuErkennen finds that window and stores it in
' Handle; it runs when the plugin loads and again on action 4. ExecuteAction then sends messages
' to that stored handle without checking it again. GetActionList and ExecuteAction share the same
' index numbering, and CatchAddinfo uses the list to build action descriptions.
Imports System.Runtime.InteropServices

Public Class clsWMP
    Implements X10Interfaces.IOutput


    'Am besten immer die Kommentare beachten!
    Private Const MyPluginID As Integer = 34


#Region "functions (imports and functions)"
#Region "import functions"
    ''' <summary>
    ''' Unlike PostMessage, keybd_event injects a keyboard event for the whole system rather than
    ''' for one window; only action 21 uses it.
    ''' </summary>
    Private Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    ''' <summary>
    ''' PostMessage queues the message and returns without waiting, so no action blocks on the
    ''' player; every call ignores the return value.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32.dll" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

#End Region

#Region "function vars"
    ''' <summary>
    ''' Written only by NeuErkennen. It stays unchanged when no process is found and becomes 0 when
    ''' the process has no main window.
    ''' </summary>
    Private Handle As Long
    ''' <summary>
    ''' Standard Win32 message numbers for menu commands, key down, key up, close and character
    ''' input.
    ''' </summary>
    Private Const WM_COMMAND As Integer = &H111
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_CLOSE As Integer = &H10
    Private Const WM_CHAR As Integer = &H102
#End Region

#Region "functions"
#Region "interface properties"
    ''' <summary>
    ''' False matches the empty ShowOptions.
    ''' </summary>
    Public ReadOnly Property HasOptionWindow() As Boolean Implements X10Interfaces.IOutput.HasOptionWindow
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property PluginID() As Integer Implements X10Interfaces.IOutput.PluginID
        Get
            Return MyPluginID
        End Get
    End Property

    Public ReadOnly Property PluginName() As String Implements X10Interfaces.IOutput.PluginName
        Get
            Return "Windows Media Player"
        End Get
    End Property

    Public ReadOnly Property PluginType() As X10Interfaces.EnumPluginType Implements X10Interfaces.IOutput.PluginType
        Get
            Return X10Interfaces.EnumPluginType.Output
        End Get
    End Property
#End Region

#Region "interface functions"
    ''' <summary>
    ''' Indexes GetActionList with the action ID, so ID 2 gives "WMP: Nächster Titel". An ID outside
    ''' 0 to 21 throws IndexOutOfRangeException instead of returning.
    ''' </summary>
    Public Function CatchAddinfo(ByRef TheAction As X10Interfaces.StrucAction, ByVal IsEdit As Boolean) As Boolean Implements X10Interfaces.IOutput.CatchAddinfo
        'hier kann die benötigte Zusatzinfo und beschreibung abgelegt werden)
        Dim ActionList = GetActionList()
        TheAction.Description = "WMP: " & ActionList(TheAction.ActionID)
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when a wmplayer process exists and its main window handle is nonzero.
    ''' </summary>
    Private Function NeuErkennen() As Boolean
        Dim procarray() As System.Diagnostics.Process 'Array zum speichern aller Prozesse heißen Syntax ist: procarray() as process
        procarray = System.Diagnostics.Process.GetProcessesByName("wmplayer") 'kopiert in das Array alle möglichen Namen heißen Syntax ist: = system.diagnostics.process.GetProcessByName("Processname")
        ' Leaves the previous Handle in place when the player isn't running.
        If procarray.Length = 0 Then Return False
        ' When several instances run, only the first array element is used, and GetProcessesByName
        ' gives no order.
        Handle = procarray(0).MainWindowHandle.ToInt64
        If Handle = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The ActionID values match the indexes in GetActionList. Any ID without a Case falls through
    ''' the Select and does nothing. Most cases post WM_COMMAND with a fixed command number to the
    ''' stored Handle.
    ''' </summary>
    Public Sub ExecuteAction(ByRef ActionID As Integer, ByRef AdditionalInformation As String) Implements X10Interfaces.IOutput.ExecuteAction
        'Hier wird einfach die Funktion aufegrufen, die zur ausgewählten Aktion gehört.
        'das Aufrufen geschieht über die übergebene ActionID. Jede Aktion hat eine Identifikationsnummer,
        'diese kann einfach in GetActionList bei der jeweiligen Aktion raus gelesen werden.
        Select Case ActionID
            Case 0 'Play/Pause
                ' The command number goes in wParam and lParam stays 0.
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H4978, 0)
                Exit Sub
            Case 1 'Stop
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H4979, 0)
                Exit Sub
            Case 2 'Nächster Titel
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H497A, 0)
                Exit Sub
            Case 3 'Voriger Titel
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H497B, 0)
                Exit Sub
            Case 4 'Neu erkennen
                ' This is the only action that refreshes Handle, so it must be triggered after the
                ' player is started or restarted.
                If Not NeuErkennen() Then X10Interfaces.modInfo.Info.Show(X10Interfaces.EnumInfowichtigkeit.Warnung, "Der Mediaplayer konnte nicht erkannt werden")
                Exit Sub
            Case 5 'Leiser
                ' The volume and mute actions post a key-down followed by a key-up with the same
                ' code, so the window sees a complete keystroke.
                PostMessage(CType(Handle, IntPtr), WM_KEYDOWN, &H77, 0)
                PostMessage(CType(Handle, IntPtr), WM_KEYUP, &H77, 0)
                Exit Sub
            Case 6 'Lauter
                PostMessage(CType(Handle, IntPtr), WM_KEYDOWN, &H78, 0)
                PostMessage(CType(Handle, IntPtr), WM_KEYUP, &H78, 0)
                Exit Sub
            Case 7 'Mute
                PostMessage(CType(Handle, IntPtr), WM_KEYDOWN, &H76, 0)
                PostMessage(CType(Handle, IntPtr), WM_KEYUP, &H76, 0)
                Exit Sub
            Case 8 'WMP schließen
                ' Handle isn't cleared here, so later actions still target the old window until
                ' action 4 runs.
                PostMessage(CType(Handle, IntPtr), WM_CLOSE, 0, 0)
                Exit Sub
            Case 9 'Shuffle an/aus
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1499A, 0)
                Exit Sub
            Case 10 'Repeat an/aus
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1499B, 0)
                Exit Sub
            Case 11 'Schnelles Vorspulen an/aus
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1497D, 0)
                Exit Sub
            Case 12 'Schnelles Zurückspulen an/aus
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1497C, 0)
                Exit Sub
            Case 13 'Abspielgeschwindigkeit schnell
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H14992, 0)
                Exit Sub
            Case 14 'Abspielgeschwindigkeit normal
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H14993, 0)
                Exit Sub
            Case 15 'Abspielgeschwindigkeit langsam
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H14994, 0)
                Exit Sub
            Case 16 'Zum Vollmodus wechseln
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1495C, 0)
                Exit Sub
            Case 17 'Zum Designmodus wechseln
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1495D, 0)
                Exit Sub
            Case 18 'Videogröße 50%
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H1496F, 0)
                Exit Sub
            Case 19 'Videogröße 100%
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H14970, 0)
                Exit Sub
            Case 20 'Videogröße 200%
                PostMessage(CType(Handle, IntPtr), WM_COMMAND, &H14971, 0)
                Exit Sub
            Case 21 'Vollbild
                ' The key from keybd_event is pressed before the posted key pair and released
                ' afterwards with flag &H2. Because keybd_event acts system-wide, this keeps that
                ' order around the two posts.
                keybd_event(&HA4, &H0, &H0, 0)
                PostMessage(CType(Handle, IntPtr), WM_KEYDOWN, &HD, 0)
                PostMessage(CType(Handle, IntPtr), WM_KEYUP, &HD, 0)
                keybd_event(&HA4, &H0, &H2, 0)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Builds a fresh array on every call. Dim ret(21) gives upper bound 21, which means 22
    ''' entries. A new action needs an entry here and a matching Case in ExecuteAction.
    ''' </summary>
    Function GetActionList() As String() Implements X10Interfaces.IOutput.GetActionList
        Dim ret(21) As String
        ret(0) = "Play/Pause"
        ret(1) = "Stop"
        ret(2) = "Nächster Titel"
        ret(3) = "Voriger Titel"
        ret(4) = "Neu erkennen"
        ret(5) = "Leiser"
        ret(6) = "Lauter"
        ret(7) = "Mute"
        ret(8) = "WMP schließen"
        ret(9) = "Shuffle an/aus"
        ret(10) = "Repeat an/aus"
        ret(11) = "Schnelles Vorspulen an/aus"
        ret(12) = "Schnelles Zurückspulen an/aus"
        ret(13) = "Abspielgeschwindigkeit schnell"
        ret(14) = "Abspielgeschwindigkeit normal"
        ret(15) = "Abspielgeschwindigkeit langsam"
        ret(16) = "Zum Vollmodus wechseln"
        ret(17) = "Zum Designmodus wechseln"
        ret(18) = "Videogröße 50%"
        ret(19) = "Videogröße 100%"
        ret(20) = "Videogröße 200%"
        ret(21) = "Vollbild"
        Return ret
    End Function

    Public Sub ShowOptions() Implements X10Interfaces.IOutput.ShowOptions
        'hier können z.B. neue Optionsfelder aufegrufen werden.
    End Sub

    ''' <summary>
    ''' The detection result and mHost are both ignored. If the player isn't running yet, Handle
    ''' stays at its default until action 4 runs.
    ''' </summary>
    Public Sub LoadPlugin(ByRef mHost As X10Interfaces.IHost) Implements X10Interfaces.IOutput.LoadPlugin
        NeuErkennen()
        ' hier kommen alle aktionen hin die ein plugin in betrieb nehmen z.B. auf events registrieren, plugins erkennen, config laden, ...
    End Sub

    ''' <summary>
    ''' There is nothing to release, because Handle is only a stored number.
    ''' </summary>
    Public Sub UnloadPlugin() Implements X10Interfaces.IOutput.UnloadPlugin
        'genau das gegenteil von loadplugin, bevor das plugin entladen wird
    End Sub
#End Region
#End Region

#End Region
End Class
