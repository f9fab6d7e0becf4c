' Runs three one-time database upgrades, each guarded by its own flag key in the DBInfo table.
' When a key's DBValue is not TRUE, its function applies its changes in order, and each step runs
' only if the previous one succeeded. It then stamps the DBDate row with today's date and adds the
' key with value True, so the upgrade is skipped on later calls. All three use the shared
' LanriVex.cInit.Database object: they open it themselves and close it before returning, unless
' opening failed or an exception was raised. Database failures come back in the ByRef sErrorMsg
' with localized text appended; exceptions go to moException and the function returns False.
Imports LanriVex

Partial Public Module mGlobal

#Region " private variables"

#End Region

#Region " Public utility functions..."
	''' <summary>
	''' Guarded by the UPDAMTSSourceID key, sets to NONE each JALNENEX source ID and name that only
	''' repeats the feed's own SourceID or Name. It then overwrites every feed's JALNENEX_CreateDate
	''' with the fixed date written in the SQL.
	''' </summary>
	Private Function UpdateJALNENEXSourceIDNameAndCreateDate(ByRef sErrorMsg As String) As Boolean
		Dim Success As Boolean = False
		Dim sSQL As String = ""
		Dim sRetMsg As String = ""
		Dim oDatatable As DataTable = Nothing
		Dim oRowArray() As DataRow
		Dim oDR As DataRow
		Dim sDateValue As String = ""
		Try
			With LanriVex.cInit.Database
				' If the connection cannot be opened, its error is returned and nothing is
				' changed.
				If .OpenConnection = True Then
					sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("UPDAMTSSourceID", False)
					' Prefixing "" turns a null result into an empty string, so an absent key
					' counts as not done; Trim and UCase accept any casing or padding of TRUE.
					sRetMsg = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)
					If UCase(sRetMsg.Trim) <> "TRUE" Then
						' Only rows whose JALNENEX source equals their own SourceID are marked
						' 'NONE'. Other rows keep their value.
						sSQL = "UPDATE Feeds SET JALNENEX_SourceID = 'NONE' WHERE JALNENEX_SourceID = SourceID"
						' The result of ExecuteNonQuery is ignored; success is judged only by the
						' wrapper's ErrorMsg being empty afterwards.
						.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
						If .ErrorMsg = "" Then
							Success = True
						Else
							Success = False
							sErrorMsg = .ErrorMsg
							' The message is the database error followed by localized strings;
							' only the middle one (822, 823 or 824) differs between the three
							' steps.
							sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
							   & Space(1) & GetLangString(822) & Space(1) & GetLangString(818)
						End If
						' Once a step fails, Success stays False and every later step is skipped,
						' including writing the flag, so the whole upgrade runs again on the next
						' call.
						If Success = True Then
							sSQL = "UPDATE Feeds SET JALNENEX_Name = 'NONE' WHERE JALNENEX_Name = Name"
							.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
							If .ErrorMsg = "" Then
								Success = True
							Else
								Success = False
								sErrorMsg = .ErrorMsg
								sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
								   & Space(1) & GetLangString(823) & Space(1) & GetLangString(818)
							End If
						End If
						If Success = True Then
							' Access takes date literals between # signs; other database types get
							' an ISO 8601 string.
							If .DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
								sSQL = "UPDATE Feeds SET JALNENEX_CreateDate = #1/1/1900#"
							Else
								sSQL = "UPDATE Feeds SET JALNENEX_CreateDate = '1900-01-01T00:00:00'"
							End If
							.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
							If .ErrorMsg = "" Then
								Success = True
							Else
								Success = False
								sErrorMsg = .ErrorMsg
								sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
								   & Space(1) & GetLangString(824) & Space(1) & GetLangString(818)
							End If
						End If
						If Success = True Then 'Adding all the info into DBInfo Table 

							' Loads the whole DBInfo table so the DBDate row can be edited and the
							' flag row added in memory, then saves only what changed.
							sSQL = "SELECT * FROM DBInfo"
							oDatatable = .GetDataTableUsingDataReader(sSQL, "DBInfo")
							If Not oDatatable Is Nothing Then
								If oDatatable.Rows.Count > 0 Then
									oRowArray = oDatatable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))

									If oRowArray.Length > 0 Then
										' Now().Date is converted implicitly to text, so the
										' stored value follows the current culture's date format.
										sDateValue = Now().Date
										oRowArray(0)("DBValue") = sDateValue
										oRowArray = Nothing
									End If
								End If
								' The flag row is added even when DBInfo had no rows; only the
								' DBDate update needs an existing row.
								oDR = oDatatable.NewRow
								oDR("DBKey") = "UPDAMTSSourceID"
								oDR("DBValue") = "True"
								oDatatable.Rows.Add(oDR)
								oDR = Nothing
							End If
							' GetChanges passes just the edited DBDate row and the new flag row;
							' sSQL still holds the SELECT used to load the table.
							.Save_To_Database(oDatatable.GetChanges, sSQL)

							If .ErrorMsg = "" Then
								Success = True
							Else
								Success = False
								sErrorMsg = .ErrorMsg
							End If
						End If
						.CloseConnection()
					Else
						' Flag already set, so there is nothing to do and the result is success.
						Success = True
						.CloseConnection()
					End If
				Else
					Success = False
					sErrorMsg = .ErrorMsg
				End If
			End With
		Catch ex As Exception
			Success = False
			moException.HandleException(ex)
		Finally
			UpdateJALNENEXSourceIDNameAndCreateDate = Success
		End Try
	End Function

	''' <summary>
	''' On SQL Server only, and once per database through the ProductTypesSQL key, converts
	''' ProductTypes.ProductTypeID from bigint to nvarchar(255). It seeds three default product
	''' types when appropriate and sets every Composite_Feeds row to Supplement.
	''' </summary>
	Private Function InsertDefaultProductTypesForSQL(ByRef sErrorMsg As String) As Boolean
		Dim Success As Boolean = False
		Dim sSQL As String = ""
		Dim sRetMsg As String = ""
		Dim oDatatable As DataTable = Nothing
		Dim oRowArray() As DataRow
		Dim oDR As DataRow
		Dim sDateValue As String = ""
		Dim oProductTypesTable As DataTable = Nothing
		Dim iRecordCount As Integer = 0
		Dim sPKConstraint As String = ""
		Try
			With LanriVex.cInit.Database
				If .OpenConnection = True Then
					If .DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
						sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("ProductTypesSQL", False)
						sRetMsg = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)
						If UCase(sRetMsg.Trim) <> "TRUE" Then
							sSQL = "SELECT * FROM ProductTypes"
							oProductTypesTable = .GetDataTableUsingDataReader(sSQL, "ProductTypes")
							' If ProductTypes has no ProductTypeID column, Success stays False and
							' all later steps are skipped, the flag included.
							If oProductTypesTable.Columns.Contains("ProductTypeID") = True Then
								' A .NET Int64 column corresponds to SQL Server bigint; only that
								' type triggers the key conversion.
								If oProductTypesTable.Columns("ProductTypeID").DataType.ToString.Equals("System.Int64") Then
									Success = False
									' Reads the table's primary key name so it can be dropped and
									' re-created under the same name, because SQL Server will not
									' alter a column that a primary key depends on.
									sSQL = "Select name FROM sys.key_constraints   WHERE type = 'PK' AND OBJECT_NAME(parent_object_id) = 'ProductTypes'"
									sPKConstraint = CType(.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL), String)
									' With no primary key found, Success stays False and nothing
									' further runs.
									If sPKConstraint <> "" Then
										' Doubling ] escapes the name inside the bracketed
										' identifier; for example, PK]x becomes [PK]]x].
										sSQL = "ALTER TABLE ProductTypes DROP CONSTRAINT [" & sPKConstraint.Replace("]", "]]") & "]"
										.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
										If .ErrorMsg = "" Then
											Success = True
										End If
									End If
									If Success = True Then
										Success = False
										sSQL = "ALTER TABLE ProductTypes ALTER COLUMN ProductTypeID nvarchar(255) NOT NULL"
										.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
										If .ErrorMsg = "" Then
											Success = True
										End If

										' Re-creates the key under its old name, clustered on the
										' column that is now text.
										sSQL = "ALTER TABLE ProductTypes ADD CONSTRAINT [" & sPKConstraint.Replace("]", "]]") & "] PRIMARY KEY CLUSTERED (ProductTypeID)"
										.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
										If .ErrorMsg = "" Then
											Success = True
										End If
									End If
								Else
									' The column is already text, so the rows are counted and
									' defaults are seeded only into an empty table.
									Success = True
									sSQL = "SELECT count(*) from ProductTypes"
									iRecordCount = .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)
								End If

							End If

							' In the conversion branch iRecordCount is never read from the table
							' and stays 0, so the defaults are inserted in that case too.
							If Success = True Then
								If iRecordCount = 0 Then
									' Values are positional, so they must follow the column order
									' of ProductTypes; only Supplement gets 1 in the third column.
									sSQL = "INSERT INTO ProductTypes values('Supplement','Supplement',1)"
									.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
									If .ErrorMsg = "" Then
										Success = True
									Else
										Success = False
										sErrorMsg = .ErrorMsg
										sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
												  & Space(1) & GetLangString(833)
									End If
								ElseIf iRecordCount > 0 Then
									Success = True
								End If
							End If

							If Success = True Then
								If iRecordCount = 0 Then
									sSQL = "INSERT INTO ProductTypes values('Complete','Complete',0)"
									.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
									If .ErrorMsg = "" Then
										Success = True
									Else
										Success = False
										sErrorMsg = .ErrorMsg
										sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
												  & Space(1) & GetLangString(833)
									End If
								End If
							End If
							'Now insert mineral into ProductTypes
							If Success = True Then
								If iRecordCount = 0 Then
									sSQL = "INSERT INTO ProductTypes values('Mineral','Mineral',0)"
									.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
									If .ErrorMsg = "" Then
										Success = True
									Else
										Success = False
										sErrorMsg = .ErrorMsg
										sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
												  & Space(1) & GetLangString(833)
									End If
								End If
								' Runs whatever the row count, so every composite feed becomes
								' Supplement whenever the inserts succeeded or were not needed.
								If Success = True Then
									sSQL = "UPDATE Composite_Feeds SET Product_Type = 'Supplement'"

									.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

									If .ErrorMsg = "" Then
										Success = True
									Else
										Success = False
										sErrorMsg = .ErrorMsg
										sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(816) _
												  & Space(1) & GetLangString(834) & Space(1) & GetLangString(821)
									End If
								End If
							End If
							' Same DBInfo pattern as above, recording the ProductTypesSQL key.
							If Success = True Then
								sSQL = "SELECT * FROM DBInfo"
								oDatatable = .GetDataTableUsingDataReader(sSQL, "DBInfo")
								If Not oDatatable Is Nothing Then
									If oDatatable.Rows.Count > 0 Then
										oRowArray = oDatatable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))

										If oRowArray.Length > 0 Then
											sDateValue = Now().Date
											oRowArray(0)("DBValue") = sDateValue
											oRowArray = Nothing
										End If
									End If
									oDR = oDatatable.NewRow
									oDR("DBKey") = "ProductTypesSQL"
									oDR("DBValue") = "True"
									oDatatable.Rows.Add(oDR)
									oDR = Nothing
								End If
								.Save_To_Database(oDatatable.GetChanges, sSQL)
								If .ErrorMsg = "" Then
									Success = True
								Else
									Success = False
									sErrorMsg = .ErrorMsg
								End If
							End If
							.CloseConnection()
						Else
							Success = True
							.CloseConnection()
						End If
					Else
						' Other database types get no changes and no flag, so they reach this
						' branch on every call.
						Success = True
						'if access no need to update anything.
						.CloseConnection()
					End If
				Else
					Success = False
					sErrorMsg = .ErrorMsg
				End If
			End With
		Catch ex As Exception
			Success = False
			moException.HandleException(ex)
		Finally
			InsertDefaultProductTypesForSQL = Success
		End Try
	End Function

	''' <summary>
	''' Once per database through the UpdatePlantCodes key, fills empty mill plant codes from the
	''' mill ID. It logs any mills that share a plant code to RedundantPlants.Log and tells the user
	''' when it did.
	''' </summary>
	Private Function UpdatePlantCodeWithMillID(ByRef sErrorMsg As String) As Boolean
		Dim Success As Boolean = False
		Dim bFlagRedundantPlants As Boolean
		Dim sSQL As String = ""
		Dim sRetMsg As String = ""
		Dim oDatatable As DataTable = Nothing
		Dim oDatatable2 As DataTable = Nothing
		Dim i As Integer = 0
		Dim j As Integer = 0
		Dim oRowArray() As DataRow
		Dim oDR As DataRow
		Dim sMsg2 As String = ""
		Dim bRedundantFlag As Boolean = False

		Dim sRedundantMillIDCodes As String = ""
		Dim sMillIDCodes() As String = Nothing
		Dim bIncludeRedundantPlant As Boolean = False

		Dim sMillID As String
		Dim sPlantCode As String

		'Redundant Plants
		Dim oLogDetails As cLogDetails = Nothing
		Dim sDateValue As String = ""

		Try
			With LanriVex.cInit.Database
				If .OpenConnection = True Then
					sSQL = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("UpdatePlantCodes", False)
					sRetMsg = "" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL)

					If UCase(sRetMsg.Trim) <> "TRUE" Then

						sPlantCode = ""
						sMillID = ""

						' LEFT takes the first five characters, so Mill_ID ABC1234 gives PlantCode
						' ABC12; an ID shorter than five characters is copied whole.
						sSQL = "UPDATE Mills SET PlantCode = LEFT(Mill_ID, 5) WHERE PlantCode = ''"

						.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

						If .ErrorMsg = "" Then
							Success = True
							'Used for logging redundant plants into reports.
							oLogDetails = New cLogDetails
							' Appends, so entries from earlier runs stay in the file.
							oLogDetails.AppendToFile = True
							oLogDetails.LogFileName = LanriVex.cInit.ApplicationPath + "\RedundantPlants.Log"
							oLogDetails.ApplicationName = "JALNENEX"
							oLogDetails.AppProcessType = cLogDetails.ProcessType.Other
							bFlagRedundantPlants = oLogDetails.OpenLogFile
						Else
							Success = False
							sErrorMsg = .ErrorMsg
							sErrorMsg &= ControlChars.CrLf & ControlChars.CrLf & GetLangString(861)
						End If
						If Success = True Then
							sSQL = "Select * from Mills"
							oDatatable2 = .GetDataTableUsingDataReader(sSQL, "Mills")
							If Not oDatatable2 Is Nothing Then
								If oDatatable2.Rows.Count > 0 Then

									' Compares every mill with each later one, which for n mills
									' is up to n(n-1)/2 comparisons. sRedundantMillIDCodes
									' collects the row indexes already reported, as i,j,..., so a
									' mill found in one group is not reported again as the head of
									' another.
									For i = 0 To oDatatable2.Rows.Count - 1

										If sRedundantMillIDCodes = "" Then
											bIncludeRedundantPlant = True
										Else
											' The leading comma forces whole-index matches: the
											' list 1,12, becomes ,1,12, which contains ,12, but
											' not ,2,.
											If ("," & sRedundantMillIDCodes).Contains("," & i & ",") = True Then
												bIncludeRedundantPlant = False
											Else
												bIncludeRedundantPlant = True
											End If
										End If

										' A mill with no plant code (NULL, which the update above leaves) shares
										' no code: it is not compared, and as row j it reads as "", which matches no code.
										If bIncludeRedundantPlant = True AndAlso Not IsDBNull(oDatatable2.Rows(i).Item("PlantCode")) Then
											bRedundantFlag = False
											sMillID = CType(oDatatable2.Rows(i).Item("Mill_ID"), String)
											sPlantCode = CType(oDatatable2.Rows(i).Item("PlantCode"), String)
											' For example, with codes A, B, A, A in rows 0 to 3,
											' row 0 logs mills 0, 2 and 3, the list becomes 0,2,3,
											' and rows 2 and 3 are then skipped.
											For j = i + 1 To oDatatable2.Rows.Count - 1
												If sPlantCode = "" & oDatatable2.Rows(j).Item("PlantCode") Then
													' The first match logs mill i itself once; after
													' that, each matching later mill is logged.
													If bRedundantFlag = False Then
														sMsg2 = GetLangString(93) + Space(1) + sMillID + Space(1) + GetLangString(862) + Space(1) + sPlantCode
														oLogDetails.WriteLineIntoLogfile(sMsg2, False)
														bRedundantFlag = True

													End If

													sMsg2 = GetLangString(93) + Space(1) & oDatatable2.Rows(j).Item("Mill_ID") & Space(1) & _
														GetLangString(862) & Space(1) & sPlantCode
													oLogDetails.WriteLineIntoLogfile(sMsg2, False)

													' Index i is stored only while the list is empty;
													' later group heads need no entry because the outer
													' loop never returns to them.
													If sRedundantMillIDCodes = "" Then
														sRedundantMillIDCodes = i & ","
													End If

													sRedundantMillIDCodes &= j & ","
												End If
											Next j
										End If
									Next i
								End If

							End If
							' sMsg2 is set only once a duplicate has been logged, so the log is
							' closed and the user is told only in that case.
							If sMsg2 <> "" Then
								oLogDetails.CloseLogFile()
								oLogDetails = Nothing
								MessageBox.Show(GetLangString(687) + Space(1) + "RedundantPlants.log", gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
							End If
						End If
						' The flag is written even when duplicates were found, because they are
						' only reported and never changed.
						If Success = True Then
							sSQL = "SELECT * FROM DBInfo"
							oDatatable = .GetDataTableUsingDataReader(sSQL, "DBInfo")
							If Not oDatatable Is Nothing Then
								If oDatatable.Rows.Count > 0 Then
									oRowArray = oDatatable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))

									If oRowArray.Length > 0 Then
										sDateValue = Now().Date
										oRowArray(0)("DBValue") = sDateValue
										oRowArray = Nothing
									End If
								End If
								oDR = oDatatable.NewRow
								oDR("DBKey") = "UpdatePlantCodes"
								oDR("DBValue") = "True"
								oDatatable.Rows.Add(oDR)
								oDR = Nothing
							End If
							.Save_To_Database(oDatatable.GetChanges, sSQL)

							If .ErrorMsg = "" Then
								Success = True
							Else
								Success = False
								sErrorMsg = .ErrorMsg
							End If
						End If
						.CloseConnection()
					Else
						Success = True
						.CloseConnection()
					End If
				Else
					Success = False
					sErrorMsg = .ErrorMsg
				End If
			End With
		Catch ex As Exception
			Success = False
			moException.HandleException(ex)
		Finally
			UpdatePlantCodeWithMillID = Success
		End Try
	End Function

#End Region

End Module
