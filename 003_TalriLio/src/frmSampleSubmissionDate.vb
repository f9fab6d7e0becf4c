''' <summary>
''' A modal dialog for choosing a sample submission date. The caller sets SubmissionDate. Load
''' copies it into the date picker and disables Accept. Ticking the checkbox enables the picker and
''' Accept and marks a pending edit; unticking undoes that. Accept writes the picker's date back to
''' SubmissionDate, sets ChangeMade and returns OK, so the caller reads both properties after
''' ShowDialog. Exception helpers are created on Load and cleared on FormClosing, and Escape closes
''' the form.
''' </summary>
Public Class frmSampleSubmissionDate

    ' 060813: to set Submission Date and also to update ChangeMade flag as True
#Region "ChangeMade"
    ''' <summary>
    ''' Only Accept sets this to True, and nothing in the form resets it, so a False value after
    ''' closing means SubmissionDate was not replaced.
    ''' </summary>
    Private mbChangeMade As Boolean = False
    Public Property ChangeMade() As Boolean
        Get
            Return mbChangeMade
        End Get
        Set(ByVal value As Boolean)
            mbChangeMade = value
        End Set
    End Property
#End Region

#Region "SubmissionDate"
    ''' <summary>
    ''' Must be set before Load runs, because Load pushes it into the picker.
    ''' </summary>
    Private mSubmissionDate As Date
    Public Property SubmissionDate() As Date
        Get
            Return mSubmissionDate
        End Get
        Set(ByVal value As Date)
            mSubmissionDate = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Pending-edit flag, separate from mbChangeMade. It is True only between ticking the checkbox
    ''' and accepting, and Accept does nothing while it is False.
    ''' </summary>
    Dim mbChangeDone As Boolean = False

    ' Dimension the error handler class
    Dim moException As PriroZo.cException = Nothing
    Dim moGlobalGen As PriroZo.cGlobalGen = Nothing

    ' Define the form wide variable that will stop infinite loop
    Private mbESCPressedOnForm As Boolean

    ''' <summary>
    ''' Load calls this before its Try block, so moException exists before any Catch on this form
    ''' calls HandleException.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    Private Sub DestroyCommonObjects()

        moException = Nothing
        moGlobalGen = Nothing
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Try

            ' Records Escape so the Finally block can close the form after the base class has
            ' handled the key. Any other key clears the flag.
            If (keyData = Keys.Escape) Then
                mbESCPressedOnForm = True
                ProcessDialogKey = MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnForm = False
                ProcessDialogKey = MyBase.ProcessDialogKey(keyData)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Because this is in Finally, the form closes on Escape even if base processing threw.
            If mbESCPressedOnForm = True Then
                If keyData = Keys.Escape Then Me.Close()
            End If
        End Try

    End Function

    Private Sub frmSampleSubmissionDate_FormClosing(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            'perform central destroy
            DestroyCommonObjects()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub frmSampleSubmissionDate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeCommonObjects()
        ' 060813: to set Submission Date and also to update ChangeMade flag as True
        Try
            LoadFromLanguageFile()
            dtpSubmissionDate.Value = mSubmissionDate
            ' Load leaves no pending edit, so Accept stays disabled until the checkbox is ticked.
            mbChangeDone = False
            btnAccept.Enabled = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            btnAccept.Enabled = True
            mbChangeDone = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' 060813: to set Submission Date and also to update ChangeMade flag as True
        Try
            If mbChangeDone = True Then
                ' .Date drops the time, so a picker value of 14:30 on a day is stored as midnight
                ' of that day.
                mSubmissionDate = dtpSubmissionDate.Value.Date
                mbChangeMade = True
                mbChangeDone = False
                ' DialogResult ends the modal dialog without disposing it, so the caller can still
                ' read SubmissionDate and ChangeMade.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub chkSampleSubmissionDate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSampleSubmissionDate.CheckedChanged
        ' Unticking disables the picker but keeps the date shown in it. Accept will still ignore
        ' that date, because the pending flag is cleared.
        If chkSampleSubmissionDate.Checked Then
            mbChangeDone = True
            btnAccept.Enabled = True
            dtpSubmissionDate.Enabled = True
        Else
            mbChangeDone = False
            btnAccept.Enabled = False
            dtpSubmissionDate.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' All three captions come from the same language entry.
            Me.Text = GetLangString(782)
            grpSubmissionDate.Text = GetLangString(782)
            chkSampleSubmissionDate.Text = GetLangString(782)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
