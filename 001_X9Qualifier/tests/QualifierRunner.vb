Option Strict Off
Option Explicit On

''' <summary>
''' Runs the built X9Qualifier.exe as a process, the way the README starts it: under mono with
''' MONO_IOMAP=all. Each runner copies the program's build output (exe, config, dlls and the
''' default X9Qualifier.ini) into a fresh temp folder, Folder, which is also the current folder of
''' each run, so tests never share a log or settings. Delete IniPath to run without settings, or
''' write a file and pass "-i", path. The log, X9Qualifier.log, is in Folder unless -w or -r names
''' another folder. Linux keeps only the low 8 bits of an exit code: compare with Low8(5000).
''' Dispose kills a run still going and deletes Folder.
''' </summary>
Public Class QualifierRunner
    Implements IDisposable

    Public ReadOnly Folder As String
    Public TimeoutMs As Integer = 60000
    ' Standard output and error of the runs, for failure messages
    Public ReadOnly Output As New StringBuilder()
    Private ReadOnly started As New List(Of Process)

    Public Sub New()
        Dim built As String = GetType(QualifierRunner).Assembly.GetCustomAttributes(Of AssemblyMetadataAttribute)().First(Function(a) a.Key = "X9QualifierOutput").Value
        Folder = Path.Combine(Path.GetTempPath(), "x9q-" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        For Each f As String In Directory.GetFiles(Path.GetFullPath(built))
            If {".exe", ".dll", ".config", ".ini"}.Contains(Path.GetExtension(f).ToLowerInvariant()) Then
                File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
            End If
        Next
    End Sub

    Public ReadOnly Property IniPath As String
        Get
            Return Path.Combine(Folder, "X9Qualifier.ini")
        End Get
    End Property

    ''' <summary>Makes a new empty folder inside Folder and returns its full path.</summary>
    Public Function NewDir(name As String) As String
        Return Directory.CreateDirectory(Path.Combine(Folder, name)).FullName
    End Function

    ''' <summary>Starts the program with the arguments and returns at once.</summary>
    Public Function Start(ParamArray args() As String) As Process
        Dim psi As New ProcessStartInfo("mono", """" + Path.Combine(Folder, "X9Qualifier.exe") + """ " + String.Join(" ", args.Select(Function(a) """" + a + """")))
        psi.UseShellExecute = False
        psi.WorkingDirectory = Folder
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Dim p As New Process()
        p.StartInfo = psi
        AddHandler p.OutputDataReceived, AddressOf Collect
        AddHandler p.ErrorDataReceived, AddressOf Collect
        p.Start()
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        started.Add(p)
        Return p
    End Function

    Private Sub Collect(sender As Object, e As DataReceivedEventArgs)
        SyncLock Output
            Output.AppendLine(e.Data)
        End SyncLock
    End Sub

    ''' <summary>Runs the program to its end and returns its exit code (low 8 bits on Linux).</summary>
    Public Function Run(ParamArray args() As String) As Integer
        Dim p As Process = Start(args)
        If Not p.WaitForExit(TimeoutMs) Then
            p.Kill()
            Throw New TimeoutException("X9Qualifier did not end: " + Output.ToString())
        End If
        p.WaitForExit()
        Return p.ExitCode
    End Function

    ''' <summary>The low 8 bits of an exit code, as a Linux parent sees it.</summary>
    Public Shared Function Low8(code As Integer) As Integer
        Return code And 255
    End Function

    ''' <summary>The text of X9Qualifier.log in dir (default Folder), or Nothing when there is none.</summary>
    Public Function ReadLog(Optional dir As String = Nothing) As String
        Dim logFile As String = Path.Combine(If(dir, Folder), "X9Qualifier.log")
        If Not File.Exists(logFile) Then
            Return Nothing
        End If
        Return File.ReadAllText(logFile)
    End Function

    ''' <summary>Waits until the log in dir (default Folder) holds text; False after TimeoutMs.</summary>
    Public Function WaitForLog(text As String, Optional dir As String = Nothing) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            Dim log As String = ReadLog(dir)
            If log IsNot Nothing AndAlso log.Contains(text) Then
                Return True
            End If
            Threading.Thread.Sleep(100)
        Loop While sw.ElapsedMilliseconds < TimeoutMs
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In started
            Try
                If Not p.HasExited Then p.Kill()
                p.WaitForExit(5000)
            Catch
            End Try
        Next
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
