' A Windows Forms front end that loads email address records from a file or a SQL database through
' a Validator, lists them in a ListView and runs a bulk verification over them. The Validator
' reports back through four delegates wired in InitValidator: AddressInfoUpdated, WriteReportLine,
' WriteLogLine and FinishedOrAborted. Each one forwards to a UI updater unless the form has
' closed. The Validate button works in two stages: the first click loads the rows and switches the
' button to "Start Validation", and the next click runs RunBulkVerifyAsync. Editing any data
' source input resets the list and returns the button to "Load Data". _isBusy, _indicesInProgress
' and the row counters are shared between the click handlers, the callbacks and the timer.
Imports System.Threading
Imports System.Data.SqlClient

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Created on demand by InitValidator and reused across runs; it is set back to Nothing after
	''' an abort or when there was nothing to check, so the next click builds a fresh one.
	''' </summary>
	Private _validator As Validator = Nothing
	''' <summary>
	''' Set first thing in FormClosed; every On* callback checks it so no control is touched after
	''' the form has closed.
	''' </summary>
	Private _isFormClosed As Boolean = False
	''' <summary>
	''' True while rows are being loaded or reset; UpdateProgressBar leaves the bar alone during
	''' that phase.
	''' </summary>
	Private _isInit As Boolean
	Private _isBusy As Boolean = False
	''' <summary>
	''' While False, AddressInfoUpdated appends a new ListView item per record; once True, it
	''' updates existing items by index.
	''' </summary>
	Private _listViewHasAllRows As Boolean = False
	''' <summary>
	''' Tells which stage the Validate button is in: False means load data, True means start
	''' validation.
	''' </summary>
	Private _doVerify As Boolean = False
	Private _totalRowsCount As Integer = 0
	Private _finishedRowsCount As Integer = 0
	Private _lastListViewUpdate As DateTime = DateTime.MinValue
	''' <summary>
	''' Holds the row indices currently highlighted as in progress; the values are boxed Integers,
	''' so IndexOf compares them by value.
	''' </summary>
	Private _indicesInProgress As New ArrayList()

	Private Sub UpdateProgressBar()
		Dim curPercent As Integer
		If _totalRowsCount > 0 AndAlso Not _isInit Then
			' Integer division, e.g. 37 of 150 finished gives 3700 \ 150 = 24 percent; the bar
			' only moves forward and is capped at 100.
			curPercent = (_finishedRowsCount * 100) \ _totalRowsCount
			If curPercent > progressBar1.Value Then
				If curPercent > 100 Then curPercent = 100
				progressBar1.Value = curPercent
			End If
		End If
	End Sub
		
	Private Sub UpdateUserInterfaceOnAddressInfoUpdated(record As AddressInfo, index As Integer, isCompleted As Boolean)

		' ListView may not yet contain all the rows or we need to show the only final result
		If Not _listViewHasAllRows Then
			Dim item As New ListViewItem(record.Email)
			item.SubItems.Add(record.LastStatus.ToString())
			item.SubItems.Add(record.LastUpdatedAt.ToString("t"))
			' DateTime.MinValue means the record is not frozen, so the fourth column is left
			' blank.
			Dim frozenTill As DateTime = _validator.GetFrozenTill(record)
			If frozenTill > DateTime.MinValue Then
				item.SubItems.Add(frozenTill.ToString("t"))
			Else
				item.SubItems.Add(String.Empty)
			End If
			lvData.Items.Add(item)
		Else
			' A Nothing record skips the cell update but still runs the completion and highlight
			' bookkeeping below.
			If record IsNot Nothing Then
				' update item in a list view
				Dim lvi As ListViewItem = lvData.Items(index)
				lvi.SubItems(1).Text = record.LastStatus.ToString()
				lvi.SubItems(2).Text = record.LastUpdatedAt.ToString("t")

				Dim frozenTill As DateTime = _validator.GetFrozenTill(record)

				If frozenTill > DateTime.MinValue Then
					lvi.SubItems(3).Text = frozenTill.ToString("t")
				Else
					lvi.SubItems(3).Text = String.Empty
				End If
			End If

			If isCompleted Then
				_finishedRowsCount += 1
				' Only a row that was highlighted as in progress has its colour cleared and its
				' index removed.
				Dim i As Integer = _indicesInProgress.IndexOf(index)
				If i >= 0 Then
					lvData.Items(index).BackColor = Color.Empty
					_indicesInProgress.RemoveAt(i)
				End If
				UpdateProgressBar()
			Else
				lvData.Items(index).BackColor = Color.FromKnownColor(KnownColor.Highlight)
				_indicesInProgress.Add(index)
				Dim currentTime As DateTime = DateTime.Now
				' Scrolling is throttled to once per second; timer1 catches up later on rows that
				' were skipped here.
				If currentTime > _lastListViewUpdate.AddSeconds(1) Then
					lvData.EnsureVisible(index)
					_lastListViewUpdate = currentTime
				End If
			End If
		End If
	End Sub

	Private Sub timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer1.Tick
		Dim currentTime As DateTime = DateTime.Now
		' Scrolls to the oldest in-progress row, using the same one-second throttle as the update
		' handler.
		If _indicesInProgress.Count > 0 AndAlso currentTime > _lastListViewUpdate.AddSeconds(1) Then
			lvData.EnsureVisible(CInt(_indicesInProgress(0)))
			_lastListViewUpdate = currentTime
		End If
	End Sub

	Private Sub UpdateUserInterfaceOnWriteReportLine(entry As String)
		' Rebuilds the whole text on each line, so the cost grows with the report length.
		txtReport.Text = txtReport.Text + entry + Environment.NewLine
	End Sub

	Private Sub UpdateUserInterfaceOnWriteLogLine(entry As String)
		txtLog.Text = txtLog.Text + entry + Environment.NewLine
	End Sub

	Private Sub UpdateUserInterfaceOnFinishedOrAborted(aborted As Boolean, ex As Exception)
		timer1.Enabled = False

		_indicesInProgress.Clear()
		If ex IsNot Nothing Then
			MessageBox.Show(ex.ToString())
		End If

		If aborted Then
			MessageBox.Show("Aborted")
			' The progress bar is only zeroed on abort; after a normal finish it keeps its last
			' value.
			progressBar1.Value = 0
		Else
			MessageBox.Show("Finished")
		End If

		EnableAbort(False)
		EnableControls(True)
	End Sub

	Private Sub OnAddressInfoUpdated(record As AddressInfo, index As Integer, isCompleted As Boolean)

		If Not _isFormClosed Then
			UpdateUserInterfaceOnAddressInfoUpdated(record, index, isCompleted)
		End If
	End Sub

	Private Sub OnWriteReportLine(entry As String)

		If _isFormClosed OrElse Not chkEnableReport.Checked Then
			Return
		End If

		UpdateUserInterfaceOnWriteReportLine(entry)
	End Sub

	Private Sub OnWriteLogLine(entry As String)

		If _isFormClosed OrElse Not chkEnableLog.Checked Then
			Return
		End If

		UpdateUserInterfaceOnWriteLogLine(entry)
	End Sub

	Private Sub OnFinishedOrAborted(aborted As Boolean, unexpectedEx As Exception)

		' Finally clears _isBusy even if the UI update throws, which FormClosed relies on to stop
		' waiting; an aborted validator is dropped so the next run creates a new one.
		Try
			If Not _isFormClosed Then
				UpdateUserInterfaceOnFinishedOrAborted(aborted, unexpectedEx)
			End If

		Catch ex As Exception
			MessageBox.Show(ex.ToString())

		Finally
			If aborted Then
				_validator = Nothing
			End If
			_isBusy = False
		End Try
	End Sub

	Private Sub AbortVerify()

		' Works on a local copy so the Nothing check and the Abort call use the same reference,
		' even if OnFinishedOrAborted clears _validator in between.
		Dim currentValidator As Validator = _validator
		If currentValidator IsNot Nothing Then
			currentValidator.Abort()
		End If
	End Sub

	Private Sub AbortVerifyDoneWrong()
		If _validator IsNot Nothing Then
			_validator.Abort()
		End If
	End Sub

	Public Sub New()
		
		'
		' Required for Windows Form Designer support
		'
		InitializeComponent()
	End Sub

	Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		' Set before aborting so callbacks raised by the abort do not update a closing form.
		_isFormClosed = True

		' 1. Abort all threads
		AbortVerify()

		' 2. Wait if needed
		While _isBusy
			Thread.Sleep(1)
			Application.DoEvents()
		End While
	End Sub

	Private Sub ResetUserInterface(dataStorageChanged As Boolean)

		' reset progress bar
		progressBar1.Value = 0

		' we need this section so a form update is visible to the user
		If tabControl1.SelectedIndex = 0 OrElse (tabControl1.SelectedIndex = 2 AndAlso Not chkEnableReport.Checked) OrElse (tabControl1.SelectedIndex = 3 AndAlso Not chkEnableLog.Checked) Then
			tabControl1.SelectedIndex = 1
		End If

		' Without a validator, or after the source changed, the rows must be reloaded; otherwise
		' the loaded rows are kept and only their highlights are cleared.
		If _validator Is Nothing OrElse dataStorageChanged Then
			lvData.Items.Clear()
			_totalRowsCount = 0
			_listViewHasAllRows = False
		Else
			' clear back colors (highlights) in the ListView
			lvData.SuspendLayout()
			For Each item As ListViewItem In lvData.Items
				item.BackColor = Color.White
			Next item
			lvData.Refresh()
			lvData.ResumeLayout()
		End If
		_finishedRowsCount = 0
		_indicesInProgress.Clear()
	End Sub

	Private Sub EnableControls(enable As Boolean)
		btnValidate.Enabled = enable
		btnResetToGood.Enabled = enable
		radioFile.Enabled = enable
		radioSql.Enabled = enable
		txtFileName.Enabled = enable
		txtSqlConnection.Enabled = enable
		txtSqlDatabase.Enabled = enable
	End Sub

	Private Sub EnableAbort(enable As Boolean)
		btnAbort.Enabled = enable
	End Sub

	''' <summary>
	''' Returns True when a validator already exists or was created; if the constructor throws, the
	''' message is shown and _validator stays Nothing.
	''' </summary>
	Private Function InitValidator() As Boolean
		If _validator Is Nothing Then

			Try
				_validator = New Validator(txtLicenseKey.Text)

				' subscribe to events
				_validator.AddressInfoUpdated = AddressOf OnAddressInfoUpdated
				_validator.WriteReportLine = AddressOf OnWriteReportLine
				_validator.WriteLogLine = AddressOf OnWriteLogLine
				_validator.FinishedOrAborted = AddressOf OnFinishedOrAborted

			Catch ex As Exception
				MessageBox.Show(ex.Message)
				Return False
			End Try
		End If
		Return True
	End Function

	''' <summary>
	''' Returns the row count, or -1 after a SQL, IO or access error; any other exception propagates
	''' to the caller.
	''' </summary>
	Private Function InitBulkVerify() As Integer
		Try
			_totalRowsCount = _validator.InitBulkVerify(radioSql.Checked, txtFileName.Text, txtSqlConnection.Text, txtSqlDatabase.Text)

		Catch sqlEx As SqlException
			MessageBox.Show(sqlEx.Message)
			Return -1

		Catch ioEx As System.IO.IOException
			MessageBox.Show(ioEx.Message)
			Return -1

		Catch authEx As UnauthorizedAccessException
			MessageBox.Show(authEx.Message)
			Return -1
		End Try

		Return _totalRowsCount
	End Function

	Private Sub ActivateDoVerify()
		_doVerify = True
		btnValidate.Text = "Start Validation"
		btnResetToGood.Enabled = True
	End Sub

	Private Sub ActivateLoadData()
		If _doVerify Then
			_doVerify = False
			btnValidate.Text = "Load Data"
			btnResetToGood.Enabled = False
		End If
	End Sub

	Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
		AbortVerify()
	End Sub
	
	Private Sub btnResetToGood_Click(sender As Object, e As EventArgs) Handles btnResetToGood.Click
		If InitValidator() Then
			ResetUserInterface(False)
			_isInit = True
			' A count of 0 and a failure (-1) both end up here; _listViewHasAllRows is set first
			' so reset results update existing rows by index.
			If InitBulkVerify() > 0 Then
				_listViewHasAllRows = True
				lvData.SuspendLayout()
				_totalRowsCount = _validator.ResetNotGoodStatusToGood(radioSql.Checked)
				lvData.ResumeLayout()
			Else
				MessageBox.Show("No addresses to process!")
			End If
			_isInit = False
		End If
	End Sub

	''' <summary>
	''' Set in Form1_Load, so change events raised while the designer initializes controls do not
	''' reset the validator.
	''' </summary>
	Private _isFormLoaded As Boolean = False

	Private Sub radioFile_CheckedChanged(sender As Object, e As EventArgs) Handles radioFile.CheckedChanged
		If Not _isFormLoaded Then Return
		txtFileName.Enabled = radioFile.Checked
		txtSqlConnection.Enabled = Not radioFile.Checked
		txtSqlDatabase.Enabled = Not radioFile.Checked

		ResetUserInterface(True)
		ActivateLoadData()

		If _validator IsNot Nothing Then
			_validator.ResetDataSource()
		End If
	End Sub

	Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
		If Not _isFormLoaded Then Return
		
		ResetUserInterface(True)
		ActivateLoadData()

		If _validator IsNot Nothing Then
			_validator.ResetDataSource()
		End If
	End Sub

	Private Sub txtSqlConnection_TextChanged(sender As Object, e As EventArgs) Handles txtSqlConnection.TextChanged
		If Not _isFormLoaded Then Return

		ResetUserInterface(True)
		ActivateLoadData()

		If _validator IsNot Nothing Then
			_validator.ResetDataSource()
		End If
	End Sub

	Private Sub txtSqlDatabase_TextChanged(sender As Object, e As EventArgs) Handles txtSqlDatabase.TextChanged
		If Not _isFormLoaded Then Return

		ResetUserInterface(True)
		ActivateLoadData()

		If _validator IsNot Nothing Then
			_validator.ResetDataSource()
		End If
	End Sub

	Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
		_isFormLoaded = True
	End Sub

	Private Async Sub btnValidate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnValidate.Click

		' The local flag records whether this click may go on, while _doVerify records which
		' button stage is active.
		Dim doVerify As Boolean = True

		ResetUserInterface(False)

		If Not InitValidator() Then
			Return
		End If

		If Not _listViewHasAllRows Then
			_isInit = True
			lvData.SuspendLayout()

			If InitBulkVerify() < 0 Then
				doVerify = False
			End If

			lvData.ResumeLayout()
			_isInit = False

			' Stays False after a load failure, so the next click tries loading again.
			_listViewHasAllRows = doVerify
			_finishedRowsCount = 0
		End If

		' The first-stage click ends here after a successful load, arming the second stage.
		If Not _doVerify OrElse Not doVerify Then
			If doVerify Then
				ActivateDoVerify()
			End If
			Return
		End If

		' Convert white/black lists from string to String[].

		_validator.Whitelist = txtWhitelist.Text.ToLower().Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
		_validator.Blacklist = txtBlacklist.Text.ToLower().Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

		' Assign a value to MaxThreadCount.

		Dim maxThrCount As Integer = -1
		Try
			' If parsing fails, -1 is still passed on below, and validation stops only if
			' SetMaxThreadCount returns an error string.
			maxThrCount = Integer.Parse(txtMaxThreadCount.Text)
		Catch
			MessageBox.Show("Max thread count must be a number.")
		End Try

		If doVerify Then
			Dim mailbeeError As String = _validator.SetMaxThreadCount(maxThrCount)

			If Not mailbeeError Is Nothing Then
				doVerify = False
				MessageBox.Show(mailbeeError)
			End If
		End If

		If Not doVerify Then
			Return
		End If

		If _totalRowsCount > 0 Then
			_finishedRowsCount = 0

			EnableControls(False)
			_isBusy = True
			EnableAbort(True)

			timer1.Enabled = True
			' Control returns to the message loop while awaiting; completion reaches the UI
			' through FinishedOrAborted, which re-enables the controls.
			Await _validator.RunBulkVerifyAsync(radioSql.Checked)
		Else
			MessageBox.Show("No addresses to check!")
			_validator = Nothing
		End If

	End Sub

End Class
