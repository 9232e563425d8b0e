Imports MailBee
Imports MailBee.AddressCheck
Imports MailBee.DnsMX

''' <summary>
''' Wraps EmailAddressValidator around one DataSource. The public delegate fields are called without
''' checks, so they must all be set before a run.
''' </summary>
Class Validator
    Private Const LogFileName As String = "log.txt"

    ''' <summary>
    ''' Minutes. GetFrozenTill and valid_Verifying both read these values, so they stay in step.
    ''' </summary>
    Private Const ProbablyBadRetryInterval As Integer = 2
    Private Const ProbablyGreylistedRetryInterval As Integer = 1

    Private _valid As EmailAddressValidator
    Public Whitelist As String()
    Public Blacklist As String()

    Private _source As DataSource

    Public Delegate Sub AddressInfoUpdatedDelegate(ByVal record As AddressInfo, ByVal index As Integer, ByVal isCompleted As Boolean)
    Public Delegate Sub WriteReportLineDelegate(ByVal entry As String)
    Public Delegate Sub FinishedOrAbortedDelegate(ByVal aborted As Boolean, ByVal unexpectedEx As Exception)

    Public AddressInfoUpdated As AddressInfoUpdatedDelegate
    Public WriteReportLine As WriteReportLineDelegate
    Public WriteLogLine As WriteReportLineDelegate
    Public FinishedOrAborted As FinishedOrAbortedDelegate

    Private _useSqlReader As Boolean

    Private syncObj As New Object()

    ' This private method checks the email variable against a list 
    ' of e-mail addresses, checking also for domain names expressed
    ' as "*@domain_name.com". In the sample code we do such checking
    ' against the whitelist and the blacklist.
    Private Function IsListHit(ByVal email As String, ByVal list As String()) As Boolean
        ' The list must not be Nothing, or this loop throws.
        For Each addr As String In list
            ' Checking for "*domain_name.com" 
            If addr.Contains("*") Then
                Dim domain As String = addr.Substring(addr.LastIndexOf("*"c) + 1)
                If email.ToLower().EndsWith(domain.ToLower()) Then
                    Return True
                End If
            ElseIf addr.ToLower() = email.ToLower() Then
                ' Checking for equality.
                Return True
            End If
        Next
        Return False
    End Function

    ' This function returns a LastUpdatedAt timestamp corrected for
    ' non-expired retry intervals.
    Public Function GetFrozenTill(ByVal addrInfo As AddressInfo) As DateTime
        ' Good and Bad are never frozen and give MinValue. For example, ProbablyBad last updated
        ' at 10:00 stays frozen until 10:02.
        Select Case addrInfo.LastStatus
            Case AddressStatus.ProbablyBad
                Return addrInfo.LastUpdatedAt.AddMinutes(ProbablyBadRetryInterval)
            Case AddressStatus.ProbablyGreylisted
                Return addrInfo.LastUpdatedAt.AddMinutes(ProbablyGreylistedRetryInterval)
            Case Else
                Return DateTime.MinValue
        End Select
    End Function

    Public Function GetDataRowAsAddressInfo(ByVal index As Integer, ByVal doRead As Boolean, ByVal email As String, _
                   ByVal dataReaderColumnNames As String(), ByVal dataReaderValues As Object()) As AddressInfo

        Return _source.GetDataRowAsAddressInfo(index, doRead, email, dataReaderColumnNames, dataReaderValues)
    End Function

    Public Sub SetDataRowAsAddressInfo(ByVal addrInfo As AddressInfo, ByVal index As Integer)
        _source.SetDataRowAsAddressInfo(addrInfo, index)
    End Sub

    ' An option here is to set VerifyIt to false here according to your preferences.
    Private Sub valid_Verifying(ByVal sender As Object, ByVal e As VerifyingEventArgs)
        ' The row is saved here only when a list hit changed the record.
        Dim updating As Boolean = False
        ' A single timestamp is used for every update made in this event.
        Dim timeCheck As DateTime = DateTime.Now
        Try
            ' For each address we retrieve the correspondig record 
            ' from the data source.
            Dim addrInfo As AddressInfo = GetDataRowAsAddressInfo(e.RowIndex, False, _
                                                                  e.Email, e.DataReaderColumnNames, _
                                                                  e.DataReaderRowValues)
            ' Here we check if the email address is marked as "Bad", in that 
            ' case we don't verify it again.
            If addrInfo.LastStatus = AddressStatus.Bad Then
                e.VerifyIt = False
                WriteReportLine(String.Format("{0} is Bad. Skip it.", e.Email))
            End If
            ' First check for blacklist
            If e.VerifyIt Then
                WriteReportLine(String.Format("{0} is being checked against blacklist.", e.Email))
                ' The blacklist is checked first, so an address on both lists ends as Bad.
                If IsListHit(e.Email, Blacklist) Then
                    e.VerifyIt = False
                    addrInfo.LastStatus = AddressStatus.Bad
                    addrInfo.LastUpdatedAt = timeCheck
                    updating = True
                    WriteReportLine(String.Format("{0} found on the blacklist.", e.Email))
                End If

                ' Then check for whitelist
                If e.VerifyIt Then
                    WriteReportLine(String.Format("{0} survived blacklist check.", e.Email))
                    If IsListHit(e.Email, Whitelist) Then
                        e.VerifyIt = False
                        ' An address that is already Good keeps its timestamp and is not saved
                        ' again.
                        If addrInfo.LastStatus <> AddressStatus.Good Then
                            addrInfo.LastStatus = AddressStatus.Good
                            addrInfo.LastUpdatedAt = timeCheck
                            updating = True
                        End If
                        WriteReportLine(String.Format("{0} found on the whitelist.", e.Email))
                    End If

                    If e.VerifyIt Then
                        WriteReportLine(String.Format("{0} is not on any list.", e.Email))

                        ' Respect the retry interval
                        ' (ProbablyGreylisted or ProbablyBad)
                        If (addrInfo.LastStatus = AddressStatus.ProbablyGreylisted AndAlso _
                        addrInfo.LastUpdatedAt.AddMinutes(ProbablyGreylistedRetryInterval) > timeCheck) OrElse _
                        (addrInfo.LastStatus = AddressStatus.ProbablyBad AndAlso _
                        addrInfo.LastUpdatedAt.AddMinutes(ProbablyBadRetryInterval) > timeCheck) Then
                            e.VerifyIt = False
                            WriteReportLine(String.Format("{0} gets some sleep during retry interval.", e.Email))
                        End If

                        If e.VerifyIt Then
                            WriteReportLine(String.Format("{0} is subject to address check.", e.Email))
                        End If
                    End If
                End If
            End If

            If updating Then
                ' one or the other list was hit and the status is set to Good or Bad, 
                ' so we save the row right here
                SetDataRowAsAddressInfo(addrInfo, e.RowIndex)
                ' isCompleted is True when the row will not be verified. Otherwise its result
                ' comes later through valid_Verified.
                AddressInfoUpdated(addrInfo, e.RowIndex, Not e.VerifyIt)
            Else
                ' list not hit, handling the checks
                AddressInfoUpdated(Nothing, e.RowIndex, Not e.VerifyIt)
            End If

        Catch ex As Exception
            ' The exception is written to the report instead of going back into the validator.
            ' VerifyIt keeps whatever value it had reached.
            WriteReportLine(ex.ToString())
        End Try
    End Sub

    Private Sub valid_Verified(ByVal sender As Object, ByVal e As VerifiedEventArgs)
        Try
            Dim timeCheck As DateTime = DateTime.Now
            ' The record is read again so the status is learned from the latest stored state.
            Dim addrInfo As AddressInfo = GetDataRowAsAddressInfo(e.RowIndex, False, e.Email, _
                e.DataReaderColumnNames, e.DataReaderRowValues)

            ' First of all, extract e-mail status from the e object
            ' and decide whether it's changed, or not.
            addrInfo.LastStatus = ReasonAnalyzer.GetNewStatus(addrInfo.LastStatus, e.Result, e.Reason)
            ' The timestamp is renewed even when the status is unchanged, which restarts any retry
            ' interval.
            addrInfo.LastUpdatedAt = timeCheck

            SetDataRowAsAddressInfo(addrInfo, e.RowIndex)
            WriteReportLine(String.Format("{0} status determined as {1}.", e.Email, addrInfo.LastStatus.ToString()))

            AddressInfoUpdated(addrInfo, e.RowIndex, True)
        Catch ex As Exception
            WriteReportLine(ex.ToString())
        End Try
    End Sub

    Private Sub valid_LogNewEntry(ByVal sender As Object, ByVal e As LogNewEntryEventArgs)
        WriteLogLine(e.NewEntry.ToString())
    End Sub

    Private Sub VerifyCallback(ByVal result As IAsyncResult)
        Dim isAborted As Boolean = False
        Dim isStandaloneReaderClosed As Boolean = False

        Try
            Try
                _valid.EndVerify()
            Catch ue As MailBeeUserAbortException
                isAborted = True
            Finally
                ' DataSource.GetDataReader() method doesn't rise exceptions, so wrapping it 
                ' in a try..catch block is not need.
                Dim dataReader As System.Data.IDataReader = _source.GetDataReader()
                If dataReader IsNot Nothing Then
                    isStandaloneReaderClosed = True
                    _source.CloseDataReaderAndConnection()
                End If
            End Try

            If isAborted Then
                WriteReportLine("*** Verification aborted ***")
            Else
                WriteReportLine("*** Verification finished ***")
            End If
            WriteReportLine(String.Empty)

            ' The reader is already closed and disposed if we are in SQL mode. 
            ' Data read in disconnected mode is saved back to the data source here.
            If Not isStandaloneReaderClosed Then
                ' In table mode the table is saved after an abort too, so the statuses reached so
                ' far are kept.
                _source.SaveDataFromTable()
            End If

        Catch ex As Exception
            ' No other exception should be here. If we have one, some system 
            ' failure has appeared.
            FinishedOrAborted(isAborted, ex)
        End Try

        FinishedOrAborted(isAborted, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the MailBee message for a rejected value, or Nothing when the value is accepted.
    ''' </summary>
    Public Function SetMaxThreadCount(ByVal maxThreadCount As Integer) As String
        Try
            _valid.MaxThreadCount = maxThreadCount
        Catch ex As MailBeeInvalidArgumentException
            Return ex.Message
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The next PrepareDataSource then builds a new source and reloads the rows.
    ''' </summary>
    Public Sub ResetDataSource()
        _source = Nothing
    End Sub

    Private Function PrepareDataSource(ByVal useSqlReader As Boolean, ByVal filename As String, ByVal dataSource As String, _
                                        ByVal database As String) As Boolean

        ' Switching mode always discards the current source.
        If useSqlReader <> _useSqlReader Then
            ' Switching data reading mode leads to destroying current data source.
            _source = Nothing
            _useSqlReader = useSqlReader
        End If

        ' Resetting current data source in connected mode if data source is different.
        If (_useSqlReader AndAlso _source IsNot Nothing) AndAlso (dataSource <> _source.SqlDataSource OrElse database <> _source.DatabaseName) Then
            _source = Nothing
        ElseIf (Not _useSqlReader AndAlso _source IsNot Nothing) AndAlso filename <> _source.DataFileName Then
            ' Resetting current data source in disconnected mode if data source is different.
            _source = Nothing
        End If

        ' Returns True when the rows must be pushed to the list again. A reused file source
        ' returns False, so its table is not read again.
        If _source Is Nothing AndAlso (Not useSqlReader) Then
            _source = New DataSource(filename)
            _source.GetDataAsTable()
            Return True
        End If

        ' SQL mode always builds and opens a new source, even when the old one matched.
        If useSqlReader Then
            _source = New DataSource(dataSource, database)
            _source.OpenDataReaderAndConnection()
            Return True
        End If

        ' This is reached only when an existing file source is reused.
        Return False
    End Function

    ''' <summary>
    ''' Returns the row count. An exception while preparing drops the source, so the next call
    ''' starts fresh, and the exception is then rethrown.
    ''' </summary>
    Public Function InitBulkVerify(ByVal useSqlReader As Boolean, ByVal filename As String, ByVal dataSource As String, _
                                    ByVal database As String) As Integer
        Dim doVerify As Boolean
        Try
            doVerify = PrepareDataSource(useSqlReader, filename, dataSource, database)
        Catch ex As Exception
            _source = Nothing
            Throw
        End Try

        If doVerify Then
            Try
                For i As Integer = 0 To _source.GetRowsCount() - 1
                    ' Every row is reported as completed, so the list shows stored statuses before
                    ' any check.
                    AddressInfoUpdated(GetDataRowAsAddressInfo(i, True, Nothing, Nothing, Nothing), i, True)
                Next
            Finally
                ' The reader is closed even if reporting throws. RunBulkVerifyAsync opens it
                ' again.
                If (_source.GetDataReader() IsNot Nothing) Then
                    _source.CloseDataReaderAndConnection()
                End If
            End Try
        End If

        Return _source.GetRowsCount()
    End Function

    Public Async Function RunBulkVerifyAsync(ByVal useSqlReader As Boolean) As Task
        Dim isAborted As Boolean = False
        Dim isStandaloneReaderClosed As Boolean = False
        WriteReportLine("*** Verification started ***")
        Try
            If useSqlReader Then
                ' "email" is the column that holds the addresses, for both the reader and the
                ' table.
                Await _valid.VerifyAsync(_source.OpenDataReaderAndConnection(), "email")
            Else
                Await _valid.VerifyAsync(_source.GetDataAsTable(), "email")
            End If

        Catch ue As MailBeeUserAbortException
            ' An abort ends the run normally and is reported as aborted. Any other exception
            ' leaves through the awaiting caller without FinishedOrAborted.
            isAborted = True
        Finally
            ' The reader is closed on every path, including unexpected exceptions.
            Dim dataReader As System.Data.IDataReader = _source.GetDataReader()
            If dataReader IsNot Nothing Then
                isStandaloneReaderClosed = True
                _source.CloseDataReaderAndConnection()
            End If
        End Try

        If isAborted Then
            WriteReportLine("*** Verification aborted ***")
        Else
            WriteReportLine("*** Verification finished ***")
        End If
        WriteReportLine(String.Empty)

        If (Not isStandaloneReaderClosed) Then
            _source.SaveDataFromTable()
        End If

        FinishedOrAborted(isAborted, Nothing)
    End Function

    ''' <summary>
    ''' Every status that is not Good is set to Good, and LastUpdatedAt is left unchanged. An
    ''' existing source is required. Returns the row count.
    ''' </summary>
    Public Function ResetNotGoodStatusToGood(ByVal useSqlReader As Boolean) As Integer
        If useSqlReader Then
            _source.OpenDataReaderAndConnection()
        End If

        Try
            For i As Integer = 0 To _source.GetRowsCount() - 1
                Dim addrInfo As AddressInfo = GetDataRowAsAddressInfo(i, True, Nothing, Nothing, Nothing)
                If addrInfo.LastStatus <> AddressStatus.Good Then
                    addrInfo.LastStatus = AddressStatus.Good
                    SetDataRowAsAddressInfo(addrInfo, i)
                    AddressInfoUpdated(addrInfo, i, True)
                End If
            Next
        Finally
            If (_source.GetDataReader() IsNot Nothing) Then
                _source.CloseDataReaderAndConnection()
            End If
        End Try

        If (Not useSqlReader AndAlso _source.GetDataAsTable() IsNot Nothing) Then
            _source.SaveDataFromTable()
        End If

        Return _source.GetRowsCount()
    End Function

    ''' <summary>
    ''' Does nothing when no verification is running.
    ''' </summary>
    Public Sub Abort()
        If (_valid.IsBusy) Then
            _valid.Abort()
        End If
    End Sub

    ' Notice that we don't create the source here, we must do it
    ' manually before calling the Async verify.
    Public Sub New(ByVal licenseKey As String)
        ' The log file is cleared each time a Validator is built.
        _valid = New EmailAddressValidator(licenseKey)

        ' Enable logging
        _valid.Log.Enabled = True

        ' Delete any existing log from previous sessions and
        ' set the log file name and overwrite its content.
        _valid.Log.Filename = LogFileName
        _valid.Log.Format = LogFormatOptions.AddContextInfo
        _valid.Log.Clear()

        _valid.DnsServers.Autodetect()
        For Each serv As DnsServer In _valid.DnsServers
            ' The timeout applies to each autodetected server present at this point.
            serv.UdpTimeout = 5000
        Next

        _valid.SmtpTimeout = MailBee.[Global].DefaultTimeout

        ' The Verifying and Verified handlers keep the stored statuses in step with each check.
        AddHandler _valid.Verifying, AddressOf valid_Verifying
        AddHandler _valid.Verified, AddressOf valid_Verified
        AddHandler _valid.LogNewEntry, AddressOf valid_LogNewEntry
        ' Initially we don't know if we are using the SqlReader
        _useSqlReader = False
    End Sub
End Class
