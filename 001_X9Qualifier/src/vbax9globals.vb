Option Strict Off
Option Explicit On

''' <summary>
''' The run's globals that CommandLineMode and VBAX9FileIO share, and the program's log.
''' </summary>
Friend Class vbax9globals
    'Settings file named by -i, empty for X9Qualifier.ini beside the program
    Public g_AlternateINI As String = ""
    'Folder of X9Qualifier.log: the program's own folder until -w or -r names another
    Public g_ax9workingDir As String = My.Application.Info.DirectoryPath
    '1 once the run is handed to the GUI
    Public g_GUIMode As Integer = 0
    '1 when no settings file was found and the built-in defaults are in use
    Public g_defaultSettings As Integer = 0

    ''' <summary>
    ''' Appends the message as one line to X9Qualifier.log in g_ax9workingDir, made when missing.
    ''' </summary>
    Public Sub logMessage(ByVal message As String)
        System.IO.Directory.CreateDirectory(g_ax9workingDir)
        System.IO.File.AppendAllText(System.IO.Path.Combine(g_ax9workingDir, "X9Qualifier.log"), message + Environment.NewLine)
    End Sub
End Class
