' Stand-in for ComponentOne C1.C1Preview (C1PrintDocument and its render objects), a plain
' stand-in and no renderer: the document keeps the tables, text and images the code renders,
' Export writes them as plain text, Print hands that text to a PrintDocument.
Imports System.Drawing.Printing

Namespace C1.C1Preview

    Public Enum UnitTypeEnum
        Inch
    End Enum
    Public Enum AlignHorzEnum
        Left
        Center
        Right
    End Enum
    Public Enum ImageAlignHorzEnum
        Left
        Center
        Right
    End Enum
    Public Enum AlignVertEnum
        Top
    End Enum
    Public Enum TableHeaderEnum
        None
        All
    End Enum
    Public Enum TableSizingModeEnum
        Auto
        Fixed
    End Enum
    Public Enum StretchTableEnum
        None
        AllVectorsOnPage
        Proportionally
    End Enum
    Public Enum StretchColumnEnum
        None
        Fill
        Proportionally
    End Enum
    Public Enum SplitBehaviorEnum
        Never
        SplitIfNeeded
    End Enum

    ' A length: a number in the document's unit, or a word such as "auto".
    Public Structure Unit
        Public Value As Double
        Public Text As String
        Public Shared Widening Operator CType(ByVal n As Double) As Unit
            Return New Unit With {.Value = n}
        End Operator
        ''' <summary>
        ''' A string that is not a plain number, such as "2in" or "auto", keeps only its text and a
        ''' Value of 0, so converting it to Double gives 0. The real Unit reads the measure and unit
        ''' from such strings.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal s As String) As Unit
            Dim n As Double
            If Double.TryParse(s, n) Then Return New Unit With {.Value = n}
            Return New Unit With {.Text = s}
        End Operator
        Public Shared Widening Operator CType(ByVal u As Unit) As Double
            Return u.Value
        End Operator
    End Structure

    Public Class LineDef
        Public Property Color As Color = Color.Black
        Public Sub New()
        End Sub
        Public Sub New(ByVal oColor As Color)
            Color = oColor
        End Sub
    End Class

    Public Class LineDefs
        Public Property Left As LineDef
        Public Property Right As LineDef
        Public Property Top As LineDef
        Public Property Bottom As LineDef
        Public Property Horz As LineDef
        Public Property Vert As LineDef
        Public WriteOnly Property All As LineDef
            Set(ByVal value As LineDef)
                Left = value : Right = value : Top = value : Bottom = value : Horz = value : Vert = value
            End Set
        End Property
    End Class

    Public Structure ImageAlign
        Public AlignHorz As ImageAlignHorzEnum
    End Structure

    ''' <summary>
    ''' This stub stores style settings, but nothing in it reads them when it exports or prints. In
    ''' the real library they control fonts, colors, borders and alignment in the rendered output.
    ''' </summary>
    Public Class Style
        Public Property Font As Font
        Public Property TextColor As Color = Color.Black
        Public Property TextAlignHorz As AlignHorzEnum
        Public Property TextAlignVert As AlignVertEnum
        Public Property WordWrap As Boolean = True
        Public Property FontBold As Boolean
        Public Property LineSpacing As Double = 100
        Public ReadOnly Property GridLines As New LineDefs
        Public ReadOnly Property Borders As New LineDefs
        Public ImageAlign As ImageAlign
    End Class

    Public Class RenderObject
        Public ReadOnly Property Style As New Style
        Public Property Height As Unit
        Public Property Width As Unit
        Public Property ZOrder As Integer
        Public ReadOnly Property Children As New List(Of RenderObject)
        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Children.Count > 0
            End Get
        End Property
        ' The content as lines of plain text.
        Friend Overridable Function GetLines() As List(Of String)
            Dim oLines As New List(Of String)
            For Each oChild As RenderObject In Children
                oLines.AddRange(oChild.GetLines())
            Next
            Return oLines
        End Function
    End Class

    Public Class RenderText
        Inherits RenderObject
        Public Property Text As String = ""
        Public Sub New(ByVal oDocument As C1PrintDocument)
        End Sub
        Friend Overrides Function GetLines() As List(Of String)
            Return New List(Of String)(("" & Text).Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
        End Function
    End Class

    Public Class RenderImage
        Inherits RenderObject
        Public Property Image As Image
        Public Sub New(ByVal oDocument As C1PrintDocument)
        End Sub
        Friend Overrides Function GetLines() As List(Of String)
            If Image Is Nothing Then Return New List(Of String)
            Return New List(Of String) From {"[image " & Image.Width & "x" & Image.Height & "]"}
        End Function
    End Class

    Public Class TableCell
        Public ReadOnly Property Style As New Style
        Public Property Text As String
        Public Property SpanCols As Integer = 1
        Public Property RenderObject As RenderObject
        Public Property Image As Image
    End Class

    ' A row or a column of a table.
    Public MustInherit Class TableVector
        Protected moTable As RenderTable
        Protected miIndex As Integer
        Public ReadOnly Property Style As New Style
        Public Property SizingMode As TableSizingModeEnum
        Friend Sub New(ByVal oTable As RenderTable, ByVal iIndex As Integer)
            moTable = oTable : miIndex = iIndex
        End Sub
    End Class

    Public Class TableRow
        Inherits TableVector
        Public Property Height As Unit
        Friend Sub New(ByVal oTable As RenderTable, ByVal iIndex As Integer)
            MyBase.New(oTable, iIndex)
        End Sub
        Default Public ReadOnly Property Item(ByVal iCol As Integer) As TableCell
            Get
                Return moTable.Cells(miIndex, iCol)
            End Get
        End Property
    End Class

    Public Class TableCol
        Inherits TableVector
        Public Property Width As Unit
        Public Property Visible As Boolean = True
        Public Property Stretch As StretchColumnEnum
        Friend Sub New(ByVal oTable As RenderTable, ByVal iIndex As Integer)
            MyBase.New(oTable, iIndex)
        End Sub
        Default Public ReadOnly Property Item(ByVal iRow As Integer) As TableCell
            Get
                Return moTable.Cells(iRow, miIndex)
            End Get
        End Property
    End Class

    ' Rows or columns of a table; they grow to the highest index asked for.
    Public Class TableVectorCollection(Of T)
        Implements IEnumerable(Of T)
        Private moItems As New List(Of T)
        Private moMake As Func(Of Integer, T)
        Friend Sub New(ByVal oMake As Func(Of Integer, T))
            moMake = oMake
        End Sub
        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As T
            Get
                Return Grow(iIndex)
            End Get
        End Property
        Friend Function Grow(ByVal iIndex As Integer) As T
            While moItems.Count <= iIndex
                moItems.Add(moMake(moItems.Count))
            End While
            Return moItems(iIndex)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return moItems.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return moItems.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return moItems.GetEnumerator()
        End Function
    End Class

    Public Class TableCells
        Private moTable As RenderTable
        Private moCells As New Dictionary(Of Long, TableCell)
        Friend Sub New(ByVal oTable As RenderTable)
            moTable = oTable
        End Sub
        Default Public ReadOnly Property Item(ByVal iRow As Integer, ByVal iCol As Integer) As TableCell
            Get
                Dim lKey As Long = CLng(iRow) << 32 Or iCol
                If Not moCells.ContainsKey(lKey) Then
                    ' A new cell grows the table to hold its row and column.
                    moCells(lKey) = New TableCell
                    moTable.Rows.Grow(iRow)
                    moTable.Cols.Grow(iCol)
                End If
                Return moCells(lKey)
            End Get
        End Property
        Friend Function Find(ByVal iRow As Integer, ByVal iCol As Integer) As TableCell
            Dim oCell As TableCell = Nothing
            moCells.TryGetValue(CLng(iRow) << 32 Or iCol, oCell)
            Return oCell
        End Function
    End Class

    Public Class TableVectorGroup
        Public Property Header As TableHeaderEnum
        Public Property Position As Integer
        Public Property LastPosition As Integer
    End Class

    Public Class RenderTable
        Inherits RenderObject
        Public ReadOnly Property Rows As TableVectorCollection(Of TableRow)
        Public ReadOnly Property Cols As TableVectorCollection(Of TableCol)
        Public ReadOnly Property Cells As TableCells
        Public ReadOnly Property CellStyle As New Style
        Public Property StretchColumns As StretchTableEnum
        Public Property SplitHorzBehavior As SplitBehaviorEnum
        Public Property RowSizingMode As TableSizingModeEnum
        Public Property ColumnSizingMode As TableSizingModeEnum
        Public Property RepeatGridLinesVert As Boolean
        Public Property RepeatGridLinesHorz As Boolean
        Private moGroups As New Dictionary(Of String, TableVectorGroup)

        Public Sub New(ByVal oDocument As C1PrintDocument)
            Rows = New TableVectorCollection(Of TableRow)(Function(i) New TableRow(Me, i))
            Cols = New TableVectorCollection(Of TableCol)(Function(i) New TableCol(Me, i))
            Cells = New TableCells(Me)
        End Sub

        Public ReadOnly Property RowGroups(ByVal iFirst As Integer, ByVal iCount As Integer) As TableVectorGroup
            Get
                Dim sKey As String = iFirst & "," & iCount
                If Not moGroups.ContainsKey(sKey) Then
                    moGroups(sKey) = New TableVectorGroup With {.Position = iFirst, .LastPosition = iFirst + iCount - 1}
                End If
                Return moGroups(sKey)
            End Get
        End Property

        ' One line a row, the cells of the visible columns parted by tabs; nested objects follow.
        Friend Overrides Function GetLines() As List(Of String)
            Dim oLines As New List(Of String)
            For iRow As Integer = 0 To Rows.Count - 1
                Dim oTexts As New List(Of String), oNested As New List(Of String)
                For iCol As Integer = 0 To Cols.Count - 1
                    Dim oCell As TableCell = Cells.Find(iRow, iCol)
                    If Not Cols(iCol).Visible Then Continue For
                    oTexts.Add(If(oCell Is Nothing OrElse oCell.Text Is Nothing, "", oCell.Text.Trim))
                    If oCell IsNot Nothing AndAlso oCell.RenderObject IsNot Nothing Then oNested.AddRange(oCell.RenderObject.GetLines())
                Next
                Dim sLine As String = String.Join(vbTab, oTexts).TrimEnd
                If sLine <> "" Then oLines.Add(sLine)
                oLines.AddRange(oNested)
            Next
            Return oLines
        End Function
    End Class

    Public Class C1PageSettings
        Public Property Width As Unit
        Public Property Height As Unit
        Public Property LeftMargin As Unit
        Public Property RightMargin As Unit
        Public Property TopMargin As Unit
        Public Property BottomMargin As Unit
        Public Property Landscape As Boolean
        Public Property PaperKind As PaperKind = PaperKind.Letter
    End Class

    Public Class PageLayout
        Public Property PageSettings As New C1PageSettings
        Public Property PageHeader As RenderObject
        Public Property PageFooter As RenderObject
    End Class

    Public Class Page
        Public Property PageNo As Integer
        Public Property Index As Integer
    End Class

    Public Class PageEventArgs
        Inherits EventArgs
        Public ReadOnly Property Page As Page
        Public Sub New(ByVal oPage As Page)
            Page = oPage
        End Sub
    End Class

    Public Class C1PrintDocument
        Public Property DefaultUnit As UnitTypeEnum
        Public Property ResolvedUnit As UnitTypeEnum
        Public Property AllowNonReflowableDocs As Boolean
        Public Property PageLayout As New PageLayout
        Public ReadOnly Property Body As New RenderObject
        Public Property CurrentPage As Page
        Public Event PageAdded(ByVal sender As C1PrintDocument, ByVal e As PageEventArgs)

        Public Sub StartDoc()
            Body.Children.Clear()
            CurrentPage = Nothing
            NewPage()
        End Sub

        ''' <summary>
        ''' In this stub EndDoc does nothing. In the real library it finishes building the document
        ''' that StartDoc began.
        ''' </summary>
        Public Sub EndDoc()
        End Sub

        ' Pages are counted from 1; the text of the document has no page breaks.
        Public Sub NewPage()
            Dim iIndex As Integer = If(CurrentPage Is Nothing, 1, CurrentPage.Index + 1)
            CurrentPage = New Page With {.Index = iIndex, .PageNo = iIndex}
            RaiseEvent PageAdded(Me, New PageEventArgs(CurrentPage))
        End Sub

        Public Sub RenderBlock(ByVal oObject As RenderObject)
            Body.Children.Add(oObject)
        End Sub

        Public Sub RenderBlockText(ByVal sText As String)
            RenderBlock(New RenderText(Me) With {.Text = sText})
        End Sub

        Public Sub RenderBlockImage(ByVal oImage As Image, ByVal nWidth As Unit, ByVal nHeight As Unit, ByVal uAlign As ImageAlign)
            Dim oRender As New RenderImage(Me) With {.Image = oImage, .Width = nWidth, .Height = nHeight}
            oRender.Style.ImageAlign = uAlign
            RenderBlock(oRender)
        End Sub

        ' The whole document as plain text: page header, body, page footer.
        Friend Function GetText() As String
            Dim oLines As New List(Of String)
            If PageLayout.PageHeader IsNot Nothing Then oLines.AddRange(PageLayout.PageHeader.GetLines())
            oLines.AddRange(Body.GetLines())
            If PageLayout.PageFooter IsNot Nothing Then oLines.AddRange(PageLayout.PageFooter.GetLines())
            Return String.Join(Environment.NewLine, oLines)
        End Function

        ''' <summary>
        ''' In this stub the file always gets plain text, whatever its extension. The real Export
        ''' picks the output format, such as PDF or RTF, from the file name.
        ''' </summary>
        Public Sub Export(ByVal sFile As String)
            IO.File.WriteAllText(sFile, GetText())
        End Sub

        ''' <summary>
        ''' In this stub the text lines are printed in a 9-point monospace font, with tabs replaced
        ''' by spaces. Images, styles and page settings are not used. The real Print outputs the
        ''' laid-out pages.
        ''' </summary>
        Public Sub Print(ByVal oPrinterSettings As PrinterSettings)
            Dim oLines() As String = GetText().Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            Dim iLine As Integer
            Using oPrint As New PrintDocument, oFont As New Font(FontFamily.GenericMonospace, 9)
                oPrint.PrinterSettings = oPrinterSettings
                AddHandler oPrint.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim nY As Single = e.MarginBounds.Top
                        While iLine < oLines.Length AndAlso nY + oFont.GetHeight(e.Graphics) <= e.MarginBounds.Bottom
                            e.Graphics.DrawString(oLines(iLine).Replace(vbTab, "    "), oFont, Brushes.Black, e.MarginBounds.Left, nY)
                            nY += oFont.GetHeight(e.Graphics)
                            iLine += 1
                        End While
                        e.HasMorePages = iLine < oLines.Length
                    End Sub
                oPrint.Print()
            End Using
        End Sub
    End Class

End Namespace
