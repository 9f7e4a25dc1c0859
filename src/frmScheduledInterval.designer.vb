Imports System.Windows.Forms
Imports Ralvaria.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScheduledInterval
  Inherits Ralvaria.Forms.frmRTLBase

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScheduledInterval))
    Me.lblAuditDayofMonth = New System.Windows.Forms.Label()
    Me.lblAuditDayofWeek = New System.Windows.Forms.Label()
    Me.lblAuditTime = New System.Windows.Forms.Label()
    Me.lblAuditFrequency = New System.Windows.Forms.Label()
    Me.cboAuditDayofMonth = New System.Windows.Forms.ComboBox()
    Me.cboAuditDayofWeek = New System.Windows.Forms.ComboBox()
    Me.cboAuditFrequency = New System.Windows.Forms.ComboBox()
    Me.txtAuditTime = New System.Windows.Forms.TextBox()
    Me.txtOutput = New System.Windows.Forms.TextBox()
    Me.btnDone = New System.Windows.Forms.Button()
    Me.btnClear = New System.Windows.Forms.Button()
    Me.pnlPrototype = New System.Windows.Forms.Panel()
    Me.btnRemovePanel = New System.Windows.Forms.Button()
    Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
    Me.pnlBottom = New System.Windows.Forms.Panel()
    Me.btnAddPanel = New System.Windows.Forms.Button()
    Me.pnlPrototype.SuspendLayout()
    Me.FlowLayoutPanel1.SuspendLayout()
    Me.pnlBottom.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblAuditDayofMonth
    '
    resources.ApplyResources(Me.lblAuditDayofMonth, "lblAuditDayofMonth")
    Me.lblAuditDayofMonth.Name = "lblAuditDayofMonth"
    Me.lblAuditDayofMonth.Tag = "lblAuditDayofMonth"
    '
    'lblAuditDayofWeek
    '
    resources.ApplyResources(Me.lblAuditDayofWeek, "lblAuditDayofWeek")
    Me.lblAuditDayofWeek.Name = "lblAuditDayofWeek"
    Me.lblAuditDayofWeek.Tag = "lblAuditDayofWeek"
    '
    'lblAuditTime
    '
    resources.ApplyResources(Me.lblAuditTime, "lblAuditTime")
    Me.lblAuditTime.Name = "lblAuditTime"
    Me.lblAuditTime.Tag = "lblAuditTime"
    '
    'lblAuditFrequency
    '
    resources.ApplyResources(Me.lblAuditFrequency, "lblAuditFrequency")
    Me.lblAuditFrequency.Name = "lblAuditFrequency"
    Me.lblAuditFrequency.Tag = "lblAuditFrequency"
    '
    'cboAuditDayofMonth
    '
    Me.cboAuditDayofMonth.FormattingEnabled = True
    resources.ApplyResources(Me.cboAuditDayofMonth, "cboAuditDayofMonth")
    Me.cboAuditDayofMonth.Name = "cboAuditDayofMonth"
    Me.cboAuditDayofMonth.Tag = "cboAuditDayofMonth"
    '
    'cboAuditDayofWeek
    '
    Me.cboAuditDayofWeek.FormattingEnabled = True
    Me.cboAuditDayofWeek.Items.AddRange(New Object() {resources.GetString("cboAuditDayofWeek.Items"), resources.GetString("cboAuditDayofWeek.Items1"), resources.GetString("cboAuditDayofWeek.Items2"), resources.GetString("cboAuditDayofWeek.Items3"), resources.GetString("cboAuditDayofWeek.Items4"), resources.GetString("cboAuditDayofWeek.Items5"), resources.GetString("cboAuditDayofWeek.Items6")})
    resources.ApplyResources(Me.cboAuditDayofWeek, "cboAuditDayofWeek")
    Me.cboAuditDayofWeek.Name = "cboAuditDayofWeek"
    Me.cboAuditDayofWeek.Tag = "cboAuditDayofWeek"
    '
    'cboAuditFrequency
    '
    Me.cboAuditFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboAuditFrequency.FormattingEnabled = True
    Me.cboAuditFrequency.Items.AddRange(New Object() {resources.GetString("cboAuditFrequency.Items"), resources.GetString("cboAuditFrequency.Items1"), resources.GetString("cboAuditFrequency.Items2"), resources.GetString("cboAuditFrequency.Items3"), resources.GetString("cboAuditFrequency.Items4")})
    resources.ApplyResources(Me.cboAuditFrequency, "cboAuditFrequency")
    Me.cboAuditFrequency.Name = "cboAuditFrequency"
    Me.cboAuditFrequency.Tag = "cboAuditFrequency"
    '
    'txtAuditTime
    '
    resources.ApplyResources(Me.txtAuditTime, "txtAuditTime")
    Me.txtAuditTime.Name = "txtAuditTime"
    Me.txtAuditTime.Tag = "txtAuditTime"
    '
    'txtOutput
    '
    resources.ApplyResources(Me.txtOutput, "txtOutput")
    Me.txtOutput.Name = "txtOutput"
    Me.txtOutput.ReadOnly = True
    '
    'btnDone
    '
    resources.ApplyResources(Me.btnDone, "btnDone")
    Me.btnDone.Name = "btnDone"
    Me.btnDone.UseVisualStyleBackColor = True
    '
    'btnClear
    '
    resources.ApplyResources(Me.btnClear, "btnClear")
    Me.btnClear.Name = "btnClear"
    Me.btnClear.UseVisualStyleBackColor = True
    '
    'pnlPrototype
    '
    Me.pnlPrototype.Controls.Add(Me.lblAuditFrequency)
    Me.pnlPrototype.Controls.Add(Me.btnRemovePanel)
    Me.pnlPrototype.Controls.Add(Me.cboAuditDayofWeek)
    Me.pnlPrototype.Controls.Add(Me.lblAuditDayofWeek)
    Me.pnlPrototype.Controls.Add(Me.lblAuditDayofMonth)
    Me.pnlPrototype.Controls.Add(Me.cboAuditDayofMonth)
    Me.pnlPrototype.Controls.Add(Me.cboAuditFrequency)
    Me.pnlPrototype.Controls.Add(Me.lblAuditTime)
    Me.pnlPrototype.Controls.Add(Me.txtAuditTime)
    resources.ApplyResources(Me.pnlPrototype, "pnlPrototype")
    Me.pnlPrototype.Name = "pnlPrototype"
    '
    'btnRemovePanel
    '
    resources.ApplyResources(Me.btnRemovePanel, "btnRemovePanel")
    Me.btnRemovePanel.Name = "btnRemovePanel"
    Me.btnRemovePanel.Tag = "btnRemovePanel"
    Me.btnRemovePanel.UseVisualStyleBackColor = True
    '
    'FlowLayoutPanel1
    '
    Me.FlowLayoutPanel1.Controls.Add(Me.pnlPrototype)
    resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
    Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
    '
    'pnlBottom
    '
    Me.pnlBottom.Controls.Add(Me.btnAddPanel)
    Me.pnlBottom.Controls.Add(Me.txtOutput)
    Me.pnlBottom.Controls.Add(Me.btnDone)
    Me.pnlBottom.Controls.Add(Me.btnClear)
    resources.ApplyResources(Me.pnlBottom, "pnlBottom")
    Me.pnlBottom.Name = "pnlBottom"
    '
    'btnAddPanel
    '
    resources.ApplyResources(Me.btnAddPanel, "btnAddPanel")
    Me.btnAddPanel.Name = "btnAddPanel"
    Me.btnAddPanel.UseVisualStyleBackColor = True
    '
    'frmScheduledInterval
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.FlowLayoutPanel1)
    Me.Controls.Add(Me.pnlBottom)
    Me.Name = "frmScheduledInterval"
    Me.pnlPrototype.ResumeLayout(false)
    Me.pnlPrototype.PerformLayout
    Me.FlowLayoutPanel1.ResumeLayout(false)
    Me.pnlBottom.ResumeLayout(false)
    Me.pnlBottom.PerformLayout
    Me.ResumeLayout(false)

  End Sub
  Private WithEvents lblAuditDayofMonth As Label
  Private WithEvents lblAuditDayofWeek As Label
  Private WithEvents lblAuditTime As Label
  Private WithEvents lblAuditFrequency As Label
  Friend WithEvents cboAuditDayofMonth As ComboBox
  Friend WithEvents cboAuditDayofWeek As ComboBox
  Friend WithEvents cboAuditFrequency As ComboBox
  Friend WithEvents txtAuditTime As TextBox
  Friend WithEvents txtOutput As TextBox
  Friend WithEvents btnDone As Button
  Friend WithEvents btnClear As Button
  Friend WithEvents pnlPrototype As Panel
  Friend WithEvents btnRemovePanel As Button
  Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
  Friend WithEvents pnlBottom As Panel
  Friend WithEvents btnAddPanel As Button
End Class
