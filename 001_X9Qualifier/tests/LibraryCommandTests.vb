Option Strict Off
Option Explicit On

''' <summary>
''' The commands that run through the X9 library, each run as the built program under mono on X9 files
''' made by X9FileWriter, with a settings file passed by -i (the default settings plus the lines a test adds).
''' </summary>
Public Class LibraryCommandTests

    ''' <summary>A runner with its work and results folders and settings file.</summary>
    Private Class Job
        Implements IDisposable
        ''' <summary>
        ''' Field initializers run in order, so Q exists before Work, Results and ini use it.
        ''' </summary>
        Public ReadOnly Q As New QualifierRunner()
        Public ReadOnly Work As String = Q.NewDir("work")
        Public ReadOnly Results As String = Q.NewDir("results")
        Private ReadOnly ini As String = Path.Combine(Q.Folder, "settings.ini")

        Public Sub New(ParamArray settings() As String)
            ' The default settings come first and the test's lines last; because F_LoadSettings
            ' applies lines in order, an added line overrides the default with the same key.
            File.WriteAllLines(ini, File.ReadAllLines(Q.IniPath).Concat(settings))
        End Sub

        ''' <summary>Writes an X9 file into the runner's folder and returns its path.</summary>
        Public Function X9(name As String, writer As X9FileWriter) As String
            ' The file goes in Q.Folder under the given name; writing the same name again replaces
            ' it, which the rerun test relies on.
            Dim p As String = Path.Combine(Q.Folder, name)
            writer.Write(p)
            Return p
        End Function

        ''' <summary>Runs a command with its words, then -i, -w and -r; the exit status.</summary>
        Public Function Run(ParamArray words() As String) As Integer
            ' The options follow the command words; -i makes the run read settings.ini, and -w
            ' puts the log in Work.
            Return Q.Run(words.Concat({"-i", ini, "-w", Work, "-r", Results}).ToArray())
        End Function

        Public Function Log() As String
            Return Q.ReadLog(Work)
        End Function

        ''' <summary>The library's log for source as the program copied it into the results folder.</summary>
        Public Function CopiedLog(source As String) As String
            ' For example, source …/day.x9 gives Results/day.x9.log.
            Return File.ReadAllText(Path.Combine(Results, Path.GetFileName(source) + ".log"))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Q.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Expected output is made by writing a fault-free file to a temp path and reading back its
    ''' bytes, so a test can compare a whole output file byte for byte.
    ''' </summary>
    Private Shared Function Bytes(writer As X9FileWriter) As Byte()
        Dim p As String = Path.GetTempFileName()
        writer.Write(p)
        Dim b As Byte() = File.ReadAllBytes(p)
        File.Delete(p)
        Return b
    End Function

    <Fact>
    Public Sub TestFileCleanFilePasses()
        Using j As New Job()
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True})
            ' A file with no fault passes with exit code 0.
            Assert.Equal(0, j.Run("TestFile", src))
            Assert.Contains("Pass - TestFile Report", j.Log())
            ' Items 1, 2 and 3 carry 1000, 2000 and 3000, so the sum is 6000.
            Assert.Contains("items 3, images 3, item amounts 6000", j.Log())
            Assert.Contains("Return code 0", j.CopiedLog(src))
            ' The pick list in Work is still written when nothing is wrong, but it is empty.
            Assert.Empty(File.ReadAllLines(Path.Combine(j.Work, "day.x9.lst")))
        End Using
    End Sub

    <Fact>
    Public Sub TestFileWithProblemsFailsWithCountAndPickList()
        Using j As New Job()
            ' Two faults in different items give exit code 150, a problem count of 2, and two pick
            ' list lines in item order: the check digit of item 2, then the missing image of item
            ' 3.
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True, .BadCheckDigitItem = 2, .NoImageItem = 3})
            Assert.Equal(150, j.Run("TestFile", src))
            Assert.Contains("Fail - Returned with error = 150 and Problem Count = 2TestFile Report", j.Log())
            Dim pick As String() = File.ReadAllLines(Path.Combine(j.Work, "day.x9.lst"))
            Assert.Equal(2, pick.Length)
            Assert.EndsWith("MICR routing check digit fails", pick(0))
            Assert.EndsWith("image missing", pick(1))
            Assert.Contains("Return code 150", j.CopiedLog(src))
        End Using
    End Sub

    ''' <summary>TestFile's own branches, each reached by one fault; the settings ask for EBCDIC, big-endian.</summary>
    <Theory>
    <InlineData("unbalanced", 152, "Fail - file is not balanced.1TestFile Report")>
    <InlineData("ascii", 161, "Fail - File is wrong type.1TestFile Report")>
    <InlineData("little-endian", 161, "Fail - File is wrong type.1TestFile Report")>
    <InlineData("bad characters", 156, "Fail - Null or bad characters detected - Error = 156")>
    <InlineData("not X9", 24, "Fail - I/O or file format error = 24")>
    Public Sub TestFileBranches(fault As String, code As Integer, logLine As String)
        Using j As New Job()
            ' Each case changes one thing from EBCDIC big-endian, which matches the default
            ' Encoding and ByteOrder settings; only "ascii" turns Ebcdic off.
            Dim w As New X9FileWriter With {.Ebcdic = fault <> "ascii", .LittleEndian = fault = "little-endian",
                                            .Unbalanced = fault = "unbalanced", .BadCharItem = If(fault = "bad characters", 1, 0)}
            Dim src As String = j.X9("day.x9", w)
            ' The written file is overwritten with plain text, so it is not an X9 file at all and
            ' the run ends with code 24.
            If fault = "not X9" Then File.WriteAllText(src, "not an X9 file")
            Assert.Equal(code, j.Run("TestFile", src))
            Assert.Contains(logLine, j.Log())
            Assert.Contains("Return code " & code, j.CopiedLog(src))
        End Using
    End Sub

    <Fact>
    Public Sub TestFileFailsABundleWhoseTotalAloneIsOff()
        Using j As New Job()
            ' UnbalancedBundle raises only the 70 record's first total to 6001, while the 90
            ' record keeps 6000. The check therefore has to compare each level on its own, as the
            ' two log lines below show.
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True, .UnbalancedBundle = True})
            Assert.Equal(152, j.Run("TestFile", src))
            Assert.Contains("Fail - file is not balanced.", j.Log())
            Assert.Contains("Bundle 1: item amounts 6000, record 70 total 000000006001: not balanced", j.Log())
            Assert.Contains("Cash letter 1: item amounts 6000, record 90 total 00000000006000: balanced", j.Log())
        End Using
    End Sub

    <Fact>
    Public Sub TestBadCharactersFindsNul()
        Using j As New Job()
            ' This file is ASCII, so the NUL is a bad character whatever the code page.
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.BadCharItem = 2})
            Assert.Equal(156, j.Run("TestBadCharacters", src))
            Assert.Contains("Fail - Null or bad characters detected", j.Log())
            ' Record 7 is item 2's 25 record (01, 10 and 20 come first, then item 1's 25, 50 and
            ' 52). The NUL sits at 1-based position 46: 18 characters of type and spaces, 8 of
            ' routing and 1 check digit make 27, and the On-Us field "12345", NUL, "/" is padded
            ' on the left by 13, so the NUL is 19th in that field.
            Assert.Contains("Record 7 (25): bad characters at 46", j.CopiedLog(src))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectBadCharactersBlanksThem()
        Using j As New Job()
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True, .BadCharItem = 2})
            Dim dest As String = Path.Combine(j.Results, "fixed.x9")
            Assert.Equal(0, j.Run("CorrectBadCharacters", src, dest))
            Assert.Contains("Pass - CorrectBadCharacters Report", j.Log())
            Dim before As Byte() = File.ReadAllBytes(src)
            Dim after As Byte() = File.ReadAllBytes(dest)
            ' Only one byte may change and the length must stay the same: the NUL becomes &H40,
            ' the EBCDIC space.
            Dim changed As Integer() = Enumerable.Range(0, before.Length).Where(Function(i) before(i) <> after(i)).ToArray()
            Assert.Equal(before.Length, after.Length)
            Assert.Single(changed)
            Assert.Equal(0, before(changed(0)))
            Assert.Equal(&H40, after(changed(0)))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectFileConvertsToTheSetCodePageAndByteOrder()
        ' These lines are the same as the defaults; they are spelled out so the expected target is
        ' plain.
        Using j As New Job("Encoding=EBCDIC", "ByteOrder=Motorola")
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.LittleEndian = True})
            Dim dest As String = Path.Combine(j.Results, "out.x9")
            Assert.Equal(0, j.Run("CorrectFile", src, dest))
            Assert.Contains("Pass - CorrectFile Report", j.Log())
            ' An ASCII little-endian source must come out byte for byte as the EBCDIC big-endian
            ' file.
            Assert.Equal(Bytes(New X9FileWriter With {.Ebcdic = True}), File.ReadAllBytes(dest))
            ' 15 records: 01, 10 and 20, three items of 25, 50 and 52, then 70, 90 and 99.
            Assert.Contains("Wrote 15 records", j.CopiedLog(src))
        End Using
    End Sub

    <Fact>
    Public Sub ConvertToUCDWritesEbcdicBigEndianLevel03()
        Using j As New Job()
            ' The expected output uses the writer's default level "03", so the source's level "20"
            ' must be rewritten along with the code page and byte order.
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.LittleEndian = True, .StandardLevel = "20"})
            Dim dest As String = Path.Combine(j.Results, "ucd.x9")
            Assert.Equal(0, j.Run("ConvertToUCD", src, dest))
            Assert.Contains("Pass - ConvertToUCD Report", j.Log())
            Assert.Equal(Bytes(New X9FileWriter With {.Ebcdic = True}), File.ReadAllBytes(dest))
            Assert.Contains("Return code 0", j.CopiedLog(src))
        End Using
    End Sub

    <Fact>
    Public Sub TIFFCorrectCopiesToDestinationAndToResultsForStar()
        Using j As New Job()
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True})
            Dim dest As String = Path.Combine(j.Results, "out.x9")
            Assert.Equal(0, j.Run("TIFFCorrect", src, dest))
            Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(dest))
            ' A destination of "*" writes into Results under the source's own file name.
            Assert.Equal(0, j.Run("TIFFCorrect", src, "*"))
            Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(Path.Combine(j.Results, "day.x9")))
            Assert.Contains("Pass - TIFFCorrect", j.Log())
        End Using
    End Sub

    <Fact>
    Public Sub TIFFImageCorrectCopiesATiffAndRefusesOtherFiles()
        Using j As New Job()
            Dim img As String = Path.Combine(j.Q.Folder, "front.tif")
            File.WriteAllBytes(img, X9FileWriter.TinyTiff)
            Assert.Equal(0, j.Run("TIFFImageCorrect", img, Path.Combine(j.Results, "front.tif")))
            Assert.Equal(X9FileWriter.TinyTiff, File.ReadAllBytes(Path.Combine(j.Results, "front.tif")))
            Dim src As String = j.X9("day.x9", New X9FileWriter())
            ' An X9 file given as the image fails with 24 and leaves no output file.
            Assert.Equal(24, j.Run("TIFFImageCorrect", src, Path.Combine(j.Results, "day.tif")))
            Assert.Contains("Fail - Returned with error = 24TIFFImageCorrect", j.Log())
            Assert.False(File.Exists(Path.Combine(j.Results, "day.tif")))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectMICRWithoutProblemsCopiesTheFile()
        Using j As New Job()
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True})
            Dim dest As String = Path.Combine(j.Results, "out.x9")
            Assert.Equal(0, j.Run("CorrectMICR", src, dest))
            Assert.Contains("Pass - CorrectMICR Report", j.Log())
            Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(dest))
            ' A clean file is copied unchanged, and no copy of the pick list is left in Work.
            Assert.False(File.Exists(Path.Combine(j.Work, "day.x9.lst.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectMICRWithProblemsMendsTheCheckDigit()
        Using j As New Job()
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True, .BadCheckDigitItem = 2})
            Dim dest As String = Path.Combine(j.Results, "out.x9")
            Assert.Equal(0, j.Run("CorrectMICR", src, dest))
            Assert.Contains("Pass - CorrectMICR Report", j.Log())
            Assert.Single(File.ReadAllLines(Path.Combine(j.Work, "day.x9.lst.txt")))
            ' The mended file must equal the fault-free file, whose check digit is 5, so only that
            ' digit changes.
            Assert.Equal(Bytes(New X9FileWriter With {.Ebcdic = True}), File.ReadAllBytes(dest))
            Assert.Contains("Record 7: check digit set to 5", j.CopiedLog(src))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectMICRRunAgainOnTheSameNameWorksFromTheNewPickList()
        Using j As New Job()
            Dim dest As String = Path.Combine(j.Results, "out.x9")
            Dim copy As String = Path.Combine(j.Work, "day.x9.lst.txt")
            Dim src As String = j.X9("day.x9", New X9FileWriter With {.Ebcdic = True, .BadCheckDigitItem = 2})
            Assert.Equal(0, j.Run("CorrectMICR", src, dest))
            ' The pick list copy names record 7 (item 2's 25 record). After item 1 is faulted
            ' instead, it names record 4, so each run rewrites the copy rather than adding to the
            ' old one.
            Assert.StartsWith("7" + vbTab, File.ReadAllLines(copy).Single())
            j.X9("day.x9", New X9FileWriter With {.Ebcdic = True, .BadCheckDigitItem = 1})
            Assert.Equal(0, j.Run("CorrectMICR", src, dest))
            Assert.StartsWith("4" + vbTab, File.ReadAllLines(copy).Single())
            Assert.Equal(Bytes(New X9FileWriter With {.Ebcdic = True}), File.ReadAllBytes(dest))
            j.X9("day.x9", New X9FileWriter With {.Ebcdic = True})
            Assert.Equal(0, j.Run("CorrectMICR", src, dest))
            ' A clean rerun removes the copy, so an earlier pick list does not carry over.
            Assert.False(File.Exists(copy))
        End Using
    End Sub

    <Fact>
    Public Sub GetVersionLogsTheLibraryVersion()
        Using j As New Job()
            Assert.Equal(0, j.Run("GetVersion"))
            ' The log ends with the library's version text.
            Assert.EndsWith("X9 library stand-in 1.0.0.0", j.Log().TrimEnd())
        End Using
    End Sub

End Class
