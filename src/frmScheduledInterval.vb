' A dialog that edits a list of schedule rows, each a frequency plus an interval, and turns them
' into one delimited string. ShowScheduleTimerInterval turns the caller's string into pairs and
' shows the form. On OK it writes back the rebuilt string and a computed run time. Load fills the
' frequency list, then clones a prototype panel for each pair. Controls inside each clone are
' found by Tag and wired to handlers that rerun UpdateAuditIntervals. That method checks each row
' by building a ScheduledTime and rebuilds m_sOutput and the readable preview.
Imports System.Windows.Forms
Imports Ralvaria.Forms

Public Class frmScheduledInterval
  Inherits frmRTLBase

  ''' <summary>
  ''' Starts True so the handlers attached while rows are cloned and filled during Load return at
  ''' once. Load clears it only after one final update.
  ''' </summary>
  Private m_bLoading As Boolean = True
  Private m_sOutput As String = ""
  ''' <summary>
  ''' UpdateAuditIntervals overwrites this for each valid row, so afterwards it holds the run time
  ''' of the last valid row.
  ''' </summary>
  Private m_dtPreviousRun As Date
  Private m_lstFrequencyIntervalPair As List(Of FrequencyIntervalPair)

  ''' <summary>
  ''' The ByRef values change only when the result is OK; on any other result the caller keeps what
  ''' it passed in.
  ''' </summary>
  Public Function ShowScheduleTimerInterval(ByRef sOutput As String, ByRef dtPreviousRun As Date) As DialogResult
    If sOutput Is Nothing Then sOutput = ""
    m_lstFrequencyIntervalPair = BuildFrequencyIntervalPairFromString(sOutput)

    m_sOutput = sOutput
    m_dtPreviousRun = dtPreviousRun
    ' ShowDialog raises Load, which reads m_lstFrequencyIntervalPair, so the list must be assigned
    ' before this call.
    Dim rtn = ShowDialog()
    If rtn = Windows.Forms.DialogResult.OK Then
      sOutput = m_sOutput
      dtPreviousRun = m_dtPreviousRun
    End If
    Return rtn
  End Function

  Private Sub frmScheduledInterval_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ApplyRTL()
    cboAuditFrequency.Items.Clear()
    ' Items are the enum member names, so the combo text matches the string cases used later, such
    ' as "Weekly" or "BySecond".
    For Each frequency As Schedule.EventTimeBase In [Enum].GetValues(GetType(Schedule.EventTimeBase))
      cboAuditFrequency.Items.Add(frequency.ToString)
    Next

    cboAuditDayofMonth.Items.Clear()
    For dayofmonth As Integer = 1 To 31
      cboAuditDayofMonth.Items.Add(dayofmonth.ToString)
    Next

    FlowLayoutPanel1.Controls.Clear()
    ' A Nothing list gives one empty row, while an empty list gives no rows at all.
    If m_lstFrequencyIntervalPair Is Nothing Then
      LoadNewFrequencyAndIntervalValue(Nothing)
    Else
      For Each item As FrequencyIntervalPair In m_lstFrequencyIntervalPair
        LoadNewFrequencyAndIntervalValue(item)
      Next
    End If
    ' This runs once while m_bLoading is still True, so it sets the first output and preview for
    ' the loaded rows.
    UpdateAuditIntervals()
    m_bLoading = False
  End Sub

  ''' <summary>
  ''' Only direct children are searched, and Tags are matched without regard to case. The callers
  ''' use the result directly, so every Tag they ask for must exist on the panel.
  ''' </summary>
  Private Function FindControlChild(sTag As String, ctl As Control) As Control
    For Each item As Control In ctl.Controls
      If Not item.Tag Is Nothing AndAlso item.Tag.ToString.ToLower = sTag.ToLower Then
        Return item
      End If
    Next
    Return Nothing
  End Function

  Private Sub LoadNewFrequencyAndIntervalValue(val As FrequencyIntervalPair)
    Dim pnt As Panel = ControlFactory.CloneCtrl(pnlPrototype)
    Dim cboFrequency As ComboBox = FindControlChild("cboAuditFrequency", pnt)
    Dim cboDayOfWeek As ComboBox = FindControlChild("cboAuditDayofWeek", pnt)
    Dim cboDayOfMonth As ComboBox = FindControlChild("cboAuditDayofMonth", pnt)
    Dim txtTime As TextBox = FindControlChild("txtAuditTime", pnt)
    Dim btnRemove As Button = FindControlChild("btnRemovePanel", pnt)
    btnRemove.Visible = True
    ' Handlers are attached before the values below are set, so those assignments raise them.
    ' During Load they return early because of m_bLoading.
    AddHandler cboFrequency.SelectedIndexChanged, AddressOf AuditFrequencyChanged
    AddHandler cboDayOfWeek.SelectedIndexChanged, AddressOf OtherFieldChanged
    AddHandler cboDayOfWeek.TextChanged, AddressOf OtherFieldChanged
    AddHandler cboDayOfMonth.SelectedIndexChanged, AddressOf OtherFieldChanged
    AddHandler cboDayOfMonth.TextChanged, AddressOf OtherFieldChanged
    AddHandler txtTime.TextChanged, AddressOf OtherFieldChanged
    AddHandler btnRemove.Click, AddressOf RemovePanelButton_Click

    If Not val Is Nothing Then
      cboFrequency.Text = val.Frequency.ToString

      Select Case val.Frequency
        Case Schedule.EventTimeBase.BySecond, Schedule.EventTimeBase.ByMinute, Schedule.EventTimeBase.Hourly, Schedule.EventTimeBase.Daily
          txtTime.Text = val.Interval

        Case Schedule.EventTimeBase.Weekly
          ' A weekly interval is "dayIndex,time". For example, "2,09:00" selects index 2 and sets
          ' the time to "09:00". With fewer than two parts, the fields stay empty.
          Dim splitvals() As String = val.Interval.Split(","c)
          If splitvals.Length > 1 Then
            cboDayOfWeek.SelectedIndex = CInt(splitvals(0))
            txtTime.Text = splitvals(1)
          End If

        Case Schedule.EventTimeBase.Monthly
          Dim splitvals() As String = val.Interval.Split(","c)
          If splitvals.Length > 1 Then
            ' A monthly interval is "day,time". For example, "15,08:00" puts 15 in the day combo's
            ' text.
            cboDayOfMonth.Text = splitvals(0)
            txtTime.Text = splitvals(1)
          End If
      End Select
    End If

    ' Visibility is set after the values are filled, so the row shows only the fields for its
    ' loaded frequency.
    setAuditControlState(pnt)
    pnt.Visible = True
    FlowLayoutPanel1.Controls.Add(pnt)
  End Sub

  Private Sub setAuditControlState(pnlParent As Panel)
    Dim cboFrequency As ComboBox = FindControlChild("cboAuditFrequency", pnlParent)
    Dim cboDayOfWeek As ComboBox = FindControlChild("cboAuditDayofWeek", pnlParent)
    Dim lblDayOfWeek As Label = FindControlChild("lblAuditDayofWeek", pnlParent)
    Dim cboDayOfMonth As ComboBox = FindControlChild("cboAuditDayofMonth", pnlParent)
    Dim lblDayOfMonth As Label = FindControlChild("lblAuditDayofMonth", pnlParent)
    Dim txtTime As TextBox = FindControlChild("txtAuditTime", pnlParent)
    Dim lblAuditTime As Label = FindControlChild("lblAuditTime", pnlParent)
    Dim lblAuditFrequency As Label = FindControlChild("lblAuditFrequency", pnlParent)

    cboFrequency.Visible = True
    lblAuditFrequency.Visible = True
    ' The checks use the trimmed frequency text: "Weekly" shows the day-of-week fields, "Monthly"
    ' shows the day-of-month fields, and any non-empty frequency shows the time box.
    cboDayOfWeek.Visible = cboFrequency.Text.Trim = "Weekly"
    lblDayOfWeek.Visible = cboFrequency.Text.Trim = "Weekly"
    cboDayOfMonth.Visible = cboFrequency.Text.Trim = "Monthly"
    lblDayOfMonth.Visible = cboFrequency.Text.Trim = "Monthly"
    txtTime.Visible = cboFrequency.Text.Trim <> ""
    If cboFrequency.Text.Trim <> "" Then
      lblAuditTime.Visible = True
      Select Case cboFrequency.Text.Trim
        Case "BySecond"
          lblAuditTime.Text = "# Seconds"

        Case "ByMinute"
          lblAuditTime.Text = "# Minutes"

        Case Else
          lblAuditTime.Text = "Time"
      End Select
    Else
      lblAuditTime.Visible = False
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds m_sOutput from every row as "Frequency;Interval|Frequency;Interval", for example
  ''' "Daily;08:30|Weekly;2,09:00". Rows with no time text are skipped. Returns False if any row
  ''' with text fails, and leaves that row out.
  ''' </summary>
  Public Function UpdateAuditIntervals() As Boolean
    Dim bChanged As Boolean = False
    Dim bAllvalid As Boolean = True
    m_sOutput = ""
    ' The output follows the panel order in the flow layout, so the first row on screen comes
    ' first in the string.
    For Each pnt As Panel In FlowLayoutPanel1.Controls
      Dim cboFrequency As ComboBox = FindControlChild("cboAuditFrequency", pnt)
      Dim cboDayOfWeek As ComboBox = FindControlChild("cboAuditDayofWeek", pnt)
      Dim cboDayOfMonth As ComboBox = FindControlChild("cboAuditDayofMonth", pnt)
      Dim txtTime As TextBox = FindControlChild("txtAuditTime", pnt)

      Dim sFrequency As String = cboFrequency.Text
      Dim sInterval As String = ""
      ' A row with an empty time box is skipped and does not count against validity.
      If txtTime.Text <> "" Then
        Dim testsch As Schedule.ScheduledTime = Nothing
        Dim bRowValid As Boolean = True
        ' An exception from the ScheduledTime constructor or from NextRunTime marks only this row
        ' invalid; the remaining rows are still processed.
        Try
          Select Case sFrequency
            Case "BySecond"
              sInterval = txtTime.Text
              testsch = New Schedule.ScheduledTime(sFrequency, sInterval)
              ' Each case asks for the next run counted from one period before now. For ByMinute,
              ' that means from one minute ago.
              m_dtPreviousRun = testsch.NextRunTime(Now - TimeSpan.FromSeconds(1), False)

            Case "ByMinute"
              sInterval = txtTime.Text
              testsch = New Schedule.ScheduledTime(sFrequency, sInterval)
              m_dtPreviousRun = testsch.NextRunTime(Now - TimeSpan.FromMinutes(1), False)

            Case "Hourly"
              sInterval = txtTime.Text
              testsch = New Schedule.ScheduledTime(sFrequency, sInterval)
              m_dtPreviousRun = testsch.NextRunTime(Now - TimeSpan.FromHours(1), False)

            Case "Daily"
              sInterval = txtTime.Text
              testsch = New Schedule.ScheduledTime(sFrequency, sInterval)
              m_dtPreviousRun = testsch.NextRunTime(Now - TimeSpan.FromHours(24), False)

            Case "Weekly"
              ' If no day is chosen, SelectedIndex is -1, which gives "-1,09:00". ScheduledTime
              ' then decides whether that is valid.
              sInterval = cboDayOfWeek.SelectedIndex & "," & txtTime.Text
              testsch = New Schedule.ScheduledTime(sFrequency, sInterval)
              m_dtPreviousRun = testsch.NextRunTime(Now - TimeSpan.FromDays(7), False)

            Case "Monthly"
              sInterval = cboDayOfMonth.Text & "," & txtTime.Text
              testsch = New Schedule.ScheduledTime(sFrequency, sInterval)
              ' The look-back is the length of the current month. In April, for example, it is 30
              ' days.
              m_dtPreviousRun = testsch.NextRunTime(Now - TimeSpan.FromDays(Date.DaysInMonth(Now.Year, Now.Month)), False)

            Case Else
              ' Frequency text that matches no case, including blank, fails the row when its time
              ' box has text.
              bRowValid = False
          End Select
        Catch ex As Exception
          bRowValid = False
        End Try

        If bRowValid Then
          bChanged = True
          m_sOutput &= sFrequency & ";" & sInterval & "|"
        Else
          bAllvalid = False
        End If
      End If
    Next
    ' This drops the trailing separator, so "Daily;08:30|" becomes "Daily;08:30".
    m_sOutput = m_sOutput.TrimEnd("|"c)
    If bChanged Then
      txtOutput.Text = BuildReadableIntervalString(m_sOutput)
    Else
      txtOutput.Text = ""
    End If
    Return bAllvalid
  End Function

  Private Sub RemovePanelButton_Click(sender As Object, e As EventArgs)
    Dim ctrl As Control = CType(sender, Control)
    ' The button's parent is the row panel, and that panel's parent is the flow layout. The row is
    ' detached before it is disposed.
    ctrl.Parent.Parent.Controls.Remove(ctrl.Parent)
    ctrl.Parent.Dispose()
    UpdateAuditIntervals()
  End Sub

  Private Sub AuditFrequencyChanged(sender As Object, e As EventArgs)
    If m_bLoading Then Exit Sub
    ' sender is typed Object, so Parent is resolved late-bound to the row panel that holds the
    ' combo.
    setAuditControlState(sender.Parent)
    UpdateAuditIntervals()
  End Sub

  Private Sub OtherFieldChanged(sender As Object, e As EventArgs)
    If m_bLoading Then Exit Sub
    UpdateAuditIntervals()
  End Sub

  Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
    ' Setting DialogResult closes the modal form and becomes ShowDialog's return value. m_sOutput
    ' already holds only the valid rows.
    DialogResult = Windows.Forms.DialogResult.OK
  End Sub

  Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
    ' The rows are copied to an array first, because clearing the collection would leave nothing
    ' to dispose.
    Dim rows() As Control = FlowLayoutPanel1.Controls.Cast(Of Control).ToArray
    FlowLayoutPanel1.Controls.Clear()
    ' The rows are all clones, so none is needed again.
    For Each pnt As Control In rows
      pnt.Dispose()
    Next
    ' This leaves one empty row, so the dialog looks the same as a new schedule.
    LoadNewFrequencyAndIntervalValue(Nothing)
    UpdateAuditIntervals()
  End Sub

  Private Sub btnAddPanel_Click(sender As Object, e As EventArgs) Handles btnAddPanel.Click
    ' The new row adds nothing to the output until one of its fields changes and fires
    ' UpdateAuditIntervals.
    LoadNewFrequencyAndIntervalValue(Nothing)
  End Sub
End Class
