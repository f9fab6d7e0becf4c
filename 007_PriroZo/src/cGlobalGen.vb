' Shared helpers for form setup, reading typed values from the first table of a DataSet, building
' SQL literals and converting numbers between decimal separators. Each instance owns a cException,
' and every instance method's Try block hands its exception to it, so these failures are reported
' rather than thrown. The typed DataSet readers turn the cell into a string and pass it through
' the matching tolerant converter (CInt1, CLng1, CSng1, cDate1 or cBool1). The shared separator
' functions fill gsDecimalSymbol from the current culture when it is first needed and reuse it
' afterwards.
Imports System.Runtime.InteropServices


<ComClass("D4BDFCA1-13D2-4226-8745-A16C79284B53", "2D6B95A1-626A-44a5-8370-D283AF906A4B", "F8CB9BF9-9591-4d15-8A8D-B9ECDB8D06C7")> _
Public Class cGlobalGen
    ''' <summary>
    ''' Decimal separator of the current culture, shared by all instances. It starts as Nothing,
    ''' which VB compares equal to "", and is filled only once, so later culture changes are not
    ''' picked up.
    ''' </summary>
    Public Shared gsDecimalSymbol As String

    Public Const ClassId As String = "D4BDFCA1-13D2-4226-8745-A16C79284B53"
    Public Const InterfaceId As String = "2D6B95A1-626A-44a5-8370-D283AF906A4B"
    Public Const EventsId As String = "F8CB9BF9-9591-4d15-8A8D-B9ECDB8D06C7"

    ''' <summary>
    ''' Receives the exceptions caught below; callers can set its ShowMessage and WriteToLog through
    ''' the Exception property.
    ''' </summary>
    Private moException As New cException

    Public ReadOnly Property Exception() As cException
        Get
            Exception = moException
        End Get
    End Property


    ''' <summary>
    ''' Adds a backslash only when sPath lacks one: "C:\a" and "C:\a\" both give "C:\a\b.txt" for
    ''' "b.txt", and an empty path gives "\b.txt".
    ''' </summary>
    Public Function GetFilename(ByVal sPath As String, ByVal sFileName As String) As String

        If (Right(sPath, 1) = "\") Then
            GetFilename = sPath & sFileName
        Else
            GetFilename = sPath & "\" & sFileName
        End If
    End Function

    ''' <summary>
    ''' Clears only the form's caption and its direct child controls; controls nested inside
    ''' containers keep their text.
    ''' </summary>
    Public Sub ClearCaptionsAndTooltips(ByRef currform As Form)

        Dim c As Control
        Dim t As New ToolTip

        Try

            currform.Text = ""

            For Each c In currform.Controls

                c.Text = ""
                t.SetToolTip(c, "")

            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Recurses through every descendant of Control but leaves the font of Control itself alone.
    ''' Each font is rebuilt in points from sFontName and nFontSize, keeping bold and dropping any
    ''' other style. nFontChar becomes the GDI character-set byte, so a value that does not fit a
    ''' Byte throws, ends the loop it occurs in, and goes to HandleException.
    ''' </summary>
    Public Sub SetFontForAllControls(ByRef Control As Control, ByVal sFontName As String, ByVal nFontChar As Single, ByVal nFontSize As Single)

        Dim oControl As Control
        Dim oFont As Font

        Try

            For Each oControl In Control.Controls
                If oControl.Font.Bold Then
                    oFont = New Font(sFontName, nFontSize, FontStyle.Bold, GraphicsUnit.Point, CByte(nFontChar))
                Else
                    oFont = New Font(sFontName, nFontSize, FontStyle.Regular, GraphicsUnit.Point, CByte(nFontChar))
                End If
                oControl.Font = oFont
                If oControl.Controls.Count > 0 Then SetFontForAllControls(oControl, sFontName, nFontChar, nFontSize)
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads column iFieldNumber of row iRowNumber in the first table; concatenating with "" turns
    ''' the cell into a string. sValue is reset first, so a Nothing DataSet or a bad table, row or
    ''' column leaves "".
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef sValue As String, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Dim dr As DataRow
        sValue = ""

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                sValue = "" & dr.Item(iFieldNumber)

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Works like the column-number form but looks the column up by name. An unknown name throws,
    ''' goes to HandleException and leaves sValue as "".
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef sValue As String, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal sFieldName As String)

        Dim dr As DataRow
        sValue = ""
        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                sValue = "" & dr.Item(sFieldName)

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' iValue is reset to 0 and then set through CInt1, so an empty or non-numeric cell gives 0.
    ''' CInt rounds half to even, so "2.5" gives 2 and "3.5" gives 4. A number beyond Integer range
    ''' throws, is handled, and leaves 0.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef iValue As Integer, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Dim dr As DataRow
        iValue = 0
        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                iValue = Me.CInt1("" & dr.Item(iFieldNumber))
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Public Sub DataSet_GetFieldValue(ByRef iValue As Integer, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal sFieldName As String)

        Dim dr As DataRow
        iValue = 0
        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                iValue = Me.CInt1("" & dr.Item(sFieldName))
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the String and Integer forms, this reader and the Single, Date and Boolean readers do
    ''' not reset their output. When ds is Nothing or reading fails, the caller's previous value is
    ''' kept.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef lValue As Long, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Dim dr As DataRow
        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                lValue = Me.CLng1("" & dr.Item(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Public Sub DataSet_GetFieldValue(ByRef lValue As Long, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal sFieldName As String)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                lValue = Me.CLng1("" & dr.Item(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Public Sub DataSet_GetFieldValue(ByRef nValue As Single, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                nValue = Me.CSng1("" & dr.Item(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Public Sub DataSet_GetFieldValue(ByRef nValue As Single, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal sFieldName As String)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                nValue = Me.CSng1("" & dr.Item(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' cDate1 gives the default Date (1 January of year 1) for an empty or unparseable cell.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef dtValue As DateTime, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                dtValue = Me.cDate1("" & dr.Item(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Public Sub DataSet_GetFieldValue(ByRef dtValue As DateTime, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal sFieldName As String)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                dtValue = Me.cDate1("" & dr.Item(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' cBool1 turns "" into False and converts "True", "False" and numeric text. Any other text
    ''' throws and leaves bValue unchanged.
    ''' </summary>
    Public Sub DataSet_GetFieldValue(ByRef bValue As Boolean, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal iFieldNumber As Integer)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                bValue = Me.cBool1("" & dr.Item(iFieldNumber))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Public Sub DataSet_GetFieldValue(ByRef bValue As Boolean, ByVal ds As DataSet, _
                                    ByVal iRowNumber As Integer, ByVal sFieldName As String)

        Dim dr As DataRow

        Try

            If Not ds Is Nothing Then

                dr = ds.Tables(0).Rows(iRowNumber)

                bValue = Me.cBool1("" & dr.Item(sFieldName))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a SQL literal in single quotes, and Nothing or whitespace-only input gives the bare
    ''' word Null. Other text is trimmed unless bDoNotStrip is True, and each single quote is
    ''' doubled, so "O'Brien" gives 'O''Brien'.
    ''' </summary>
    Public Function QuotedString(ByVal sStr As String, Optional ByVal bDoNotStrip As Boolean = False) _
                                        As String

        Dim sQuote As String = "'"
        Dim sQuotedString As String = ""
        Dim sTmpStr As String
        Dim sChar As String
        Dim i As Integer
        Dim iLen As Integer

        If Not sStr Is Nothing Then

            sTmpStr = sStr.Trim()
            If String.IsNullOrEmpty(sTmpStr) = True Then
                QuotedString = "Null"
            Else

                ' This early exit tests and returns the original sStr, so numeric or date text is
                ' quoted untrimmed and without quote doubling: " 12 " comes back as ' 12 '.
                If IsNumeric(sStr) Or IsDate(sStr) Then
                    QuotedString = sQuote & sStr & sQuote
                    Exit Function
                End If

                ' Avoid the trimming value for QuotedString function

                If bDoNotStrip = False Then 'By default trim spaces
                    sStr = sStr.Trim()
                End If

                sQuotedString = ""

                If InStr(1, sStr, "'") > 0 Then

                    iLen = Len(sStr)

                    For i = 1 To iLen
                        sChar = Mid(sStr, i, 1)
                        If sChar = "'" Then sChar = sChar & sChar
                        sQuotedString = sQuotedString & sChar
                    Next i

                Else
                    sQuotedString = sStr
                End If

                QuotedString = sQuote & sQuotedString & sQuote

            End If
        Else
            QuotedString = "Null"
        End If

    End Function

    ''' <summary>
    ''' Returns 0 for Nothing, empty or non-numeric input instead of throwing. Numeric input that
    ''' overflows Integer still throws from CInt.
    ''' </summary>
    Public Function CInt1(ByVal vTemp As Object) As Integer

        If vTemp Is Nothing Then
            CInt1 = 0
        ElseIf vTemp.ToString() = "" Then
            CInt1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CInt1 = 0
        Else
            CInt1 = CInt(vTemp)
        End If
    End Function

    ''' <summary>
    ''' Uses the same scheme for Long, but ToString is called on vTemp first, so it must not be
    ''' Nothing. CDbl1 and CSng1 below follow the same rules.
    ''' </summary>
    Public Function CLng1(ByVal vTemp As Object) As Long

        If vTemp.ToString() = "" Then
            CLng1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CLng1 = 0
        Else
            CLng1 = CLng(vTemp)
        End If

    End Function

    Public Function CDbl1(ByVal vTemp As Object) As Double

        If vTemp.ToString() = "" Then
            CDbl1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CDbl1 = 0
        Else
            CDbl1 = CDbl(vTemp)
        End If

    End Function

    ''' <summary>
    ''' Returns the default Date when the text is empty or not a date, because the result is
    ''' assigned only when IsDate accepts it.
    ''' </summary>
    Public Function cDate1(ByVal vTemp As Object) As Date

        If vTemp.ToString() <> "" Then
            If IsDate(vTemp) Then cDate1 = CDate(vTemp)
        End If

    End Function

    Public Function CSng1(ByVal vTemp As Object) As Single

        If vTemp.ToString() = "" Then
            CSng1 = 0
        ElseIf Not IsNumeric(vTemp) Then
            CSng1 = 0
        Else
            CSng1 = CSng(vTemp)
        End If

    End Function

    ''' <summary>
    ''' Empty text gives False, the 0 converted. Otherwise CBool accepts the words True and False
    ''' and numbers, with nonzero meaning True, and it throws on any other text.
    ''' </summary>
    Public Function cBool1(ByVal vTemp As Object) As Boolean

        If vTemp.ToString() = "" Then
            cBool1 = 0
        Else
            cBool1 = CBool(vTemp)
        End If

    End Function

    ''' <summary>
    ''' This function used to get Decimal symbol info
    ''' </summary>
    Private Shared Function GetDecimalSymbol() As Boolean

        Dim bReturn As Boolean = True
        Try

            ' On failure the field is left as it was and the function returns False.
            gsDecimalSymbol = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Catch ex As Exception
            bReturn = False
        Finally
            GetDecimalSymbol = bReturn
        End Try
    End Function

    ''' <summary>
    ''' This function or code is used to Replace Decimal symbol information
    ''' </summary>
    Public Shared Function ReplaceDecimalSymbol(ByRef sChangeValue As String) As Boolean

        Dim bReturn As Boolean = True
        Dim ssTemp As String
        Try
            If gsDecimalSymbol = "" Then
                cGlobalGen.GetDecimalSymbol()
            End If
            ' Replaces every "." in place with the culture separator, so with "," the value "3.5"
            ' becomes "3,5". The function returns False only if this throws, for example on
            ' Nothing, and sChangeValue is then left unchanged.
            ssTemp = sChangeValue.Replace(".", gsDecimalSymbol)
            sChangeValue = ssTemp
        Catch ex As Exception
            bReturn = False
        Finally
            ReplaceDecimalSymbol = bReturn
        End Try
    End Function

    ''' <summary>
    ''' This function is used to change the Decimal sysmbol to "." in en-US format
    ''' </summary>
    Public Shared Function ReplaceDecimalInenUS(ByVal sChangeValue As String) As String

        Dim bReturn As Boolean = True
        Dim sValueInENUS As String = ""
        Try
            If gsDecimalSymbol = "" Then
                cGlobalGen.GetDecimalSymbol()
            End If
            ' Does the reverse of ReplaceDecimalSymbol: every culture separator becomes ".", so
            ' with "," the value "3,5" gives "3.5". Failure returns "" rather than the input,
            ' because sValueInENUS starts empty.
            sValueInENUS = sChangeValue.Replace(gsDecimalSymbol, ".")
        Catch ex As Exception
            bReturn = False
        Finally
            ReplaceDecimalInenUS = sValueInENUS
        End Try
    End Function

    ''' <summary>
    ''' Converts from the separator the culture does not use. With "." as the separator, "," is
    ''' replaced by ".", so "3,5" gives "3.5". With any other separator, "." is replaced by it, so
    ''' "3.5" gives "3,5" under ",". Returns "" if the replacement throws.
    ''' </summary>
    Public Shared Function ReplaceDecimalSymbolByRS(ByVal sChangeValue As String) As String
        Dim bReturn As Boolean = True
        Dim sTemp As String
        Dim sValueInRS As String = ""
        sTemp = "."
        Try

            If gsDecimalSymbol = "" Then
                cGlobalGen.GetDecimalSymbol()
            End If
            If gsDecimalSymbol = "." Then
                sTemp = ","
            Else
                sTemp = "."
            End If

            sValueInRS = sChangeValue.Replace(sTemp, gsDecimalSymbol)

        Catch ex As Exception
            bReturn = False
        Finally
            ReplaceDecimalSymbolByRS = sValueInRS
        End Try
    End Function

End Class
