' Wraps the lookup form in a COM-registered class. The caller sets the option properties, which
' only store values in fields, and then calls ShowLookup. ShowLookup checks the required inputs,
' copies the options onto a form instance, shows it modally and keeps the form's selection in
' SelectedDataSet. While the form is open, its IndexChanged and ReloadLookup events clear the
' stored caption, data set, icon and menu flags, then raise GetChangedIndex or ReloadData so the
' caller's handler can set fresh values through the same properties, and finally push those values
' back onto the open form. ErrorMsg holds the language-table text for the last failure.
Option Strict Off
Option Explicit On
<ComClass(cLookup.ClassId, cLookup.InterfaceId, cLookup.EventsId)> Public Class cLookup

	''' <summary>
	''' These three GUIDs are the class, interface and events identities passed to the ComClass
	''' attribute above, so COM callers bind to them.
	''' </summary>
	Public Const ClassId As String = "B3C481AD-932A-4225-ACF2-1E2E954569F9"
	Public Const InterfaceId As String = "36ADFA13-A058-461d-BAAA-6E985E901CBB"
	Public Const EventsId As String = "1A9A18B2-CF03-4e53-ABE3-1C894E8F9EBC"

	Public Event GetChangedIndex(ByVal iSelectedIndex As Integer, ByVal sSelectedText As String)
	Public Event OpenMaintenance()
	Public Event ReloadData()

	'-- Members ----------------------------------------------------------------

	Dim WithEvents moFrmLookup As New frmLookup

	''' <summary>
	''' Required: ShowLookup refuses to open the form while this is empty.
	''' </summary>
	Dim msCaption As String
	Dim mbAllowMultiSelect As Boolean
	Dim msFileName As String
	Dim moDataSet As DataSet
	''' <summary>
	''' Result of the last dialog; Nothing when the form returned a data set with no tables.
	''' </summary>
	Dim moSelectedDataSet As DataSet
	''' <summary>
	''' Cleared at the start of each ShowLookup and filled from the language table when validation
	''' or the call fails.
	''' </summary>
	Dim msErrorMsg As String
	Dim mbSaveMenu As Boolean
	Dim mbFilterMenu As Boolean
	Dim mbArchiveMenu As Boolean
	Dim mbHelpMenu As Boolean
	Dim mbShowComboBox As Boolean
	Dim moLookupComboBox As New ComboBox
	Dim mbComboBox_SetDefaultLookup As Boolean
	Dim miComboBox_SetDefaultLookupIndex As Integer
	Dim mbShowSearchMenu As Boolean
	Dim moFormIcon As Form


	'Hide column
	Dim msHidddenColumnName() As String
	''' <summary>
	''' Number of accepted HiddenColumnName assignments; it is also the highest index ValidateIndex
	''' will accept, so slots fill in order from 0.
	''' </summary>
	Dim miHiddenColIndex As Integer
	Dim mbShowMaintenance As Boolean = False
	Dim mbRelaodData As Boolean = False
	''' <summary>
	''' The value 0 counts as unset and is replaced with OnTop when the lookup is shown.
	''' </summary>
	Dim muButtonsPosition As mGlobal.SetButtonsPosition

	''' <summary>
	''' One format string per column position; ShowLookup passes only the positions below the first
	''' table's column count.
	''' </summary>
	Dim msColumnFormatting() As String

	Dim mbAllowCustomSort As Boolean = False
	Dim mbShowMaximumVersion As Boolean = False
	Dim msVersionColumnName As String = ""
	Dim msKeyColumnNameToHandleMaxVersion As String = ""
	Dim mbAllowUserList As Boolean = False
	Dim msFilterString As String = ""
	Dim msHeaderString As String = ""
	Dim miColIndexForList As Integer
	Dim mbShowSotringOptions As Boolean = True
	Dim mbSearchTypeEntireString As Boolean = True
	Dim mbShowRange As Boolean = False
	Dim mbShowLookupWithoutSorting As Boolean = False
	Dim miRangeColumnIndex As Integer = 0
	Dim mbShowSortedColumnLabel As Boolean = False
	Dim mbOpenLookupFromVbApplication As Boolean = False
	Dim moException As New cException

	''' <summary>
	''' Update the form's SortLabel with the name of the column used to sort the list 
	''' </summary>
	''' <value>
	''' TRUE - Show the sorted column label
	''' FALSE - Do not show the sorted column label
	''' </value>
	''' <remarks></remarks>
	Public WriteOnly Property ShowSortedColumnLabel() As Boolean
		Set(ByVal Value As Boolean)
			mbShowSortedColumnLabel = Value
		End Set
	End Property

	''' <summary>
	''' Set if the sorting option are shown.
	''' </summary>
	''' <value>
	''' Used to hide the Sort Options
	''' </value>
	''' <remarks></remarks>
	Public WriteOnly Property ShowSortingOptions() As Boolean
		Set(ByVal Value As Boolean)
			mbShowSotringOptions = Value
		End Set
	End Property

	''' <summary>
	''' Consumed by the first maintenance click, which raises OpenMaintenance and then clears the
	''' flag; ReloadLookup sets it again.
	''' </summary>
	Public WriteOnly Property ShowMaintenance() As Boolean
		Set(ByVal Value As Boolean)
			mbShowMaintenance = Value
		End Set
	End Property
	''' <summary>
	''' Meant to be set inside a ReloadData handler, because the flag is reset to False just before
	''' that event is raised and read right after it.
	''' </summary>
	Public WriteOnly Property ReloadLookupData() As Boolean
		Set(ByVal Value As Boolean)
			mbRelaodData = Value
		End Set
	End Property

	'support the following members


	Public Property Caption() As String
		Get
			Caption = msCaption
		End Get
		Set(ByVal Value As String)
			msCaption = Value
		End Set
	End Property

	Public Property AllowMultiSelect() As Boolean
		Get
			AllowMultiSelect = mbAllowMultiSelect
		End Get
		Set(ByVal Value As Boolean)
			mbAllowMultiSelect = Value
		End Set
	End Property

	Public Property FileName() As String
		Get
			FileName = msFileName
		End Get
		Set(ByVal Value As String)
			msFileName = Value
		End Set
	End Property

	''' <summary>
	''' Used only when ShowComboBox is False; in combo box mode the form gets Nothing instead.
	''' </summary>
	Public Property DataSet() As DataSet
		Get
			DataSet = moDataSet
		End Get
		Set(ByVal Value As DataSet)
			moDataSet = Value
		End Set
	End Property

	Public Property SaveMenu() As Boolean
		Get
			SaveMenu = mbSaveMenu
		End Get
		Set(ByVal Value As Boolean)
			mbSaveMenu = Value
		End Set
	End Property

	Public Property FilterMenu() As Boolean
		Get
			FilterMenu = mbFilterMenu
		End Get
		Set(ByVal Value As Boolean)
			mbFilterMenu = Value
		End Set
	End Property

	Public Property ArchiveMenu() As Boolean
		Get
			ArchiveMenu = mbArchiveMenu
		End Get
		Set(ByVal Value As Boolean)
			mbArchiveMenu = Value
		End Set
	End Property

	Public Property HelpMenu() As Boolean
		Get
			HelpMenu = mbHelpMenu
		End Get
		Set(ByVal Value As Boolean)
			mbHelpMenu = Value
		End Set
	End Property
	Public Property ShowComboBox() As Boolean
		Get
			ShowComboBox = mbShowComboBox
		End Get
		Set(ByVal Value As Boolean)
			mbShowComboBox = Value
		End Set
	End Property
	''' <summary>
	''' In combo box mode it must be non-null and hold at least one item, or ShowLookup fails with
	''' message 84.
	''' </summary>
	Public Property LookupComboBox() As ComboBox
		Get
			LookupComboBox = moLookupComboBox
		End Get
		Set(ByVal Value As ComboBox)
			moLookupComboBox = Value
		End Set
	End Property

	''' <summary>
	''' Filled by ShowLookup after the dialog closes; a caller may also overwrite it.
	''' </summary>
	Public Property SelectedDataSet() As DataSet
		Get
			SelectedDataSet = moSelectedDataSet
		End Get
		Set(ByVal Value As DataSet)
			moSelectedDataSet = Value
		End Set
	End Property

	''' <summary>
	''' Empty after a successful ShowLookup.
	''' </summary>
	Public ReadOnly Property ErrorMsg() As String
		Get
			ErrorMsg = msErrorMsg
		End Get
	End Property

	''' <summary>
	''' This and the index below reach the form only in combo box mode.
	''' </summary>
	Public Property ComboBox_SetDefaultLookup() As Boolean
		Get
			ComboBox_SetDefaultLookup = mbComboBox_SetDefaultLookup
		End Get
		Set(ByVal Value As Boolean)
			mbComboBox_SetDefaultLookup = Value
		End Set
	End Property

	Public Property ComboBox_SetDefaultLookupIndex() As Integer
		Get
			ComboBox_SetDefaultLookupIndex = miComboBox_SetDefaultLookupIndex
		End Get
		Set(ByVal Value As Integer)
			miComboBox_SetDefaultLookupIndex = Value
		End Set
	End Property


	Public Property ShowSearchMenu() As Boolean
		Get
			ShowSearchMenu = mbShowSearchMenu
		End Get
		Set(ByVal Value As Boolean)
			mbShowSearchMenu = Value
		End Set
	End Property

	''' <summary>
	''' Only a form is stored here; when it is Nothing, the lookup form itself is passed as the icon
	''' source.
	''' </summary>
	Public Property FormIcon() As Form
		Get
			FormIcon = moFormIcon
		End Get
		Set(ByVal Value As Form)
			moFormIcon = Value
		End Set
	End Property
	''' <summary>
	''' Indexes must be filled in order. Valid indexes run from 0 up to the current count. For
	''' example, after two sets (count 2), index 2 is accepted and index 3 is ignored.
	''' </summary>
	Public WriteOnly Property HiddenColumnName(ByVal iHiddenColIndex As Integer) As String
		Set(ByVal Value As String)
			If ValidateIndex(iHiddenColIndex) Then
				' Grows the array to count + 1 slots, keeping earlier names, so the accepted index
				' always fits.
				ReDim Preserve msHidddenColumnName(miHiddenColIndex)
				msHidddenColumnName(iHiddenColIndex) = Value.Trim
				' Advances on every accepted set, including one that rewrites an earlier index.
				miHiddenColIndex = miHiddenColIndex + 1
			End If
		End Set
	End Property

	Public WriteOnly Property ButtonsPosition() As mGlobal.SetButtonsPosition
		Set(ByVal Value As mGlobal.SetButtonsPosition)
			muButtonsPosition = Value
		End Set
	End Property

	Public WriteOnly Property ColumnFormatting(ByVal iColumnIndex As Integer) As String
		Set(ByVal Value As String)
			' The array grows to cover the index and never shrinks, so indexes may be set in any
			' order. Setting index 3 first leaves 0 to 2 as Nothing.
			If msColumnFormatting Is Nothing OrElse msColumnFormatting.Length <= iColumnIndex Then
				ReDim Preserve msColumnFormatting(iColumnIndex)
			End If
			msColumnFormatting(iColumnIndex) = Value
		End Set
	End Property

	Public WriteOnly Property AllowCustomSort() As Boolean
		Set(ByVal Value As Boolean)

			mbAllowCustomSort = Value
		End Set
	End Property


	Public WriteOnly Property ShowMaximumVersion() As Boolean
		Set(ByVal Value As Boolean)

			mbShowMaximumVersion = Value
		End Set
	End Property

	Public WriteOnly Property VersionColumnName() As String
		Set(ByVal Value As String)

			msVersionColumnName = Value
		End Set
	End Property
	Public WriteOnly Property KeyColumnNameToHandleMaxVersion() As String
		Set(ByVal Value As String)

			msKeyColumnNameToHandleMaxVersion = Value
		End Set
	End Property
	Public WriteOnly Property AllowUserList() As Boolean
		Set(ByVal Value As Boolean)

			mbAllowUserList = Value
		End Set
	End Property
	''' <summary>
	''' Required whenever AllowUserList is True; an empty value makes ShowLookup fail with message
	''' 130.
	''' </summary>
	Public WriteOnly Property FilterForList() As String
		Set(ByVal Value As String)

			msFilterString = Value
		End Set
	End Property

	Public WriteOnly Property HeaderForList() As String
		Set(ByVal Value As String)

			msHeaderString = Value
		End Set
	End Property
	Public WriteOnly Property ColumnForListToFill() As Integer
		Set(ByVal Value As Integer)

			miColIndexForList = Value
		End Set
	End Property
	''' <summary>
	''' Passed to the form only when the search menu is shown.
	''' </summary>
	Public WriteOnly Property SearchTypeEntireString() As Boolean
		Set(ByVal Value As Boolean)

			mbSearchTypeEntireString = Value
		End Set
	End Property
	''' <summary>
	''' This flag and RangeColumnIndex are forced off and to 0 by ShowLookup when multi-select is
	''' off, and the stored fields keep those values afterwards.
	''' </summary>
	Public WriteOnly Property ShowRange() As Boolean
		Set(ByVal Value As Boolean)

			mbShowRange = Value
		End Set
	End Property

	Public WriteOnly Property ShowLookupWithoutSorting() As Boolean
		Set(ByVal Value As Boolean)

			mbShowLookupWithoutSorting = Value
		End Set
	End Property
	Public WriteOnly Property RangeColumnIndex() As Integer
		Set(ByVal Value As Integer)

			miRangeColumnIndex = Value
		End Set
	End Property
	''' <summary>
	''' True - Is loaded from a VB Application
	''' False - Is loaded from a MS Office app
	''' </summary>
	''' <value></value>
	''' <remarks></remarks>
	Public Property OpenLookupFromVbApplication() As Boolean
		Get
			Return mbOpenLookupFromVbApplication
		End Get
		Set(ByVal Value As Boolean)
			mbOpenLookupFromVbApplication = Value
		End Set
	End Property

	'---------------------------------------------------------------------
	Private Function ValidateColumnName(ByVal iColIndex As Integer) As Boolean
		' True only when the first table of the data set has a column with the stored hidden name;
		' any exception, such as a data set without tables, yields False.
		Try
			ValidateColumnName = False
			If moDataSet.Tables(0).Columns.Contains(msHidddenColumnName(iColIndex)) Then
				ValidateColumnName = True
			End If
		Catch ex As Exception
			ValidateColumnName = False
			moException.HandleException(ex)
		Finally

		End Try
	End Function
	'-----------------------------------------------------
	Private Function ValidateIndex(ByVal iHiddenColIndex As Integer) As Boolean
		Try
			ValidateIndex = True

			' Rejects negative indexes and any index past the current count, which keeps the
			' hidden-name array without gaps.
			If iHiddenColIndex < 0 = True Or iHiddenColIndex > miHiddenColIndex = True Then

				ValidateIndex = False
			End If


		Catch ex As Exception
			ValidateIndex = True
			moException.HandleException(ex)

		Finally

		End Try
	End Function
	'-----------------------------------------------------

	Public Function ShowLookup() As Boolean

		Try

			Dim x As Integer
			Dim bReturn As Boolean
			Dim ofrm As frmLookup

			msErrorMsg = ""

			bReturn = True

			' The form is released at the end of every call, so each call after the first builds a
			' new form. The form created with the field serves only the first call.
			If moFrmLookup Is Nothing Then
				moFrmLookup = New frmLookup
			End If
			ofrm = moFrmLookup

			' Checks run in order and stop at the first failure, so ErrorMsg names only that one.
			If msCaption = "" Then
				msErrorMsg = mGlobal.GetLangString(71)
				bReturn = False
			End If
			If bReturn Then

				' Plain mode needs a data set, while combo box mode needs a combo box with items;
				' the other source is not checked.
				If mbShowComboBox = False Then
					If moDataSet Is Nothing Then
						msErrorMsg = mGlobal.GetLangString(73)
						bReturn = False
					End If
				ElseIf mbShowComboBox = True Then
					If moLookupComboBox Is Nothing Then
						msErrorMsg = GetLangString(84)
						bReturn = False
					ElseIf moLookupComboBox.Items.Count = 0 Then

						msErrorMsg = GetLangString(84)
						bReturn = False
					End If
				End If
			End If

			If bReturn Then

				' A user list also needs a filter string.
				If mbAllowUserList Then

					If msFilterString = "" Then
						bReturn = False
						msErrorMsg = mGlobal.GetLangString(130)
					End If

				End If
			End If
			ShowLookup = bReturn
			If mbShowComboBox Then
				ofrm.SaveMenu = False
				ofrm.FilterMenu = False
				ofrm.ArchiveMenu = False
				ofrm.HelpMenu = False
				ofrm.AllowMultiSelect = False
			End If

			If ShowLookup Then

				ofrm.Caption = msCaption

				ofrm.AllowMultiSelect = mbAllowMultiSelect
				ofrm.ShowSortingOptions = mbShowSotringOptions
				ofrm.LookupComboBox = Nothing

				ofrm.LookupComboBox = moLookupComboBox

				ofrm.SaveMenu = mbSaveMenu
				ofrm.FilterMenu = mbFilterMenu
				ofrm.ArchiveMenu = mbArchiveMenu
				ofrm.HelpMenu = mbHelpMenu
				ofrm.ShowSearchMenu = mbShowSearchMenu
				ofrm.ShowComboBox = mbShowComboBox
				ofrm.ShowMaintenance = mbShowMaintenance
				ofrm.AllowUserList = mbAllowUserList
				ofrm.FilterForList = msFilterString
				ofrm.HeaderForList = msHeaderString
				ofrm.ColumnForListToFill = miColIndexForList
				If mbShowSearchMenu Then
					ofrm.SearchTypeEntireString = mbSearchTypeEntireString
				End If
				' This mutates the stored fields, so later calls keep range off even if
				' multi-select is turned back on without resetting them.
				If Not mbAllowMultiSelect Then
					mbShowRange = False
					miRangeColumnIndex = 0
				End If
				ofrm.RangeColumnIndex = miRangeColumnIndex
				ofrm.ShowRange = mbShowRange
				ofrm.ShowLookupWithoutSorting = mbShowLookupWithoutSorting
				' The form receives either the data set or the combo box defaults, never both.
				If Not mbShowComboBox Then


					ofrm.DataSet = moDataSet
				Else
					ofrm.DataSet = Nothing
					ofrm.ComboBox_SetDefaultLookup = mbComboBox_SetDefaultLookup
					ofrm.ComboBox_SetDefaultLookupIndex = miComboBox_SetDefaultLookupIndex
				End If
				If Not moFormIcon Is Nothing Then
					ofrm.FormIcon = moFormIcon
				Else
					ofrm.FormIcon = moFrmLookup
				End If
				' Hide the column
				If Not msHidddenColumnName Is Nothing Then
					' Blank slots are skipped. A name is sent to the form's default indexed
					' property only when the first table has that column.
					For x = 0 To msHidddenColumnName.Length - 1
						If msHidddenColumnName(x).Trim <> "" Then
							If ValidateColumnName(x) Then
								ofrm(x) = msHidddenColumnName(x)
							End If
						End If
					Next


				End If
				' Formatting is skipped when there is no data set, as in combo box mode.
				If Not msColumnFormatting Is Nothing Then
					If Not moDataSet Is Nothing Then
						For x = 0 To msColumnFormatting.Length - 1
							If x < moDataSet.Tables(0).Columns.Count Then
								ofrm.ColumnFormatting(x) = msColumnFormatting(x)
							End If
						Next
					End If
				End If

				' -- Changes we don't want lookup to appear thru the taskbar
				ofrm.ShowInTaskbar = False

				' Fills in the default only when no position was set, and the stored field keeps
				' OnTop for later calls.
				If muButtonsPosition = 0 Then
					muButtonsPosition = mGlobal.SetButtonsPosition.OnTop
				End If

				ofrm.ButtonsPosition = muButtonsPosition
				ofrm.AllowCustomSort = mbAllowCustomSort

				ofrm.ShowMaximumVersion = mbShowMaximumVersion
				ofrm.VersionColumnName = msVersionColumnName
				ofrm.KeyColumnNameToHandleMaxVersion = msKeyColumnNameToHandleMaxVersion
				ofrm.ShowLookupFromVBApplication = mbOpenLookupFromVbApplication
				ofrm.ShowSortedColumnLabel = mbShowSortedColumnLabel



				' Blocks until the user closes the form; the index-changed, maintenance and reload
				' events are handled during this wait.
				ofrm.ShowDialog()

				' A selection with no tables is reported as Nothing, so callers test
				' SelectedDataSet for Nothing rather than for an empty set.
				If ofrm.SelectedDataSet.Tables.Count = 0 Then
					moSelectedDataSet = Nothing
				Else
					moSelectedDataSet = ofrm.SelectedDataSet

				End If

			End If
			' Dropping the reference also detaches the WithEvents handlers from that form, on
			' success and on failed validation alike.
			ofrm = Nothing
			moFrmLookup = Nothing

		Catch ex As Exception
			' Message 1 is the general failure text, and message 2 is appended when the exception
			' handler writes to its log.
			msErrorMsg = mGlobal.GetLangString(1)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & " " & mGlobal.GetLangString(2)
			End If
			moException.HandleException(ex)
			ShowLookup = False

		End Try

	End Function

	Sub New()
		MyBase.New()

		'-- Init members --------------------------------------------------------
		mbAllowMultiSelect = True
		' Defaults: multi-select and the search menu on, the other menus and combo box mode off,
		' and exceptions shown to the user.
		mbSaveMenu = False
		mbFilterMenu = False
		mbArchiveMenu = False
		mbHelpMenu = False
		mbShowComboBox = False
		mbComboBox_SetDefaultLookup = False
		mbShowSearchMenu = True
		moException.ShowMessage = True
		'-------------------------------------------------------------------------

	End Sub

	' Informs the calling application when the selected index is changed.
	Private Sub moFrmLookup_IndexChanged(ByVal iSelectedIndex As Integer, _
	  ByVal sSelectedText As String) Handles moFrmLookup.IndexChanged
		Try
			' Clears the stored settings first, so anything the GetChangedIndex handler does not
			' set reaches the form as empty or off.
			moDataSet = Nothing
			msCaption = ""
			mbAllowMultiSelect = False
			mbSaveMenu = False
			mbFilterMenu = False
			mbArchiveMenu = False
			mbHelpMenu = False
			moFormIcon = Nothing
			mbShowSearchMenu = True

			' Raised synchronously, so values the caller sets through the properties in its
			' handler are already stored when the block below runs.
			RaiseEvent GetChangedIndex(iSelectedIndex, sSelectedText)

			' Pushes the refreshed values onto the still-open form. The version settings are not
			' cleared above, so their earlier values are sent again.
			With moFrmLookup
				.Caption = msCaption
				.AllowMultiSelect = mbAllowMultiSelect
				.DataSet = moDataSet
				.SaveMenu = mbSaveMenu
				.FilterMenu = mbFilterMenu
				.ArchiveMenu = mbArchiveMenu
				.HelpMenu = mbHelpMenu
				.FormIcon = moFormIcon
				.ShowSearchMenu = mbShowSearchMenu
				.ShowMaximumVersion = mbShowMaximumVersion
				.VersionColumnName = msVersionColumnName
				.KeyColumnNameToHandleMaxVersion = msKeyColumnNameToHandleMaxVersion
			End With
		Catch ex As Exception
			msErrorMsg = mGlobal.GetLangString(1)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & " " & mGlobal.GetLangString(2)
			End If
			moException.HandleException(ex)
		End Try
	End Sub

	Private Sub moFrmLookup_OpenMaintenanceClick() Handles moFrmLookup.OpenMaintenanceClick

		Try

			' Raises OpenMaintenance only once: clearing the flag makes later clicks do nothing
			' until ReloadLookup or the ShowMaintenance property enables it again.
			If mbShowMaintenance = True Then
				RaiseEvent OpenMaintenance()
				mbShowMaintenance = False

			Else

			End If

		Catch ex As Exception
			msErrorMsg = mGlobal.GetLangString(1)
			If moException.WriteToLog = True Then
				msErrorMsg = msErrorMsg & " " & mGlobal.GetLangString(2)
			End If
			moException.HandleException(ex)
		End Try

	End Sub
	Private Sub moFrmLookup_ReloadLookup() Handles moFrmLookup.ReloadLookup

		moDataSet = Nothing
		msCaption = ""
		mbAllowMultiSelect = False
		mbSaveMenu = False
		mbFilterMenu = False
		mbArchiveMenu = False
		mbHelpMenu = False
		moFormIcon = Nothing
		mbShowSearchMenu = True

		' Reset before the event so that only a handler setting ReloadLookupData to True makes the
		' form reload.
		mbRelaodData = False
		' let the calling application reload the data
		RaiseEvent ReloadData()

		Dim rForm As frmLookup
		rForm = moFrmLookup
		' Passes on the flag the ReloadData handler left, or False when it did not set one.
		rForm.ReloadData = mbRelaodData


		rForm.Caption = msCaption
		rForm.AllowMultiSelect = mbAllowMultiSelect
		rForm.DataSet = moDataSet
		rForm.SaveMenu = mbSaveMenu
		rForm.FilterMenu = mbFilterMenu
		rForm.ArchiveMenu = mbArchiveMenu
		rForm.HelpMenu = mbHelpMenu
		rForm.FormIcon = moFormIcon
		rForm.ShowSearchMenu = mbShowSearchMenu
		' After a reload, maintenance is always re-enabled both on the form and here, whatever
		' ShowMaintenance was set to before.
		rForm.ShowMaintenance = True
		rForm = Nothing
		mbShowMaintenance = True
	End Sub

End Class
