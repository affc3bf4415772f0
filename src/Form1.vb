Public Class Form1
	Friend WithEvents Virtian As NotifyIcon = New NotifyIcon
	Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
		Virtian.BalloonTipText = "カゼを引かんようにな。"
		Virtian.ShowBalloonTip(1000)
		' Blocks for two seconds so the goodbye balloon can be seen before the icon is hidden.
		Threading.Thread.Sleep(2000)
		Virtian.Visible = False
	End Sub
	Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Virtian.Icon = My.Resources.Virtian
		Virtian.Visible = True
		Virtian.Text = "ステータス婆"
		' Only the tray icon stays on screen; the form just hosts it, hidden once it has been shown.
		Me.BeginInvoke(New MethodInvoker(AddressOf Me.Hide))
	End Sub
	Private Sub Virtian_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Virtian.MouseClick
		If e.Button = MouseButtons.Right Then
			Close()
			Exit Sub
		End If
		Virtian.BalloonTipText = MakeScene()
		Virtian.ShowBalloonTip(1000)
	End Sub
End Class
