''' <summary>
''' Turns schedule text made of "Frequency;Interval" pairs joined by "|" into typed lists or into
''' readable English. BuildReadableIntervalString turns each recognised pair into a phrase, using
''' the private day-of-week and ordinal helpers, and joins the phrases with " And ".
''' BuildFrequencyScheduledTimePairFromString builds FrequencyScheduledTimePair objects that each
''' carry a Schedule.ScheduledTime. BuildIntervalFromString reuses that builder and keeps only the
''' ScheduledTime values. BuildFrequencyIntervalPairFromString keeps the interval text unparsed next
''' to the enum value. Each list builder returns Nothing instead of an empty list, so callers must
''' test for Nothing.
''' </summary>
Module modSchedule
    ''' <summary>
    ''' Pairs a frequency with its parsed ScheduledTime and the interval text it came from; only the
    ''' constructor sets the values, and the properties are read-only.
    ''' </summary>
    Public Class FrequencyScheduledTimePair
        Public Sub New(timeFrequency As Schedule.EventTimeBase, scheduledTime As Schedule.ScheduledTime, intervalString As String)
            m_Frequency = timeFrequency
            m_scheduledTime = scheduledTime
            m_intervalString = intervalString
        End Sub

        Private m_Frequency As Schedule.EventTimeBase
        Public ReadOnly Property Frequency() As Schedule.EventTimeBase
            Get
                Return m_Frequency
            End Get
        End Property

        Private m_scheduledTime As Schedule.ScheduledTime
        Public ReadOnly Property ScheduledTime() As Schedule.ScheduledTime
            Get
                Return m_scheduledTime
            End Get
        End Property

        ''' <summary>
        ''' Raw interval text kept beside the parsed value, e.g. "5" for "ByMinute;5", or "1,09:00"
        ''' for a weekly pair.
        ''' </summary>
        Private m_intervalString As String
        Public ReadOnly Property IntervalString() As String
            Get
                Return m_intervalString
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lighter pairing that keeps the frequency and the unparsed interval text and builds no
    ''' ScheduledTime.
    ''' </summary>
    Public Class FrequencyIntervalPair
        Public Sub New(timeFrequency As Schedule.EventTimeBase, interval As String)
            m_Frequency = timeFrequency
            m_interval = interval
        End Sub

        Private m_Frequency As Schedule.EventTimeBase
        Public ReadOnly Property Frequency() As Schedule.EventTimeBase
            Get
                Return m_Frequency
            End Get
        End Property

        Private m_interval As String
        Public ReadOnly Property Interval() As String
            Get
                Return m_interval
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Trace: "ByMinute;5|Daily;08:00" gives "Every 5 Minutes And Daily at 08:00", and "ByMinute;1"
    ''' gives "Every Minute".
    ''' </summary>
    Public Function BuildReadableIntervalString(sIntervalString As String) As String ' broken down, used for summary reports
        If String.IsNullOrEmpty(sIntervalString) Then
            Return ""
        End If
        Dim outputString As String = ""
        Dim outputSegment As String
        Dim sFrequency As String = ""
        Dim sInterval As String = ""
        ' Input is "Frequency;Interval" pairs joined by "|", e.g. "ByMinute;5|Daily;08:00". Unknown
        ' frequencies add no segment.
        For Each combo As String In sIntervalString.Split({"|"c})  ' | this symbol demarks each freq;schedule pair
            outputSegment = ""
            ' Only parts(0) and parts(1) are read, so extra ";" fields are ignored, and a pair
            ' with no ";" has one part and adds no segment.
            Dim parts() As String = combo.Split({";"c})
            If parts.Length > 1 Then
                sFrequency = parts(0)
                sInterval = parts(1)
                Select Case sFrequency
                    ' Frequencies match only the exact, case-sensitive enum member name, so
                    ' "byminute;5" falls through every Case and produces no text.
                    Case Schedule.EventTimeBase.BySecond.ToString
                        outputSegment = "Every "
                        ' The singular form needs the exact text "1"; "01" gives "Every 01
                        ' Seconds".
                        If sInterval = "1" Then
                            outputSegment &= "Second"
                        Else
                            outputSegment &= sInterval & " Seconds"
                        End If

                    Case Schedule.EventTimeBase.ByMinute.ToString
                        outputSegment = "Every "
                        If sInterval = "1" Then
                            outputSegment &= "Minute"
                        Else
                            outputSegment &= sInterval & " Minutes"
                        End If

                    Case Schedule.EventTimeBase.Hourly.ToString
                        outputSegment = "Every "
                        If sInterval = "1" Then
                            outputSegment &= "Hour"
                        Else
                            outputSegment &= sInterval & " Hours"
                        End If

                    Case Schedule.EventTimeBase.Daily.ToString
                        ' The interval text is shown as written, with no check that it is a valid
                        ' time.
                        outputSegment = "Daily at " & sInterval

                    Case Schedule.EventTimeBase.Weekly.ToString
                        ' The weekly interval is "day,time" with days 0 to 6 starting at Sunday,
                        ' e.g. "Weekly;1,09:00" gives "Weekly on Monday at 09:00". A day outside 0
                        ' to 6 maps to "" and leaves a double space.
                        Dim intervals() As String = sInterval.Split({","c})
                        If intervals.Length > 1 Then ' day of the week and then the time
                            outputSegment = "Weekly on " & BuildDayOfWeek(intervals(0)) & " at " & intervals(1)
                        Else
                            outputSegment = "Weekly at " & sInterval
                        End If

                    Case Schedule.EventTimeBase.Monthly.ToString
                        ' The monthly interval is "day,time", e.g. "Monthly;22,10:00" gives "Every
                        ' Month on the 22nd at 10:00"; without a comma the whole text follows
                        ' "at".
                        Dim intervals() As String = sInterval.Split({","c})
                        If intervals.Length > 1 Then
                            outputSegment = "Every Month on the " & intervals(0) & BuildOrdinalSuffix(intervals(0)) & " at " & intervals(1)
                        Else
                            outputSegment = "Every Month at " & sInterval
                        End If

                End Select


            Else
                outputSegment = ""
            End If

            If Not String.IsNullOrEmpty(outputSegment) Then
                ' Each kept segment gets a trailing " And " joiner, so segments need no position
                ' check; the final joiner is cut after the loop.
                outputString &= outputSegment & " And "
            End If
        Next

        ' Cuts the last five characters, which are the final " And "; if no segment was produced
        ' the result stays "".
        If outputString.EndsWith(" And ") Then
            outputString = outputString.Substring(0, outputString.Length - 5)
        End If
        Return outputString
    End Function

    ''' <summary>
    ''' Matches exact text, so "11", "12" and "13" correctly fall through to "th", while a
    ''' zero-padded "01" also gets "th".
    ''' </summary>
    Private Function BuildOrdinalSuffix(sDayAsNumber As String) As String
        Select Case sDayAsNumber
            Case "1", "21", "31"
                Return "st"
            Case "2", "22"
                Return "nd"
            Case "3", "23"
                Return "rd"
        End Select
        Return "th"
    End Function

    ''' <summary>
    ''' Maps "0" to "6" onto Sunday to Saturday; any other text, including "7" or a day name,
    ''' returns "".
    ''' </summary>
    Private Function BuildDayOfWeek(sDayAsNumber As String) As String
        Select Case sDayAsNumber
            Case "0"
                Return "Sunday"
            Case "1"
                Return "Monday"
            Case "2"
                Return "Tuesday"
            Case "3"
                Return "Wednesday"
            Case "4"
                Return "Thursday"
            Case "5"
                Return "Friday"
            Case "6"
                Return "Saturday"
        End Select
        Return ""
    End Function

    Public Function BuildFrequencyScheduledTimePairFromString(sIntervalString As String) As List(Of FrequencyScheduledTimePair)
        Dim scheduleList As New List(Of FrequencyScheduledTimePair)
        Dim sFrequency As String = ""
        Dim sInterval As String = ""
        ' Null or empty input returns Nothing rather than an empty list, before any splitting.
        If String.IsNullOrEmpty(sIntervalString) Then Return Nothing

        For Each combo As String In sIntervalString.Split({"|"c})  ' | this symbol demarks each freq;schedule pair
            If Not String.IsNullOrEmpty(sIntervalString) Then
                Dim parts() As String = combo.Split({";"c})
                ' Empty pieces, such as the one left by a trailing "|", have a single part and are
                ' dropped here.
                If parts.Length > 1 Then
                    sFrequency = parts(0)
                    sInterval = parts(1)
                    ' A frequency name that matches no Case adds nothing, so unknown pairs are
                    ' skipped silently.
                    Select Case sFrequency
                        Case Schedule.EventTimeBase.BySecond.ToString
                            ' BySecond, ByMinute and Hourly become a TimeSpan, and CInt throws on
                            ' non-numeric interval text. Values past 59 carry over, e.g.
                            ' "ByMinute;90" gives 01:30:00.
                            scheduleList.Add(New FrequencyScheduledTimePair(Schedule.EventTimeBase.BySecond, New Schedule.ScheduledTime(Schedule.EventTimeBase.BySecond, New TimeSpan(0, 0, CInt(sInterval))), sInterval))

                        Case Schedule.EventTimeBase.ByMinute.ToString
                            scheduleList.Add(New FrequencyScheduledTimePair(Schedule.EventTimeBase.ByMinute, New Schedule.ScheduledTime(Schedule.EventTimeBase.ByMinute, New TimeSpan(0, CInt(sInterval), 0)), sInterval))

                        Case Schedule.EventTimeBase.Hourly.ToString
                            scheduleList.Add(New FrequencyScheduledTimePair(Schedule.EventTimeBase.Hourly, New Schedule.ScheduledTime(Schedule.EventTimeBase.Hourly, New TimeSpan(CInt(sInterval), 0, 0)), sInterval))

                        Case Schedule.EventTimeBase.Daily.ToString
                            ' Daily, Weekly and Monthly pass the raw frequency name and interval text
                            ' rather than a TimeSpan.
                            scheduleList.Add(New FrequencyScheduledTimePair(Schedule.EventTimeBase.Daily, New Schedule.ScheduledTime(sFrequency, sInterval), sInterval))

                        Case Schedule.EventTimeBase.Weekly.ToString
                            scheduleList.Add(New FrequencyScheduledTimePair(Schedule.EventTimeBase.Weekly, New Schedule.ScheduledTime(sFrequency, sInterval), sInterval))

                        Case Schedule.EventTimeBase.Monthly.ToString
                            scheduleList.Add(New FrequencyScheduledTimePair(Schedule.EventTimeBase.Monthly, New Schedule.ScheduledTime(sFrequency, sInterval), sInterval))

                    End Select
                End If
            End If
        Next combo

        ' Also returns Nothing when every pair was skipped, so callers never receive an empty
        ' list.
        If scheduleList.Count = 0 Then Return Nothing

        Return scheduleList
    End Function

    ''' <summary>
    ''' Keeps every well-formed pair with its interval text unvalidated, so an interval such as
    ''' "abc" passes through without error.
    ''' </summary>
    Public Function BuildFrequencyIntervalPairFromString(sIntervalString As String) As List(Of FrequencyIntervalPair)
        Dim scheduleList As New List(Of FrequencyIntervalPair)
        Dim sFrequency As String = ""
        Dim sInterval As String = ""
        If String.IsNullOrEmpty(sIntervalString) Then Return Nothing

        For Each combo As String In sIntervalString.Split({"|"c})  ' | this symbol demarks each freq;schedule pair
            If Not String.IsNullOrEmpty(sIntervalString) Then
                Dim parts() As String = combo.Split({";"c})
                If parts.Length > 1 Then
                    sFrequency = parts(0)
                    sInterval = parts(1)
                    ' Enum.Parse here is case-sensitive and throws ArgumentException for a name
                    ' outside EventTimeBase, so, unlike the other builder, one unknown frequency
                    ' aborts the whole call. It also accepts numeric text such as "2" as the
                    ' matching enum value.
                    Dim timeBase As Schedule.EventTimeBase = CType([Enum].Parse(GetType(Schedule.EventTimeBase), sFrequency), Schedule.EventTimeBase)
                    scheduleList.Add(New FrequencyIntervalPair(timeBase, sInterval))
                End If
            End If
        Next combo

        ' Like the other builder, an input that produced no pairs returns Nothing.
        If scheduleList.Count = 0 Then Return Nothing

        Return scheduleList
    End Function

    ''' <summary>
    ''' Flattens the pair list into its ScheduledTime values in input order and returns Nothing
    ''' whenever the pair builder does; CInt errors from BySecond, ByMinute or Hourly text still
    ''' propagate.
    ''' </summary>
    Public Function BuildIntervalFromString(sInterval As String) As List(Of Schedule.ScheduledTime)
        Dim scheduleList As List(Of FrequencyScheduledTimePair) = BuildFrequencyScheduledTimePairFromString(sInterval)
        Dim intervals As List(Of Schedule.ScheduledTime) = Nothing
        ' Builds the list only when there is at least one pair, so the result is Nothing or a
        ' non-empty list.
        If scheduleList IsNot Nothing AndAlso scheduleList.Count > 0 Then
            intervals = New List(Of Schedule.ScheduledTime)
            For Each Combo As FrequencyScheduledTimePair In scheduleList
                intervals.Add(Combo.ScheduledTime)
            Next Combo
        End If
        Return intervals
    End Function
End Module
