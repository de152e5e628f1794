' Keeps server-side translation memory in step with translation jobs, and builds the marked-up
' text that goes to and comes back from translation. FormatUnitMarkup wraps each text unit in
' start and end markers that carry its unit number. SplitByMarkers, ExtractTranslationTexts,
' ExtractSegmentText and ParseStringInfos take those markers back off. UpdateMemoryEntries matches
' each job's translated units to their memory entries, sets dates and the lock and ignore flags,
' and files the entries into per-job lists. BuildTranslatedTexts later turns those lists back into
' marked-up text. LastUpdateCheck should be set by InitializeServerDate before UpdateMemoryEntries
' runs, because every date computed there comes from it.
Namespace HtmlTranslation
	Partial Friend Class FileTranslator
		Implements IDisposable

#Region "Private Functions"

		''' <summary>
		''' Walks jobs, toTranslateInfos and memoryLists together by job index. Within a job, the
		''' i-th translated unit is paired with the i-th info and the i-th input text, so these must
		''' line up and be at least as long as translatedTexts, or indexing throws.
		''' </summary>
		Private Sub UpdateMemoryEntries(jobs As List(Of TranslationEngine.TranslationJob), toTranslateInfos As WebReference.ToTranslateInfo()(), ByRef memoryLists As List(Of List(Of WebReference.ServerTranslationMemoryInfo)), ByRef memoryEntries As List(Of WebReference.ServerTranslationMemoryInfo), destinationLanguage As Languages.LanguageInfo)

			Dim lockTranslation As Boolean

			Dim memoryInfo As WebReference.ServerTranslationMemoryInfo = Nothing

			For jobIndex As Integer = 0 To jobs.Count - 1
				Dim memoryList As List(Of WebReference.ServerTranslationMemoryInfo) = memoryLists(jobIndex)
				Dim infos As WebReference.ToTranslateInfo() = toTranslateInfos(jobIndex)

				' The value from GetFileName is split on unit markers and stripped of them, giving
				' one translated text per unit, in order.
				Dim translatedTexts As List(Of String) = ExtractTranslationTexts(SplitByMarkers(jobs(jobIndex).GetFileName()))
				Dim originalTexts As List(Of String) = jobs(jobIndex).GetInputFiles()

				For itemIndex As Integer = 0 To translatedTexts.Count - 1
					memoryInfo = infos(itemIndex).ServerTranslationMemoryInfo
					' The lock is cleared for every entry, so only the branches below can set it
					' again.
					memoryInfo.LockTranslation = False

					' An empty stored target is rechecked 30 days after the server date, with the
					' time part dropped: day D gives day D+30.
					If (memoryInfo.TargetText = String.Empty) Then
						memoryInfo.NextUpdateDate = LastUpdateCheck.AddDays(30).Date
					Else
						' This is a trimmed, case-sensitive match. When the stored translation
						' equals the new one, ComputeNextUpdateDate gets lockTranslation set to
						' False, and its value after the call is copied to the entry.
						If (String.Compare(memoryInfo.TargetText.Trim(), translatedTexts(itemIndex).Trim()) = 0) Then
							lockTranslation = False
							memoryInfo.NextUpdateDate = TranslationMemory.TranslationMemoryRepository.ComputeNextUpdateDate(LastUpdateCheck, memoryInfo.LastUpdatedDate, memoryInfo.NextUpdateDate, lockTranslation)
							memoryInfo.LockTranslation = lockTranslation
						Else
							' A stored translation that differs from the new one is rechecked
							' thirty days after the server date.
							memoryInfo.NextUpdateDate = TranslationMemory.TranslationMemoryRepository.AddThirtyDays(LastUpdateCheck)
						End If
					End If


					' These branches choose which language id and text the entry records.
					' Comparing translated with original text only matters when SkipUnchangedFiles
					' is off, subfolders are off, and source and target language ids are equal.
					If (jobs(jobIndex).GetSkipUnchangedFiles() = False) Then
						If (jobs(jobIndex).GetIncludeSubfolders() = False) Then
							If (jobs(jobIndex).GetSourceLanguage().Id = jobs(jobIndex).GetTargetLanguage().Id) Then
								If (String.Compare(translatedTexts(itemIndex).Trim(), originalTexts(itemIndex).Trim()) = 0) Then
									' The unit came back identical to its input. If the stored
									' source matches too, the entry stays unlocked; otherwise it
									' is stored locked.
									If (String.Compare(memoryInfo.SourceText, translatedTexts(itemIndex).Trim()) = 0) Then
										memoryInfo.SourceLanguageId = jobs(jobIndex).GetSourceLanguage().Id
										memoryInfo.TargetText = translatedTexts(itemIndex)
										memoryInfo.IgnoreTranslation = False
									Else
										memoryInfo.SourceLanguageId = jobs(jobIndex).GetSourceLanguage().Id
										memoryInfo.TargetText = translatedTexts(itemIndex)
										memoryInfo.IgnoreTranslation = False
										memoryInfo.LockTranslation = True
									End If
								Else
									' The text changed although source and target languages are
									' equal. If IsBingPreferredForLanguage holds for either
									' language, the original input is stored under the target
									' language id; otherwise the translated text is stored under
									' the source id. Or evaluates both calls.
									If (Languages.Language.IsBingPreferredForLanguage(jobs(jobIndex).GetSourceLanguage().Name)) Or (Languages.Language.IsBingPreferredForLanguage(destinationLanguage.Name)) Then
										memoryInfo.SourceLanguageId = jobs(jobIndex).GetTargetLanguage().Id
										memoryInfo.TargetText = originalTexts(itemIndex)
										memoryInfo.IgnoreTranslation = False
									Else
										memoryInfo.SourceLanguageId = jobs(jobIndex).GetSourceLanguage().Id
										memoryInfo.TargetText = translatedTexts(itemIndex)
										memoryInfo.IgnoreTranslation = False
									End If
								End If
							Else
								memoryInfo.SourceLanguageId = jobs(jobIndex).GetSourceLanguage().Id
								memoryInfo.TargetText = translatedTexts(itemIndex)
								memoryInfo.IgnoreTranslation = False
							End If
						Else
							memoryInfo.SourceLanguageId = jobs(jobIndex).GetSourceLanguage().Id
							memoryInfo.TargetText = translatedTexts(itemIndex)
							memoryInfo.IgnoreTranslation = False
						End If
					Else
						' With SkipUnchangedFiles on, the entry stores the original input under
						' the target language id when subfolders are off. When subfolders are on,
						' it stores the translated text but sets IgnoreTranslation.
						If (jobs(jobIndex).GetIncludeSubfolders() = False) Then
							memoryInfo.SourceLanguageId = jobs(jobIndex).GetTargetLanguage().Id
							memoryInfo.TargetText = originalTexts(itemIndex)
							memoryInfo.IgnoreTranslation = False
						Else
							memoryInfo.SourceLanguageId = jobs(jobIndex).GetSourceLanguage().Id
							memoryInfo.TargetText = translatedTexts(itemIndex)
							memoryInfo.IgnoreTranslation = True
						End If
					End If

					' The entry is stamped with the server date, inserted at its
					' IndexInTranslatedList position in the job's list, and also appended to the
					' flat memoryEntries list.
					memoryInfo.LastUpdatedDate = LastUpdateCheck.Date
					memoryList.Insert(infos(itemIndex).IndexInTranslatedList, memoryInfo)
					memoryEntries.Add(memoryInfo)
				Next
				memoryLists(jobIndex) = memoryList
			Next
		End Sub

		''' <summary>
		''' Concatenates each info's source text, wrapped in markers with its StringUnitNumber, in
		''' array order; an empty array gives an empty string.
		''' </summary>
		Private Function BuildSourceText(infos As WebReference.ToTranslateInfo()) As String

			Dim info As WebReference.ToTranslateInfo
			Dim text As String = String.Empty
			For index As Integer = 0 To infos.Length - 1
				info = infos(index)
				text = text & FormatUnitMarkup(info.ServerTranslationMemoryInfo.SourceText, info.StringUnitNumber)
			Next

			Return text
		End Function

		''' <summary>
		''' Returns elements whose translation matches their constant after two replacements,
		''' compared case-insensitively (the True flag). Each result records its index and its text
		''' lowered and rewrapped with its id. The loop runs over constToTranslate.Count, so
		''' translatedElements must be at least as long.
		''' </summary>
		Private Function FindSegmentsToRetranslate(constToTranslate As ArrayList, translatedElements As ArrayList) As List(Of ToReTranslate)

			Dim text As String

			Dim listToReturn As New List(Of ToReTranslate)
			Dim infoToAdd As New ToReTranslate()
			Dim stringConst As String = String.Empty
			Dim segmentText As String = String.Empty

			For index As Integer = 0 To constToTranslate.Count - 1

				text = CStr(translatedElements(index))
				If (String.Compare(text, CStr(constToTranslate(index)).Replace(StringResources.StringLookup.GetString(11854), StringResources.StringLookup.GetString(5194)).Replace(StringResources.StringLookup.GetString(17966), StringResources.StringLookup.GetString(5188)), True) = 0) Then
					infoToAdd.IndexInTranslatedElementsList = index
					' ExtractSegmentText also sets stringConst to the segment's id through its
					' ByRef parameter.
					segmentText = ExtractSegmentText(text, stringConst)
					' A unit is skipped if its text starts with one resource string, equals either
					' of two others, or is already all lower case.
					If (Not segmentText.StartsWith(StringResources.StringLookup.GetString(12384)) And Not segmentText = StringResources.StringLookup.GetString(1686) And Not segmentText = StringResources.StringLookup.GetString(11582) AndAlso String.Compare(segmentText, segmentText.ToLower()) <> 0) Then
						infoToAdd.StringToTranslate = WrapWithTag(segmentText.ToLower(), stringConst)
						listToReturn.Add(infoToAdd)
					End If
				End If
			Next

			Return listToReturn

		End Function

		''' <summary>
		''' Skips the first two characters, takes the id up to the first terminator string, then
		''' removes the start and end markers built from that id. Text under two characters long, or
		''' text with no terminator, makes Substring throw.
		''' </summary>
		Private Function ExtractSegmentText(text As String, Optional ByRef segmentId As String = "") As String

			Dim startMarker As String
			Dim endMarker As String

			Dim remainder As String = text

			remainder = remainder.Substring(2)

			segmentId = remainder.Substring(0, remainder.IndexOf(StringResources.StringLookup.GetString(5194)))
			startMarker = StringResources.StringLookup.GetString(13218) & segmentId & StringResources.StringLookup.GetString(5194)
			endMarker = StringResources.StringLookup.GetString(13208) & segmentId & StringResources.StringLookup.GetString(5194)

			Return text.Replace(startMarker, String.Empty).Replace(endMarker, String.Empty)
		End Function

		''' <summary>
		''' Joins the strings in list order, so each part lines up by index with the entry that
		''' ReplaceTranslatedElements will use.
		''' </summary>
		Private Function JoinStringsToTranslate(toReTranslateList As List(Of ToReTranslate)) As String

			Dim info As ToReTranslate

			Dim text As String = String.Empty
			For index As Integer = 0 To toReTranslateList.Count - 1
				info = toReTranslateList(index)
				text = text & info.StringToTranslate
			Next

			Return text
		End Function

		''' <summary>
		''' Plain in-order concatenation of each item's ToString; an empty list gives an empty
		''' string.
		''' </summary>
		Private Function JoinArrayListText(collectionToReturn As ArrayList) As String

			Dim text As String = String.Empty
			For index As Integer = 0 To collectionToReturn.Count - 1
				text = text & collectionToReturn(index).ToString()
			Next

			Return text
		End Function

		''' <summary>
		''' Same markup as BuildSourceText, built from a List instead of an array.
		''' </summary>
		Private Function BuildSourceTextFromList(subTranslatedlist As List(Of WebReference.ToTranslateInfo)) As String

			Dim text As String = String.Empty
			For index As Integer = 0 To subTranslatedlist.Count - 1
				text = text & FormatUnitMarkup(subTranslatedlist(index).ServerTranslationMemoryInfo.SourceText, subTranslatedlist(index).StringUnitNumber)
			Next

			Return text
		End Function

		''' <summary>
		''' newElements(i) replaces the element at the index stored in toReplaceList(i). Removing
		''' and then inserting keeps the list length and every other position unchanged.
		''' toReplaceList needs at least as many entries as newElements.
		''' </summary>
		Private Sub ReplaceTranslatedElements(ByRef translatedElements As ArrayList, newElements As ArrayList, toReplaceList As List(Of ToReTranslate))
			For index As Integer = 0 To newElements.Count - 1
				Dim toReplaceInfo As ToReTranslate = toReplaceList(index)
				translatedElements.RemoveAt(toReplaceInfo.IndexInTranslatedElementsList)
				translatedElements.Insert(toReplaceInfo.IndexInTranslatedElementsList, newElements(index))
			Next
		End Sub

		''' <summary>
		''' Applies the same marker stripping as ExtractSegmentText to every segment and returns the
		''' texts in order.
		''' </summary>
		Private Shared Function ExtractTranslationTexts(segments As ArrayList) As List(Of String)

			Dim texts As New List(Of String)
			For index As Integer = 0 To segments.Count - 1

				Dim text As String = CStr(segments(index))

				text = text.Substring(2)

				Dim segmentId As String = text.Substring(0, text.IndexOf(StringResources.StringLookup.GetString(5194)))
				Dim startMarker As String = StringResources.StringLookup.GetString(13218) & segmentId & StringResources.StringLookup.GetString(5194)
				Dim endMarker As String = StringResources.StringLookup.GetString(13208) & segmentId & StringResources.StringLookup.GetString(5194)
				texts.Add(CStr(segments(index)).Replace(startMarker, String.Empty).Replace(endMarker, String.Empty))
			Next

			Return texts
		End Function

		''' <summary>
		''' The proxy, with credentials if LogOnToProxy is set, and the 120000 ms timeout are
		''' applied only for a proxy connection with a non-empty address. Otherwise the client keeps
		''' its defaults.
		''' </summary>
		Private Sub InitializeServerDate()
			Dim objTranslator As New WebReference.Translator

			If objGeneralSettings.CurrentConnectionType = ConnectionType.Proxy AndAlso objGeneralSettings.CurrentProxySettings.IPAddress <> String.Empty Then
				objTranslator.Proxy = New System.Net.WebProxy(objGeneralSettings.CurrentProxySettings.IPAddress, objGeneralSettings.CurrentProxySettings.Port)

				If objGeneralSettings.CurrentProxySettings.LogOnToProxy = True Then
					'use credentials
					Dim proxyCredential As New System.Net.NetworkCredential(objGeneralSettings.CurrentProxySettings.UserName, objGeneralSettings.CurrentProxySettings.Password)
					objTranslator.Proxy.Credentials = proxyCredential
				End If
				objTranslator.Timeout = 120 * 1000
			End If

			LastUpdateCheck = objTranslator.GetServerDate()
		End Sub

		''' <summary>
		''' Emits the start marker, the number formatted with numberFormat, a terminator, the text,
		''' the end marker, the same number and the terminator. Using numberFormat here and in
		''' ParseStringInfos lets the number parse back.
		''' </summary>
		Private Function FormatUnitMarkup(text As String, unitNumber As Double) As String
			Return (StringResources.StringLookup.GetString(13218) & unitNumber.ToString(numberFormat) & StringResources.StringLookup.GetString(5194) & text & StringResources.StringLookup.GetString(13208) & unitNumber.ToString(numberFormat) & StringResources.StringLookup.GetString(5194))
		End Function

		''' <summary>
		''' For each segment, skips two characters, parses the unit number up to the terminator,
		''' then takes the trimmed text up to a different resource string. A missing delimiter makes
		''' Substring throw.
		''' </summary>
		Private Function ParseStringInfos(segments As ArrayList) As List(Of StringInfo)

			Dim textFromSpan As String
			Dim textToReturn As New List(Of StringInfo)
			Dim info As New StringInfo

			For index As Integer = 0 To segments.Count - 1

				textFromSpan = segments(index).ToString()
				textFromSpan = textFromSpan.Substring(2)
				Dim unitNumber As Double = Double.Parse(textFromSpan.Substring(0, textFromSpan.IndexOf(StringResources.StringLookup.GetString(5194))), numberFormat)
				textFromSpan = textFromSpan.Substring(textFromSpan.IndexOf(StringResources.StringLookup.GetString(5194)) + 1)
				textFromSpan = textFromSpan.Substring(0, textFromSpan.IndexOf(StringResources.StringLookup.GetString(5200)))
				info.StringUnitNumber = unitNumber
				info.StringTotranslate = textFromSpan.Trim()
				textToReturn.Add(info)
			Next

			Return textToReturn
		End Function

		''' <summary>
		''' For each job, parses unit numbers from its source text and wraps the i-th memory entry's
		''' TargetText with the i-th unit number, giving one marked-up string per job. The memory
		''' list must not be longer than the parsed units.
		''' </summary>
		Private Function BuildTranslatedTexts(memoryLists As List(Of List(Of WebReference.ServerTranslationMemoryInfo)), sourceTexts As ArrayList) As ArrayList

			Dim results As New ArrayList
			Dim text As String = String.Empty
			For index As Integer = 0 To memoryLists.Count - 1
				Dim memoryList As List(Of WebReference.ServerTranslationMemoryInfo) = memoryLists(index)
				Dim info As List(Of StringInfo) = ParseStringInfos(SplitByMarkers(CStr(sourceTexts(index))))
				For i As Integer = 0 To memoryList.Count - 1
					text = text & FormatUnitMarkup(memoryList(i).TargetText, info(i).StringUnitNumber)
				Next
				results.Add(text)
				text = String.Empty
			Next
			Return results
		End Function

#End Region

		''' <summary>
		''' Any exception from the SOAP call sets textIsBig to True, is logged, and leaves an empty
		''' result. On success, textIsBig keeps whatever value the caller passed in.
		''' </summary>
		Public Shared Function TranslateWithBing(textToTranslate As String, scrLang As String, dstLang As String, Optional ByRef textIsBig As Boolean = False) As String

			Dim translatedText As String = String.Empty
			Try
				Dim objtranslation As New BingTranslationService.SoapService
				translatedText = objtranslation.Translate(StringResources.StringLookup.GetString(4338), textToTranslate, scrLang, dstLang)
			Catch ex As Exception
				textIsBig = True
				WriteLog(StringResources.StringLookup.GetString(17974) & ex.ToString)
			End Try

			Return translatedText
		End Function


#Region "Global Vars"

#End Region
	End Class
End Namespace
