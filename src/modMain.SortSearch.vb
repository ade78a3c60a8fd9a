' Sorts and searches arrays of password entries by name, and filters strings by character code.
' QuickSortPasswordList orders a slice of the array by trimmed EntryName, and
' BinSearchPasswordList depends on that order, so it can only be used on a sorted list. Both
' compare names right-aligned by left-padding the shorter trimmed name with spaces. TextOnly and
' DigitsOnly each rebuild a string, keeping only characters whose Asc code lies in a fixed range.
Option Strict On
Option Explicit On

Imports System.Text

Partial Module modMain

    Friend Structure TimeZoneStruct
        Dim sTimeZoneDesc As String
        Dim iGMToffset As Integer
        Dim bDaylightAvailable As Boolean
        Dim DaylightTime As DateTime
        Dim StandardTime As DateTime
    End Structure

    ''' <summary>
    ''' In-place quicksort of PasswordList(iFirst..iLast) by trimmed EntryName, compared
    ''' case-insensitively. It partitions around the name at the middle index (iFirst 0 and iLast 4
    ''' use index 2), then recurses into both sides. Any exception ends the current call silently.
    ''' </summary>
    Public Sub QuickSortPasswordList(ByRef PasswordList() As clsPasswordElement, ByVal iFirst As Integer, ByVal iLast As Integer)
        Try
            Dim sCompare As String
            Dim tmpLoop As String, tmpCompare As String
            Dim iLenLoop As Integer, iLenCompare As Integer
            Dim tmpElement As clsPasswordElement
            Dim tmpLast As Integer, tmpFirst As Integer
            tmpFirst = iFirst
            tmpLast = iLast
            ' The pivot is held as a string rather than an index, so swaps that move the pivot
            ' entry do not change the value being compared against.
            sCompare = Trim(PasswordList((iFirst + iLast) \ 2).EntryName)
            Do
                tmpLoop = Trim(PasswordList(tmpFirst).EntryName)
                tmpCompare = sCompare
                iLenLoop = tmpLoop.Length
                iLenCompare = tmpCompare.Length
                ' Pads the shorter side so both strings have equal length; for example, "B"
                ' against pivot "AA" compares " B" with "AA".
                If iLenLoop < iLenCompare Then
                    tmpLoop = Space(iLenCompare - iLenLoop) & tmpLoop
                ElseIf iLenLoop > iLenCompare Then
                    tmpCompare = Space(iLenLoop - iLenCompare) & tmpCompare
                End If
                String.Intern(tmpLoop)
                String.Intern(tmpCompare)
                ' Moves right past entries that sort before the pivot; an entry equal to the pivot
                ' stops this scan.
                Do While String.Compare(tmpLoop, tmpCompare, True) < 0
                    tmpFirst += 1
                    tmpLoop = Trim(PasswordList(tmpFirst).EntryName)
                    tmpCompare = sCompare
                    iLenLoop = tmpLoop.Length
                    iLenCompare = tmpCompare.Length
                    If iLenLoop < iLenCompare Then
                        tmpLoop = Space(iLenCompare - iLenLoop) & tmpLoop
                    ElseIf iLenLoop > iLenCompare Then
                        tmpCompare = Space(iLenLoop - iLenCompare) & tmpCompare
                    End If
                    String.Intern(tmpLoop)
                    String.Intern(tmpCompare)
                Loop
                tmpLoop = Trim(PasswordList(tmpLast).EntryName)
                tmpCompare = sCompare
                iLenLoop = tmpLoop.Length
                iLenCompare = tmpCompare.Length
                If iLenLoop < iLenCompare Then
                    tmpLoop = Space(iLenCompare - iLenLoop) & tmpLoop
                ElseIf iLenLoop > iLenCompare Then
                    tmpCompare = Space(iLenLoop - iLenCompare) & tmpCompare
                End If
                String.Intern(tmpLoop)
                String.Intern(tmpCompare)
                ' Moves left past entries that sort after the pivot; an entry equal to the pivot
                ' stops this scan too.
                Do While String.Compare(tmpLoop, tmpCompare, True) > 0
                    tmpLast -= 1
                    tmpLoop = Trim(PasswordList(tmpLast).EntryName)
                    tmpCompare = sCompare
                    iLenLoop = tmpLoop.Length
                    iLenCompare = tmpCompare.Length
                    If iLenLoop < iLenCompare Then
                        tmpLoop = Space(iLenCompare - iLenLoop) & tmpLoop
                    ElseIf iLenLoop > iLenCompare Then
                        tmpCompare = Space(iLenLoop - iLenCompare) & tmpCompare
                    End If
                    String.Intern(tmpLoop)
                    String.Intern(tmpCompare)
                Loop
                ' While the cursors have not crossed, the two out-of-place entries are exchanged
                ' through tmpElement and both cursors step inward. Equal entries are also swapped,
                ' which keeps the scans moving past duplicates.
                If tmpFirst <= tmpLast Then
                    CopyPwdEntry(tmpElement, PasswordList(tmpFirst))
                    CopyPwdEntry(PasswordList(tmpFirst), PasswordList(tmpLast))
                    CopyPwdEntry(PasswordList(tmpLast), tmpElement)
                    tmpFirst += 1
                    tmpLast -= 1
                End If
            Loop While tmpFirst <= tmpLast
            ' Once the cursors cross, iFirst..tmpLast holds names sorting no later than the pivot
            ' and tmpFirst..iLast names sorting no earlier, so each side is sorted separately.
            If iFirst < tmpLast Then QuickSortPasswordList(PasswordList, iFirst, tmpLast)
            If tmpFirst < iLast Then QuickSortPasswordList(PasswordList, tmpFirst, iLast)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recursive binary search over iLow..iHigh, which must already be in the order
    ''' QuickSortPasswordList gives these names. iPosition receives the matching index, or -1 when the
    ''' range empties or an exception occurs. With duplicate names any one of the matches may be
    ''' returned.
    ''' </summary>
    Public Sub BinSearchPasswordList(ByRef PasswordList() As clsPasswordElement, ByVal sKey As String, ByVal iLow As Integer, ByVal iHigh As Integer, ByRef iPosition As Integer, ByVal bIgnoreCase As Boolean)
        Dim iMid As Integer
        Try
            If Not sKey Is Nothing AndAlso String.IsInterned(sKey) Is Nothing Then String.Intern(sKey)
            If iLow <= iHigh Then
                ' For example, iLow 0 and iHigh 9 give iMid 4, and a key sorting before entry 4
                ' narrows the search to 0..3.
                iMid = (iLow + iHigh) \ 2
                If Not PasswordList(iMid).EntryName Is Nothing AndAlso String.IsInterned(PasswordList(iMid).EntryName) Is Nothing Then
                    String.Intern(PasswordList(iMid).EntryName)
                End If
                ' As in QuickSortPasswordList, the shorter trimmed name is left-padded with spaces,
                ' so names compare right-aligned.
                Dim sMidName As String = Trim(PasswordList(iMid).EntryName)
                Dim sPadKey As String = Trim(sKey)
                If sPadKey.Length < sMidName.Length Then
                    sPadKey = Space(sMidName.Length - sPadKey.Length) & sPadKey
                Else
                    ' When the lengths are equal this pads by zero spaces, so neither string
                    ' changes.
                    sMidName = Space(sPadKey.Length - sMidName.Length) & sMidName
                End If

                ' With bIgnoreCase False the comparison is case-sensitive.
                If bIgnoreCase = True Then
                    ' A match ends the recursion. iPosition is ByRef, so the value set by the
                    ' deepest call is the one the original caller sees.
                    If String.Compare(sPadKey, sMidName, True) = 0 Then
                        iPosition = iMid
                    ElseIf String.Compare(sPadKey, sMidName, True) < 0 Then
                        BinSearchPasswordList(PasswordList, sKey, iLow, iMid - 1, iPosition, bIgnoreCase)
                    Else
                        BinSearchPasswordList(PasswordList, sKey, iMid + 1, iHigh, iPosition, bIgnoreCase)
                    End If
                Else
                    If String.Compare(sPadKey, sMidName, False) = 0 Then
                        iPosition = iMid
                    ElseIf String.Compare(sPadKey, sMidName, False) < 0 Then
                        BinSearchPasswordList(PasswordList, sKey, iLow, iMid - 1, iPosition, bIgnoreCase)
                    Else
                        BinSearchPasswordList(PasswordList, sKey, iMid + 1, iHigh, iPosition, bIgnoreCase)
                    End If
                End If
            Else
                ' The range is empty once iLow passes iHigh. The outer calls do nothing after
                ' their recursive call returns, so this -1 is kept.
                iPosition = -1
            End If
        Catch ex As Exception
            iPosition = -1
        End Try
    End Sub

    ' strips out all but visible characters
    Friend Function TextOnly(ByVal sInStr As String) As String
        Dim sCurrSource As String
        Dim sb As StringBuilder = New StringBuilder
        Dim iChar As Integer, i As Integer

        Try
            ' The VB = operator treats Nothing as equal to String.Empty, so a Nothing input also
            ' returns an empty string.
            If sInStr = String.Empty Then
                Return String.Empty
            Else
                For i = 0 To sInStr.Length - 1
                    sCurrSource = sInStr.Substring(i, 1)
                    iChar = Asc(sCurrSource)
                    ' Codes 32 to 126 run from space to tilde. Tabs, line breaks and other control
                    ' characters are dropped, so "a" & vbTab & "b" becomes "ab".
                    If iChar >= 32 AndAlso iChar <= 126 Then sb.Append(sCurrSource)
                Next i
                Return sb.ToString
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ' strips out all but digits
    Friend Function DigitsOnly(ByVal sInStr As String) As String
        Dim sCurrSource As String
        Dim sb As StringBuilder = New StringBuilder
        Dim iChar As Integer, i As Integer

        Try
            If sInStr = String.Empty Then
                Return String.Empty
            Else
                For i = 0 To sInStr.Length - 1
                    sCurrSource = sInStr.Substring(i, 1)
                    iChar = Asc(sCurrSource)
                    ' Codes 48 to 57 are "0" to "9", so "A1-b2" returns "12".
                    If iChar >= 48 AndAlso iChar <= 57 Then sb.Append(sCurrSource)
                Next i
                Return sb.ToString
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Module
