' Stand-in for the maker's X9 library (MelsaRia.X9Lib), which cannot be had here.
' This part runs the record-level tests of TestExchangeReadyEx over a file.
Namespace MelsaRia.X9Lib

    ''' <summary>The record-level tests of one file: counts, totals, bad characters and the problem of each item.</summary>
    Friend Class X9Check
        ' The option bits that X9Qualifier sums into the options word and that work at the record level.
        Public Const TTP_IMAGEMISSING As Integer = &H8
        Public Const TTP_X937FORMAT As Integer = &H10
        Public Const TTP_NOTTIFF As Integer = &H80000
        Public Const TTP_DECOMPRESSION As Integer = &H400000
        Public Const TTP_MICRMISMATCH As Integer = &H1000000
        Public Const TTP_EXCHANGENOTBALANCED As Integer = &H4000000
        Public Const TTP_FILETYPE As Integer = &H10000000

        Private Const ItemTypes As String = "25 31 61 62"
        Private Const AddendumTypes As String = "26 27 28 32 33 34 35"
        Private Const ItemPart As String = ItemTypes + " " + AddendumTypes + " 52 54"

        ''' <summary>The record types that each record type may follow (68 may sit anywhere after the 01).</summary>
        Private Shared ReadOnly Follows As New Dictionary(Of String, String) From {
            {"10", "01 90"}, {"20", "10 70 75 40 41 85"},
            {"25", "20 " + ItemPart}, {"31", "20 " + ItemPart}, {"61", "20 " + ItemPart}, {"62", "20 " + ItemPart},
            {"26", ItemTypes + " " + AddendumTypes}, {"27", ItemTypes + " " + AddendumTypes}, {"28", ItemTypes + " " + AddendumTypes},
            {"32", ItemTypes + " " + AddendumTypes}, {"33", ItemTypes + " " + AddendumTypes}, {"34", ItemTypes + " " + AddendumTypes},
            {"35", ItemTypes + " " + AddendumTypes},
            {"50", ItemPart}, {"52", "50"}, {"54", "52"}, {"70", "20 " + ItemPart},
            {"40", "10 70 40 41 75 85"}, {"41", "10 70 40 41 75 85"}, {"75", "10 70 40 41 75 85"}, {"85", "10 70 40 41 75 85"},
            {"90", "10 70 40 41 75 85"}, {"99", "90"}}

        Public Items, Images, CashLetters, Bundles, BadChars As Integer
        Public Amount As Long
        Public Balanced As Boolean = True
        ''' <summary>Each problem unit (an item, or a record outside any item) by its first record number.</summary>
        Public Problems As New SortedDictionary(Of Integer, String)
        Public Report As New System.Text.StringBuilder

        Private ReadOnly f As X9File
        Private ReadOnly options As Integer
        Private item As X9Record
        Private itemHasImage As Boolean

        Public Sub New(file As X9File, testOptions As Integer)
            f = file
            options = testOptions
            Dim prev As String = ""
            Dim letterAmount, bundleAmount, value As Long
            For Each r In f.Records
                Dim bad As List(Of Integer) = f.BadChars(r)
                If bad.Count > 0 Then
                    BadChars += bad.Count
                    Report.AppendLine(String.Format("Record {0} ({1}): bad characters at {2}", r.Number, r.Type, String.Join(",", bad.Select(Function(i) i + 1))))
                End If
                If Has(ItemTypes, r.Type) Then
                    EndItem()
                    item = r
                    Items += 1
                ElseIf Not Has(AddendumTypes + " 50 52 54 68", r.Type) Then
                    EndItem()
                End If
                If Tests(TTP_X937FORMAT) And r.Type <> "68" Then
                    Dim allowed As String = Nothing
                    If r.Type = "01" Then
                        If r.Number <> 1 Then Add(r, "01 record not first")
                    ElseIf Not Follows.TryGetValue(r.Type, allowed) Then
                        Add(r, "unknown record type " + r.Type)
                    ElseIf Not Has(allowed, prev) Then
                        Add(r, "record " + r.Type + " out of order after " + prev)
                    End If
                End If
                If r.Type <> "68" Then prev = r.Type
                Select Case r.Type
                    Case "10"
                        CashLetters += 1
                        letterAmount = 0
                    Case "20"
                        Bundles += 1
                        bundleAmount = 0
                    Case "25"
                        f.TryNumber(r, 47, 10, value)
                        Amount += value
                        letterAmount += value
                        bundleAmount += value
                        If Tests(TTP_MICRMISMATCH) And CheckDigit(f.Text(r, 18, 8)).ToString() <> f.Text(r, 26, 1) Then Add(r, "MICR routing check digit fails")
                    Case "52"
                        If r.ImageLength > 0 Then
                            Images += 1
                            itemHasImage = True
                            If (Tests(TTP_NOTTIFF) Or Tests(TTP_DECOMPRESSION)) And Not r.IsTiff() Then Add(r, "image is not a TIFF")
                        End If
                    Case "70"
                        Compare(r, "Bundle " & Bundles, bundleAmount, 6, 12)
                    Case "90"
                        Compare(r, "Cash letter " & CashLetters, letterAmount, 16, 14)
                    Case "99"
                        Compare(r, "File", Amount, 24, 16)
                End Select
            Next
            EndItem()
            If Tests(TTP_X937FORMAT) And prev <> "99" And f.Records.Count > 0 Then Add(f.Records(f.Records.Count - 1), "file does not end with a 99 record")
        End Sub

        ''' <summary>The check digit that an 8-digit routing number calls for (mod 10, weights 3 7 1); -1 when it is not 8 digits.</summary>
        Public Shared Function CheckDigit(routing As String) As Integer
            Dim weights As Integer() = {3, 7, 1, 3, 7, 1, 3, 7}
            Dim sum As Integer = 0
            If routing.Length <> 8 Then Return -1
            For i As Integer = 0 To 7
                If Not Char.IsDigit(routing(i)) Then Return -1
                sum += (AscW(routing(i)) - 48) * weights(i)
            Next
            Return (10 - sum Mod 10) Mod 10
        End Function

        Private Function Tests(bit As Integer) As Boolean
            Return (options And bit) <> 0
        End Function

        Private Shared Function Has(list As String, type As String) As Boolean
            Return type <> "" AndAlso (" " + list + " ").Contains(" " + type + " ")
        End Function

        Private Sub EndItem()
            If item IsNot Nothing And Tests(TTP_IMAGEMISSING) And Not itemHasImage Then Add(item, "image missing")
            item = Nothing
            itemHasImage = False
        End Sub

        ''' <summary>Adds a problem to the item the record belongs to, or to the record when it is in none.</summary>
        Private Sub Add(r As X9Record, problem As String)
            Dim unit As X9Record = If(item, r)
            Dim text As String = Nothing
            If Problems.TryGetValue(unit.Number, text) Then
                Problems(unit.Number) = text + "; " + problem
            Else
                ' Record number, cash letter, bundle, item, sequence number, then the problems.
                Problems(unit.Number) = String.Join(vbTab, unit.Number, CashLetters, Bundles, If(item Is Nothing, 0, Items),
                                                    If(unit.Type = "25", f.Text(unit, 57, 15), ""), problem)
            End If
        End Sub

        Private Sub Compare(r As X9Record, name As String, sum As Long, start As Integer, count As Integer)
            Dim total As Long
            Dim ok As Boolean = f.TryNumber(r, start, count, total) AndAlso total = sum
            Report.AppendLine(String.Format("{0}: item amounts {1}, record {2} total {3}: {4}", name, sum, r.Type, f.Text(r, start, count),
                                            If(ok, "balanced", "not balanced")))
            Balanced = Balanced And ok
        End Sub
    End Class

End Namespace
