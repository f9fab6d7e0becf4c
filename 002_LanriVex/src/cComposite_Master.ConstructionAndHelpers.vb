Imports ZenroMex
Imports PriroZo
Imports JalnoVan

Partial Public Class cComposite_Master
    Inherits cComposite


    'Calculation of the Composite class'
    Public Sub New()
        InitializeCommonObject()
    End Sub

    'Calculation for the Diff options
    Public Enum CalculationAsPer
        AsDM = 0
        AsFed = 1
    End Enum

    Private Structure MasterCompositesDetails
        Dim iCompositeIndex As Integer
        Dim nCompositePrice_AsDM As Single
        Dim nCompositePrice_AsFED As Single
        Dim oFeedDatatable As DataTable
        Dim bIsCompositeEdited As Boolean '-- 26Ago 2013 - DONT MISS --- if comp is already idexed - dont index again unless any change happens
        Dim dtCompositeStoredDate As DateTime '--- store date and time when compositew as last calclualted -- for DONT MISS
        Dim oCompFeedDetails As cCompositeFeed
        Dim nBatchWeight As Single
        Dim bBatchWeightFed As Single
        Dim bCompositeAsFeedsaved As Boolean
        Dim bCompSaved As Boolean            '-- need to know if composite saved - to disbale delete button
        Dim sLab As String                  '--- STARTS-----------Dec2010
        Dim sLabSampleID As String
        Dim dtSubmissionDate As DateTime
        Dim sTAG_ID As String
        Dim sALT_ID_1 As String
        Dim sALT_ID_2 As String
        Dim sALT_ID_3 As String
        Dim sALT_ID_4 As String                          '--- ENDS--------
        Dim sProduct_Type As String
        '''''---NEW CHANGES ---THIRD PARTY 16FEB2014----START---''
        Dim bDisplayCompositeNutrientSpec As Boolean

        '''''---NEW CHANGES ---THIRD PARTY 16FEB2014----END---
    End Structure

    'All Private Variable Declaration'
    Private mColMasterComposites As System.Collections.ObjectModel.Collection(Of MasterCompositesDetails) = New System.Collections.ObjectModel.Collection(Of MasterCompositesDetails)
    Private msErrorMessage As String = ""
    Private mnTotalBatchWeight As Single = 0.0
    Private mnTotalBatchWeight_FED As Single = 0.0

    Private msMillIDToGetComposite As String = "" ' to store Mill ID to import composite based on the parameter in SSIFbmSystemSettings Table
    Private mbDoNotSaveCompoaiteAsFeed As Boolean = True

    ' Path of Library used for Import-export
    Private msJALNENEXLibraryPath As String = ""
    'To get the default Mill in configuration file  ---------STARTS-------Dec 16 2011
    Private mbMillIDFieldIsPresentInLibrary As Boolean = False
    Private mbSaveFeedsToMasterFeedbank As Boolean = False
    Private mbDoCalculationForReport As Boolean = False
    Private miCurrentCompLevel As Integer = 0 'Starts with Zero. Done for the Export-Import from Levels Deep
    Private mbIncludeCompositewithinComposites As Boolean = False
    Private msLogFileName As String = "" 'Log file name for the Import
    Private msDefaultProductType As String = ""
    Private mbImportMixInMix As Boolean = False '-- to import Mixure in Mixture

    'To get the default Mill to  Import Composite based on that Mill
    Private Function GetDefaultMill() As String
        Dim oDefaultMill As cMill 'Mill object initializing variable
        Dim iMillIndex As Integer '/For looping
        GetDefaultMill = ""

        Try
            oDefaultMill = New cMill

            If oDefaultMill.GetMills(True) Then
                'Check if a Mill has been configured as default
                'Finding out the default one and storing it as the default Mill
                For iMillIndex = 0 To oDefaultMill.NoOfMills - 1
                    ' Only the first mill flagged default, in list order, is taken.
                    If oDefaultMill.IsMillSetAsDefault(iMillIndex) = True Then
                        '-Get what is configured as Default----
                        msDefaultMill = oDefaultMill.MillID(iMillIndex)
                        ''Exit once the default is found
                        Exit For
                    End If
                Next
            Else        'No Mills found meaning user hacking

            End If
        Catch ex As Exception
            ' An error while reading mills is not passed to moException, and msDefaultMill is left
            ' as it was.
            GetDefaultMill = ""
        End Try
    End Function

    ''To get the default Product Type to Import Composite based on that Product Type
    Private Function GetDefaultProductType() As String
        Dim oDefaultProduct As cProductTypes 'ProductTypes Object Object initializing variable
        Dim iProductTypeIndex As Integer '/For looping
        GetDefaultProductType = ""

        Try
            oDefaultProduct = New cProductTypes

            If oDefaultProduct.GetProductTypes(True) Then
                'Check if Product Type has been configured as default
                'Finding out the default one and storing it as the default Product Type
                For iProductTypeIndex = 0 To oDefaultProduct.NoOfProductTypes - 1
                    If oDefaultProduct.IsProductTypeSetAsDefault(iProductTypeIndex) = True Then
                        '-Get what is configured as Default----
                        msDefaultProductType = oDefaultProduct.ProductTypeID(iProductTypeIndex)
                        ''Exit once the default is found
                        Exit For
                    End If
                Next
            Else    'No Product Types found

            End If
        Catch ex As Exception
            GetDefaultProductType = ""
        End Try
    End Function

    Private Function GetActualAsDMFeedAmount(ByVal dPercentageValue As Single, ByVal nBtachWeight As Single) As Single
        GetActualAsDMFeedAmount = 0.0
        Dim nTempAmt As Single = 0.0
        Try
            ' Example: 25 percent of a 400 batch weight gives 100. The "/" operator divides in
            ' floating point, so percentages below 100 are not truncated to zero.
            nTempAmt = dPercentageValue / 100 * nBtachWeight

            GetActualAsDMFeedAmount = nTempAmt

        Catch ex As Exception
            GetActualAsDMFeedAmount = 0.0
            moException.HandleException(ex)
        End Try
    End Function

    Private Function GetActualAsFedFeedAmount(ByVal nPercentageValue As Single) As Single
        GetActualAsFedFeedAmount = 0.0
        Dim nTemp As Single = 0.0
        Try
            'Amt = Percentage* Batch Weight//100
            nTemp = nPercentageValue / 100 * mnTotalBatchWeight_FED

            GetActualAsFedFeedAmount = nTemp
        Catch ex As Exception
            GetActualAsFedFeedAmount = 0.0
            moException.HandleException(ex)
        End Try
    End Function

    Private Function ValidateCompositeIndex(ByVal iCompIndex As Integer) As Boolean
        Dim bOk As Boolean = False
        Try
            bOk = True
            ' Valid indexes run from 0 to Count - 1, so an empty collection rejects every index.
            ' After DestroyCommonObject the collection is Nothing, and the check then raises and
            ' returns False with message 66.
            If (iCompIndex < 0) Or (iCompIndex >= mColMasterComposites.Count) Then
                bOk = False
            End If
        Catch exp As Exception
            bOk = False
            msErrorMessage = mGlobal.GetLangString(66)
            moException.HandleException(exp)
        Finally
            ValidateCompositeIndex = bOk
        End Try
    End Function

    'for checking if Feed index is out of bond or not
    Private Function ValidateCompFeedIndex(ByVal iCompIdx As Integer, ByVal iFeedIdx As Integer) As Boolean
        Dim bOk As Boolean = False
        Try
            bOk = True
            If ValidateCompositeIndex(iCompIdx) Then
                ' The composite index is checked first, so Item(iCompIdx) is only reached for an
                ' existing composite. A composite whose oCompFeedDetails is Nothing raises here
                ' and is reported as invalid with message 70.
                If (iFeedIdx < 0) Or (iFeedIdx >= mColMasterComposites.Item(iCompIdx).oCompFeedDetails.NoOfFeedsInComposites) Then
                    bOk = False
                End If
            Else
                bOk = False
            End If
        Catch exp As Exception
            bOk = False
            msErrorMessage = mGlobal.GetLangString(70)
            moException.HandleException(exp)
        Finally
            ValidateCompFeedIndex = bOk
        End Try
    End Function

    Private Sub InitializeCommonObject()
        Dim oFeedMas As cFeed_Master

        oFeedMas = New cFeed_Master()
        moFeedTable = oFeedMas.GetCloneTableForFeedsDeleted()

        moGlobalGen = New cGlobalGen
        ' moException must exist before any other method runs, because every Catch block calls
        ' HandleException on it.
        moException = New cException
    End Sub

    Private Sub DestroyCommonObject()
        moFeedTable = Nothing
        moGlobalGen = Nothing
        moException = Nothing
        moMillIdsToGetComposites = Nothing
        moCompositeData = Nothing
        moCompositeDataToGet = Nothing
        moDummyDataTable = Nothing
        ' From here on, index validation fails through its exception path, and any method using
        ' moException in a Catch block raises again.
        mColMasterComposites = Nothing
        moFeedTable = Nothing
    End Sub


    Public Delegate Sub ShowMessageEventHandler(ByVal sMessage As String)

    Private Function CalculateEachChemicalComponetValue_Vitamines(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer, ByVal nNutValue As Single, ByVal nMineralValueOfComponent_Feed As Single) As Single
        'This Function will return the value after calculating the Amount'
        'which will be calculated based on the percentage value of the feed and the Present value'

        CalculateEachChemicalComponetValue_Vitamines = 0.0
        Dim nTemp As Single = 0.0
        Dim nTempAmt As Single = 0.0
        Try
            ' The amount column depends on muDoCalculationFor, which stays AsDM until it is set
            ' otherwise.
            If muDoCalculationFor = CalculationAsPer.AsDM Then
                nTempAmt = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedAmount_DM(iFeedIndex) * nMineralValueOfComponent_Feed
            Else
                nTempAmt = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedAmount_AsFed(iFeedIndex) * nMineralValueOfComponent_Feed
            End If

            ' Example: an amount of 50 times a component value of 2 gives 100, and a nutrient
            ' value of 10 percent then gives 10.
            nTemp = nTempAmt * (nNutValue / 100)
            CalculateEachChemicalComponetValue_Vitamines = nTemp

        Catch ex As Exception
            ' The indexes are not validated in this function. Any exception gives 0 and is
            ' reported through moException.
            CalculateEachChemicalComponetValue_Vitamines = 0.0
            moException.HandleException(ex)
        End Try
    End Function

End Class
