' A small dialog that closes by hiding itself rather than closing. Pressing Escape first clears a
' text box if it holds text, and only a second press hides the form. The OK button hides the form
' at once.
Option Strict Off
Option Explicit On
Friend Class LicenseForm
	Inherits System.Windows.Forms.Form
	
	' Backdoor modification to get license code
	'------------------------------------------
	Dim BackDoorFlag As Short
	Dim BackDoorFlag2 As Short 'Button visible or not
	Const KEY_ESC As Integer = 27
	
	Private Sub LicenseForm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = KEY_ESC Then
            If BackDoorText.Text <> "" Then
                BackDoorText.Text = ""  ' empty the license textbox.
            Else
                Me.Hide()
            End If
            ' Zeroing the key code marks Escape as consumed, so the check below sets Handled and
            ' the key goes no further.
            KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub LicenseForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		BackDoorFlag = 0
	End Sub
	
	Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
		Me.Hide()
	End Sub
End Class
