' Stand-in for the Schedule library, which no package registry serves: only what this project calls.
Imports System.Globalization

''' <summary>
''' BySecond, ByMinute and Hourly run at midnight and every offset after it, counted afresh from each
''' midnight. Daily, Weekly and Monthly run at the offset as a time of day, on m_day for the last two.
''' </summary>
Public Class ScheduledTime
  Private m_base As EventTimeBase
  Private m_offset As TimeSpan
  Private m_day As Integer

  Public Sub New(base As EventTimeBase, offset As TimeSpan)
    m_base = base
    m_offset = offset
  End Sub

  ''' <summary>
  ''' Offset is a whole number above 0 of the unit for BySecond, ByMinute and Hourly, a time of day
  ''' ("08:30") for Daily, and "day,time" for Weekly (day 0 Sunday to 6) and Monthly (day 1 to 31).
  ''' Throws on text that doesn't fit.
  ''' </summary>
  Public Sub New(base As String, offset As String)
    m_base = CType([Enum].Parse(GetType(EventTimeBase), base), EventTimeBase)
    Select Case m_base
      Case EventTimeBase.BySecond, EventTimeBase.ByMinute, EventTimeBase.Hourly
        Dim count As Integer = Integer.Parse(offset, CultureInfo.InvariantCulture)
        If count < 1 Then Throw New ArgumentOutOfRangeException(NameOf(offset))
        m_offset = If(m_base = EventTimeBase.BySecond, TimeSpan.FromSeconds(count), If(m_base = EventTimeBase.ByMinute, TimeSpan.FromMinutes(count), TimeSpan.FromHours(count)))

      Case EventTimeBase.Daily
        m_offset = ParseTimeOfDay(offset)

      Case Else
        Dim parts() As String = offset.Split(","c)
        If parts.Length <> 2 Then Throw New FormatException(offset)
        m_day = Integer.Parse(parts(0), CultureInfo.InvariantCulture)
        Dim lastDay As Integer = If(m_base = EventTimeBase.Weekly, 6, 31)
        Dim firstDay As Integer = If(m_base = EventTimeBase.Weekly, 0, 1)
        If m_day < firstDay OrElse m_day > lastDay Then Throw New ArgumentOutOfRangeException(NameOf(offset))
        m_offset = ParseTimeOfDay(parts(1))
    End Select
  End Sub

  Private Shared Function ParseTimeOfDay(sTime As String) As TimeSpan
    Dim time As TimeSpan = TimeSpan.Parse(sTime, CultureInfo.InvariantCulture)
    If time < TimeSpan.Zero OrElse time.Days > 0 Then Throw New ArgumentOutOfRangeException(NameOf(sTime))
    Return time
  End Function

  ''' <summary>
  ''' The first run after time, or at time itself when allowExact.
  ''' </summary>
  Public Function NextRunTime(time As Date, allowExact As Boolean) As Date
    Select Case m_base
      Case EventTimeBase.BySecond, EventTimeBase.ByMinute, EventTimeBase.Hourly
        Dim elapsed As Long = (time - time.Date).Ticks
        Dim candidate As Date = time.Date.AddTicks(elapsed - elapsed Mod m_offset.Ticks)
        If Not IsDue(candidate, time, allowExact) Then candidate = candidate.Add(m_offset)
        ' The count starts again at the next midnight.
        If candidate > time.Date.AddDays(1) Then candidate = time.Date.AddDays(1)
        Return candidate

      Case EventTimeBase.Daily
        Dim candidate As Date = time.Date.Add(m_offset)
        Return If(IsDue(candidate, time, allowExact), candidate, candidate.AddDays(1))

      Case EventTimeBase.Weekly
        Dim candidate As Date = time.Date.AddDays((m_day - time.DayOfWeek + 7) Mod 7).Add(m_offset)
        Return If(IsDue(candidate, time, allowExact), candidate, candidate.AddDays(7))

      Case Else
        Dim month As New Date(time.Year, time.Month, 1)
        Do
          If Date.DaysInMonth(month.Year, month.Month) >= m_day Then
            Dim candidate As Date = month.AddDays(m_day - 1).Add(m_offset)
            If IsDue(candidate, time, allowExact) Then Return candidate
          End If
          month = month.AddMonths(1)
        Loop
    End Select
  End Function

  Private Shared Function IsDue(candidate As Date, time As Date, allowExact As Boolean) As Boolean
    Return candidate > time OrElse (allowExact AndAlso candidate = time)
  End Function
End Class
