' Stand-in for the maker's X9 library (MelsaRia.X9Lib), which cannot be had here.
' This part reads and writes the records of an X9.37 file.
Namespace MelsaRia.X9Lib

    ''' <summary>One record: its bytes without the length, and where its binary parts lie.</summary>
    Friend Class X9Record
        Public Number As Integer
        Public Data As Byte()
        Public Type As String
        ' A 52 record's digital signature and image data are binary; every other byte is text.
        Public SignatureStart As Integer
        Public SignatureLength As Integer
        Public ImageStart As Integer
        Public ImageLength As Integer

        Public Function IsText(i As Integer) As Boolean
            Return Not ((i >= SignatureStart And i < SignatureStart + SignatureLength) Or i >= ImageStart)
        End Function

        ''' <summary>True when the record holds image data that starts as a TIFF does.</summary>
        Public Function IsTiff() As Boolean
            Return ImageLength >= 4 AndAlso X9File.IsTiff(Data, ImageStart)
        End Function
    End Class

    ''' <summary>An X9 file read record by record, with its code page and length byte order.</summary>
    Friend Class X9File
        Public CharType As X9CharType
        Public ByteOrder As X9ByteOrder
        Public Records As New List(Of X9Record)

        Private Shared ReadOnly EbcdicChars As Char() = System.Text.Encoding.GetEncoding(37).GetChars(Enumerable.Range(0, 256).Select(Function(b) CByte(b)).ToArray())

        ''' <summary>Reads a file; Nothing when it cannot be read or its first record is not 01.</summary>
        Public Shared Function Read(fileName As String) As X9File
            Dim bytes As Byte()
            Try
                bytes = File.ReadAllBytes(fileName)
            Catch
                Return Nothing
            End Try
            If bytes.Length < 6 Then Return Nothing
            Dim f As New X9File
            If bytes(4) = &H30 And bytes(5) = &H31 Then
                f.CharType = X9CharType.ASCII
            ElseIf bytes(4) = &HF0 And bytes(5) = &HF1 Then
                f.CharType = X9CharType.EBCDIC
            Else
                Return Nothing
            End If
            ' Big-endian unless only the little-endian reading of the first length fits the file.
            f.ByteOrder = X9ByteOrder.Motorola
            If Not Plausible(Length(bytes, 0, X9ByteOrder.Motorola), bytes.Length) Then
                If Not Plausible(Length(bytes, 0, X9ByteOrder.Intel), bytes.Length) Then Return Nothing
                f.ByteOrder = X9ByteOrder.Intel
            End If
            Dim pos As Integer = 0
            While pos < bytes.Length
                If pos + 4 > bytes.Length Then Return Nothing
                Dim n As Long = Length(bytes, pos, f.ByteOrder)
                If n < 2 Or pos + 4 + n > bytes.Length Then Return Nothing
                Dim r As New X9Record With {.Number = f.Records.Count + 1, .Data = New Byte(CInt(n) - 1) {}}
                Array.Copy(bytes, pos + 4, r.Data, 0, n)
                f.Records.Add(r)
                pos += 4 + CInt(n)
            End While
            For Each r In f.Records
                r.Type = f.Text(r, 0, 2)
                r.ImageStart = r.Data.Length
                If r.Type = "52" Then f.FindImage(r)
            Next
            Return f
        End Function

        Private Shared Function Length(b As Byte(), pos As Integer, order As X9ByteOrder) As Long
            If order = X9ByteOrder.Intel Then
                Return CLng(b(pos)) Or CLng(b(pos + 1)) << 8 Or CLng(b(pos + 2)) << 16 Or CLng(b(pos + 3)) << 24
            End If
            Return CLng(b(pos)) << 24 Or CLng(b(pos + 1)) << 16 Or CLng(b(pos + 2)) << 8 Or CLng(b(pos + 3))
        End Function

        Private Shared Function Plausible(n As Long, fileLength As Integer) As Boolean
            Return n >= 2 And n <= fileLength - 4
        End Function

        ''' <summary>Finds a 52 record's signature and image data from its length fields.</summary>
        Private Sub FindImage(r As X9Record)
            Dim keyLen, sigLen, imgLen As Long
            If Not TryNumber(r, 101, 4, keyLen) OrElse Not TryNumber(r, 105 + CInt(keyLen), 5, sigLen) OrElse
               Not TryNumber(r, 110 + CInt(keyLen + sigLen), 7, imgLen) Then Return
            Dim start As Integer = 117 + CInt(keyLen + sigLen)
            If start > r.Data.Length Then Return
            r.SignatureStart = 110 + CInt(keyLen)
            r.SignatureLength = CInt(sigLen)
            r.ImageStart = start
            r.ImageLength = r.Data.Length - start
        End Sub

        ''' <summary>Reads a zero-filled numeric field; False when it is not one.</summary>
        Public Function TryNumber(r As X9Record, start As Integer, count As Integer, ByRef value As Long) As Boolean
            Dim s As String = Text(r, start, count)
            Return s.Length = count AndAlso Long.TryParse(s, Globalization.NumberStyles.None, Nothing, value)
        End Function

        ''' <summary>The character a text byte stands for in the given code page.</summary>
        Public Shared Function ToChar(b As Byte, charType As X9CharType) As Char
            If charType = X9CharType.EBCDIC Then Return EbcdicChars(b)
            Return ChrW(b)
        End Function

        ''' <summary>The byte for a character in the given code page (ASCII read as Latin-1).</summary>
        Public Shared Function FromChar(c As Char, charType As X9CharType) As Byte
            If charType = X9CharType.EBCDIC Then Return CByte(Array.IndexOf(EbcdicChars, c))
            Return CByte(AscW(c))
        End Function

        Public Shared Function IsTiff(b As Byte(), pos As Integer) As Boolean
            If pos + 4 > b.Length Then Return False
            Return (b(pos) = &H49 And b(pos + 1) = &H49 And b(pos + 2) = &H2A And b(pos + 3) = 0) Or
                   (b(pos) = &H4D And b(pos + 1) = &H4D And b(pos + 2) = 0 And b(pos + 3) = &H2A)
        End Function

        ''' <summary>The text of a field; "" for any part beyond the record.</summary>
        Public Function Text(r As X9Record, start As Integer, count As Integer) As String
            Dim sb As New System.Text.StringBuilder
            For i As Integer = start To Math.Min(start + count, r.Data.Length) - 1
                sb.Append(ToChar(r.Data(i), CharType))
            Next
            Return sb.ToString()
        End Function

        Public Sub SetText(r As X9Record, start As Integer, value As String)
            For i As Integer = 0 To value.Length - 1
                r.Data(start + i) = FromChar(value(i), CharType)
            Next
        End Sub

        ''' <summary>Positions of the control characters (NUL included) in a record's text.</summary>
        Public Function BadChars(r As X9Record) As List(Of Integer)
            Dim found As New List(Of Integer)
            For i As Integer = 0 To r.Data.Length - 1
                If r.IsText(i) AndAlso Char.IsControl(ToChar(r.Data(i), CharType)) Then found.Add(i)
            Next
            Return found
        End Function

        ''' <summary>Writes every record with its text in charType and its length in order.</summary>
        Public Sub Write(fileName As String, toCharType As X9CharType, order As X9ByteOrder)
            Using s As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                For Each r In Records
                    Dim n As Integer = r.Data.Length
                    If order = X9ByteOrder.Intel Then
                        s.Write(New Byte() {CByte(n And &HFF), CByte(n >> 8 And &HFF), CByte(n >> 16 And &HFF), CByte(n >> 24 And &HFF)}, 0, 4)
                    Else
                        s.Write(New Byte() {CByte(n >> 24 And &HFF), CByte(n >> 16 And &HFF), CByte(n >> 8 And &HFF), CByte(n And &HFF)}, 0, 4)
                    End If
                    Dim d As Byte() = CType(r.Data.Clone(), Byte())
                    If toCharType <> CharType Then
                        For i As Integer = 0 To n - 1
                            If r.IsText(i) Then d(i) = FromChar(ToChar(d(i), CharType), toCharType)
                        Next
                    End If
                    s.Write(d, 0, n)
                Next
            End Using
        End Sub
    End Class

End Namespace
