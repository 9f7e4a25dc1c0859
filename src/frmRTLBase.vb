Imports System.Globalization
Imports System.Windows.Forms

Namespace Global.Ralvaria.Forms
  ''' <summary>
  ''' Base form of the Ralvaria dialogs. Each dialog calls ApplyRTL from its Load handler.
  ''' </summary>
  Public Class frmRTLBase
    Inherits Form

    ''' <summary>
    ''' Lays the form out right to left when the current UI culture is written right to left, and
    ''' leaves it as it is otherwise.
    ''' </summary>
    Public Sub ApplyRTL()
      If CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft Then
        RightToLeft = RightToLeft.Yes
        RightToLeftLayout = True
      End If
    End Sub
  End Class
End Namespace
