Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports PriroZo
Imports System.Data.OleDb

Partial Public Class cImportExportFeeds
    Inherits cFeed
    'All global variables

    ''' <summary>
    ''' Callers subscribe once to ImportFeedData to receive messages from both the import and
    ''' master-feed services.
    ''' </summary>
    Public Delegate Sub ImportFeedDataEventHandler(ByVal sFeed As String)

    Private mColMatchingFeed As New Collection(Of ImportedFeedsDetails)
    Private mColMisMatchFeeds As New Collection(Of ImportedFeedsDetails)

    Private Structure ChemComponents
        Public sChemicalComponent As String
        Public sGroupName As String
    End Structure

    Private Structure ComponentDetails
        Public StartColIndex As Integer
        Public EndRowIndex As Integer
    End Structure

    Private Structure ImportedFeedsDetails
        Public oFeedDetails As cFeed.FeedDetails
        Public bIsMatchingFeed As Boolean
        Public sMillToImport As String
        Public oColMillToTransfer As Collection(Of String)
        Public iImportedIngIndex As Integer
        Public iFeedIndex As Integer
        Public bIsFeedNameAssignedToMisMatchCol As Boolean
        Public iMaterFeedIndexAssigned As Integer
    End Structure

    'Constructor for Class
    Public Sub New(ByVal bFetchMasterFeeds As Boolean)
        InitializeCommonObject()
        mbFetchMasterAlways = bFetchMasterFeeds
    End Sub

    ''' <summary>
    ''' Setting a WithEvents field to Nothing detaches its handlers, so no more messages are relayed
    ''' after this.
    ''' </summary>
    Friend Sub CloseCommonObjects()
        moGlobalGen = Nothing
        moException = Nothing
        moImportFeed = Nothing
        moMasterFeeds = Nothing
    End Sub

    ' This event gets fired when moImportFeed[as part of it's own Class] Raises a "DisplayProcessing" event.
    ' We will Listen to all the Events raised by moImportFeed and simply retrasnmit them from here.
    Private Sub moImportFeed_DisplayProcessing(ByVal sMessage As String) Handles moImportFeed.DisplayProcessing
        RaiseEvent ImportFeedData(sMessage)
    End Sub

    ' This event gets fired when moMasterFeeds [as part of it's own Class] Raises a "DisplayMessage" event.
    ' We will Listen to all the Events raised by moMasterFeeds and simply retrasmit them from here.
    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        RaiseEvent ImportFeedData(sMessage)
    End Sub

    ''' <summary>
    ''' Resolves a formula variable by finding its mapping row and reading the matching value of the
    ''' ingredient being imported. For XML imports the variable name is looked up as it stands. For
    ''' other sources its first character is dropped first.
    ''' </summary>
    Private Sub moExpressionSolver_GetVariableValue(ByVal sVariableName As String, ByRef sVariableValue As String) Handles moExpressionSolver.GetVariableValue
        Dim sQuery As String = ""
        Dim sValue As String = ""
        Dim rDataRow() As DataRow = Nothing
        Dim bIsPriceComponent As Boolean = False
        Try

        If muImportDataFrom = ImportExportData.XML Then
            sQuery = "ImportedComponent = " & moGlobalGen.QuotedString(sVariableName, False)
        Else
            If sVariableName <> "" Then
                ' For example, "X12" is looked up as "12". An empty name leaves sValue empty, so
                ' the query looks for an empty ImportedComponent.
                sValue = sVariableName.Substring(1, sVariableName.Length - 1)
            End If
            sQuery = "ImportedComponent = " & moGlobalGen.QuotedString(sValue, False)
        End If
        ' Column 1 holds the key compared against the imported nutrient code or number, and column
        ' 5 holds the group. When no row matches, both fields are cleared.
        rDataRow = moMappingComponents.Select(sQuery)
        If rDataRow.Length > 0 Then
            msJALNENEXCompName = rDataRow(0)(1)
            msGrpName = rDataRow(0)(5)
        Else
            msJALNENEXCompName = ""
            msGrpName = ""
        End If
        ' A component in the "Price" group makes ReturnComponentValue return the ingredient price
        ' instead of a nutrient value.
        If msGrpName = "Price" Then
            bIsPriceComponent = True
        Else
            bIsPriceComponent = False
        End If
        ' The Single result is converted to a string implicitly, which Option Strict Off allows.
        sVariableValue = ReturnComponentValue(bIsPriceComponent)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            rDataRow = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the value of msJALNENEXCompName for the current imported ingredient. It returns 0
    ''' when no nutrient matches or an exception is caught.
    ''' </summary>
    Private Function ReturnComponentValue(Optional ByVal bGetPrice As Boolean = False) As Single
        Dim iCount As Integer = 0
        Dim sSolverValue As String = ""
        Dim sSearchString As String = ""
        Dim iOpenIndex As Integer = 0
        Dim iCloseIndex As Integer = 0
        Dim iNameLength As Integer = 0
        Dim nValue As Single = 0
        Dim bIsFirstValue As Boolean = False
        Dim iComponentIndex As Integer = 0
        Dim sCombinedComp() As String = Nothing
        Dim sCombindedCompVal() As String = Nothing
        Dim sCompName As String = ""
        Dim bMontherComp As Boolean = False
        Dim iCntr As Integer = 0

        Try

        ' The ingredient is taken from muImportedFeedDetails, so that must be set before the
        ' expression is solved.
        iComponentIndex = muImportedFeedDetails.iImportedIngIndex
        If muImportDataFrom = ImportExportData.XML Then
            With moImportFeed
                For iCount = 0 To moImportFeed.NoOfNutriennts(iComponentIndex) - 1
                    ' XML sources match on the nutrient code and other sources on the nutrient
                    ' number as text. The first match wins.
                    If .NutrientCode(iComponentIndex, iCount) = msJALNENEXCompName Then
                        nValue = .NutrientValue(iComponentIndex, iCount)
                        Exit For
                    End If
                Next
            End With
        Else
            With moImportFeed
                For iCount = 0 To moImportFeed.NoOfNutriennts(iComponentIndex) - 1
                    If .NutrientNo(iComponentIndex, iCount).ToString = msJALNENEXCompName Then
                        nValue = .NutrientValue(iComponentIndex, iCount)
                        Exit For
                    End If
                Next
            End With
        End If
        ' The price replaces any nutrient value found above.
        If bGetPrice = True Then
            nValue = moImportFeed.IngredientPrice(iComponentIndex)
        End If

        Catch ex As Exception
            nValue = 0
            moException.HandleException(ex)
        Finally
            ' The assignment sits in Finally so the caller gets 0 rather than an exception when
            ' the lookup fails.
            ReturnComponentValue = nValue
        End Try
    End Function

    Private Sub moExpressionSolver_ShowProcessingStatus(ByVal sStatus As String) Handles moExpressionSolver.ShowProcessingStatus

    End Sub

End Class
