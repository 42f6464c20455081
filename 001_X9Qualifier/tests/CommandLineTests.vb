Option Strict Off
Option Explicit On

''' <summary>
''' X9Qualifier's own command paths, each run as the built program under mono.
''' </summary>
Public Class CommandLineTests

    ''' <summary>
    ''' Log line written when no command is given; the run then opens the GUI and keeps going, so
    ''' tests use Start and wait for this line instead of calling Run.
    ''' </summary>
    Private Const GuiLine As String = "No command line function detected - transferring to GUI operation."

    ' An old and a new file and folder in dir; old ones are 9 days back.
    Private Shared Sub FillAged(dir As String)
        ' Each folder gets exactly two old entries, old.txt and olddir, which is where the delete
        ' count of 2 per cleaned folder comes from.
        File.WriteAllText(Path.Combine(dir, "new.txt"), "n")
        Directory.CreateDirectory(Path.Combine(dir, "newdir"))
        File.WriteAllText(Path.Combine(dir, "old.txt"), "o")
        File.SetLastWriteTime(Path.Combine(dir, "old.txt"), Now.AddDays(-9))
        ' inner.txt is written before the access time is set, so writing it cannot refresh
        ' olddir's time.
        Dim oldDir As String = Directory.CreateDirectory(Path.Combine(dir, "olddir")).FullName
        File.WriteAllText(Path.Combine(oldDir, "inner.txt"), "i")
        Directory.SetLastAccessTime(oldDir, Now.AddDays(-9))
    End Sub

    Private Shared Sub AssertCleaned(dir As String, cleaned As Boolean)
        ' New entries must survive in every case; old ones must be gone exactly when that folder
        ' was cleaned.
        Assert.True(File.Exists(Path.Combine(dir, "new.txt")))
        Assert.True(Directory.Exists(Path.Combine(dir, "newdir")))
        Assert.Equal(Not cleaned, File.Exists(Path.Combine(dir, "old.txt")))
        Assert.Equal(Not cleaned, Directory.Exists(Path.Combine(dir, "olddir")))
    End Sub

    <Fact>
    Public Sub NoCommandLogsArgumentsAndHandsOverToGui()
        Using q As New QualifierRunner()
            Dim w As String = q.NewDir("work")
            ' -w moves the log into w, so the log is read there.
            q.Start("-w", w)
            Assert.True(q.WaitForLog(GuiLine, w), q.Output.ToString())
            Assert.Contains("-w " + w, q.ReadLog(w))
        End Using
    End Sub

    <Theory>
    <InlineData("Clean", True, True)>
    <InlineData("CleanWorking", True, False)>
    <InlineData("CleanResults", False, True)>
    Public Sub CleanDeletesOnlyOldEntries(command As String, cleansWorking As Boolean, cleansResults As Boolean)
        Using q As New QualifierRunner()
            Dim w As String = q.NewDir("work")
            Dim r As String = q.NewDir("results")
            FillAged(w)
            FillAged(r)
            ' Worked example: Clean gives 2 + 2 = 4, so the exit code is 4004, and Low8 gives 4004
            ' And 255 = 164. CleanWorking and CleanResults give 4002, which is 162.
            Dim count As Integer = If(cleansWorking, 2, 0) + If(cleansResults, 2, 0)

            Assert.Equal(QualifierRunner.Low8(4000 + count), q.Run(command, "-w", w, "-r", r))
            AssertCleaned(w, cleansWorking)
            AssertCleaned(r, cleansResults)
            ' The log stays in w even for CleanResults, because -w names the log folder.
            Assert.Contains("Returned with delete count = " & count, q.ReadLog(w))
        End Using
    End Sub

    <Fact>
    Public Sub CleanWithNothingOldCompletesSuccessfully()
        Using q As New QualifierRunner()
            Dim w As String = q.NewDir("work")
            File.WriteAllText(Path.Combine(w, "new.txt"), "n")
            ' With nothing old to delete, the exit code is 0 rather than 4000, and the last log
            ' line is the success message.
            Assert.Equal(0, q.Run("Clean", "-w", w, "-r", q.NewDir("results")))
            Assert.Equal("Completed successfully.", q.ReadLog(w).TrimEnd().Split({vbLf}, StringSplitOptions.None).Last().Trim())
            Assert.True(File.Exists(Path.Combine(w, "new.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownCommandEndsWithError5000()
        Using q As New QualifierRunner()
            ' 5000 And 255 = 136, which is what the parent process sees.
            Assert.Equal(QualifierRunner.Low8(5000), q.Run("NoSuchCommand"))
            Assert.EndsWith("Returned with error = 5000", q.ReadLog().TrimEnd())
        End Using
    End Sub

    <Fact>
    Public Sub EmptyArgumentEndsWithError5000()
        Using q As New QualifierRunner()
            Assert.Equal(QualifierRunner.Low8(5000), q.Run("Clean", ""))
            Assert.Contains("Inernal error.", q.ReadLog())
        End Using
    End Sub

    <Fact>
    Public Sub MissingAlternateIniEnds5000BeforeLogging()
        Using q As New QualifierRunner()
            Dim w As String = q.NewDir("work")
            Assert.Equal(QualifierRunner.Low8(5000), q.Run("Clean", "-i", Path.Combine(q.Folder, "missing.ini"), "-w", w))
            ' No log in either place shows the run ended before writing anything, even though -w
            ' was given.
            Assert.Null(q.ReadLog())
            Assert.Null(q.ReadLog(w))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutIniCommandEnds5000AndNoCommandStillReachesGui()
        Using q As New QualifierRunner()
            File.Delete(q.IniPath)
            Dim w As String = q.NewDir("work")
            FillAged(w)
            ' With the default settings file deleted, the command fails with 5000 and cleans
            ' nothing, while a run with no command still gets to the GUI.
            Assert.Equal(QualifierRunner.Low8(5000), q.Run("Clean", "-w", w))
            AssertCleaned(w, False)

            Dim g As String = q.NewDir("gui")
            q.Start("-w", g)
            Assert.True(q.WaitForLog(GuiLine, g), q.Output.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub AlternateIniIsRead()
        Using q As New QualifierRunner()
            Dim w As String = q.NewDir("work")
            FillAged(w)
            Dim ini As String = Path.Combine(q.Folder, "alt.ini")
            ' The commented line is skipped and the spaces around '=' are trimmed, so
            ' WorkingDirectory becomes w.
            File.WriteAllLines(ini, {"[X9Qualifier]", "; WorkingDirectory=nowhere", "WorkingDirectory = " + w})
            Assert.Equal(QualifierRunner.Low8(4002), q.Run("CleanWorking", "-i", ini))
            AssertCleaned(w, True)
            ' The log is read from Folder, not w: no -w or -r was given, so the WorkingDirectory
            ' setting does not move it.
            Assert.Contains("Returned with delete count = 2", q.ReadLog())
        End Using
    End Sub

End Class
