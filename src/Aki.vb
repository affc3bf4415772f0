''' <summary>
''' Picks one of several speech lines at random and returns it, and Form1 shows it in a balloon tip
''' on each left click of the tray icon. Fixed lines are mixed with lines built from the clock,
''' calendar, uptime, OS name, free memory, user name and screen size.
''' </summary>
Module Aki
	''' <summary>
	''' ステータス婆がしゃべる
	''' </summary>
	''' <returns>ステータス婆のセリフ</returns>
	Public Function MakeScene()
		Dim scene As String = ""
		Dim sceneNumber As Int16

		Randomize()

		' Rnd stays below 1, so CShort rounds the product to 0 through 21. For example, 0.99 gives
		' 20.79, which rounds to 21 and lands in Case Else, and 0 and 21 each come up about half
		' as often as the other values.
		sceneNumber = CShort(Rnd() * 21)
		Select Case sceneNumber
			Case 0 : scene = "年寄りに一番風呂は毒じゃ。さきにお入り。"
			Case 1 : scene = "道端のお地蔵さんに会ったら、挨拶をするんじゃぞ。"
			Case 2 : scene = "次の水戸黄門のテレビはいつかのう。"
			Case 3 : scene = "小遣いは足りとるか？"
			Case 4 : scene = "韓国のドラマを見ると、戦争前にじいさんと京城へ行ったことを思い出すのう…。"
			Case 5 : scene = "次の寄り合いはいつだったかのう…"
			Case 6 : scene = "デスコとやらへ行ってみたいのう。婆は花笠音頭は得意じゃぞ。"
			Case 7 : scene = "ほれ、小遣いをやるから、コーラーでもお飲み。"
			Case 8 : scene = "婆も昔はキレイじゃったんじゃよ。下谷の李香蘭と呼ばれておったんじゃ。"
			Case 9 : scene = "「鬼黒」とかいう店で、むこう隣の寅吉じいさんとおそろいのハイカラなテーシャツを買ったんじゃ。"
			Case 10
				' All hours from 0 to 23 are covered, so scene is always set here.
				Select Case Now.Hour
					Case 0,1,2,3,4
						scene = "おまえは夜更かしじゃのう。"
					Case 5,6,7
						scene = "おまえは早起きじゃのう。一緒にゲートボールに行くか？"
					Case 8,9
						scene = "おまえは朝寝坊じゃのう。"
					Case 10,11,12,13,14,15
						scene = "ほれ、元気に外で遊べ。"
					Case 16,17,18,19
						scene = "夕飯はまだかのう。"
					Case 20,21,22,23
						scene = "もう遅いからお休み。"
				End Select
			Case 11
				Select Case Now.Month
					Case 1,2
						scene = "年寄りにはこたえる寒さじゃのう。"
					Case 3
						scene = "梅は咲いたかのう。"
					Case 4
						scene = "桜はきれいかのう。"
					Case 5,6
						scene = "年寄りにもすごしやすい季節になったのう。"
					Case 7,8,9
						scene = "婆は着物を着ているから、暑くてかなわんのう。"
					Case 10,11
						scene = "そろそろ厚手の布団を出そうかのう。"
					Case 12
						scene = "年寄りにはこたえる寒さじゃのう。"
				End Select
			Case 12 : scene = "今日は" & Now.Day.ToString & "日じゃったかのう。"
			' DayOfWeek counts Sunday as 0, so adding 1 matches WeekdayName's Sunday-first
			' numbering from 1 to 7.
			Case 13 : scene = "今日は" & WeekdayName(Now.DayOfWeek + 1, False, FirstDayOfWeek.Sunday) & "じゃったかのう。"
			Case 14
				' Hour 15 gives 3, while hours 0 and 12 are shown unchanged.
				If Now.Hour > 12 Then
					scene = (Now.Hour - 12).ToString & "時のカネは鳴ったかのう？"
				Else
					scene = Now.Hour.ToString & "時のカネは鳴ったかのう？"
				End If
			Case 15 : scene = "明治天皇がお隠れになったのは…" & CStr(Now.Year - 1867 - 45) & "年くらい前じゃったかのう…"
			' Milliseconds since start, read as unsigned so they stay positive past 24.9 days, become whole minutes, so 150000 becomes 2.
			Case 16 : scene = "この機械が動き出して、" & CStr((Environment.TickCount And &HFFFFFFFFL) \ 1000 \ 60) & "分じゃぞ。電気を大切にするんじゃぞ。"
			Case 17 : scene = My.Computer.Info.OSFullName & "と書いた紙が落ちてたが、いったいなんじゃ?"
			' Two integer divisions turn bytes into whole mebibytes, so 8589934592 becomes 8192.
			Case 18 : scene = "婆の記憶力は、" & CStr(My.Computer.Info.AvailablePhysicalMemory \ 1024 \ 1024) & "めがばいとじゃ。ふぉふぉふぉ。"
			Case 19 : scene = My.User.Name & "とは、誰じゃ？おまえの友達か？"
			' WorkingArea leaves out the taskbar, so it can be smaller than the full screen
			' resolution.
			Case 20 : scene = "婆のすりーさいずは、" & CStr(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width) & "かける" & CStr(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height) & "じゃ。なかなかぐらまーじゃろ。"
			Case Else : scene = "フガ、フガ。"
		End Select
		Return scene
	End Function
End Module
