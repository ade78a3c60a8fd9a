' Copies and compares the in-memory state of a password manager object and its password entries.
' CopyPMO writes the top-level settings onto an existing target and rebuilds its password list by
' calling CopyPwdEntry for each slot. CopyPwdEntry creates a fresh element and copies its name and
' password generator setups member by member. PMOEqual and PwdEntryEqual walk the same members in
' the same order as the copy routines and return False at the first difference. All four methods
' catch every exception: the copy routines stop where they are, and the comparisons report False.
Partial Module modMain

#Region "Subroutine: 'CopyPMO'"
	''' <summary>
	''' Makes a copy of a Password Manager object in a variable.
	''' </summary>
	''' <param name="ToObject">The Password Manager object variable to copy to.</param>
	''' <param name="FromObject">The Password Manager object to copy from.</param>
	Friend Sub CopyPMO(ByRef ToObject As clsPasswordManager, ByRef FromObject As clsPasswordManager)
		' Everything below runs inside one Try whose Catch does nothing. An exception part way
		' through ends the copy silently, with the fields assigned so far already on ToObject and
		' the rest unchanged. Examples are a Nothing ToObject, or String.Intern receiving Nothing.
		Try
			' Copy all values
			With ToObject
				' String.Intern throws ArgumentNullException on Nothing, so AppName, AppVersion
				' and Hints must be non-Nothing on FromObject for the copy to get past these
				' lines.
				String.Intern(FromObject.AppName)
				.AppName = FromObject.AppName
				String.Intern(.AppName)
				String.Intern(FromObject.AppVersion)
				.AppVersion = FromObject.AppVersion
				String.Intern(.AppVersion)
				String.Intern(FromObject.Hints)
				.Hints = FromObject.Hints
				String.Intern(.Hints)
				' Window position, help view height, the option flags and PasswordListIndex are
				' plain value assignments. PasswordListIndex is carried over as a number only, and
				' nothing here relates it to the list built below.
				.LeftPos = FromObject.LeftPos
				.TopPos = FromObject.TopPos
				.HelpViewHeight = FromObject.HelpViewHeight
				.NoSaveOnExit = FromObject.NoSaveOnExit
				.NoDeletionPrompt = FromObject.NoDeletionPrompt
				.NotesWordWrap = FromObject.NotesWordWrap
				.HistWordWrap = FromObject.HistWordWrap
				.PasswordListIndex = FromObject.PasswordListIndex
				' The list has three cases. A Nothing source gives Nothing, a zero-length source
				' also gives Nothing, and a non-empty source is rebuilt into a new array filled
				' entry by entry.
				If FromObject.PasswordList Is Nothing Then
					.PasswordList = Nothing
				Else
					Dim NumEntries As Integer = FromObject.PasswordList.Length
					If NumEntries > 0 Then
						' ReDim without Preserve discards whatever list ToObject held and creates
						' a new array of Nothing slots. With 3 source entries, NumEntries - 1 = 2
						' gives indices 0 to 2.
						ReDim .PasswordList(NumEntries - 1)
						For i As Integer = 0 To NumEntries - 1
							' The array slot is passed ByRef, so the new clsPasswordElement that
							' CopyPwdEntry creates is stored directly in .PasswordList(i). A
							' Nothing source entry leaves that slot Nothing.
							If CopyPwdEntry(.PasswordList(i), FromObject.PasswordList(i)) = False Then
							End If
						Next
					Else
						' A zero-length source list is stored as Nothing rather than as an empty
						' array.
						.PasswordList = Nothing
						' There are no entries.
					End If
				End If
			End With
		Catch ex As Exception
		End Try
	End Sub
#End Region

#Region "Function: 'CopyPwdEntry'"
	''' <summary>
	''' Makes a copy of a Password Manager password entry in a variable.
	''' </summary>
	''' <param name="ToEntry">The Password Manager password entry to copy to.</param>
	''' <param name="FrEntry">The Password Manager password entry to copy from.</param>
	''' <returns>Boolean (success or failure of operation)</returns>
	Friend Function CopyPwdEntry(ByRef ToEntry As clsPasswordElement, ByRef FrEntry As clsPasswordElement) As Boolean
		' The Try covers the whole copy, and any exception returns False. By then ToEntry may
		' already refer to the new, partly filled element, because it is assigned before any
		' member is copied.
		Try
			' Copy all values
			If FrEntry Is Nothing Then
				' A Nothing source counts as success: the caller's variable or array slot is set
				' to Nothing and True is returned.
				ToEntry = Nothing
				Return True
			Else
				' ToEntry is ByRef, so this replaces the caller's reference with a new element.
				' The object it referred to before is not written to by this method.
				ToEntry = New clsPasswordElement

				' Here we implement a tree copy on the object...
				With ToEntry
					' None of the entry's strings pass through String.Intern here, so Nothing
					' values copy without raising, unlike the top-level strings in CopyPMO.
					.EntryName = FrEntry.EntryName
					.LoginName = FrEntry.LoginName

					.NameDateCreated = FrEntry.NameDateCreated
					.NameDaysToChange = FrEntry.NameDaysToChange
					.NameDispDaysLeft = FrEntry.NameDispDaysLeft
					' For a non-Nothing source setup, the values are written one by one into the
					' NameGenSetup object that the new element already holds. The source's setup
					' reference is not assigned.
					If FrEntry.NameGenSetup Is Nothing Then
						.NameGenSetup = Nothing
					Else
						With .NameGenSetup
							.MinLength = FrEntry.NameGenSetup.MinLength
							.MaxLength = FrEntry.NameGenSetup.MaxLength
							.IncludeLetters = FrEntry.NameGenSetup.IncludeLetters
							.UseUpperCase = FrEntry.NameGenSetup.UseUpperCase
							.UseLowerCase = FrEntry.NameGenSetup.UseLowerCase
							' The three character-class configs share one pattern. Nothing in the
							' source sets Nothing on the target; otherwise only Percent is copied
							' into the target's existing config.
							If FrEntry.NameGenSetup.LettersConfig Is Nothing Then
								.LettersConfig = Nothing
							Else
								.LettersConfig.Percent = FrEntry.NameGenSetup.LettersConfig.Percent
							End If
							.IncludeDigits = FrEntry.NameGenSetup.IncludeDigits
							If FrEntry.NameGenSetup.DigitsConfig Is Nothing Then
								.DigitsConfig = Nothing
							Else
								.DigitsConfig.Percent = FrEntry.NameGenSetup.DigitsConfig.Percent
							End If
							.IncludeSpecials = FrEntry.NameGenSetup.IncludeSpecials
							If FrEntry.NameGenSetup.SpecialsConfig Is Nothing Then
								.SpecialsConfig = Nothing
							Else
								.SpecialsConfig.Percent = FrEntry.NameGenSetup.SpecialsConfig.Percent
							End If
							.Mix = FrEntry.NameGenSetup.Mix
							.MixLevel = FrEntry.NameGenSetup.MixLevel
							If FrEntry.NameGenSetup.ExcludeChars Is Nothing Then
								.ExcludeChars = Nothing
							Else
								' ExcludeChars gets a new array of the source's length, filled
								' element by element. A source of 4 elements gives ReDim (3),
								' indices 0 to 3, and a zero-length source gives ReDim (-1), an
								' empty array.
								ReDim .ExcludeChars(FrEntry.NameGenSetup.ExcludeChars.Length - 1)
								For i As Integer = 0 To FrEntry.NameGenSetup.ExcludeChars.Length - 1
									.ExcludeChars(i) = FrEntry.NameGenSetup.ExcludeChars(i)
								Next
							End If
						End With
					End If

					.Password = FrEntry.Password

					.PwdDateCreated = FrEntry.PwdDateCreated
					.PwdDaysToChange = FrEntry.PwdDaysToChange
					.PwdDispDaysLeft = FrEntry.PwdDispDaysLeft
					' The password generator setup is handled the same way as the name generator
					' setup above, member for member and with the same Nothing rules.
					If FrEntry.PwdGenSetup Is Nothing Then
						.PwdGenSetup = Nothing
					Else
						With .PwdGenSetup
							.MinLength = FrEntry.PwdGenSetup.MinLength
							.MaxLength = FrEntry.PwdGenSetup.MaxLength
							.IncludeLetters = FrEntry.PwdGenSetup.IncludeLetters
							.UseUpperCase = FrEntry.PwdGenSetup.UseUpperCase
							.UseLowerCase = FrEntry.PwdGenSetup.UseLowerCase
							If FrEntry.PwdGenSetup.LettersConfig Is Nothing Then
								.LettersConfig = Nothing
							Else
								.LettersConfig.Percent = FrEntry.PwdGenSetup.LettersConfig.Percent
							End If
							.IncludeDigits = FrEntry.PwdGenSetup.IncludeDigits
							If FrEntry.PwdGenSetup.DigitsConfig Is Nothing Then
								.DigitsConfig = Nothing
							Else
								.DigitsConfig.Percent = FrEntry.PwdGenSetup.DigitsConfig.Percent
							End If
							.IncludeSpecials = FrEntry.PwdGenSetup.IncludeSpecials
							If FrEntry.PwdGenSetup.SpecialsConfig Is Nothing Then
								.SpecialsConfig = Nothing
							Else
								.SpecialsConfig.Percent = FrEntry.PwdGenSetup.SpecialsConfig.Percent
							End If
							.Mix = FrEntry.PwdGenSetup.Mix
							.MixLevel = FrEntry.PwdGenSetup.MixLevel
							If FrEntry.PwdGenSetup.ExcludeChars Is Nothing Then
								.ExcludeChars = Nothing
							Else
								ReDim .ExcludeChars(FrEntry.PwdGenSetup.ExcludeChars.Length - 1)
								For i As Integer = 0 To FrEntry.PwdGenSetup.ExcludeChars.Length - 1
									.ExcludeChars(i) = FrEntry.PwdGenSetup.ExcludeChars(i)
								Next
							End If
						End With
					End If

					' ChangeHistory and PasswordNote are assigned straight from the source with no
					' Nothing check, so Nothing values carry over as they are.
					.ChangeHistory = FrEntry.ChangeHistory

					.PasswordNote = FrEntry.PasswordNote
				End With
				Return True
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

#End Region

#Region "Function: 'PMOEqual'"
	''' <summary>
	''' Determines if one Password Manager Object is equal to another.
	''' </summary>
	''' <param name="ObjectA">The first Password Manager Object to compare.</param>
	''' <param name="ObjectB">The second Password Manager Object to compare.</param>
	''' <returns>Boolean (whether equal or not)</returns>
	Friend Function PMOEqual(ByRef ObjectA As clsPasswordManager, ByRef ObjectB As clsPasswordManager) As Boolean
		' Any exception inside the Try makes the result False. This includes ArgumentNullException
		' from String.Intern on a Nothing string and NullReferenceException from a Nothing list
		' entry.
		Try
			' ObjectA is the With target, so a leading dot refers to ObjectA's members and ObjectB
			' is always written out in full.
			With ObjectA
				String.Intern(ObjectB.AppName)
				String.Intern(.AppName)
				' The shared String.Equals compares ordinally and is case-sensitive, so "abc" and
				' "ABC" are unequal. Each string interned before it must be non-Nothing on both
				' objects.
				If Not String.Equals(.AppName, ObjectB.AppName) Then Return False
				String.Intern(ObjectB.AppVersion)
				String.Intern(.AppVersion)
				If Not String.Equals(.AppVersion, ObjectB.AppVersion) Then Return False
				String.Intern(ObjectB.Hints)
				String.Intern(.Hints)
				If Not String.Equals(.Hints, ObjectB.Hints) Then Return False
				' Scalar settings are compared with <> in the order CopyPMO copies them, and the
				' first mismatch returns False without checking the rest.
				If .LeftPos <> ObjectB.LeftPos Then Return False
				If .TopPos <> ObjectB.TopPos Then Return False
				If .HelpViewHeight <> ObjectB.HelpViewHeight Then Return False
				If .NoSaveOnExit <> ObjectB.NoSaveOnExit Then Return False
				If .NoDeletionPrompt <> ObjectB.NoDeletionPrompt Then Return False
				If .NotesWordWrap <> ObjectB.NotesWordWrap Then Return False
				If .HistWordWrap <> ObjectB.HistWordWrap Then Return False
				If .PasswordListIndex <> ObjectB.PasswordListIndex Then Return False
				' Two Nothing lists count as equal, and the empty branch lets that case fall
				' through to the final True. Exactly one Nothing list makes the objects differ.
				If ObjectB.PasswordList Is Nothing Then
					If .PasswordList Is Nothing Then
					Else
						Return False
					End If
				Else
					If .PasswordList Is Nothing Then
						Return False
					Else
						' Equal lengths are required before the loop, because it indexes both
						' lists with the same i taken from ObjectB's length.
						If .PasswordList.Length <> ObjectB.PasswordList.Length Then Return False
						' Entries are compared position by position, so the same entries in a
						' different order are unequal. A = [x, y] against B = [y, x] fails at i =
						' 0 on EntryName.
						For i As Integer = 0 To ObjectB.PasswordList.Length - 1
							' Inside this With the dot means ObjectA's entry i. A Nothing entry on
							' either side throws on first member access, so the Catch returns
							' False.
							With .PasswordList(i)
								String.Intern(ObjectB.PasswordList(i).EntryName)
								String.Intern(.EntryName)
								If Not String.Equals(.EntryName, ObjectB.PasswordList(i).EntryName) Then Return False
								String.Intern(ObjectB.PasswordList(i).LoginName)
								String.Intern(.LoginName)
								If Not String.Equals(.LoginName, ObjectB.PasswordList(i).LoginName) Then Return False
								String.Intern(ObjectB.PasswordList(i).NameDateCreated)
								String.Intern(.NameDateCreated)
								If Not String.Equals(.NameDateCreated, ObjectB.PasswordList(i).NameDateCreated) Then Return False
								If .NameDaysToChange <> ObjectB.PasswordList(i).NameDaysToChange Then Return False
								If .NameDispDaysLeft <> ObjectB.PasswordList(i).NameDispDaysLeft Then Return False
								' Setups follow the same Nothing rule as the lists. Both Nothing
								' is equal, exactly one Nothing is a difference, and only two
								' present setups are compared member by member.
								If ObjectB.PasswordList(i).NameGenSetup Is Nothing Then
									If .NameGenSetup Is Nothing Then
									Else
										Return False
									End If
								Else
									If .NameGenSetup Is Nothing Then
										Return False
									Else
										With .NameGenSetup
											If .MinLength <> ObjectB.PasswordList(i).NameGenSetup.MinLength Then Return False
											If .MaxLength <> ObjectB.PasswordList(i).NameGenSetup.MaxLength Then Return False
											If .IncludeLetters <> ObjectB.PasswordList(i).NameGenSetup.IncludeLetters Then Return False
											If .UseUpperCase <> ObjectB.PasswordList(i).NameGenSetup.UseUpperCase Then Return False
											If .UseLowerCase <> ObjectB.PasswordList(i).NameGenSetup.UseLowerCase Then Return False
											' Each config is compared only by its Percent, after
											' the same Nothing pairing check as the setup itself.
											If ObjectB.PasswordList(i).NameGenSetup.LettersConfig Is Nothing Then
												If .LettersConfig Is Nothing Then
												Else
													Return False
												End If
											Else
												If .LettersConfig Is Nothing Then
													Return False
												Else
													If .LettersConfig.Percent <> ObjectB.PasswordList(i).NameGenSetup.LettersConfig.Percent Then Return False
												End If
											End If
											If .IncludeDigits <> ObjectB.PasswordList(i).NameGenSetup.IncludeDigits Then Return False
											If ObjectB.PasswordList(i).NameGenSetup.DigitsConfig Is Nothing Then
												If .DigitsConfig Is Nothing Then
												Else
													Return False
												End If
											Else
												If .DigitsConfig Is Nothing Then
													Return False
												Else
													If .DigitsConfig.Percent <> ObjectB.PasswordList(i).NameGenSetup.DigitsConfig.Percent Then Return False
												End If
											End If
											If .IncludeSpecials <> ObjectB.PasswordList(i).NameGenSetup.IncludeSpecials Then Return False
											If ObjectB.PasswordList(i).NameGenSetup.SpecialsConfig Is Nothing Then
												If .SpecialsConfig Is Nothing Then
												Else
													Return False
												End If
											Else
												If .SpecialsConfig Is Nothing Then
													Return False
												Else
													If .SpecialsConfig.Percent <> ObjectB.PasswordList(i).NameGenSetup.SpecialsConfig.Percent Then Return False
												End If
											End If
											If .Mix <> ObjectB.PasswordList(i).NameGenSetup.Mix Then Return False
											If .MixLevel <> ObjectB.PasswordList(i).NameGenSetup.MixLevel Then Return False
											If ObjectB.PasswordList(i).NameGenSetup.ExcludeChars Is Nothing Then
												If .ExcludeChars Is Nothing Then
												Else
													Return False
												End If
											Else
												If .ExcludeChars Is Nothing Then
													Return False
												Else
													' ExcludeChars must match in length and then element
													' by element in order. Lists [a, b] and [b, a] are
													' therefore unequal even though they hold the same
													' items.
													If .ExcludeChars.Length <> ObjectB.PasswordList(i).NameGenSetup.ExcludeChars.Length Then Return False
													For j As Integer = 0 To ObjectB.PasswordList(i).NameGenSetup.ExcludeChars.Length - 1
														String.Intern(ObjectB.PasswordList(i).NameGenSetup.ExcludeChars(j))
														String.Intern(.ExcludeChars(j))
														If Not String.Equals(.ExcludeChars(j), ObjectB.PasswordList(i).NameGenSetup.ExcludeChars(j)) Then Return False
													Next
												End If
											End If
										End With
									End If
								End If
								' Password and the date string are compared as exact text. Two
								' dates that are equal but formatted differently count as a
								' difference.
								String.Intern(ObjectB.PasswordList(i).Password)
								String.Intern(.Password)
								If Not String.Equals(.Password, ObjectB.PasswordList(i).Password) Then Return False
								String.Intern(ObjectB.PasswordList(i).PwdDateCreated)
								String.Intern(.PwdDateCreated)
								If Not String.Equals(.PwdDateCreated, ObjectB.PasswordList(i).PwdDateCreated) Then Return False
								If .PwdDaysToChange <> ObjectB.PasswordList(i).PwdDaysToChange Then Return False
								If .PwdDispDaysLeft <> ObjectB.PasswordList(i).PwdDispDaysLeft Then Return False
								' The password generator setup repeats the name setup comparison
								' above, member for member.
								If ObjectB.PasswordList(i).PwdGenSetup Is Nothing Then
									If .PwdGenSetup Is Nothing Then
									Else
										Return False
									End If
								Else
									If .PwdGenSetup Is Nothing Then
										Return False
									Else
										With .PwdGenSetup
											If .MinLength <> ObjectB.PasswordList(i).PwdGenSetup.MinLength Then Return False
											If .MaxLength <> ObjectB.PasswordList(i).PwdGenSetup.MaxLength Then Return False
											If .IncludeLetters <> ObjectB.PasswordList(i).PwdGenSetup.IncludeLetters Then Return False
											If .UseUpperCase <> ObjectB.PasswordList(i).PwdGenSetup.UseUpperCase Then Return False
											If .UseLowerCase <> ObjectB.PasswordList(i).PwdGenSetup.UseLowerCase Then Return False
											If ObjectB.PasswordList(i).PwdGenSetup.LettersConfig Is Nothing Then
												If .LettersConfig Is Nothing Then
												Else
													Return False
												End If
											Else
												If .LettersConfig Is Nothing Then
													Return False
												Else
													If .LettersConfig.Percent <> ObjectB.PasswordList(i).PwdGenSetup.LettersConfig.Percent Then Return False
												End If
											End If
											If .IncludeDigits <> ObjectB.PasswordList(i).PwdGenSetup.IncludeDigits Then Return False
											If ObjectB.PasswordList(i).PwdGenSetup.DigitsConfig Is Nothing Then
												If .DigitsConfig Is Nothing Then
												Else
													Return False
												End If
											Else
												If .DigitsConfig Is Nothing Then
													Return False
												Else
													If .DigitsConfig.Percent <> ObjectB.PasswordList(i).PwdGenSetup.DigitsConfig.Percent Then Return False
												End If
											End If
											If .IncludeSpecials <> ObjectB.PasswordList(i).PwdGenSetup.IncludeSpecials Then Return False
											If ObjectB.PasswordList(i).PwdGenSetup.SpecialsConfig Is Nothing Then
												If .SpecialsConfig Is Nothing Then
												Else
													Return False
												End If
											Else
												If .SpecialsConfig Is Nothing Then
													Return False
												Else
													If .SpecialsConfig.Percent <> ObjectB.PasswordList(i).PwdGenSetup.SpecialsConfig.Percent Then Return False
												End If
											End If
											If .Mix <> ObjectB.PasswordList(i).PwdGenSetup.Mix Then Return False
											If .MixLevel <> ObjectB.PasswordList(i).PwdGenSetup.MixLevel Then Return False
											If ObjectB.PasswordList(i).PwdGenSetup.ExcludeChars Is Nothing Then
												If .ExcludeChars Is Nothing Then
												Else
													Return False
												End If
											Else
												If .ExcludeChars Is Nothing Then
													Return False
												Else
													If .ExcludeChars.Length <> ObjectB.PasswordList(i).PwdGenSetup.ExcludeChars.Length Then Return False
													For j As Integer = 0 To ObjectB.PasswordList(i).PwdGenSetup.ExcludeChars.Length - 1
														String.Intern(ObjectB.PasswordList(i).PwdGenSetup.ExcludeChars(j))
														String.Intern(.ExcludeChars(j))
														If Not String.Equals(.ExcludeChars(j), ObjectB.PasswordList(i).PwdGenSetup.ExcludeChars(j)) Then Return False
													Next
												End If
											End If
										End With
									End If
								End If
								' ChangeHistory is the only entry string checked for Nothing
								' before interning, so two Nothing histories compare equal instead
								' of ending in the Catch.
								If ObjectB.PasswordList(i).ChangeHistory Is Nothing Then
									If .ChangeHistory Is Nothing Then
									Else
										Return False
									End If
								Else
									If .ChangeHistory Is Nothing Then
										Return False
									Else
										String.Intern(ObjectB.PasswordList(i).ChangeHistory)
										String.Intern(.ChangeHistory)
										If Not String.Equals(.ChangeHistory, ObjectB.PasswordList(i).ChangeHistory) Then Return False
									End If
								End If
								' PasswordNote is interned without a Nothing check, so a Nothing
								' note on either side leads to False through the Catch.
								String.Intern(ObjectB.PasswordList(i).PasswordNote)
								String.Intern(.PasswordNote)
								If Not String.Equals(.PasswordNote, ObjectB.PasswordList(i).PasswordNote) Then Return False
							End With
						Next
					End If
				End If
			End With
			' Reached only when every top-level setting and every member of every list entry
			' matched.
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
#End Region

#Region "Function: 'PwdEntryEqual'"
	''' <summary>
	''' Determines if one Password Manager password entry is equal to another.
	''' </summary>
	''' <param name="EntryA">The Password Manager password entry to compare.</param>
	''' <param name="EntryB">The second Password Manager password entry to compare.</param>
	''' <returns>Boolean (whether equal or not)</returns>
	Friend Function PwdEntryEqual(ByRef EntryA As clsPasswordElement, ByRef EntryB As clsPasswordElement) As Boolean
		' Compares one entry pair with the same members, order and Nothing rules as the per-entry
		' loop body in PMOEqual, so both must change together when an entry member is added. A
		' Nothing EntryA or EntryB throws on first access and returns False, even when both are
		' Nothing.
		Try
			With EntryA
				String.Intern(EntryB.EntryName)
				String.Intern(.EntryName)
				' String.Intern on a Nothing EntryName or LoginName throws ArgumentNullException,
				' which the Catch reports as False rather than equal.
				If Not String.Equals(.EntryName, EntryB.EntryName) Then Return False
				String.Intern(EntryB.LoginName)
				String.Intern(.LoginName)
				If Not String.Equals(.LoginName, EntryB.LoginName) Then Return False
				String.Intern(EntryB.NameDateCreated)
				String.Intern(.NameDateCreated)
				If Not String.Equals(.NameDateCreated, EntryB.NameDateCreated) Then Return False
				' Day counts and display settings are compared with <>. NameDateCreated above was
				' compared as text, not as a date.
				If .NameDaysToChange <> EntryB.NameDaysToChange Then Return False
				If .NameDispDaysLeft <> EntryB.NameDispDaysLeft Then Return False
				' Both setups Nothing matches, exactly one Nothing returns False, and otherwise
				' the members are compared one by one.
				If EntryB.NameGenSetup Is Nothing Then
					If .NameGenSetup Is Nothing Then
					Else
						Return False
					End If
				Else
					If .NameGenSetup Is Nothing Then
						Return False
					Else
						With .NameGenSetup
							If .MinLength <> EntryB.NameGenSetup.MinLength Then Return False
							If .MaxLength <> EntryB.NameGenSetup.MaxLength Then Return False
							If .IncludeLetters <> EntryB.NameGenSetup.IncludeLetters Then Return False
							If .UseUpperCase <> EntryB.NameGenSetup.UseUpperCase Then Return False
							If .UseLowerCase <> EntryB.NameGenSetup.UseLowerCase Then Return False
							' Configs count as equal when both are Nothing or when both exist with
							' the same Percent. No other config member is examined.
							If EntryB.NameGenSetup.LettersConfig Is Nothing Then
								If .LettersConfig Is Nothing Then
								Else
									Return False
								End If
							Else
								If .LettersConfig Is Nothing Then
									Return False
								Else
									If .LettersConfig.Percent <> EntryB.NameGenSetup.LettersConfig.Percent Then Return False
								End If
							End If
							If .IncludeDigits <> EntryB.NameGenSetup.IncludeDigits Then Return False
							If EntryB.NameGenSetup.DigitsConfig Is Nothing Then
								If .DigitsConfig Is Nothing Then
								Else
									Return False
								End If
							Else
								If .DigitsConfig Is Nothing Then
									Return False
								Else
									If .DigitsConfig.Percent <> EntryB.NameGenSetup.DigitsConfig.Percent Then Return False
								End If
							End If
							If .IncludeSpecials <> EntryB.NameGenSetup.IncludeSpecials Then Return False
							If EntryB.NameGenSetup.SpecialsConfig Is Nothing Then
								If .SpecialsConfig Is Nothing Then
								Else
									Return False
								End If
							Else
								If .SpecialsConfig Is Nothing Then
									Return False
								Else
									If .SpecialsConfig.Percent <> EntryB.NameGenSetup.SpecialsConfig.Percent Then Return False
								End If
							End If
							If .Mix <> EntryB.NameGenSetup.Mix Then Return False
							If .MixLevel <> EntryB.NameGenSetup.MixLevel Then Return False
							If EntryB.NameGenSetup.ExcludeChars Is Nothing Then
								If .ExcludeChars Is Nothing Then
								Else
									Return False
								End If
							Else
								If .ExcludeChars Is Nothing Then
									Return False
								Else
									' The lengths are checked first, so the loop cannot index past
									' the end of EntryA's array.
									If .ExcludeChars.Length <> EntryB.NameGenSetup.ExcludeChars.Length Then Return False
									For j As Integer = 0 To EntryB.NameGenSetup.ExcludeChars.Length - 1
										String.Intern(EntryB.NameGenSetup.ExcludeChars(j))
										String.Intern(.ExcludeChars(j))
										' Elements are compared in order and ordinally, so the
										' same excluded items listed in a different order make the
										' entries unequal.
										If Not String.Equals(.ExcludeChars(j), EntryB.NameGenSetup.ExcludeChars(j)) Then Return False
									Next
								End If
							End If
						End With
					End If
				End If
				String.Intern(EntryB.Password)
				String.Intern(.Password)
				If Not String.Equals(.Password, EntryB.Password) Then Return False
				String.Intern(EntryB.PwdDateCreated)
				String.Intern(.PwdDateCreated)
				If Not String.Equals(.PwdDateCreated, EntryB.PwdDateCreated) Then Return False
				If .PwdDaysToChange <> EntryB.PwdDaysToChange Then Return False
				If .PwdDispDaysLeft <> EntryB.PwdDispDaysLeft Then Return False
				' The password generator setup is compared exactly like the name setup above, with
				' the same Nothing pairing for the setup, its configs and ExcludeChars.
				If EntryB.PwdGenSetup Is Nothing Then
					If .PwdGenSetup Is Nothing Then
					Else
						Return False
					End If
				Else
					If .PwdGenSetup Is Nothing Then
						Return False
					Else
						With .PwdGenSetup
							If .MinLength <> EntryB.PwdGenSetup.MinLength Then Return False
							If .MaxLength <> EntryB.PwdGenSetup.MaxLength Then Return False
							If .IncludeLetters <> EntryB.PwdGenSetup.IncludeLetters Then Return False
							If .UseUpperCase <> EntryB.PwdGenSetup.UseUpperCase Then Return False
							If .UseLowerCase <> EntryB.PwdGenSetup.UseLowerCase Then Return False
							If EntryB.PwdGenSetup.LettersConfig Is Nothing Then
								If .LettersConfig Is Nothing Then
								Else
									Return False
								End If
							Else
								If .LettersConfig Is Nothing Then
									Return False
								Else
									If .LettersConfig.Percent <> EntryB.PwdGenSetup.LettersConfig.Percent Then Return False
								End If
							End If
							If .IncludeDigits <> EntryB.PwdGenSetup.IncludeDigits Then Return False
							If EntryB.PwdGenSetup.DigitsConfig Is Nothing Then
								If .DigitsConfig Is Nothing Then
								Else
									Return False
								End If
							Else
								If .DigitsConfig Is Nothing Then
									Return False
								Else
									If .DigitsConfig.Percent <> EntryB.PwdGenSetup.DigitsConfig.Percent Then Return False
								End If
							End If
							If .IncludeSpecials <> EntryB.PwdGenSetup.IncludeSpecials Then Return False
							If EntryB.PwdGenSetup.SpecialsConfig Is Nothing Then
								If .SpecialsConfig Is Nothing Then
								Else
									Return False
								End If
							Else
								If .SpecialsConfig Is Nothing Then
									Return False
								Else
									If .SpecialsConfig.Percent <> EntryB.PwdGenSetup.SpecialsConfig.Percent Then Return False
								End If
							End If
							If .Mix <> EntryB.PwdGenSetup.Mix Then Return False
							If .MixLevel <> EntryB.PwdGenSetup.MixLevel Then Return False
							If EntryB.PwdGenSetup.ExcludeChars Is Nothing Then
								If .ExcludeChars Is Nothing Then
								Else
									Return False
								End If
							Else
								If .ExcludeChars Is Nothing Then
									Return False
								Else
									If .ExcludeChars.Length <> EntryB.PwdGenSetup.ExcludeChars.Length Then Return False
									For j As Integer = 0 To EntryB.PwdGenSetup.ExcludeChars.Length - 1
										String.Intern(EntryB.PwdGenSetup.ExcludeChars(j))
										String.Intern(.ExcludeChars(j))
										If Not String.Equals(.ExcludeChars(j), EntryB.PwdGenSetup.ExcludeChars(j)) Then Return False
									Next
								End If
							End If
						End With
					End If
				End If
				' Unlike the other strings, ChangeHistory is checked for Nothing before
				' String.Intern, so two Nothing histories count as equal here.
				If EntryB.ChangeHistory Is Nothing Then
					If .ChangeHistory Is Nothing Then
					Else
						Return False
					End If
				Else
					If .ChangeHistory Is Nothing Then
						Return False
					Else
						String.Intern(EntryB.ChangeHistory)
						String.Intern(.ChangeHistory)
						If Not String.Equals(.ChangeHistory, EntryB.ChangeHistory) Then Return False
					End If
				End If
				' PasswordNote is the last member checked, and reaching Return True means every
				' compared member matched.
				String.Intern(EntryB.PasswordNote)
				String.Intern(.PasswordNote)
				If Not String.Equals(.PasswordNote, EntryB.PasswordNote) Then Return False
			End With
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function
#End Region

End Module
