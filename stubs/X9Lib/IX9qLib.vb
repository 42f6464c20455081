' Stand-in for the maker's X9 library (MelsaRia.X9Lib), which cannot be had here.
' It holds only the members that X9Qualifier's CommandLineMode calls.
Namespace MelsaRia.X9Lib

    ''' <summary>The character set of an X9 file's text.</summary>
    Public Enum X9CharType
        ASCII = 1
        EBCDIC = 2
    End Enum

    ''' <summary>The byte order of an X9 file's record lengths.</summary>
    Public Enum X9ByteOrder
        Intel = 1
        Motorola = 2
    End Enum

    ''' <summary>The X9 qualification library as X9Qualifier drives it.</summary>
    Public Interface IX9qLib
        Property VersionSourceRecord61 As Integer
        Property VersionDestRecord61 As Integer
        Property VersionSourceRecord68 As Integer
        Property VersionDestRecord68 As Integer
        Property MaxImageSize As Integer
        Property MinMicrConfidence As Double
        Property DepositSlipAsPCSize As Boolean
        Property WorkingDirectory As String
        Property DestinationFile As String
        Property PickFile As String
        Property ReportFile As String
        Property AnalysisFile As String
        Property AuxillaryFile As String
        Property FederalFormat As Boolean
        Property RepairImages As Boolean
        Property RepairThreshold As Integer
        Property MaxBundleItems As Integer
        Property EnableTestAllItems As Boolean
        Property EnableTestMicrUpsideDown As Boolean
        Property EnableIRDMicrMatch As Boolean
        Property ConvertOptions As Integer
        Property NotOriginallyPaperThreshold As Double

        Sub SetQACompressionSizeParams(minFront As Integer, maxFront As Integer, minBack As Integer, maxBack As Integer)
        Sub SetQAConfidenceParams(auxOnUs As Double, route As Double, onUs As Double, amount As Double)
        Sub SetQADarknessParams(minFront As Double, maxFront As Double, minBack As Double, maxBack As Double)
        Sub SetQADimensionParams(minWidth As Double, minHeight As Double, maxWidth As Double, maxHeight As Double, maxHeightDelta As Double, maxWidthDelta As Double)
        Sub SetQAPCDimensionParams(minWidth As Double, minHeight As Double, maxWidth As Double, maxHeight As Double)
        Sub SetQACornerParams(frontUpperLeft As Double, frontLowerLeft As Double, frontUpperRight As Double, frontLowerRight As Double, backUpperLeft As Double, backLowerLeft As Double, backUpperRight As Double, backLowerRight As Double)
        Sub SetQASkewParams(frontSkew As Double, backSkew As Double)
        Sub SetQASpotParams(frontWidth As Integer, frontHeight As Integer, frontDensity As Integer, backWidth As Integer, backHeight As Integer, backDensity As Integer)
        Sub SetQATypeParams(byteOrder As Integer, charType As Integer)

        Function ConvertFrom937Ex(fileName As String, encoding As Integer, byteOrder As Integer, useIntelA As Boolean, recordType As Integer, ByRef irc As Integer, inputData As String, ByRef report As String, nUp As Integer) As Integer
        Function BadCharCorrection(fileName As String) As Integer
        Function TIFFCorrect(fileName As String, destination As String, mode As Integer) As Integer
        Function TIFFImageCorrect(fileName As String, destination As String, mode As Integer) As Integer
        Function ConvertToUCD(fileName As String) As Integer
        Function GetVersion(ByRef version As String, ByRef major As Integer, ByRef minor As Integer, ByRef correctorName As Integer, ByRef externalTestSet As Integer) As Integer
        Function TestExchangeReadyEx(fileName As String, testMicr As Integer, options As Integer, optionsV2 As Integer, ByRef problems As Integer, ByRef report As String, nUp As Integer) As Integer
        Function MicrCorrection(fileName As String, pickFile As String) As Integer
    End Interface

End Namespace
