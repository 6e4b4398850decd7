Imports System.IO
Imports System.Text

Namespace Symeren.CoreComponent.Text
''' <summary>
''' Tells the character encoding of a text file: by its byte-order mark (UTF-8, UTF-16 LE/BE), else by
''' its bytes: ISO-2022-JP (escape sequences), UTF-8, EUC-JP or Shift_JIS; plain ASCII reads as UTF-8.
''' </summary>
Public Class CharCode
    Public Shared Function DetectFileEncoding(path As String) As Encoding
        Return DetectEncoding(File.ReadAllBytes(path))
    End Function

    Public Shared Function DetectEncoding(b As Byte()) As Encoding
        If b.Length >= 3 AndAlso b(0) = &HEF AndAlso b(1) = &HBB AndAlso b(2) = &HBF Then Return New UTF8Encoding(True)
        If b.Length >= 2 AndAlso b(0) = &HFF AndAlso b(1) = &HFE Then Return Encoding.Unicode
        If b.Length >= 2 AndAlso b(0) = &HFE AndAlso b(1) = &HFF Then Return Encoding.BigEndianUnicode

        Dim ascii As Boolean = True
        For i As Integer = 0 To b.Length - 1
            If b(i) = &H1B AndAlso i + 2 < b.Length AndAlso
               ((b(i + 1) = &H24 AndAlso (b(i + 2) = &H40 OrElse b(i + 2) = &H42)) OrElse (b(i + 1) = &H28 AndAlso (b(i + 2) = &H42 OrElse b(i + 2) = &H4A))) Then
                Return Encoding.GetEncoding(50220)
            End If
            If b(i) >= &H80 Then ascii = False
        Next
        If ascii OrElse IsUtf8(b) Then Return New UTF8Encoding(False)

        ' Count the byte pairs that read right in each Japanese encoding; the higher count wins.
        Return If(CountEucJp(b) > CountSjis(b), Encoding.GetEncoding(51932), Encoding.GetEncoding(932))
    End Function

    Private Shared Function IsUtf8(b As Byte()) As Boolean
        Dim i As Integer = 0
        While i < b.Length
            Dim c As Integer = b(i)
            Dim n As Integer
            If c < &H80 Then
                n = 0
            ElseIf c >= &HC2 AndAlso c <= &HDF Then
                n = 1
            ElseIf c >= &HE0 AndAlso c <= &HEF Then
                n = 2
            ElseIf c >= &HF0 AndAlso c <= &HF4 Then
                n = 3
            Else
                Return False
            End If
            If i + n >= b.Length AndAlso n > 0 Then Return False
            For k As Integer = 1 To n
                If (b(i + k) And &HC0) <> &H80 Then Return False
            Next
            i += n + 1
        End While
        Return True
    End Function

    Private Shared Function CountSjis(b As Byte()) As Integer
        Return CountPairs(b, Function(c, t) ((c >= &H81 AndAlso c <= &H9F) OrElse (c >= &HE0 AndAlso c <= &HFC)) AndAlso
                                            ((t >= &H40 AndAlso t <= &H7E) OrElse (t >= &H80 AndAlso t <= &HFC)))
    End Function

    Private Shared Function CountEucJp(b As Byte()) As Integer
        Return CountPairs(b, Function(c, t) ((c >= &HA1 AndAlso c <= &HFE) OrElse c = &H8E) AndAlso t >= &HA1 AndAlso t <= &HFE)
    End Function

    ' The bytes of the lead/trail pairs that isPair takes, read from the start; a byte that starts no pair is skipped.
    Private Shared Function CountPairs(b As Byte(), isPair As Func(Of Integer, Integer, Boolean)) As Integer
        Dim count As Integer = 0
        Dim i As Integer = 0
        While i < b.Length - 1
            If isPair(b(i), b(i + 1)) Then
                count += 2
                i += 2
            Else
                i += 1
            End If
        End While
        Return count
    End Function
End Class
End Namespace
