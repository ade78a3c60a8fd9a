Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.IO

Partial Module modMain

	'*LocalDaylightOn - determines if daylight savings time is on in the users zone, and if it is
    '                   currently in effect. NOTE: This will NOT work in countries or regions
    '                   where Microsoft Windows/(Microsoft Visual Basic 6.0) does not support
    '                   daylight savings time rules. For example, this code does not take into
    '                   account the fact that Mexico does not observe daylight savings time in
    '                   all of their regions.
    '*Arguments:
    '     |--ZoneDateTime, Required, Date
    '          Represents the date and time of the user's time zone, which is adjusted for
    '           daylight savings time before using this function. It is important to note
    '           that this date and time value is the user's local time, but with the added
    '           or subtracted hour of daylight savings for their zone. So, this function
    '           does NOT convert or adjust for UTC time, or time zones, since the user's
    '           daylight value is timezone sensitive.
    '     |--iGMToffset, Required, Integer
    '          Represents the number of hours offset from Greenwich Mean Time(GMT) of the
    '           users time zone. Users time zone offset from GMT can be obtained from
    '           property GMTOffsetMinutes from this class. NOTE: This function does not
    '           handle daylight savings time transistion dates or times that are minutes
    '           specific; for example, China using 30 minutes as its GMT offset value.
    '*Assumptions:
    '     |--The daylight savings rules must be in effect for the users Windows operating
    '          system for this function to return accurate results.
    '     |--The only GMT offsets that can be used with this function are the whole hour
    '          values only. For example, -5, -4, 0, 8, 11, 12, -8; but not like 5.5, 3.5,
    '          9.5 or 4.5 these values are not allowed. Also note that GMT offsets are
    '          from -12 hours to +12 hours.
    '*Returns: True if daylight savings time is in effect, False if not in effect/not adopted in zone
    Friend Function LocalDaylightOn(ByVal ZoneDateTime As Date, ByVal iGMToffset As Integer) As Boolean
        ' Twenty-five slots, 0 to 24, one per whole-hour offset from -12 to +12. A zone is looked
        ' up at index iGMToffset + 12, so -12 maps to 0, 0 to 12 and +12 to 24.
        Dim structTZ(24) As TimeZoneStruct
        Dim iDayOfMonth As Integer
        Dim iDayMonth As Integer
        Dim iDTDayOfMonth As Integer
        Dim iDTmonth As Integer
        Dim iSTDayOfMonth As Integer
        Dim iSTmonth As Integer

        '-- Initialize the array of time zone data for the upcoming select case statement.
        '-- These values are taken directly from the Windows Registry. We can only assume
        '-- (provided Microsoft didn't change the registry), this is the same information located
        '-- in the Date/Time Properties desktop icon time zone tab. So, if you were to be anal
        '-- about verifying and verfiying the data (not my design in this example), you could 
        '-- access this information directly from the users registry 'in real time' and use that
        '-- instead of using a static configured array in this function.
        '-- The best method to determine if data is read/saved from a static array or read from
        '-- the users registry 'real time' depends on your issues. Older versions of PC applications 
        '-- that you may not want to re-compile may want to store or get data from the users
        '-- registry or some other type equivelent so they don't need to be re-compiled. Just
        '-- using an static/embedded array in your applications eliminates this issues by not
        '-- requiring you to compile your application overtime when you want to make change or
        '-- corrections. But the down side is you need to maintain the array thru versing issues.
        Try
            ' Each slot must hold the zone whose offset equals its index minus 12. Reordering,
            ' inserting or removing rows shifts every lookup onto the wrong zone's rules.
            With structTZ(0)
                ' Zones with bDaylightAvailable False return False before their dates are read, so
                ' their placeholder dates never reach the month and day tests.
                .iGMToffset = -12
                .sTimeZoneDesc = "(GMT-12:00) International Date Line West"
                .bDaylightAvailable = False
                .DaylightTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(1)
                .iGMToffset = -11
                .sTimeZoneDesc = "(GMT-11:00) Midway Island, Samoa"
                .bDaylightAvailable = False
                .DaylightTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(2)
                .iGMToffset = -10
                .sTimeZoneDesc = "(GMT-10:00) Hawaii"
                .bDaylightAvailable = False
                .DaylightTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(3)
                .iGMToffset = -9
                .sTimeZoneDesc = "(GMT-09:00) Alaska"
                .bDaylightAvailable = True
                ' The year comes from Now rather than from ZoneDateTime. This does not change the
                ' result, because only the month and day of these dates are compared later; the
                ' year and the time of day are ignored.
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(4)
                .iGMToffset = -8
                .sTimeZoneDesc = "(GMT-08:00) Pacific Time (US and Canada)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(5)
                .iGMToffset = -7
                .sTimeZoneDesc = "(GMT-07:00) Mountain Time (US and Canada)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(6)
                .iGMToffset = -6
                .sTimeZoneDesc = "(GMT-06:00) Central Time (US and Canada)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(7)
                .iGMToffset = -5
                .sTimeZoneDesc = "(GMT-05:00) Eastern Time (US and Canada)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(8)
                .iGMToffset = -4
                .sTimeZoneDesc = "(GMT-04:00) Atlantic Time (Canada)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With

            With structTZ(9)
                .iGMToffset = -3
                .sTimeZoneDesc = "(GMT-03:00) Greenland"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Apr 6, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(10)
                .iGMToffset = -2
                .sTimeZoneDesc = "(GMT-02:00) Mid-Atlantic"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Sep 28, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(11)
                .iGMToffset = -1
                .sTimeZoneDesc = "(GMT-01:00) Azores"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(12)
                .iGMToffset = 0
                .sTimeZoneDesc = "(GMT) Greenwich Mean Time: London"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(13)
                .iGMToffset = 1
                .sTimeZoneDesc = "(GMT+01:00) Amsterdam, Berlin, Vienna"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 31, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 27, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(14)
                .iGMToffset = 2
                .sTimeZoneDesc = "(GMT+02:00) Athens, Istanbul, Minsk"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 31, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 27, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(15)
                .iGMToffset = 3
                .sTimeZoneDesc = "(GMT+03:00) Moscow, St. Petersburg"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 27, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(16)
                .iGMToffset = 4
                .sTimeZoneDesc = "(GMT+04:00) Baku, Tbilisi (Caucasus)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(17)
                .iGMToffset = 5
                .sTimeZoneDesc = "(GMT+05:00) Ekaterinburg"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(18)
                .iGMToffset = 6
                .sTimeZoneDesc = "(GMT+06:00) Almaty (North Central Asia)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(19)
                .iGMToffset = 7
                .sTimeZoneDesc = "(GMT+07:00) Krasnoyarsk (North Asia)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(20)
                .iGMToffset = 8
                .sTimeZoneDesc = "(GMT+08:00) Irkutsk (North Asia East)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(21)
                .iGMToffset = 9
                .sTimeZoneDesc = "(GMT+09:00) Adelaide (Central Australia)"
                .bDaylightAvailable = True
                ' Here the start date falls later in the year than the end date. That makes
                ' iDTmonth greater than iSTmonth and sends these zones to the branch whose
                ' daylight period wraps over the new year.
                .DaylightTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(22)
                .iGMToffset = 10
                .sTimeZoneDesc = "(GMT+10:00) Sydney (Australia Eastern)"
                .bDaylightAvailable = True
                .DaylightTime = CDate(Format("Oct 26, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Mar 30, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With

            With structTZ(23)
                .iGMToffset = 11
                .sTimeZoneDesc = "(GMT+11:00) Magadan, Solomon Is."
                .bDaylightAvailable = False
                .DaylightTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Jan 1, 1900 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With
            With structTZ(24)
                .iGMToffset = 12
                .sTimeZoneDesc = "(GMT+12:00) Wellington (New Zealand)"
                .bDaylightAvailable = True
                ' For this zone the start month (10) is after the end month (3), so it also takes
                ' the wrapping branch below.
                .DaylightTime = CDate(Format("Oct 5, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
                .StandardTime = CDate(Format("Mar 16, " & CStr(Year(Now)) & " 00:00:00", "MMM DD, YYYY HH:MM:SS"))
            End With

            '-- Determine if timezone passed supports daylight savings time data(yes/no)
            If structTZ(iGMToffset + 12).bDaylightAvailable = False Then
                '-- Time zone passed does not support daylight savings time, so
                '-- function processing is done.
                LocalDaylightOn = False
                ' Offsets -12, -11, -10 and +11 leave here. An offset outside -12 to +12 never
                ' gets this far: the index falls outside the array, the exception is caught below
                ' and the function returns False.
                Exit Function
            End If

            '-- Daylight savings time is defined in the Windows/Visual Basic world as a 
            '-- numberic represartion of the day within the month and not a calendar date.
            '-- For example, Daylight Savings time in the United States starts on APR 6,
            '-- 2002 00:00:00 AM. However, this is what the numberic system represents this
            '-- date/time value as, either a month week/day/time or month/day number/time.
            '-- In this case, the month of APR and the first Sunday of the second week of
            '-- the month or in more equivelent terms, it is the 6th day of the month on 
            '-- a SUNDAY. So, to determine if daylight savings time is in effect when the
            '-- system time reports or returns the current date/time to our function, we
            '-- need to provide the information in the format Microsoft expects to use to
            '-- interrogate the Windows Registry for the information. That format being the
            '-- month/number of day of the month/time(e.g, 4/6/2002 00:00:00.00 AM). It
            '-- sucks that Windows/Visual Basic expects it this way, since this is NOT what
            '-- we see when we setup DST in the Date/Time properties dialog. But, at least
            '-- we can adjust or correct for it in our program. We just need to determine
            '-- what the numberic value for the nth day of the month is. NOTE that Windows
            '-- has different bias rules depending on the OS type. For example, WIN95 counts
            '-- the week from today/last ... until the next month. WIN98/WINNT works like 
            '-- normal people count i.e., sunday is the end of one week or the beginning of
            '-- another and a new month change starts the first week of that month) how the week
            '-- starts/ends will make a significant difference on how you count the days
            '-- within the month for DST. So, since the Registry only supports a NUMBER, the
            '-- 'anal retentive', puritical approach would be to use different application verision
            '-- numbers to account for that, that is, a version number for each OS so you can use
            '-- the appropriate day count or number in the Windows Registry. So, this is way Windows
            '-- expected us to take the data supplied by the Date/Time dialog to the end user (e.g.,
            '-- 'first sunday of week 5 on the month'), and manually convert it to a date we are
            '-- familiar with (e.g., '4/6/2002') then use the numberic verion of that supplied to use
            '-- to interrogate the registry. Since I am not anal, I am just demostrating WIN9x.

            '-- these dates assume WIN9x+/NT logic for determining the nth week day within a month.
            '-- Since we are 99.8% compatible to WINNT on NT, this example code was not factored into
            '-- dal amgigous 'nth week day within the month' work within your program. These date values
            '-- work for the year 2001. Each new years you will need to determine what the new date
            '-- value is for each zone. A suggestion would be to maybe put these date values in 
            '-- a Microsoft Access table for reference. Then each year you can update the values as
            '-- needed. You create a table of all the values and in the update table turn off the
            '-- 'supported in year field. But, overall, this is a 'one time chore only once a year.'

            '-- Substitute the months day number for the one your for. Don't just use this 
            '-- array of time zones with the properly daylight savings data for the wrong year!
            iDayOfMonth = ZoneDateTime.Day
            ' Only the month and day of ZoneDateTime are compared. Its hour, minutes and year have
            ' no effect, so the whole changeover day counts on one side of the line.
            iDayMonth = ZoneDateTime.Month
            ' The start and end dates are reduced to a month and day-of-month pair. They are not
            ' kept as Date values, so the comparisons below work on these integers alone.
            iDTDayOfMonth = structTZ(iGMToffset + 12).DaylightTime.Day
            iDTmonth = structTZ(iGMToffset + 12).DaylightTime.Month
            iSTDayOfMonth = structTZ(iGMToffset + 12).StandardTime.Day
            iSTmonth = structTZ(iGMToffset + 12).StandardTime.Month

            '-- For our purposes, all zones who follow the same daylight savings
            '-- rules above and below the equator (U.S., Australia, Pacific, etc), 
            '-- are being test against the same. This means that, 'if you live below the equator,
            '-- the dates will be the same'. This is NOT always the case for every zone. Look
            '-- at the zones to verify, that for those that very in rules, and add them to
            '-- the following case statement.
            Select Case iGMToffset
                ' Every in-range zone that can reach this point lies in -9 to 10 or is 12, because
                ' -12, -11, -10 and 11 have already returned. With the current table, Case Else is
                ' not reached.
                Case -9 To 10, 12
                    '-- Zones where user is living in same daylight savings
                    '-- zone as the United States. The key for determining if
                    '-- the user is currently in daylight savings time is based
                    '-- on the following test.
                    If iDTmonth < iSTmonth Then
                        ' Northern pattern, where start precedes end within one year. With Apr 6
                        ' to Oct 26: May 10 gives True, Apr 5 gives False, Apr 6 gives True, Oct
                        ' 25 gives True, and Oct 26 gives False. The start day is inclusive and
                        ' the end day is exclusive.
                        If iDayMonth < iDTmonth Or iDayMonth > iSTmonth Then
                            '-- month of day is outside daylight savings period.
                        ElseIf iDayMonth = iDTmonth Then
                            '-- month of day is equal to month daylight savings starts
                            If iDayOfMonth < iDTDayOfMonth Then
                                '-- daylight savings has not started yet
                            Else
                                '-- daylight savings has started
                                LocalDaylightOn = True
                                Exit Function
                            End If
                        ElseIf iDayMonth = iSTmonth Then
                            '-- month of day is equal to the month daylight savings ends
                            If iDayOfMonth < iSTDayOfMonth Then
                                '-- daylight savings has started and has not ended
                                LocalDaylightOn = True
                                Exit Function
                            Else
                                '-- daylight savings has started and ended
                            End If
                        Else
                            '-- month of day is between starting and ending month or daylight savings
                            '-- date range.
                            LocalDaylightOn = True
                            Exit Function
                        End If
                    ElseIf iDTmonth > iSTmonth Then
                        '-- Daylight savings start date is greater than the daylight savings
                        '-- ending date, so daylight savings runs over the turn of the year,
                        '-- so assume we are in daylight savings time when we are outside
                        '-- of the standard time period.
                        If iDayMonth < iSTmonth Or iDayMonth > iDTmonth Then
                            '-- month is outside the standard time period.
                            LocalDaylightOn = True
                            ' Wrapping pattern, where the period crosses the year end. With Oct 26
                            ' to Mar 30: Jan 15 gives True, Jun 1 gives False, Oct 26 gives True,
                            ' Mar 29 gives True, and Mar 30 gives False. Months strictly between
                            ' the end and start months fall through to False.
                            Exit Function
                        ElseIf iDayMonth = iDTmonth Then
                            '-- month of day is equal to daylight savings start date
                            If iDayOfMonth < iDTDayOfMonth Then
                                '-- daylight savings has not started.
                            Else
                                '-- daylight savings has started 
                                LocalDaylightOn = True
                                Exit Function
                            End If
                        ElseIf iDayMonth = iSTmonth Then
                            '-- month of day is equal to the daylight savings ending date
                            If iDayOfMonth < iSTDayOfMonth Then
                                '-- daylight savings has started and has not ended
                                LocalDaylightOn = True
                                Exit Function
                            Else
                                '-- daylight savings started and ended
                            End If
                        Else
                            '-- month of day is between the ending and starting months, so
                            '-- daylight savings is not in effect.
                        End If
                    Else
                        '-- Daylight savings period does not follow normal month of year
                        '-- bias (time is a illusion as Einstein would say - chumps), so
                        '-- assume if daylight savings time period started and ended on the
                        '-- same month, daylight savings time is on.
                        If iDTDayOfMonth < iSTDayOfMonth Then
                            'Are we in DST now?
                            If iDayMonth = iDTmonth Then
                                '-- month is between starting and ending month or daylight savings
                                '-- date range.
                                If iDayOfMonth < iDTDayOfMonth Then
                                    '-- daylight savings has not started
                                ElseIf iDayOfMonth >= iDTDayOfMonth And iDayOfMonth < iSTDayOfMonth Then
                                    '-- daylight savings has started and has not ended
                                    LocalDaylightOn = True
                                    ' Start and end lie in the same month. True only for days from
                                    ' the start day up to, but not including, the end day. If the
                                    ' start day is not below the end day, the result is always
                                    ' False. No row in the current table has equal start and end
                                    ' months.
                                    Exit Function
                                End If
                            End If
                            '-- Look for Parties of create instances where common sense fails.
                        End If
                    End If
                ' Any offset reaching this branch falls through to the False result after the
                ' Select.
                Case Else

                    '-- Modify this case statement to handle internationalization issues not
                    '-- covered by the months in the above case statement.
            End Select

            '-- Add code above for zones other zones not supporting daylight savings time
            '-- but adopt daylight savings time in the use of the United States. I am not sure
            '-- if any countries do this or not. If so, the zone above the most closely correspondes
            '-- to use for the GMT offset for the countries that media US DST and yet don't adpot
            '-- DST the same at all. AUS, NZ all follow US usage (EST/EDT) not a problem. Their months
            '-- may vary but the rule they follow in counting the nth week day only.

            '-- Daylight saving is NOT on and so we are on standard time
            LocalDaylightOn = False

        Catch ex As Exception

            '-- Daylight saving is NOT on and so we are on standard time
            LocalDaylightOn = False

        End Try
    End Function

    '=========================================================================
    '*GetFileDateTime - returns recorded(created, last modified and last accessed) dates and times
    '                   for the passed file: sFileName. The dates are taken from the directory
    '                   entry data for the file by Windows.
    '*Arguments:
    '     |--sFileName - Required, String - filename (full path name) to be queried for datetime data
    '     |--DateCreated - Required, datetime variable - date and time file was created
    '     |--DateModified - Required, datetime variable - date and time file was last modified
    '     |--DateLastAccess - Required, datetime variable - date and time file was last accessed
    '*Returns: True if successful, False if an error is encountered
    Friend Function GetFileDateTime(ByVal sFileName As String, ByRef DateCreated As Date, ByRef DateModified As Date, ByRef DateLastAccess As Date) As Boolean
        Dim sKey As String
        Dim sDaylightSavings As String
        Dim bDaylightSavings As Boolean '-- System on daylight savings time.
        Dim bDaylightAvailable As Boolean '-- System supports daylight savings time.
        Dim fi As FileInfo
        Dim dTemp As Date
        Try
            If File.Exists(sFileName) = True Then
                ' File.Exists returns False for a missing path, for a directory, and for a path
                ' the caller cannot access. Each of these gives a False result without touching
                ' the ByRef arguments.
                fi = New FileInfo(sFileName)

                '-- get new timezone object
                bDaylightSavings = TimeZone.CurrentTimeZone.IsDaylightSavingTime(Now)

                '-- Get WIN98 DST check mark value. This CHECKBOX setting in the Date/Time
                '-- properity dialog is NOT supported under NT. But since we appear to be
                '-- hiding the HIDDEN flag and forcing the user to use the Date/Time properties
                '-- dialog to set the DST end/beginning times, looks like what we have done is just
                '-- made this application incompatible with the appearent 'official' intended win32 
                '-- API implimentations/insturctions from Microsoft. With that said, this means
                '-- unless we give the user a DST switch to add some compatibilty to our code,
                '-- our code only works correctly on Windows 98 today. NOTE that the reason not
                '-- give the user a manual switch in the sense they could screw up their system times
                '-- without ever changing it, maybe daylightsavings settings been off for years, then
                '-- they have 9 bottles of beer, then they remember to turn it back on.
                '-- From WIN98 to Win2K, this value does NOT change.
                sKey = "System\CurrentControlSet\Control\TimeZoneInformation"
                ' The adjustment depends on whether daylight time is in effect now, at the moment
                ' of the call. It does not depend on whether it was in effect when the file was
                ' created, written or accessed.
                If GetKeyValue(Registry.LocalMachine, sKey, "DisableAutoDaylightTimeSet", sDaylightSavings) = True Then
                    ' Val returns 0 for an empty or non-numeric string, so any value other than 1
                    ' counts as daylight saving being available. When the read does not succeed,
                    ' availability is also assumed.
                    If Val(sDaylightSavings) = 1 Then
                        '-- Daylight savings time is disabled
                        bDaylightAvailable = False
                    Else
                        '-- Daylight savings time is available
                        bDaylightAvailable = True
                    End If
                Else
                    '-- We have no idea what the current setting is under NT. So, be safe
                    '-- and assume it is on.
                    bDaylightAvailable = True
                End If

                ' FileInfo times are already local times. Any change applied below happens only
                ' when both bDaylightSavings and bDaylightAvailable are True; otherwise the value
                ' is passed on as read.
                dTemp = fi.CreationTime

                ' The same two-flag test is repeated for each of the three timestamps. All three
                ' are shifted or none are, so they stay consistent with each other.
                If bDaylightSavings = True Then

                    '-- NOTE that as of WIN95 to WIN98 sp2 - WINNT 5, the CreationTime value is
                    '-- never affected by daylight savings time under any compatible Microsoft
                    '-- Windows platform (e.g. WIN 98-Win2k). 
                    If bDaylightAvailable = True Then
                        dTemp = dTemp.AddHours(-1)
                    End If
                End If
                ' DateCreated is assigned before the other two timestamps are read. If a later
                ' read throws, the caller still sees this new value even though the function
                ' returns False.
                DateCreated = dTemp


                '-- NOTE that as of WIN95 to WIN98 sp2/WIN2K the LastWriteTime value is
                '-- never affected by daylight savings time under any compatible Microsoft
                '-- Windows platform (e.g. WIN 98-Win2k). 

                dTemp = fi.LastWriteTime


                ' Same condition as for the creation time. Both flags are computed once, before
                ' any timestamp is read, so all three see the same decision.
                If bDaylightSavings = True Then
                    If bDaylightAvailable = True Then
                        dTemp = dTemp.AddHours(-1)
                    End If
                End If

                ' Set after the same optional shift as the creation time.
                DateModified = dTemp

                ' On volumes where access-time updates are turned off, this value can trail the
                ' real last access. The shift below is applied to it regardless.
                dTemp = fi.LastAccessTime

                If bDaylightSavings = True Then

                    '-- NOTE that as of WIN95 to WIN98 sp2/WIN2K the LastAccessTime value is
                    '-- never affected by daylight savings time under any compatible Microsoft
                    '-- Windows platform (e.g. WIN 98-Win2k). 

                    If bDaylightAvailable = True Then
                        dTemp = dTemp.AddHours(-1)
                    End If
                End If
                ' This is the final timestamp. The function returns True only after all three have
                ' been read without an exception.
                DateLastAccess = dTemp
                '-- return file present
                GetFileDateTime = True

            Else
                '-- return file not present
                GetFileDateTime = False
                Exit Function
            End If
        Catch ex As Exception
            ' Any exception, whether from reading FileInfo properties or from the registry read,
            ' is turned into a False return instead of being passed to the caller.
            GetFileDateTime = False
        End Try
    End Function

End Module
