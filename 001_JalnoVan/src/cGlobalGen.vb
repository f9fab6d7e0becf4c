''' <summary>
''' Converts loosely typed values to Date, Double, Integer or Single. Instead of throwing, each
''' returns a default when the value's text is empty or cannot be converted: Nothing for a date,
''' zero for numbers.
''' </summary>
Friend Class cGlobalGen

    Public Function cDate1(ByVal vTemp As Object) As Date

        ' Nothing for a Date is its minimum value, and that is what callers get for empty or
        ' unparsable input.
        cDate1 = Nothing
        If vTemp.ToString <> "" Then
            If IsDate(vTemp) Then
                cDate1 = CDate(vTemp)
            End If
        End If

    End Function

    Public Function CDbl1(ByVal vTemp As Object) As Double
        If vTemp.ToString = "" Then
            CDbl1 = CDbl(0)
        ElseIf Not IsNumeric(vTemp) Then
            CDbl1 = CDbl(0)
        Else
            CDbl1 = CDbl(vTemp)
        End If
    End Function

    Public Function CInt1(ByVal vTemp As Object) As Integer
        ' Only this converter tests for Nothing first, returning 0.
        If vTemp Is Nothing Then
            CInt1 = 0
        ElseIf vTemp.ToString = "" Then
            CInt1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CInt1 = 0
        Else
            ' CInt rounds halves to even, so "2.5" gives 2 and "3.5" gives 4.
            CInt1 = CInt(vTemp)
        End If
    End Function

    Public Function CSng1(ByVal vTemp As Object) As Single
        If vTemp.ToString = "" Then
            CSng1 = CSng(0)
        ElseIf Not IsNumeric(vTemp) Then
            CSng1 = CSng(0)
        Else
            CSng1 = CSng(vTemp)
        End If
    End Function

End Class
