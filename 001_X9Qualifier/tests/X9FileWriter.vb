Option Strict Off
Option Explicit On

''' <summary>
''' Writes small X9 files for the tests: one cash letter with one bundle of three checks (25), each with a front
''' image (50/52 holding a tiny TIFF header), then the 70, 90 and 99 totals. The switches put in one fault each.
''' </summary>
Public Class X9FileWriter
    Public Ebcdic As Boolean
    Public LittleEndian As Boolean
    Private Const Items As Integer = 3
    ''' <summary>Item (1-based) whose 25 record gets a NUL in its On-Us field; 0 for none.</summary>
    Public BadCharItem As Integer
    ''' <summary>Item whose payor routing check digit is wrong; 0 for none.</summary>
    Public BadCheckDigitItem As Integer
    ''' <summary>Item written without its 50/52 image records; 0 for none.</summary>
    Public NoImageItem As Integer
    ''' <summary>Makes the 70, 90 and 99 totals one cent more than the items add up to.</summary>
    Public Unbalanced As Boolean
    ''' <summary>Makes the 70 Bundle Total Amount alone one cent more.</summary>
    Public UnbalancedBundle As Boolean
    ''' <summary>The 01 record's standard level.</summary>
    Public StandardLevel As String = "03"

    Private Const Routing As String = "01100001"
    Private Const CheckDigit As String = "5"

    ''' <summary>The bytes of a TIFF header with an empty directory.</summary>
    Public Shared ReadOnly TinyTiff As Byte() = {&H49, &H49, &H2A, 0, 8, 0, 0, 0, 0, 0, 0, 0, 0, 0}

    Public Sub Write(path As String)
        Using s As New FileStream(path, FileMode.Create)
            Dim total As Long = 0
            Dim records As Integer = 0
            Dim put = Sub(text As String, image As Byte())
                          Dim b As New List(Of Byte)(If(Ebcdic, System.Text.Encoding.GetEncoding(37), System.Text.Encoding.ASCII).GetBytes(text))
                          If image IsNot Nothing Then b.AddRange(image)
                          Dim n As Byte() = BitConverter.GetBytes(b.Count)
                          If Not LittleEndian Then Array.Reverse(n)
                          s.Write(n, 0, 4)
                          s.Write(b.ToArray(), 0, b.Count)
                          records += 1
                      End Sub
            put("01" + StandardLevel + "T" + Routing + CheckDigit + Routing + CheckDigit + "202401020930N" + "DEST BANK".PadRight(18) + "ORIGIN BANK".PadRight(18) + " US     ", Nothing)
            put("1001" + Routing + CheckDigit + Routing + CheckDigit + "2024010220240102" + "0930IG" + "CL000001" + "CONTACT".PadRight(14) + "5550100000C   ", Nothing)
            put("2001" + Routing + CheckDigit + Routing + CheckDigit + "2024010220240102" + "BN00000001" + "000101" + Routing + CheckDigit + Space(17), Nothing)
            For i As Integer = 1 To Items
                Dim amount As Long = 1000 * i
                total += amount
                Dim seq As String = i.ToString("D15")
                Dim onUs As String = If(i = BadCharItem, "12345" + ChrW(0) + "/", "123456/").PadLeft(20)
                put("25" + Space(15) + " " + Routing + If(i = BadCheckDigitItem, "6", CheckDigit) + onUs + amount.ToString("D10") + seq + "G01Y000 ", Nothing)
                If i <> NoImageItem Then
                    put("501" + Routing + CheckDigit + "202401020000" + TinyTiff.Length.ToString("D7") + "000" + "0  " + New String("0"c, 19) + "0" + Space(23), Nothing)
                    put("52" + Routing + CheckDigit + "2024010201" + seq + Space(48) + "0" + New String("0"c, 16) + "0000" + "00000" + TinyTiff.Length.ToString("D7"), TinyTiff)
                End If
            Next
            Dim images As Integer = If(NoImageItem > 0, Items - 1, Items)
            If Unbalanced Then total += 1
            put("70" + Items.ToString("D4") + (total + If(UnbalancedBundle, 1, 0)).ToString("D12") + total.ToString("D12") + images.ToString("D5") + Space(45), Nothing)
            put("90" + "000001" + Items.ToString("D8") + total.ToString("D14") + images.ToString("D9") + "ECE BANK".PadRight(18) + "20240102" + Space(15), Nothing)
            put("99" + "000001" + (records + 1).ToString("D8") + Items.ToString("D8") + total.ToString("D16") + "CONTACT".PadRight(14) + "5550100000" + Space(16), Nothing)
        End Using
    End Sub
End Class
