Imports System.Security.Cryptography

Partial Module modMain

#Region "Password Generator"
    'Cryptographically strong random source:
    Private Class CryptoRandom
        Inherits Random

        ''' <summary>
        ''' All CryptoRandom objects share one provider, so the new CryptoRandom of each Generate
        ''' call opens no provider of its own.
        ''' </summary>
        Private Shared ReadOnly Rng As New RNGCryptoServiceProvider()

        ''' <summary>
        ''' Random's Next(n) and Next(min, max) scale Sample() into their range for the small ranges
        ''' used here. Overriding it makes every draw in Generate come from RNGCryptoServiceProvider
        ''' instead of the default seeded algorithm.
        ''' </summary>
        Protected Overrides Function Sample() As Double
            Dim Bytes(7) As Byte
            Rng.GetBytes(Bytes)
            ' The top 53 bits of a random UInt64 (64 - 11) are scaled by 1 / 2^53, the precision
            ' of a Double, so every result is exactly representable and lies in [0, 1). For
            ' example, all bits set gives (2^53 - 1) / 2^53, just below 1.0, so Next(n) can never
            ' return n.
            Return (BitConverter.ToUInt64(Bytes, 0) >> 11) * (1.0 / 9007199254740992.0)
        End Function
    End Class

    ''' <summary>
    ''' Builds one password from GenConfig, holding characters as ASCII codes in Integer arrays
    ''' until the final join. Returns String.Empty when no group is included, when the only group
    ''' included has every character excluded, when the length is 0, or when any exception is
    ''' raised. Without mixing, the groups appear as a block of letters, then digits, then
    ''' specials.
    ''' </summary>
    Friend Function Generate(ByVal GenConfig As clsGenSetup) As String

        'Description: Generates a password based on the passed on criteria.

        'Declare the random source:
        Dim Randomizer As New CryptoRandom()

        ' Every failure inside, such as a bad length range or an index past an array's end, lands
        ' in the Catch and returns String.Empty. Callers cannot tell a failure from an empty
        ' result.
        Try

            'We need to build 6 arrays.
            '1st array, the upper letters.
            '2nd array, the lower letters.
            '3rd array, the vowels.
            '4th array, the digits.
            '5th array, the specials.
            '6th array, the excludes.

            With GenConfig 'we need a shorter variable name.

                'Build the letters array:
                '1. save vowels.
                Dim Vowels() As Integer = {65, 69, 73, 79, 85, 97, 101, 105, 111, 117}

                '2. Save the letters array.
                Dim I As Integer

                ' Letters must stay ascending, because BinarySearch on Letters maps a pooled code
                ' back to its index further down.
                Dim Letters(51) As Integer '52
                For I = 0 To 51 '52
                    If I < 26 Then '26 -> 0..25 => 65..90
                        Letters(I) = I + 65 'upper letters
                    Else '26 -> 26..51 => 97..122
                        Letters(I) = I + 71 'lower letters
                    End If
                Next

                'Build the digits array:
                Dim Digits(9) As Integer '10
                ' Digits hold the codes 48..57 in ascending order, which BinarySearch(Digits, ...)
                ' below relies on.
                For I = 0 To 9
                    Digits(I) = I + 48
                Next

                'Build the specials array:
                Dim Specials(32) As Integer '33
                ' The four ranges cover every printable ASCII code that is neither a letter nor a
                ' digit, space included. The offsets keep the array ascending, which
                ' BinarySearch(Specials, ...) below relies on. For example, I = 16 gives 58 and I
                ' = 29 gives 123.
                For I = 0 To 32
                    If I < 16 Then '16 -> 0..15 => 32..47
                        Specials(I) = I + 32
                    ElseIf I < 23 Then '7 -> 16..22 => 58..64
                        Specials(I) = I + 42
                    ElseIf I < 29 Then '6 -> 23..28 => 91..96
                        Specials(I) = I + 68
                    Else '4 -> 29..32 => 123..126
                        Specials(I) = I + 94
                    End If
                Next

                'Get the length:
                Dim Length As Integer
                If .MinLength <> .MaxLength Then
                    ' Next(min, max) never returns max, so with MaxLength + 1 Length falls in
                    ' MinLength..MaxLength; for example, 8 and 12 give 8 to 12. MinLength more
                    ' than one above MaxLength throws, and the Catch then returns an empty string.
                    Length = Randomizer.Next(.MinLength, .MaxLength + 1) 'Random password length
                Else
                    ' Equal bounds skip the draw, and a length of 0 makes Result a zero-length
                    ' array, so the password is "".
                    Length = .MaxLength
                End If

                'Init the result array:
                Dim Result(Length - 1) As Integer

                'Build the excludes array:
                Dim Excludes() As Integer

                ' Each Excluded flag stays False, the Boolean default, unless exclusions exist. It
                ' becomes True only when every character of that group, in the active case, is
                ' excluded. A True flag zeroes the group's count and skips building its array.
                Dim VowelsExcluded, LettersExcluded, DigitsExcluded, SpecialsExcluded As Boolean

                Dim ExcludesCount As Integer = 0 'we get the exclude count
                If Not .ExcludeChars Is Nothing Then
                    ExcludesCount = .ExcludeChars.Length
                End If

                ' Only entries of exactly one character become exclusions; longer or empty strings
                ' are ignored. Excludes grows by one per kept entry, so the count is taken again
                ' from the array itself.
                If ExcludesCount > 0 Then
                    Dim y As Integer = -1
                    For I = 0 To ExcludesCount - 1
                        If .ExcludeChars(I).Length = 1 Then
                            y += 1
                            ReDim Preserve Excludes(y)
                            Excludes(y) = Asc(.ExcludeChars(I))
                        End If
                    Next

                    'We get the exclude count re-valued:
                    If Excludes Is Nothing Then
                        ' Every entry had a length other than one, so nothing is excluded and the
                        ' BinarySearch calls below never receive a Nothing array.
                        ExcludesCount = 0
                    Else
                        ExcludesCount = Excludes.Length
                    End If
                End If

                ' Duplicate exclusions do no harm: Sort keeps them, and BinarySearch only tests
                ' whether a code is present.
                If ExcludesCount > 0 Then 'we know what is excluded, so we will check if any chars are excluded.

                    'We need to sort Excludes() ascending for BinarySearch() to work correctly.
                    Array.Sort(Excludes)

                    ' Both case flags set, or both cleared, mean mixed case, so all ten vowels and
                    ' all 52 letters are tested; otherwise only the chosen case's half is tested.
                    If (.UseUpperCase AndAlso .UseLowerCase) OrElse (Not .UseUpperCase AndAlso Not .UseLowerCase) Then 'all vowels are needed
                        ' VowelsExcluded ends True only if every vowel of the active case is
                        ' excluded; the first vowel not found clears it.
                        VowelsExcluded = True
                        For I = 0 To 9 '10
                            If Array.BinarySearch(Excludes, Vowels(I)) < 0 Then 'vowels is not found, so it is not excluded.
                                VowelsExcluded = False
                                Exit For
                            End If
                        Next

                        ' LettersExcluded ends True only if every letter of the active case is
                        ' excluded, which leaves no letter to draw.
                        LettersExcluded = True
                        For I = 0 To 51 '52
                            If Array.BinarySearch(Excludes, Letters(I)) < 0 Then 'letter is not found, so it is not excluded.
                                LettersExcluded = False
                                Exit For
                            End If
                        Next
                    ElseIf .UseUpperCase Then 'only uppercase vowels are needed
                        VowelsExcluded = True
                        For I = 0 To 4 '5
                            If Array.BinarySearch(Excludes, Vowels(I)) < 0 Then 'vowels is not found, so it is not excluded.
                                VowelsExcluded = False
                                Exit For
                            End If
                        Next

                        LettersExcluded = True
                        For I = 0 To 25 '26
                            If Array.BinarySearch(Excludes, Letters(I)) < 0 Then 'letter is not found, so it is not excluded.
                                LettersExcluded = False
                                Exit For
                            End If
                        Next
                    Else 'only lowercase vowels are needed
                        VowelsExcluded = True
                        ' Vowels indices 5..9 are the lowercase vowels, matching Letters 26..51.
                        For I = 5 To 9 '5
                            If Array.BinarySearch(Excludes, Vowels(I)) < 0 Then 'vowels is not found, so it is not excluded.
                                VowelsExcluded = False
                                Exit For
                            End If
                        Next

                        LettersExcluded = True
                        For I = 26 To 51 '26
                            If Array.BinarySearch(Excludes, Letters(I)) < 0 Then 'letter is not found, so it is not excluded.
                                LettersExcluded = False
                                Exit For
                            End If
                        Next
                    End If

                    ' DigitsExcluded ends True only when all 10 digits are excluded.
                    DigitsExcluded = True
                    For I = 0 To 9 '10
                        If Array.BinarySearch(Excludes, Digits(I)) < 0 Then 'digit is not found, so it is not excluded.
                            DigitsExcluded = False
                            Exit For
                        End If
                    Next

                    ' SpecialsExcluded ends True only when all 33 specials are excluded.
                    SpecialsExcluded = True
                    For I = 0 To 32 '33
                        If Array.BinarySearch(Excludes, Specials(I)) < 0 Then 'special is not found, so it is not excluded.
                            SpecialsExcluded = False
                            Exit For
                        End If
                    Next
                End If

                'We are getting the letters count:
                Dim LettersCount As Integer
                If .LettersConfig.Percent > 0 AndAlso Not LettersExcluded Then 'letters are needed in some percent
                    ' Length / 100 is floating division and CInt rounds to the nearest integer.
                    ' For example, Length 12 at 30 percent gives 3.6, so 4 letters. The count
                    ' stays 0 when every letter of the active case is excluded, even with a
                    ' positive percentage.
                    LettersCount = CInt(Length / 100 * .LettersConfig.Percent) 'we get letters percentage of length
                Else 'letters are not needed
                    LettersCount = 0
                End If

                'Get the digits count:
                Dim DigitsCount As Integer
                If .DigitsConfig.Percent > 0 AndAlso Not DigitsExcluded Then 'digits are needed in some percent
                    ' Digits are rounded the same way: Length 12 at 30 percent gives 4 digits.
                    DigitsCount = CInt(Length / 100 * .DigitsConfig.Percent) 'we get digits percentage of length
                Else 'digits are not needed
                    DigitsCount = 0
                End If

                'Get the specials count:
                Dim SpecialsCount As Integer
                If .SpecialsConfig.Percent > 0 AndAlso Not SpecialsExcluded Then 'specials are needed in some percent
                    ' Specials are rounded the same way, and the three rounded counts need not add
                    ' up to Length.
                    SpecialsCount = CInt(Length / 100 * .SpecialsConfig.Percent) 'we get specials percentage of length
                Else 'specials are not needed
                    SpecialsCount = 0
                End If

                'Set the letters digits and specials count, so we would have no less and no more characters that we need.
                If .IncludeLetters Then 'we include letters
                    If .IncludeDigits Then 'we include letters digits 
                        If .IncludeSpecials Then 'we include letters digits specials
                            'We get the chars count, so it can be less or more than the property Length
                            Dim x As Integer = LettersCount + DigitsCount + SpecialsCount

                            ' When the rounded counts miss Length, the whole difference is added
                            ' to, or taken from, the first group that is non-zero and stays within
                            ' bounds, checked in the order letters, digits, specials. For example,
                            ' Length 10 at 33 percent each gives 3 + 3 + 3 = 9, so letters become
                            ' 4. When removing, a group must keep at least 1. If no group
                            ' qualifies, the counts are left as they are.
                            If x > 0 Then 'we have some chars
                                If x < Length Then 'we have less chars;
                                    'We need to add extra chars from letters count, digits count or specials count:

                                    If LettersCount > 0 AndAlso (LettersCount + (Length - x)) <= Length Then 'letters count is greater than 0;
                                        'we try to add extra chars to letters count:
                                        LettersCount += Length - x
                                    ElseIf DigitsCount > 0 AndAlso (DigitsCount + (Length - x)) <= Length Then 'digits count is greater than 0;
                                        'we try to add extra chars to digits count:
                                        DigitsCount += Length - x
                                    ElseIf SpecialsCount > 0 AndAlso (SpecialsCount + (Length - x)) <= Length Then 'specials count is greater than 0;
                                        'we try to add extra chars to specials count:
                                        SpecialsCount += Length - x
                                    End If
                                ElseIf x > Length Then 'we have more chars;
                                    'We need to remove extra chars from letters count, digits count or specials count:

                                    If LettersCount > 0 AndAlso (LettersCount - (x - Length)) >= 1 Then 'letters count is greater than 0;
                                        'we try to remove extra chars from letters count:
                                        LettersCount -= x - Length
                                    ElseIf DigitsCount > 0 AndAlso (DigitsCount - (x - Length)) >= 1 Then 'digits count is greater than 0;
                                        'we try to remove extra chars from digits count:
                                        DigitsCount -= x - Length
                                    ElseIf SpecialsCount > 0 AndAlso (SpecialsCount - (x - Length)) >= 1 Then 'specials count is greater than 0;
                                        'we try to remove extra chars from specials count:
                                        SpecialsCount -= x - Length
                                    End If
                                End If
                            Else 'we don't have any chars
                                'We split the total chars between letters, digits and specials:
                                LettersCount = Length \ 3
                                ' When every count is 0, Length is split evenly and the remainder
                                ' goes to letters. For example, Length 10 gives 3, 3 and 3, then
                                ' letters 4. This split does not consult the percentages or the
                                ' Excluded flags.
                                DigitsCount = Length \ 3
                                SpecialsCount = Length \ 3

                                If LettersCount + DigitsCount + SpecialsCount < Length Then
                                    LettersCount += Length - (LettersCount + DigitsCount + SpecialsCount)
                                End If
                            End If
                        Else 'we do not include specials
                            ' A group that is not included gets 0 chars even if its percentage is
                            ' set.
                            SpecialsCount = 0

                            'We get the chars count, so it can be less or more than the property Length
                            Dim x As Integer = LettersCount + DigitsCount

                            If x > 0 Then 'we have some chars
                                If x < Length Then 'we have less chars;
                                    'We need to add extra chars from letters count or digits count;

                                    If LettersCount > 0 AndAlso (LettersCount + (Length - x)) <= Length Then 'letters count is greater than 0;
                                        'we try to add extra chars to letters count:
                                        LettersCount += Length - x
                                    ElseIf DigitsCount > 0 AndAlso (DigitsCount + (Length - x)) <= Length Then 'digits count is greater than 0;
                                        'we try to add extra chars to digits count:
                                        DigitsCount += Length - x
                                    End If
                                ElseIf x > Length Then 'we have more chars;
                                    'We need to remove extra chars from letters count or digits count:

                                    If LettersCount > 0 AndAlso (LettersCount - (x - Length)) >= 1 Then 'letters count is greater than 0;
                                        'we try to remove extra chars from letters count:
                                        LettersCount -= x - Length
                                    ElseIf DigitsCount > 0 AndAlso (DigitsCount - (x - Length)) >= 1 Then 'digits count is greater than 0;
                                        'we try to remove extra chars from digits count:
                                        DigitsCount -= x - Length
                                    End If
                                End If
                            Else 'we don't have any chars

                                'We split the total chars between letters and digits:
                                LettersCount = Length \ 2
                                ' For example, Length 7 gives 3 and 3, then letters 4.
                                DigitsCount = Length \ 2

                                If LettersCount + DigitsCount < Length Then
                                    LettersCount += Length - (LettersCount + DigitsCount)
                                End If

                            End If
                        End If
                    Else 'we do not include digits
                        If .IncludeSpecials Then 'we include letters specials
                            DigitsCount = 0

                            'We get the chars count, so it can be less or more than the property Length
                            Dim x As Integer
                            x = LettersCount + SpecialsCount

                            If x > 0 Then 'we have some chars
                                ' Unlike the three-group and letters-digits cases, removal here
                                ' lets a group drop to 0.
                                If x < Length Then 'we have less chars;
                                    'We need to add extra chars from letters count or specials count:

                                    If LettersCount > 0 AndAlso (LettersCount + (Length - x)) <= Length Then 'letters count is greater than 0;
                                        'we try to add extra chars to letters count:
                                        LettersCount += Length - x
                                    ElseIf SpecialsCount > 0 AndAlso (SpecialsCount + (Length - x)) <= Length Then 'specials count is greater than 0;
                                        'we try to add extra chars to specials count:
                                        SpecialsCount += Length - x
                                    End If
                                ElseIf x > Length Then 'we have more chars;
                                    'We need to remove extra chars from letters count or specials count:

                                    If LettersCount > 0 AndAlso (LettersCount - (x - Length)) >= 0 Then 'letters count is greater than 0;
                                        'we try to remove extra chars from letters count:
                                        LettersCount -= x - Length
                                    ElseIf SpecialsCount > 0 AndAlso (SpecialsCount - (x - Length)) >= 0 Then 'specials count is greater than 0;
                                        'we try to remove extra chars from specials count:
                                        SpecialsCount -= x - Length
                                    End If
                                End If
                            Else 'we don't have any chars

                                'We split the total chars between letters and specials:
                                LettersCount = Length \ 2
                                ' For example, Length 9 gives 4 and 4, then letters 5.
                                SpecialsCount = Length \ 2

                                If LettersCount + SpecialsCount < Length Then
                                    LettersCount += Length - (LettersCount + SpecialsCount)
                                End If
                            End If
                        Else 'we do not include specials; we don't include digits nor specials;
                            ' When only letters are included they take the whole length, whatever
                            ' LettersConfig.Percent says.
                            LettersCount = Length
                            DigitsCount = 0
                            SpecialsCount = 0
                        End If
                    End If
                ElseIf .IncludeDigits Then 'we do not include letters; we include digits
                    If .IncludeSpecials Then 'we include digits specials
                        LettersCount = 0

                        'We get the chars count, so it can be less or more than the property Length
                        Dim x As Integer = DigitsCount + SpecialsCount

                        If x > 0 Then 'we have some chars
                            If x < Length Then 'we have less chars;
                                'We need to add extra chars from digits count or specials count;

                                If DigitsCount > 0 AndAlso (DigitsCount + (Length - x)) <= Length Then 'digits count is greater than 0;
                                    'we try to add extra chars to digits count:
                                    DigitsCount += Length - x
                                ElseIf SpecialsCount > 0 AndAlso (SpecialsCount + (Length - x)) <= Length Then 'specials count is greater than 0;
                                    'we try to add extra chars to specials count:
                                    SpecialsCount += Length - x
                                End If
                            ElseIf x > Length Then 'we have more chars;
                                'We need to remove extra chars from digits count or specials count:

                                If DigitsCount > 0 AndAlso (DigitsCount - (x - Length)) >= 1 Then 'digits count is greater than 0;
                                    'we try to remove extra chars from digits count:
                                    DigitsCount -= x - Length
                                ElseIf SpecialsCount > 0 AndAlso (SpecialsCount - (x - Length)) >= 1 Then 'specials count is greater than 0;
                                    'we try to remove extra chars from specials count:
                                    SpecialsCount -= x - Length
                                End If
                            End If
                        Else 'we don't have any chars

                            'We split the total chars between digits and specials:
                            DigitsCount = Length \ 2
                            ' For example, Length 5 gives 2 and 2, then digits 3.
                            SpecialsCount = Length \ 2

                            If DigitsCount + SpecialsCount < Length Then
                                DigitsCount += Length - (DigitsCount + SpecialsCount)
                            End If
                        End If
                    Else 'we do not include specials; we include digits, we don't include specials;
                        LettersCount = 0
                        ' When only digits are included they take the whole length.
                        DigitsCount = Length
                        SpecialsCount = 0
                    End If
                Else 'we don't include letters; we don't include digits; must include specials;
                    LettersCount = 0
                    DigitsCount = 0
                    If .IncludeSpecials Then
                        ' When only specials are included they take the whole length.
                        SpecialsCount = Length
                    Else 'no char types are included, so the password should be an empty string.
                        ' With no group included every count is 0, and Result is later set to
                        ' Nothing, which gives "".
                        SpecialsCount = 0
                    End If
                End If

                'Save in array the result of getting the needed upper or lower letters
                Dim TotalLetters() As Integer

                'The storage arrays for the random chars:
                Dim RandomLetters() As Integer
                Dim RandomDigits() As Integer
                Dim RandomSpecials() As Integer

                'Get the random letters array:
                Dim ia, ib, RndPos, Prev As Integer
                ' The pool and the draws are built only when some letter of the active case is
                ' allowed and a count was assigned, whatever the percentage. Otherwise
                ' RandomLetters stays Nothing.
                If Not LettersExcluded AndAlso LettersCount > 0 Then 'letters are needed and upper or lower of them are allowed

                    'First, remove the excluded letters from the randomizable letters array:
                    ia = -1
                    ' TotalLetters collects the allowed letters of the active case in Letters
                    ' order, so it is ascending. Because LettersExcluded is False here, it holds at
                    ' least one entry.
                    If (.UseUpperCase AndAlso .UseLowerCase) OrElse (Not .UseUpperCase AndAlso Not .UseLowerCase) Then 'all letters are needed
                        For I = 0 To Letters.Length - 1
                            If ExcludesCount > 0 Then 'the excludes array is typed:
                                If Array.BinarySearch(Excludes, Letters(I)) < 0 Then 'the Excludes array does not have the letter
                                    ia += 1
                                    ReDim Preserve TotalLetters(ia)
                                    TotalLetters(ia) = Letters(I)
                                End If
                            Else 'the excludes array is empty:
                                ia += 1
                                ReDim Preserve TotalLetters(ia)
                                TotalLetters(ia) = Letters(I)
                            End If
                        Next
                    ElseIf .UseUpperCase Then 'only uppercase letters are needed
                        For I = 0 To 25 '26
                            If ExcludesCount > 0 Then 'the excludes array is typed:
                                If Array.BinarySearch(Excludes, Letters(I)) < 0 Then 'the Excludes array does not have the letter
                                    ia += 1
                                    ReDim Preserve TotalLetters(ia)
                                    TotalLetters(ia) = Letters(I)
                                End If
                            Else 'the excludes array is empty:
                                ia += 1
                                ReDim Preserve TotalLetters(ia)
                                TotalLetters(ia) = Letters(I)
                            End If
                        Next

                    ElseIf .UseLowerCase Then 'only lowercase letters are needed
                        For I = 26 To 51 '26
                            If ExcludesCount > 0 Then 'the excludes array is typed:
                                If Array.BinarySearch(Excludes, Letters(I)) < 0 Then 'the Excludes array does not have the letter
                                    ia += 1
                                    ReDim Preserve TotalLetters(ia)
                                    TotalLetters(ia) = Letters(I)
                                End If
                            Else 'the excludes array is empty:
                                ia += 1
                                ReDim Preserve TotalLetters(ia)
                                TotalLetters(ia) = Letters(I)
                            End If
                        Next
                    End If

                    If TotalLetters.Length > 0 Then
                        'We init the storage array for the chars:
                        ReDim RandomLetters(LettersCount - 1)

                        'Then we fill the storage array with the random chars:
                        Dim LetterChar, VowelIndex As Integer
                        Dim AllowedChar As Boolean
                        ' Prev starts at 0, which matches no letter or vowel code, so the first
                        ' draw never counts as a repeat.
                        Prev = 0 'the previous char
                        I = 0 'the chars count
                        LetterChar = 0
                        While I < LettersCount

                            'Permit the next char by default:
                            AllowedChar = True 'False = we can not pass the next char check, True = we can pass the char next check.

                            'Get the next char:
                            If (.UseUpperCase AndAlso .UseLowerCase) OrElse (Not .UseUpperCase AndAlso Not .UseLowerCase) Then 'all letters are needed

                                'we need to randomize from the whole array
                                If TotalLetters.Length > 1 Then

                                    'we need to randomize the char position from the array:
                                    If TotalLetters.Length < 52 Then
                                        ' When some letters are excluded, a pool entry is drawn
                                        ' and BinarySearch on the ascending Letters maps it back
                                        ' to its Letters index. TotalLetters holds only codes
                                        ' taken from Letters, so the index is never negative. A
                                        ' full pool indexes Letters directly.
                                        RndPos = Randomizer.Next(TotalLetters.Length)
                                        ib = Array.BinarySearch(Letters, TotalLetters(RndPos)) 'we get from the letters array the position of the chosen char
                                    Else
                                        ib = Randomizer.Next(52)
                                    End If
                                Else
                                    ' A single allowed letter is always used. The vowel and repeat
                                    ' rules below are skipped because there is no other choice, so
                                    ' that letter repeats.
                                    ib = Array.BinarySearch(Letters, TotalLetters(0)) 'we get from the letters array the position of the only char
                                End If

                                'we select the next random char from this index:
                                LetterChar = Letters(ib)

                                'first, we check if LetterChar is a vowel:
                                If TotalLetters.Length > 1 Then
                                    Select Case LetterChar
                                        Case 65, 69, 73, 79, 85, 97, 101, 105, 111, 117
                                            ' When the drawn vowel repeats the previous vowel in
                                            ' either case, it is replaced by one of the three
                                            ' vowels that follow it in the cyclic order A E I O U,
                                            ' in the case of Prev. For example, after 'E' (69)
                                            ' Next(1, 4) gives 1..3, plus 1 makes 2..4, so I, O or
                                            ' U. After 'i' (105) it gives 8..10 and 10 wraps to 5,
                                            ' so o, u or a. The replacement is never the same
                                            ' vowel, but it can still be excluded; the exclude
                                            ' check further down then rejects it and the loop
                                            ' draws again.
                                            If Not VowelsExcluded Then 'the vowels can cause confusions
                                                'we will check what vowel it is, and can we use it in the password:
                                                If LetterChar = 65 OrElse LetterChar = 97 Then ' the char type is [Aa]
                                                    If Prev = 65 OrElse Prev = 97 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        If Prev = 97 Then
                                                            VowelIndex += 5 '1..3 to 6..8
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 69 OrElse LetterChar = 101 Then ' the char type is [Ee]
                                                    If Prev = 69 OrElse Prev = 101 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        If Prev = 69 Then
                                                            VowelIndex += 1 '1..3 to 2..4
                                                            If VowelIndex > 4 Then
                                                                VowelIndex -= 5
                                                            End If
                                                        Else 'Prev = 101
                                                            VowelIndex += 6 '1..3 to 7..9
                                                            If VowelIndex > 9 Then
                                                                VowelIndex -= 5
                                                            End If
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 73 OrElse LetterChar = 105 Then ' the char type is [Ii]
                                                    If Prev = 73 OrElse Prev = 105 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        If Prev = 73 Then
                                                            ' After 'I' the index 3..5 wraps 5 to 0, giving O, U
                                                            ' or A.
                                                            VowelIndex += 2 '1..3 to 3..5
                                                            If VowelIndex > 4 Then
                                                                VowelIndex -= 5 '5..5 to 0..0
                                                            End If
                                                        Else 'Prev = 105
                                                            VowelIndex += 7 '1..3 to 8..10
                                                            If VowelIndex > 9 Then
                                                                VowelIndex -= 5 '10..10 to 5..5
                                                            End If
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 79 OrElse LetterChar = 111 Then ' the char type is [Oo]
                                                    If Prev = 79 OrElse Prev = 111 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        If Prev = 79 Then
                                                            ' After 'O' the index 4..6 becomes 4, 0 or 1, giving
                                                            ' U, A or E.
                                                            VowelIndex += 3 '1..3 to 4..6
                                                            If VowelIndex > 4 Then
                                                                VowelIndex -= 5 '5..6 to 0..1
                                                            End If
                                                        Else 'Prev = 111
                                                            VowelIndex += 8 '1..3 to 9..11
                                                            If VowelIndex > 9 Then
                                                                VowelIndex -= 5 '10..11 to 5..6
                                                            End If
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                Else 'the char type is [Uu]
                                                    If (Prev = 85) OrElse (Prev = 117) Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        If Prev = 85 Then
                                                            ' After 'U' the index 5..7 becomes 0..2, giving A, E
                                                            ' or I.
                                                            VowelIndex += 4 '1..3 to 5..7
                                                            If VowelIndex > 4 Then
                                                                VowelIndex -= 5 '5..7 to 0..2
                                                            End If
                                                        Else 'Prev = 117
                                                            VowelIndex += 9 '1..3 to 10..12
                                                            If VowelIndex > 9 Then
                                                                VowelIndex -= 5 '10..12 to 5..7
                                                            End If
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                End If
                                            Else 'all vowels are excluded
                                                ' Every vowel of the active case is excluded, so a
                                                ' drawn vowel is rejected and the loop draws again
                                                ' without advancing I.
                                                AllowedChar = False
                                            End If
                                        Case Else 'the char is not a vowel
                                            ' A repeated consonant is replaced by a random vowel
                                            ' only while some vowel is allowed; when every vowel
                                            ' is excluded the repeat is kept. The replacement
                                            ' vowel is not compared with Prev again, but it still
                                            ' passes through the exclude check below.
                                            If Not VowelsExcluded Then
                                                If LetterChar >= 97 Then 'the char is lowercase
                                                    'that means that the previous letter must not be the same as the next normal letter or uppercase letter:
                                                    If LetterChar = Prev OrElse LetterChar = (Prev - 32) Then
                                                        'randomize:
                                                        LetterChar = Vowels(Randomizer.Next(10))
                                                    End If
                                                Else 'the char is uppercase
                                                    'that means that the previous letter must not be the same as the next normal letter or lowercase letter:
                                                    If LetterChar = Prev OrElse LetterChar = (Prev + 32) Then
                                                        'randomize:
                                                        LetterChar = Vowels(Randomizer.Next(10))
                                                    End If
                                                End If
                                            End If
                                    End Select
                                End If
                            ElseIf .UseUpperCase Then 'only uppercase letters are needed
                                'we need to randomize from the uppercase letters part of the array
                                If TotalLetters.Length > 1 Then

                                    'we need to randomize the char position from the array:
                                    If TotalLetters.Length < 26 Then
                                        RndPos = Randomizer.Next(TotalLetters.Length)
                                        ib = Array.BinarySearch(Letters, TotalLetters(RndPos)) 'we get from the letters array the position of the chosen char
                                    Else
                                        ' Next(26) stays in 0..25, the uppercase half of Letters.
                                        ib = Randomizer.Next(26)
                                    End If
                                Else
                                    'we get the position of the only char in the letters array
                                    ib = Array.BinarySearch(Letters, TotalLetters(0))
                                End If

                                'we select the next random char from this index:
                                LetterChar = Letters(ib)

                                'first, we check if LetterChar is a vowel:
                                If TotalLetters.Length > 1 Then
                                    Select Case LetterChar
                                        Case 65, 69, 73, 79, 85
                                            If Not VowelsExcluded Then 'the vowels can cause confusions
                                                'we will check what vowel it is, and can we use it in the password:
                                                If LetterChar = 65 Then ' the char type is [A]
                                                    If Prev = 65 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 69 Then ' the char type is [E]
                                                    If Prev = 69 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 1 '1..3 to 2..4
                                                        If VowelIndex > 4 Then
                                                            VowelIndex -= 5
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 73 Then ' the char type is [I]
                                                    If Prev = 73 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 2 '1..3 to 3..5
                                                        If VowelIndex > 4 Then
                                                            VowelIndex -= 5 '5..5 to 0..0
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 79 Then ' the char type is [O]
                                                    If Prev = 79 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 3 '1..3 to 4..6
                                                        If VowelIndex > 4 Then
                                                            VowelIndex -= 5 '5..6 to 0..1
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                Else 'the char type is [U]
                                                    If (Prev = 85) Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 4 '1..3 to 5..7
                                                        If VowelIndex > 4 Then
                                                            VowelIndex -= 5 '5..7 to 0..2
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                End If
                                            Else 'all vowels are excluded
                                                AllowedChar = False
                                            End If
                                        Case Else 'the char is not a vowel
                                            If Not VowelsExcluded Then
                                                If LetterChar = Prev Then 'The same char from reference can not be on the next position:
                                                    ' Vowels 0..4 are the uppercase vowels, so the
                                                    ' replacement keeps the uppercase-only rule.
                                                    LetterChar = Vowels(Randomizer.Next(5))
                                                End If
                                            End If
                                    End Select
                                End If
                            Else 'only lowercase letters are needed
                                'we need to randomize from the lowercase letters part of the array
                                If TotalLetters.Length > 1 Then

                                    'we need to randomize the char position from the array:
                                    If TotalLetters.Length < 26 Then
                                        RndPos = Randomizer.Next(TotalLetters.Length)
                                        ib = Array.BinarySearch(Letters, TotalLetters(RndPos)) 'we get from the letters array the position of the chosen letter
                                    Else
                                        ' Next(26, 52) gives 26..51, the lowercase half of
                                        ' Letters.
                                        ib = Randomizer.Next(26, 52)
                                    End If
                                Else
                                    'we get the position of the only char in the letters array
                                    ib = Array.BinarySearch(Letters, TotalLetters(0))
                                End If

                                'we select the next random char from this index:
                                LetterChar = Letters(ib)

                                'first, we check if LetterChar is a vowel:
                                If TotalLetters.Length > 1 Then
                                    Select Case LetterChar
                                        Case 97, 101, 105, 111, 117
                                            If Not VowelsExcluded Then 'the vowels can cause confusions
                                                'we will check what vowel it is, and can we use it in the password:
                                                If LetterChar = 97 Then ' the char type is [a]
                                                    If Prev = 97 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 5
                                                        ' After 'a' the index 6..8 gives e, i or o, so no
                                                        ' wrap is needed.
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 101 Then ' the char type is [e]
                                                    If Prev = 101 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 6
                                                        If VowelIndex > 9 Then
                                                            VowelIndex -= 5
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 105 Then ' the char type is [i]
                                                    If Prev = 105 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 7
                                                        If VowelIndex > 9 Then
                                                            VowelIndex -= 5
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                ElseIf LetterChar = 111 Then ' the char type is [o]
                                                    If Prev = 111 Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 8
                                                        If VowelIndex > 9 Then
                                                            VowelIndex -= 5
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                Else 'the char type is [u]
                                                    If (Prev = 117) Then 'the previous char is of this type
                                                        VowelIndex = Randomizer.Next(1, 4) 'from 1 to 3 
                                                        VowelIndex += 9
                                                        If VowelIndex > 9 Then
                                                            VowelIndex -= 5
                                                        End If
                                                        LetterChar = Vowels(VowelIndex)
                                                    End If
                                                End If
                                            Else 'all vowels are excluded
                                                AllowedChar = False
                                            End If
                                        Case Else 'the char is not a vowel
                                            'that means that the next letter must not be the same as the referred char
                                            If LetterChar = Prev Then
                                                ' Unlike the other cases, this replacement is not
                                                ' gated on VowelsExcluded. If every lowercase vowel
                                                ' is excluded, the check below rejects the
                                                ' replacement and the loop draws again.
                                                LetterChar = Vowels(Randomizer.Next(5, 10))
                                            End If
                                    End Select
                                End If
                            End If

                            'We need to be sure we can get the next char based on Excludes

                            If AllowedChar Then 'we can pass the char next check.
                                ' With a single allowed letter the lookup is skipped, because that
                                ' letter was taken from the non-excluded pool. The vowel and
                                ' repeat rules above also need more than one letter, so no
                                ' replacement arises.
                                If ExcludesCount > 0 AndAlso TotalLetters.Length > 1 Then
                                    If Array.BinarySearch(Excludes, LetterChar) < 0 Then 'the Excludes array does not have LetterChar
                                        'add the next char to storage array:
                                        RandomLetters(I) = LetterChar
                                        'set the char previous value to LetterChar:
                                        Prev = LetterChar
                                        I += 1
                                    End If
                                Else  'the excludes array is empty or there is only one allowed char
                                    ' With no exclusions, or with the single allowed letter, every
                                    ' draw is accepted.
                                    RandomLetters(I) = LetterChar
                                    Prev = LetterChar
                                    I += 1
                                End If
                            End If
                        End While
                    End If
                End If

                'Get the random digits array:
                If Not DigitsExcluded AndAlso DigitsCount > 0 Then 'some digits are needed and allowed

                    'First remove the excluded digits from the randomizable digits array:
                    ia = -1
                    ' TotalLetters is reused as the digit pool. ia restarts at -1, so the first
                    ' ReDim Preserve shrinks the array to one element, and the array ends up holding
                    ' exactly the allowed digits. DigitsExcluded being False guarantees there is at
                    ' least one.
                    For I = 0 To Digits.Length - 1 '10

                        If ExcludesCount > 0 Then 'the excludes array is typed:
                            If Array.BinarySearch(Excludes, Digits(I)) < 0 Then 'the Excludes array does not have the digit
                                ia += 1
                                ReDim Preserve TotalLetters(ia)
                                TotalLetters(ia) = Digits(I)
                            End If
                        Else 'the excludes array is empty:
                            ia += 1
                            ReDim Preserve TotalLetters(ia)
                            TotalLetters(ia) = Digits(I)
                        End If
                    Next

                    If TotalLetters.Length > 0 Then
                        'We init the storage array for the chars:
                        ReDim RandomDigits(DigitsCount - 1)

                        'Then we fill the storage array with the random chars:
                        For I = 0 To DigitsCount - 1

                            ' Digits are drawn independently; unlike letters and specials,
                            ' repeated digits are not avoided.
                            If TotalLetters.Length > 1 Then
                                'we need to randomize the digit in the array:
                                If TotalLetters.Length < 10 Then
                                    RndPos = Randomizer.Next(TotalLetters.Length)
                                    ib = Array.BinarySearch(Digits, TotalLetters(RndPos)) 'we get from the digits array the position of the chosen digit
                                Else
                                    ib = Randomizer.Next(10)
                                End If
                            Else
                                'we get the position of the only digit in the digits array
                                ib = Array.BinarySearch(Digits, TotalLetters(0))
                            End If

                            RandomDigits(I) = Digits(ib)
                        Next
                    End If
                End If

                'Get the random specials array:
                If Not SpecialsExcluded AndAlso SpecialsCount > 0 Then 'some specials are needed and allowed

                    'First remove the excluded specials from the randomizable specials array:
                    ia = -1
                    ' The specials pool reuses TotalLetters the same way; it ends with exactly the
                    ' allowed specials, at least one because SpecialsExcluded is False.
                    For I = 0 To Specials.Length - 1 '33
                        If ExcludesCount > 0 Then 'the excludes array is typed:
                            If Array.BinarySearch(Excludes, Specials(I)) < 0 Then 'the Excludes array does not have the special
                                ia += 1
                                ReDim Preserve TotalLetters(ia)
                                TotalLetters(ia) = Specials(I)
                            End If
                        Else 'the excludes array is empty:
                            ia += 1
                            ReDim Preserve TotalLetters(ia)
                            TotalLetters(ia) = Specials(I)
                        End If
                    Next

                    If TotalLetters.Length > 0 Then
                        'We init the storage array for the chars:
                        ReDim RandomSpecials(SpecialsCount - 1)

                        'Then we fill the storage array with the random chars:
                        I = 0
                        ' Prev restarts at 0, below the lowest special (32), so the first special
                        ' never counts as a repeat.
                        Prev = 0
                        Dim SpecialChar As Integer = 0

                        While I < SpecialsCount

                            'we need to randomize the special in the array:
                            If TotalLetters.Length > 1 Then
                                If TotalLetters.Length < 33 Then
                                    RndPos = Randomizer.Next(TotalLetters.Length)
                                    ib = Array.BinarySearch(Specials, TotalLetters(RndPos)) 'we get from the specials array the index of the chosen special
                                Else
                                    ib = Randomizer.Next(33)
                                End If
                            Else
                                ib = Array.BinarySearch(Specials, TotalLetters(0))
                            End If

                            SpecialChar = Specials(ib)

                            ' A repeat of the previous special gets one redraw. The second draw is
                            ' kept even if it repeats again, so the loop advances on every
                            ' iteration.
                            If SpecialChar = Prev AndAlso TotalLetters.Length > 1 Then 'The same char from reference can not be on the next position:
                                'we need to randomize the special in the array:
                                If TotalLetters.Length < 33 Then
                                    RndPos = Randomizer.Next(TotalLetters.Length)
                                    ib = Array.BinarySearch(Specials, TotalLetters(RndPos)) 'we get from the specials array the index of the chosen special
                                Else
                                    ib = Randomizer.Next(33)
                                End If
                                SpecialChar = Specials(ib)
                            End If

                            RandomSpecials(I) = SpecialChar
                            Prev = SpecialChar

                            I += 1
                        End While
                    End If
                End If

                'Now, we need to join the letters, digits and specials arrays:
                Dim sPassword As String = ""

                Dim J, K As Integer
                Dim StepA, StepB, StepC, StepD As Integer
                Dim IndexA, IndexB, IndexC, IndexD As Integer

                If .IncludeLetters Then
                    If .IncludeDigits Then
                        If .IncludeSpecials Then 'we include letters digits specials
                            'We get the total char count, which should be the same with length
                            Dim x As Integer
                            x = LettersCount + DigitsCount + SpecialsCount

                            If x > 0 Then 'this should always be true because we added the extra chars

                                ' Mixing needs Mix on, a positive MixLevel and at least two chars.
                                ' Otherwise the groups are concatenated in the order letters,
                                ' digits, specials.
                                If .Mix AndAlso .MixLevel > 0 AndAlso x > 1 Then

                                    'Reset the result array:
                                    ReDim Result(x - 1)

                                    'reset the counter for the Result array:
                                    ib = -1

                                    ' At least two groups must have characters to interleave; with
                                    ' only one, the Else branch concatenates.
                                    If (LettersCount > 0 AndAlso Not LettersExcluded AndAlso DigitsCount > 0 AndAlso Not DigitsExcluded) _
                                    OrElse (LettersCount > 0 AndAlso Not LettersExcluded AndAlso SpecialsCount > 0 AndAlso Not SpecialsExcluded) _
                                    OrElse (DigitsCount > 0 AndAlso Not DigitsExcluded AndAlso SpecialsCount > 0 AndAlso Not SpecialsExcluded) Then

                                        Dim LettersMixed As Integer
                                        If LettersCount > 0 AndAlso Not LettersExcluded Then
                                            ' MixLevel is the percentage of each group that joins
                                            ' the mixed section, at least 1 char per non-empty
                                            ' group. For example, 6 letters at MixLevel 50 give 3.
                                            ' The mixed letters are the last LettersMixed of
                                            ' RandomLetters, while the mixed digits and specials
                                            ' are the first DigitsMixed and SpecialsMixed of theirs.
                                            LettersMixed = CInt(LettersCount / 100 * .MixLevel)
                                            If LettersMixed = 0 Then LettersMixed = 1
                                        Else
                                            LettersMixed = 0
                                        End If

                                        Dim DigitsMixed As Integer
                                        If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                            DigitsMixed = CInt(DigitsCount / 100 * .MixLevel)
                                            If DigitsMixed = 0 Then DigitsMixed = 1
                                        Else
                                            DigitsMixed = 0
                                        End If

                                        Dim SpecialsMixed As Integer
                                        If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then
                                            SpecialsMixed = CInt(SpecialsCount / 100 * .MixLevel)
                                            If SpecialsMixed = 0 Then SpecialsMixed = 1
                                        Else
                                            SpecialsMixed = 0
                                        End If

                                        Dim Mixed() As Integer

                                        If LettersMixed > 0 AndAlso DigitsMixed > 0 Then 'we have both letters and digits mixable char

                                            ReDim Mixed(LettersMixed + DigitsMixed - 1)
                                            K = -1

                                            ' The smaller group gets step 1 and the larger emits
                                            ' larger \ smaller chars per round, with digits before
                                            ' letters. For example, LettersMixed 2 and DigitsMixed 4
                                            ' give D D L D D L. The remainder of the integer
                                            ' division comes out in the later rounds: LettersMixed 2
                                            ' and DigitsMixed 5 give D D L D D L D.
                                            If LettersMixed <= DigitsMixed Then
                                                StepA = 1
                                                StepB = DigitsMixed \ LettersMixed
                                            Else
                                                StepA = LettersMixed \ DigitsMixed
                                                StepB = 1
                                            End If

                                            ' IndexA starts one before the first mixed letter,
                                            ' LettersCount - LettersMixed, because it is incremented
                                            ' before each use.
                                            IndexA = LettersCount - LettersMixed - 1
                                            IndexB = -1

                                            ' LettersMixed + DigitsMixed rounds are always enough.
                                            ' Each round emits at least one char from every group
                                            ' not yet used up, so every mixable char is placed once
                                            ' and K ends at LettersMixed + DigitsMixed - 1. Rounds
                                            ' after both groups run out emit nothing.
                                            For I = 0 To (LettersMixed + DigitsMixed - 1)
                                                For J = 0 To StepB - 1
                                                    IndexB += 1
                                                    If IndexB < DigitsMixed Then
                                                        K += 1
                                                        Mixed(K) = RandomDigits(IndexB)
                                                    End If
                                                Next
                                                For J = 0 To StepA - 1
                                                    IndexA += 1
                                                    If IndexA < LettersCount Then
                                                        K += 1
                                                        Mixed(K) = RandomLetters(IndexA)
                                                    End If
                                                Next
                                            Next

                                            ' The letter-digit sequence is then interleaved with
                                            ' the specials by the same ratio rule, with specials
                                            ' first in each round. The result is copied back so
                                            ' Mixed holds all three mixed groups as one sequence.
                                            If SpecialsMixed > 0 Then

                                                If (LettersMixed + DigitsMixed) <= SpecialsMixed Then
                                                    StepC = 1
                                                    StepD = SpecialsMixed \ (LettersMixed + DigitsMixed)
                                                Else
                                                    StepC = (LettersMixed + DigitsMixed) \ SpecialsMixed
                                                    StepD = 1
                                                End If

                                                ' MixedBuffer is a separate buffer because Mixed is
                                                ' still being read while the combined sequence is
                                                ' written.
                                                Dim MixedBuffer(LettersMixed + DigitsMixed + SpecialsMixed - 1) As Integer
                                                K = -1

                                                IndexC = -1
                                                IndexD = -1

                                                For I = 0 To (LettersMixed + DigitsMixed + SpecialsMixed - 1)

                                                    For J = 0 To StepD - 1
                                                        IndexD += 1
                                                        If IndexD < SpecialsMixed Then
                                                            K += 1
                                                            MixedBuffer(K) = RandomSpecials(IndexD)
                                                        End If
                                                    Next

                                                    For J = 0 To StepC - 1
                                                        IndexC += 1
                                                        If IndexC < (LettersMixed + DigitsMixed) Then
                                                            K += 1
                                                            MixedBuffer(K) = Mixed(IndexC)
                                                        End If
                                                    Next
                                                Next

                                                ' ReDim without Preserve drops Mixed's old contents;
                                                ' the loop below copies MixedBuffer over every
                                                ' element.
                                                ReDim Mixed(LettersMixed + DigitsMixed + SpecialsMixed - 1)

                                                For I = 0 To (LettersMixed + DigitsMixed + SpecialsMixed - 1)
                                                    Mixed(I) = MixedBuffer(I)
                                                Next
                                            End If

                                        ElseIf LettersMixed > 0 AndAlso SpecialsMixed > 0 Then 'we don't have digits mixable char

                                            ' With no mixable digits, specials lead each round and
                                            ' letters follow, by the same ratio rule.
                                            ReDim Mixed(LettersMixed + SpecialsMixed - 1)
                                            K = -1

                                            If LettersMixed <= SpecialsMixed Then
                                                StepA = 1
                                                StepD = SpecialsMixed \ LettersMixed
                                            Else
                                                StepA = LettersMixed \ SpecialsMixed
                                                StepD = 1
                                            End If

                                            IndexA = LettersCount - LettersMixed - 1
                                            IndexD = -1

                                            For I = 0 To (LettersMixed + SpecialsMixed - 1)
                                                For J = 0 To StepD - 1
                                                    IndexD += 1
                                                    If IndexD < SpecialsMixed Then
                                                        K += 1
                                                        Mixed(K) = RandomSpecials(IndexD)
                                                    End If
                                                Next
                                                For J = 0 To StepA - 1
                                                    IndexA += 1
                                                    If IndexA < LettersCount Then
                                                        K += 1
                                                        Mixed(K) = RandomLetters(IndexA)
                                                    End If
                                                Next
                                            Next
                                        ElseIf DigitsMixed > 0 AndAlso SpecialsMixed > 0 Then 'we don't have letters mixable char

                                            ' With no mixable letters, specials lead each round
                                            ' and digits follow, by the same ratio rule.
                                            ReDim Mixed(DigitsMixed + SpecialsMixed - 1)
                                            K = -1

                                            If DigitsMixed <= SpecialsMixed Then
                                                StepB = 1
                                                StepD = SpecialsMixed \ DigitsMixed
                                            Else
                                                StepB = DigitsMixed \ SpecialsMixed
                                                StepD = 1
                                            End If

                                            IndexB = -1
                                            IndexD = -1

                                            For I = 0 To (DigitsMixed + SpecialsMixed - 1)
                                                For J = 0 To StepD - 1
                                                    IndexD += 1
                                                    If IndexD < SpecialsMixed Then
                                                        K += 1
                                                        Mixed(K) = RandomSpecials(IndexD)
                                                    End If
                                                Next
                                                For J = 0 To StepB - 1
                                                    IndexB += 1
                                                    If IndexB < DigitsMixed Then
                                                        K += 1
                                                        Mixed(K) = RandomDigits(IndexB)
                                                    End If
                                                Next
                                            Next
                                        End If

                                        'we fill the un-mixable letters array:
                                        K = -1

                                        ' The three-group Result is laid out in this order: the
                                        ' unmixed letters, then Mixed's first LettersMixed +
                                        ' DigitsMixed chars, then the unmixed digits from index
                                        ' DigitsMixed, then Mixed's last SpecialsMixed chars, then
                                        ' the unmixed specials from index SpecialsMixed. K runs
                                        ' through Mixed across those blocks, so Mixed is emitted
                                        ' once and in order. The total is LettersCount + DigitsCount
                                        ' + SpecialsCount, which is x.
                                        If LettersCount > 0 AndAlso (LettersCount - LettersMixed) > 0 Then
                                            For I = 0 To LettersCount - LettersMixed - 1
                                                ib += 1
                                                Result(ib) = RandomLetters(I)
                                            Next
                                        End If

                                        If LettersMixed > 0 Then
                                            For I = 0 To LettersMixed - 1
                                                K += 1
                                                ib += 1
                                                Result(ib) = Mixed(K)
                                            Next
                                        End If

                                        If DigitsMixed > 0 Then
                                            For I = 0 To DigitsMixed - 1
                                                K += 1
                                                ib += 1
                                                Result(ib) = Mixed(K)
                                            Next
                                        End If

                                        'we fill the un-mixable digits array:
                                        If DigitsCount > 0 AndAlso (DigitsCount - DigitsMixed) > 0 Then
                                            For I = DigitsMixed To DigitsCount - 1
                                                ib += 1
                                                Result(ib) = RandomDigits(I)
                                            Next
                                        End If

                                        'we fill the mixable specials array:
                                        If SpecialsMixed > 0 Then
                                            For I = 0 To SpecialsMixed - 1
                                                K += 1
                                                ib += 1
                                                Result(ib) = Mixed(K)
                                            Next
                                        End If

                                        'we fill the un-mixable specials array:
                                        If SpecialsCount > 0 AndAlso (SpecialsCount - SpecialsMixed) > 0 Then
                                            For I = SpecialsMixed To SpecialsCount - 1
                                                ib += 1
                                                Result(ib) = RandomSpecials(I)
                                            Next
                                        End If
                                    Else

                                        'we fill the Result array:
                                        If LettersCount > 0 AndAlso Not LettersExcluded Then
                                            For I = 0 To (LettersCount - 1)
                                                ib += 1
                                                Result(ib) = RandomLetters(I)
                                            Next
                                        End If

                                        If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                            For I = 0 To (DigitsCount - 1)
                                                ib += 1
                                                Result(ib) = RandomDigits(I)
                                            Next
                                        End If

                                        If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then
                                            For I = 0 To (SpecialsCount - 1)
                                                ib += 1
                                                Result(ib) = RandomSpecials(I)
                                            Next
                                        End If
                                    End If
                                Else
                                    'Reset the result array:
                                    ReDim Result(x - 1)

                                    'reset the counter for the Result array:
                                    ib = -1

                                    'we fill the Result array:
                                    If LettersCount > 0 AndAlso Not LettersExcluded Then
                                        For I = 0 To (LettersCount - 1)
                                            ib += 1
                                            Result(ib) = RandomLetters(I)
                                        Next
                                    End If

                                    If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                        For I = 0 To (DigitsCount - 1)
                                            ib += 1
                                            Result(ib) = RandomDigits(I)
                                        Next
                                    End If

                                    If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then
                                        For I = 0 To (SpecialsCount - 1)
                                            ib += 1
                                            Result(ib) = RandomSpecials(I)
                                        Next
                                    End If
                                End If
                            End If
                        Else 'we do not include specials

                            'We get the total letters and digits chars count, which should be the same with length minus specials count
                            Dim x As Integer = LettersCount + DigitsCount

                            If x > 0 Then 'this should always be true because we added the extra chars

                                ' The gate is the same as for three groups: Mix on, a positive
                                ' MixLevel and at least two chars.
                                If .Mix AndAlso .MixLevel > 0 AndAlso x > 1 Then

                                    'Reset the result array:
                                    ReDim Result(x - 1)

                                    'reset the counter for the Result array:
                                    ib = -1

                                    If (LettersCount > 0 AndAlso Not LettersExcluded AndAlso DigitsCount > 0 AndAlso Not DigitsExcluded) Then

                                        ' Here 6 letters and 4 digits at MixLevel 50 give
                                        ' LettersMixed 3 and DigitsMixed 2, both steps 1. Result
                                        ' becomes L0 L1 L2 D0 L3 D1 L4 L5 D2 D3: the fixed letters,
                                        ' the interleaved section (letters only once the mixed
                                        ' digits run out), then the remaining digits.
                                        Dim LettersMixed As Integer = CInt(LettersCount / 100 * .MixLevel)
                                        If LettersMixed = 0 Then LettersMixed = 1

                                        Dim DigitsMixed As Integer = CInt(DigitsCount / 100 * .MixLevel)
                                        If DigitsMixed = 0 Then DigitsMixed = 1

                                        If (LettersCount - LettersMixed) > 0 Then
                                            For I = 0 To LettersCount - LettersMixed - 1
                                                ib += 1
                                                Result(ib) = RandomLetters(I)
                                            Next
                                        End If

                                        ' This is the same ratio rule as in the three-group mix,
                                        ' with digits emitted first in each round.
                                        If LettersMixed <= DigitsMixed Then
                                            StepA = 1
                                            StepB = DigitsMixed \ LettersMixed
                                        Else
                                            StepA = LettersMixed \ DigitsMixed
                                            StepB = 1
                                        End If

                                        IndexA = LettersCount - LettersMixed - 1
                                        IndexB = -1

                                        For I = 0 To (LettersMixed + DigitsMixed - 1)
                                            For J = 0 To StepB - 1
                                                IndexB += 1
                                                If IndexB < DigitsMixed Then
                                                    ib += 1
                                                    Result(ib) = RandomDigits(IndexB)
                                                End If
                                            Next
                                            For J = 0 To StepA - 1
                                                IndexA += 1
                                                If IndexA < LettersCount Then
                                                    ib += 1
                                                    Result(ib) = RandomLetters(IndexA)
                                                End If
                                            Next
                                        Next

                                        ' The digits not taken into the mix, from index DigitsMixed
                                        ' on, close the password.
                                        If DigitsCount - DigitsMixed > 0 Then
                                            For I = DigitsMixed To DigitsCount - 1
                                                ib += 1
                                                Result(ib) = RandomDigits(I)
                                            Next
                                        End If

                                    Else 'we do not add the mix chars

                                        'we fill the Result array:
                                        If LettersCount > 0 AndAlso Not LettersExcluded Then
                                            For I = 0 To (LettersCount - 1)
                                                ib += 1
                                                Result(ib) = RandomLetters(I)
                                            Next
                                        End If

                                        If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                            For I = 0 To (DigitsCount - 1)
                                                ib += 1
                                                Result(ib) = RandomDigits(I)
                                            Next
                                        End If
                                    End If
                                Else
                                    'Reset the result array:
                                    ReDim Result(x - 1)

                                    'reset the counter for the Result array:
                                    ib = -1

                                    'we fill the Result array:
                                    If LettersCount > 0 AndAlso Not LettersExcluded Then
                                        For I = 0 To (LettersCount - 1)
                                            ib += 1
                                            Result(ib) = RandomLetters(I)
                                        Next
                                    End If

                                    If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                        For I = 0 To (DigitsCount - 1)
                                            ib += 1
                                            Result(ib) = RandomDigits(I)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Else 'we do not include digits
                        If .IncludeSpecials Then 'we include letters specials
                            'We get the total letters and specials chars count, which should be the same with length minus digits count
                            Dim x As Integer
                            x = LettersCount + SpecialsCount

                            If x > 0 Then 'this should always be true because we added the extra chars

                                If .Mix AndAlso .MixLevel > 0 AndAlso x > 1 Then

                                    'Reset the result array:
                                    ReDim Result(x - 1)

                                    'reset the counter for the Result array:
                                    ib = -1

                                    If (LettersCount > 0 AndAlso Not LettersExcluded AndAlso SpecialsCount > 0 AndAlso Not SpecialsExcluded) Then

                                        ' Letters and specials follow the same layout as letters
                                        ' and digits: fixed letters, the interleaved section with
                                        ' specials first in each round, then the specials from
                                        ' index SpecialsMixed.
                                        Dim LettersMixed As Integer = CInt(LettersCount / 100 * .MixLevel)
                                        If LettersMixed = 0 Then LettersMixed = 1

                                        Dim SpecialsMixed As Integer = CInt(SpecialsCount / 100 * .MixLevel)
                                        If SpecialsMixed = 0 Then SpecialsMixed = 1

                                        If (LettersCount - LettersMixed) > 0 Then
                                            For I = 0 To LettersCount - LettersMixed - 1
                                                ib += 1
                                                Result(ib) = RandomLetters(I)
                                            Next
                                        End If

                                        If LettersMixed <= SpecialsMixed Then
                                            StepA = 1
                                            StepB = SpecialsMixed \ LettersMixed
                                        Else
                                            StepA = LettersMixed \ SpecialsMixed
                                            StepB = 1
                                        End If

                                        IndexA = LettersCount - LettersMixed - 1
                                        IndexB = -1

                                        For I = 0 To (LettersMixed + SpecialsMixed - 1)
                                            For J = 0 To StepB - 1
                                                IndexB += 1
                                                If IndexB < SpecialsMixed Then
                                                    ib += 1
                                                    Result(ib) = RandomSpecials(IndexB)
                                                End If
                                            Next
                                            For J = 0 To StepA - 1
                                                IndexA += 1
                                                If IndexA < LettersCount Then
                                                    ib += 1
                                                    Result(ib) = RandomLetters(IndexA)
                                                End If
                                            Next
                                        Next

                                        If SpecialsCount - SpecialsMixed > 0 Then
                                            For I = SpecialsMixed To SpecialsCount - 1
                                                ib += 1
                                                Result(ib) = RandomSpecials(I)
                                            Next
                                        End If

                                    Else 'we do not add the mix chars

                                        'we fill the Result array:
                                        If LettersCount > 0 AndAlso Not LettersExcluded Then
                                            For I = 0 To (LettersCount - 1)
                                                ib += 1
                                                Result(ib) = RandomLetters(I)
                                            Next
                                        End If

                                        If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then
                                            For I = 0 To (SpecialsCount - 1)
                                                ib += 1
                                                Result(ib) = RandomSpecials(I)
                                            Next
                                        End If
                                    End If
                                Else
                                    'Reset the result array:
                                    ReDim Result(x - 1)

                                    'reset the counter for the Result array:
                                    ib = -1

                                    'we fill the Result array:
                                    If LettersCount > 0 AndAlso Not LettersExcluded Then
                                        For I = 0 To (LettersCount - 1)
                                            ib += 1
                                            Result(ib) = RandomLetters(I)
                                        Next
                                    End If

                                    If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then

                                        For I = 0 To (SpecialsCount - 1)
                                            ib += 1
                                            Result(ib) = RandomSpecials(I)
                                        Next
                                    End If
                                End If
                            End If
                        Else 'we do not include specials; we don't include digits nor specials;
                            'We get the total letters chars count, which should be the same with length minus digits count and specials count
                            Dim x As Integer = LettersCount

                            ' In the letters-only case, Result is rebuilt only when RandomLetters
                            ' was filled; otherwise it is Nothing, which gives "".
                            If x > 0 AndAlso Not RandomLetters Is Nothing AndAlso Not LettersExcluded Then 'we add the letters chars:

                                'Reset the result array:
                                ReDim Result(x - 1)
                                'reset the counter for the Result array:
                                ib = -1

                                'we fill the Result array:
                                For I = 0 To (LettersCount - 1)
                                    ib += 1
                                    Result(ib) = RandomLetters(I)
                                Next

                            Else
                                Result = Nothing
                            End If
                        End If
                    End If
                ElseIf .IncludeDigits Then 'we do not include letters; we include digits
                    If .IncludeSpecials Then 'we include digits specials
                        'We get the total digits and specials chars count, which should be the same with length
                        Dim x As Integer
                        x = DigitsCount + SpecialsCount

                        If x > 0 Then 'this should always be true because we added the extra chars

                            If .Mix AndAlso .MixLevel > 0 AndAlso x > 1 Then

                                'Reset the result array:
                                ReDim Result(x - 1)

                                'reset the counter for the Result array:
                                ib = -1

                                If (DigitsCount > 0 AndAlso Not DigitsExcluded AndAlso SpecialsCount > 0 AndAlso Not SpecialsExcluded) Then

                                    ' With no letters, digits take the letters' role: the first
                                    ' DigitsCount - DigitsMixed digits stay fixed, the last
                                    ' DigitsMixed are interleaved with the first SpecialsMixed
                                    ' specials, and the rest of the specials follow.
                                    Dim DigitsMixed As Integer = CInt(DigitsCount / 100 * .MixLevel)
                                    If DigitsMixed = 0 Then DigitsMixed = 1

                                    Dim SpecialsMixed As Integer = CInt(SpecialsCount / 100 * .MixLevel)
                                    If SpecialsMixed = 0 Then SpecialsMixed = 1

                                    If (DigitsCount - DigitsMixed) > 0 Then
                                        For I = 0 To DigitsCount - DigitsMixed - 1
                                            ib += 1
                                            Result(ib) = RandomDigits(I)
                                        Next
                                    End If

                                    If DigitsMixed <= SpecialsMixed Then
                                        StepA = 1
                                        StepB = SpecialsMixed \ DigitsMixed
                                    Else
                                        StepA = DigitsMixed \ SpecialsMixed
                                        StepB = 1
                                    End If

                                    IndexA = DigitsCount - DigitsMixed - 1
                                    IndexB = -1

                                    For I = 0 To (DigitsMixed + SpecialsMixed - 1)
                                        For J = 0 To StepB - 1
                                            IndexB += 1
                                            If IndexB < SpecialsMixed Then
                                                ib += 1
                                                Result(ib) = RandomSpecials(IndexB)
                                            End If
                                        Next
                                        For J = 0 To StepA - 1
                                            IndexA += 1
                                            If IndexA < DigitsCount Then
                                                ib += 1
                                                Result(ib) = RandomDigits(IndexA)
                                            End If
                                        Next
                                    Next

                                    If SpecialsCount - SpecialsMixed > 0 Then
                                        For I = SpecialsMixed To SpecialsCount - 1
                                            ib += 1
                                            Result(ib) = RandomSpecials(I)
                                        Next
                                    End If

                                Else 'we do not add the mix chars

                                    'we fill the Result array:
                                    If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                        For I = 0 To (DigitsCount - 1)
                                            ib += 1
                                            Result(ib) = RandomDigits(I)
                                        Next
                                    End If

                                    If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then
                                        For I = 0 To (SpecialsCount - 1)
                                            ib += 1
                                            Result(ib) = RandomSpecials(I)
                                        Next
                                    End If
                                End If
                            Else
                                'Reset the result array:
                                ReDim Result(x - 1)
                                'reset the counter for the Result array:
                                ib = -1

                                'we fill the Result array:
                                If DigitsCount > 0 AndAlso Not DigitsExcluded Then
                                    For I = 0 To (DigitsCount - 1)
                                        ib += 1
                                        Result(ib) = RandomDigits(I)
                                    Next
                                End If

                                If SpecialsCount > 0 AndAlso Not SpecialsExcluded Then
                                    For I = 0 To (SpecialsCount - 1)
                                        ib += 1
                                        Result(ib) = RandomSpecials(I)
                                    Next
                                End If
                            End If
                        End If
                    Else 'we do not include specials; we include digits, we don't include specials;
                        'We get the total digits chars count, which should be the same with length
                        Dim x As Integer = DigitsCount

                        ' In the digits-only case, Result is rebuilt only when RandomDigits was
                        ' filled; otherwise it is Nothing, which gives "".
                        If x > 0 AndAlso Not RandomDigits Is Nothing AndAlso Not DigitsExcluded Then 'we add the digits chars:

                            'Reset the result array:
                            ReDim Result(x - 1)
                            'reset the counter for the Result array:
                            ib = -1

                            'we fill the Result array:
                            For I = 0 To (DigitsCount - 1)
                                ib += 1
                                Result(ib) = RandomDigits(I)
                            Next

                        Else
                            Result = Nothing
                        End If
                    End If
                ElseIf .IncludeSpecials Then 'we don't include letters; we don't include digits; we include specials
                    'We get the total specials chars count, which should be the same with length
                    Dim x As Integer = SpecialsCount

                    ' In the specials-only case, Result is rebuilt only when RandomSpecials was
                    ' filled; otherwise it is Nothing, which gives "".
                    If x > 0 AndAlso Not RandomSpecials Is Nothing AndAlso Not SpecialsExcluded Then 'we add the specials chars:

                        'Reset the result array:
                        ReDim Result(x - 1)

                        'reset the counter for the Result array:
                        ib = -1

                        'we fill the Result array:
                        For I = 0 To (SpecialsCount - 1)
                            ib += 1
                            Result(ib) = RandomSpecials(I)
                        Next

                    Else
                        Result = Nothing
                    End If
                Else 'no char types are included, so the password should be an empty string.
                    ' Nothing makes the join below skip, so the password is "".
                    Result = Nothing
                End If

                'We form the word:
                If Not Result Is Nothing Then
                    For I = 0 To Result.Length - 1
                        ' Each code is turned back into its character with Chr and appended in
                        ' Result order.
                        sPassword &= Chr(Result(I))
                    Next
                End If

                'all done, we return the result:
                Generate = sPassword
            End With

        Catch ex As Exception
            ' The exception is discarded, and callers only see an empty string.
            Generate = String.Empty
        End Try

    End Function
#End Region

End Module
