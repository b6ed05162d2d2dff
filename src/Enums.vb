''' <summary>
''' Declares integer enumerations for string-content categories, date/time layout codes, and a Flags
''' set of time-part bits whose composite members are sums of the single-part bits.
''' </summary>
Public Enum CheckStringTypeEnum As Integer
    Numbers = 1
    AlphaNumeric = 2
    UCaseAlphabet = 3
    AlphabetAndSpace = 4
    NumbersAndSpace = 5
End Enum

Public Enum DateFormatEnum As Integer
    dfYYYYMMDD = 0
    dfYYYYMMDDHHMMSS = 1
    dfYYYYMMDDHHMMSSFFF = 2
    dfHHMMSS = 3
    dfYYYYMMDDHHMM = 4
    dfHHMM = 5
    dfDDMMYYYYHHMMSS = 6
End Enum

<Flags>
Public Enum TrimTimeParts As Integer
    ''' <summary>
    ''' Milliseconds uses its own bit (16), separate from Hundredths (1), so the two can be tested
    ''' apart.
    ''' </summary>
    Milliseconds = 16
    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8
    MinsSecs = 6
    MinsSecsHundredths = 7
    HoursMins = 12
    HoursMinsSecs = 14
    HoursMinsSecsHundredths = 15
    ''' <summary>
    ''' 8 + 4 + 2 + 16 = 30, using Milliseconds in place of Hundredths.
    ''' </summary>
    HoursMinsSecsMilliseconds = 30
    ''' <summary>
    ''' LeadingZeroes is bit 4096, and each L member adds it to the matching composite, e.g.
    ''' LHoursMinsSecs = 4096 + 14 = 4110.
    ''' </summary>
    LeadingZeroes = 4096
    LHundredths = 4097
    LSecs = 4098
    LMinsSecs = 4102
    LMinsSecsHundredths = 4103
    LHoursMins = 4108
    LHoursMinsSecs = 4110
    LHoursMinsSecsHundredths = 4111
    LHoursMinsSecsMilliseconds = 4126
End Enum
