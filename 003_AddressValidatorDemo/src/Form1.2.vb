Public Class Form1

    Private Async Sub btnVerify_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim doVerify As Boolean = True

        ResetUserInterface(False)

        If Not InitValidator() Then
            Return
        End If

        ' Rows are loaded into the list once and kept. A failed load leaves _listViewHasAllRows
        ' false, so the next click loads them again.
        If Not _listViewHasAllRows Then
            _isInit = True
            lvData.SuspendLayout()

            If InitBulkVerify() < 0 Then
                doVerify = False
            End If

            lvData.ResumeLayout()
            _isInit = False

            _listViewHasAllRows = doVerify
            _finishedRowsCount = 0
        End If

        ' When the rows loaded but _doVerify is off, this click only loads the rows and stops
        ' before any checking.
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

            ' The timer starts before the await, so it runs while the UI thread is free during the
            ' whole run.
            timer1.Enabled = True
            Await _validator.RunBulkVerifyAsync(radioSql.Checked)
        Else
            MessageBox.Show("No addresses to check!")
            _validator = Nothing
        End If

    End Sub

End Class
