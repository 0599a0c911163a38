''' <summary>
''' Orders strings so that runs of digits compare by numeric value, e.g. "Trace2" before "Trace10"
''' because 2 &lt; 10.
''' </summary>
Public Class PrintSorter
    Implements IComparer

    Public Function Compare(x1 As Object, y1 As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim dot1 As String = x1
        Dim dot2 As String = y1

        Dim c1, c2 As Char
        Dim i1, i2 As Integer
        Dim num1, num2 As Integer
        Dim digcnt1, digcnt2 As Char()

        i1 = 0
        i2 = 0

        Do
            ''# Reach end of both String then its equal
            If i1 > dot1.Length - 1 And i2 > dot2.Length - 1 Then Return 0
            ''# Reach end of s1
            If i1 > dot1.Length - 1 Then Return -1
            ''# Reach end of s2
            If i2 > dot2.Length - 1 Then Return 1

            c1 = dot1(i1)
            c2 = dot2(i2)

            i1 += 1
            i2 += 1

            ' Equal non-digit characters are passed one at a time. Runs of digits are compared
            ' by numeric value.
            If c1 = c2 And Not Char.IsDigit(c1) Then
                ''# Still equal - proceed to next char
                Continue Do
            ElseIf Char.IsDigit(c1) And Char.IsDigit(c2) Then
                ''# Both char is digit

                ''# handle c1
                If digcnt1 Is Nothing Then digcnt1 = New Char() {}
                Array.Resize(digcnt1, digcnt1.Length + 1)
                digcnt1(digcnt1.Length - 1) = c1

                Do
                    ''# Store all follow digit for s1
                    If i1 > dot1.Length - 1 Then Exit Do
                    c1 = dot1(i1)
                    If Not Char.IsDigit(c1) Then Exit Do
                    i1 += 1

                    ''# Store c1 into array
                    Array.Resize(digcnt1, digcnt1.Length + 1)
                    digcnt1(digcnt1.Length - 1) = c1
                Loop

                ''# handle c2
                If digcnt2 Is Nothing Then digcnt2 = New Char() {}
                Array.Resize(digcnt2, digcnt2.Length + 1)
                digcnt2(digcnt2.Length - 1) = c2

                Do
                    ''# Store all follow digit for s2
                    If i2 > dot2.Length - 1 Then Exit Do
                    c2 = dot2(i2)
                    If Not Char.IsDigit(c2) Then Exit Do
                    i2 += 1

                    ''# Store c2 into array
                    Array.Resize(digcnt2, digcnt2.Length + 1)
                    digcnt2(digcnt2.Length - 1) = c2
                Loop

                ''# Compare digit runs by value: fewer significant digits is smaller
                Dim s1 As String = New String(digcnt1).TrimStart("0"c)
                Dim s2 As String = New String(digcnt2).TrimStart("0"c)
                digcnt1 = Nothing
                digcnt2 = Nothing
                num1 = s1.Length
                num2 = s2.Length
                If num1 = num2 Then
                    num1 = String.CompareOrdinal(s1, s2)
                    num2 = 0
                End If

                ''# Compare
                If num1 = num2 Then
                    Continue Do
                ElseIf num1 > num2 Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                ''# Is Non-numeric
                num1 = AscW(c1)
                num2 = AscW(c2)

                If num1 > num2 Then
                    Return 1
                Else
                    ' c1 and c2 differ here, so the two codes are never equal.
                    Return -1
                End If
            End If
        Loop

    End Function
End Class
