Imports System.Reflection
Imports System.Text.RegularExpressions

' Forms and the tray icon live on one thread at a time, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives the tray icon of a real Form1 and checks the balloon text it shows against the
''' sayings that Saying can recognise.
''' </summary>
Public Class StatusVarTests
	Private Shared Function Click(form As Status_Var.Form1, button As MouseButtons) As List(Of String)
		Dim shown As New List(Of String)
		' Records every balloon text at the moment it is shown, so the caller can see what a click
		' displayed and how many times.
		AddHandler form.Virtian.BalloonTipShown, Sub() shown.Add(form.Virtian.BalloonTipText)
		' OnMouseClick is protected on NotifyIcon, so reflection raises it directly, as if the
		' user clicked the icon.
		GetType(NotifyIcon).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Virtian, {New MouseEventArgs(button, 1, 0, 0, 0)})
		Return shown
	End Function

	<Fact>
	Public Sub StartPutsHerIconInTheTray()
		Dim app As New Status_Var.My.MyApplication
		Dim type = GetType(Status_Var.My.MyApplication)
		' OnCreateMainForm is the application framework's protected hook that builds the main
		' form; calling it fills MainForm without running the application.
		type.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
		Dim form As Status_Var.Form1 = type.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
		form.Show()
		Assert.True(form.Virtian.Visible)
		Assert.Equal("ステータス婆", form.Virtian.Text)
		Assert.Equal(Status_Var.My.Resources.Virtian.Size, form.Virtian.Icon.Size)
	End Sub

	<Fact>
	Public Sub LeftClickShowsASaying()
		Dim app As New Status_Var.My.MyApplication
		Dim form As New Status_Var.Form1
		form.Show()
		' Taken before the click, this gives the lower bound for the uptime minutes that a
		' "minutes" saying may report.
		Dim since As Integer = Environment.TickCount
		Dim shown = Click(form, MouseButtons.Left)
		Assert.Equal({form.Virtian.BalloonTipText}, shown)
		Assert.NotNull(Saying(shown(0), since))
		Assert.False(form.IsDisposed)
	End Sub

	<Fact>
	Public Sub RightClickSaysGoodbyeAndCloses()
		Dim form As New Status_Var.Form1
		form.Show()
		Dim shown = Click(form, MouseButtons.Right)
		Assert.Equal("カゼを引かんようにな。", shown(0))
		Assert.True(form.IsDisposed)
		Assert.False(form.Virtian.Visible)
	End Sub

	<Fact>
	Public Sub MakeSceneSaysEachOfHerSayingsWithItsValues()
		Dim app As New Status_Var.My.MyApplication
		Dim since As Integer = Environment.TickCount
		Dim seen As New HashSet(Of String)
		' MakeScene picks at random, so it is sampled up to 20000 times and the test returns as
		' soon as all 22 sayings have appeared.
		For i = 1 To 20000
			Dim scene As String = Status_Var.MakeScene()
			Dim which = Saying(scene, since)
			Assert.True(which IsNot Nothing, "not one of her sayings: " & scene)
			seen.Add(which)
			If seen.Count = 22 Then Return
		Next
		' Reached only when some saying never came up, so this fails and reports how many were
		' seen.
		Assert.Equal(22, seen.Count)
	End Sub

	' Names which of MakeScene's 22 sayings the scene is, checking the values it fills in; Nothing when it is none.
	Private Shared Function Saying(scene As String, since As Integer) As String
		Dim h As Integer = Now.Hour
		Dim byMonth = {"寒さじゃのう。", "寒さじゃのう。", "梅は咲いたかのう。", "桜はきれいかのう。", "すごしやすい季節になったのう。", "すごしやすい季節になったのう。",
			"暑くてかなわんのう。", "暑くてかなわんのう。", "暑くてかなわんのう。", "厚手の布団を出そうかのう。", "厚手の布団を出そうかのう。", "寒さじゃのう。"}
		Dim area = Screen.PrimaryScreen.WorkingArea
		Dim exact = {"年寄りに一番風呂は毒じゃ。さきにお入り。", "道端のお地蔵さんに会ったら、挨拶をするんじゃぞ。", "次の水戸黄門のテレビはいつかのう。", "小遣いは足りとるか？",
			"韓国のドラマを見ると、戦争前にじいさんと京城へ行ったことを思い出すのう…。", "次の寄り合いはいつだったかのう…", "デスコとやらへ行ってみたいのう。婆は花笠音頭は得意じゃぞ。",
			"ほれ、小遣いをやるから、コーラーでもお飲み。", "婆も昔はキレイじゃったんじゃよ。下谷の李香蘭と呼ばれておったんじゃ。",
			"「鬼黒」とかいう店で、むこう隣の寅吉じいさんとおそろいのハイカラなテーシャツを買ったんじゃ。",
			If(h < 5, "夜更かし", If(h < 8, "早起き", If(h < 10, "朝寝坊", If(h < 16, "元気に外で", If(h < 20, "夕飯", "もう遅い"))))),
			byMonth(Now.Month - 1),
			"今日は" & Now.Day & "日じゃったかのう。",
			"今日は" & Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetDayName(Now.DayOfWeek) & "じゃったかのう。",
			If(h = 12, 12, h Mod 12) & "時のカネは鳴ったかのう？",
			"明治天皇がお隠れになったのは…" & (Now.Year - 1912) & "年くらい前じゃったかのう…",
			New Devices.ComputerInfo().OSFullName & "と書いた紙が落ちてたが、いったいなんじゃ?",
			Environment.MachineName & "\" & Environment.UserName & "とは、誰じゃ？おまえの友達か？",
			"婆のすりーさいずは、" & area.Width & "かける" & area.Height & "じゃ。なかなかぐらまーじゃろ。",
			"フガ、フガ。"}
		For i = 0 To exact.Length - 1
			' AndAlso binds tighter than OrElse, so any saying may match exactly, while only
			' entries 10 and 11 may also just appear inside the scene.
			If scene = exact(i) OrElse (i = 10 OrElse i = 11) AndAlso scene.Contains(exact(i)) Then Return exact(i)
		Next
		Dim minutes = Regex.Match(scene, "^この機械が動き出して、(\d+)分じゃぞ。電気を大切にするんじゃぞ。$")
		' Masking makes TickCount unsigned before dividing by 60000 ms; for example, 185000 gives
		' 3, and the reported minutes must lie between the values at the start and at the check.
		If minutes.Success AndAlso CInt(minutes.Groups(1).Value) >= (since And &HFFFFFFFFL) \ 60000 AndAlso CInt(minutes.Groups(1).Value) <= (Environment.TickCount And &HFFFFFFFFL) \ 60000 Then Return "minutes"
		Dim megabytes = Regex.Match(scene, "^婆の記憶力は、(\d+)めがばいとじゃ。ふぉふぉふぉ。$")
		' Free memory in bytes is divided by 1048576 to give megabytes; for example, 8589934592
		' gives 8192, and any value within 512 of that is accepted.
		If megabytes.Success AndAlso Math.Abs(CLng(megabytes.Groups(1).Value) - CLng(New Devices.ComputerInfo().AvailablePhysicalMemory \ 1048576)) < 512 Then Return "megabytes"
		Return Nothing
	End Function
End Class
