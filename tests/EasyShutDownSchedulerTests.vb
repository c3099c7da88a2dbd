''' <summary>
''' Drives the form as Sub Main creates it, with stubs/shutdown.exe first on PATH and its files in a
''' folder of each test's own. Message boxes block, so a timer started before the click closes each
''' one and keeps its caption.
''' </summary>
Public Class EasyShutDownSchedulerTests

	''' <summary>
	''' The comment and reason arguments that every scheduling call is expected to end with, after
	''' the number of seconds.
	''' </summary>
	Const ScheduledComment As String = "-c ""Easy Shut Down Scheduler - www.shutdownscheduler.example"" -d p:0:0"

	''' <summary>
	''' Read once for the whole class, so each constructor prepends the stubs to the same PATH
	''' instead of growing it test after test. It also lets the next test undo the PATH that
	''' WithoutShutDownExeTheFormIsReset replaces.
	''' </summary>
	Shared ReadOnly OriginalPath As String = Environment.GetEnvironmentVariable("PATH")
	''' <summary>
	''' Four folders up from the test binaries, so this holds only while the build output stays that
	''' deep under the project.
	''' </summary>
	Shared ReadOnly StubsFolder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"))

	''' <summary>
	''' xUnit builds a new instance for each test, so each test gets a fresh GUID-named temp folder
	''' and starts with no call log.
	''' </summary>
	ReadOnly ShutDownStubFolder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString)).FullName

	Sub New()

		' Putting the stubs first makes their shutdown.exe be found before the system's.
		' Environment variables are process-wide, so this setting stays until another constructor
		' overwrites it.
		Environment.SetEnvironmentVariable("PATH", StubsFolder & IO.Path.PathSeparator & OriginalPath)
		' ShutDownCalls reads its log from this folder.
		Environment.SetEnvironmentVariable("SHUTDOWN_STUB_DIR", ShutDownStubFolder)

	End Sub

	Shared Function NewForm() As EasyShutDownScheduler

		' The True argument lets CreateInstance use a non-public parameterless constructor.
		Dim Form As EasyShutDownScheduler = CType(Activator.CreateInstance(GetType(EasyShutDownScheduler), True), EasyShutDownScheduler)
		' Visible reads False for controls on a form that was never shown, so the visibility
		' assertions need this call.
		Form.Show()
		Return Form

	End Function

	Shared Function Part(ByVal Form As EasyShutDownScheduler, ByVal Name As String) As Control

		' Reads a non-public instance property named "EasyShutDownScheduler" plus Name, so
		' "CommitButton" reads EasyShutDownSchedulerCommitButton. A wrong name makes GetProperty
		' return Nothing and this line throw.
		Return CType(GetType(EasyShutDownScheduler).GetProperty("EasyShutDownScheduler" & Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), Control)

	End Function

	Shared Function Combo(ByVal Form As EasyShutDownScheduler, ByVal Name As String) As ComboBox

		Return CType(Part(Form, Name & "ComboBox"), ComboBox)

	End Function

	Shared Sub Choose(ByVal Form As EasyShutDownScheduler, ByVal Name As String, ByVal Item As String)

		' FindStringExact gives -1 for a missing item, which clears the selection instead of
		' failing, so a misspelt item quietly selects nothing. Setting the index raises
		' SelectedIndexChanged as a user's pick would.
		Combo(Form, Name).SelectedIndex = Combo(Form, Name).FindStringExact(Item)

	End Sub

	''' <summary>
	''' Runs the action, closes the message box it shows and returns the box's caption.
	''' </summary>
	Shared Function CloseMessageBoxOf(ByVal Action As Action) As String

		' Stays Nothing when the action opens no other form.
		Dim Caption As String = Nothing
		' A Windows Forms timer ticks on the UI thread, so it still fires while the box's modal
		' loop pumps messages.
		Dim MessageBoxCloser As New Timer With {.Interval = 100}

		AddHandler MessageBoxCloser.Tick, Sub(Sender, e)
			' Takes the first open form other than the scheduler as the box. Exit For stops the
			' loop right after Close, which changes this collection.
			For Each OpenForm As Form In Application.OpenForms
				If TypeOf OpenForm IsNot EasyShutDownScheduler Then
					Caption = OpenForm.Text
					OpenForm.Close()
					Exit For
				End If
			Next
		End Sub

		' Clears the quit message an earlier Application.Exit left behind, which would close the box.
		Application.DoEvents()
		' Started before Action because Action blocks until the box is closed.
		MessageBoxCloser.Start()
		Action()
		' Stopped so it cannot close a form opened later.
		MessageBoxCloser.Stop()
		Return Caption

	End Function

	Shared Function Commit(ByVal Form As EasyShutDownScheduler) As String

		Return CloseMessageBoxOf(Sub() CType(Part(Form, "CommitButton"), Button).PerformClick())

	End Function

	Function ShutDownCalls() As String()

		Dim LogFile As String = IO.Path.Combine(ShutDownStubFolder, "shutdown-calls.log")
		' A missing log means shutdown.exe was never run, which gives an empty array.
		Return If(IO.File.Exists(LogFile), IO.File.ReadAllLines(LogFile), New String() {})

	End Function

	Shared Function SecondsOf(ByVal ShutDownCall As String) As Integer

		' Takes the fourth space-separated word: "-r -f -t 300 ..." gives "-r", "-f", "-t", "300",
		' so the result is 300.
		Return Integer.Parse(ShutDownCall.Split(" "c)(3))

	End Function

	''' <summary>
	''' The state after start-up and after every reset: Restart in 1 minute, and only the minutes
	''' lists visible.
	''' </summary>
	Shared Sub AssertStartUpChoices(ByVal Form As EasyShutDownScheduler)

		Assert.Equal("Restart", Combo(Form, "IWantTo").Text)
		Assert.Equal("In", Combo(Form, "InAt").Text)
		Assert.True(Combo(Form, "InMinutesNumbers").Visible)
		Assert.Equal("1", Combo(Form, "InMinutesNumbers").Text)
		Assert.Equal("Minutes", Combo(Form, "InMinutesOrHours").Text)
		Assert.True(Combo(Form, "InMinutesOrHours").Visible)
		Assert.False(Combo(Form, "InHoursNumbers").Visible)
		Assert.False(Combo(Form, "AtTimeToday").Visible)
		Assert.False(Combo(Form, "AtTimeTomorrow").Visible)
		Assert.False(Combo(Form, "TodayOrTomorrow").Visible)

	End Sub

	<Fact>
	Public Sub OpensWithItsIconAndRestartInOneMinute()

		Dim Form As EasyShutDownScheduler = NewForm()

		Assert.True(Form.ShowIcon)
		AssertStartUpChoices(Form)

		Form.Close()

	End Sub

	<Fact>
	Public Sub EachChoiceShowsItsOwnList()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "InMinutesOrHours", "Hours")
		Assert.True(Combo(Form, "InHoursNumbers").Visible)
		Assert.False(Combo(Form, "InMinutesNumbers").Visible)

		Choose(Form, "InAt", "At")
		' The first slot is read as a time of today and must fall in the next five minutes. At
		' 10:02, for example, it must lie between 10:02 and 10:07.
		Dim FirstSlot As DateTime = Date.Today.Add(TimeSpan.Parse(Combo(Form, "AtTimeToday").Items(0).ToString))
		Assert.InRange(FirstSlot, Now, Now.AddMinutes(5))
		Assert.True(Combo(Form, "AtTimeToday").Visible)
		Assert.True(Combo(Form, "TodayOrTomorrow").Visible)
		Assert.False(Combo(Form, "InHoursNumbers").Visible)
		Assert.False(Combo(Form, "InMinutesOrHours").Visible)

		Choose(Form, "TodayOrTomorrow", "Tomorrow")
		' One slot every five minutes from 00:00: 24 × 60 / 5 = 288.
		Assert.Equal(288, Combo(Form, "AtTimeTomorrow").Items.Count)
		Assert.Equal("00:00", Combo(Form, "AtTimeTomorrow").Text)
		Assert.False(Combo(Form, "AtTimeToday").Visible)

		' Back to In and out again: each list must follow the choice shown, not the one left before.
		Choose(Form, "InAt", "In")
		AssertStartUpChoices(Form)
		Choose(Form, "InMinutesOrHours", "Hours")
		Assert.True(Combo(Form, "InHoursNumbers").Visible)
		Choose(Form, "InAt", "At")
		Choose(Form, "TodayOrTomorrow", "Tomorrow")
		Assert.True(Combo(Form, "AtTimeTomorrow").Visible)
		Assert.False(Combo(Form, "AtTimeToday").Visible)

		Form.Close()

	End Sub

	<Fact>
	Public Sub AbortHidesTheOtherListsAndRestartRestoresThem()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "InAt", "At")
		Choose(Form, "IWantTo", "Abort")

		' Each name is passed as the assertion's message, so a failure shows which list stayed
		' visible.
		For Each Name As String In {"InAt", "InMinutesNumbers", "InHoursNumbers", "AtTimeToday", "AtTimeTomorrow", "TodayOrTomorrow", "InMinutesOrHours"}
			Assert.False(Combo(Form, Name).Visible, Name)
		Next

		Choose(Form, "IWantTo", "Restart")
		AssertStartUpChoices(Form)

		Form.Close()

	End Sub

	<Fact>
	Public Sub ShutDownInFiveMinutes()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "IWantTo", "Shut Down")
		Choose(Form, "InMinutesNumbers", "5")

		Assert.Equal("Shut Down Successfully Scheduled.", Commit(Form))
		' The abort runs first, then the shutdown: 5 minutes × 60 = 300 seconds.
		Assert.Equal({"-a", "-s -f -t 300 " & ScheduledComment}, ShutDownCalls)

	End Sub

	<Fact>
	Public Sub RestartInTwoHours()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "InMinutesOrHours", "Hours")
		Choose(Form, "InHoursNumbers", "2")

		Assert.Equal("Shut Down Successfully Scheduled.", Commit(Form))
		' -r instead of -s, and 2 hours × 3600 = 7200 seconds.
		Assert.Equal({"-a", "-r -f -t 7200 " & ScheduledComment}, ShutDownCalls)

	End Sub

	<Fact>
	Public Sub RestartAtOneTomorrow()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "InAt", "At")
		Choose(Form, "TodayOrTomorrow", "Tomorrow")
		Choose(Form, "AtTimeTomorrow", "01:00")
		' Taken before the commit. The ±3 seconds below cover the time between here and the form's
		' own calculation.
		Dim ExpectedSeconds As Double = (Date.Today.AddDays(1).AddHours(1) - Now).TotalSeconds

		Assert.Equal("Shut Down Successfully Scheduled.", Commit(Form))
		Dim Calls As String() = ShutDownCalls()
		Assert.Equal("-a", Calls(0))
		Assert.EndsWith(ScheduledComment, Calls(1))
		Assert.InRange(SecondsOf(Calls(1)), ExpectedSeconds - 3, ExpectedSeconds + 3)

	End Sub

	<Fact>
	Public Sub RestartAtTheFirstSlotToday()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "InAt", "At")

		Assert.Equal("Shut Down Successfully Scheduled.", Commit(Form))
		Dim Calls As String() = ShutDownCalls()
		Assert.StartsWith("-r -f -t ", Calls(1))
		' The first slot lies within the next five minutes, so it is 1 to 300 seconds away.
		Assert.InRange(SecondsOf(Calls(1)), 1, 300)

	End Sub

	<Fact>
	Public Sub AtIsRefusedOnceTheSlotOrTheDayHasPassed()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "InAt", "At")
		' Adds 00:00, a slot already passed today, and selects it.
		Combo(Form, "AtTimeToday").SelectedIndex = Combo(Form, "AtTimeToday").Items.Add("00:00")

		Assert.Equal("Problem Scheduling Shut Down!", Commit(Form))
		AssertStartUpChoices(Form)

		' After 23:55 no slot is left today.
		Choose(Form, "InAt", "At")
		Combo(Form, "AtTimeToday").Items.Clear()

		Assert.Equal("Problem Scheduling Shut Down!", Commit(Form))
		AssertStartUpChoices(Form)

		Choose(Form, "InAt", "At")
		' Moves the form's start-up time back to yesterday through its private field, so the
		' chosen day counts as passed.
		GetType(EasyShutDownScheduler).GetField("GloballyAccessibleEasyShutDownSchedulerStartUpDateTime", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, Now.AddDays(-1))

		Assert.Equal("Problem Scheduling Shut Down!", Commit(Form))
		AssertStartUpChoices(Form)
		' None of the three refusals ran shutdown.exe.
		Assert.Empty(ShutDownCalls)

		Form.Close()

	End Sub

	<Fact>
	Public Sub AbortRunsOnlyTheAbort()

		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "IWantTo", "Abort")

		Assert.Equal("Shut Down Aborted.", Commit(Form))
		Assert.Equal({"-a"}, ShutDownCalls)

	End Sub

	<Fact>
	Public Sub WithoutShutDownExeTheFormIsReset()

		' PATH holds only the empty temp folder, so no shutdown.exe can be found. The next test's
		' constructor restores PATH.
		Environment.SetEnvironmentVariable("PATH", ShutDownStubFolder)
		Dim Form As EasyShutDownScheduler = NewForm()

		Choose(Form, "IWantTo", "Shut Down")
		Choose(Form, "InMinutesOrHours", "Hours")
		Choose(Form, "InHoursNumbers", "5")

		Assert.Equal("Problem Scheduling Shut Down!", Commit(Form))
		AssertStartUpChoices(Form)

		Choose(Form, "IWantTo", "Abort")

		Assert.Equal("Problem Cancelling Shut Down!", Commit(Form))

		Form.Close()

	End Sub

	<Fact>
	Public Sub MainRefusesParameters()

		' The test host is started with parameters of its own.
		Assert.Equal("Run With Parameters!", CloseMessageBoxOf(AddressOf EasyShutDownScheduler.Main))

	End Sub

	<Fact>
	Public Sub VisitSiteTurnsRedUnderTheMouse()

		Dim Form As EasyShutDownScheduler = NewForm()
		Dim WebsiteLinkLabel As Control = Part(Form, "WebsiteLinkLabel")
		' Calls the protected OnMouseEnter or OnMouseLeave through reflection, since the test
		' moves no real mouse.
		Dim RaiseMouseEvent = Sub(Name As String) GetType(Control).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(WebsiteLinkLabel, {EventArgs.Empty})

		RaiseMouseEvent("OnMouseEnter")
		Assert.Equal(Color.FromArgb(255, 0, 0), CType(WebsiteLinkLabel, LinkLabel).LinkColor)

		RaiseMouseEvent("OnMouseLeave")
		Assert.Equal(Color.FromArgb(0, 0, 255), CType(WebsiteLinkLabel, LinkLabel).LinkColor)

		Form.Close()

	End Sub

End Class
