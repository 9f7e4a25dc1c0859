Imports System.Windows.Forms

Namespace Global.Ralvaria.Forms
  Public Class ControlFactory
    ''' <summary>
    ''' A new control of the same type with the original's Name, Tag, Text, Location, Size and
    ''' Visible, a ComboBox's DropDownStyle and Items, and a clone of each child control. Event
    ''' handlers are not copied.
    ''' </summary>
    Public Shared Function CloneCtrl(ctrl As Control) As Control
      Dim clone As Control = CType(Activator.CreateInstance(ctrl.GetType()), Control)
      clone.Name = ctrl.Name
      clone.Tag = ctrl.Tag
      clone.Text = ctrl.Text
      clone.Location = ctrl.Location
      clone.Size = ctrl.Size
      clone.Visible = ctrl.Visible
      If TypeOf ctrl Is ComboBox Then
        Dim cboSource As ComboBox = CType(ctrl, ComboBox)
        Dim cboClone As ComboBox = CType(clone, ComboBox)
        cboClone.DropDownStyle = cboSource.DropDownStyle
        For Each item As Object In cboSource.Items
          cboClone.Items.Add(item)
        Next
      End If
      For Each child As Control In ctrl.Controls
        clone.Controls.Add(CloneCtrl(child))
      Next
      Return clone
    End Function
  End Class
End Namespace
