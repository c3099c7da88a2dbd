''' <summary>
''' Builds one small form that schedules or cancels a Windows restart or shut down by running
''' shutdown.exe with arguments built from the user's choices. The user picks an action, then either
''' a delay (In, a number of minutes or hours) or a clock time (At, a five-minute slot today or
''' tomorrow), and Commit turns that into a second count for -t. Several combo boxes share one
''' screen position, and the SelectedIndexChanged handlers swap which of them is enabled and
''' visible, using the lowercase status fields so they act only when a choice actually changes. Main
''' runs the form only when there are no arguments, the file and process names match and no other
''' instance is running. A successful schedule or abort exits the application, and a failed schedule
''' resets the form to Restart, In, 1, Minutes.
''' </summary>
Public Class EasyShutDownScheduler

	''' <summary>
	''' Last seen action, in lowercase. It stays empty until the IWantTo handler first fires from
	''' the constructor, and that first call only records the value. After that, the handler
	''' compares against it to spot a move into or out of "abort".
	''' </summary>
	Dim GloballyAccessibleIWantToStatus As String = ""
	''' <summary>
	''' Last applied "in" or "at" mode, in lowercase. The empty start value lets the first In/At
	''' event, raised from the constructor, lay out the In controls.
	''' </summary>
	Dim GloballyAccessibleInAtStatus As String = ""
	''' <summary>
	''' Last applied "minutes" or "hours" choice. The empty start value is treated like "hours", so
	''' the first event shows the minutes list.
	''' </summary>
	Dim GloballyAccessibleMinutesOrHoursStatus As String = ""
	''' <summary>
	''' Starts as "today" to match the Today entry that the constructor selects by default.
	''' </summary>
	Dim GloballyAccessibleTodayTomorrowStatus As String = "today"
	''' <summary>
	''' Date stamp that Commit compares with the current date in At mode. It is refreshed by the
	''' reset method and when the action leaves Abort, so the today and tomorrow time lists are only
	''' trusted on the day they were stamped.
	''' </summary>
	Dim GloballyAccessibleEasyShutDownSchedulerStartUpDateTime As DateTime = Now

	Private Sub New

		Try

			' Takes the form icon from the running executable. Any failure falls to the catch,
			' which either retries through a server path or turns the icon off.
			Me.Icon = Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly.Location)

		Catch ExtractAssociatedIconException As Exception

			' On failure, the retry is tried only if the library helpers accept the location as a
			' UNC path, resolve it to a non-empty server path, accept that path as valid and find
			' a file there. Each failed check, and a failed retry, sets ShowIcon to False, so the
			' form opens without an icon instead of throwing.
			If GlobalLibraryDLL.IsUNCPathValid(System.Reflection.Assembly.GetExecutingAssembly.Location) = True Then

				Dim GlobLocalUNCPathFullServerFilePath As String = GlobalLibraryDLL.GetFullServerFilePathForUNCPath(System.Reflection.Assembly.GetExecutingAssembly.Location)

				If GlobLocalUNCPathFullServerFilePath IsNot Nothing AndAlso GlobLocalUNCPathFullServerFilePath <> "" Then

					If GlobalLibraryDLL.IsFilePathValid(GlobLocalUNCPathFullServerFilePath) = True Then

						If GlobalLibraryDLL.DoesFileExistAtFullServerFilePath(GlobLocalUNCPathFullServerFilePath) = True Then

							' Your Executing Location uses a UNC Path, you're using a computer on the same
							' domain to execute this program, and the file exists.

							Try

								Me.Icon = Icon.ExtractAssociatedIcon(GlobLocalUNCPathFullServerFilePath)

							Catch AnotherExtractAssociatedIconException As Exception

								Me.ShowIcon = False

							End Try

						Else

							' Your Executing Location uses a UNC Path, and you're using a computer on the same
							' domain to execute this program, but the file does not exist at the Full Server 
							' File Path.

							Me.ShowIcon = False

						End If

					Else

						' Your Executing Location uses a UNC Path, but the Full Server File Path is not valid.

						Me.ShowIcon = False

					End If

				Else

					' Your Executing Location uses a UNC Path, but you're using a computer on a different 
					' domain to execute this program.

					Me.ShowIcon = False

				End If

			Else

				' Your Executing Location does not use a UNC Path.

				Me.ShowIcon = False

			End If

		End Try

		' Fixed 400 by 100 window with no maximize or minimize box. The controls below form one
		' row at y = 25, at x = 2, 102, 162, 242 and 336.
		Text = "Easy Shut Down Scheduler"
		Width = 400
		Height = 100
		StartPosition = FormStartPosition.CenterScreen
		FormBorderStyle = FormBorderStyle.FixedSingle
		MaximizeBox = False
		MinimizeBox = False

		EasyShutDownSchedulerIWantToLabel.Size = New Size(80, 20)
		EasyShutDownSchedulerIWantToLabel.Location = New Point(2, 0)
		EasyShutDownSchedulerIWantToLabel.TextAlign = ContentAlignment.MiddleLeft
		EasyShutDownSchedulerIWantToLabel.Text = "I want to..."
		Me.Controls.Add(EasyShutDownSchedulerIWantToLabel)

		' The item order matters: index 0 is Restart, and the reset code and Commit rely on it by
		' index and by lowercase text.
		EasyShutDownSchedulerIWantToComboBox.Width = 80
		EasyShutDownSchedulerIWantToComboBox.Location = New Point(2, 25)
		EasyShutDownSchedulerIWantToComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		EasyShutDownSchedulerIWantToComboBox.Items.AddRange({"Restart", "Shut Down", "Abort"})
		' Setting the index raises the IWantTo handler. Its status field is still empty here, so
		' the handler only records "restart".
		EasyShutDownSchedulerIWantToComboBox.SelectedIndex = 0
		EasyShutDownSchedulerIWantToComboBox.SelectedValue = "Restart"
		Me.Controls.Add(EasyShutDownSchedulerIWantToComboBox)

		EasyShutDownSchedulerInAtComboBox.Width = 40
		EasyShutDownSchedulerInAtComboBox.Location = New Point(102, 25)
		EasyShutDownSchedulerInAtComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		EasyShutDownSchedulerInAtComboBox.Items.AddRange({"In", "At"})
		' This raises the In/At handler with an empty status, which takes its In branch. None of
		' the number combos has items yet at this point, which is why that handler guards each
		' reset with an item count.
		EasyShutDownSchedulerInAtComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInAtComboBox.SelectedValue = "In"
		Me.Controls.Add(EasyShutDownSchedulerInAtComboBox)

		' The minutes, hours, today and tomorrow combos all sit at (162, 25), and the handlers
		' keep only one of them enabled and visible at a time. The same holds for the
		' Today/Tomorrow and Minutes/Hours combos at (242, 25).
		EasyShutDownSchedulerInMinutesNumbersComboBox.Width = 60
		EasyShutDownSchedulerInMinutesNumbersComboBox.Location = New Point(162, 25)
		EasyShutDownSchedulerInMinutesNumbersComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		' Offered delays in minutes. Commit multiplies the chosen value by 60, so 45 becomes 2700
		' seconds.
		EasyShutDownSchedulerInMinutesNumbersComboBox.Items.AddRange({"1", "5", "10", "15", "20", "25", "30", "45"})
		EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"
		Me.Controls.Add(EasyShutDownSchedulerInMinutesNumbersComboBox)

		EasyShutDownSchedulerInHoursNumbersComboBox.Width = 60
		EasyShutDownSchedulerInHoursNumbersComboBox.Location = New Point(162, 25)
		EasyShutDownSchedulerInHoursNumbersComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		' Offered delays in hours. Commit multiplies by 3600, so the largest, 24, becomes 86400
		' seconds.
		EasyShutDownSchedulerInHoursNumbersComboBox.Items.AddRange({"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "12", "15", "20", "24"})
		EasyShutDownSchedulerInHoursNumbersComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInHoursNumbersComboBox.SelectedValue = "1"
		EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = False
		EasyShutDownSchedulerInHoursNumbersComboBox.Visible = False
		Me.Controls.Add(EasyShutDownSchedulerInHoursNumbersComboBox)

		' The today and tomorrow time lists start empty and hidden. They are filled only when At
		' mode or a Today/Tomorrow switch asks for them.
		EasyShutDownSchedulerAtTimeTodayComboBox.Width = 60
		EasyShutDownSchedulerAtTimeTodayComboBox.Location = New Point(162, 25)
		EasyShutDownSchedulerAtTimeTodayComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = False
		EasyShutDownSchedulerAtTimeTodayComboBox.Visible = False
		Me.Controls.Add(EasyShutDownSchedulerAtTimeTodayComboBox)

		EasyShutDownSchedulerAtTimeTomorrowComboBox.Width = 60
		EasyShutDownSchedulerAtTimeTomorrowComboBox.Location = New Point(162, 25)
		EasyShutDownSchedulerAtTimeTomorrowComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = False
		EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = False
		Me.Controls.Add(EasyShutDownSchedulerAtTimeTomorrowComboBox)

		EasyShutDownSchedulerTodayOrTomorrowComboBox.Width = 75
		EasyShutDownSchedulerTodayOrTomorrowComboBox.Location = New Point(242, 25)
		EasyShutDownSchedulerTodayOrTomorrowComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		EasyShutDownSchedulerTodayOrTomorrowComboBox.Items.AddRange({"Today", "Tomorrow"})
		' The index is set while the combo is still enabled, so its handler runs. The selection is
		' Today and the status is already "today", so it does nothing.
		EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedIndex = 0
		EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedValue = "Today"
		EasyShutDownSchedulerTodayOrTomorrowComboBox.Enabled = False
		EasyShutDownSchedulerTodayOrTomorrowComboBox.Visible = False
		Me.Controls.Add(EasyShutDownSchedulerTodayOrTomorrowComboBox)

		EasyShutDownSchedulerInMinutesOrHoursComboBox.Width = 75
		EasyShutDownSchedulerInMinutesOrHoursComboBox.Location = New Point(242, 25)
		EasyShutDownSchedulerInMinutesOrHoursComboBox.DropDownStyle = ComboBoxStyle.DropDownList
		EasyShutDownSchedulerInMinutesOrHoursComboBox.Items.AddRange({"Minutes", "Hours"})
		' This raises the Minutes/Hours handler while the combo is enabled and its status is
		' empty. It shows the minutes list, hides the hours list and stores "minutes".
		EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedValue = "Minutes"
		Me.Controls.Add(EasyShutDownSchedulerInMinutesOrHoursComboBox)

		EasyShutDownSchedulerCommitButton.Size = New Size(57, 23)
		EasyShutDownSchedulerCommitButton.Location = New Point(336, 24)
		EasyShutDownSchedulerCommitButton.Text = "Commit!"
		Me.Controls.Add(EasyShutDownSchedulerCommitButton)

		EasyShutDownSchedulerWebsiteLinkLabel.Size = New Size(80, 16)
		EasyShutDownSchedulerWebsiteLinkLabel.Location = New Point(312, 2)
		EasyShutDownSchedulerWebsiteLinkLabel.LinkColor = Color.FromArgb(0, 0, 255)
		EasyShutDownSchedulerWebsiteLinkLabel.TextAlign = ContentAlignment.MiddleRight
		EasyShutDownSchedulerWebsiteLinkLabel.Text = "Visit Site!"
		EasyShutDownSchedulerWebsiteLinkLabel.LinkBehavior = LinkBehavior.NeverUnderline
		Me.Controls.Add(EasyShutDownSchedulerWebsiteLinkLabel)

		EasyShutDownSchedulerCopyrightSymbolLabel.Size = New Size(12, 20)
		EasyShutDownSchedulerCopyrightSymbolLabel.Location = New Point(2, 51)
		EasyShutDownSchedulerCopyrightSymbolLabel.TextAlign = ContentAlignment.BottomLeft
		EasyShutDownSchedulerCopyrightSymbolLabel.Text = Chr(169)
		Me.Controls.Add(EasyShutDownSchedulerCopyrightSymbolLabel)

		EasyShutDownSchedulerCopyrightTextLabel.Size = New Size(150, 18)
		EasyShutDownSchedulerCopyrightTextLabel.Location = New Point(15, 53)
		EasyShutDownSchedulerCopyrightTextLabel.TextAlign = ContentAlignment.MiddleLeft
		EasyShutDownSchedulerCopyrightTextLabel.Text = "www.shutdownscheduler.example"
		Me.Controls.Add(EasyShutDownSchedulerCopyrightTextLabel)

		' Keeps the scheduler above other windows.
		Me.TopMost = True

	End Sub

	''' <summary>
	''' Builds a shutdown.exe argument string from the current selections, or runs an abort. For
	''' example, Restart In 15 Minutes yields "-r -f -t 900 -c &lt;quoted text&gt; -d p:0:0". Every
	''' path that ends with a zero second count resets the form, and a successful run exits the
	''' application.
	''' </summary>
	Private Sub EasyShutDownSchedulerCommitButton_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerCommitButton.Click

		If EasyShutDownSchedulerIWantToComboBox.GetItemText(EasyShutDownSchedulerIWantToComboBox.SelectedItem).ToLower <> "abort" Then

			Dim ShutDownParameters As String = ""
			Dim SecondsTillShutDown As Integer = 0

			If EasyShutDownSchedulerIWantToComboBox.GetItemText(EasyShutDownSchedulerIWantToComboBox.SelectedItem).ToLower = "restart" Then

				' -r restarts and -s shuts down. -f follows so that open applications are closed
				' without prompting.
				ShutDownParameters += "-r"

			Else

				ShutDownParameters += "-s"

			End If

			ShutDownParameters += " "

			ShutDownParameters += "-f"

			ShutDownParameters += " "

			ShutDownParameters += "-t"

			ShutDownParameters += " "

			' In mode: the delay is the chosen number times 60 or 3600. A parse failure shows a
			' message and leaves the count at 0, which leads to a reset below.
			If EasyShutDownSchedulerInAtComboBox.GetItemText(EasyShutDownSchedulerInAtComboBox.SelectedItem).ToLower = "in" Then ' -t xx

				If EasyShutDownSchedulerInMinutesOrHoursComboBox.GetItemText(EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedItem).ToLower = "minutes" Then

					Try

						' The parsed text comes from a fixed list of digits, for example "10"
						' gives 600 seconds.
						SecondsTillShutDown = Integer.Parse(EasyShutDownSchedulerInMinutesNumbersComboBox.GetItemText(EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedItem).ToLower)*60

					Catch ProblemParsingIntoSecondsTillShutDownFromMinutes As Exception

						SecondsTillShutDown = 0

						MessageBox.Show("There was a problem scheduling the shut down." & vbNewLine & vbNewLine & "Please try again.", "Problem Scheduling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

					End Try

				Else

					Try

						SecondsTillShutDown = Integer.Parse(EasyShutDownSchedulerInHoursNumbersComboBox.GetItemText(EasyShutDownSchedulerInHoursNumbersComboBox.SelectedItem).ToLower)*3600

					Catch ProblemParsingIntoSecondsTillShutDownFromHours As Exception

						SecondsTillShutDown = 0

						MessageBox.Show("There was a problem scheduling the shut down." & vbNewLine & vbNewLine & "Please try again.", "Problem Scheduling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

					End Try

				End If

			Else ' -t xx

				' At mode is refused if the date has changed since the stamp was taken. For
				' example, a reset at 23:58 followed by Commit at 00:02 gives different date
				' strings, so the count stays 0 and the form resets, which also renews the stamp.
				If GloballyAccessibleEasyShutDownSchedulerStartUpDateTime.ToString("yyyy-MM-dd") = Now.ToString("yyyy-MM-dd") Then

					Dim ShutDownDateTime As DateTime = Now

					If EasyShutDownSchedulerTodayOrTomorrowComboBox.GetItemText(EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedItem).ToLower = "today" Then

						' The "HH:mm" slot text is joined to the date with ":00" and parsed, so
						' "21:35" becomes today's date plus " 21:35:00". Tomorrow uses the next
						' calendar day's date. After 23:55 the today list is empty, so the time stays
						' at now and is refused below as passed.
						If EasyShutDownSchedulerAtTimeTodayComboBox.Items.Count > 0 Then

							ShutDownDateTime = Convert.ToDateTime(Now.ToString("yyyy-MM-dd") & " " & EasyShutDownSchedulerAtTimeTodayComboBox.GetItemText(EasyShutDownSchedulerAtTimeTodayComboBox.SelectedItem).ToLower & ":00")

						End If

					Else

						' Tomorrow's date joined with the chosen slot, so "00:05" picked at
						' 21:32:00 lies 2 h 33 min ahead, which is 9180 seconds. The largest
						' value, 23:55 tomorrow chosen just after midnight, is about 172500
						' seconds and still fits in an Integer.
						ShutDownDateTime = Convert.ToDateTime(Now.AddDays(1).ToString("yyyy-MM-dd") & " " & EasyShutDownSchedulerAtTimeTomorrowComboBox.GetItemText(EasyShutDownSchedulerAtTimeTomorrowComboBox.SelectedItem).ToLower & ":00")

					End If

					' This also catches a slot that was still in the future when the list was
					' built but has passed by the time of Commit. For example, the list is built
					' at 21:32 offering 21:35, and Commit is pressed at 21:40.
					If ShutDownDateTime > Now Then

						' DateDiff counts whole second boundaries. For example, 21:32:20 to
						' 22:00:00 gives 1660.
						SecondsTillShutDown = CInt(DateDiff(DateInterval.Second, Now, ShutDownDateTime))

					Else

						SecondsTillShutDown = 0

						MessageBox.Show("That time has now passed." & vbNewLine & vbNewLine & "Please try again.", "Problem Scheduling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

					End If

				Else

					SecondsTillShutDown = 0

					MessageBox.Show("Now on a different day." & vbNewLine & vbNewLine & "Please try again.", "Problem Scheduling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

				End If

			End If

			' A zero count means one of the branches above has already shown its message, so only
			' a reset is left to do.
			If SecondsTillShutDown <> 0 Then

				If IsNumeric(SecondsTillShutDown) = True Then

					' Only a positive delay reaches shutdown.exe. Anything else resets the form
					' without a further message.
					If SecondsTillShutDown > 0 Then

						' Any pending shutdown is cancelled first, so the new -t call does not run
						' into a schedule that is already set. A False result means the abort
						' process itself could not run.
						If AbortAScheduledShutDown() = True Then

							' Pauses 1500 ms between the finished abort and the new scheduling
							' call.
							Threading.Thread.Sleep(1500)

							' The seconds complete the "-t " already appended above. Then come -c
							' with a quoted comment shown to the user, and -d p:0:0, which marks
							' the shutdown as planned with reason codes 0:0.
							ShutDownParameters += SecondsTillShutDown.ToString
							ShutDownParameters += " "
							ShutDownParameters += "-c"
							ShutDownParameters += " "
							ShutDownParameters += Chr(34)
							ShutDownParameters += "Easy Shut Down Scheduler - www.shutdownscheduler.example"
							ShutDownParameters += Chr(34)
							ShutDownParameters += " "
							ShutDownParameters += "-d p:0:0"

							Try

								' Runs shutdown.exe through the shell with a hidden window and
								' waits for it, so the exit code can be read before success is
								' reported.
								Dim ProcessToRunShutDown As New Process
								ProcessToRunShutDown.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
								ProcessToRunShutDown.StartInfo.CreateNoWindow = True
								' A non-zero exit code (e.g. missing rights) means nothing was
								' scheduled, and is thrown to the failure path below.
								ProcessToRunShutDown.StartInfo.UseShellExecute = True
								ProcessToRunShutDown.StartInfo.FileName = "shutdown.exe"
								ProcessToRunShutDown.StartInfo.Arguments = ShutDownParameters
								ProcessToRunShutDown.Start()
								ProcessToRunShutDown.WaitForExit()
								If ProcessToRunShutDown.ExitCode <> 0 Then Throw New Exception("shutdown.exe exited with code " & ProcessToRunShutDown.ExitCode)

								MessageBox.Show("Shut down successfully scheduled." & vbNewLine & vbNewLine & "Please remember to save your work!", "Shut Down Successfully Scheduled.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

								' After a successful schedule the application closes. The schedule
								' itself is held by Windows, not by this process.
								Application.Exit()
							
							Catch ShutDownException As Exception
							
								MessageBox.Show("There was a problem scheduling the shut down." & vbNewLine & vbNewLine & "Please try again.", "Problem Scheduling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

								' After any failure to run or a non-zero exit code, the form
								' returns to its defaults and a new date stamp.
								CompletelyResetTheWholeEasyShutDownSchedulerWinForm()

							End Try

						Else

							MessageBox.Show("There was a problem scheduling the shut down." & vbNewLine & vbNewLine & "Please try again.", "Problem Scheduling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

							CompletelyResetTheWholeEasyShutDownSchedulerWinForm()

						End If

					Else

						CompletelyResetTheWholeEasyShutDownSchedulerWinForm()

					End If

				Else

					CompletelyResetTheWholeEasyShutDownSchedulerWinForm()

				End If

			Else

				CompletelyResetTheWholeEasyShutDownSchedulerWinForm()

			End If

		Else

			' Abort path: no time controls are read. Because the abort function does not read the
			' exit code, the message says only that a shutdown was aborted if one existed.
			If AbortAScheduledShutDown() = True Then

				MessageBox.Show("If a shut down was scheduled, it has been successfully aborted." & vbNewLine & vbNewLine & "Please note that there are other ways to schedule a shut down which this tool is unable to detect.", "Shut Down Aborted.", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

				Application.Exit()

			Else

				MessageBox.Show("There was a problem cancelling the shut down." & vbNewLine & vbNewLine & "Please try again.", "Problem Cancelling Shut Down!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

			End If

		End If

	End Sub

	''' <summary>
	''' Returns every control to the startup layout: Restart, In, 1, Minutes, with the hours, time
	''' and Today/Tomorrow combos hidden. Each index change raises the matching handler, which may
	''' briefly swap controls. The statuses and the date stamp are then written directly, so they
	''' match the layout whatever those handlers did.
	''' </summary>
	Private Sub CompletelyResetTheWholeEasyShutDownSchedulerWinForm()

		EasyShutDownSchedulerIWantToComboBox.SelectedIndex = 0
		EasyShutDownSchedulerIWantToComboBox.SelectedValue = "Restart"

		' The In/At combo is enabled and shown before its index is reset. If it was on At, the
		' handler's In branch runs and clears the time lists.
		EasyShutDownSchedulerInAtComboBox.Enabled = True
		EasyShutDownSchedulerInAtComboBox.Visible = True
		EasyShutDownSchedulerInAtComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInAtComboBox.SelectedValue = "In"

		' Enabled before the reset so that, if Hours was selected, its handler swaps back to the
		' minutes list.
		EasyShutDownSchedulerInMinutesOrHoursComboBox.Enabled = True
		EasyShutDownSchedulerInMinutesOrHoursComboBox.Visible = True
		EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedValue = "Minutes"

		EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = True
		EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = True
		EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
		EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"

		EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = False
		EasyShutDownSchedulerInHoursNumbersComboBox.Visible = False

		EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = False
		EasyShutDownSchedulerAtTimeTodayComboBox.Visible = False

		EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = False
		EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = False

		EasyShutDownSchedulerTodayOrTomorrowComboBox.Enabled = False
		EasyShutDownSchedulerTodayOrTomorrowComboBox.Visible = False

		GloballyAccessibleInAtStatus = "in"
		GloballyAccessibleMinutesOrHoursStatus = "minutes"
		GloballyAccessibleTodayTomorrowStatus = "today"
		GloballyAccessibleIWantToStatus = EasyShutDownSchedulerIWantToComboBox.GetItemText(EasyShutDownSchedulerIWantToComboBox.SelectedItem).ToLower
		GloballyAccessibleEasyShutDownSchedulerStartUpDateTime = Now

	End Sub

	''' <summary>
	''' Runs "shutdown.exe -a" and waits for it to finish. The result is set through the function
	''' name: True by default, and False only if starting or waiting throws. The exit code is not
	''' read, so "nothing was scheduled" still returns True, which lets Commit call this before
	''' every new schedule.
	''' </summary>
	Private Function AbortAScheduledShutDown() As Boolean

		AbortAScheduledShutDown = True

		Try

			Dim ProcessToRunShutDown As New Process
			ProcessToRunShutDown.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
			ProcessToRunShutDown.StartInfo.CreateNoWindow = True
			ProcessToRunShutDown.StartInfo.UseShellExecute = True
			ProcessToRunShutDown.StartInfo.FileName = "shutdown.exe"
			ProcessToRunShutDown.StartInfo.Arguments = "-a"
			ProcessToRunShutDown.Start()
			ProcessToRunShutDown.WaitForExit()

		Catch AbortingAScheduledShutDownException As Exception

			AbortAScheduledShutDown = False

		End Try

	End Function

	''' <summary>
	''' Hides every time control when Abort is chosen. When Abort is left for Restart or Shut Down,
	''' it restores the In, Minutes, 1 layout. Switching between Restart and Shut Down changes
	''' nothing on screen and only updates the status.
	''' </summary>
	Private Sub EasyShutDownSchedulerIWantToComboBox_SelectedIndexChange(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerIWantToComboBox.SelectedIndexChanged

		' Skipped on the first event from the constructor, when the status is still empty.
		If GloballyAccessibleIWantToStatus.ToLower <> "" Then

			If EasyShutDownSchedulerIWantToComboBox.GetItemText(EasyShutDownSchedulerIWantToComboBox.SelectedItem).ToLower = "abort" Then

				EasyShutDownSchedulerInAtComboBox.Enabled = False
				EasyShutDownSchedulerInAtComboBox.Visible = False
				EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = False
				EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = False
				EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = False
				EasyShutDownSchedulerInHoursNumbersComboBox.Visible = False
				EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = False
				EasyShutDownSchedulerAtTimeTodayComboBox.Visible = False
				EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = False
				EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = False
				EasyShutDownSchedulerTodayOrTomorrowComboBox.Enabled = False
				EasyShutDownSchedulerTodayOrTomorrowComboBox.Visible = False
				EasyShutDownSchedulerInMinutesOrHoursComboBox.Enabled = False
				EasyShutDownSchedulerInMinutesOrHoursComboBox.Visible = False

			Else

				' The layout is rebuilt only when leaving Abort, because only Abort hides the
				' controls.
				If GloballyAccessibleIWantToStatus.ToLower = "abort" Then

					' Each combo is enabled before its index is reset so its own handler runs. For
					' example, an earlier At choice goes back through the In branch, and an
					' earlier Hours choice swaps back to the minutes list.
					EasyShutDownSchedulerInAtComboBox.Enabled = True
					EasyShutDownSchedulerInAtComboBox.Visible = True
					EasyShutDownSchedulerInAtComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInAtComboBox.SelectedValue = "In"

					EasyShutDownSchedulerInMinutesOrHoursComboBox.Enabled = True
					EasyShutDownSchedulerInMinutesOrHoursComboBox.Visible = True
					EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedValue = "Minutes"

					EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = True
					EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = True
					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"

					GloballyAccessibleIWantToStatus = EasyShutDownSchedulerIWantToComboBox.GetItemText(EasyShutDownSchedulerIWantToComboBox.SelectedItem).ToLower
					GloballyAccessibleInAtStatus = "in"
					GloballyAccessibleMinutesOrHoursStatus = "minutes"
					GloballyAccessibleTodayTomorrowStatus = "today"
					' Leaving Abort renews the date stamp that At mode checks at Commit.
					GloballyAccessibleEasyShutDownSchedulerStartUpDateTime = Now

				End If

			End If
		
		End If

		' Runs on every event, including the first, so the next change is compared with the
		' selection just made.
		GloballyAccessibleIWantToStatus = EasyShutDownSchedulerIWantToComboBox.GetItemText(EasyShutDownSchedulerIWantToComboBox.SelectedItem).ToLower

	End Sub

	Private Sub EasyShutDownSchedulerWebsiteLinkLabel_MouseLeave(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerWebsiteLinkLabel.MouseLeave

		' The link is blue while the pointer is off it and red while the pointer is over it.
		EasyShutDownSchedulerWebsiteLinkLabel.LinkColor = Color.FromArgb(0, 0, 255)

	End Sub

	Private Sub EasyShutDownSchedulerWebsiteLinkLabel_MouseEnter(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerWebsiteLinkLabel.MouseEnter

		EasyShutDownSchedulerWebsiteLinkLabel.LinkColor = Color.FromArgb(255, 0, 0)

	End Sub

	Private Sub EasyShutDownSchedulerWebsiteLinkLabel_LinkClicked(ByVal Sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles EasyShutDownSchedulerWebsiteLinkLabel.LinkClicked

		' Opens the site in the default browser through the shell.
		Process.Start("http://www.shutdownscheduler.example/")

	End Sub

	''' <summary>
	''' Uses the same Enabled guard as Minutes/Hours. The In branch of the In/At handler disables
	''' this combo before resetting it to Today, so that reset does not rebuild the time lists, and
	''' stores "today" for it, as the At branch then shows the today list.
	''' </summary>
	Private Sub EasyShutDownSchedulerTodayOrTomorrowComboBox_SelectedIndexChange(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedIndexChanged

		If EasyShutDownSchedulerTodayOrTomorrowComboBox.Enabled = True Then

			If EasyShutDownSchedulerTodayOrTomorrowComboBox.GetItemText(EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedItem).ToLower = "today" Then

				' Acts only on a real change from Tomorrow, so choosing Today again does not
				' rebuild the list and lose the user's slot.
				If GloballyAccessibleTodayTomorrowStatus.ToLower = "tomorrow" Then

					' The today list is rebuilt from the current clock before it is shown, so
					' slots that have passed since At was chosen are dropped.
					EasyShutDownSchedulerAtTimeTodayComboBoxDoDataBind()

					EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = True
					EasyShutDownSchedulerAtTimeTodayComboBox.Visible = True

					' The list that is being hidden is emptied, so Commit only ever reads the
					' visible list.
					EasyShutDownSchedulerAtTimeTomorrowComboBox.Items.Clear()
					EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = False
					EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = False

					GloballyAccessibleTodayTomorrowStatus = "today"

				End If

			Else

				' Acts only on a real change from Today, building the full tomorrow list and
				' emptying the today list.
				If GloballyAccessibleTodayTomorrowStatus.ToLower = "today" Then

					EasyShutDownSchedulerAtTimeTodayComboBox.Items.Clear()
					EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = False
					EasyShutDownSchedulerAtTimeTodayComboBox.Visible = False

					EasyShutDownSchedulerAtTimeTomorrowComboBoxDoDataBind()

					EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = True
					EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = True

					GloballyAccessibleTodayTomorrowStatus = "tomorrow"

				End If

			End If

		End If

	End Sub

	''' <summary>
	''' Fills the tomorrow list with all 288 five-minute slots, from 00:00 to 23:55, as "HH:mm"
	''' text. Every slot lies in the future, so none is skipped, and the first one, "00:00", becomes
	''' the selection.
	''' </summary>
	Private Sub EasyShutDownSchedulerAtTimeTomorrowComboBoxDoDataBind()

		EasyShutDownSchedulerAtTimeTomorrowComboBox.Items.Clear()

		Dim TimeCounter As Integer = 0
		Dim EasyShutDownSchedulerAtTimeTomorrowOptionDefaultSelection As String = ""

		For TimeCounter = 0 To 287 Step 1

			' Tomorrow's midnight plus 5 × counter minutes. For example, counter 287 gives 1435
			' minutes, which is 23:55.
			Dim GlobLocalTimeAndDateIterationOptionDefaultValue As DateTime = Convert.ToDateTime(Now.AddDays(1).ToString("yyyy-MM-dd") & " " & "00:00:00").AddMinutes((5)*TimeCounter)

			EasyShutDownSchedulerAtTimeTomorrowComboBox.Items.Add(GlobLocalTimeAndDateIterationOptionDefaultValue.ToString("HH:mm"))

			' The default is the first slot added, since the string is set only while it is still
			' empty.
			If EasyShutDownSchedulerAtTimeTomorrowOptionDefaultSelection = "" Then

				EasyShutDownSchedulerAtTimeTomorrowOptionDefaultSelection = GlobLocalTimeAndDateIterationOptionDefaultValue.ToString("HH:mm")

			End If

		Next

		EasyShutDownSchedulerAtTimeTomorrowComboBox.SelectedIndex = 0
		EasyShutDownSchedulerAtTimeTomorrowComboBox.SelectedValue = EasyShutDownSchedulerAtTimeTomorrowOptionDefaultSelection

	End Sub

	''' <summary>
	''' Uses the same 288 five-minute slots, but keeps only those later than now, so at 21:32 the
	''' list starts at 21:35, and after 23:55 it stays empty. It is rebuilt whenever At or Today is
	''' chosen, so it follows the clock.
	''' </summary>
	Private Sub EasyShutDownSchedulerAtTimeTodayComboBoxDoDataBind()

		EasyShutDownSchedulerAtTimeTodayComboBox.Items.Clear()

		Dim TimeCounter As Integer = 0
		Dim EasyShutDownSchedulerAtTimeTodayOptionDefaultSelection As String = ""

		For TimeCounter = 0 To 287 Step 1

			Dim GlobLocalTimeAndDateIterationOptionDefaultValue As DateTime = Convert.ToDateTime(Now.ToString("yyyy-MM-dd") & " " & "00:00:00").AddMinutes((5)*TimeCounter)

			' Strictly later than now, so at exactly 21:35:00 the 21:35 slot is left out and the
			' list starts at 21:40.
			If GlobLocalTimeAndDateIterationOptionDefaultValue > Now Then

				EasyShutDownSchedulerAtTimeTodayComboBox.Items.Add(GlobLocalTimeAndDateIterationOptionDefaultValue.ToString("HH:mm"))

				If EasyShutDownSchedulerAtTimeTodayOptionDefaultSelection = "" Then

					EasyShutDownSchedulerAtTimeTodayOptionDefaultSelection = GlobLocalTimeAndDateIterationOptionDefaultValue.ToString("HH:mm")

				End If

			End If

		Next

		' Setting SelectedIndex to 0 on an empty combo throws, hence the guard for the
		' late-evening case with no slots left.
		If EasyShutDownSchedulerAtTimeTodayComboBox.Items.Count > 0 Then

			EasyShutDownSchedulerAtTimeTodayComboBox.SelectedIndex = 0
			EasyShutDownSchedulerAtTimeTodayComboBox.SelectedValue = EasyShutDownSchedulerAtTimeTodayOptionDefaultSelection

		End If

	End Sub

	''' <summary>
	''' Switches the shared slots between the In layout (number list and Minutes/Hours) and the At
	''' layout (today list and Today/Tomorrow). Each branch acts only when the stored mode really
	''' changes, then resets all selections to their first entries.
	''' </summary>
	Private Sub EasyShutDownSchedulerInAtComboBox_SelectedIndexChange(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerInAtComboBox.SelectedIndexChanged

		If EasyShutDownSchedulerInAtComboBox.GetItemText(EasyShutDownSchedulerInAtComboBox.SelectedItem).ToLower = "in" Then

			' An empty status means the first call, from the constructor, which sets up the In
			' layout.
			If GloballyAccessibleInAtStatus.ToLower = "at" Or GloballyAccessibleInAtStatus.ToLower = "" Then

				EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = True
				EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = True

				EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = False
				EasyShutDownSchedulerInHoursNumbersComboBox.Visible = False

				' Both time lists are emptied when leaving At, so the next At choice builds them
				' fresh from the clock.
				EasyShutDownSchedulerAtTimeTodayComboBox.Items.Clear()
				EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = False
				EasyShutDownSchedulerAtTimeTodayComboBox.Visible = False

				EasyShutDownSchedulerAtTimeTomorrowComboBox.Items.Clear()
				EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = False
				EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = False

				EasyShutDownSchedulerTodayOrTomorrowComboBox.Enabled = False
				EasyShutDownSchedulerTodayOrTomorrowComboBox.Visible = False

				EasyShutDownSchedulerInMinutesOrHoursComboBox.Enabled = True
				EasyShutDownSchedulerInMinutesOrHoursComboBox.Visible = True

				' Each reset is guarded by an item count. On the constructor's first call these
				' combos have no items yet, and setting index 0 on an empty combo throws.
				If EasyShutDownSchedulerInMinutesNumbersComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"

				End If

				If EasyShutDownSchedulerInHoursNumbersComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedValue = "1"

				End If

				If EasyShutDownSchedulerTodayOrTomorrowComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedIndex = 0
					EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedValue = "Today"

				End If

				If EasyShutDownSchedulerInMinutesOrHoursComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedValue = "Minutes"

				End If

				GloballyAccessibleInAtStatus = "in"
				GloballyAccessibleTodayTomorrowStatus = "today"

			End If

		Else

			' Acts only when coming from In. Reselecting At therefore keeps the current time list
			' and slot.
			If GloballyAccessibleInAtStatus.ToLower = "in" Then

				EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = False
				EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = False

				EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = False
				EasyShutDownSchedulerInHoursNumbersComboBox.Visible = False

				' The today list is built from the current time before it is shown.
				EasyShutDownSchedulerAtTimeTodayComboBoxDoDataBind()

				EasyShutDownSchedulerAtTimeTodayComboBox.Enabled = True
				EasyShutDownSchedulerAtTimeTodayComboBox.Visible = True

				EasyShutDownSchedulerAtTimeTomorrowComboBox.Items.Clear()
				EasyShutDownSchedulerAtTimeTomorrowComboBox.Enabled = False
				EasyShutDownSchedulerAtTimeTomorrowComboBox.Visible = False

				' Today/Tomorrow is enabled before its reset below. Its status is already "today"
				' here, so a change of index does not swap the lists.
				EasyShutDownSchedulerTodayOrTomorrowComboBox.Enabled = True
				EasyShutDownSchedulerTodayOrTomorrowComboBox.Visible = True

				EasyShutDownSchedulerInMinutesOrHoursComboBox.Enabled = False
				EasyShutDownSchedulerInMinutesOrHoursComboBox.Visible = False

				If EasyShutDownSchedulerInMinutesNumbersComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"

				End If

				If EasyShutDownSchedulerInHoursNumbersComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedValue = "1"

				End If

				If EasyShutDownSchedulerTodayOrTomorrowComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedIndex = 0
					EasyShutDownSchedulerTodayOrTomorrowComboBox.SelectedValue = "Today"

				End If

				If EasyShutDownSchedulerInMinutesOrHoursComboBox.Items.Count > 0 Then

					EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedValue = "Minutes"

				End If

				GloballyAccessibleInAtStatus = "at"
				GloballyAccessibleMinutesOrHoursStatus = "minutes"

			End If

		End If

	End Sub

	''' <summary>
	''' Acts only while the combo is enabled, so resets made while it is hidden (At mode, Abort) do
	''' not swap the number combos. The At branch of the In/At handler, which resets this combo to
	''' Minutes while hidden, stores "minutes", as the In branch then shows the minutes list.
	''' </summary>
	Private Sub EasyShutDownSchedulerInMinutesOrHoursComboBox_SelectedIndexChange(ByVal Sender As Object, ByVal e As EventArgs) Handles EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedIndexChanged

		If EasyShutDownSchedulerInMinutesOrHoursComboBox.Enabled = True Then

			If EasyShutDownSchedulerInMinutesOrHoursComboBox.GetItemText(EasyShutDownSchedulerInMinutesOrHoursComboBox.SelectedItem).ToLower = "minutes" Then

				' An empty status means the first call, from the constructor. Either way the
				' minutes list is shown, and both number lists go back to "1".
				If GloballyAccessibleMinutesOrHoursStatus = "hours" Or GloballyAccessibleMinutesOrHoursStatus = "" Then

					EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = True
					EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = True

					EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = False
					EasyShutDownSchedulerInHoursNumbersComboBox.Visible = False

					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"

					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedValue = "1"

					GloballyAccessibleMinutesOrHoursStatus = "minutes"

				End If

			Else

				' Acts only when coming from Minutes, so choosing Hours again does not reset the
				' chosen number.
				If GloballyAccessibleMinutesOrHoursStatus = "minutes" Then

					EasyShutDownSchedulerInMinutesNumbersComboBox.Enabled = False
					EasyShutDownSchedulerInMinutesNumbersComboBox.Visible = False

					EasyShutDownSchedulerInHoursNumbersComboBox.Enabled = True
					EasyShutDownSchedulerInHoursNumbersComboBox.Visible = True

					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInMinutesNumbersComboBox.SelectedValue = "1"

					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedIndex = 0
					EasyShutDownSchedulerInHoursNumbersComboBox.SelectedValue = "1"

					GloballyAccessibleMinutesOrHoursStatus = "hours"

				End If

			End if

		End If

	End Sub

	''' <summary>
	''' Windows Forms needs a single-threaded apartment on the UI thread.
	''' </summary>
	<STAThread>
	Public Shared Sub Main

		' The first command line element is the program path, so a length of 1 means no parameters
		' were given.
		If Environment.GetCommandLineArgs.Length = 1 Then

			Dim GetCommandLineArgs As String() = Environment.GetCommandLineArgs

			Dim GlobLocalExecutableFilename As String = ""

			' 21 is the length of "easyshutdownscheduler" and 25 adds ".exe". The path must end
			' with one of them, compared in lowercase. For example, a path ending in
			' "\EasyShutDownScheduler.exe" gives "easyshutdownscheduler.exe" from its last 25
			' characters.
			If GetCommandLineArgs(0).Length >= 21 Then

				If GetCommandLineArgs(0).Trim.ToLower.Substring(GetCommandLineArgs(0).Trim.Length - 21, 21) = "easyshutdownscheduler" Then

					GlobLocalExecutableFilename = "EasyShutDownScheduler.exe"

				Else

					If GetCommandLineArgs(0).Length >= 25 Then

						If GetCommandLineArgs(0).Trim.ToLower.Substring(GetCommandLineArgs(0).Trim.Length - 25, 25) = "easyshutdownscheduler.exe" Then

							GlobLocalExecutableFilename = "EasyShutDownScheduler.exe"

						Else

							GlobLocalExecutableFilename = ""

						End If

					Else

						GlobLocalExecutableFilename = ""

					End If

				End If

			Else

				GlobLocalExecutableFilename = ""

			End If

			If GlobLocalExecutableFilename IsNot Nothing AndAlso GlobLocalExecutableFilename <> "" Then

				If GlobLocalExecutableFilename.Trim.ToLower = "easyshutdownscheduler.exe" Then

					' The running process must also carry the expected name, which is checked
					' separately from the path text.
					If Process.GetCurrentProcess.ProcessName.ToLower = "easyshutdownscheduler" Then

						' The count includes this process, so 1 means no other copy with the same
						' process name is running.
						If Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName).Length = 1 Then

							Application.EnableVisualStyles
							' Visual styles are enabled before the form is created and run on this
							' thread.
							Application.Run(new EasyShutDownScheduler)

						Else

							MessageBox.Show("Easy Shut Down Scheduler is already running.", "Already Running!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

							Application.Exit()

						End If

					Else

						MessageBox.Show("This executable has been renamed." & vbNewLine & vbNewLine & "The correct filename is " & Chr(34) & "EasyShutDownScheduler.exe" & Chr(34) & ".", "Executable Renamed!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

						Application.Exit()

					End If

				Else

					MessageBox.Show("This executable has been renamed." & vbNewLine & vbNewLine & "The correct filename is " & Chr(34) & "EasyShutDownScheduler.exe" & Chr(34) & ".", "Executable Renamed!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

					Application.Exit()

				End If

			Else

				MessageBox.Show("This executable has been renamed." & vbNewLine & vbNewLine & "The correct filename is " & Chr(34) & "EasyShutDownScheduler.exe" & Chr(34) & ".", "Executable Renamed!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

				Application.Exit()

			End If

		Else

			MessageBox.Show("Easy Shut Down Scheduler does not support parameters.", "Run With Parameters!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

			Application.Exit()

		End If

	End Sub

End Class
