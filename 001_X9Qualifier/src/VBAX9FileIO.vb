Option Strict Off
Option Explicit On

''' <summary>
''' Holds the saved settings as text, one s_ field per key of the settings file, and loads them.
''' </summary>
Friend Class VBAX9FileIO
    ''' <summary>
    ''' Shared globals from the caller; F_LoadSettings sets g_defaultSettings here when the default
    ''' settings file is absent, so whoever holds the same object sees it.
    ''' </summary>
    Private VBG As vbax9globals

    'Settings file named by -i; empty for X9Qualifier.ini beside the program
    Public s_AlternateINI As String = ""

    'Saved settings with their built-in defaults, kept when no settings file is found
    Public s_FileName As String = ""
    Public s_AuxFileName As String = ""
    Public s_WorkingDirectory As String = "Working"
    Public s_ResultsDirectory As String = "Results"
    Public s_DestinationFile As String = ""
    Public s_DestinationConvertToUCD As String = ""
    Public s_SourceConvertToUCD As String = ""
    Public s_ReportFile As String = ""
    Public s_PickFile As String = ""
    Public s_ReturnCodeData As String = ""
    Public s_SourceRec61Version As String = "1"
    Public s_DestRec61Version As String = "1"
    Public s_SourceRec68Version As String = "1"
    Public s_DestRec68Version As String = "1"
    Public s_Encoding As String = "EBCDIC"
    Public s_ByteOrder As String = "Motorola"
    Public s_OpTypeEncoding As String = "EBCDIC"
    Public s_OpTypeByteOrder As String = "Motorola"
    Public s_TIFFByteOrder As String = "Intel"
    Public s_RepairMaxImageSize As String = "140000"
    Public s_RepairThreshold As String = "6"
    Public s_DimMinWidth As String = "4.2"
    Public s_DimMinHeight As String = "2.28"
    Public s_DimMaxWidth As String = "9.4"
    Public s_DimMaxHeight As String = "4.52"
    Public s_PCDimMinWidth As String = "4.2"
    Public s_PCDimMinHeight As String = "2.28"
    Public s_PCDimMaxWidth As String = "6.25"
    Public s_PCDimMaxHeight As String = "4.52"
    Public s_DimMaxHeightDelta As String = "0.6"
    Public s_DimMaxWidthDelta As String = "0.5"
    Public s_CompMinFrontSize As String = "414"
    Public s_CompMaxFrontSize As String = "140000"
    Public s_CompMinBackSize As String = "414"
    Public s_CompMaxBackSize As String = "100000"
    Public s_DarkMinFront As String = "2.1"
    Public s_DarkMaxFront As String = "39.0"
    Public s_DarkMinBack As String = "0.0"
    Public s_DarkMaxBack As String = "39.0"
    Public s_ConfMinAuxOnUs As String = "94.0"
    Public s_ConfMinRoute As String = "94.0"
    Public s_ConfMinOnUs As String = "94.0"
    Public s_ConfMinAmount As String = "0.0"
    Public s_MinMicrConfidence As String = "80.0"
    Public s_MinRCCThreshold As String = "100.0"
    Public s_FrontSkew As String = "10.0"
    Public s_BackSkew As String = "10.0"
    Public s_FTCUpperLeft As String = "1.0"
    Public s_FTCLowerLeft As String = "1.0"
    Public s_FTCUpperRight As String = "1.0"
    Public s_FTCLowerRight As String = "1.0"
    Public s_BTCUpperLeft As String = "1.0"
    Public s_BTCLowerLeft As String = "1.0"
    Public s_BTCUpperRight As String = "1.0"
    Public s_BTCLowerRight As String = "1.0"
    Public s_FrontSpotWidth As String = "3"
    Public s_FrontSpotHeight As String = "3"
    Public s_FrontSpotDensity As String = "100"
    Public s_BackSpotWidth As String = "3"
    Public s_BackSpotHeight As String = "3"
    Public s_BackSpotDensity As String = "100"
    Public s_DepositSlipAsPCSize As String = "No"
    Public s_TestAllItems As String = "No"
    Public s_TestMicrUpsideDown As String = "No"
    Public s_OpValidEOFB As String = "Yes"
    Public s_OpCompG4 As String = "Yes"
    Public s_OpCompSize As String = "Yes"
    Public s_OpDimensions As String = "Yes"
    Public s_OpDecompression As String = "Yes"
    Public s_OpDarkness As String = "Yes"
    Public s_OpSpotNoise As String = "Yes"
    Public s_OpImageSkew As String = "Yes"
    Public s_OpCorners As String = "Yes"
    Public s_OpMICRMismatch As String = "Yes"
    Public s_OpIRDMicrMismatch As String = "Yes"
    Public s_OpResolution As String = "Yes"
    Public s_OpBW As String = "Yes"
    Public s_OpMissingImage As String = "Yes"
    Public s_OpNotTIFF As String = "Yes"
    Public s_OpWrongDataType As String = "Yes"
    Public s_OpDataMismatch As String = "Yes"
    Public s_OpOrientation As String = "Yes"
    Public s_OpMultipleStrips As String = "Yes"
    Public s_OpX937Format As String = "Yes"
    Public s_OpRes200dpi As String = "Yes"
    Public s_OpFillOrder As String = "Yes"
    Public s_OpPhotoInterp As String = "Yes"
    Public s_OpEndianDir As String = "Yes"
    Public s_OpMissingTags As String = "Yes"
    Public s_OPTIFFOptions As String = "Yes"
    Public s_OpSubFile As String = "Yes"
    Public s_OpPrivateTags As String = "Yes"
    Public s_OpPrintReady As String = "Yes"
    Public s_OpBalance As String = "Yes"
    Public s_OpType As String = "Yes"
    Public s_OpBadChars As String = "Yes"
    Public s_CB_OpenAnalysis As String = "No"
    Public s_T_TIFFCorrectorSource As String = ""
    Public s_T_TIFFCorrectorDest As String = ""
    Public s_C_AnalyzerICLFormat As String = ""
    Public s_ConvertImages As String = "No"
    Public s_RepairImages As String = "No"
    Public s_TIFFCorrectSingleFile As String = "No"
    Public s_TIFFCorrectRepairImages As String = "No"
    Public s_ConvertNonABAtoCredit As String = "No"

    ''' <summary>
    ''' The globals object is kept, not copied, so changes made through VBG are seen by the other
    ''' holders of it.
    ''' </summary>
    Public Sub New(ByRef ax9globals As vbax9globals)
        VBG = ax9globals
    End Sub

    ''' <summary>
    ''' Reads the settings file named by s_AlternateINI, else X9Qualifier.ini beside the program.
    ''' Each Key=Value line sets the field s_Key; [section] lines, ; comments and unknown keys are
    ''' passed over. Without X9Qualifier.ini the built-in defaults stay and g_defaultSettings is
    ''' set to 1. It returns False when the file cannot be read.
    ''' </summary>
    Public Function F_LoadSettings() As Boolean
        ' An alternate file named by -i skips the existence check below: if it is missing,
        ' ReadAllLines fails and the function returns False instead of falling back to the
        ' defaults.
        Dim iniFile As String = s_AlternateINI
        Dim lines() As String
        Dim line As String
        Dim pos As Integer
        Dim field As System.Reflection.FieldInfo

        If iniFile = "" Then
            iniFile = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "X9Qualifier.ini")
            ' Only the default file may be absent: the defaults stay, g_defaultSettings records
            ' that, and the load still counts as a success.
            If Not System.IO.File.Exists(iniFile) Then
                VBG.g_defaultSettings = 1
                Return True
            End If
        End If

        ' Any read failure returns False before a field changes, so every setting keeps its
        ' built-in default.
        Try
            lines = System.IO.File.ReadAllLines(iniFile)
        Catch ex As Exception
            Return False
        End Try

        For Each line In lines
            line = line.Trim()
            ' The split is at the first '=', so a value may itself hold '='. pos < 1 skips lines
            ' with no '=' (-1) and lines that start with '=' (0).
            pos = line.IndexOf("=")
            ' A line starting with ';' is skipped even if it holds '=', e.g. ";
            ' WorkingDirectory=nowhere". Or does not short-circuit, but every operand is safe to
            ' evaluate.
            If line.StartsWith(";") Or line.StartsWith("[") Or pos < 1 Then
                Continue For
            End If
            ' The key is trimmed and matched without regard to case, e.g. "WorkingDirectory =
            ' /tmp/w" finds s_WorkingDirectory, and so does "workingdirectory=/tmp/w". A key with
            ' an inner space or no s_ field gives Nothing and is passed over.
            field = Me.GetType().GetField("s_" + line.Substring(0, pos).Trim(), System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.IgnoreCase)
            If field IsNot Nothing Then
                ' The value is trimmed, so " /tmp/w" is stored as "/tmp/w". If a key repeats, the
                ' later line wins, because lines are applied in file order.
                field.SetValue(Me, line.Substring(pos + 1).Trim())
            End If
        Next
        ' True even when no line matched a field.
        Return True
    End Function
End Class
