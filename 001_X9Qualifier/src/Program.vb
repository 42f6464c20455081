Option Strict Off
Option Explicit On

''' <summary>
''' The program's start: runs a command given on the command line, else opens the GUI.
''' </summary>
Friend Class Program

    ''' <summary>
    ''' Creates the X9 library object, globals, settings and CommandLineMode. With arguments it
    ''' runs F_RunCommandLineMode, which ends the process for a command and returns without one;
    ''' then the About dialog opens.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        Dim x9qobj As MelsaRia.X9Lib.IX9qLib = New MelsaRia.X9Lib.X9qLib()
        Dim VBG As New vbax9globals()
        Dim FIO As New VBAX9FileIO(VBG)
        Dim CLM As New CommandLineMode(x9qobj, VBG, FIO)

        If Environment.GetCommandLineArgs().Length > 1 Then
            CLM.F_RunCommandLineMode()
        End If
        Application.Run(New AboutDlgForm())
    End Sub

End Class
