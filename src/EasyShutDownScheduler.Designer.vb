Partial Public Class EasyShutDownScheduler

	Inherits Form

	Dim EasyShutDownSchedulerIWantToLabel As Label = new Label
	Dim WithEvents EasyShutDownSchedulerIWantToComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerInAtComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerInMinutesNumbersComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerInHoursNumbersComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerAtTimeTodayComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerAtTimeTomorrowComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerTodayOrTomorrowComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerInMinutesOrHoursComboBox As ComboBox = new ComboBox
	Dim WithEvents EasyShutDownSchedulerCommitButton As Button = new Button
	Dim WithEvents EasyShutDownSchedulerWebsiteLinkLabel As LinkLabel = new LinkLabel
	Dim EasyShutDownSchedulerCopyrightSymbolLabel As Label = new Label
	Dim EasyShutDownSchedulerCopyrightTextLabel As Label = new Label

End Class
