Friend Class Progress_frm
	Inherits System.Windows.Forms.Form

	'Each showing starts the wait afresh: cmdLdFlash_Click shows this form twice through its
	'default instance, and Load runs only once.
	Private Sub Progress_frm_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.VisibleChanged
		If Visible Then
			ProgressBar1.Value = 0
			Timer1.Enabled = True
		End If
	End Sub

	'Fills the bar over the unit's reboot time, about 20 seconds, then closes the form.
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		ProgressBar1.PerformStep()
		If ProgressBar1.Value >= ProgressBar1.Maximum Then
			Timer1.Enabled = False
			Close()
		End If
	End Sub

End Class
