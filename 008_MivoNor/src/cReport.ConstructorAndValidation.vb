' Builds an empty report object and checks whether the current report definition may be saved. The
' constructor creates every section and render-object collection, along with the header, footer,
' logo and page-setting objects, and reuses the shared database object if one already exists.
' Saving is checked in a fixed chain. ValidateReportSave checks the name, the common rules and the
' page settings, then calls ValidateReportData. ValidateReportData stores the usable page width in
' mnPageWidth and checks each section, choosing a column-width check by section type. Each check
' stops at its first failure and leaves its reason in msErrorMsg, which callers read through
' ErrorMessage.
Imports System.Drawing.Printing
Imports C1.C1Preview
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.Collections.ObjectModel

Partial Public Class cReport

    Public Sub New()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        moSections = New Collection(Of cSection)

        moRenderObjects = New Collection(Of Object)
        moReportHeaderRenderObjects = New Collection(Of Object)
        moPageHeaderRenderObjects = New Collection(Of Object)
        moPageFooterRenderObjects = New Collection(Of Object)
        moReportFooterRenderObjects = New Collection(Of Object)


        ' moDatabase is Shared, because the Shared Database property reads it. Only the first
        ' report creates it, and later constructors reuse that same object.
        If moDatabase Is Nothing Then
            moDatabase = New cDatabase
        End If

        moPageSettings = New cPageSetting
        moReportHeader = New cTextElement
        moReportFooter = New cTextElement
        moPageHeader = New cTextElement
        moPageFooter = New cTextElement
        moLogo1 = New cGraphics
        moLogo2 = New cGraphics

        msCurrentReportDefinition = ""
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True only when the name is not blank, ValidateCommon passes, page settings exist and
    ''' ValidateReportData passes. msErrorMsg is set here for the name, page-setting and exception
    ''' cases. Other failures leave the message to the check that was called.
    ''' </summary>
    Private Function ValidateReportSave() As Boolean
        Dim bReturn As Boolean
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ValidateReportSave = True
            ' Trim makes a name made only of spaces count as missing.
            If Trim(msReportName) = "" Then
                msErrorMsg = GetLangString(100) ' Report name is required field. Please enter a name"
                ValidateReportSave = False
                Exit Function
            End If

            If Not ValidateCommon() Then
                ValidateReportSave = False
                Exit Function
            End If

            ' This null check must come before ValidateReportData, which reads
            ' moPageSettings.AvailablePageWidth at once and would throw on Nothing.
            If moPageSettings Is Nothing Then
                msErrorMsg = GetLangString(311)  '("Page settings where set to nothing")
                Return False
            End If
            If Not ValidateReportData() Then
                ValidateReportSave = False
            End If

        Catch exp As Exception
            ' An exception becomes a False result with message 312. Message 308 is added when the
            ' exception object's WriteToLog flag is set. The exception then goes to
            ' HandleException and is not rethrown.
            ValidateReportSave = False
            msErrorMsg = GetLangString(312) '("Error occured while validating report")
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            End If
            moException.HandleException(exp)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            bReturn = ValidateReportSave
        End Try
    End Function


    ' Get the PageWidth

    Private Function ValidateReportData() As Boolean
        Dim bReturn As Boolean

        Dim nSecCount As Integer
        Dim oCurSection As cSection
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' ShowStatus is raised with message 350 during the check. The Finally block raises it
            ' again with an empty text, so listeners see the status cleared whether the check
            ' passed or failed.
            sMsg = GetLangString(350)
            RaiseEvent ShowStatus(sMsg)

            ValidateReportData = True

            ' mnPageWidth is refreshed here because ValidateColumnWidth_ValueOnSameRow compares
            ' against it without reading the page settings itself.
            mnPageWidth = moPageSettings.AvailablePageWidth

            ' If the visible-section check fails, every per-section test below is skipped.
            ValidateReportData = ValidateForVisibleSection()

            If ValidateReportData Then
                ' Sections are checked in collection order, and the loop stops at the first
                ' section that fails, so msErrorMsg describes only that section.
                For nSecCount = 0 To moSections.Count - 1
                    oCurSection = moSections(nSecCount)
                    ' Validate at section, column and formula level
                    If oCurSection.ValidateSection Then
                        'check column width, but only for columns, not for other section types
                        If oCurSection.Type = mEnumerations.EnumSectionType.ValueOnNextRow Then
                            ' ValueOnNextRow sections get the single running-total check. Every
                            ' other section type gets the per-order-number check.
                            ValidateReportData = ValidateColumnWidth_ValueOnNextRow(oCurSection)
                        Else
                            ValidateReportData = ValidateColumnWidth_ValueOnSameRow(oCurSection)
                        End If

                        If Not ValidateReportData Then
                            Exit For
                        End If
                    Else
                        ' A section that fails its own validation supplies the message through its
                        ' ErrorMsg property.
                        msErrorMsg = oCurSection.ErrorMsg
                        ValidateReportData = False
                        Exit For
                    End If
                Next

            Else
                msErrorMsg = GetLangString("Report must have atleast one visible Sectoin")
                ValidateReportData = False
            End If

        Catch exp As Exception
            ValidateReportData = False

            msErrorMsg = GetLangString(335)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            End If
            moException.HandleException(exp)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            bReturn = ValidateReportData
        End Try
    End Function

    ''' <summary>
    ''' Checks a same-row section by grouping its visible columns on the whole-number part of
    ''' OrderNo. Width plus DetailWidth is summed per group, and the check fails as soon as one
    ''' group exceeds mnPageWidth. Example: OrderNo 1.2 (Width 2, DetailWidth 0.5) and OrderNo 1.7
    ''' (Width 3, DetailWidth 0) both fall into slot 1, giving 5.5, which fails against a page width
    ''' of 5.
    ''' </summary>
    Private Function ValidateColumnWidth_ValueOnSameRow(ByVal oSection As cSection) As Boolean
        Dim bReturn As Boolean
        Dim nColCount As Integer
        Dim nArrLimit As Integer
        Dim oCol As cColumn
        Dim nTempColIndex As Single
        Dim anWidthArray() As Single
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(351)
            RaiseEvent ShowStatus(sMsg)


            ValidateColumnWidth_ValueOnSameRow = True
            ' Slot 0 starts at zero, so columns whose OrderNo truncates to 0 add straight into it.
            ReDim anWidthArray(0)
            For nColCount = 0 To oSection.Columns.Count - 1
                oCol = oSection.Columns.Item(nColCount)

                'Only visible Col
                If oCol.Visible Then
                    nTempColIndex = oCol.OrderNo
                    ' Fix truncates toward zero. A negative OrderNo gives a negative index, which
                    ' throws and ends in the Catch block with message 338.
                    nArrLimit = Fix(nTempColIndex)
                    ' A newly grown slot is assigned rather than added to, because ReDim Preserve
                    ' fills new slots with zero. Skipped order numbers leave zero-width slots that
                    ' can never fail.
                    If (UBound(anWidthArray) < nArrLimit) Then
                        ReDim Preserve anWidthArray(nArrLimit)
                        anWidthArray(nArrLimit) = oCol.Width + oCol.DetailWidth
                    Else
                        anWidthArray(nArrLimit) = anWidthArray(nArrLimit) + oCol.Width + oCol.DetailWidth
                    End If
                    ' The group total is formatted with two decimals and passed through
                    ' moGlobalGen.CSng1 before it is compared with the page width.
                    If (Me.moGlobalGen.CSng1(Format(anWidthArray(nArrLimit), "#0.00"))) > mnPageWidth Then
                        ValidateColumnWidth_ValueOnSameRow = False 'If it exceeds the page width stop count
                        Exit For
                    End If
                End If
            Next

            'For Same Row w/o fields (This are used on Text Section)
            If Not ValidateColumnWidth_ValueOnSameRow Then
                msErrorMsg = GetLangString(336) & " '" & mnPageWidth & "'"
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(337) & " '" & oSection.Name
            End If

        Catch exp As Exception
            ValidateColumnWidth_ValueOnSameRow = False
            msErrorMsg = GetLangString(338)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            End If
            moException.HandleException(exp)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            bReturn = ValidateColumnWidth_ValueOnSameRow
        End Try

    End Function

    ''' <summary>
    ''' Checks a next-row section by adding the Width of each visible column into one running total;
    ''' DetailWidth is not counted here. After each addition the total is formatted to two decimals
    ''' and compared with the page width, stopping at the first overflow. Example: visible widths 2,
    ''' 1.5 and 2 against a page width of 5 reach 3.5 and then 5.5, so the third column fails.
    ''' </summary>
    Private Function ValidateColumnWidth_ValueOnNextRow(ByVal oSection As cSection) As Boolean
        Dim bReturn As Boolean
        Dim nColCount As Integer
        Dim nTotalWidth As Single
        Dim oCol As cColumn
        Dim sMsg As String

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            sMsg = GetLangString(351)
            RaiseEvent ShowStatus(sMsg)

            ValidateColumnWidth_ValueOnNextRow = True
            ' This check re-reads the page width itself, so it does not rely on ValidateReportData
            ' having set mnPageWidth first.
            mnPageWidth = moPageSettings.AvailablePageWidth
            For nColCount = 0 To oSection.Columns.Count - 1
                oCol = oSection.Columns.Item(nColCount)

                'Only visible Col
                If oCol.Visible Then
                    nTotalWidth = nTotalWidth + oCol.Width
                    nTotalWidth = Me.moGlobalGen.CSng1(Format(nTotalWidth, "#0.00"))
                    If nTotalWidth > mnPageWidth Then 'If it exceeds the page width stop count
                        ValidateColumnWidth_ValueOnNextRow = False
                        ' Unlike the same-row check, this message is built at the point of
                        ' failure, inside the loop.
                        msErrorMsg = GetLangString(339) & " '" & oSection.Name & "' " & GetLangString(340) & " '" & mnPageWidth & "'"
                        msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(337) & " '" & oSection.Name
                        ValidateColumnWidth_ValueOnNextRow = False
                        Exit For
                    End If
                End If
            Next
        Catch exp As Exception
            ValidateColumnWidth_ValueOnNextRow = False
            msErrorMsg = GetLangString(338)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            End If
            moException.HandleException(exp)
        Finally
            sMsg = ""
            RaiseEvent ShowStatus(sMsg)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            bReturn = ValidateColumnWidth_ValueOnNextRow
        End Try
    End Function

End Class
