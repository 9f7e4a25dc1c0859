' Stand-in for the Schedule library, which no package registry serves: only what this project calls.
Public Enum EventTimeBase
  BySecond
  ByMinute
  Hourly
  Daily
  Weekly
  Monthly
End Enum
