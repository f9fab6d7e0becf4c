''' -----------------------------------------------------------------------------
''' Project	 : BRASATECReports
''' Class	 : clsCFont
''' 
''' -----------------------------------------------------------------------------
'''
Public Class cFont
    Implements ICloneable
#Region " Common Record Set block "
#Region " Publicly Exposed Variables and Properties "
    ''' <summary>
    ''' Raised by every property setter after the new value is stored, so a handler reading the
    ''' property sees the new value. SelectFont and SetDefaults write the fields directly and never
    ''' raise it.
    ''' </summary>
    Public Event FontChanged()

    ''' <summary>
    ''' Holds the family name that SelectFont and GetFont pass to the Font constructor. The setter
    ''' raises FontChanged only when the new text differs from the stored name, so assigning the
    ''' current name is silent.
    ''' </summary>
    Private msName As String
    Public Property Name() As String
        Get
            Name = msName
        End Get
        Set(ByVal Value As String)
            If Value <> msName Then
                msName = Value
                RaiseEvent FontChanged()
            End If
            msName = Value
        End Set
    End Property
    ''' <summary>
    ''' Whole-number size in points. SelectFont copies the dialog's Single size into it, so a
    ''' fractional size such as 8.25 is rounded and stored as 8.
    ''' </summary>
    Private miSize As Integer
    Public Property Size() As Integer
        Get
            Size = miSize
        End Get
        Set(ByVal Value As Integer)
            If Value <> miSize Then
                miSize = Value
                RaiseEvent FontChanged()
            End If
            miSize = Value
        End Set
    End Property
    Private mbBold As Boolean
    Public Property Bold() As Boolean
        Get
            Bold = mbBold
        End Get
        Set(ByVal Value As Boolean)
            If mbBold <> Value Then
                mbBold = Value
                RaiseEvent FontChanged()
            End If
            mbBold = Value
        End Set
    End Property
    Private mbItalic As Boolean
    Public Property Italic() As Boolean
        Get
            Italic = mbItalic
        End Get
        Set(ByVal Value As Boolean)
            If mbItalic <> Value Then
                mbItalic = Value
                RaiseEvent FontChanged()
            End If
            mbItalic = Value
        End Set
    End Property
    ''' <summary>
    ''' GetFont passes this through CByte as the character-set argument of the new Font. A value
    ''' outside 0 to 255 makes CByte throw, and GetFont then returns False. The default 0 goes
    ''' through as 0.
    ''' </summary>
    Private mnFontChar As Single
    Public Property FontChar() As Single
        Get
            FontChar = mnFontChar
        End Get
        Set(ByVal Value As Single)
            If mnFontChar <> Value Then
                mnFontChar = Value
                RaiseEvent FontChanged()
            End If
            mnFontChar = Value
        End Set
    End Property
    ''' <summary>
    ''' Written only on the failure paths of SelectFont and GetFont and never cleared by a later
    ''' success, so it holds the text of the most recent failure.
    ''' </summary>
    Private msErrMsg As String
    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrMsg
        End Get
    End Property

#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Writes the fields directly, so construction raises no FontChanged.
    ''' </summary>
    Private Sub SetDefaults()
        msName = "MS Sans Serif"
        mbBold = True
        miSize = 8
        mbItalic = False
        mnFontChar = 0
    End Sub


#End Region

#Region "Class Level Variables"
    Private moException As PriroZo.cException
#End Region

#Region " Constructor "
    Public Sub New()
        SetDefaults()
    End Sub

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Shows the font dialog preselected with the current settings. On OK it copies name, size,
    ''' bold and italic into the fields without raising FontChanged and returns True; FontChar keeps
    ''' its value. Cancel or any exception returns False.
    ''' </summary>
    Public Function SelectFont() As Boolean

        Dim frmFont As New FontDialog()
        Dim oFont As Font = Nothing

        Try

            ' The two flags map to one of four styles; for example, bold True and italic False
            ' gives FontStyle.Bold alone.
            If mbBold = True And mbItalic = True Then
                oFont = New Font(msName, miSize, FontStyle.Bold Or FontStyle.Italic)
            ElseIf mbBold = True And mbItalic = False Then
                oFont = New Font(msName, miSize, FontStyle.Bold)
            ElseIf mbBold = False And mbItalic = True Then
                oFont = New Font(msName, miSize, FontStyle.Italic)
            Else
                oFont = New Font(msName, miSize, FontStyle.Regular)
            End If

            frmFont.Font = oFont

            If frmFont.ShowDialog() = DialogResult.OK Then

                msName = frmFont.Font.Name
                miSize = frmFont.Font.Size
                mbBold = frmFont.Font.Bold
                mbItalic = frmFont.Font.Italic

                Return True

            Else

                Return False

            End If


        Catch ex As Exception
            ' The text from GetLangString(298) is kept for ErrorMessage, and the Finally block
            ' still runs before False is returned.
            msErrMsg = GetLangString(298)
            Return False
        Finally
            ' oFont is still Nothing if the Font constructor threw, hence the check. The
            ' preselection font and the dialog are disposed on every path, including both returns.
            If oFont IsNot Nothing Then
                oFont.Dispose()
            End If
            frmFont.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Builds a new Font from the fields and hands it back through oFont; the caller owns it and
    ''' must dispose it. If construction fails, oFont keeps whatever the caller passed in and the
    ''' function returns False.
    ''' </summary>
    Public Function GetFont(ByRef oFont As Font) As Boolean

        Try
            Dim oStyle As FontStyle
            ' The Finally block resets the cursor to the default whether or not the Font is built.
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            If mbBold = True And mbItalic = True Then
                oStyle = FontStyle.Bold Or FontStyle.Italic
            ElseIf mbBold = True Then
                oStyle = FontStyle.Bold
            ElseIf mbItalic = True Then
                oStyle = FontStyle.Italic
            Else
                oStyle = FontStyle.Regular
            End If

            oFont = New Font(msName, miSize, oStyle, GraphicsUnit.Point, CByte(mnFontChar))
            Return True
        Catch ex As Exception
            GetFont = False
            msErrMsg = GetLangString(297)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' This is a shallow copy that starts with no FontChanged subscribers. moException is carried
    ''' over to the copy.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim oCopy As cFont = DirectCast(MemberwiseClone(), cFont)
        oCopy.FontChangedEvent = Nothing
        Return oCopy
    End Function
#End Region

#End Region

End Class
