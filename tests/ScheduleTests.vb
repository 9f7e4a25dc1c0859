Imports Ralvaria.ScheduleTimer
Imports Xunit

Public Class ScheduleTests
  <Fact>
  Public Sub ReadableSummaryNamesEachKnownPair()
    ' The unknown frequency Bogus and the pair with no ';' are dropped, and a count of 1 reads in
    ' the singular as "Every Minute".
    Assert.Equal("Every 5 Seconds And Every Minute And Every 2 Hours And Daily at 08:30 And Weekly on Monday at 08:00 And Every Month on the 2nd at 06:00",
                 BuildReadableIntervalString("BySecond;5|ByMinute;1|Hourly;2|Daily;08:30|Weekly;1,08:00|Monthly;2,06:00|Bogus;3|NoSeparator"))
    Assert.Equal("", BuildReadableIntervalString(Nothing))
  End Sub

  <Fact>
  Public Sub ReadableSummaryOrdinalsAndDayNames()
    ' Ordinals follow English endings, giving 11th and 23rd. Weekday 9 has no name, which leaves
    ' two spaces after "on".
    Assert.Equal("Every Month on the 11th at 06:00 And Every Month on the 23rd at 06:00 And Weekly on  at 08:00",
                 BuildReadableIntervalString("Monthly;11,06:00|Monthly;23,06:00|Weekly;9,08:00"))
  End Sub

  <Fact>
  Public Sub ScheduledTimesRunAtTheirNextTime()
    ' Bogus is dropped, so the Monthly and Hourly entries sit at indexes 2 and 3.
    Dim intervals = BuildIntervalFromString("ByMinute;90|Bogus;1|Weekly;1,08:00|Monthly;31,06:30|Hourly;7")
    Dim tuesday As New Date(2026, 12, 15, 14, 0, 0)
    Assert.Equal(4, intervals.Count)
    ' With 90-minute runs counted from midnight, 14:00 is 840 minutes in, and 840 Mod 90 = 30.
    ' That gives 13:30, which is already past, so the next run is 15:00.
    Assert.Equal(New Date(2026, 12, 15, 15, 0, 0), intervals(0).NextRunTime(tuesday, False))
    ' From Tuesday, (1 - 2 + 7) Mod 7 = 6 days, which lands on Monday the 21st.
    Assert.Equal(New Date(2026, 12, 21, 8, 0, 0), intervals(1).NextRunTime(tuesday, False))
    ' February has no 31st.
    Assert.Equal(New Date(2027, 3, 31, 6, 30, 0), intervals(2).NextRunTime(New Date(2027, 1, 31, 7, 0, 0), False))
    ' Runs count afresh from each midnight.
    Assert.Equal(New Date(2026, 12, 16), intervals(3).NextRunTime(New Date(2026, 12, 15, 22, 0, 0), False))
    ' For Hourly 7 at 14:00, 14 Mod 7 = 0, so the candidate equals the time itself and allowExact
    ' returns it.
    Assert.Equal(tuesday, intervals(3).NextRunTime(tuesday, True))

    Dim pairs = BuildFrequencyScheduledTimePairFromString("Daily;08:30")
    Assert.Equal(Schedule.EventTimeBase.Daily, pairs(0).Frequency)
    Assert.Equal("08:30", pairs(0).IntervalString)
    Assert.Equal(New Date(2026, 12, 16, 8, 30, 0), pairs(0).ScheduledTime.NextRunTime(tuesday, False))
    ' Input with no usable pair yields Nothing, not an empty list.
    Assert.Null(BuildIntervalFromString(""))
    Assert.Null(BuildIntervalFromString("Bogus;1|NoSeparator"))
  End Sub

  <Fact>
  Public Sub FrequencyIntervalPairsKeepTheRawInterval()
    Dim pairs = BuildFrequencyIntervalPairFromString("ByMinute;5|Weekly;1,08:00")
    Assert.Equal({"ByMinute;5", "Weekly;1,08:00"}, pairs.Select(Function(p) p.Frequency.ToString & ";" & p.Interval))
    ' Unlike BuildIntervalFromString, which skips Bogus, an unknown frequency here is expected to
    ' throw.
    Assert.Throws(Of ArgumentException)(Sub() BuildFrequencyIntervalPairFromString("Minute;5"))
  End Sub
End Class
