' Shows a report in a C1 print preview form and lets the user save it as PDF, Excel or RTF from a
' drop-down Save All button on the preview's File toolbar. The three Show properties set flags
' that Load reads once; each flag either wires a menu item's Click to its save handler or hides
' the item. Each save handler asks for a path with a SaveFileDialog, points an exporter at the
' preview's document and writes the file. On failure it shows a localized message with the
' exception text. Before exporting, the Excel path walks the body's render objects, setting ZOrder
' and passing objects with children to REnderContinous.
Imports C1.C1Report
Imports C1.C1Preview
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports C1.Win.C1Preview
Imports C1.C1Preview.Export
Imports System.Windows.Forms


Public Class frmReport


    Private moSaveAllToolStrip As ToolStripDropDownButton
    Private moSavePDF As ToolStripMenuItem
    Private moSaveExcel As ToolStripMenuItem
    Private moSaveRTF As ToolStripMenuItem
    ''' <summary>
    ''' Defaults mean only PDF is offered unless a caller changes them. The flags are read only in
    ''' Load, so changes made after the form has loaded do not alter the menu.
    ''' </summary>
    Private mbShowPDF As Boolean = True
    Private mbShowExcel As Boolean = False
    Private mbShowRTF As Boolean = False

    ''' <summary>
    ''' Write-only, so it must be set before the form is shown for Load to see it. The same applies
    ''' to the Excel and RTF properties below.
    ''' </summary>
    Public WriteOnly Property ShowPDFReport() As Boolean
        Set(ByVal value As Boolean)
            mbShowPDF = value
        End Set
    End Property

    Public WriteOnly Property ShowExcelReport() As Boolean
        Set(ByVal value As Boolean)
            mbShowExcel = value
        End Set
    End Property

    Public WriteOnly Property ShowRTFReport() As Boolean
        Set(ByVal value As Boolean)
            mbShowRTF = value
        End Set
    End Property

    Private Sub frmReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception here, such as a missing toolbar or menu item, ends setup silently and the
        ' form still opens. Items not yet reached keep their designer visibility and get no Click
        ' handler.
        Try
            Me.Icon = cReport.ReportIcon
            Me.Text = cReport.ReportCaption

            ''==========================================================================================================
            '' Get custom Save buttons
            ''==========================================================================================================
            moSaveAllToolStrip = CType(Me.C1PrintPreview.ToolBars.File.ToolStrip.Items("mnuSaveAll"), ToolStripDropDownButton)

            ''==========================================================================================================
            '' Get the custom Save All menu button items
            ''==========================================================================================================
            moSavePDF = CType(Me.moSaveAllToolStrip.DropDownItems("mnuPDF"), ToolStripMenuItem)
            moSaveExcel = CType(Me.moSaveAllToolStrip.DropDownItems("mnuEXCEL"), ToolStripMenuItem)
            moSaveRTF = CType(Me.moSaveAllToolStrip.DropDownItems("mnuRTF"), ToolStripMenuItem)

            ' Each item is either given its handler or hidden, so when setup completes every
            ' visible item saves in its own format.
            If mbShowPDF = True Then
                AddHandler moSavePDF.Click, AddressOf SavePDF
            Else
                moSavePDF.Visible = False
            End If
            If mbShowExcel = True Then
                AddHandler moSaveExcel.Click, AddressOf SaveExcel
            Else
                moSaveExcel.Visible = False
            End If
            If mbShowRTF = True Then
                AddHandler moSaveRTF.Click, AddressOf SaveRTF
            Else
                moSaveRTF.Visible = False
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Same PDF dialog as SavePDF, but it does not warn before overwriting. The file is written by
    ''' the document's own Export call rather than by the exporter configured just above. No Try
    ''' block, so errors propagate to the caller.
    ''' </summary>
    Private Sub OpenSaveDialog(ByVal Sender As Object, ByVal e As EventArgs)
        Dim oDialog As New SaveFileDialog
        With oDialog
            .DefaultExt = ".pdf"
            .FileName = ""
            .Filter = "PDF Files (*.pdf)|*.pdf"
            .AddExtension = True
            .OverwritePrompt = False        'this works around a .net anomaly that displays a message that the file exists even
            'though the file does not exist.
        End With
        If oDialog.ShowDialog() = DialogResult.OK Then
            Dim exporter As New C1.C1Preview.Export.PdfExporter()
            exporter.ShowOptions = False
            exporter.Document = C1PrintPreview.Document
            C1PrintPreview.Document.Export(oDialog.FileName)
        End If
    End Sub

    ''=========================================================================================================================
    '' Save As PDF
    ''=========================================================================================================================
    Private Sub SavePDF(ByVal Sender As Object, ByVal e As EventArgs)
        Dim oDialog As New SaveFileDialog
        ' Any failure in the dialog or the export is caught here and shown to the user.
        Try
            With oDialog
                .DefaultExt = ".pdf"
                .FileName = ""
                .Filter = "PDF Files (*.pdf)|*.pdf"
                .AddExtension = True
                ' Here the dialog does ask before replacing an existing file.
                .OverwritePrompt = True
            End With
            If oDialog.ShowDialog() = DialogResult.OK Then
                Dim exporter As New C1.C1Preview.Export.PdfExporter()
                ' Suppresses the exporter's options dialog, so the export runs straight after the
                ' file is chosen.
                exporter.ShowOptions = False
                exporter.Document = C1PrintPreview.Document
                exporter.Export(oDialog.FileName)
            End If
        Catch ex As Exception
            ' Error text joins localized string 390 and the exception message, titled with the
            ' report caption set in Load.
            MessageBox.Show(GetLangString(390) & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''=========================================================================================================================
    '' Save as EXCEL
    ''=========================================================================================================================

    Private Sub SaveExcel(ByVal Sender As Object, ByVal e As EventArgs)
        Dim oDialog As New SaveFileDialog
        Try
            With oDialog
                .DefaultExt = ".xls"
                .FileName = ""
                .Filter = "Excel Files (*.xls)|*.xls"
                .AddExtension = True
                .OverwritePrompt = True
            End With
            If oDialog.ShowDialog() = DialogResult.OK Then
                Dim exporter As New C1.C1Preview.Export.XlsExporter()
                exporter.ShowOptions = False
                ' The Excel export is paginated, the same setting used in SaveRTF.
                exporter.Paginated = True

                Dim doc As C1PrintDocument
                doc = C1PrintPreview.Document

                ' Only direct children of the body are visited here; deeper levels are reached
                ' only through REnderContinous. Each visited object gets ZOrder 1, and the value
                ' is set again after the child walk.
                If doc.Body.HasChildren Then
                    Dim CurrentChild As RenderObject
                    For Each CurrentChild In doc.Body.Children
                        CurrentChild.ZOrder = 1
                        If CurrentChild.HasChildren Then
                            REnderContinous(CurrentChild)
                            CurrentChild.ZOrder = 1
                        End If
                    Next
                End If
                ' doc refers to the preview's own document, so the ZOrder changes above also
                ' remain in what the preview shows.
                exporter.Document = doc
                exporter.Export(oDialog.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show(GetLangString(396) & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub REnderContinous(ByVal oParent As Object)
        ' An exception anywhere in the walk is swallowed, so the Excel export continues with the
        ' document as it stands.
        Try
            Dim sType As String = oParent.GetType.ToString
            ' Compares the exact runtime type name, so only objects whose type is exactly
            ' RenderTable are walked; other render objects pass through untouched.
            If sType = "C1.C1Preview.RenderTable" Then ' has children
                Dim oParentTable As RenderTable = DirectCast(oParent, RenderTable)
                Dim oRow As TableRow
                For Each oRow In oParentTable.Rows
                    Dim oCell As TableCell
                    Dim i As Integer
                    ' Cells are read by column index for each row. For example, with 3 columns,
                    ' indices 0, 1 and 2 are read in every row.
                    For i = 0 To oParentTable.Cols.Count - 1
                        oCell = oRow.Item(i)
                        If Not oCell.Image Is Nothing Then
                            If Not oCell.Image.ToString = "" Then
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''=========================================================================================================================
    '' Save as RTF
    ''=========================================================================================================================

    Private Sub SaveRTF(ByVal Sender As Object, ByVal e As EventArgs)
        Dim oDialog As New SaveFileDialog
        Try
            With oDialog
                .DefaultExt = ".rtf"
                .FileName = ""
                .Filter = "RTF Files (*.rtf)|*.rtf"
                .AddExtension = True
                .OverwritePrompt = True
            End With
            If oDialog.ShowDialog() = DialogResult.OK Then
                Dim exporter As New C1.C1Preview.Export.RtfExporter()
                exporter.ShowOptions = False
                exporter.Document = C1PrintPreview.Document
                ' Paginated export, matching the Excel path. As with the other handlers, the
                ' options dialog is suppressed.
                exporter.Paginated = True
                exporter.Export(oDialog.FileName)
            End If
        Catch ex As Exception
            ' Uses localized string 392, so each format reports failures with its own message
            ' text.
            MessageBox.Show(GetLangString(392) & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
End Class
