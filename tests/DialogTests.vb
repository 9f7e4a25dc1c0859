Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Ralvaria.ScheduleTimer
Imports Xunit

''' <summary>
''' Each test builds its own dialog and gathers what it reads into a list of strings while the
''' dialog is open, then asserts on that list only after ShowAndDrive has returned.
''' </summary>
Public Class DialogTests
  ''' <summary>
  ''' Shows the dialog on sOutput and runs drive from its Shown event, then closes it unless drive
  ''' clicked Done. What drive throws is thrown again once the dialog is gone.
  ''' </summary>
  Private Function ShowAndDrive(frm As frmScheduledInterval, ByRef sOutput As String, ByRef dtPreviousRun As Date, drive As Action) As DialogResult
    ' Catching inside the handler lets the close step below still run, so a drive that fails never
    ' leaves the dialog open and the test hung.
    Dim failure As Exception = Nothing
    AddHandler frm.Shown, Sub()
                            Try
                              drive()
                            Catch ex As Exception
                              failure = ex
                            End Try
                            ' A result other than None means drive already ended the dialog, as
                            ' with Done. Otherwise this Close is what ends it, and
                            ' ClosingCancelsAndWritesNothingBack expects Cancel on this path.
                            If frm.DialogResult = DialogResult.None Then frm.Close()
                          End Sub
    Dim result = frm.ShowScheduleTimerInterval(sOutput, dtPreviousRun)
    ' The original exception is kept as the inner exception, so its message and stack still show
    ' in the test output.
    If failure IsNot Nothing Then Throw New Exception("Driving the dialog failed", failure)
    Return result
  End Function

  ''' <summary>
  ''' Rows sit in the flow panel in order, so index 0 is the first saved pair or the single blank
  ''' row.
  ''' </summary>
  Private Shared Function Row(frm As frmScheduledInterval, index As Integer) As Control
    Return frm.FlowLayoutPanel1.Controls(index)
  End Function

  Private Shared Function Child(row As Control, sTag As String) As Control
    ' Controls are matched by Tag, and the shared Equals accepts a Nothing Tag; First throws if no
    ' child carries the tag.
    Return row.Controls.Cast(Of Control).First(Function(c) Equals(c.Tag, sTag))
  End Function

  <Fact>
  Public Sub OpensOneFilledRowPerSavedPair()
    Dim frm As New frmScheduledInterval
    Dim values As New List(Of String)
    ' A literal passed ByRef goes through a temporary, so anything the dialog writes back is
    ' discarded here.
    ShowAndDrive(frm, "ByMinute;5|Weekly;1,08:00|Monthly;15,06:30", Date.Today,
      Sub()
        ' The count is stored as text so that every value can be checked with one array
        ' comparison.
        values.Add(frm.FlowLayoutPanel1.Controls.Count.ToString)
        For index As Integer = 0 To 2
          values.Add(Child(Row(frm, index), "cboAuditFrequency").Text)
          values.Add(Child(Row(frm, index), "txtAuditTime").Text)
        Next
        values.Add(Child(Row(frm, 1), "cboAuditDayofWeek").Text)
        values.Add(Child(Row(frm, 2), "cboAuditDayofMonth").Text)
        values.Add(frm.txtOutput.Text)
      End Sub)
    ' The Weekly day number 1 shows as Monday, and the Monthly day 15 shows as "15" in its combo
    ' but as "15th" in the summary.
    Assert.Equal({"3", "ByMinute", "5", "Weekly", "08:00", "Monthly", "06:30", "Monday", "15",
                  "Every 5 Minutes And Weekly on Monday at 08:00 And Every Month on the 15th at 06:30"}, values)
  End Sub

  <Fact>
  Public Sub EditingARowShowsItsFieldsAndRebuildsTheSummary()
    Dim frm As New frmScheduledInterval
    Dim values As New List(Of String)
    ShowAndDrive(frm, "", Date.Today,
      Sub()
        Dim pnt = Row(frm, 0)
        Dim cboFrequency As ComboBox = Child(pnt, "cboAuditFrequency")
        Dim txtTime = Child(pnt, "txtAuditTime")
        cboFrequency.Text = "Weekly"
        ' Choosing Weekly is expected to show the day-of-week combo, hide the day-of-month combo
        ' and label the text box "Time".
        values.Add(String.Join(",", Child(pnt, "cboAuditDayofWeek").Visible, Child(pnt, "cboAuditDayofMonth").Visible, Child(pnt, "lblAuditTime").Text))
        txtTime.Text = "08:00"
        ' No day chosen yet.
        values.Add(frm.UpdateAuditIntervals().ToString)
        ' Index 2 reads back as Tuesday, so the list starts at Sunday. The summary is expected to
        ' update on this change alone.
        CType(Child(pnt, "cboAuditDayofWeek"), ComboBox).SelectedIndex = 2
        values.Add(frm.txtOutput.Text)
        cboFrequency.Text = "Monthly"
        values.Add(String.Join(",", Child(pnt, "cboAuditDayofWeek").Visible, Child(pnt, "cboAuditDayofMonth").Visible))
        ' For a count-based frequency, the label names its unit.
        cboFrequency.Text = "BySecond"
        values.Add(Child(pnt, "lblAuditTime").Text)
        cboFrequency.Text = "ByMinute"
        values.Add(Child(pnt, "lblAuditTime").Text)
        txtTime.Text = "5"
        values.Add(frm.txtOutput.Text)
        ' Text that is not a count makes the row invalid, so UpdateAuditIntervals returns False
        ' and the summary is left empty.
        txtTime.Text = "abc"
        values.Add(frm.UpdateAuditIntervals().ToString & "," & frm.txtOutput.Text)
        ' A later valid row still counts.
        frm.btnAddPanel.PerformClick()
        ' The summary lists only the valid second row while row 0 still holds "abc".
        Child(Row(frm, 1), "cboAuditFrequency").Text = "Daily"
        Child(Row(frm, 1), "txtAuditTime").Text = "09:00"
        values.Add(frm.txtOutput.Text)
        cboFrequency.Text = "Daily"
        ' An hour past 23 is expected to fail validation even though row 1 is still valid.
        txtTime.Text = "25:00"
        values.Add(frm.UpdateAuditIntervals().ToString)
      End Sub)
    Assert.Equal({"True,False,Time", "False", "Weekly on Tuesday at 08:00", "False,True", "# Seconds", "# Minutes",
                  "Every 5 Minutes", "False,", "Daily at 09:00", "False"}, values)
  End Sub

  <Fact>
  Public Sub AddRemoveAndClearRows()
    Dim frm As New frmScheduledInterval
    ' A variable, unlike a literal, receives the value Done writes back.
    Dim sOutput = "ByMinute;5|Daily;08:30"
    Dim values As New List(Of String)
    Dim result = ShowAndDrive(frm, sOutput, Date.Today,
      Sub()
        ' The added row is appended at index 2 with no frequency chosen.
        frm.btnAddPanel.PerformClick()
        values.Add(frm.FlowLayoutPanel1.Controls.Count & "," & Child(Row(frm, 2), "cboAuditFrequency").Text)
        ' Removing row 0 drops the ByMinute pair, so the summary rebuilds from the Daily row
        ' alone.
        CType(Child(Row(frm, 0), "btnRemovePanel"), Button).PerformClick()
        values.Add(frm.FlowLayoutPanel1.Controls.Count & "," & frm.txtOutput.Text)
        ' Clear leaves one blank row rather than an empty panel.
        frm.btnClear.PerformClick()
        values.Add(frm.FlowLayoutPanel1.Controls.Count & "," & frm.txtOutput.Text)
        frm.btnDone.PerformClick()
      End Sub)
    Assert.Equal({"3,", "2,Daily at 08:30", "1,"}, values)
    Assert.Equal(DialogResult.OK, result)
    Assert.Equal("", sOutput)
  End Sub

  <Fact>
  Public Sub DoneWritesTheScheduleAndPreviousRunBack()
    Dim frm As New frmScheduledInterval
    Dim sOutput = "Daily;08:30"
    ' Starting from MinValue makes any write-back visible.
    Dim dtPreviousRun As Date = Date.MinValue
    Dim result = ShowAndDrive(frm, sOutput, dtPreviousRun, Sub() frm.btnDone.PerformClick())
    Assert.Equal(DialogResult.OK, result)
    Assert.Equal("Daily;08:30", sOutput)
    ' The previous run is expected to be the most recent 08:30 no later than now, hence the
    ' one-day range check below.
    Assert.Equal(New TimeSpan(8, 30, 0), dtPreviousRun.TimeOfDay)
    Assert.InRange(dtPreviousRun, Now.AddDays(-1), Now)
  End Sub

  <Fact>
  Public Sub ClosingCancelsAndWritesNothingBack()
    Dim frm As New frmScheduledInterval
    ' Although the call starts from Nothing, the test expects an empty string back, while
    ' dtPreviousRun keeps its value and the Daily row typed in is not kept.
    Dim sOutput As String = Nothing
    Dim dtPreviousRun As New Date(2020, 1, 1)
    Dim values As New List(Of String)
    Dim result = ShowAndDrive(frm, sOutput, dtPreviousRun,
      Sub()
        values.Add(frm.FlowLayoutPanel1.Controls.Count & "," & frm.txtOutput.Text)
        Dim pnt = Row(frm, 0)
        Child(pnt, "cboAuditFrequency").Text = "Daily"
        Child(pnt, "txtAuditTime").Text = "09:00"
      End Sub)
    Assert.Equal({"1,"}, values)
    Assert.Equal(DialogResult.Cancel, result)
    Assert.Equal("", sOutput)
    Assert.Equal(New Date(2020, 1, 1), dtPreviousRun)
  End Sub

  <Theory>
  <InlineData("he-IL", RightToLeft.Yes)>
  <InlineData("en-US", RightToLeft.No)>
  Public Sub LaysOutRightToLeftUnderARightToLeftCulture(sCulture As String, expected As RightToLeft)
    ' The UI culture belongs to the thread and outlives this test, so it is restored in Finally.
    Dim saved = Thread.CurrentThread.CurrentUICulture
    Thread.CurrentThread.CurrentUICulture = New CultureInfo(sCulture)
    Try
      Dim frm As New frmScheduledInterval
      Dim layout As String = ""
      ' The layout is read from Shown, by which time Load has run.
      ShowAndDrive(frm, "", Date.Today, Sub() layout = frm.RightToLeft.ToString & "," & frm.RightToLeftLayout)
      Assert.Equal(expected.ToString & "," & (expected = RightToLeft.Yes), layout)
    Finally
      Thread.CurrentThread.CurrentUICulture = saved
    End Try
  End Sub
End Class
