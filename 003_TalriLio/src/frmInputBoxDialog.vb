Option Strict On
Option Explicit On

Imports PriroZo
Imports System.Windows.Forms.Keys

Public Class frmInputBoxDialog

#Region "Class Level Variables"
    ''' <summary>
    ''' Refreshed from the text box on every TextChanged and emptied by Cancel, so ReturnValue reads
    ''' the current text after OK and an empty string after Cancel.
    ''' </summary>
    Private msReturnValue As String = ""
    Private msTitle As String = ""
    Private msCaption As String = ""
    ''' <summary>
    ''' Switches the key handlers into a mode that blocks typing but lets Ctrl combinations, V, Home
    ''' and Delete through. The TextBox's own ReadOnly property is not set here.
    ''' </summary>
    Private mbIsTextBoxReadOnly As Boolean = False

    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = New cGlobalGen
    Private miMaxLengthOfInput As Integer = 0
    ''' <summary>
    ''' Starts True, and KeyDown sets it to True whenever Ctrl is held. KeyPress discards typed
    ''' characters in read-only mode only when this flag is False.
    ''' </summary>
    Private mbCtrlKeyPressed As Boolean = True

#End Region

    Public Sub New()
        InitializeComponent()
        ' Activated fires each time the form gains focus, so property values set before the dialog
        ' is shown are applied when it appears.
        AddHandler Me.Activated, AddressOf frmInputBoxDialog_Activated
    End Sub

    ''' <summary>
    ''' Shows the title, caption and input limit the caller set, and puts the cursor in the box.
    ''' </summary>
    Private Sub frmInputBoxDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Text = msTitle
        lblInputLable.Text = msCaption
        ' Only a positive limit is applied. The default of 0 leaves the TextBox's own MaxLength
        ' unchanged.
        If miMaxLengthOfInput > 0 Then txtInputValue.MaxLength = miMaxLengthOfInput
        txtInputValue.Focus()
    End Sub

#Region "Properties"
    Friend ReadOnly Property ReturnValue() As String
        Get
            Return msReturnValue
        End Get
    End Property
    Friend WriteOnly Property InputBoxTitle() As String
        Set(ByVal Value As String)
            msTitle = Value
        End Set
    End Property
    Friend WriteOnly Property InputBoxCaption() As String
        Set(ByVal Value As String)
            msCaption = Value
        End Set
    End Property
    Friend WriteOnly Property MakeInputBoxReadOnly() As Boolean
        Set(ByVal Value As Boolean)
            mbIsTextBoxReadOnly = Value
        End Set
    End Property
    Friend WriteOnly Property MaxInputLength() As Integer
        Set(ByVal Value As Integer)
            miMaxLengthOfInput = Value
        End Set
    End Property
#End Region

#Region "Procedures"
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' A fresh exception handler is created on each click.
        moException = New cException

        Try

            ' Setting DialogResult on a modally shown form closes it, and the caller then reads
            ' ReturnValue.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub txtInputValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInputValue.KeyDown
        If mbIsTextBoxReadOnly = False Then
            ' Enter calls the OK handler directly rather than waiting for a button press.
            If e.KeyCode = Keys.Enter Then
                Call btnOk_Click(sender, e)
            Else
                ' With Shift held, only the quote key is blocked, which removes the double-quote
                ' character on layouts where Shift+quote produces it.
                If e.Shift = True Then
                    If e.KeyCode = Keys.OemQuotes Then
                        e.SuppressKeyPress = True
                    End If
                Else
                    ' Without Shift, the main-row minus, keypad minus, comma and quote keys are
                    ' swallowed before they reach the box.
                    If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
                        e.SuppressKeyPress = True
                    ElseIf e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                    ElseIf e.KeyCode = Keys.OemQuotes Then
                        e.SuppressKeyPress = True ''to prevent a beep sound when users press " key
                    End If
                End If
            End If
        Else
            ' In read-only mode, Ctrl combinations, V, Home and Delete are let through. Every
            ' other key is suppressed, so its KeyPress never fires.
            If e.Control = True Then
                mbCtrlKeyPressed = True
            ElseIf e.KeyCode = Keys.V Then
            ElseIf e.KeyCode = Keys.Home OrElse e.KeyCode = Keys.Delete Then
            Else
                e.SuppressKeyPress = True
            End If
        End If


    End Sub
    Private Sub txtInputValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInputValue.KeyPress

        ' This second filter runs at character level and replaces the typed character with
        ' ChrW(0), so nothing is inserted.
        If mbIsTextBoxReadOnly = True Then
            If Not mbCtrlKeyPressed = True Then
                e.KeyChar = Microsoft.VisualBasic.ChrW(0)
            End If
        End If

    End Sub
    Private Sub txtInputValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInputValue.TextChanged

        ' Text made only of whitespace counts as empty and keeps OK disabled, but the untrimmed
        ' text is what gets stored below.
        If txtInputValue.Text.Trim() <> "" Then
            btnOk.Enabled = True
        Else
            btnOk.Enabled = False
        End If

        msReturnValue = txtInputValue.Text

    End Sub
    Private Sub frmInputBoxDialog_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape ends the dialog with Cancel. ReturnValue still holds whatever text was last
        ' typed.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The value is emptied before hiding, so a caller reading ReturnValue after Cancel gets an
        ' empty string.
        msReturnValue = ""
        Me.Hide()
    End Sub
#End Region

End Class
