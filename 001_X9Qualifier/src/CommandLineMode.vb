' Runs the qualifier without a window. It reads the process arguments, loads the INI settings
' through the file-I/O helper, turns them into thresholds and option bit masks on the shared
' library object, then runs one named command and ends the process with Environment.Exit.
' F_RunCommandLineMode is the entry point. It must call FIO.F_LoadSettings and then
' F_TransferIniSettingsToCLM before anything reads the cl_ fields, because every threshold and
' flag below is parsed from those strings. When no command word is given it sets the GUI mode flag
' on the globals object and returns instead of exiting. The three Clean commands use cleanageddata
' to remove files and folders older than seven days, and the deletion count comes back as an exit
' code between 4001 and 4999.
Option Strict Off
Option Explicit On

Imports MelsaRia.X9Lib

''' <summary>
''' Holds the settings copied from the INI loader as public fields, so F_RunCommandLineMode can read
''' them after F_TransferIniSettingsToCLM has filled them. The three helper objects are supplied
''' once through the constructor and shared by all methods.
''' </summary>
Friend Class CommandLineMode
    'Set reference - X9Qualifier depends on all the VBAX9...vb classes for support
    Private x9qobj As IX9qLib
    ''' <summary>
    ''' Globals object that receives log lines through logMessage, the alternate INI path, the
    ''' working directory and the GUI mode flag that tells the caller to fall back to the window.
    ''' </summary>
    Private VBG As vbax9globals
    ''' <summary>
    ''' File-I/O helper that loads the INI file in F_LoadSettings and exposes each setting as an s_
    ''' string, which F_TransferIniSettingsToCLM copies into the cl_ fields.
    ''' </summary>
    Private FIO As VBAX9FileIO


    ''' <summary>
    ''' Check bits for the first option mask. Each is a distinct power of two, so adding the enabled
    ''' ones gives the same value as Or-ing them; for example TTP_RESOLUTION plus TTP_DIMENSION
    ''' gives &amp;H6. The sum is stored in x9qobj.ConvertOptions and passed to TestExchangeReadyEx.
    ''' </summary>
    Public Const TTP_COMPRESSION As Integer = &H1
    Public Const TTP_RESOLUTION As Integer = &H2
    Public Const TTP_DIMENSION As Integer = &H4
    Public Const TTP_IMAGEMISSING As Integer = &H8
    Public Const TTP_X937FORMAT As Integer = &H10
    Public Const TTP_DATATYPE As Integer = &H20
    Public Const TTP_MISSMATCH As Integer = &H40
    Public Const TTP_SUBFILE As Integer = &H80
    Public Const TTP_COMPRESSIONG4 As Integer = &H100
    Public Const TTP_MULTISTRIP As Integer = &H200
    Public Const TTP_RESOLUTION200 As Integer = &H400
    Public Const TTP_FILL As Integer = &H800
    Public Const TTP_ENDIAN As Integer = &H1000
    Public Const TTP_BW As Integer = &H4000
    Public Const TTP_TAGSMISSING As Integer = &H8000
    Public Const TTP_ORIENTATION As Integer = &H10000
    Public Const TTP_COMPRESSEDSIZE As Integer = &H20000
    Public Const TTP_TIFFOPTIONS As Integer = &H40000
    Public Const TTP_NOTTIFF As Integer = &H80000
    Public Const TTP_NOTEOFB As Integer = &H100000
    Public Const TTP_PHOTOINTERP As Integer = &H200000
    Public Const TTP_DECOMPRESSION As Integer = &H400000
    Public Const TTP_DECOMPSUCCESS As Integer = &H800000
    Public Const TTP_MICRMISMATCH As Integer = &H1000000
    Public Const TTP_PRINTREADYTEST As Integer = &H2000000
    Public Const TTP_EXCHANGENOTBALANCED As Integer = &H4000000
    Public Const TTP_DARKNESS As Integer = &H8000000
    Public Const TTP_FILETYPE As Integer = &H10000000
    Public Const TTP_PRIVATETAGS As Integer = &H20000000

    ''' <summary>
    ''' Bits for the second mask, ConvertOptionsV2. They reuse &amp;H100, &amp;H200 and &amp;H400
    ''' from the first set, which works only because the two masks are built and passed as separate
    ''' arguments. These must never be added into ConvertOptionsValue.
    ''' </summary>
    Public Const TTP_IQAIMAGESKEW As Integer = &H100
    Public Const TTP_IQASPOTNOISE As Integer = &H200
    Public Const TTP_IQATURNEDCORNERS As Integer = &H400

    'Default values for file names and paths
    Public cl_T_SourceDir As String
    ''' <summary>
    ''' Path and file-name defaults copied from the INI settings. cl_T_FileName becomes the source
    ''' file, and cl_T_SourceDir and cl_T_ResultsDir become the directories, whenever the command
    ''' line does not supply them.
    ''' </summary>
    Public cl_T_ResultsDir As String
    Public cl_T_FileName As String
    Public cl_T_AuxFileName As String
    Public cl_T_DestinationFileName As String
    Public cl_T_DestinationConvertToUCD As String
    Public cl_T_SourceConvertToUCD As String
    Public cl_T_ReportFileName As String
    Public cl_T_PickFileName As String
    Public cl_T_AnalysisFileName As String

    'Picklist Character & Byte Order
    Public cl_C_ByteOrder As String
    ''' <summary>
    ''' Held as text such as "Intel" or "Motorola" rather than as enums. F_RunCommandLineMode maps
    ''' them with exact string compares; for the op-type order, any other text becomes 0.
    ''' </summary>
    Public cl_C_OpTypeByteOrder As String
    Public cl_C_TIFFByteOrder As String

    'Convert Options
    Public cl_B_ConvertImages As Boolean

    'Set the item starting point
    Public cl_T_CashLetter As String
    ''' <summary>
    ''' Item starting-point and input data settings. Of these, F_RunCommandLineMode reads only
    ''' cl_T_SetInputData, which CorrectFile passes to ConvertFrom937Ex.
    ''' </summary>
    Public cl_T_Bundle As String
    Public cl_T_Item As String
    Public cl_T_Field As String
    Public cl_T_Occurrence As String
    Public cl_T_SetInputData As String
    Public cl_T_ReturnCodeData As String

    'Set the ConvertFileEx Options
    Public cl_T_DestinationRouting As String
    ''' <summary>
    ''' The record 61 and 68 version strings are parsed into the library's version properties, with
    ''' 1 as the fallback. cl_T_nUp becomes the nUp argument. cl_C_Encoding and cl_C_FederalFormat
    ''' are compared exactly with "EBCDIC" and "False".
    ''' </summary>
    Public cl_T_CreatorRouting As String
    Public cl_T_CreatorDate As String
    Public cl_T_FileSetIndex As String
    Public cl_T_Sequence As String
    Public cl_T_nUp As String
    Public cl_C_FederalFormat As String
    Public cl_C_Encoding As String
    Public cl_C_OpTypeEncoding As String
    Public cl_T_Record As String
    Public cl_T_SourceRec61Version As String
    Public cl_T_DestRec61Version As String
    Public cl_T_SourceRec68Version As String
    Public cl_T_DestRec68Version As String
    Public cl_T_AccountNumber As String
    Public cl_T_CashLetterID As String
    Public cl_B_ConvertNonABAtoCredit As Boolean
    Public cl_T_Cores As String

    'Set the Repair settings
    Public cl_B_RepairImages As Boolean
    ''' <summary>
    ''' cl_B_RepairImages goes straight to x9qobj.RepairImages. The size, threshold and bundle limit
    ''' strings are parsed as integers, with defaults of 140000, 6 and 5 when they do not parse.
    ''' </summary>
    Public cl_B_TIFFCorrectRepairImages As Boolean
    Public cl_B_TIFFCorrectSingleFile As Boolean
    Public cl_T_RepairMaxImageSize As String
    Public cl_T_RepairThreshold As String
    Public cl_T_BundleLimit As String


    'Set Quality Assurance Parameters
    Public cl_T_DimMinWidth As String
    ''' <summary>
    ''' QA limits are kept as text so a blank or malformed INI entry can be caught. Each one is
    ''' converted in F_RunCommandLineMode and, on FormatException, replaced by a fixed default
    ''' before it goes to the library's SetQA...Params calls.
    ''' </summary>
    Public cl_T_DimMaxWidth As String
    Public cl_T_DimMinHeight As String
    Public cl_T_DimMaxHeight As String
    Public cl_T_PCDimMinWidth As String
    Public cl_T_PCDimMaxWidth As String
    Public cl_T_PCDimMinHeight As String
    Public cl_T_PCDimMaxHeight As String
    Public cl_T_DimMaxHeightDelta As String
    Public cl_T_DimMaxWidthDelta As String
    Public cl_T_CompMinFrontSize As String
    Public cl_T_CompMaxFrontSize As String
    Public cl_T_CompMinBackSize As String
    Public cl_T_CompMaxBackSize As String
    Public cl_T_DarkMinFront As String
    Public cl_T_DarkMaxFront As String
    Public cl_T_DarkMinBack As String
    Public cl_T_DarkMaxBack As String
    Public cl_T_ConfMinAuxOnUs As String
    Public cl_T_ConfMinRoute As String
    Public cl_T_ConfMinOnUs As String
    Public cl_T_ConfMinAmount As String
    Public cl_T_MinMicrConfidence As String
    Public cl_T_MinRCCThreshold As String
    Public cl_T_nDepositSlipAsPCSize As String


    'QA Corners, Skew, Spot Noise
    Public cl_T_FrontSkew As String = ""
    Public cl_T_BackSkew As String = ""
    Public cl_T_FTCUpperLeft As String = ""
    Public cl_T_FTCLowerLeft As String = ""
    Public cl_T_FTCUpperRight As String = ""
    Public cl_T_FTCLowerRight As String = ""
    Public cl_T_BTCUpperLeft As String = ""
    Public cl_T_BTCLowerLeft As String = ""
    Public cl_T_BTCUpperRight As String = ""
    Public cl_T_BTCLowerRight As String = ""
    Public cl_T_FrontSpotWidth As String = ""
    Public cl_T_FrontSpotHeight As String = ""
    Public cl_T_FrontSpotDensity As String = ""
    Public cl_T_BackSpotWidth As String = ""
    Public cl_T_BackSpotHeight As String = ""
    Public cl_T_BackSpotDensity As String = ""
    ''' <summary>
    ''' Boolean form of the INI "Yes" flag. It is applied to x9qobj.DepositSlipAsPCSize after the
    ''' integer cl_T_nDepositSlipAsPCSize, so this field decides the final value.
    ''' </summary>
    Public cl_B_DepositSlipAsPCSize As Boolean = False

    'Quality Assurance options
    Public cl_B_TestAllItems As Boolean = False
    Public cl_B_TestMicrUpsideDown As Boolean = False
    ''' <summary>
    ''' Each check flag is True only when its INI value is "Yes". F_RunCommandLineMode adds the
    ''' matching TTP_ bit for each set flag, with two exceptions: cl_B_OpIRDMicrMismatch sets
    ''' EnableIRDMicrMatch, and cl_B_OpBadChars is only stored by this class.
    ''' </summary>
    Public cl_B_OpValidEOFB As Boolean
    Public cl_B_OpCompG4 As Boolean
    Public cl_B_OpCompSize As Boolean
    Public cl_B_OpDimensions As Boolean
    Public cl_B_OpDecompression As Boolean
    Public cl_B_OpDarkness As Boolean
    Public cl_B_OpSpotNoise As Boolean
    Public cl_B_OpImageSkew As Boolean
    Public cl_B_OpCorners As Boolean
    Public cl_B_OpMICRMismatch As Boolean
    Public cl_B_OpIRDMicrMismatch As Boolean
    Public cl_B_OpResolution As Boolean
    Public cl_B_OpBW As Boolean
    Public cl_B_OpMissingImage As Boolean
    Public cl_B_OpNotTIFF As Boolean
    Public cl_B_OpWrongDataType As Boolean
    Public cl_B_OpDataMismatch As Boolean
    Public cl_B_OpOrientation As Boolean
    Public cl_B_OpMultipleStrips As Boolean
    Public cl_B_OpX937Format As Boolean
    Public cl_B_OpRes200dpi As Boolean
    Public cl_B_OpFillOrder As Boolean
    Public cl_B_OpPhotoInterp As Boolean
    Public cl_B_OpEndianDir As Boolean
    Public cl_B_OpMissingTags As Boolean
    Public cl_B_OPTIFFOptions As Boolean
    Public cl_B_OpSubFile As Boolean
    Public cl_B_OpPrivateTags As Boolean
    Public cl_B_OpPrintReady As Boolean
    Public cl_B_OpBalance As Boolean
    Public cl_B_OpType As Boolean
    Public cl_B_OpBadChars As Boolean
    ''' <summary>
    ''' TIFF corrector paths and analyzer format copied from the INI loader. The TIFFCorrect
    ''' commands in this class use the command-line destination or the results directory instead of
    ''' these.
    ''' </summary>
    Public cl_T_TIFFCorrectorSource As String = ""
    Public cl_T_TIFFCorrectorDest As String = ""
    Public cl_C_AnalyzerICLFormat As String = ""

    'Local GUI elements needed for program operation
    Public cl_CB_OpenAnalysis As Boolean

    ''' <summary>
    ''' Only stores the three shared objects and loads no settings. The cl_ fields hold INI values
    ''' only after F_RunCommandLineMode has called the loader and F_TransferIniSettingsToCLM.
    ''' </summary>
    Public Sub New(ByRef x9qObject As IX9qLib, ByRef ax9globals As vbax9globals, ByRef vbax9fileIO As VBAX9FileIO)
        x9qobj = x9qObject
        VBG = ax9globals
        FIO = vbax9fileIO
    End Sub

    ''' <summary>
    ''' Entry point for command-line use, and the order of its steps matters. Arguments are scanned
    ''' first, so an -i alternate INI path is known before FIO.F_LoadSettings runs. The INI values
    ''' are then copied and parsed, the library object is configured, and only then is the command
    ''' dispatched. Every path ends in Environment.Exit except the one with no command word, which
    ''' sets VBG.g_GUIMode and returns.
    ''' </summary>
    Public Sub F_RunCommandLineMode()
        'Get command line arguments - Store in c[]
        Dim c As Array = System.Environment.GetCommandLineArgs()
        Dim mes As String = ""
        Dim argCmd As String = ""
        Dim argSource As String = ""
        Dim argDestination As String = ""
        Dim argResultsDirectory As String = ""
        Dim argSourceDir As String = ""
        Dim argPickFilePath As String = ""
        Dim argFileIn As String
        Dim argInputReportPath As String
        Dim argInputAnalysisPath As String
        Dim argDestPath As String
        Dim subdir As String
        Dim logfilenamesource As String
        Dim logfilenamedest As String
        Dim v930Qualifier As String = ""
        Dim c_param_length As Integer
        Dim argTestMicr As Integer = 0
        Dim argWorkingDirSet As Boolean = False
        Dim argResultsDirSet As Boolean = False
        Dim argD As Boolean = False
        Dim argAlternateINISet As Boolean = False
        Dim TestFileProblemCount As Integer
        Dim x As Integer
        Dim qp As String
        Dim returncode As Integer = 0
        Dim argVersionMajor As Integer
        Dim argVersionMinor As Integer
        Dim argCorrectorName As Integer
        Dim argExternalTestSet As Integer
        Dim irc As Integer
        Dim delcount As Integer

        'Quality Assurance settings
        Dim argDimMinWidth As Double
        Dim argDimMaxWidth As Double
        Dim argDimMinHeight As Double
        Dim argDimMaxHeight As Double
        Dim argDimMaxHeightDelta As Double
        Dim argDimMaxWidthDelta As Double
        Dim argCompMinFrontSize As Integer
        Dim argCompMaxFrontSize As Integer
        Dim argCompMinBackSize As Integer
        Dim argCompMaxBackSize As Integer
        Dim argDarkMinFront As Double
        Dim argDarkMaxFront As Double
        Dim argDarkMinBack As Double
        Dim argDarkMaxBack As Double
        Dim argConfMinAuxOnUs As Double
        Dim argConfMinRoute As Double
        Dim argConfMinOnUs As Double
        Dim argConfMinAmount As Double
        Dim argMinMicrConfidence As Double
        Dim argMinRCCThreshold As Double
        Dim argDepositSlipAsPCSize As Integer
        Dim argPCDimMinWidth As Double
        Dim argPCDimMaxWidth As Double
        Dim argPCDimMinHeight As Double
        Dim argPCDimMaxHeight As Double

        'Corners, Skewm and Spot Noise
        Dim argFrontSkew As Double
        Dim argBackSkew As Double
        Dim argFTCUpperLeft As Double
        Dim argFTCLowerLeft As Double
        Dim argFTCUpperRight As Double
        Dim argFTCLowerRight As Double
        Dim argBTCUpperLeft As Double
        Dim argBTCLowerLeft As Double
        Dim argBTCUpperRight As Double
        Dim argBTCLowerRight As Double
        Dim argFrontSpotWidth As Integer
        Dim argFrontSpotHeight As Integer
        Dim argFrontSpotDensity As Integer
        Dim argBackSpotWidth As Integer
        Dim argBackSpotHeight As Integer
        Dim argBackSpotDensity As Integer

        'x9qualifier CorrectFile sourcefilename destinationfilename reportfilename logfilename
        Try
            ' Upper bound of the argument loop. With no arguments it is 0 and the loop body never
            ' runs.
            c_param_length = c.GetLength(0) - 1
            For x = 1 To c_param_length
                qp = c.GetValue(x)
                'qp request proper paramerters controlling X9 qualificaiton
                If qp(0) = "-" Then
                    If qp(1) = "i" Then
                        If x + 1 <= c_param_length Then
                            ' Written to both the loader and the globals object, so F_LoadSettings
                            ' and later code read the same alternate file.
                            FIO.s_AlternateINI = c.GetValue(x + 1)
                            VBG.g_AlternateINI = FIO.s_AlternateINI
                            argAlternateINISet = True
                        End If
                    End If
                    If qp(1) = "w" Then
                        If x + 1 <= c_param_length Then
                            argSourceDir = c.GetValue(x + 1)
                            argWorkingDirSet = True
                        End If
                    End If
                    If qp(1) = "r" Then
                        If x + 1 <= c_param_length Then
                            argResultsDirectory = c.GetValue(x + 1)
                            argResultsDirSet = True
                        End If
                    End If
                    If qp(1) = "d" Then
                        ' -d takes no value. It makes the INI destination file the default when no
                        ' destination word was given.
                        argD = True
                    End If
                Else
                    ' Positional words are taken only while no switch has been seen, so the order
                    ' must be command, source, destination, then switches, and a fourth positional
                    ' word is dropped. Example: "TestFile a.x9 -r C:\out" gives argCmd TestFile,
                    ' argSource a.x9 and a results directory of C:\out.
                    If argAlternateINISet = False And argWorkingDirSet = False And argResultsDirSet = False And argD = False Then
                        If argCmd = "" Then
                            argCmd = qp
                        ElseIf argSource = "" Then
                            argSource = qp
                        ElseIf argDestination = "" Then
                            argDestination = qp
                        End If
                    End If
                End If
            Next

            'Set defaults from ini file
            Dim INIlog As Boolean
            ' Loads the INI, using the alternate file when -i was given. A False result stops the
            ' process with exit code 5000 before any cl_ field is used.
            INIlog = FIO.F_LoadSettings()
            If INIlog = False Then
                Environment.Exit(5000)
            Else
                ' Copies the loaded strings into the cl_ fields that every parse below reads.
                F_TransferIniSettingsToCLM()
            End If

            'Set places where default names are tied together
            If argSource = "" Then
                ' With no source word on the command line, the INI file name is used.
                argSource = cl_T_FileName
            End If
            ' The INI destination is used only when -d was given. Otherwise an empty destination
            ' stays empty, and the TIFF commands fall back to the results directory.
            If argD And argDestination = "" Then
                argDestination = cl_T_DestinationFileName
            End If
            'set the single file mode operations - if defaults have not been set
            If argResultsDirSet = False Then
                ' A -r or -w value overrides the INI directory and also becomes
                ' VBG.g_ax9workingDir. When both are given, -w is applied last and wins for
                ' g_ax9workingDir.
                argResultsDirectory = cl_T_ResultsDir
            ElseIf Not (argResultsDirectory = "") Then
                VBG.g_ax9workingDir = argResultsDirectory
            End If
            If argWorkingDirSet = False Then
                argSourceDir = cl_T_SourceDir
            ElseIf (Not argSourceDir = "") Then
                VBG.g_ax9workingDir = argSourceDir
            End If

            'Set x9lib versioning
            Try
                ' A non-numeric record version in the INI gives version 1. Only FormatException is
                ' handled here, so any other parse failure goes to the outer Catch and exit code
                ' 5000.
                x9qobj.VersionSourceRecord61 = Integer.Parse(cl_T_SourceRec61Version)
            Catch ex As System.FormatException
                x9qobj.VersionSourceRecord61 = 1
                'vb process exception above
            End Try
            Try
                x9qobj.VersionDestRecord61 = Integer.Parse(cl_T_DestRec61Version)
            Catch ex As System.FormatException
                x9qobj.VersionDestRecord61 = 1
            End Try
            Try
                x9qobj.VersionSourceRecord68 = Integer.Parse(cl_T_SourceRec68Version)
            Catch ex As System.FormatException
                x9qobj.VersionSourceRecord68 = 1
            End Try
            Try
                x9qobj.VersionDestRecord68 = Integer.Parse(cl_T_DestRec68Version)
            Catch ex As System.FormatException
                x9qobj.VersionDestRecord68 = 1
            End Try
            Try
                ' Provisional image size limit. It is assigned again further down with a 140000
                ' fallback, and that later value is the one the library keeps.
                x9qobj.MaxImageSize = Convert.ToInt32(cl_T_RepairMaxImageSize)
            Catch ex As System.FormatException
                x9qobj.MaxImageSize = 130000
                'vb process exception above
            End Try


            ' While we must set all the properties that are set at the call to x9objQA.init with QA properties,
            ' the QA object is initialized and returns before the 195 Value B is read from the file
            Try
                argDimMinWidth = Convert.ToDouble(cl_T_DimMinWidth)
            Catch ex As System.FormatException
                argDimMinWidth = 4.2
                'vb process exception above
            End Try
            Try
                argDimMaxWidth = Convert.ToDouble(cl_T_DimMaxWidth)
            Catch ex As System.FormatException
                argDimMaxWidth = 9.4
                'vb process exception above
            End Try
            Try
                argDimMinHeight = Convert.ToDouble(cl_T_DimMinHeight)
            Catch ex As System.FormatException
                argDimMinHeight = 2.28
                'vb process exception above
            End Try
            Try
                argDimMaxHeight = Convert.ToDouble(cl_T_DimMaxHeight)
            Catch ex As System.FormatException
                argDimMaxHeight = 4.52
                'vb process exception above
            End Try
            Try
                ' Separate PC-size dimension limits. Their default maximum width is narrower (6.25
                ' against 9.4), but the height defaults are the same.
                argPCDimMinWidth = Convert.ToDouble(cl_T_PCDimMinWidth)
            Catch ex As System.FormatException
                argPCDimMinWidth = 4.2
                'vb process exception above
            End Try
            Try
                argPCDimMaxWidth = Convert.ToDouble(cl_T_PCDimMaxWidth)
            Catch ex As System.FormatException
                argPCDimMaxWidth = 6.25
                'vb process exception above
            End Try
            Try
                argPCDimMinHeight = Convert.ToDouble(cl_T_PCDimMinHeight)
            Catch ex As System.FormatException
                argPCDimMinHeight = 2.28
                'vb process exception above
            End Try
            Try
                argPCDimMaxHeight = Convert.ToDouble(cl_T_PCDimMaxHeight)
            Catch ex As System.FormatException
                argPCDimMaxHeight = 4.52
                'vb process exception above
            End Try
            Try
                argDimMaxHeightDelta = Convert.ToDouble(cl_T_DimMaxHeightDelta)
            Catch ex As System.FormatException
                argDimMaxHeightDelta = 0.6
                'vb process exception above
            End Try
            Try
                argDimMaxWidthDelta = Convert.ToDouble(cl_T_DimMaxWidthDelta)
            Catch ex As System.FormatException
                argDimMaxWidthDelta = 0.5
                'vb process exception above
            End Try
            Try
                ' Compressed-size limits are whole numbers. A decimal string such as "414.5" also
                ' fails Convert.ToInt32 with FormatException and falls back to the default.
                argCompMinFrontSize = Convert.ToInt32(cl_T_CompMinFrontSize)
            Catch ex As System.FormatException
                argCompMinFrontSize = 414
                'vb process exception above
            End Try
            Try
                argCompMaxFrontSize = Convert.ToInt32(cl_T_CompMaxFrontSize)
            Catch ex As System.FormatException
                argCompMaxFrontSize = 140000
                'vb process exception above
            End Try
            Try
                argCompMinBackSize = Convert.ToInt32(cl_T_CompMinBackSize)
            Catch ex As System.FormatException
                argCompMinBackSize = 414
                'vb process exception above
            End Try
            Try
                argCompMaxBackSize = Convert.ToInt32(cl_T_CompMaxBackSize)
            Catch ex As System.FormatException
                argCompMaxBackSize = 100000
                'vb process exception above
            End Try
            Try
                ' Any non-zero value means True when applied below, so "1" and "2" both enable it.
                ' This integer is overridden later by cl_B_DepositSlipAsPCSize.
                argDepositSlipAsPCSize = Convert.ToInt32(cl_T_nDepositSlipAsPCSize)
            Catch ex As System.FormatException
                argDepositSlipAsPCSize = 0
                'vb process exception above
            End Try
            Try
                argDarkMinFront = Convert.ToDouble(cl_T_DarkMinFront)
            Catch ex As System.FormatException
                argDarkMinFront = 2.1
                'vb process exception above
            End Try
            Try
                argDarkMaxFront = Convert.ToDouble(cl_T_DarkMaxFront)
            Catch ex As System.FormatException
                argDarkMaxFront = 39.0
                'vb process exception above
            End Try
            Try
                argDarkMinBack = Convert.ToDouble(cl_T_DarkMinBack)
            Catch ex As System.FormatException
                argDarkMinBack = 0.0
                'vb process exception above
            End Try
            Try
                argDarkMaxBack = Convert.ToDouble(cl_T_DarkMaxBack)
            Catch ex As System.FormatException
                argDarkMaxBack = 39.0
                'vb process exception above
            End Try
            Try
                argConfMinAuxOnUs = Convert.ToDouble(cl_T_ConfMinAuxOnUs)
            Catch ex As System.FormatException
                argConfMinAuxOnUs = 94.0
                'vb process exception above
            End Try
            Try
                argConfMinRoute = Convert.ToDouble(cl_T_ConfMinRoute)
            Catch ex As System.FormatException
                argConfMinRoute = 94.0
                'vb process exception above
            End Try
            Try
                argConfMinOnUs = Convert.ToDouble(cl_T_ConfMinOnUs)
            Catch ex As System.FormatException
                argConfMinOnUs = 94.0
                'vb process exception above
            End Try
            Try
                argConfMinAmount = Convert.ToDouble(cl_T_ConfMinAmount)
            Catch ex As System.FormatException
                argConfMinAmount = 0.0
                'vb process exception above
            End Try
            Try
                argMinMicrConfidence = Convert.ToDouble(cl_T_MinMicrConfidence)
            Catch ex As System.FormatException
                argMinMicrConfidence = 80.0
                'vb process exception above
            End Try
            Try
                ' Used together with argMinMicrConfidence after the masks are built: a confidence
                ' of 0 with a threshold above 50 turns off IRD MICR matching.
                argMinRCCThreshold = Convert.ToDouble(cl_T_MinRCCThreshold)
            Catch ex As System.FormatException
                argMinRCCThreshold = 100.0
                'vb process exception above
            End Try

            'Corners, Skew, Spot Noise
            Try
                ' Skew and corner limits are doubles, while spot sizes and density are integers.
                ' With empty entries, the front and back sides get identical defaults.
                argFrontSkew = Convert.ToDouble(cl_T_FrontSkew)
            Catch ex As System.FormatException
                argFrontSkew = 10.0
                'vb process exception above
            End Try
            Try
                argBackSkew = Convert.ToDouble(cl_T_BackSkew)
            Catch ex As System.FormatException
                argBackSkew = 10.0
                'vb process exception above
            End Try
            Try
                argFTCUpperLeft = Convert.ToDouble(cl_T_FTCUpperLeft)
            Catch ex As System.FormatException
                argFTCUpperLeft = 1.0
                'vb process exception above
            End Try
            Try
                argFTCLowerLeft = Convert.ToDouble(cl_T_FTCLowerLeft)
            Catch ex As System.FormatException
                argFTCLowerLeft = 1.0
                'vb process exception above
            End Try
            Try
                argFTCUpperRight = Convert.ToDouble(cl_T_FTCUpperRight)
            Catch ex As System.FormatException
                argFTCUpperRight = 1.0
                'vb process exception above
            End Try
            Try
                argFTCLowerRight = Convert.ToDouble(cl_T_FTCLowerRight)
            Catch ex As System.FormatException
                argFTCLowerRight = 1.0
                'vb process exception above
            End Try
            Try
                argBTCUpperLeft = Convert.ToDouble(cl_T_BTCUpperLeft)
            Catch ex As System.FormatException
                argBTCUpperLeft = 1.0
                'vb process exception above
            End Try
            Try
                argBTCLowerLeft = Convert.ToDouble(cl_T_BTCLowerLeft)
            Catch ex As System.FormatException
                argBTCLowerLeft = 1.0
                'vb process exception above
            End Try
            Try
                argBTCUpperRight = Convert.ToDouble(cl_T_BTCUpperRight)
            Catch ex As System.FormatException
                argBTCUpperRight = 1.0
                'vb process exception above
            End Try
            Try
                argBTCLowerRight = Convert.ToDouble(cl_T_BTCLowerRight)
            Catch ex As System.FormatException
                argBTCLowerRight = 1.0
                'vb process exception above
            End Try
            Try
                argFrontSpotWidth = Convert.ToInt32(cl_T_FrontSpotWidth)
            Catch ex As System.FormatException
                argFrontSpotWidth = 3
                'vb process exception above
            End Try
            Try
                argFrontSpotHeight = Convert.ToInt32(cl_T_FrontSpotHeight)
            Catch ex As System.FormatException
                argFrontSpotHeight = 3
                'vb process exception above
            End Try
            Try
                argFrontSpotDensity = Convert.ToInt32(cl_T_FrontSpotDensity)
            Catch ex As System.FormatException
                argFrontSpotDensity = 100
                'vb process exception above
            End Try
            Try
                argBackSpotWidth = Convert.ToInt32(cl_T_BackSpotWidth)
            Catch ex As System.FormatException
                argBackSpotWidth = 3
                'vb process exception above
            End Try
            Try
                argBackSpotHeight = Convert.ToInt32(cl_T_BackSpotHeight)
            Catch ex As System.FormatException
                argBackSpotHeight = 3
                'vb process exception above
            End Try
            Try
                argBackSpotDensity = Convert.ToInt32(cl_T_BackSpotDensity)
            Catch ex As System.FormatException
                argBackSpotDensity = 100
                'vb process exception above
            End Try

            'Set the QA values stored from alternative INI files - only the IW5 IW6 options are being supported.
            x9qobj.SetQACompressionSizeParams(argCompMinFrontSize, argCompMaxFrontSize, argCompMinBackSize, argCompMaxBackSize)
            ' Applied before any command runs, so each library call below sees these limits. The
            ' argument order differs between calls: SetQADimensionParams takes min width, min
            ' height, max width and max height, then the height delta and the width delta.
            x9qobj.SetQAConfidenceParams(argConfMinAuxOnUs, argConfMinRoute, argConfMinOnUs, argConfMinAmount)
            x9qobj.SetQADarknessParams(argDarkMinFront, argDarkMaxFront, argDarkMinBack, argDarkMaxBack)
            x9qobj.SetQADimensionParams(argDimMinWidth, argDimMinHeight, argDimMaxWidth, argDimMaxHeight, argDimMaxHeightDelta, argDimMaxWidthDelta)
            x9qobj.SetQAPCDimensionParams(argPCDimMinWidth, argPCDimMinHeight, argPCDimMaxWidth, argPCDimMaxHeight)
            x9qobj.MinMicrConfidence = argMinMicrConfidence
            ' Set from the integer now and again from cl_B_DepositSlipAsPCSize later; the later
            ' assignment is the one in effect.
            x9qobj.DepositSlipAsPCSize = argDepositSlipAsPCSize <> 0
            x9qobj.SetQACornerParams(argFTCUpperLeft, argFTCLowerLeft, argFTCUpperRight, argFTCLowerRight, argBTCUpperLeft, argBTCLowerLeft, argBTCUpperRight, argBTCLowerRight)
            x9qobj.SetQASkewParams(argFrontSkew, argBackSkew)
            x9qobj.SetQASpotParams(argFrontSpotWidth, argFrontSpotHeight, argFrontSpotDensity, argBackSpotWidth, argBackSpotHeight, argBackSpotDensity)

            'Use the working dir first, then the results dir as defaults
            If argResultsDirectory.Length = 0 Then
                ' Runs only when neither -r nor the INI gave a results directory. Results then go
                ' next to the source file, and if no working directory was set either, work files
                ' go in an Images subfolder there. Example: source C:\in\a.x9 gives results C:\in
                ' and working directory C:\in\Images.
                If argSourceDir.Length = 0 Then
                    argSourceDir = System.IO.Path.GetDirectoryName(argSource) + "\Images"
                End If
                argResultsDirectory = System.IO.Path.GetDirectoryName(argSource)
            End If
            'Perform the working directory tasks
            x9qobj.WorkingDirectory = argSourceDir
            'Create the destination file path
            x9qobj.DestinationFile = argDestination
            'Set picklist and report files
            'Now make sure the picklist is saved
            argFileIn = System.IO.Path.GetFileName(argSource)
            ' Pick, report and analysis files are named after the full source file name plus a
            ' suffix, inside the working directory. Example: C:\in\Images\a.x9.lst, a.x9.xml and
            ' a.x9.ana.
            argPickFilePath = argSourceDir + "\" + argFileIn + ".lst"
            x9qobj.PickFile = argPickFilePath

            argInputReportPath = argSourceDir + "\" + argFileIn + ".xml"
            x9qobj.ReportFile = argInputReportPath

            argInputAnalysisPath = argSourceDir + "\" + argFileIn + ".ana"
            x9qobj.AnalysisFile = argInputAnalysisPath
            x9qobj.AuxillaryFile = ""

            'This should be added newly computed releases to all the logfiles - so that errors are not erroneously reported.
            Dim datestr, timestr As String
            Dim messagestr As String
            Dim logmes As String
            Dim logdate As Date
            Dim logtime As Date
            Dim loopCount As Integer
            ' Logs a timestamped copy of the whole command line before dispatch, so every run,
            ' including a GUI fallback, leaves one entry. The entry is the bracketed short date
            ' and long time followed by each argument, separated by spaces.
            logdate = Today()
            logtime = TimeOfDay()
            datestr = logdate.ToShortDateString()
            timestr = logtime.ToLongTimeString()
            messagestr = "[" + datestr + " " + timestr + "]" + "  "
            For loopCount = 1 To c_param_length
                messagestr = messagestr + " " + c.GetValue(loopCount)
            Next

            VBG.logMessage(messagestr)

            ' No command word means the program was started to open the window. A -w directory is
            ' handed to the loader's working directory, g_GUIMode is set to 1, and the method
            ' returns without Environment.Exit, leaving the caller to continue.
            If argCmd = "" Then
                logmes = "No command line function detected - transferring to GUI operation."
                VBG.logMessage(logmes)
                If argWorkingDirSet Then
                    If argSourceDir <> "" Then
                        cl_T_SourceDir = argSourceDir
                        FIO.s_WorkingDirectory = argSourceDir
                    End If
                End If
                VBG.g_GUIMode = 1
                Exit Sub
            End If

            ' Checked only after the GUI test, so a non-zero g_defaultSettings blocks command runs
            ' with exit code 5000 but still lets the window open.
            If VBG.g_defaultSettings > 0 Then
                Environment.Exit(5000)
            End If

            ' The various options can come from the Command Line in C#, Java, PERL, Python, etc
            ' Alternatively they can come from an INI file can come from the Windows Registry, or Config files
            'From the Registry, or VBG, or OperationsTab Boxes in  VB.NET
            'The result is broken down in:Encoding, Byte Order, File Format, Convert Images to CCITT4G

            'Initialize variables -

            Dim EncodeVal As Integer
            Dim ByteOrderVal As Integer
            Dim RecordTypeVal As Integer

            Dim argVersion As String = ""
            Dim argDestination2 As String = ""
            Dim bytOrder As Integer
            Dim dataTypeinOpFile As Integer
            Dim encodeTypeinOpFile As Integer
            Dim useIntelA As Boolean

            'Set Encoding Value from Arg settings
            If cl_C_Encoding = "EBCDIC" Then
                ' Only the exact text "EBCDIC" selects EBCDIC; anything else, including an empty
                ' value, gives ASCII. The byte order below works the same way, with Motorola as
                ' the fallback.
                EncodeVal = X9CharType.EBCDIC
            Else
                EncodeVal = X9CharType.ASCII
            End If

            'Set Byteorder Val from Arg Settings
            If cl_C_ByteOrder = "Intel" Then
                ByteOrderVal = X9ByteOrder.Intel
            Else
                ByteOrderVal = X9ByteOrder.Motorola
            End If


            'Set OpTypeEncoding from Arg settings
            If cl_C_OpTypeEncoding = "EBCDIC" Then
                ' Unlike the main encoding, the op-file encoding and byte order have a third
                ' state. Any text other than the two names gives 0, and SetQATypeParams receives
                ' that 0.
                encodeTypeinOpFile = X9CharType.EBCDIC
            ElseIf cl_C_OpTypeEncoding = "ASCII" Then
                encodeTypeinOpFile = X9CharType.ASCII
            Else
                encodeTypeinOpFile = 0
            End If

            'Set OpTypeByteOrder from Arg settings
            If cl_C_OpTypeByteOrder = "Intel" Then
                bytOrder = X9ByteOrder.Intel
            ElseIf cl_C_OpTypeByteOrder = "Motorola" Then
                bytOrder = X9ByteOrder.Motorola
            Else
                bytOrder = 0
            End If

            'Set the OpFiletype options
            x9qobj.SetQATypeParams(bytOrder, encodeTypeinOpFile)

            'Set UseIntelA from Arg Settings
            If cl_C_TIFFByteOrder = "Intel" Then
                ' useIntelA is passed only to ConvertFrom937Ex. It is True just for the text
                ' "Intel".
                useIntelA = True
            Else
                useIntelA = False
            End If

            'Set Data Type from Arg Settings
            If cl_C_FederalFormat = "False" Then
                ' Only the exact text "False" clears FederalFormat; an empty or any other value
                ' sets it.
                dataTypeinOpFile = 0
            Else
                dataTypeinOpFile = 1
            End If
            x9qobj.FederalFormat = dataTypeinOpFile <> 0

            'Set Record Type from Arg Settings
            If cl_B_ConvertImages = True Then
                ' RecordTypeVal mirrors cl_B_ConvertImages as 1 or 0 and is passed only to
                ' ConvertFrom937Ex.
                RecordTypeVal = 1
            Else
                RecordTypeVal = 0
            End If

            'Set Repair Options
            If cl_B_RepairImages = True Then
                x9qobj.RepairImages = True
            Else
                x9qobj.RepairImages = False
            End If


            'Set nUp - defaults
            Dim nUp As Integer
            Dim maxImageVal As Integer
            Dim repairThreshold As Integer
            Dim bundleLimit As Integer
            Try
                ' A non-numeric nUp leaves nUp at 0, because the empty Catch assigns nothing. nUp
                ' is passed to both ConvertFrom937Ex and TestExchangeReadyEx.
                nUp = Convert.ToInt32(cl_T_nUp)
            Catch
                'VB nUp was not supplied Integer value
            End Try

            'Set MaxImageSize
            Try
                ' Replaces the MaxImageSize set earlier. Its fallback is 140000, not the 130000
                ' used above, so a bad INI value ends up as 140000.
                maxImageVal = Convert.ToInt32(cl_T_RepairMaxImageSize)
            Catch
                maxImageVal = 140000
                '"Value was not supplied Integer 140000 default
            End Try
            x9qobj.MaxImageSize = maxImageVal

            'Set Repair Threshold
            Try
                repairThreshold = Convert.ToInt32(cl_T_RepairThreshold)
            Catch
                repairThreshold = 6
                '"Value was not supplied Integer 6 default
            End Try
            x9qobj.RepairThreshold = repairThreshold

            'Set bundleLimit
            Try
                ' These bare Catch blocks catch every exception, unlike the FormatException-only
                ' handlers above. So a Nothing bundle limit, which makes Integer.Parse throw
                ' ArgumentNullException, still falls back to 5, whereas Convert.ToInt32 returns 0
                ' for Nothing without throwing.
                bundleLimit = Integer.Parse(cl_T_BundleLimit)
            Catch
                bundleLimit = 5
                '"Value was not supplied Integer 5 default
            End Try
            x9qobj.MaxBundleItems = bundleLimit


            'Set DepositSlipAsPCSize
            If cl_B_DepositSlipAsPCSize = True Then
                x9qobj.DepositSlipAsPCSize = True
            Else
                x9qobj.DepositSlipAsPCSize = False
            End If

            'Set enable all items
            If cl_B_TestAllItems = True Then
                ' Library switches copied directly from the Yes/No settings, with no further
                ' conversion.
                x9qobj.EnableTestAllItems = True
            Else
                x9qobj.EnableTestAllItems = False
            End If

            'Set Test MICR Top Down or up-side down
            If cl_B_TestMicrUpsideDown = True Then
                x9qobj.EnableTestMicrUpsideDown = True
            Else
                x9qobj.EnableTestMicrUpsideDown = False
            End If

            'Set x9qobj.ConvertOptions = ConvertOptionsValue, used in later function calls
            'Build the options here with binary 'bitwise' OR settings
            Dim ConvertOptionsValue As Integer = 0
            ' Two masks are built from the op flags: ConvertOptionsValue for the first set of
            ' checks, and ConvertOptionsV2 for skew, spot noise and corners. Each flag adds its
            ' bit at most once, so += acts as Or; for example, dimensions and resolution alone
            ' give &H4 + &H2 = &H6.
            Dim ConvertOptionsV2 As Integer = 0

            'The program supports 16k max image size for 400dpi color images, but only <= 140,000 compressed file size for legal operation.

            'If compressed size = 140,000 bytes, at 5:1 compress 700k bytes; at 20:1 compressed 2.8 MB... (gray/color image massively larger)

            If cl_B_OpValidEOFB Then
                ConvertOptionsValue += TTP_NOTEOFB
            End If

            If cl_B_OpCompG4 Then
                ConvertOptionsValue += TTP_COMPRESSIONG4
            End If

            If cl_B_OpCompSize Then
                ConvertOptionsValue += TTP_COMPRESSEDSIZE
            End If

            If cl_B_OpDimensions Then
                ConvertOptionsValue += TTP_DIMENSION  '&H4
            End If

            If cl_B_OpDecompression Then
                ConvertOptionsValue += TTP_DECOMPRESSION
            End If

            If cl_B_OpDarkness Then
                ConvertOptionsValue += TTP_DARKNESS
            End If

            If cl_B_OpMICRMismatch Then
                ConvertOptionsValue += TTP_MICRMISMATCH
            End If

            If cl_B_OpIRDMicrMismatch Then
                ' IRD MICR matching is a property switch rather than a bit, and the threshold
                ' check after the masks can turn it off again.
                x9qobj.EnableIRDMicrMatch = True
            Else
                x9qobj.EnableIRDMicrMatch = False
            End If

            If cl_B_OpResolution Then
                ConvertOptionsValue += TTP_RESOLUTION  '&H2,
            End If

            If cl_B_OpBW Then
                ConvertOptionsValue += TTP_BW
            End If

            If cl_B_OpMissingImage Then
                ConvertOptionsValue += TTP_IMAGEMISSING  '&H8
            End If

            If cl_B_OpNotTIFF Then
                ConvertOptionsValue += TTP_NOTTIFF
            End If

            If cl_B_OpWrongDataType Then
                ConvertOptionsValue += TTP_DATATYPE
            End If

            If cl_B_OpDataMismatch Then
                ConvertOptionsValue += TTP_MISSMATCH
            End If

            If cl_B_OpOrientation Then
                ConvertOptionsValue += TTP_ORIENTATION
            End If

            If cl_B_OpMultipleStrips Then
                ConvertOptionsValue += TTP_MULTISTRIP
            End If

            If cl_B_OpX937Format Then
                ConvertOptionsValue += TTP_X937FORMAT
            End If

            If cl_B_OpRes200dpi Then
                ConvertOptionsValue += TTP_RESOLUTION200
            End If

            If cl_B_OpFillOrder Then
                ConvertOptionsValue += TTP_FILL
            End If

            If cl_B_OpPhotoInterp Then
                ConvertOptionsValue += TTP_PHOTOINTERP
            End If

            If cl_B_OpEndianDir Then
                ConvertOptionsValue += TTP_ENDIAN
            End If

            If cl_B_OpMissingTags Then
                ConvertOptionsValue += TTP_TAGSMISSING
            End If

            If cl_B_OPTIFFOptions Then
                ConvertOptionsValue += TTP_TIFFOPTIONS
            End If

            If cl_B_OpSubFile Then
                ConvertOptionsValue += TTP_SUBFILE
            End If

            If cl_B_OpPrivateTags Then
                ConvertOptionsValue += TTP_PRIVATETAGS
            End If

            If cl_B_OpPrintReady Then
                ConvertOptionsValue += TTP_PRINTREADYTEST
            End If

            If cl_B_OpBalance Then
                ConvertOptionsValue += TTP_EXCHANGENOTBALANCED
            End If

            If cl_B_OpType Then
                ConvertOptionsValue += TTP_FILETYPE
            End If

            'V2 Settings

            If cl_B_OpSpotNoise Then
                ConvertOptionsV2 += TTP_IQASPOTNOISE
            End If

            If cl_B_OpImageSkew Then
                ConvertOptionsV2 += TTP_IQAIMAGESKEW
            End If

            If cl_B_OpCorners Then
                ConvertOptionsV2 += TTP_IQATURNEDCORNERS
            End If

            ' Only the first mask is stored on the library. ConvertOptionsV2 reaches the library
            ' only as an argument to TestExchangeReadyEx.
            x9qobj.ConvertOptions = ConvertOptionsValue

            'Fix 3.7.2 Imported MICR Quality Assurance, if the default settings have been loaded to, The quality settings have been downloaded into
            'the non-password protected .ini file.
            If (argMinMicrConfidence = 0 And argMinRCCThreshold > 50) Then
                ' Runs after EnableIRDMicrMatch was set from the INI, so this override wins. With
                ' a MICR confidence of 0 and an RCC threshold of, say, 100, IRD matching is turned
                ' off and 100 becomes NotOriginallyPaperThreshold. A threshold of 50 or less
                ' leaves both settings untouched.
                x9qobj.EnableIRDMicrMatch = False
                x9qobj.NotOriginallyPaperThreshold = argMinRCCThreshold
            End If

            ' Inner handler for the dispatch only. A thrown exception shows a message box and
            ' yields 5000, then still reaches the exit-code formatting below. mes starts as a
            ' success text, which commands that set no message of their own keep.
            Try
                mes = "Completed successfully."
                ' Commands signal a detailed failure by negating a positive library code. The
                ' block after the Select flips it back, so a negative value means the report
                ' already written into mes is kept.
                Select Case argCmd
                    Case "CorrectFile" 'Command Line call with options
                        'Create our derived data structures - the derived values in the keypair varialbe are returned
                        'Consider also when copy has been made, clear old versions of results directory
                        'how many days should old versions remain.
                        returncode = x9qobj.ConvertFrom937Ex(argSource,
                                        EncodeVal, ByteOrderVal, useIntelA, RecordTypeVal, irc,
                                        cl_T_SetInputData, v930Qualifier, nUp)

                        ' v930Qualifier is filled by the library and appended to the Pass or Fail
                        ' text. The failure code is negated so the final block keeps this report
                        ' instead of replacing it.
                        If returncode = 0 Then
                            mes = "Pass - " + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                        Else
                            mes = String.Format("Fail - Returned with error = {0}", returncode)
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        End If
                        'CorrectFile command line code
                        logfilenamesource = argSourceDir + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        subdir = argResultsDirectory
                        argDestPath = subdir
                        logfilenamedest = argDestPath + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        Try
                            System.IO.File.Copy(logfilenamesource, logfilenamedest, True)
                        Catch lf As Exception
                            logmes = "There was a problem copying the log file to the results directory " + vbCrLf
                            VBG.logMessage(logmes)
                            logmes = "Source: " + logfilenamesource + " Destination: " + logfilenamedest + vbCrLf
                            VBG.logMessage(logmes)
                        End Try

                    Case "CorrectBadCharacters"
                        ' Keeps the DestinationFile set earlier from the command line, unlike
                        ' TestBadCharacters, which clears it first.
                        returncode = x9qobj.BadCharCorrection(argSource)
                        If returncode = 0 Then
                            mes = "Pass - " + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                        Else
                            mes = String.Format("Fail - Returned with error = {0}", returncode)
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        End If


                    Case "TIFFCorrect"
                        ' An empty or "*" destination writes the corrected file under the same
                        ' name into the results directory, e.g. C:\out\a.tif for source
                        ' C:\in\a.tif. The third library argument is always 1 here.
                        If argDestination = "" Or argDestination = "*" Then
                            argDestination2 = argResultsDirectory + "\" + System.IO.Path.GetFileName(argSource)
                        Else
                            argDestination2 = argDestination
                        End If
                        returncode = x9qobj.TIFFCorrect(argSource, argDestination2, 1)
                        If returncode = 0 Then
                            mes = "Pass - " + argCmd + vbCrLf
                        Else
                            mes = String.Format("Fail - Returned with error = {0}", returncode)
                            mes = mes + argCmd + vbCrLf
                            returncode = -returncode
                        End If

                    Case "TIFFImageCorrect"
                        If argDestination = "" Or argDestination = "*" Then
                            argDestination2 = argResultsDirectory + "\" + System.IO.Path.GetFileName(argSource)
                        Else
                            argDestination2 = argDestination
                        End If
                        ' Same destination rule as TIFFCorrect, applied to the image-level
                        ' correction call.
                        returncode = x9qobj.TIFFImageCorrect(argSource, argDestination2, 1)
                        If returncode = 0 Then
                            mes = "Pass - " + argCmd + vbCrLf
                            mes = mes + v930Qualifier
                        Else
                            mes = String.Format("Fail - Returned with error = {0}", returncode)
                            mes = mes + argCmd + vbCrLf
                            returncode = -returncode
                        End If
                    Case "ConvertToUCD"  ' Need to create a 930 return code pattern
                        ' Only the source path is passed; DestinationFile still holds
                        ' argDestination from setup. Pass or fail, the log copy below runs
                        ' afterwards.
                        returncode = x9qobj.ConvertToUCD(argSource)
                        If returncode = 0 Then
                            mes = "Pass - " + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                        Else
                            mes = String.Format("Fail - Returned with error = {0}", returncode)
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            'the file processing command runs until after the first UCD bundle is processed.
                            'MUST NOT THROW AWAY THE REPORTING FILE
                            returncode = -returncode
                        End If
                        logfilenamesource = argSourceDir + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        argDestPath = argResultsDirectory
                        logfilenamedest = argDestPath + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        Try
                            System.IO.File.Copy(logfilenamesource, logfilenamedest, True)
                        Catch lf As Exception
                            logmes = "There was a problem copying the log file to the results directory " + vbCrLf
                            VBG.logMessage(logmes)
                            logmes = "Source: " + logfilenamesource + " Destination: " + logfilenamedest + vbCrLf
                            VBG.logMessage(logmes)
                        End Try
                    Case "GetVersion"
                        ' Ignores the source file. On success mes becomes the version text; a
                        ' non-zero code is turned into "Returned with error" by the final block.
                        returncode = x9qobj.GetVersion(argVersion, argVersionMajor, argVersionMinor, argCorrectorName, argExternalTestSet)
                        If returncode = 0 Then
                            mes = argVersion
                        End If

                    Case "TestFile"  'this q on X9 files not ECCF 'Cash Letter file'
                        ' Runs the exchange-readiness test with both masks and with argTestMicr,
                        ' which stays 0 in this method. TestFileProblemCount receives the number
                        ' of problems the library counted.
                        returncode = x9qobj.TestExchangeReadyEx(argSource, argTestMicr, ConvertOptionsValue, ConvertOptionsV2, TestFileProblemCount, v930Qualifier, nUp)
                        If returncode = 0 Then
                            mes = "Pass - " + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                        ElseIf returncode = 132 Or returncode = 138 Or returncode = 150 Or returncode = 151 Then
                            If TestFileProblemCount > 0 Then
                                mes = Format(returncode, "g")
                                logmes = "Fail - Returned with error = " + mes + " and Problem Count = "
                                mes = Format(TestFileProblemCount, "g")
                                logmes = logmes + mes
                            Else
                                logmes = "Pass - "
                                returncode = 0
                            End If
                            mes = logmes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            If returncode > 0 Then
                                returncode = -returncode
                            End If
                        ElseIf returncode = 152 Then
                            ' 152 is reported as an unbalanced file only when the balance check
                            ' bit was requested and no problems were counted. The count is then
                            ' forced to 1 so the message shows one problem. Every path in this
                            ' branch ends negated, so the exit code is 152 either way.
                            If (ConvertOptionsValue And TTP_EXCHANGENOTBALANCED) > 0 Then
                                If TestFileProblemCount = 0 Then
                                    TestFileProblemCount = 1
                                    mes = "Fail - file is not balanced."
                                    mes = mes + Format(TestFileProblemCount, "g")
                                    mes = mes + argCmd + " Report" + vbCrLf
                                    mes = mes + v930Qualifier
                                    returncode = -returncode
                                Else
                                    mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                                    mes = mes + Format(TestFileProblemCount, "g")
                                    mes = mes + argCmd + " Report" + vbCrLf
                                    mes = mes + v930Qualifier
                                    returncode = -returncode
                                End If
                            Else
                                mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                                mes = mes + Format(TestFileProblemCount, "g")
                                mes = mes + argCmd + " Report" + vbCrLf
                                mes = mes + v930Qualifier
                                returncode = -returncode
                            End If
                        ElseIf returncode = 161 Then
                            ' 161 gets the same handling as 152, keyed on the file-type bit
                            ' instead of the balance bit.
                            If (ConvertOptionsValue And TTP_FILETYPE) > 0 Then
                                If TestFileProblemCount = 0 Then
                                    TestFileProblemCount = 1
                                    mes = "Fail - File is wrong type."
                                    mes = mes + Format(TestFileProblemCount, "g")
                                    mes = mes + argCmd + " Report" + vbCrLf
                                    mes = mes + v930Qualifier
                                    returncode = -returncode
                                Else
                                    mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                                    mes = mes + Format(TestFileProblemCount, "g")
                                    mes = mes + argCmd + " Report" + vbCrLf
                                    mes = mes + v930Qualifier
                                    returncode = -returncode
                                End If
                            Else
                                mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                                mes = mes + Format(TestFileProblemCount, "g")
                                mes = mes + argCmd + " Report" + vbCrLf
                                mes = mes + v930Qualifier
                                returncode = -returncode
                            End If
                        ElseIf returncode = 156 Then
                            ' 156 and 24 have their own texts but exit with their own code like
                            ' any other failure. Every remaining non-zero code uses the generic
                            ' text with the problem count.
                            mes = String.Format("Fail - Null or bad characters detected - Error = {0}", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        ElseIf returncode = 24 Then
                            mes = String.Format("Fail - I/O or file format error = {0}", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        Else
                            mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        End If

                        'TestFile command line code
                        logfilenamesource = argSourceDir + "\" + System.IO.Path.GetFileNameWithoutExtension(argSource) + ".log"
                        argDestPath = argResultsDirectory
                        logfilenamedest = argDestPath + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        Try
                            System.IO.File.Copy(logfilenamesource, logfilenamedest, True)
                        Catch lf As Exception
                            logmes = "There was a problem copying the log file to the results directory " + vbCrLf
                            VBG.logMessage(logmes)
                            logmes = "Source: " + logfilenamesource + " Destination: " + logfilenamedest + vbCrLf
                            VBG.logMessage(logmes)
                        End Try
                    Case "TestBadCharacters"
                        'Fix 3.5.1 TestBadCharacters was checking DestinationFile before being set to null, causing fail vs BadCharCorrection 3.5 and earlier
                        x9qobj.DestinationFile = ""
                        ' Same library call as CorrectBadCharacters but with no destination file.
                        ' Only 0, 156 and 24 get specific texts.
                        returncode = x9qobj.BadCharCorrection(argSource)
                        If returncode = 0 Then
                            mes = "Pass - no bad characters found"
                            mes = mes + "TestBadCharacters Report" + vbCrLf
                            mes = mes + v930Qualifier
                        ElseIf returncode = 156 Then
                            mes = String.Format("Fail - Null or bad characters detected - Error = {0}", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + "TestBadCharacters Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        ElseIf returncode = 24 Then
                            mes = String.Format("Fail - I/O or file format error = {0}", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + "TestBadCharacters Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        Else
                            mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + "TestBadCharacters Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        End If


                        'TestBadCharacters command line code
                        logfilenamesource = argSourceDir + "\" + System.IO.Path.GetFileNameWithoutExtension(argSource) + ".log"
                        argDestPath = argResultsDirectory
                        logfilenamedest = argDestPath + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        Try
                            System.IO.File.Copy(logfilenamesource, logfilenamedest, True)
                        Catch lf As Exception
                            logmes = "There was a problem copying the log file to the results directory " + vbCrLf
                            VBG.logMessage(logmes)
                            logmes = "Source: " + logfilenamesource + " Destination: " + logfilenamedest + vbCrLf
                            VBG.logMessage(logmes)
                        End Try

                    Case "CorrectMICR"
                        ' Ignores the INI masks and tests with only the decompression and
                        ' MICR-mismatch bits, with the V2 mask cleared.
                        ConvertOptionsV2 = 0
                        ConvertOptionsValue = 0
                        ConvertOptionsValue += TTP_DECOMPRESSION
                        ConvertOptionsValue += TTP_MICRMISMATCH

                        'Fix 3.5.1 Question is real need is whether file is "picklist_reporting" compliant - Imaging (CV) & CVT (CK) when a piclist is expected
                        returncode = x9qobj.TestExchangeReadyEx(argSource, argTestMicr, ConvertOptionsValue, ConvertOptionsV2, TestFileProblemCount, v930Qualifier, nUp)
                        ' Proceeds on success and on the four tolerated codes. Any older .txt pick
                        ' list is deleted first, and the pick list is copied to <pickfile>.txt
                        ' only when problems were counted. A failed delete or copy sets returncode
                        ' to 24.
                        If returncode = 0 Or returncode = 132 Or returncode = 138 Or returncode = 150 Or returncode = 151 Then
                            argPickFilePath = x9qobj.PickFile
                            argPickFilePath = argPickFilePath + ".txt"
                            If System.IO.File.Exists(argPickFilePath) Then
                                Try
                                    System.IO.File.Delete(argPickFilePath)
                                Catch
                                    returncode = 24
                                End Try
                            End If
                            If TestFileProblemCount > 0 Then
                                Try
                                    My.Computer.FileSystem.CopyFile(x9qobj.PickFile, argPickFilePath)
                                Catch se As Exception
                                    returncode = 24
                                End Try
                            End If
                            ' The destination is removed first because
                            ' My.Computer.FileSystem.CopyFile without an overwrite flag throws if
                            ' the target exists. With no problems the source is copied unchanged;
                            ' otherwise MicrCorrection is called with the source and the .txt pick
                            ' list after DestinationFile is set.
                            If System.IO.File.Exists(argDestination) Then
                                Try
                                    System.IO.File.Delete(argDestination)
                                Catch
                                    returncode = 24
                                End Try
                            End If

                            x9qobj.DestinationFile = argDestination

                            If TestFileProblemCount = 0 Then
                                Try
                                    My.Computer.FileSystem.CopyFile(argSource, argDestination)
                                Catch se As Exception
                                    returncode = 24
                                End Try
                            Else

                                returncode = x9qobj.MicrCorrection(argSource, argPickFilePath)
                            End If
                            ' Only a passing result replaces mes. Any other code left here, such
                            ' as 24 from a failed copy, keeps the default text and stays positive,
                            ' so the final block rewrites mes as "Returned with error = 24".
                            If returncode = 0 Or returncode = 132 Or returncode = 138 Or returncode = 150 Or returncode = 151 Then
                                mes = "Pass - " + argCmd + " Report" + vbCrLf
                                mes = mes + v930Qualifier
                            End If
                        ElseIf returncode = 24 Then
                            ' Handles a failure of the initial test: 24 gets the I/O text and
                            ' every other code the generic one, and both are negated.
                            mes = String.Format("Fail - I/O or file format error = {0}", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        Else
                            mes = String.Format("Fail - Returned with error = {0} and Problem Count = ", returncode)
                            mes = mes + Format(TestFileProblemCount, "g")
                            mes = mes + argCmd + " Report" + vbCrLf
                            mes = mes + v930Qualifier
                            returncode = -returncode
                        End If

                        logfilenamesource = argSourceDir + "\" + System.IO.Path.GetFileNameWithoutExtension(argSource) + ".log"
                        argDestPath = argResultsDirectory
                        logfilenamedest = argDestPath + "\" + System.IO.Path.GetFileName(argSource) + ".log"
                        Try
                            System.IO.File.Copy(logfilenamesource, logfilenamedest, True)
                        Catch lf As Exception
                            logmes = "There was a problem copying the log file to the results directory " + vbCrLf
                            VBG.logMessage(logmes)
                            logmes = "Source: " + logfilenamesource + " Destination: " + logfilenamedest + vbCrLf
                            VBG.logMessage(logmes)
                        End Try

                    Case "Clean" 'Need to get pass, fail reporting
                        delcount = 0
                        ' Cleans the working directory, then the results directory, or the
                        ' destination's folder when a destination was given. The combined count is
                        ' capped at 999 and added to 4000, so 12 deletions exit with 4012 and zero
                        ' deletions exit with 0.
                        Dim deletecount As Integer = cleanageddata(argSourceDir)
                        subdir = argResultsDirectory
                        If argDestination.Length > 0 Then
                            subdir = System.IO.Path.GetDirectoryName(argDestination)
                        End If
                        Dim deletecount2 As Integer = cleanageddata(subdir)
                        delcount = deletecount + deletecount2
                        If delcount > 999 Then
                            delcount = 999
                        End If
                        If delcount > 0 Then
                            returncode = delcount + 4000
                        End If

                    Case "CleanWorking" 'Need to get pass, fail reporting
                        ' Cleans the working directory only, with the same 999 cap and 4000
                        ' offset.
                        delcount = cleanageddata(argSourceDir)
                        If delcount > 999 Then
                            delcount = 999
                        End If
                        If delcount > 0 Then
                            returncode = delcount + 4000
                        End If

                    Case "CleanResults" 'Need to get pass, fail reporting
                        ' Cleans the results side only; as in Clean, a destination path overrides
                        ' the results directory.
                        subdir = argResultsDirectory
                        If argDestination.Length > 0 Then
                            subdir = System.IO.Path.GetDirectoryName(argDestination)
                        End If
                        delcount = cleanageddata(subdir)
                        If delcount > 999 Then
                            delcount = 999
                        End If
                        If delcount > 0 Then
                            returncode = delcount + 4000
                        End If

                    Case Else
                        ' Any unknown word, including a misspelled command, ends with 5000 and the
                        ' final text "Returned with error = 5000".
                        mes = "Unknown X9Qualifier command line function."
                        returncode = 5000
                End Select

            Catch ex As Exception
                mes = "Exception error during X9Qualifier function: " + argCmd
                ' MessageBox.Show blocks until the box is closed, so even in command-line mode the
                ' exit waits for someone to dismiss it.
                MessageBox.Show(mes, "X9Qualifier Command Line Error")
                returncode = 5000
            End Try

            'Write the error code response
            If returncode > 4000 And returncode < 5000 Then
                ' Turns returncode into the final log line and exit code. 4001 to 4999 report the
                ' delete count; other positive codes replace mes with a generic error text;
                ' negative codes are flipped positive and keep the detailed mes. Example: -152
                ' exits as 152 with the TestFile report text.
                mes = String.Format("Returned with delete count = {0}", returncode - 4000)
            ElseIf returncode > 0 Then
                mes = String.Format("Returned with error = {0}", returncode)
            ElseIf returncode < 0 Then
                returncode = -returncode
            End If
            ' One log line per run records the outcome before the process exits.
            VBG.logMessage(mes)
        Catch ex As Exception
            ' Anything thrown outside the dispatch, such as during argument parsing or path setup,
            ' ends here: the exception message is logged and the exit code is 5000.
            VBG.logMessage("Inernal error. " + ex.Message)
            returncode = 5000
        End Try

        'Return exit code
        Environment.Exit(returncode)

    End Sub

    ''' <summary>
    ''' Copies every loader string into the matching cl_ field and turns each Yes/No setting into a
    ''' Boolean that is True only for "Yes"; any other text, including an empty value, gives False.
    ''' It always returns True. It leaves cl_T_nUp, cl_T_BundleLimit, cl_C_FederalFormat,
    ''' cl_T_nDepositSlipAsPCSize and cl_T_SetInputData untouched.
    ''' </summary>
    Public Function F_TransferIniSettingsToCLM() As Boolean
        cl_T_FileName = FIO.s_FileName
        cl_T_AuxFileName = FIO.s_AuxFileName
        cl_T_SourceDir = FIO.s_WorkingDirectory
        cl_T_ResultsDir = FIO.s_ResultsDirectory
        cl_T_DestinationFileName = FIO.s_DestinationFile
        cl_T_DestinationConvertToUCD = FIO.s_DestinationConvertToUCD
        cl_T_SourceConvertToUCD = FIO.s_SourceConvertToUCD
        cl_T_ReportFileName = FIO.s_ReportFile
        cl_T_PickFileName = FIO.s_PickFile
        cl_T_ReturnCodeData = FIO.s_ReturnCodeData
        cl_T_SourceRec61Version = FIO.s_SourceRec61Version
        cl_T_DestRec61Version = FIO.s_DestRec61Version
        cl_T_SourceRec68Version = FIO.s_SourceRec68Version
        cl_T_DestRec68Version = FIO.s_DestRec68Version

        ' Character set and byte order names stay as text; F_RunCommandLineMode compares them with
        ' "EBCDIC", "ASCII", "Intel" and "Motorola".
        cl_C_Encoding = FIO.s_Encoding
        cl_C_ByteOrder = FIO.s_ByteOrder
        cl_C_OpTypeEncoding = FIO.s_OpTypeEncoding
        cl_C_OpTypeByteOrder = FIO.s_OpTypeByteOrder
        cl_C_TIFFByteOrder = FIO.s_TIFFByteOrder

        cl_T_RepairMaxImageSize = FIO.s_RepairMaxImageSize
        cl_T_RepairThreshold = FIO.s_RepairThreshold

        ' QA limits are copied as raw text; parsing and defaults happen in F_RunCommandLineMode.
        cl_T_DimMinWidth = FIO.s_DimMinWidth
        cl_T_DimMaxWidth = FIO.s_DimMaxWidth
        cl_T_DimMinHeight = FIO.s_DimMinHeight
        cl_T_DimMaxHeight = FIO.s_DimMaxHeight
        cl_T_PCDimMinWidth = FIO.s_PCDimMinWidth
        cl_T_PCDimMaxWidth = FIO.s_PCDimMaxWidth
        cl_T_PCDimMinHeight = FIO.s_PCDimMinHeight
        cl_T_PCDimMaxHeight = FIO.s_PCDimMaxHeight
        cl_T_DimMaxHeightDelta = FIO.s_DimMaxHeightDelta
        cl_T_DimMaxWidthDelta = FIO.s_DimMaxWidthDelta
        cl_T_CompMinFrontSize = FIO.s_CompMinFrontSize
        cl_T_CompMaxFrontSize = FIO.s_CompMaxFrontSize
        cl_T_CompMinBackSize = FIO.s_CompMinBackSize
        cl_T_CompMaxBackSize = FIO.s_CompMaxBackSize
        cl_T_DarkMinFront = FIO.s_DarkMinFront
        cl_T_DarkMaxFront = FIO.s_DarkMaxFront
        cl_T_DarkMinBack = FIO.s_DarkMinBack
        cl_T_DarkMaxBack = FIO.s_DarkMaxBack
        cl_T_ConfMinAuxOnUs = FIO.s_ConfMinAuxOnUs
        cl_T_ConfMinRoute = FIO.s_ConfMinRoute
        cl_T_ConfMinOnUs = FIO.s_ConfMinOnUs
        cl_T_ConfMinAmount = FIO.s_ConfMinAmount
        cl_T_MinMicrConfidence = FIO.s_MinMicrConfidence
        cl_T_MinRCCThreshold = FIO.s_MinRCCThreshold

        'Corners, Skew, Spot settings
        cl_T_FrontSkew = FIO.s_FrontSkew
        cl_T_BackSkew = FIO.s_BackSkew
        cl_T_FTCUpperLeft = FIO.s_FTCUpperLeft
        cl_T_FTCLowerLeft = FIO.s_FTCLowerLeft
        cl_T_FTCUpperRight = FIO.s_FTCUpperRight
        cl_T_FTCLowerRight = FIO.s_FTCLowerRight
        cl_T_BTCUpperLeft = FIO.s_BTCUpperLeft
        cl_T_BTCLowerLeft = FIO.s_BTCLowerLeft
        cl_T_BTCUpperRight = FIO.s_BTCUpperRight
        cl_T_BTCLowerRight = FIO.s_BTCLowerRight
        cl_T_FrontSpotWidth = FIO.s_FrontSpotWidth
        cl_T_FrontSpotHeight = FIO.s_FrontSpotHeight
        cl_T_FrontSpotDensity = FIO.s_FrontSpotDensity
        cl_T_BackSpotWidth = FIO.s_BackSpotWidth
        cl_T_BackSpotHeight = FIO.s_BackSpotHeight
        cl_T_BackSpotDensity = FIO.s_BackSpotDensity

        ' Each block from here maps one Yes/No setting. The op flags decide which TTP_ bits are
        ' added to the two option masks.
        If FIO.s_DepositSlipAsPCSize = "Yes" Then
            cl_B_DepositSlipAsPCSize = True
        Else
            cl_B_DepositSlipAsPCSize = False
        End If
        If FIO.s_TestAllItems = "Yes" Then
            cl_B_TestAllItems = True
        Else
            cl_B_TestAllItems = False
        End If
        If FIO.s_TestMicrUpsideDown = "Yes" Then
            cl_B_TestMicrUpsideDown = True
        Else
            cl_B_TestMicrUpsideDown = False
        End If

        If FIO.s_OpValidEOFB = "Yes" Then
            cl_B_OpValidEOFB = True
        Else
            cl_B_OpValidEOFB = False
        End If
        If FIO.s_OpCompG4 = "Yes" Then
            cl_B_OpCompG4 = True
        Else
            cl_B_OpCompG4 = False
        End If
        If FIO.s_OpCompSize = "Yes" Then
            cl_B_OpCompSize = True
        Else
            cl_B_OpCompSize = False
        End If
        If FIO.s_OpDimensions = "Yes" Then
            cl_B_OpDimensions = True
        Else
            cl_B_OpDimensions = False
        End If
        If FIO.s_OpDecompression = "Yes" Then
            cl_B_OpDecompression = True
        Else
            cl_B_OpDecompression = False
        End If
        If FIO.s_OpDarkness = "Yes" Then
            cl_B_OpDarkness = True
        Else
            cl_B_OpDarkness = False
        End If
        If FIO.s_OpSpotNoise = "Yes" Then
            cl_B_OpSpotNoise = True
        Else
            cl_B_OpSpotNoise = False
        End If
        If FIO.s_OpImageSkew = "Yes" Then
            cl_B_OpImageSkew = True
        Else
            cl_B_OpImageSkew = False
        End If
        If FIO.s_OpCorners = "Yes" Then
            cl_B_OpCorners = True
        Else
            cl_B_OpCorners = False
        End If
        If FIO.s_OpMICRMismatch = "Yes" Then
            cl_B_OpMICRMismatch = True
        Else
            cl_B_OpMICRMismatch = False
        End If
        If FIO.s_OpIRDMicrMismatch = "Yes" Then
            cl_B_OpIRDMicrMismatch = True
        Else
            cl_B_OpIRDMicrMismatch = False
        End If
        If FIO.s_OpResolution = "Yes" Then
            cl_B_OpResolution = True
        Else
            cl_B_OpResolution = False
        End If
        If FIO.s_OpBW = "Yes" Then
            cl_B_OpBW = True
        Else
            cl_B_OpBW = False
        End If
        If FIO.s_OpMissingImage = "Yes" Then
            cl_B_OpMissingImage = True
        Else
            cl_B_OpMissingImage = False
        End If
        If FIO.s_OpNotTIFF = "Yes" Then
            cl_B_OpNotTIFF = True
        Else
            cl_B_OpNotTIFF = False
        End If
        If FIO.s_OpWrongDataType = "Yes" Then
            cl_B_OpWrongDataType = True
        Else
            cl_B_OpWrongDataType = False
        End If
        If FIO.s_OpDataMismatch = "Yes" Then
            cl_B_OpDataMismatch = True
        Else
            cl_B_OpDataMismatch = False
        End If
        If FIO.s_OpOrientation = "Yes" Then
            cl_B_OpOrientation = True
        Else
            cl_B_OpOrientation = False
        End If
        If FIO.s_OpMultipleStrips = "Yes" Then
            cl_B_OpMultipleStrips = True
        Else
            cl_B_OpMultipleStrips = False
        End If
        If FIO.s_OpX937Format = "Yes" Then
            cl_B_OpX937Format = True
        Else
            cl_B_OpX937Format = False
        End If
        If FIO.s_OpRes200dpi = "Yes" Then
            cl_B_OpRes200dpi = True
        Else
            cl_B_OpRes200dpi = False
        End If
        If FIO.s_OpFillOrder = "Yes" Then
            cl_B_OpFillOrder = True
        Else
            cl_B_OpFillOrder = False
        End If
        If FIO.s_OpPhotoInterp = "Yes" Then
            cl_B_OpPhotoInterp = True
        Else
            cl_B_OpPhotoInterp = False
        End If
        If FIO.s_OpEndianDir = "Yes" Then
            cl_B_OpEndianDir = True
        Else
            cl_B_OpEndianDir = False
        End If
        If FIO.s_OpMissingTags = "Yes" Then
            cl_B_OpMissingTags = True
        Else
            cl_B_OpMissingTags = False
        End If
        If FIO.s_OPTIFFOptions = "Yes" Then
            cl_B_OPTIFFOptions = True
        Else
            cl_B_OPTIFFOptions = False
        End If

        If FIO.s_OpSubFile = "Yes" Then
            cl_B_OpSubFile = True
        Else
            cl_B_OpSubFile = False
        End If
        If FIO.s_OpPrivateTags = "Yes" Then
            cl_B_OpPrivateTags = True
        Else
            cl_B_OpPrivateTags = False
        End If
        If FIO.s_OpPrintReady = "Yes" Then
            cl_B_OpPrintReady = True
        Else
            cl_B_OpPrintReady = False
        End If

        If FIO.s_OpBalance = "Yes" Then
            cl_B_OpBalance = True
        Else
            cl_B_OpBalance = False
        End If
        If FIO.s_OpType = "Yes" Then
            cl_B_OpType = True
        Else
            cl_B_OpType = False
        End If

        If FIO.s_OpBadChars = "Yes" Then
            cl_B_OpBadChars = True
        Else
            cl_B_OpBadChars = False
        End If

        ' Stored for the window; the command-line path never reads cl_CB_OpenAnalysis.
        If FIO.s_CB_OpenAnalysis = "Yes" Then
            cl_CB_OpenAnalysis = True
        Else
            cl_CB_OpenAnalysis = False
        End If
        cl_T_TIFFCorrectorSource = FIO.s_T_TIFFCorrectorSource
        cl_T_TIFFCorrectorDest = FIO.s_T_TIFFCorrectorDest


        cl_C_AnalyzerICLFormat = FIO.s_C_AnalyzerICLFormat

        ' cl_B_ConvertImages becomes RecordTypeVal and cl_B_RepairImages becomes
        ' x9qobj.RepairImages. The TIFF-correct flags and cl_B_ConvertNonABAtoCredit are only
        ' stored by this class.
        If FIO.s_ConvertImages = "Yes" Then
            cl_B_ConvertImages = True
        Else
            cl_B_ConvertImages = False
        End If

        If FIO.s_RepairImages = "Yes" Then
            cl_B_RepairImages = True
        Else
            cl_B_RepairImages = False
        End If

        If FIO.s_TIFFCorrectSingleFile = "Yes" Then
            cl_B_TIFFCorrectSingleFile = True
        Else
            cl_B_TIFFCorrectSingleFile = False
        End If

        If FIO.s_TIFFCorrectRepairImages = "Yes" Then
            cl_B_TIFFCorrectRepairImages = True
        Else
            cl_B_TIFFCorrectRepairImages = False
        End If

        If FIO.s_ConvertNonABAtoCredit = "Yes" Then
            cl_B_ConvertNonABAtoCredit = True
        Else
            cl_B_ConvertNonABAtoCredit = False
        End If

        Return True

    End Function


    ''' <summary>
    ''' Deletes items directly inside appdatapath that are more than seven whole days old and
    ''' returns how many files and folders were removed. A missing directory returns 0. Failed
    ''' deletions are skipped silently and not counted, so the result can be lower than the number
    ''' of old items.
    ''' </summary>
    Function cleanageddata(ByVal appdatapath As String) As Integer

        'Return code on success
        cleanageddata = 0

        Dim deletedFileCount As Integer = 0
        Dim deletedFolderCount As Integer = 0
        Dim loopCount As Integer = 0
        Dim TimeSpanToRemove As TimeSpan


        ' Guards the GetFiles call, which would throw for a missing folder and end in the caller's
        ' outer handler with exit code 5000.
        If Not System.IO.Directory.Exists(appdatapath) Then
            cleanageddata = loopCount
            Exit Function
        End If

        ' Searches the top level only. Files inside subfolders are not checked one by one, but an
        ' old subfolder is removed as a whole below. The "*.*" pattern matches every file name.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(
            appdatapath, FileIO.SearchOption.SearchTopLevelOnly, "*.", "*.*")

            ' Age is measured from the file's last-write time. TimeSpan.Days counts whole days, so
            ' a file 7 days and 23 hours old gives 7 and is kept, while one 8 days old gives 8 and
            ' is deleted.
            TimeSpanToRemove = Now() - FileDateTime(foundFile)
            If TimeSpanToRemove.Days > 7 Then
                Try
                    System.IO.File.Delete(foundFile)
                    deletedFileCount = deletedFileCount + 1
                Catch ex As Exception
                    'Could not delete
                End Try
            End If
        Next


        For Each foundFile As String In My.Computer.FileSystem.GetDirectories(
            appdatapath, FileIO.SearchOption.SearchTopLevelOnly, "*.", "*.*")
            ' Folders are aged by last access time instead. Directory.Delete with True removes the
            ' folder and all its contents, and that counts as one deletion.
            TimeSpanToRemove = Now() - System.IO.Directory.GetLastAccessTime(foundFile)
            If TimeSpanToRemove.Days > 7 Then
                Try
                    System.IO.Directory.Delete(foundFile, True)
                    deletedFolderCount = deletedFolderCount + 1
                Catch ex As Exception
                    'Could not delete
                End Try
            End If
        Next

        ' Files and folders count equally; the callers cap the total at 999 before adding 4000.
        loopCount = deletedFileCount + deletedFolderCount

        'Set Return code on success
        cleanageddata = loopCount

    End Function


End Class
