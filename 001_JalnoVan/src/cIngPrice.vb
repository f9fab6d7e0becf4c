' Loads a fixed-width ingredient price file into memory and exposes each record's fields by index.
' The caller sets PriceFileToRead and then calls ImportPriceFile. ImportPriceFile reads the file
' line by line and hands each non-empty line to ParseEachLine, which cuts the line into fields and
' appends a record to muaIngPrices, using miNoOfIngredients as the running count. After the
' import, miNoOfIngredients holds the record count on success or -1 on failure, and the indexed
' properties check each index against it through VerifyIngIndex. Failures are reported through the
' Boolean result, ErrorMessage and moException.
Option Strict On
Option Explicit On 

Imports System.IO

Public Class cIngPrice

    ''' <summary>
    ''' Record layout: a line starts with "IP" and then carries the plant code, ingredient code,
    ''' current price, old price, in-stock flag and add-on base price at these widths, in this
    ''' order, so a full record needs 2+5+8+12+12+1+12 = 52 characters.
    ''' </summary>
    Private Const msConst_IngPriceRecId As String = "IP"
    Private Const miConst_RecIdLength As Integer = 2
    Private Const miConst_PlantCodeLength As Integer = 5
    Private Const miConst_IngredientCodeLength As Integer = 8
    Private Const miConst_IngCurrentPriceLength As Integer = 12
    Private Const miConst_IngOldPriceLength As Integer = 12
    Private Const miConst_IngInStockLength As Integer = 1
    Private Const miConst_IngAddOnBasePriceLength As Integer = 12

    Private moGlobalGen As cGlobalGen
    Private moException As cException

    ''' <summary>
    ''' Serves as the append position while ParseEachLine runs; ImportPriceFile then sets it to the
    ''' array length on success or to -1 on failure.
    ''' </summary>
    Private miNoOfIngredients As Integer
    Private msErrorMsg As String
    Private msPriceFileToImport As String
    Private msLogName As String
    Private mbFirstLog As Boolean

    ''' <summary>
    ''' Holds one record's fields as the raw substrings cut from the line, so any padding inside a
    ''' field is kept and no value is converted to a number.
    ''' </summary>
    Private Structure IngredientPrice
        Friend sRecId As String
        Friend sPlantCode As String
        Friend sIngredientCode As String
        Friend sCurrentIngPrice As String
        Friend sOldPrice As String
        Friend sInStock As String
        Friend sAddOnBasePrice As String
    End Structure


    Private muaIngPrices() As IngredientPrice

    Public Enum IngredientStockStatus As Integer
        InStock = 0
        OutOfStock = 1
        NotTransferable = 2
    End Enum

    ''' <summary>
    ''' Must be set before ImportPriceFile; an unset or unopenable path makes File.Open throw, which
    ''' ImportPriceFile catches and turns into a False result.
    ''' </summary>
    Public WriteOnly Property PriceFileToRead() As String
        Set(value As String)

            msPriceFileToImport = value

        End Set
    End Property

    ''' <summary>
    ''' Default property, so an instance can be indexed directly to get the plant code; like the
    ''' other indexed properties, it returns an empty string for any index outside 0 to
    ''' NoOfIngredients - 1.
    ''' </summary>
    Default Public ReadOnly Property Plantcode(iIndex As Integer) As String
        Get
            Plantcode = ""
            If VerifyIngIndex(iIndex) = True Then
                Plantcode = muaIngPrices(iIndex).sPlantCode
            End If
        End Get
    End Property

    Public ReadOnly Property IngredientCode(iIndex As Integer) As String
        Get
            IngredientCode = ""
            If VerifyIngIndex(iIndex) = True Then
                IngredientCode = muaIngPrices(iIndex).sIngredientCode
            End If
        End Get
    End Property

    Public ReadOnly Property IngredientCurrentPrice(iIndex As Integer) As String
        Get
            IngredientCurrentPrice = ""
            If VerifyIngIndex(iIndex) = True Then
                IngredientCurrentPrice = muaIngPrices(iIndex).sCurrentIngPrice
            End If
        End Get
    End Property

    Public ReadOnly Property IngredientOldPrice(iIndex As Integer) As String
        Get
            IngredientOldPrice = ""
            If VerifyIngIndex(iIndex) = True Then
                IngredientOldPrice = muaIngPrices(iIndex).sOldPrice
            End If
        End Get
    End Property

    Public ReadOnly Property IngredientInStock(iIndex As Integer) As String
        Get
            IngredientInStock = ""
            If VerifyIngIndex(iIndex) = True Then
                IngredientInStock = muaIngPrices(iIndex).sInStock
            End If
        End Get
    End Property

    Public ReadOnly Property IngredientAddOnPrice(iIndex As Integer) As String
        Get
            IngredientAddOnPrice = ""
            If VerifyIngIndex(iIndex) = True Then
                IngredientAddOnPrice = muaIngPrices(iIndex).sAddOnBasePrice
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives -1 after a failed import, including a file with no non-empty lines, so check
    ''' ImportPriceFile's result before looping over records.
    ''' </summary>
    Public ReadOnly Property NoOfIngredients() As Integer
        Get
            NoOfIngredients = miNoOfIngredients
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' moException must exist before any import, because every Catch block here passes the
    ''' exception to it; the constructor calls this.
    ''' </summary>
    Private Sub InitCommonObjects()
        moGlobalGen = New cGlobalGen
        moException = New cException
    End Sub

    Private Sub CloseCommonObjects()
        moGlobalGen = Nothing
        moException = Nothing
    End Sub

    Private Function ValidateFile() As Boolean

        Dim bFileExists As Boolean = False
        Dim bFileOpen As Boolean = False

        Dim oIngFs As FileStream = Nothing

        Try

            oIngFs = Nothing


            If Not CheckFileExists(msPriceFileToImport, msErrorMsg) Then

                bFileExists = True
            Else
                bFileExists = False
            End If

        Catch ex As Exception

            moException.HandleException(ex)

        Finally

            If bFileOpen = True Then
                oIngFs.Close()
            End If

            oIngFs = Nothing

            ' Assigned in Finally so the function still returns False when an exception was
            ' handled above, since bFileExists keeps its initial value.
            ValidateFile = bFileExists

        End Try
    End Function

    Private Function VerifyIngIndex(iIngIndex As Integer) As Boolean
        VerifyIngIndex = True

        ' When miNoOfIngredients is -1 after a failed import, no index passes, so every property
        ' falls back to an empty string.
        If iIngIndex < 0 Or iIngIndex >= miNoOfIngredients Then
            VerifyIngIndex = False
        End If
    End Function

    Public Function ImportPriceFile() As Boolean

        Dim oIngFs As FileStream = Nothing
        Dim oStreamReader As StreamReader = Nothing

        Dim bOpenFile As Boolean = False

        Dim sCurLine As String = ""
        Dim lLineNumber As Long = 0

        Dim sJobCode As String = ""

        Dim bLineVerified As Boolean = False
        Dim bFuncRet As Boolean = False


        Try

            ' Reset first so a second import starts a fresh array instead of appending to the
            ' previous file's records.
            miNoOfIngredients = 0
            muaIngPrices = Nothing
            oIngFs = File.Open(msPriceFileToImport, FileMode.Open, FileAccess.Read)
            oStreamReader = New StreamReader(oIngFs)
            bOpenFile = True

            While Not (oStreamReader.EndOfStream)

                sCurLine = oStreamReader.ReadLine

                ' Blank lines are skipped and not counted; any other line must parse, or the whole
                ' import stops.
                If sCurLine <> "" Then

                    lLineNumber = lLineNumber + 1

                    bLineVerified = ParseEachLine(sCurLine, lLineNumber)

                    ' bFuncRet ends True only if the last non-empty line parsed. The first failure
                    ' exits the loop with False, which leaves the records parsed so far in the
                    ' array but hides them behind the -1 count below.
                    If bLineVerified = True Then
                        bFuncRet = True
                    Else
                        bFuncRet = False
                        Exit While
                    End If

                End If

            End While

            ' When bFuncRet is True, at least one line was appended, so muaIngPrices is not
            ' Nothing here; for example, three valid lines give a count of 3.
            If bFuncRet = True Then
                miNoOfIngredients = muaIngPrices.Length
            Else
                miNoOfIngredients = -1
            End If

        Catch ex As Exception

            bFuncRet = False

            moException.HandleException(ex)

        Finally

            If bOpenFile = True Then

                ' Closing the StreamReader also closes the FileStream under it, so oIngFs needs no
                ' separate Close.
                oStreamReader.Close()
                bOpenFile = False

            End If

            oStreamReader = Nothing
            oIngFs = Nothing

            ' Set in Finally so a caught exception still yields False.
            ImportPriceFile = bFuncRet

        End Try

    End Function

    Private Function ParseEachLine(sParsedLine As String, lLinenumber As Long) As Boolean

        Dim bLengthOK As Boolean = False
        Dim sRecId As String = ""
        Dim lCurColumnPos As Long = 0
        Dim iParsedLineLength As Integer = 0
        Dim iCurLimit As Integer = 0
        Dim iNewStartColumn As Integer = 0
        Dim iNewColumnLimit As Integer = 0

        Dim sNewPlantcode As String = ""
        Dim sNewIngCode As String = ""
        Dim sNewCurIngPrice As String = ""
        Dim sNewOldIngPriceString As String = ""
        Dim sNewInStockString As String = ""
        Dim sNewAddOnBasePrice As String = ""


        Try
            ' A line shorter than two characters makes Substring throw; the Catch below turns that
            ' into a False result with the error message set.
            sRecId = sParsedLine.Substring(0, miConst_RecIdLength)

            ' A line whose first two characters are not "IP" leaves bLengthOK False, so it also
            ' fails and stops the import.
            If sRecId = msConst_IngPriceRecId Then

                bLengthOK = True
                iParsedLineLength = sParsedLine.Length
                ' iNewStartColumn is where the next field begins and iCurLimit is where that field
                ' would end; each field is cut only when its end fits within the line. For a full
                ' record the limits checked are 7, 15, 27, 39, 40 and 52.
                iCurLimit = iNewStartColumn + miConst_RecIdLength
                iNewStartColumn = iNewStartColumn + miConst_RecIdLength
                iCurLimit = iCurLimit + miConst_PlantCodeLength

                If iCurLimit <= iParsedLineLength Then
                    sNewPlantcode = sParsedLine.Substring(iNewStartColumn, miConst_PlantCodeLength)
                    iNewStartColumn = iNewStartColumn + miConst_PlantCodeLength
                    iCurLimit = iCurLimit + miConst_IngredientCodeLength
                Else
                    lCurColumnPos = iNewStartColumn
                    bLengthOK = False
                    Exit Try
                End If

                If iCurLimit <= iParsedLineLength Then
                    sNewIngCode = sParsedLine.Substring(iNewStartColumn, miConst_IngredientCodeLength)
                    iNewStartColumn = iNewStartColumn + miConst_IngredientCodeLength
                    iCurLimit = iCurLimit + miConst_IngCurrentPriceLength
                Else
                    lCurColumnPos = iNewStartColumn
                    bLengthOK = False
                    Exit Try
                End If

                If iCurLimit <= iParsedLineLength Then
                    sNewCurIngPrice = sParsedLine.Substring(iNewStartColumn, miConst_IngCurrentPriceLength)
                    iNewStartColumn = iNewStartColumn + miConst_IngCurrentPriceLength
                    iCurLimit = iCurLimit + miConst_IngCurrentPriceLength
                Else
                    lCurColumnPos = iNewStartColumn
                    bLengthOK = False
                    Exit Try
                End If

                If iCurLimit <= iParsedLineLength Then
                    sNewOldIngPriceString = sParsedLine.Substring(iNewStartColumn, miConst_IngOldPriceLength)
                    iNewStartColumn = iNewStartColumn + miConst_IngOldPriceLength
                    iCurLimit = iCurLimit + miConst_IngInStockLength
                Else
                    lCurColumnPos = iNewStartColumn
                    bLengthOK = False
                    Exit Try
                End If

                If iCurLimit <= iParsedLineLength Then
                    sNewInStockString = sParsedLine.Substring(iNewStartColumn, miConst_IngInStockLength)
                    iNewStartColumn = iNewStartColumn + miConst_IngInStockLength
                    iCurLimit = iCurLimit + miConst_IngAddOnBasePriceLength
                Else
                    lCurColumnPos = iNewStartColumn
                    bLengthOK = False
                    Exit Try
                End If

                ' A 45-character line passes the checks up to 40 but fails here at 52, so it
                ' returns False. Characters after position 52 are ignored.
                If iCurLimit <= iParsedLineLength Then
                    sNewAddOnBasePrice = sParsedLine.Substring(iNewStartColumn, miConst_IngAddOnBasePriceLength)
                Else
                    lCurColumnPos = iNewStartColumn
                    bLengthOK = False
                    Exit Try
                End If


                If bLengthOK = True Then
                    ' Grows the array by one slot per accepted record and keeps the earlier ones;
                    ' miNoOfIngredients is the new slot's index until it is incremented below.
                    ReDim Preserve muaIngPrices(0 To miNoOfIngredients)
                    With muaIngPrices(miNoOfIngredients)
                        .sAddOnBasePrice = sNewAddOnBasePrice
                        .sCurrentIngPrice = sNewCurIngPrice
                        .sIngredientCode = sNewIngCode
                        .sInStock = sNewInStockString
                        .sOldPrice = sNewOldIngPriceString
                        .sPlantCode = sNewPlantcode
                        .sRecId = msConst_IngPriceRecId
                    End With

                    miNoOfIngredients = miNoOfIngredients + 1
                End If
            Else
            End If

        Catch ex As Exception

            bLengthOK = False

            moException.HandleException(ex)

        Finally

            ' Every failure path, whether a short line, a wrong record id or an exception, sets
            ' the same message naming the file.
            If Not bLengthOK Then
                msErrorMsg = GetLangString("Invalid Price File:-" & msPriceFileToImport)
            End If

            ParseEachLine = bLengthOK

        End Try

    End Function


    ''' <summary>
    ''' Creates the helper objects the Catch blocks depend on, so an instance is ready for
    ''' ImportPriceFile as soon as it is constructed.
    ''' </summary>
    Public Sub New()
        InitCommonObjects()

    End Sub

End Class
