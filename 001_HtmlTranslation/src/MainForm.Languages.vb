Imports System.Threading
Imports DSHelpMenu
Imports HtmlHelp
Imports AppResources
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Web
Imports System.IO
Imports System.Data.Common


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Fields "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns false if the user only has read access to the specified folder.
    ''' </summary>
    ''' <param name="sFolderName"></param>
    Private Shared Function FolderAllowsAccess(ByVal sFolderName As String) As Boolean
        Dim blnHasAccess As Boolean = True
        Dim objAccessRules As System.Security.AccessControl.AuthorizationRuleCollection
        Dim objDirectorySecurity As System.Security.AccessControl.DirectorySecurity
        Dim objAccessRule As System.Security.AccessControl.FileSystemAccessRule

        objDirectorySecurity = System.IO.Directory.GetAccessControl(sFolderName, System.Security.AccessControl.AccessControlSections.Access)
        objAccessRules = objDirectorySecurity.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount))

        For Each objAccessRule In objAccessRules
            If objAccessRule.AccessControlType.ToString.ToLower.Trim = "deny" Then
                blnHasAccess = False
                Exit For
            End If
        Next

        Return blnHasAccess

    End Function

    Private Sub ResetConversionView()
        ' Clear listview.
        Me.lvwConversion.Items.Clear()

        ' Modify status strip.
        Me.statusStripLblSourceFileName.Text = Strings2.Message312()
        Me.statusStripLblTotalNoOfFiles.Text = String.Format(StringResources.StringLookup.GetString(7604), Strings2.Message283(), Me.lvwConversion.Items.Count)
        Me.statusStripLblNoOfFilesSelected.Text = String.Format(StringResources.StringLookup.GetString(7604), Strings2.Message161(), Me.lvwConversion.Items.Count)

        ' Change value of textbox into default (blank).
        SetStatusText(Strings2.Message312())

        ' Disable save profile.
        SetSaveProfileEnabled(False)

        ' Disable mnuSavePofileAs control.
        Me.mnuSaveProfileAs.Enabled = False ' Disable the save profile as command.

        ' Disable clear list button.
        Me.btnClearList.Enabled = False

        ' Update UI.
        UpdateTranslateButtonMode(TranslateButtonMode.Translate)

        ' Reset column icon.
        Me.SetColumnIcon(3)

    End Sub

    Private Sub OnFromLanguageChanged()
        Me._translationInput.FromLanguageInfo = DirectCast(Me.cbxFromLanguage.SelectedItem, Languages.LanguageInfo)
        If Me.tbctrlSiteTranslator.SelectedIndex = 0 Then
            If Not Me.mnuSaveProfile.Enabled Then
                Me.SetSaveProfileEnabled(True)
            End If
        End If
    End Sub

    Private Sub OnToLanguageChanged()
        Me._translationInput.ToLanguageInfo = DirectCast(Me.cbxToLanguage.Items(Me.cbxToLanguage.SelectedIndex), Languages.LanguageInfo)
    End Sub

    Private Sub OpenExclusionDialog(ByVal tokenType As TokenType)
        If tokenType = TokenType.Word Then
            Dim tokenDialog As New TokenEditor.TokenEditDialog(TokenType.Word)

            tokenDialog.ShowDialog()
            If (Not Globals.activeProfile.Equals(Me._savedProfile)) Then
                Me.SetSaveProfileEnabled(True)
            End If
        ElseIf tokenType = TokenType.Tag Then
            Dim tokenDialog As New TokenEditor.TokenEditDialog(TokenType.Tag)
            tokenDialog.ShowDialog()
            If Not Globals.activeProfile.Equals(Me._savedProfile) Then
                Me.SetSaveProfileEnabled(True)
            End If
        End If
    End Sub

    Private Function ShowLanguagePurchaseReminder(ByVal fromLanguage As Languages.LanguageInfo, _
                            ByVal toLanguage As Languages.LanguageInfo, _
                            Optional ByVal languagePairString As String = "") As Boolean

        Dim sPrLrdReq_locstring As PurchaseReminderStrings
        Dim sPrLrdReq_returnValue As DialogResults
        Dim sPRLash_notestring As String
        Dim sPRLash_limitString As String
        Dim sAutomaticallyIncludes As String
        Dim skipFrom As Boolean
        Dim skipTo As Boolean

        If Not Globals.IsRegisteredVersion() = True Then
            sPrLrdReq_locstring.DialogHeader = Strings2.Message133()
            sPrLrdReq_locstring.LimitationString = Strings2.Message130()
            sPrLrdReq_locstring.NoteString = Strings2.Message129()
        Else
            sPRLash_limitString = Strings2.Message127()
            If (fromLanguage.IsPurchased And fromLanguage.IsExpired Or Not fromLanguage.IsPurchased) And Not String.Compare(fromLanguage.Name, "English", True) = 0 Then skipFrom = True
            If (toLanguage.IsPurchased And toLanguage.IsExpired Or Not toLanguage.IsPurchased) And Not String.Compare(toLanguage.Name, "English", True) = 0 Then skipTo = True

            If fromLanguage.Id = toLanguage.Id Then
                skipTo = True
                skipFrom = False
                sPrLrdReq_locstring.DialogHeader = String.Format(Strings2.Message233(), toLanguage.Name)
            Else : sPrLrdReq_locstring.DialogHeader = String.Format(Strings2.Message231(), fromLanguage.Name, toLanguage.Name)
            End If


            If skipFrom Then
                If skipTo Then
                    sAutomaticallyIncludes = Strings2.Message156()
                    sAutomaticallyIncludes = String.Format(sAutomaticallyIncludes, fromLanguage.Name, toLanguage.Name)
                    sPRLash_notestring = Strings2.Message177()
                Else : sAutomaticallyIncludes = Strings2.SingleLanguageIncludes()
                    sAutomaticallyIncludes = String.Format(sAutomaticallyIncludes, fromLanguage.Name)
                    sPRLash_notestring = Strings2.Message180()
                End If
            Else : sAutomaticallyIncludes = Strings2.SingleLanguageIncludes()
                sAutomaticallyIncludes = String.Format(sAutomaticallyIncludes, toLanguage.Name)
                sPRLash_notestring = Strings2.Message180()
            End If
            sPrLrdReq_locstring.LimitationString = String.Format(StringResources.StringLookup.GetString(3736), sAutomaticallyIncludes, StringResources.StringLookup.GetString(2244), sPRLash_limitString)
            sPrLrdReq_locstring.NoteString = sPRLash_notestring

            sPrLrdReq_locstring.BuyNowDesc = Strings2.Message19()
            sPrLrdReq_locstring.PurchaseByPhoneDesc = Strings2.Message178()
            sPrLrdReq_locstring.EnterSerialNumberDesc = Strings2.Message55()
        End If

        sPrLrdReq_returnValue = Globals.HelpMenu.ShowPurchaseReminder(sPrLrdReq_locstring)

        Select Case sPrLrdReq_returnValue
            Case DialogResults.Cancel
                Return False
            Case DialogResults.Continue
                Return True
            Case DialogResults.BuyNowClick
                OpenSerialKeyDialog()
                Return False
            Case DialogResults.BuyPhone
                Return False
        End Select

    End Function

    Private Function AllowTranslation(ByRef fromLanguage As Languages.LanguageInfo, _
                          ByRef toLanguage As Languages.LanguageInfo, _
                          ByVal translationMode As TranslationType) As Boolean

        If Not Globals.IsRegisteredVersion() = True Then
            If translationMode = TranslationType.Url Then
                If Globals.trialVersionPagesCountForURL >= 5 Then
                    ShowPricingPage(fromLanguage, toLanguage)
                    Return False
                End If
            Else : If Globals.trialVersionPagesCountForFile >= 5 Then
                    ShowTrialReminder(fromLanguage, toLanguage)
                    Return True
                End If
            End If
        Else : Return True
        End If

        If translationMode = TranslationType.Url Then
            If Not Me._isUpdateChecked Then
                Me._isUpdateChecked = True
                Return CheckRegistrationAndReminder()
            Else : Return True
            End If
        ElseIf Me._filePurchasePending Then
            Me._filePurchasePending = False
            Return CheckRegistrationAndReminder()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Verify with the server whether the languages have expired; returns TRUE when both are still valid.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateLanguagePair(ByVal fromLanguage As Languages.LanguageInfo, _
                              ByVal toLanguage As Languages.LanguageInfo, _
                              ByVal translationMode As String) As Boolean

        If InvokeRequired Then
            Dim d As New LanguagePairCheck(AddressOf ValidateLanguagePair)
            Return CBool(Me.Invoke(d, fromLanguage, toLanguage, translationMode))
        Else
            If Globals.IsRegisteredVersion() Then
                If Globals.CanTranslateForLanguages(fromLanguage, toLanguage) Then
                    Dim translator As New WebReference.Translator
                    ' set proxy if any
                    If Globals.objGeneralSettings.CurrentConnectionType = ConnectionType.Proxy Then
                        If Globals.objGeneralSettings.CurrentProxySettings.IPAddress <> String.Empty Then
                            translator.Proxy = New Net.WebProxy(Globals.objGeneralSettings.CurrentProxySettings.IPAddress, Globals.objGeneralSettings.CurrentProxySettings.Port)
                            If Globals.objGeneralSettings.CurrentProxySettings.LogOnToProxy Then
                                Dim networkCred As New Net.NetworkCredential(Globals.objGeneralSettings.CurrentProxySettings.UserName, Globals.objGeneralSettings.CurrentProxySettings.Password)
                                translator.Proxy.Credentials = networkCred
                            End If
                        End If
                    End If
                    If String.Compare(fromLanguage.Name, "English", True) <> 0 Then
                        Try
                            If translator.IsExpiredLanguage(Globals.LicenseManager.SerialNumber(), fromLanguage.Id) = True Then
                                If Globals.LanguageList.Contains(fromLanguage) Then
                                    Globals.LanguageList.Remove(fromLanguage)
                                End If
                                fromLanguage.IsExpired = True
                                Me.RefreshComboItem(Me.cbxFromLanguage, fromLanguage)
                                Languages.Language.Add(fromLanguage)
                                Globals.LanguageList.Add(fromLanguage)
                                Me.UpdateLanguagePairs()
                            End If
                        Catch exFrom As Exception

                        End Try
                    End If
                    If String.Compare(toLanguage.Name, "English", True) <> 0 Then
                        Try
                            If translator.IsExpiredLanguage(Globals.LicenseManager.SerialNumber(), toLanguage.Id) = True Then
                                If Globals.LanguageList.Contains(toLanguage) Then
                                    Globals.LanguageList.Remove(toLanguage)
                                End If
                                toLanguage.IsExpired = True
                                Me.RefreshComboItem(Me.cbxToLanguage, toLanguage)
                                Globals.LanguageList.Add(toLanguage)
                                Me.UpdateLanguagePairs()
                            End If
                        Catch exTo As Exception

                        End Try
                    End If
                    If (fromLanguage.IsExpired = False And toLanguage.IsExpired = False) Then
                        Return True
                    End If
                End If
                If Me._translationType = TranslationType.Url Then
                    If Not Me._isUpdateChecked Then
                        Me._isUpdateChecked = True
                        Return CheckRegistrationAndReminder()
                    Else : Return True
                    End If
                Else
                    If Me._filePurchasePending Then
                        Me._filePurchasePending = False
                        Return CheckRegistrationAndReminder()
                    Else : Return True
                    End If
                End If
            End If
        End If
    End Function

    Private Sub RefreshComboItem(ByVal tscb As ToolStripComboBox, ByVal l As Languages.LanguageInfo)
        Dim langListInComboBox_var As Languages.LanguageInfo = Nothing
        For itemCount As Integer = 0 To tscb.Items.Count - 1
            langListInComboBox_var = tscb.Items.Item(itemCount)

            If langListInComboBox_var.Id = l.Id Then
                Dim wasSelectedItem_var As Boolean = False

                If tscb.SelectedIndex = itemCount Then
                    wasSelectedItem_var = True
                End If
                tscb.Items.Remove(langListInComboBox_var)
                langListInComboBox_var.Name = l.Name
                langListInComboBox_var.IsPurchased = l.IsPurchased
                langListInComboBox_var.IsExpired = l.IsExpired
                tscb.Items.Insert(itemCount, langListInComboBox_var)
                If wasSelectedItem_var Then
                    tscb.SelectedIndex = itemCount
                End If
                Exit For

            End If
        Next
    End Sub

    Private Sub ShowPricingPage( _
        ByVal fromLanguage As Languages.LanguageInfo, _
        ByVal toLanguage As Languages.LanguageInfo)

        Dim reportString_Content As String = StringResources.StringLookup.GetString(44884)
        Dim labelString As String
        Dim skipFrom, skipTo As Boolean

        If Globals.IsRegisteredVersion = False Then
            labelString = Strings2.Message311()
            labelString = String.Format(labelString, Globals.HelpMenu.GetPricingPageLink)
        Else
            labelString = Strings2.Message310()

            If fromLanguage.IsPurchased And fromLanguage.IsExpired Or Not fromLanguage.IsPurchased Then skipFrom = True
            If toLanguage.IsPurchased And toLanguage.IsExpired Or Not toLanguage.IsPurchased Then skipTo = True

            Dim label2String As String
            If skipFrom Then
                If skipTo Then
                    label2String = Strings2.Message156()
                    label2String = String.Format(label2String, fromLanguage.Name, toLanguage.Name)
                Else
                    label2String = Strings2.SingleLanguageIncludes()
                    label2String = String.Format(label2String, fromLanguage.Name)
                End If
            Else
                label2String = Strings2.SingleLanguageIncludes()
                label2String = String.Format(label2String, toLanguage.Name)
            End If
            labelString = String.Format(labelString, label2String, Globals.HelpMenu.GetPricingPageLink)
        End If

        Me.webBrowser.DocumentText = String.Format(reportString_Content, labelString)

    End Sub

    Private Sub ShowTrialReminder(ByVal fromLanguage As Languages.LanguageInfo, _
    ByVal toLanguage As Languages.LanguageInfo)

        If Globals.IsRegisteredVersion = True Then
            Exit Sub
        End If

        Dim purchaseReminderForm_locstring As PurchaseReminderStrings

        If Globals.IsRegisteredVersion = False Then
            purchaseReminderForm_locstring.DialogHeader = Strings2.Message133()
            purchaseReminderForm_locstring.LimitationString = Strings2.Message132()
            purchaseReminderForm_locstring.NoteString = StringResources.StringLookup.GetString(8952)

        Else
            purchaseReminderForm_locstring.DialogHeader = Strings2.Message128()
            purchaseReminderForm_locstring.LimitationString = Strings2.Message131()
            purchaseReminderForm_locstring.NoteString = String.Empty
            purchaseReminderForm_locstring.BuyNowDesc = Strings2.Message19()
            purchaseReminderForm_locstring.PurchaseByPhoneDesc = Strings2.Message178()
            purchaseReminderForm_locstring.EnterSerialNumberDesc = Strings2.Message55()
        End If

        purchaseReminderForm_locstring.BtnContinueFreeTrial = Strings2.Message36()

        Dim purRem_returnValue = Globals.HelpMenu.ShowPurchaseReminder(purchaseReminderForm_locstring)

        Select Case purRem_returnValue
            Case DialogResults.Cancel
                Exit Select

            Case DialogResults.Continue


            Case DialogResults.BuyNowClick
                OpenSerialKeyDialog()

            Case DialogResults.BuyPhone
        End Select
    End Sub

    Private Sub SwitchGUIAccess(ByVal enable As Boolean)
        ' from and to language. enable/disable
        Me.cbxFromLanguage.Enabled = enable
        Me.cbxToLanguage.Enabled = enable

        Me.tbarWordsToExclude.Enabled = enable 'exclude words
        Me.mnuWordsToExclude.Enabled = enable
        Me.tbarTagsToExclude.Enabled = enable 'exclude tags
        Me.mnuTagsToExclude.Enabled = enable

        Me.mnuAddFilesToTranslate.Enabled = enable ' For adding files.
        Me.mnuAddFolderToTranslate.Enabled = enable ' For adding folder of files

        Me.tbarFileToTranslate.Enabled = enable
        Me.tbarFolderToTranslate.Enabled = enable

        If enable = True Then
            If Me.lvwConversion.Items.Count > 0 Then
                ' Me only enable me.btnClearList when there are items in lvw 
                ' and not when it is locked or translating.
                Me.btnClearList.Enabled = enable
            Else : Me.btnClearList.Enabled = Not enable
            End If

            ' Save Summary is enabled only when there are conversion pending or 
            ' in progress.
            If String.Compare(btnSaveSummaryAndTranslate.Text, Strings2.SaveSummary(), True) = 0 Then
                Me.mnuSaveSummary.Enabled = enable
            Else : Me.mnuSaveSummary.Enabled = Not enable
            End If
        Else
            Me.mnuSaveSummary.Enabled = enable
            Me.btnClearList.Enabled = enable
        End If

        Me.btnUrlTranslate.Enabled = enable ' translate btn - enable disable

        Me.mnuEnterSerialNumber.Enabled = enable 'menu bar serial #
        Me.tbarActivate.Enabled = enable
        Me.mnuDeactivateST.Enabled = enable
        Me.mnuQuickStart.Enabled = enable
        Me.mnuCheckUpgrade.Enabled = enable
    End Sub

    Public Shared Function GetLanguagePairId(ByVal languagePair As String) As Long
        Dim databaseProviderFactory As DbProviderFactory = DatabaseManager.DBProviderFactory
        Using connection As DbConnection = databaseProviderFactory.CreateConnection
            connection.ConnectionString = DatabaseManager.ConnectionString
            Using command As DbCommand = databaseProviderFactory.CreateCommand
                command.CommandType = CommandType.StoredProcedure
                command.CommandText = "GetLanguagePairId"
                command.Connection = connection

                Dim parameter As DbParameter = databaseProviderFactory.CreateParameter
                parameter.ParameterName = "LanguagePair"
                parameter.DbType = DbType.String
                parameter.Value = languagePair
                command.Parameters.Add(parameter)

                parameter = databaseProviderFactory.CreateParameter
                parameter.DbType = DbType.Int64
                parameter.ParameterName = "LanguageId"
                parameter.Direction = ParameterDirection.Output
                command.Parameters.Add(parameter)

                connection.Open()
                command.ExecuteNonQuery()
                connection.Close()

                Return CLng(parameter.Value)

            End Using
        End Using

    End Function

    ''' <summary>
    ''' Add the language on the combobox. Show a WaitForm if the background worker is not yet done loading language on DB.
    ''' </summary>
    Public Sub AddLanguages()
        Dim count As Integer = Languages.Language.RetrieveLanguagesCount

        ' Load languages into DB so that the selection of languages could be in any language
        If count = 0 Then
            If IsNothing(Me._backgroundWorker) Then
                Me._backgroundWorker = New BackgroundWorker
                Me._backgroundWorker.WorkerReportsProgress = True
                Me._backgroundWorker.WorkerSupportsCancellation = True
            Else
                If Me._backgroundWorker.IsBusy Then
                    Exit Sub
                End If
            End If

            Me._waitForm = New WaitForm(Strings2.Message234(), False)
            Me._backgroundWorker.RunWorkerAsync()
            If Not IsNothing(_waitForm) Then _waitForm.ShowDialog()

            If Not IsNothing(_waitForm) Then
                _waitForm.Dispose()
                _waitForm = Nothing
            End If
        End If

        If Globals.LanguageList.Count <= 0 Then
            Me.GetLanguagesFromClientDB(Me.cbxFromLanguage, ComboboxType.FromLanguage)
        End If

        If Globals.LanguageList.Count > 0 Then

            ' fill combobox for "From and To" language 
            FillLanguageCombobox(Me.cbxFromLanguage, ComboboxType.FromLanguage)
            FillLanguageCombobox(Me.cbxToLanguage, ComboboxType.ToLanguage)

            ' set the language -from : english and to : the localization language
            Me.SelectFromLanguage("English")
            Me.SelectToLanguage(System.Enum.GetName(GetType(LocalizationLanguages), Globals.objGeneralSettings.CurrentLocalizationLanguage))
        End If

    End Sub

#End Region

#Region "Events"

    Private Sub OnLoadLanguagesDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork

        Threading.Thread.CurrentThread.CurrentUICulture = Globals._currentCultureInfo

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        If worker.CancellationPending = True Then
            e.Cancel = True
        Else
            Try
                Me.SyncLanguagesFromService()
            Catch ex As System.Net.WebException
                ' error connecting to the internet
                If Not IsNothing(Me._waitForm) Then
                    Me._waitForm.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
                Me.HandleTranslationError(ex)
            Finally
                If Not IsNothing(Me._waitForm) Then
                    Me._waitForm.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End Try
        End If
    End Sub

    Private Sub SyncLanguagesFromService()
        Dim translator As WebReference.Translator = WebReferenceTranslatorProvider.CreateWebreferenceTranslator()
        Dim tempLanguageInfo As New Languages.LanguageInfo()
        Dim expiredLanguages As ArrayList = Nothing
        Dim supportedLanguages As WebReference.SupportedLanguage()
        If Not Globals.IsRegisteredVersion Then
            supportedLanguages = translator.GetTranslatableLanguages(String.Empty)
        Else
            supportedLanguages = translator.GetTranslatableLanguages(Globals.LicenseManager.SerialNumber())
        End If

        ' update list of languages in DB
        If Globals.LanguageList.Count > 0 Then
            For i As Integer = 0 To supportedLanguages.Length - 1
                tempLanguageInfo.Initialize(supportedLanguages(i).Id, supportedLanguages(i).Name, supportedLanguages(i).Code, supportedLanguages(i).IsPurchased, supportedLanguages(i).IsExpired)
                If Globals.LanguageList.Contains(tempLanguageInfo) = False Then
                    ' Check if already in list
                    Dim languageFound As Boolean = False
                    Dim languageToBeUpdated As New Languages.LanguageInfo

                    For Each languageToBeUpdated In Globals.LanguageList
                        If languageToBeUpdated.Id = tempLanguageInfo.Id Then
                            languageFound = True
                            Exit For
                        End If
                    Next

                    If languageFound = False Then
                        'not found
                        Globals.LanguageList.Add(tempLanguageInfo)
                    Else
                        ' found
                        ' Remove from list
                        Globals.LanguageList.Remove(languageToBeUpdated)
                        Globals.LanguageList.Add(tempLanguageInfo)
                    End If
                    Languages.Language.Add(tempLanguageInfo)
                    If IsNothing(Me._addedLanguagesForm) = False Then
                        Me.ListAddedLanguage(tempLanguageInfo.Name)
                    End If
                End If
            Next

            For Each lInfo As Languages.LanguageInfo In Globals.LanguageList
                Dim languageFound As Boolean = False
                ' look for the language of the list among the supported languages
                For i As Integer = 0 To supportedLanguages.Length - 1
                    If lInfo.Id = supportedLanguages(i).Id Then
                        languageFound = True
                        Exit For
                    End If
                Next
                If languageFound = False Then
                    If IsNothing(expiredLanguages) Then
                        expiredLanguages = New ArrayList
                    End If
                    expiredLanguages.Add(lInfo)
                End If
            Next
            If IsNothing(expiredLanguages) = False Then
                For i As Integer = 0 To expiredLanguages.Count - 1

                    Dim langInfo As Languages.LanguageInfo = CType(expiredLanguages.Item(i), Languages.LanguageInfo)
                    tempLanguageInfo = langInfo
                    Globals.LanguageList.Remove(tempLanguageInfo)
                    If IsNothing(Me._addedLanguagesForm) = False Then
                        Me.ListAddedLanguage(tempLanguageInfo.Name)
                    End If
                Next
            End If
        Else
            Globals.LanguageList.Clear()
            For i As Integer = 0 To supportedLanguages.Length - 1
                tempLanguageInfo.Initialize(supportedLanguages(i).Id, supportedLanguages(i).Name, supportedLanguages(i).Code, supportedLanguages(i).IsPurchased, supportedLanguages(i).IsExpired)

                Languages.Language.Add(tempLanguageInfo)
                Globals.LanguageList.Add(tempLanguageInfo)
            Next
        End If
        Me.UpdateLanguagePairs()

    End Sub

    ''' <summary>
    ''' Lists a language in the added-languages form. The sync also runs on worker threads, so the
    ''' call is moved to the UI thread, where the form is still looked for.
    ''' </summary>
    Private Sub ListAddedLanguage(ByVal languageName As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf ListAddedLanguage), languageName)
        ElseIf IsNothing(Me._addedLanguagesForm) = False Then
            Me._addedLanguagesForm.lbxLanguages.Items.Add(languageName)
        End If
    End Sub
    Private Sub OnLoadLanguagesCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _backgroundWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            If Not IsNothing(Me._waitForm) Then
                Me._waitForm.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If
        ElseIf e.Cancelled Then
            If Not IsNothing(Me._waitForm) Then
                Me._waitForm.DialogResult = System.Windows.Forms.DialogResult.Abort
            End If

        Else
            If Not IsNothing(Me._waitForm) Then
                Me._waitForm.DialogResult = System.Windows.Forms.DialogResult.OK
            End If

        End If
    End Sub

    Private Function ContainsLanguageName(ByVal languageName As String, _
                                ByVal comboType As ComboboxType) As Boolean

        If comboType = ComboboxType.FromLanguage Then
            For i As Integer = 0 To cbxFromLanguage.Items.Count - 1
                If String.Compare(CType(cbxFromLanguage.Items(i), Languages.LanguageInfo).Name, languageName, True) = 0 Then ' string.compare ignore culture
                    Return True
                End If
            Next
        ElseIf (comboType = ComboboxType.ToLanguage) Then
            Dim toLanguageInfo As Languages.LanguageInfo
            For i As Integer = 0 To cbxToLanguage.Items.Count - 1
                toLanguageInfo = CType(cbxToLanguage.Items(i), Languages.LanguageInfo)

                If String.Compare(toLanguageInfo.Name, languageName, True) = 0 Then ' string.compare ignore culture
                    Return True
                End If
            Next
        End If

        Return False

    End Function

#End Region


End Class
