' Keeps two list views in step with the working directory from settings: a folder list of
' subfolders with their .sor counts, and a file list of trace files whose type follows the
' selected tab. FileList_Refresh drives both. It rebuilds the folder list at once, remembers which
' file rows are coloured as loaded, then restarts a BackgroundWorker that reads the files and
' passes rows to the UI thread in batches. On completion the colours come back and the columns are
' fitted, which sizes the splitter and then the folder columns to the file list's total width.
Imports System.IO

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Adds one folder-list row whose Name keeps the full path while Text shows only the last path
	''' segment. The literal "[BACK]" is a sentinel row with no sub-items, tinted light yellow.
	''' Other rows get the sub-items file count, date and a "*" marker when isProject is set.
	''' </summary>
	Sub ProjectList_AddNewEntry(ByVal path As String, ByVal numFiles As Integer, ByVal _date As String, ByVal isProject As Boolean)
		Dim itm As ListViewItem = New ListViewItem
		If path = "[BACK]" Then
			itm.Name = path
			itm.Text = path
			ListView_ProjectList.Items.Add(itm)
			itm.BackColor = Color.LightYellow
		Else
			itm.Name = path
			itm.Text = System.IO.Path.GetFileName(path)
			itm.SubItems.Add(numFiles)
			itm.SubItems.Add(_date)
			If isProject Then
				itm.SubItems.Add("*")
			Else
				itm.SubItems.Add("")
			End If
			ListView_ProjectList.Items.Add(itm)
		End If
	End Sub
	''' <summary>
	''' Walks depth-first and returns True at the first .pjt or .sor file found at any depth,
	''' comparing extensions case-insensitively through ToUpper. Exceptions from unreadable folders
	''' are not caught here.
	''' </summary>
	Function PathHasFiles(path As String) As Boolean
		Dim files() As String = Directory.GetFiles(path)
		For Each file As String In files
			If System.IO.Path.GetExtension(file).ToUpper = ".PJT" Then Return True
			If System.IO.Path.GetExtension(file).ToUpper = ".SOR" Then Return True
		Next
		Dim folders() As String = Directory.GetDirectories(path)
		For Each folder As String In folders
			If PathHasFiles(folder) Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' The "[BACK]" row is added before the directory check, so even a missing working directory
	''' leaves that one row in the list.
	''' </summary>
	Sub ProjectList_Refresh()
		Dim workingDirectory As String = My.Settings.FileDirectory

		ListView_ProjectList.BeginUpdate()
		ListView_ProjectList.Items.Clear()
		ProjectList_AddNewEntry("[BACK]", 0, "", False)
		If Directory.Exists(workingDirectory) = False Then
			ListView_ProjectList.EndUpdate()
			Exit Sub
		End If

		' Only the direct subfolders are listed, and files are counted only at their top level,
		' unlike the recursive search in PathHasFiles.
		Dim projectList As String() = Directory.GetDirectories(workingDirectory)
		For Each folder As String In projectList
			Dim numFiles As Integer = 0
			Dim _date As String = ""
			Dim projfilePath As String = ""

			Dim dInfo As New DirectoryInfo(folder)
			' A folder carrying any one of these attribute flags is left out of the list entirely.
			If dInfo.Attributes.HasFlag(FileAttributes.Hidden) Or dInfo.Attributes.HasFlag(FileAttributes.Archive) Or dInfo.Attributes.HasFlag(FileAttributes.Compressed) Or dInfo.Attributes.HasFlag(FileAttributes.Encrypted) Or dInfo.Attributes.HasFlag(FileAttributes.Offline) Or dInfo.Attributes.HasFlag(FileAttributes.ReadOnly) Or dInfo.Attributes.HasFlag(FileAttributes.System) Then
				Continue For
			End If

			Try
				Dim files() As String = Directory.GetFiles(folder)
				For Each File As String In files
					'check if PJT file
					If Path.GetExtension(File).ToUpper = ".PJT" Then
						projfilePath = File
					End If
					If Path.GetExtension(File).ToUpper = ".SOR" Then
						numFiles += 1
					End If
				Next
			Catch ex As Exception
				' A folder whose files cannot be listed is skipped rather than shown with a
				' partial count.
				Continue For
			End Try

			' _date is never filled above, so the folder's creation time is always used; the
			' escaped slashes keep "/" as the separator whatever the culture's date separator is.
			If _date = "" Then
				_date = Directory.GetCreationTime(folder).ToString("MM\/dd\/yyyy")
			End If

			' Rows are always added with isProject False, so the marker column stays empty even
			' when a .pjt file was found.
			ProjectList_AddNewEntry(folder, numFiles, _date, False)
		Next

		ListView_ProjectList.EndUpdate()
	End Sub

	Sub FileList_Refresh()
		TextBox_FileListDirectory.Text = My.Settings.FileDirectory

		' If ProjectList_Refresh throws after BeginUpdate, this EndUpdate balances it so the
		' folder list is not left frozen.
		Try
			ProjectList_Refresh()
		Catch ex As Exception
			ListView_ProjectList.EndUpdate()
		End Try

		'store path to loaded primary and secondary files
		PathOfPrimaryLoadedFile = ""
		' The loaded traces are known here only by row colour (red for primary, blue for
		' secondary), so their paths are saved before the list is cleared and the colours are put
		' back in RunWorkerCompleted.
		PathOfSecondaryLoadedFile = ""
		Try
			For Each item As ListViewItem In ListView_FileList.Items
				If item.ForeColor = Color.Red Then
					PathOfPrimaryLoadedFile = item.Name
				ElseIf item.ForeColor = Color.Blue Then
					PathOfSecondaryLoadedFile = item.Name
				End If
			Next
		Catch ex As Exception
		End Try

		' The worker calls Me.Invoke, which waits for this UI thread, so the loop pumps messages
		' with DoEvents instead of blocking; a plain wait would never let the worker finish.
		' RunWorkerAsync below also throws if the worker is still busy.
		If BackgroundWorker_UpdateFileList.IsBusy Then
			BackgroundWorker_UpdateFileList.CancelAsync()
			While BackgroundWorker_UpdateFileList.IsBusy = True
				My.Application.DoEvents()
			End While
		End If
		ListView_FileList.Items.Clear()
		BackgroundWorker_UpdateFileList.RunWorkerAsync()


	End Sub

	''' <summary>
	''' Appends to the caller's list without clearing it, treating each item's Name as its path.
	''' typeFilter must include the dot (for example ".sor") and is matched case-insensitively; an
	''' empty filter takes every selected item.
	''' </summary>
	Sub FileList_GetSelectedItemPaths(ByRef items As List(Of String), Optional ByVal typeFilter As String = "")
		For Each item As ListViewItem In ListView_FileList.SelectedItems
			If typeFilter <> "" Then
				If Path.GetExtension(item.Name).ToUpper <> typeFilter.ToUpper Then
					Continue For
				End If
			End If
			items.Add(item.Name)
		Next
	End Sub
	''' <summary>
	''' Same as FileList_GetSelectedItemPaths, but over every row instead of only the selected ones.
	''' </summary>
	Sub FileList_GetAllItemPaths(ByRef items As List(Of String), Optional ByVal typeFilter As String = "")
		For Each item As ListViewItem In ListView_FileList.Items
			If typeFilter <> "" Then
				If Path.GetExtension(item.Name).ToUpper <> typeFilter.ToUpper Then
					Continue For
				End If
			End If
			items.Add(item.Name)
		Next
	End Sub
	Private Sub BackgroundWorker_UpdateFileList_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_UpdateFileList.DoWork
		Dim count As Object = 0
		Dim autosize As Boolean = False
		Dim FileCache As New Collection
		Dim workingDirectory As String = My.Settings.FileDirectory
		Dim extension As String = ""
		' The default instance (frmMain.STANDARD_* ...) is kept per thread: on this worker it is this
		' window, so the traces are judged with its standards and no second window is built.
		My.Forms.m_frmMain = Me
		' The list is filled on the UI thread: Mono's controls and drawing are not safe to touch from
		' the worker thread.
		Dim addCached As Action = Sub()
									   ListView_FileList.BeginUpdate()
									   For Each entry As FileListEntry In FileCache
										   FileList_AddNewEntry(entry.filepath, entry.name, entry._date, entry.range, entry.wavelength, entry.pulsewidth, entry.pass)
									   Next
									   ListView_FileList.EndUpdate()
								   End Sub

		' The file type follows the selected tab; if no known tab matches, extension stays empty
		' and only files without an extension pass the filter below.
		If Me.Tab_Control.SelectedTab.Name = "OTDR_Tab_Page" Then
			extension = ".sor"
		ElseIf Me.Tab_Control.SelectedTab.Name = "OSA_Tab_Page" Then
			extension = ".osa"
		ElseIf Me.Tab_Control.SelectedTab.Name = "LTS_Tab_Page" Then
			extension = ".lts"
		End If

		If Directory.Exists(workingDirectory) = False Then Exit Sub

		Dim files As String() = Directory.GetFiles(workingDirectory)
		For Each file As String In files
			' Cancellation is checked once per file; exiting here drops any rows still in
			' FileCache that were not yet handed to the UI.
			If BackgroundWorker_UpdateFileList.CancellationPending Then
				e.Cancel = True
				Exit Sub
			End If
			'check if file has correct extension (sor)
			If Path.GetExtension(file).ToUpper <> extension.ToUpper Then
				Continue For
			End If

			Dim newItem As FileListEntry = New FileListEntry

			If extension = ".sor" Then
				'create new otdr trace
				Dim otUntouched As OTDR_Trace_Class
				otUntouched = New OTDR_Trace_Class(file)
				' A .sor file that fails to load is skipped and is not counted toward the batch of
				' 20.
				If otUntouched.Load = False Then
					Continue For
				End If
				otUntouched.DeterminePassFail()


				newItem.filepath = file
				newItem.name = Path.GetFileName(file)

				' Keeps only the text before the first space of the header's test date.
				newItem._date = otUntouched.Header.TestDate.Split(" ")(0)
				newItem.range = otUntouched.RangeString
				newItem.wavelength = otUntouched.WavelengthString
				newItem.pulsewidth = otUntouched.PulseWidthString
				newItem.pass = otUntouched.Pass
				FileCache.Add(newItem)
			ElseIf extension = ".lts" Then
				newItem.filepath = file
				newItem.name = Path.GetFileName(file)

				' Unlike the folder list, this format string leaves "/" unescaped, so the current
				' culture's date separator is used.
				newItem._date = LTS.getDate(file).ToString("MM/dd/yyyy")
				newItem.pass = True
				FileCache.Add(newItem)
			ElseIf extension = ".osa" Then
				newItem.filepath = file
				newItem.name = Path.GetFileName(file)
				newItem._date = OSA_File_Class.getDate(file)
				newItem.pass = True
				FileCache.Add(newItem)
			End If
			' Rows are flushed every 20 counted files. Me.Invoke is synchronous, so FileCache can
			' be cleared right after it. For example, 45 loadable files are flushed at 20 and 40,
			' and the final Invoke below adds the last 5.
			count += 1
			If (count Mod 20) = 0 Then
				Me.Invoke(addCached)
				' Columns are auto-sized once, after the first batch, so early rows are readable
				' before the scan ends.
				If Not autosize Then
					Me.Invoke(Sub() FileList_AutoSize())
					autosize = True
				End If
				FileCache.Clear()
			End If
		Next
		Me.Invoke(addCached)

	End Sub
	Private Sub BackgroundWorker_UpdateFileList_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker_UpdateFileList.ProgressChanged

	End Sub
	''' <summary>
	''' Runs on the UI thread after the worker ends, whether it finished, was cancelled or left
	''' early because the directory was missing.
	''' </summary>
	Private Sub BackgroundWorker_UpdateFileList_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker_UpdateFileList.RunWorkerCompleted
		FileList_AutoSize()
		'highlight entry of loaded trace
		For Each item As ListViewItem In ListView_FileList.Items
			If item.Name = PathOfPrimaryLoadedFile Then
				item.ForeColor = Color.Red
			ElseIf item.Name = PathOfSecondaryLoadedFile Then
				item.ForeColor = Color.Blue
			End If
		Next
		ListView_FileList.EndUpdate()
	End Sub
	Function FileList_GetTotalColumnWidth() As Integer
		Dim totalWidth As Integer = 0
		For Each Col As ColumnHeader In ListView_FileList.Columns
			totalWidth += Col.Width
		Next
		Return totalWidth
	End Function

	''' <summary>
	''' Resizes the first three folder columns twice, once to fit the header and once to fit the
	''' content, and keeps the larger width of each. The columns are left at their content widths,
	''' and the arrays are filled in place, so each must hold at least three entries.
	''' </summary>
	Sub FolderList_AutoSize_GetDesiredSize(ByRef header() As Integer, ByRef content() As Integer, ByRef largest() As Integer)
		'get desired size of columns by auto resize to fit header size
		ListView_ProjectList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
		For i As Integer = 0 To 2
			header(i) = ListView_ProjectList.Columns(i).Width
		Next
		'get desired size of columns by auto resize to fit content size
		ListView_ProjectList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
		For i As Integer = 0 To 2
			content(i) = ListView_ProjectList.Columns(i).Width
		Next
		'compare column modes' preferred sizes and get largest
		For i As Integer = 0 To 2
			If header(i) > content(i) Then
				largest(i) = header(i)
			Else
				largest(i) = content(i)
			End If
		Next

	End Sub
	''' <summary>
	''' The target width is the file list's total column width. If the three desired widths fit, the
	''' leftover is shared equally: target 220 with widths 80, 40 and 60 leaves 40, so 13.33 is
	''' added to each and stored as a whole number (13). On False, the columns keep their
	''' content-fit widths.
	''' </summary>
	Function FolderList_AutoSize_Try() As Boolean
		Dim totalWidth As Object = FileList_GetTotalColumnWidth()

		Dim header() As Integer = New Integer(2) {}
		Dim content() As Integer = New Integer(2) {}
		Dim largest() As Integer = New Integer(2) {}
		FolderList_AutoSize_GetDesiredSize(content, header, largest)

		Dim sum As Integer = 0
		For i As Integer = 0 To 2
			sum += largest(i)
		Next
		If sum <= totalWidth Then
			Dim totalDiff As Object = totalWidth - sum
			Dim diffperItem As Object = totalDiff / 3
			For i As Integer = 0 To 2
				ListView_ProjectList.Columns(i).Width = largest(i) + diffperItem
			Next
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' Tries ever smaller layouts until the three columns fit: full header texts at 8 points, a
	''' shorter folder header, "#" as the files header, then smaller fonts. The first layout that
	''' fits ends the method.
	''' </summary>
	Sub FolderList_AutoSize()
		ListView_ProjectList.BeginUpdate()

		ListView_ProjectList.Font = New Font(New FontFamily("Microsoft Sans Serif"), 8, FontStyle.Regular)
		For Each item As ListViewItem In ListView_ProjectList.Items
			item.Font = New Font(New FontFamily("Microsoft Sans Serif"), 8, FontStyle.Regular)
		Next
		ListView_ProjectList.Columns(0).Text = My.Resources.str_Folder_Name
		ListView_ProjectList.Columns(1).Text = My.Resources.str_Files

		If FolderList_AutoSize_Try() Then
			ListView_ProjectList.EndUpdate()
			Exit Sub
		End If

		'lower minimum folder column name
		ListView_ProjectList.Columns(0).Text = My.Resources.str_Name

		If FolderList_AutoSize_Try() Then
			ListView_ProjectList.EndUpdate()
			Exit Sub
		End If

		If FolderList_AutoSize_Try() Then
			ListView_ProjectList.EndUpdate()
			Exit Sub
		End If

		If FolderList_AutoSize_Try() Then
			ListView_ProjectList.EndUpdate()
			Exit Sub
		End If

		'decrease files column name
		ListView_ProjectList.Columns(1).Text = "#"
		If FolderList_AutoSize_Try() Then
			ListView_ProjectList.EndUpdate()
			Exit Sub
		End If

		' Starting at the 8-point font set above, the loop tries 7 and then 6 points. If neither
		' fits, the content-fit widths from the last try remain.
		Dim fontsize As Object = ListView_ProjectList.Font.Size
		While fontsize > 6
			fontsize -= 1
			ListView_ProjectList.Font = New Font(New FontFamily("Microsoft Sans Serif"), fontsize, FontStyle.Regular)
			For Each item As ListViewItem In ListView_ProjectList.Items
				item.Font = New Font(New FontFamily("Microsoft Sans Serif"), fontsize, FontStyle.Regular)
			Next
			If FolderList_AutoSize_Try() Then
				ListView_ProjectList.EndUpdate()
				Exit Sub
			End If
		End While

		ListView_ProjectList.EndUpdate()
		Exit Sub
	End Sub
	Sub FileList_AutoSize()
		Dim columnCount As Integer = 6
		Dim totalWidth As Object


		' Columns 0 to 5 are indexed below, so the file list is expected to have at least six
		' columns.
		ListView_FileList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

		'increment width of every column by 8 for padding... this gives a bit of spacing from the next column
		For Each col As ColumnHeader In ListView_FileList.Columns
			' The minimum widths set next are applied after this padding, so a padded width below
			' its floor is raised to the floor.
			col.Width += 8
		Next
		If (ListView_FileList.Columns(0).Width < 60) Then ListView_FileList.Columns(0).Width = 60
		If (ListView_FileList.Columns(1).Width < 35) Then ListView_FileList.Columns(1).Width = 35
		If (ListView_FileList.Columns(2).Width < 45) Then ListView_FileList.Columns(2).Width = 45
		If (ListView_FileList.Columns(3).Width < 75) Then ListView_FileList.Columns(3).Width = 75
		If (ListView_FileList.Columns(4).Width < 85) Then ListView_FileList.Columns(4).Width = 85
		If (ListView_FileList.Columns(5).Width < 60) Then ListView_FileList.Columns(5).Width = 60

		' Hidden columns are set to width 0 and columnCount tracks the visible ones, so padding
		' below is shared only among visible columns. Column 0 always stays, and the OSA and LTS
		' tabs keep only columns 0 and 1.
		If Me.Tab_Control.SelectedTab.Name = "OTDR_Tab_Page" Then
			'setting this one to 0 first then computing total width which should give us
			'the total column width when the others are set to 0
			If My.Settings.ColumnEnabled_Date = False Then
				ListView_FileList.Columns(1).Width = 0
				columnCount -= 1
			End If
			If My.Settings.ColumnEnabled_Range = False Then
				ListView_FileList.Columns(2).Width = 0
				columnCount -= 1
			End If
			If My.Settings.ColumnEnabled_Wavelength = False Then
				ListView_FileList.Columns(3).Width = 0
				columnCount -= 1
			End If
			If My.Settings.ColumnEnabled_PulseWidth = False Then
				ListView_FileList.Columns(4).Width = 0
				columnCount -= 1
			End If
			If My.Settings.ColumnEnabled_Pass = False Then
				ListView_FileList.Columns(5).Width = 0
				columnCount -= 1
			End If
		ElseIf Me.Tab_Control.SelectedTab.Name = "OSA_Tab_Page" Then
			ListView_FileList.Columns(2).Width = 0
			ListView_FileList.Columns(3).Width = 0
			ListView_FileList.Columns(4).Width = 0
			ListView_FileList.Columns(5).Width = 0
			columnCount = 2
		ElseIf Me.Tab_Control.SelectedTab.Name = "LTS_Tab_Page" Then
			ListView_FileList.Columns(2).Width = 0
			ListView_FileList.Columns(3).Width = 0
			ListView_FileList.Columns(4).Width = 0
			ListView_FileList.Columns(5).Width = 0
			columnCount = 2
		End If

		totalWidth = FileList_GetTotalColumnWidth()

		'if total column width less than the fixed size of the panel (total size - any column alterations)
		If totalWidth < 220 Then
			Dim diff As Object = 220 - totalWidth
			Dim diffPerItem As Object = diff / columnCount
			'then add the number of pixels each column is missing to equal up to the size of the panel
			For Each col As ColumnHeader In ListView_FileList.Columns
				If col.Width = 0 Then Continue For
				col.Width += diffPerItem
			Next
		End If

		'if the height of all items in the list view will be greater than the size of the listview then
		'we will need to account for the width of a scrollbar too
		totalWidth = FileList_GetTotalColumnWidth()
		If Not ListView_FileList.Items.Count = 0 Then
			' If the rows look taller than the client area, 18 pixels are added for a vertical
			' scrollbar. The estimate uses the first row's height times one fewer than the row
			' count.
			If ListView_FileList.ClientSize.Height < ((ListView_FileList.Items.Count - 1) * ListView_FileList.Items(0).Bounds.Height) Then
				totalWidth += 18
			End If

		End If

		' The splitter is placed at the list's total width and fixed, so the file panel is exactly
		' as wide as its columns.
		SplitContainer1.SplitterDistance = totalWidth
		SplitContainer1.IsSplitterFixed = True

		ListView_FileList.Height = (Me.Height) - (ListView_FileList.Location.Y + SplitContainer1.Location.Y) - 42
		Panel_ProjectProperties.Visible = False

		' Must run after the widths above are final, since the folder list fits itself to the file
		' list's total column width.
		FolderList_AutoSize()

	End Sub

	Sub FileList_SelectDirectory()
		'configure the file directory...
		If Directory.Exists(My.Settings.FileDirectory) Then
			FolderBrowserDialog.SelectedPath = My.Settings.FileDirectory
		Else
			FolderBrowserDialog.SelectedPath = Environment.SpecialFolder.Desktop
		End If
		FolderBrowserDialog.Description = My.Resources.str_Select_working_directory

		If FolderBrowserDialog.ShowDialog = DialogResult.OK Then
			'clear the traces first, because otherwise the X axis labels are wrong until refreshed again...
			'user should NOT see the trace otherwise from the old bad buffer...
			ClearTraces()
			' The new directory is saved before FileList_Refresh, since the refresh and the worker
			' both read it back from My.Settings.
			My.Settings.FileDirectory = FolderBrowserDialog.SelectedPath
			My.Settings.Save()

			FileList_Refresh()
		End If
	End Sub

	''' <summary>
	''' Returns the first .pjt file directly in the working directory, or "" if there is none.
	''' Subfolders are not searched. With several .pjt files, the one returned depends on the order
	''' GetFiles gives, and a missing directory makes GetFiles throw.
	''' </summary>
	Function ProjectList_GetProjectFile() As String
		Dim files() As String = Directory.GetFiles(My.Settings.FileDirectory)
		For Each file As String In files
			If Path.GetExtension(file).ToUpper = ".PJT" Then
				Return file
			End If
		Next
		Return ""
	End Function

	Function ProjectList_IsCurrentDirectoryAProject() As Boolean
		Dim data As String = ProjectList_GetProjectFile()
		If data = "" Then
			Return False
		Else
			Return True
		End If
	End Function

	Function Is_Trace_Loaded_To_Graph(ByVal path As String) As Boolean
		' Membership is tested on the path string exactly as given, so it must match the form in
		' which LoadedTraces stores it.
		If OTDR.Graph.LoadedTraces.Contains(path) Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Unloads the primary trace first, then the secondary, passing whatever each graph property
	''' currently holds.
	''' </summary>
	Sub UnloadAllTracesFromGraph()
		UnloadTraceFromGraph(OTDR.Graph.PrimaryTrace)
		UnloadTraceFromGraph(OTDR.Graph.SecondaryTrace)
	End Sub

End Class
