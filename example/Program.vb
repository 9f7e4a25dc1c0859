' Example: opens the schedule dialog on the schedule text of the first argument and prints what
' comes back.
Module Program
  <STAThread>
  Sub Main(args As String())
    Dim sOutput As String = If(args.Length > 0, args(0), "")
    Dim dtPreviousRun As Date = Date.Today
    Dim result = New Ralvaria.ScheduleTimer.frmScheduledInterval().ShowScheduleTimerInterval(sOutput, dtPreviousRun)
    Console.WriteLine(result.ToString)
    Console.WriteLine(sOutput)
    Console.WriteLine(dtPreviousRun)
  End Sub
End Module
