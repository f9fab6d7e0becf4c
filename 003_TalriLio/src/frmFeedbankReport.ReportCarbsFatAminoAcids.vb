' Writes one nutrient value for one feed into the report's current section, with one function per
' component group: carbohydrates, fats and amino acids. Each function takes a feed index, a
' component key and a target column and row. It matches the key against the group's constants,
' reads the matching property of that feed's chemical-component entry, formats it with the form's
' msNumberFormat and stores the text in the cell. Each returns True when no exception occurs, and
' False after passing the exception to moException. Option Strict Off allows implicit narrowing
' conversions and late binding throughout the file.
Option Strict Off
Imports PriroZo
Imports ElsaNix
Imports LanriVex

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Carbohydrate writer. Example: with sChemicalComp equal to
    ''' cConstantsChemcalComponents.CHO_NDF, iFeedIndex 2, iRptColumnIndex 3 and iReportRowIndex 5,
    ''' cell (3, 5) of the current section receives Format(FeedChemicalComponent(2).CHO_NDF,
    ''' msNumberFormat). If msNumberFormat were "0.00", a stored 3.14159 would appear as "3.14".
    ''' </summary>
    Private Function FillChemicalComponent_CHO_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, _
                                    ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        Const sFunc As String = "-FillChemicalComponent_CHO_InReport"

        Dim blnChemicalAttributeExist As Boolean
      
        Dim osection As cSection


        Try

            ' The section is read from moReport at call time, so the cell lands in whichever
            ' section is current when this runs. If CurrentSection is Nothing, the first CellValue
            ' assignment throws and the Catch returns False.
            osection = Me.moReport.CurrentSection


            ' String Select Case follows the Option Compare setting, which is binary and
            ' case-sensitive by default. Cases are tested top to bottom, so if two constants
            ' shared a value only the first Case would run. The Select has no Case Else, so a key
            ' outside this group writes nothing, leaves the cell as it was, and still returns
            ' True.
            Select Case sChemicalComp
                Case cConstantsChemcalComponents.CHO_Acetic
                    ' CellValue is indexed column first, then row, which is the reverse of the
                    ' usual row-column order. Each Case reads the one property named like its
                    ' constant.
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Acetic, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_ADF
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_ADF, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_ASH
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_ASH, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Butyric
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Butyric, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Lactic
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Lactic, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Lignin_DM
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Lignin_DM, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_NDF
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_NDF, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_NFC
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_NFC, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Other_OAs
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Other_OAs, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_peNDF
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_peNDF, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Propionic
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Propionic, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Soluble_Fiber
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Soluble_Fiber, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Starch
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Starch, msNumberFormat)
                Case cConstantsChemcalComponents.CHO_Sugar
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).CHO_Sugar, msNumberFormat)
            End Select

            ' Clearing the local reference does not alter the report's section. On the exception
            ' path this step is skipped, and the local simply goes out of scope.
            osection = Nothing

            ' True is set only after the Select finishes without throwing. It means no exception
            ' occurred, not that a cell was written.
            FillChemicalComponent_CHO_InReport = True

        Catch ex As Exception

            ' Any exception becomes False here. That includes errors from reading the section,
            ' looking up the feed entry at iFeedIndex, or assigning the cell. The exception is
            ' passed to moException.HandleException rather than rethrown, so callers learn of
            ' failure only through the return value.
            FillChemicalComponent_CHO_InReport = False
            moException.HandleException(ex)

        End Try
    End Function

    ''' <summary>
    ''' Fat and fatty-acid writer, following the same key-to-property-to-cell pattern as the
    ''' carbohydrate writer. Only the FAT_ constants listed in its Select are handled. Any other
    ''' key, including a carbohydrate or amino-acid one, leaves the cell unchanged while the
    ''' function still reports success.
    ''' </summary>
    Private Function FillChemicalComponent_FAT_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, _
                                    ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        Const sFunc As String = "-FillChemicalComponent_FAT_InReport"

        Dim blnChemicalAttributeExist As Boolean

        Dim osection As cSection


        Try

            ' As in the other writers, the target section is whatever moReport reports as current
            ' at this moment.
            osection = Me.moReport.CurrentSection

            ' The eighteen Cases are independent, so their order matters only if two FAT_
            ' constants held the same string. A key added to cConstantsChemcalComponents needs its
            ' own Case here, or its cells stay blank.
            Select Case sChemicalComp
                Case cConstantsChemcalComponents.FAT_C12_0
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C12_0, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C14_0
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C14_0, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C16_0
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C16_0, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C16_1
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C16_1, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C18_0
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C18_0, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C18_1_Cis
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C18_1_Cis, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C18_1_Trans
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C18_1_Trans, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C18_2
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C18_2, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C18_3
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C18_3, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_EE
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_EE, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_Glycerol
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_Glycerol, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_Other_Lipid
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_Other_Lipid, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_TFA_DM
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_TFA_DM, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_TFA_EE
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_TFA_EE, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_DHA
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_DHA, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_EPA
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_EPA, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_C18_4
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_C18_4, msNumberFormat)
                Case cConstantsChemcalComponents.FAT_DPA
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).FAT_DPA, msNumberFormat)

            End Select

            ' This releases only the local reference; the report keeps its section.
            osection = Nothing

            ' Success here still covers the case where the key matched no Case and nothing was
            ' written.
            FillChemicalComponent_FAT_InReport = True

        Catch ex As Exception

            ' The failure is handed to moException and reported as False, so execution continues
            ' in the caller.
            FillChemicalComponent_FAT_InReport = False
            moException.HandleException(ex)

        End Try
    End Function

    ''' <summary>
    ''' Amino-acid writer for the ten AA_ keys listed below, using the same lookup, format and
    ''' cell-write steps as the other two writers. The value shown comes from the property of
    ''' FeedChemicalComponent(iFeedIndex) that matches the key. Its text depends entirely on
    ''' msNumberFormat.
    ''' </summary>
    Private Function FillChemicalComponent_AA_InReport(ByVal iFeedIndex As Integer, ByVal sChemicalComp As String, _
                                  ByVal iRptColumnIndex As Integer, ByVal iReportRowIndex As Integer) As Boolean

        Const sFunc As String = "-FillChemicalComponent_AA_InReport"

        Dim blnChemicalAttributeExist As Boolean

        Dim osection As cSection


        Try

            ' The section is fetched fresh on each call, so changing the current section between
            ' calls moves the output.
            osection = Me.moReport.CurrentSection

            ' The ten Cases are independent, and an unmatched key falls through without writing.
            ' Adding an amino acid means adding both the constant and a Case that reads the
            ' matching property.
            Select Case sChemicalComp
                Case cConstantsChemcalComponents.AA_ARG
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_ARG, msNumberFormat)
                Case cConstantsChemcalComponents.AA_HIS
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_HIS, msNumberFormat)
                Case cConstantsChemcalComponents.AA_ILE
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_ILE, msNumberFormat)
                Case cConstantsChemcalComponents.AA_LEU
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_LEU, msNumberFormat)
                Case cConstantsChemcalComponents.AA_LYS
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_LYS, msNumberFormat)
                Case cConstantsChemcalComponents.AA_MET
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_MET, msNumberFormat)
                Case cConstantsChemcalComponents.AA_PHE
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_PHE, msNumberFormat)
                Case cConstantsChemcalComponents.AA_THR
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_THR, msNumberFormat)
                Case cConstantsChemcalComponents.AA_TRP
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_TRP, msNumberFormat)
                Case cConstantsChemcalComponents.AA_VAL
                    osection.CellValue(iRptColumnIndex, iReportRowIndex) = Format(Me.moUserFeedbank.FeedChemicalComponent(iFeedIndex).AA_VAL, msNumberFormat)

            End Select

            ' Dropping the local reference leaves the report's current section in place.
            osection = Nothing

            FillChemicalComponent_AA_InReport = True

        Catch ex As Exception

            ' Errors from the feed lookup or the cell assignment end up here. They are handed to
            ' moException and reported as False instead of propagating.
            FillChemicalComponent_AA_InReport = False
            moException.HandleException(ex)

        End Try
    End Function


    
End Class
