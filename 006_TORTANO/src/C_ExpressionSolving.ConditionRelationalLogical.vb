Option Compare Text

Imports PriroZo
Imports ZenroMex
Imports TORTANO.ExpSolGlobal

Partial Public Class C_ExpressionSolving
	'-----------------------------------------------------------------
	'   PRIVATE MEMBER VARIABLES
	'-----------------------------------------------------------------

	'-----------------------------------------------------------------
	'   PRIVATE MEMBER FUNCTIONS
	'-----------------------------------------------------------------

	'********************************************************************
	Private Function EvaluateRelOperatorsFromCondition() As Boolean
		'********************************************************************
		'Evaluates result of relational operators existing in condition
		'********************************************************************
		Dim bSuccessful As Boolean
		Dim bRelationalFound As Boolean, bParenthesisFound As Boolean
		Dim bStringEvaluated As Boolean

		Dim iParenthesisStartPosition As Short
		Dim iParenthesisEndPosition As Short

		Dim iOperatorPriority, iCurrentPriority As Short
		Dim iElementIndex, iFollowingElementIndex, iPrecedingElementIndex As Short
		Dim iSearchIndex, iReplaceIndex, iCopyIndex As Short
		Dim iCountDisplacement As Short
		' This count is non-zero when the current segment began at "(". It decides whether the
		' closing bracket or the "(" belongs to the segment.
		Dim iPreBracketCount As Short
		Dim iElementIndexForStringEvaluation As Short
		Dim iExpressionLength, iSolvedExpressionLength As Short
		' Holds the result of the last operation solved, -1 for True and 0 for False.
		Dim nEvaluationResult As Single
		Dim sStringToDisplay As String
		Dim asSolvedExpression() As ExpressionDistribution
		Dim asRelationalExpression() As ExpressionDistribution
		Dim asCurrentExpression() As ExpressionDistribution
		Dim asReplacedExpression() As ExpressionDistribution
		Dim asTempExpression() As ExpressionDistribution

		Dim sErrorDescription As String
		Try

			'Copy the parsed expression to work with and redim the output arrays
			asTempExpression = VB6.CopyArray(muCondition.uaExpressionParsing)
			' These variables are still zero here, so each array gets a single slot at index 0 for
			' the first append.
			ReDim asSolvedExpression(iSolvedExpressionLength)
			ReDim asRelationalExpression(iCountDisplacement)
			ReDim asCurrentExpression(iCountDisplacement)
			ReDim asReplacedExpression(iCountDisplacement)

			' Each append leaves one empty slot at the end, so UBound - 1 is the last real
			' element. The loop ends when one real element is left.
			iExpressionLength = UBound(asTempExpression) - 1

			'Loop through the expression until no more relational operators are found
			Do Until (iExpressionLength = 0)

				'Check if any relational operators are found
				bRelationalFound = False
				For iElementIndex = 0 To iExpressionLength
					If asTempExpression(iElementIndex).sElementType = ms_RELATIONOPERATOR Then
						'A relational operator has been found so set flag to true to
						'signify that processing needs to be carried out and exit loop
						bRelationalFound = True
						Exit For
					End If
				Next iElementIndex
				'If no relational operator is found then no part of the condition
				'is left unsolved so exit loop
				If bRelationalFound = False Then Exit Do

				'Reset variables for next loop
				iParenthesisStartPosition = 0
				iParenthesisEndPosition = 0
				iCountDisplacement = 0
				bRelationalFound = False
				iPreBracketCount = 0
				sStringToDisplay = ""

				'Loop to find the start and end of the first open parenthesis in the
				'unsolved part of the expression
				For iElementIndex = 0 To iExpressionLength

					Select Case asTempExpression(iElementIndex).sElementType
						Case ms_RELATIONOPERATOR

							'First operator found after an open parenthesis is found,
							'this is therefore part of the items in the parenthesis to
							'be solved so store this position
							iParenthesisEndPosition = iElementIndex
							'Set flag to indicate that a relational operator has been found
							'after the first open parenthesis.
							bRelationalFound = True
							'Add the relational operator to the output array
							asRelationalExpression(iCountDisplacement) = asTempExpression(iElementIndex)
							' An append writes into the spare slot and then grows the array by
							' one, so iCountDisplacement equals the number of stored elements.
							iCountDisplacement += 1
							'Resize output array
							ReDim Preserve asRelationalExpression(iCountDisplacement)
							'Add symbol to string display
							sStringToDisplay = sStringToDisplay & " " & muaRelationalOperators(asTempExpression(iElementIndex).iElementIndex).sOperator

						Case "("

							'If open parenthesis found when no open parenthesis and no
							'relational operator have been detected then treat it as the
							'beginning of the condition.
							If Not bParenthesisFound And Not bRelationalFound Then
								'Initialise string display
								sStringToDisplay = "("
								'Account for parenthesis start displacement
								iPreBracketCount += 1
								'Store open parenthesis start position and set flag to show
								'parenthesis has been found
								iParenthesisStartPosition = iElementIndex
								bParenthesisFound = True
								'Reset output array
								iCountDisplacement = 0
								ReDim asRelationalExpression(iCountDisplacement)

								'If a relational operator has already been found then the
								'part to be solved ends before this parenthesis
							ElseIf bRelationalFound Then
								bParenthesisFound = True
								iParenthesisEndPosition = iElementIndex - 1
								Exit For

								'Else treat new parenthesis as start of the
								'unprocessed part of the expression
							Else
								'Initialise string display
								sStringToDisplay = "("
								'Account for parenthesis start displacement
								iPreBracketCount += 1
								'Store open parenthesis start position and set flag to show
								'parenthesis has been found
								iParenthesisStartPosition = iElementIndex
								bParenthesisFound = True
								'Reset output array
								iCountDisplacement = 0
								ReDim asRelationalExpression(iCountDisplacement)
							End If

						Case ")"

							'If end parenthesis found after a relational operator is found
							'then this is the end of the first complete parenthesis that
							'is to be processed
							If bRelationalFound Then
								'Set flag to show parenthesis found
								bParenthesisFound = True

								'Add parenthesis to display string so devider marker
								'placed after it as parenthesis followed by relational
								'operator is a complete unit
								If iPreBracketCount > 0 Then
									' The ")" is taken into the segment, so both brackets are
									' replaced by the result. Example: "( 2 < 3 )" at indices 0 to
									' 4 becomes the single value -1.
									iParenthesisEndPosition = iElementIndex
									sStringToDisplay = sStringToDisplay & " )"

									'Else if currently no open parenthesis exists then this
									'end parenthesis should be treated as the first in
									'the part of the expression to be solved
								Else
									' No "(" opened this segment, so the ")" is kept for the
									' logical pass. Right$ drops the leading space of the display
									' string.
									iParenthesisEndPosition = iElementIndex - 1
									sStringToDisplay = Right$(sStringToDisplay, Len(sStringToDisplay) - 1)
								End If

								'Any other parenthesis elements are ignored as the above
								'check categorises them as the start or end
								'of the parenthesis to be solved
								Exit For

								'An end parenthesis found here indicates the start of a new part
								'of the expression to be solved that needs to start here so
								'store this positition, reset string display and set flag to
								'show open parenthesis present.
							Else
								sStringToDisplay = ""
								iPreBracketCount = 0
								' Anything before this ")" is already solved, so the next segment
								' starts after it.
								iParenthesisStartPosition = iElementIndex + 1
								bParenthesisFound = True
								'Reset output array
								iCountDisplacement = 0
								ReDim asRelationalExpression(iCountDisplacement)
							End If

						Case ms_LOGICALOPERATOR

							'No relational operator is found hence this marks the beginning
							'of a new part of the expression that needs to be solved.
							'Therefore stored this position, reset stringdisplay and set
							'flag to show that open parenthesis exist
							If Not bParenthesisFound And Not bRelationalFound Then
								sStringToDisplay = ""
								iPreBracketCount = 0
								' A logical operator met before any relational one starts a new
								' segment just after it.
								iParenthesisStartPosition = iElementIndex + 1
								bParenthesisFound = True
								'Reset output array
								iCountDisplacement = 0
								ReDim asRelationalExpression(iCountDisplacement)
								'If relational operator is found after a prior open parenthesis
								'then store this as the end of the first complete parenthesis
								'to be processed but check if to find the position of the
								'actual start of the parenthesis that has already been found

							ElseIf bRelationalFound Then
								bParenthesisFound = True
								iParenthesisEndPosition = iElementIndex - 1

								' The segment opened at "(" but ends at a logical operator, so the
								' "(" is kept and the result goes just after it. Example: "( a < b
								' AND c )" becomes "( r AND c )".
								If iPreBracketCount > 0 Then
									iParenthesisStartPosition = iParenthesisStartPosition + 1
									sStringToDisplay = Right$(sStringToDisplay, Len(sStringToDisplay) - 1)
								End If
								Exit For
								'Else this logical operator marks the start of a new
								'part of the expression to be solved
							Else
								'Reset constants for operation
								sStringToDisplay = ""
								iPreBracketCount = 0
								iParenthesisStartPosition = iElementIndex + 1
								bParenthesisFound = True
								'Reset output array
								iCountDisplacement = 0
								ReDim asRelationalExpression(iCountDisplacement)
							End If

						' Blank elements neither join the segment nor act as a boundary.
						Case " "

						Case Else
							' Operands move the segment end forward, so a trailing operand is
							' included.
							iParenthesisEndPosition = iElementIndex
							'Add every other element that is not a logical operator to
							'the output array and string
							asRelationalExpression(iCountDisplacement) = asTempExpression(iElementIndex)
							iCountDisplacement += 1
							'Resize output array
							ReDim Preserve asRelationalExpression(iCountDisplacement)

							sStringToDisplay = sStringToDisplay & " " & asTempExpression(iElementIndex).nValue
					End Select
				Next iElementIndex

				'Lock variables for current processing loop as inner loop may change them
				asCurrentExpression = VB6.CopyArray(asRelationalExpression)
				nEvaluationResult = 0
				' Starts at 5 and counts down, reading muaRelationalOperators(5) to (0). The table
				' therefore needs at least six entries. The iPriority of each entry sets which
				' operators are solved in that pass.
				iOperatorPriority = 5

				WriteDebugToFile(GetLangString(107) & " " & sStringToDisplay, False)

				'Go into a loop to solve the expression.
				Do

					'When only one element is left then the part has been solved
					If iCountDisplacement - 1 = 0 Then
						nEvaluationResult = asCurrentExpression(0).nValue
						Exit Do
					End If

					If iOperatorPriority < 0 Then Exit Do

					'Go into a loop and look for all the elements
					'to be solved according to their priority
					iCurrentPriority = muaRelationalOperators(iOperatorPriority).iPriority

					'Go through elements looking for op with defined priority
					For iSearchIndex = 0 To iCountDisplacement - 1

						bStringEvaluated = False

						asCurrentExpression = VB6.CopyArray(asRelationalExpression)
						iElementIndexForStringEvaluation = asCurrentExpression(iSearchIndex).iElementIndex

						If asCurrentExpression(iSearchIndex).sElementType = ms_RELATIONOPERATOR Then

							'A symbol is found and its associated operator is defined
							If muaRelationalOperators(iElementIndexForStringEvaluation).iPriority = iCurrentPriority Then

								'Any symbol found must be evaluated and this involves finding
								'the elements both preceding and following it and working out the
								'calculations in order to put in the result.


								iPrecedingElementIndex = iSearchIndex - 1
								iFollowingElementIndex = iSearchIndex + 1

								' A relational operator at position 0 has no left operand. The
								' function returns False and leaves muCondition unchanged.
								If iPrecedingElementIndex < 0 Then

									sErrorDescription = GetLangString(102)
									WriteErrorToLogFile(sErrorDescription, True)
									mbErrorOccured = True

									Exit Function

								Else
									'Work out the calculation based on the evaluations specified relationst used.
									Select Case muaRelationalOperators(iElementIndexForStringEvaluation).sOperator

										Case "<"
											' "<>" and "<=" arrive as two relational elements.
											' iFollowingElementIndex moves past the second symbol
											' so all four elements are replaced. Example: "3 < =
											' 5" at indices 0 to 3 gives preceding 0 and following
											' 3, and the result -1 takes index 0.
											If asCurrentExpression(iFollowingElementIndex).sElementType = ms_RELATIONOPERATOR Then
												If muaRelationalOperators(asCurrentExpression(iFollowingElementIndex).iElementIndex).sOperator = ">" Then
													iFollowingElementIndex += 1
													If asCurrentExpression(iPrecedingElementIndex).nValue <> asCurrentExpression(iFollowingElementIndex).nValue Then
														' A Single assigned True stores -1 and False stores
														' 0. Every solved part therefore holds -1 or 0, and
														' the logical pass relies on this.
														nEvaluationResult = True
													Else
														nEvaluationResult = False
													End If
												ElseIf muaRelationalOperators(asCurrentExpression(iFollowingElementIndex).iElementIndex).sOperator = "=" Then
													iFollowingElementIndex += 1
													If asCurrentExpression(iPrecedingElementIndex).nValue <= asCurrentExpression(iFollowingElementIndex).nValue Then
														nEvaluationResult = True
													Else
														nEvaluationResult = False
													End If
												End If
											ElseIf asCurrentExpression(iPrecedingElementIndex).nValue < asCurrentExpression(iFollowingElementIndex).nValue Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If

										Case ">"
											If asCurrentExpression(iFollowingElementIndex).sElementType = ms_RELATIONOPERATOR Then
												If muaRelationalOperators(asCurrentExpression(iFollowingElementIndex).iElementIndex).sOperator = "=" Then
													iFollowingElementIndex += 1
													If asCurrentExpression(iPrecedingElementIndex).nValue >= asCurrentExpression(iFollowingElementIndex).nValue Then
														nEvaluationResult = True
													Else
														nEvaluationResult = False
													End If
												End If
											ElseIf asCurrentExpression(iPrecedingElementIndex).nValue > asCurrentExpression(iFollowingElementIndex).nValue Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If

										Case "="
											If asCurrentExpression(iPrecedingElementIndex).nValue = asCurrentExpression(iFollowingElementIndex).nValue Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If

										' An unknown symbol stops the evaluation. The function
										' returns False, and the already solved parts are not
										' written back.
										Case Else
											sErrorDescription = GetLangString(108)
											WriteErrorToLogFile(sErrorDescription, True)
											mbErrorOccured = True
											Exit Function
									End Select

									'Replace the parts of the expression into the string to be exported
									iSolvedExpressionLength = 0
									sStringToDisplay = ""
									' This loop runs up to iCountDisplacement, which includes the
									' empty slot at the end. That slot matches "Is >
									' iFollowingElementIndex" and is carried over, so after a
									' replacement UBound is one above the number of live elements.
									' The single-element exit above then no longer fires, the loop
									' ends when the level goes below zero, and nEvaluationResult
									' holds the last operation's result.
									For iReplaceIndex = 0 To iCountDisplacement

										Select Case iReplaceIndex

											'Insert the result of the operation where previously the two operand
											'elements were
											Case iPrecedingElementIndex
												'Insert answer into new array
												asReplacedExpression(iSolvedExpressionLength).sElementType = "N"
												asReplacedExpression(iSolvedExpressionLength).nValue = nEvaluationResult
												iSolvedExpressionLength += 1
												'Redimension output array
												ReDim Preserve asReplacedExpression(iSolvedExpressionLength)

												sStringToDisplay = sStringToDisplay & " " & nEvaluationResult

												'Any other elements that required adding into
												'the new array are split into symbols and operands and
												'added singly
											Case Is < iPrecedingElementIndex, Is > iFollowingElementIndex
												asReplacedExpression(iSolvedExpressionLength) = asCurrentExpression(iReplaceIndex)
												iSolvedExpressionLength += 1
												'Redimension output array
												ReDim Preserve asReplacedExpression(iSolvedExpressionLength)

												Select Case asCurrentExpression(iReplaceIndex).sElementType
													Case ms_LOGICALOPERATOR
														sStringToDisplay = sStringToDisplay & " " & muaLogicalOperators(asCurrentExpression(iReplaceIndex).iElementIndex).sOperator

													Case ms_RELATIONOPERATOR
														sStringToDisplay = sStringToDisplay & " " & muaRelationalOperators(asCurrentExpression(iReplaceIndex).iElementIndex).sOperator

													Case Else
														If asCurrentExpression(iReplaceIndex).sElementType <> "" Then sStringToDisplay = sStringToDisplay & " " & asCurrentExpression(iReplaceIndex).nValue
												End Select
										End Select
									Next iReplaceIndex

									bStringEvaluated = True

									WriteDebugToFile(sStringToDisplay, False)
									Exit For
								End If
							End If
						End If
					Next iSearchIndex

					' A replacement adds one here and the line below takes one away, so the same
					' priority level is searched again. Every operator at that level is solved
					' left to right before the level drops, and the level drops only when no
					' operator matches it.
					If bStringEvaluated Then
						'Copy result array into current array for next calculation
						iOperatorPriority += 1
						asRelationalExpression = VB6.CopyArray(asReplacedExpression)
						iCountDisplacement = UBound(asRelationalExpression)
					End If

					iOperatorPriority -= 1
				Loop

				iSolvedExpressionLength = 0
				ReDim asSolvedExpression(iSolvedExpressionLength)
				For iCopyIndex = 0 To iExpressionLength

					'Replace the resolved section of the expression string by the result
					If (iCopyIndex = iParenthesisStartPosition) Then
						'Insert answer into new array
						asSolvedExpression(iSolvedExpressionLength).sElementType = "N"
						asSolvedExpression(iSolvedExpressionLength).nValue = nEvaluationResult
						iSolvedExpressionLength += 1
						'Redimension output array
						ReDim Preserve asSolvedExpression(iSolvedExpressionLength)

					ElseIf ((iCopyIndex < iParenthesisStartPosition) Or (iCopyIndex > iParenthesisEndPosition)) And (bParenthesisFound And bRelationalFound) Then
						'This elemts is not the one that has been evaluated and so
						'should be immediately added to the new pricessed array
						asSolvedExpression(iSolvedExpressionLength) = asTempExpression(iCopyIndex)
						iSolvedExpressionLength += 1
						'Redimension output array
						ReDim Preserve asSolvedExpression(iSolvedExpressionLength)
					End If
				Next iCopyIndex

				asTempExpression = VB6.CopyArray(asSolvedExpression)
				iExpressionLength = UBound(asTempExpression) - 1

				' This flag is not reset with the other variables at the start of the pass, so it
				' is cleared here before the next scan.
				If bParenthesisFound Then bParenthesisFound = False

			Loop

			'Copy back result into condition distribution
			bSuccessful = True
			' Written back only when every step succeeded. Early exits and exceptions leave the
			' parsed expression as it was.
			muCondition.uaExpressionParsing = VB6.CopyArray(asTempExpression)

		Catch ex As Exception
			' An exception is reported with a message and the function returns False.
			moException.ShowMessage = True
			moException.HandleException(ex)
		End Try

		Return bSuccessful

	End Function

	'********************************************************************
	Private Function EvaluateLogicalOperatorsFromCondition() As Boolean
		'********************************************************************
		'Evaluates result of logical operators existing in condition
		'********************************************************************
		Dim bSuccessful As Boolean
		Dim bParenthesisFound As Boolean
		Dim bStringEvaluated As Boolean

		Dim iParenthesisStartPosition As Short
		Dim iParenthesisEndPosition As Short

		Dim iLogicalPriority, iOperatorPriority, iCurrentPriority As Short
		Dim iElementIndex, iFollowingElementIndex, iPrecedingElementIndex As Short
		Dim iSearchIndex, iReplaceIndex, iCopyIndex As Short
		Dim iCountDisplacement As Short
		Dim iElementIndexForStringEvaluation As Short
		Dim iExpressionLength, iSolvedExpressionLength As Short
		Dim nEvaluationResult As Single
		Dim sStringToDisplay As String
		Dim asSolvedExpression() As ExpressionDistribution
		Dim asLogicalExpression() As ExpressionDistribution
		Dim asCurrentExpression() As ExpressionDistribution
		Dim asReplacedExpression() As ExpressionDistribution
		Dim asTempExpression() As ExpressionDistribution

		Dim sErrorDescription As String

		Try
			'Copy the parsed expression to work with and redim the output arrays
			asTempExpression = VB6.CopyArray(muCondition.uaExpressionParsing)
			ReDim asSolvedExpression(iSolvedExpressionLength)
			ReDim asLogicalExpression(iCountDisplacement)
			ReDim asCurrentExpression(iCountDisplacement)
			ReDim asReplacedExpression(iCountDisplacement)

			iExpressionLength = UBound(asTempExpression) - 1

			'Loop through the expression until it has been reduced to its result
			Do Until (iExpressionLength = 0)

				'Reset variables for next loop
				iParenthesisStartPosition = 0
				iParenthesisEndPosition = 0
				iCountDisplacement = 0
				sStringToDisplay = ""

				'Loop to find the start and end of the first open parenthesis in the
				'unsolved part of the expression
				For iElementIndex = 0 To iExpressionLength

					Select Case asTempExpression(iElementIndex).sElementType

						Case ms_LOGICALOPERATOR

							'Add the logical operator to the output array
							asLogicalExpression(iCountDisplacement) = asTempExpression(iElementIndex)
							iCountDisplacement += 1
							'Resize output array
							ReDim Preserve asLogicalExpression(iCountDisplacement)
							'Add symbol to string display
							sStringToDisplay = sStringToDisplay & " " & muaLogicalOperators(asTempExpression(iElementIndex).iElementIndex).sOperator

						' Each "(" restarts the segment, and the first ")" ends the scan. The
						' segment is therefore the innermost group. Example: "( a OR ( b AND c )
						' )" gives start 3 and end 7.
						Case "("

							'An open parenthesis is taken as the start of the
							'unsolved section of the expression
							'Initialise string display
							sStringToDisplay = "("
							'Store open parenthesis start position and set flag to show
							'parenthesis has been found
							iParenthesisStartPosition = iElementIndex
							bParenthesisFound = True
							'Reset output array
							iCountDisplacement = 0
							ReDim asLogicalExpression(iCountDisplacement)

						Case ")"

							'First end parenthesis found after the first parenthesis
							'is the last position in the unknown array
							sStringToDisplay = sStringToDisplay & " )"
							iParenthesisEndPosition = iElementIndex
							Exit For

						Case " "

						Case Else
							iParenthesisEndPosition = iElementIndex
							'Add every other element that is not a logical operator to
							'the output array and string
							asLogicalExpression(iCountDisplacement) = asTempExpression(iElementIndex)
							iCountDisplacement += 1
							'Resize output array
							ReDim Preserve asLogicalExpression(iCountDisplacement)

							sStringToDisplay = sStringToDisplay & " " & asTempExpression(iElementIndex).nValue
					End Select
				Next iElementIndex

				'Lock variables for current processing loop as inner loop may change them
				asCurrentExpression = VB6.CopyArray(asLogicalExpression)
				nEvaluationResult = 0
				' Starts at 2 and counts down over muaLogicalOperators(2) to (0), so that table
				' needs at least three entries.
				iOperatorPriority = 2

				sStringToDisplay = GetLangString(107) & " " & sStringToDisplay
				WriteDebugToFile(sStringToDisplay, False)

				'Go into a loop to solve the expression.
				Do

					'When only one element is left then the part has been solved
					If iCountDisplacement - 1 = 0 Then
						nEvaluationResult = asCurrentExpression(0).nValue
						Exit Do
					End If

					If iOperatorPriority < 0 Then Exit Do

					'Go into a loop and look for all the elements
					'to be solved according to their priority
					iCurrentPriority = muaLogicalOperators(iOperatorPriority).iPriority

					'Go through elements looking for op with defined priority
					For iSearchIndex = 0 To iCountDisplacement - 1

						bStringEvaluated = False

						asCurrentExpression = VB6.CopyArray(asLogicalExpression)
						iElementIndexForStringEvaluation = asCurrentExpression(iSearchIndex).iElementIndex

						If asCurrentExpression(iSearchIndex).sElementType = ms_LOGICALOPERATOR Then

							'A symbol is found and its associated operator is defined
							If muaLogicalOperators(iElementIndexForStringEvaluation).iPriority = iCurrentPriority Then

								'Any symbol found must be evaluated and this involves finding
								'the elements both preceding and following it and working out the
								'calculations in order to put in the result.


								iPrecedingElementIndex = iSearchIndex - 1
								iFollowingElementIndex = iSearchIndex + 1

								' Only NOT can stand at index 0. Setting the preceding index to 0
								' writes the result over the NOT slot and drops every element up
								' to its operand. AND or OR at index 0 ends with an error.
								If iPrecedingElementIndex < 0 Then

									iPrecedingElementIndex = 0

									'Work out the calculation based on the evaluations specified relationst used.
									Select Case muaLogicalOperators(iElementIndexForStringEvaluation).sOperator

										' Option Compare Text makes these string cases ignore
										' letter case, so "not", "and" and "or" also match.
										Case "NOT"
											' Counts NOTs that follow one another. An odd count
											' negates the operand and an even count only tests it
											' for non-zero. Example: "NOT NOT a" counts 2, so the
											' result is a <> 0.
											iLogicalPriority = 1
											If asCurrentExpression(iFollowingElementIndex).sElementType = ms_LOGICALOPERATOR Then
												If muaLogicalOperators(asCurrentExpression(iFollowingElementIndex).iElementIndex).sOperator = "NOT" Then

													iFollowingElementIndex += 1
													iLogicalPriority += 1

													Do While asCurrentExpression(iFollowingElementIndex).sElementType = ms_LOGICALOPERATOR
														iFollowingElementIndex += 1
														iLogicalPriority += 1
													Loop
												End If
											End If

											If iLogicalPriority Mod 2 <> 0 Then
												'Can't put single negation in a logical operation like NOT as it will
												'interpret the bit pattern incorectly
												If Not CLng(asCurrentExpression(iFollowingElementIndex).nValue) Then
													nEvaluationResult = True
												Else
													nEvaluationResult = False
												End If
											ElseIf asCurrentExpression(iFollowingElementIndex).nValue <> 0 Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If
										Case Else
											sErrorDescription = GetLangString(108)
											mbErrorOccured = True
											WriteErrorToLogFile(sErrorDescription, True)

											Exit Function
									End Select

								Else
									'Work out the calculation based on the evaluations specified relationst used.
									Select Case muaLogicalOperators(iElementIndexForStringEvaluation).sOperator

										Case "NOT"
											' The result takes the NOT slot, so the element before it is kept.
											iPrecedingElementIndex = iSearchIndex
											iLogicalPriority = 1
											If asCurrentExpression(iFollowingElementIndex).sElementType = ms_LOGICALOPERATOR Then
												If muaLogicalOperators(asCurrentExpression(iFollowingElementIndex).iElementIndex).sOperator = "NOT" Then

													iFollowingElementIndex += 1
													iLogicalPriority += 1

													Do While asCurrentExpression(iFollowingElementIndex).sElementType = ms_LOGICALOPERATOR
														iFollowingElementIndex += 1
														iLogicalPriority += 1
													Loop
												End If
											End If

											If iLogicalPriority Mod 2 <> 0 Then
												'Can't put single negation in a logical operation like NOT as it will
												'interpret the bit pattern incorectly
												If Not CLng(asCurrentExpression(iFollowingElementIndex).nValue) Then
													nEvaluationResult = True
												Else
													nEvaluationResult = False
												End If
											ElseIf asCurrentExpression(iFollowingElementIndex).nValue <> 0 Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If

										Case "AND"
											' And on Longs is bitwise. With operands of -1 or 0 it
											' matches logical AND. Example: -1 And 0 = 0, which is
											' False.
											If CLng(asCurrentExpression(iPrecedingElementIndex).nValue) And CLng(asCurrentExpression(iFollowingElementIndex).nValue) Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If

										Case "OR"
											' Or on Longs is bitwise. With operands of -1 or 0 it
											' matches logical OR.
											If CLng(asCurrentExpression(iPrecedingElementIndex).nValue) Or CLng(asCurrentExpression(iFollowingElementIndex).nValue) Then
												nEvaluationResult = True
											Else
												nEvaluationResult = False
											End If

										Case Else
											sErrorDescription = GetLangString(108)
											WriteErrorToLogFile(sErrorDescription, True)
											mbErrorOccured = True

											Exit Function
									End Select
								End If

								'Replace the parts of the expression into the string to be exported
								iSolvedExpressionLength = 0
								sStringToDisplay = ""
								For iReplaceIndex = 0 To iCountDisplacement

									Select Case iReplaceIndex

										'Insert the result of the operation where previously the two operand
										'elements were
										Case iPrecedingElementIndex
											'Insert answer into new array
											asReplacedExpression(iSolvedExpressionLength).sElementType = "N"
											asReplacedExpression(iSolvedExpressionLength).nValue = nEvaluationResult
											iSolvedExpressionLength += 1
											'Redimension output array
											ReDim Preserve asReplacedExpression(iSolvedExpressionLength)

											sStringToDisplay = sStringToDisplay & " " & nEvaluationResult

											'Any other elements that required adding into
											'the new array are split into symbols and operands and
											'added singly
										Case Is < iPrecedingElementIndex, Is > iFollowingElementIndex
											asReplacedExpression(iSolvedExpressionLength) = asCurrentExpression(iReplaceIndex)
											iSolvedExpressionLength += 1
											'Redimension output array
											ReDim Preserve asReplacedExpression(iSolvedExpressionLength)

											If (asCurrentExpression(iReplaceIndex).sElementType <> ms_LOGICALOPERATOR) And _
															(asCurrentExpression(iReplaceIndex).sElementType <> "") Then
												sStringToDisplay = sStringToDisplay & " " & asCurrentExpression(iReplaceIndex).nValue

											ElseIf asCurrentExpression(iReplaceIndex).sElementType = ms_LOGICALOPERATOR Then
												sStringToDisplay = sStringToDisplay & " " & muaLogicalOperators(asCurrentExpression(iReplaceIndex).iElementIndex).sOperator
											End If
									End Select
								Next iReplaceIndex

								WriteDebugToFile(sStringToDisplay, False)

								bStringEvaluated = True

								Exit For
							End If
						End If
					Next iSearchIndex

					If bStringEvaluated Then
						'Copy result array into current array for next calculation
						iOperatorPriority += 1
						asLogicalExpression = VB6.CopyArray(asReplacedExpression)
						iCountDisplacement = UBound(asLogicalExpression)
					End If

					iOperatorPriority -= 1
				Loop

				iSolvedExpressionLength = 0
				ReDim asSolvedExpression(iSolvedExpressionLength)
				For iCopyIndex = 0 To iExpressionLength

					'Replace the resolved section of the expression string by the result
					If (iCopyIndex = iParenthesisStartPosition) Then
						'Insert answer into new array
						asSolvedExpression(iSolvedExpressionLength).sElementType = "N"
						asSolvedExpression(iSolvedExpressionLength).nValue = nEvaluationResult
						iSolvedExpressionLength += 1
						'Redimension output array
						ReDim Preserve asSolvedExpression(iSolvedExpressionLength)

					ElseIf ((iCopyIndex < iParenthesisStartPosition) Or (iCopyIndex > iParenthesisEndPosition)) And _
								bParenthesisFound Then
						'This elemts is not the one that has been evaluated and so
						'should be immediately added to the new pricessed array
						asSolvedExpression(iSolvedExpressionLength) = asTempExpression(iCopyIndex)
						iSolvedExpressionLength += 1
						'Redimension output array
						ReDim Preserve asSolvedExpression(iSolvedExpressionLength)
					End If
				Next iCopyIndex

				asTempExpression = VB6.CopyArray(asSolvedExpression)
				iExpressionLength = UBound(asTempExpression) - 1

				' Cleared so the next pass does not treat a later group as bracketed.
				If bParenthesisFound Then bParenthesisFound = False

			Loop

			'Copy back result into condition distribution
			bSuccessful = True
			' Written back only on success. Error exits return False without touching the
			' condition.
			muCondition.uaExpressionParsing = VB6.CopyArray(asTempExpression)

		Catch ex As Exception
			moException.ShowMessage = True
			moException.HandleException(ex)
		End Try


		Return bSuccessful

	End Function

End Class
