' Builds the SQL text that inserts or updates a row of CompositeFeeds_Chemical_III, which ties one
' composite to one of its feeds, and holds per-composite state in a private collection of
' structures. The composite's identity comes from CompositeSourceID, CompositeMillID and
' CompositeName at the composite index. The feed's identity comes from the oFeeds of the
' collection entry at that same index. The company id fills both source columns. The collection
' must already hold an entry with a non-null oFeeds at each index passed in.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.ObjectModel


Partial Public Class cComposite_UserFeedbank
    Inherits cComposite

    Public Delegate Sub DisplayMessageEventHandler(ByVal sMesage As String)
    Public Delegate Sub ShowMessageEventHandler(ByVal sMessage As String)

    ''' <summary>
    ''' One entry per composite, addressed by the same zero-based index as CompositeName; because
    ''' entries are structures, an item read from here is a copy, so editing a field means reading
    ''' it, changing the copy and assigning it back.
    ''' </summary>
    Private mColUserFeedbankComposites As Collection(Of UserFeedbankComposites) = New Collection(Of UserFeedbankComposites)
    Private msErrorMessage As String = ""

    'Property variables:
    Dim mdTotalBatchWeight As Single = 0
    Dim mdTotalBatchWeight_FED As Single = 0


    Dim msMillIDToGetComposite As String = ""

    Dim mnFeedBankVersion As Single = 0

    ''' <summary>
    ''' Per-composite bundle of the composite's feeds, its feed table, pricing flags and lab sample
    ''' identity fields.
    ''' </summary>
    Private Structure UserFeedbankComposites
        Dim iCompositeIndex As Integer
        Dim daFeedPercentageValue() As Single
        Dim bIsWorkingPriceSet As Boolean
        Dim oFeeds As cCompositeFeed
        Dim oFeedDatatable As DataTable

        Dim bIsCompositeEdited As Boolean
        Dim dCompositePrice As Single
        Dim oFeedChemicalComp As cFeedChemicalComponent
        Public sLab As String
        Public sLabSampleID As String
        Public dtSubmissionDate As Date
        Public sTAG_ID As String
        Public sALT_ID_1 As String
        Public sALT_ID_2 As String
        Public sALT_ID_3 As String
        Public sALT_ID_4 As String
        Public sProduct_Type As String
        Public sJALNENEX_Name As String
        Public dtJALNENEX_CreateDate As DateTime


    End Structure

    ''' <summary>
    ''' Writes an INSERT when bAdd is True, otherwise an UPDATE, into the ByRef string. It returns
    ''' True only if the text was fully built. An out-of-range index or a Nothing oFeeds raises an
    ''' exception, which is handled here and gives False. The string then keeps the caller's earlier
    ''' value, so callers must check the result before running it.
    ''' </summary>
    Private Function GenerateSQLFor_FeedChemicalComponentsIII(ByRef sFeedsChemicalCompIIISQL As String,
                                                         ByVal iCompIndex As Integer,
                                                         ByVal iFeedIndex As Integer,
                                                         ByVal bAdd As Boolean) As Boolean
        Dim bFunctionReturnValue As Boolean = False

        Try
            ' The INSERT fills only the eight identity columns, with the company id in both Source
            ' and FeedSource.
            If bAdd Then
                sFeedsChemicalCompIIISQL = "INSERT INTO CompositeFeeds_Chemical_III" &
                    "(Source, SourceID, Mill_ID, CompositeName," &
                    "FeedSource,FeedsourceID,FeedName,FeedMill_ID) " &
                "VALUES (" & _
                    moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                    moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex), False) & "," & _
                     moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex), False) & "," & _
                    moGlobalGen.QuotedString(Me.CompositeName(iCompIndex), False) & "," & _
                    moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                    moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & "," & _
                    moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & "," & _
                    moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & ")"

            Else
                ' The UPDATE sets exactly the eight columns and values its WHERE matches on. For
                ' composite C1 on mill M1 with feed F1, it finds the C1/M1/F1 row and writes those
                ' same values back, so it never moves a row to a new key.
                sFeedsChemicalCompIIISQL = "UPDATE CompositeFeeds_Chemical_III " & _
                    "SET  " & _
                    "Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                    "SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & ", " & _
                    "Mill_ID  = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & ", " & _
                    "CompositeName= " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & ", " & _
                    "FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                    "FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & ", " & _
                    "FeedName= " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & ", " & _
                    "FeedMill_ID= " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & " " & _
                    "WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND  " & _
                       "SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False) & " AND  " & _
                       "Mill_ID = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & " AND  " & _
                       "CompositeName = " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & " AND  " & _
                       "FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " AND  " & _
                       "FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & " AND  " & _
                       "FeedName= " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & " AND  " & _
                       "FeedMill_ID= " & moGlobalGen.QuotedString(mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False)
            End If
            ' Reached only after the whole string has been built without an exception.
            bFunctionReturnValue = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Set in Finally so the handled-exception path still returns False.
            GenerateSQLFor_FeedChemicalComponentsIII = bFunctionReturnValue
        End Try

    End Function

    Public Sub New()
        ' Runs the shared set-up inherited from cComposite before the instance is used.
        Me.InitializeCommonObject()

    End Sub


End Class
