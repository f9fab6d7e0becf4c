' Edits a note string in a dialog. The caller sets Notes before showing the form and reads Notes
' and ChangeMade after it closes. On load the text box is filled and Accept is disabled. Any edit
' enables Accept and marks a pending change. Accepting, or answering Yes to the prompt on close,
' copies the text back and sets ChangeMade.
Option Explicit On

Imports PriroZo

Public Class frmFeedNotes
    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' Records whether the last dialog key was Escape, so the Finally block in ProcessDialogKey
    ''' knows to close the form.
    ''' </summary>
    Private mbESCPressedOnForm As Boolean

    ''' <summary>
    ''' Result flag read by the caller, set only when edited text is saved.
    ''' </summary>
    Private mbChangeMade As Boolean = False
    Private msFeedNote As String = ""

    ''' <summary>
    ''' True while the text box holds edits not yet saved since load or the last Accept.
    ''' </summary>
    Private mbChangeDone As Boolean = False

    Public Property Notes() As String
        Get
            Return msFeedNote
        End Get
        Set(ByVal value As String)
            msFeedNote = value
        End Set
    End Property

    Public Property ChangeMade() As Boolean
        Get
            Return mbChangeMade
        End Get
        Set(ByVal value As Boolean)
            mbChangeMade = value
        End Set
    End Property

    Private Sub InitializeCommonObjects()
        moException = New cException
        moGlobalGen = New cGlobalGen
    End Sub

    Private Sub DestroyCommonObjects()
        moException = Nothing
        moGlobalGen = Nothing
    End Sub

    ''' <summary>
    ''' Escape is passed to the base handler first, then the form is closed in Finally, so it goes
    ''' through FormClosing and its save prompt.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If keyData = Keys.Escape Then
                mbESCPressedOnForm = True
                Return MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnForm = False
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If mbESCPressedOnForm = True Then
                If keyData = Keys.Escape Then
                    Me.Close()
                End If
            End If
        End Try
    End Function

    Private Sub frmFeedNotes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Prompts only when edits are unsaved; answering No discards them and leaves
            ' ChangeMade unchanged.
            If mbChangeDone Then
                If (MessageBox.Show(mGlobal.GetLangString(32), mGlobal.gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                    msFeedNote = txtNotes.Text
                    mbChangeMade = True
                    Me.Hide()
                    DestroyCommonObjects()
                Else
                    DestroyCommonObjects()
                End If
            Else
                DestroyCommonObjects()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub frmFeedNotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitializeCommonObjects()
        Try
            LoadFromLanguageFile()
            txtNotes.Text = msFeedNote
            ' Filling the text box above raises TextChanged, so the flag and the button are reset
            ' afterwards.
            mbChangeDone = False
            btnAccept.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub txtNotes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNotes.TextChanged
        Try
            ' Any edit counts, even one that restores the original text.
            btnAccept.Enabled = True
            mbChangeDone = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If mbChangeDone Then
                msFeedNote = txtNotes.Text
                mbChangeMade = True
                ' Cleared before setting DialogResult, which closes the modal form, so FormClosing
                ' does not prompt again.
                mbChangeDone = False
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            Me.Text = GetLangString(775)
            lblNote.Text = GetLangString(691)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
