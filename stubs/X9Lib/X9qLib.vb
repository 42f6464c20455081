' Stand-in for the maker's X9 library (MelsaRia.X9Lib), which cannot be had here.
' It works at the record level of an X9.37 file; image analysis is not done.
' It reads the records, code page and byte order, tests characters, record order, totals, images present and
' TIFF-headed and routing check digits, and converts, copies and mends files at that level. Image analysis
' (TIFF decoding and repair, darkness, skew, spot noise, corners, dimensions, compression sizes, MICR reading)
' is not done: those settings are kept and have no effect.
Namespace MelsaRia.X9Lib

    ''' <summary>The X9 library object that X9Qualifier creates at its start.</summary>
    Public Class X9qLib
        Implements IX9qLib

        Public Property VersionSourceRecord61 As Integer Implements IX9qLib.VersionSourceRecord61
        Public Property VersionDestRecord61 As Integer Implements IX9qLib.VersionDestRecord61
        Public Property VersionSourceRecord68 As Integer Implements IX9qLib.VersionSourceRecord68
        Public Property VersionDestRecord68 As Integer Implements IX9qLib.VersionDestRecord68
        Public Property MaxImageSize As Integer Implements IX9qLib.MaxImageSize
        Public Property MinMicrConfidence As Double Implements IX9qLib.MinMicrConfidence
        Public Property DepositSlipAsPCSize As Boolean Implements IX9qLib.DepositSlipAsPCSize
        Public Property WorkingDirectory As String Implements IX9qLib.WorkingDirectory
        Public Property DestinationFile As String Implements IX9qLib.DestinationFile
        ''' <summary>Handed back in this system's form: the path it was given with the system's directory separator.</summary>
        Public Property PickFile As String Implements IX9qLib.PickFile
            Get
                Return pickFileName?.Replace("\"c, Path.DirectorySeparatorChar)
            End Get
            Set(value As String)
                pickFileName = value
            End Set
        End Property
        Public Property ReportFile As String Implements IX9qLib.ReportFile
        Public Property AnalysisFile As String Implements IX9qLib.AnalysisFile
        Public Property AuxillaryFile As String Implements IX9qLib.AuxillaryFile
        Public Property FederalFormat As Boolean Implements IX9qLib.FederalFormat
        Public Property RepairImages As Boolean Implements IX9qLib.RepairImages
        Public Property RepairThreshold As Integer Implements IX9qLib.RepairThreshold
        Public Property MaxBundleItems As Integer Implements IX9qLib.MaxBundleItems
        Public Property EnableTestAllItems As Boolean Implements IX9qLib.EnableTestAllItems
        Public Property EnableTestMicrUpsideDown As Boolean Implements IX9qLib.EnableTestMicrUpsideDown
        Public Property EnableIRDMicrMatch As Boolean Implements IX9qLib.EnableIRDMicrMatch
        Public Property ConvertOptions As Integer Implements IX9qLib.ConvertOptions
        Public Property NotOriginallyPaperThreshold As Double Implements IX9qLib.NotOriginallyPaperThreshold

        ' Kept as set; image analysis is not done, so they have no effect.
        Private compressionSize, spots As Integer()
        Private confidence, darkness, dimensions, pcDimensions, corners, skew As Double()
        Private typeByteOrder, typeCharType As Integer
        Private pickFileName As String

        Public Sub SetQACompressionSizeParams(minFront As Integer, maxFront As Integer, minBack As Integer, maxBack As Integer) Implements IX9qLib.SetQACompressionSizeParams
            compressionSize = {minFront, maxFront, minBack, maxBack}
        End Sub

        Public Sub SetQAConfidenceParams(auxOnUs As Double, route As Double, onUs As Double, amount As Double) Implements IX9qLib.SetQAConfidenceParams
            confidence = {auxOnUs, route, onUs, amount}
        End Sub

        Public Sub SetQADarknessParams(minFront As Double, maxFront As Double, minBack As Double, maxBack As Double) Implements IX9qLib.SetQADarknessParams
            darkness = {minFront, maxFront, minBack, maxBack}
        End Sub

        Public Sub SetQADimensionParams(minWidth As Double, minHeight As Double, maxWidth As Double, maxHeight As Double, maxHeightDelta As Double, maxWidthDelta As Double) Implements IX9qLib.SetQADimensionParams
            dimensions = {minWidth, minHeight, maxWidth, maxHeight, maxHeightDelta, maxWidthDelta}
        End Sub

        Public Sub SetQAPCDimensionParams(minWidth As Double, minHeight As Double, maxWidth As Double, maxHeight As Double) Implements IX9qLib.SetQAPCDimensionParams
            pcDimensions = {minWidth, minHeight, maxWidth, maxHeight}
        End Sub

        Public Sub SetQACornerParams(frontUpperLeft As Double, frontLowerLeft As Double, frontUpperRight As Double, frontLowerRight As Double, backUpperLeft As Double, backLowerLeft As Double, backUpperRight As Double, backLowerRight As Double) Implements IX9qLib.SetQACornerParams
            corners = {frontUpperLeft, frontLowerLeft, frontUpperRight, frontLowerRight, backUpperLeft, backLowerLeft, backUpperRight, backLowerRight}
        End Sub

        Public Sub SetQASkewParams(frontSkew As Double, backSkew As Double) Implements IX9qLib.SetQASkewParams
            skew = {frontSkew, backSkew}
        End Sub

        Public Sub SetQASpotParams(frontWidth As Integer, frontHeight As Integer, frontDensity As Integer, backWidth As Integer, backHeight As Integer, backDensity As Integer) Implements IX9qLib.SetQASpotParams
            spots = {frontWidth, frontHeight, frontDensity, backWidth, backHeight, backDensity}
        End Sub

        ''' <summary>The byte order and code page a file must have under TTP_FILETYPE; 0 allows any.</summary>
        Public Sub SetQATypeParams(byteOrder As Integer, charType As Integer) Implements IX9qLib.SetQATypeParams
            typeByteOrder = byteOrder
            typeCharType = charType
        End Sub

        ''' <summary>Writes DestinationFile with the text in encoding and the lengths in byteOrder; images are copied as they are (useIntelA and recordType, which concern the images, have no effect).</summary>
        Public Function ConvertFrom937Ex(fileName As String, encoding As Integer, byteOrder As Integer, useIntelA As Boolean, recordType As Integer, ByRef irc As Integer, inputData As String, ByRef report As String, nUp As Integer) As Integer Implements IX9qLib.ConvertFrom937Ex
            Dim rc As Integer = Convert(fileName, CType(encoding, X9CharType), CType(byteOrder, X9ByteOrder), False, irc, report)
            WriteLog(Path.GetFileName(fileName), "ConvertFrom937Ex " + fileName, report, rc, False)
            Return rc
        End Function

        ''' <summary>Checks every record's text for control characters; with DestinationFile set, writes there a copy with blanks for them.</summary>
        Public Function BadCharCorrection(fileName As String) As Integer Implements IX9qLib.BadCharCorrection
            Dim f As X9File = X9File.Read(fileName)
            Dim rc As Integer = 0
            Dim report As New System.Text.StringBuilder
            Dim count As Integer = 0
            If f Is Nothing Then
                report.AppendLine(NotReadable(fileName))
                rc = 24
            Else
                For Each r In f.Records
                    Dim bad As List(Of Integer) = f.BadChars(r)
                    If bad.Count > 0 Then report.AppendLine(String.Format("Record {0} ({1}): bad characters at {2}", r.Number, r.Type, String.Join(",", bad.Select(Function(i) i + 1))))
                    For Each i In bad
                        r.Data(i) = X9File.FromChar(" "c, f.CharType)
                    Next
                    count += bad.Count
                Next
                report.AppendLine(count & " bad characters found.")
                If DestinationFile = "" Then
                    If count > 0 Then rc = 156
                Else
                    rc = Save(f, DestinationFile, f.CharType, f.ByteOrder, report)
                End If
            End If
            WriteLog(Path.GetFileNameWithoutExtension(fileName), "BadCharCorrection " + fileName, report.ToString(), rc, False)
            Return rc
        End Function

        ''' <summary>Writes destination as a copy of the file, checking that each image is a TIFF (150 when one is not); no image is repaired.</summary>
        Public Function TIFFCorrect(fileName As String, destination As String, mode As Integer) As Integer Implements IX9qLib.TIFFCorrect
            Dim f As X9File = X9File.Read(fileName)
            If f Is Nothing Then Return 24
            Dim rc As Integer = Save(f, destination, f.CharType, f.ByteOrder, New System.Text.StringBuilder)
            If rc = 0 And f.Records.Exists(Function(r) r.ImageLength > 0 And Not r.IsTiff()) Then rc = 150
            Return rc
        End Function

        ''' <summary>Copies one image file to destination when it is a TIFF; 24 when it is not or cannot be read.</summary>
        Public Function TIFFImageCorrect(fileName As String, destination As String, mode As Integer) As Integer Implements IX9qLib.TIFFImageCorrect
            Try
                Dim b As Byte() = File.ReadAllBytes(fileName)
                If Not X9File.IsTiff(b, 0) Then Return 24
                File.WriteAllBytes(destination, b)
                Return 0
            Catch
                Return 24
            End Try
        End Function

        ''' <summary>Writes DestinationFile in EBCDIC with big-endian lengths and the 01 standard level "03".</summary>
        Public Function ConvertToUCD(fileName As String) As Integer Implements IX9qLib.ConvertToUCD
            Dim irc As Integer
            Dim report As String = ""
            Dim rc As Integer = Convert(fileName, X9CharType.EBCDIC, X9ByteOrder.Motorola, True, irc, report)
            WriteLog(Path.GetFileName(fileName), "ConvertToUCD " + fileName, report, rc, False)
            Return rc
        End Function

        ''' <summary>The stand-in's own version, from its assembly.</summary>
        Public Function GetVersion(ByRef version As String, ByRef major As Integer, ByRef minor As Integer, ByRef correctorName As Integer, ByRef externalTestSet As Integer) As Integer Implements IX9qLib.GetVersion
            Dim v As Version = GetType(X9qLib).Assembly.GetName().Version
            version = "X9 library stand-in " + v.ToString()
            major = v.Major
            minor = v.Minor
            correctorName = 0
            externalTestSet = 0
            Return 0
        End Function

        ''' <summary>
        ''' Runs the record-level tests and returns the first code that applies of 24 (unreadable), 156 (bad
        ''' characters), 161 (wrong file type), 152 (not balanced), 150 (problems found) and 0. Writes the
        ''' pick list (one line per item with a problem) and the report.
        ''' </summary>
        Public Function TestExchangeReadyEx(fileName As String, testMicr As Integer, options As Integer, optionsV2 As Integer, ByRef problems As Integer, ByRef report As String, nUp As Integer) As Integer Implements IX9qLib.TestExchangeReadyEx
            Dim f As X9File = X9File.Read(fileName)
            Dim rc As Integer = 0
            problems = 0
            If f Is Nothing Then
                report = NotReadable(fileName) + vbCrLf
                rc = 24
            Else
                Dim c As New X9Check(f, options)
                Dim sb As New System.Text.StringBuilder
                sb.AppendLine(String.Format("File {0}: {1} text, {2} lengths", fileName, f.CharType, f.ByteOrder))
                sb.AppendLine(String.Format("Records {0}, cash letters {1}, bundles {2}, items {3}, images {4}, item amounts {5}",
                                            f.Records.Count, c.CashLetters, c.Bundles, c.Items, c.Images, c.Amount))
                sb.Append(c.Report.ToString())
                problems = c.Problems.Count
                Dim wrongType As Boolean = (options And X9Check.TTP_FILETYPE) <> 0 And
                    ((typeByteOrder <> 0 And typeByteOrder <> f.ByteOrder) Or (typeCharType <> 0 And typeCharType <> f.CharType))
                If wrongType Then sb.AppendLine(String.Format("File type is not the one asked for (code page {0}, byte order {1}; 0 is any)", typeCharType, typeByteOrder))
                If c.BadChars > 0 Then
                    rc = 156
                ElseIf wrongType Then
                    rc = 161
                ElseIf (options And X9Check.TTP_EXCHANGENOTBALANCED) <> 0 And Not c.Balanced Then
                    rc = 152
                ElseIf problems > 0 Then
                    rc = 150
                End If
                sb.AppendLine("Problems " & problems)
                For Each line In c.Problems.Values
                    sb.AppendLine(line)
                Next
                report = sb.ToString()
                Try
                    MakeWorkingDirectory()
                    File.WriteAllLines(PickFile, c.Problems.Values)
                    File.WriteAllText(ReportFile, report)
                Catch
                    rc = 24
                End Try
            End If
            WriteLog(Path.GetFileNameWithoutExtension(fileName), "TestExchangeReadyEx " + fileName, report, rc, False)
            Return rc
        End Function

        ''' <summary>Writes DestinationFile as a copy in which each item named in pickFile gets the check digit its payor routing number calls for.</summary>
        Public Function MicrCorrection(fileName As String, pickFile As String) As Integer Implements IX9qLib.MicrCorrection
            Dim f As X9File = X9File.Read(fileName)
            Dim rc As Integer = 24
            Dim report As New System.Text.StringBuilder
            If f Is Nothing Then
                report.AppendLine(NotReadable(fileName))
            ElseIf DestinationFile <> "" Then
                Try
                    For Each line In File.ReadAllLines(pickFile)
                        Dim n As Integer
                        If Integer.TryParse(line.Split(CChar(vbTab))(0), n) AndAlso n >= 1 AndAlso n <= f.Records.Count AndAlso f.Records(n - 1).Type = "25" Then
                            Dim r As X9Record = f.Records(n - 1)
                            Dim digit As Integer = X9Check.CheckDigit(f.Text(r, 18, 8))
                            If digit >= 0 AndAlso f.Text(r, 26, 1) <> digit.ToString() Then
                                f.SetText(r, 26, digit.ToString())
                                report.AppendLine(String.Format("Record {0}: check digit set to {1}", n, digit))
                            End If
                        End If
                    Next
                    rc = Save(f, DestinationFile, f.CharType, f.ByteOrder, report)
                Catch ex As Exception
                    report.AppendLine(ex.Message)
                End Try
            End If
            WriteLog(Path.GetFileNameWithoutExtension(fileName), "MicrCorrection " + fileName + " " + pickFile, report.ToString(), rc, True)
            Return rc
        End Function

        ''' <summary>Reads a file and writes it to DestinationFile in the code page and byte order given; ucd sets the 01 standard level to "03".</summary>
        Private Function Convert(fileName As String, charType As X9CharType, byteOrder As X9ByteOrder, ucd As Boolean, ByRef irc As Integer, ByRef report As String) As Integer
            Dim f As X9File = X9File.Read(fileName)
            Dim sb As New System.Text.StringBuilder
            Dim rc As Integer = 24
            irc = 0
            If f Is Nothing Then
                sb.AppendLine(NotReadable(fileName))
            ElseIf DestinationFile = "" Then
                sb.AppendLine("No destination file.")
            Else
                If ucd And f.Records(0).Data.Length >= 4 Then f.SetText(f.Records(0), 2, "03")
                rc = Save(f, DestinationFile, charType, byteOrder, sb)
                If rc = 0 Then irc = f.Records.Count
            End If
            report = sb.ToString()
            Return rc
        End Function

        ''' <summary>Writes the records to destination; 24 when it cannot be written.</summary>
        Private Shared Function Save(f As X9File, destination As String, charType As X9CharType, byteOrder As X9ByteOrder, report As System.Text.StringBuilder) As Integer
            Try
                f.Write(destination, charType, byteOrder)
            Catch ex As Exception
                report.AppendLine("Cannot write " + destination + ": " + ex.Message)
                Return 24
            End Try
            report.AppendLine(String.Format("Wrote {0} records to {1}: {2} text, {3} lengths", f.Records.Count, destination, charType, byteOrder))
            Return 0
        End Function

        Private Shared Function NotReadable(fileName As String) As String
            Return "Cannot read " + fileName + " as an X9 file (missing, unreadable, bad record length or first record not 01)."
        End Function

        Private Sub MakeWorkingDirectory()
            If WorkingDirectory <> "" Then Directory.CreateDirectory(WorkingDirectory)
        End Sub

        ''' <summary>Writes (or appends) the call's log as name.log in WorkingDirectory, which X9Qualifier copies to its results.</summary>
        Private Sub WriteLog(name As String, title As String, report As String, rc As Integer, append As Boolean)
            Dim text As String = "[" + Now.ToString("yyyy-MM-dd HH:mm:ss") + "] " + title + vbCrLf + report + "Return code " & rc & vbCrLf
            Try
                MakeWorkingDirectory()
                Dim logFile As String = Path.Combine(If(WorkingDirectory, ""), name + ".log")
                If append Then
                    File.AppendAllText(logFile, text)
                Else
                    File.WriteAllText(logFile, text)
                End If
            Catch
            End Try
        End Sub

    End Class

End Namespace
