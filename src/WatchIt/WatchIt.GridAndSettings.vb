' Takes files dropped on the form and either starts adding a watched item or loads SMTP settings
' from a text file. It builds the "HistoryData" table in DataSet, binds it to DataGridView1, and
' uses grid clicks to show or hide the Add, Edit and Settings buttons. It reads licence and mail
' settings through Identity.HardwareInfo, and creates the licence file first if WatchIt.ini is
' missing. The shared field FilePassingToAdd carries a dropped path from a drop handler to
' BeginAddItem or LoadSettingsFromFile. CreateItemsTable has to run before BindItemsGrid, because
' binding looks up that table and its columns by name.
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Management
Imports System.IO
Namespace WatchIt
Partial Public Class WatchIt
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Looks only at the first dropped entry. A folder or a missing path leaves FileFound False, so
	''' nothing is added. The path reaches BeginAddItem only through the field FilePassingToAdd,
	''' which is set just before the call.
	''' </summary>
	Private Sub HandleFileDropAndAdd(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
		Dim FileNames As String()
		Dim FileFound As Boolean = False
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then
			FileNames = CType(e.Data.GetData(DataFormats.FileDrop), String())
			For Each FileLoc As String In FileNames
				If System.IO.File.Exists(FileLoc) Then
					FilePassingToAdd = FileLoc
					FileFound = True
				End If
				' Exit For sits outside the If, so the loop stops after the first entry even when
				' that entry does not exist.
				Exit For
			Next
		End If
		If FileFound = True Then
			' In VB a Nothing string compares equal to "", so this test passes only for a
			' non-empty path.
			If FilePassingToAdd > "" Then
				BeginAddItem()
			End If
		End If
	End Sub
	''' <summary>
	''' Takes the first dropped entry without checking that it exists. LoadSettingsFromFile makes
	''' that check before reading anything.
	''' </summary>
	Private Sub HandleFileDropForLoad(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
		Dim FileNamesII As String()
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then
			FileNamesII = CType(e.Data.GetData(DataFormats.FileDrop), String())
			For Each FilePassed As String In FileNamesII
				FilePassingToAdd = FilePassed
				Exit For
			Next
		End If
		If FilePassingToAdd > "" Then
			LoadSettingsFromFile(FilePassingToAdd)
		End If
	End Sub
	Private Sub HandleDragEnterFileCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
		' Only the first entry of the file list decides the drag effect, and a folder path gets
		' None because File.Exists is False for directories. Data with no file list gets None.
		If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.None : Exit Sub
		Dim DroppedPath As String = CType(e.Data.GetData(DataFormats.FileDrop), System.Array).GetValue(0).ToString
		If IO.File.Exists(DroppedPath) Then
			e.Effect = DragDropEffects.Copy
		Else
			e.Effect = DragDropEffects.None
		End If
	End Sub
	''' <summary>
	''' Sets Copy on every drag-over, whatever is being dragged. It makes none of the checks that
	''' HandleDragEnterFileCheck makes.
	''' </summary>
	Private Sub HandleDragOverCopy(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
		e.Effect = DragDropEffects.Copy
	End Sub
	''' <summary>
	''' Fills the five SMTP text boxes from the first lines of a .txt file. Any other extension
	''' skips the read, so every slot stays Nothing and the boxes get no text.
	''' </summary>
	Private Sub LoadSettingsFromFile(ByVal FilePath As String)
		If File.Exists(FilePath) Then
			Dim inputFile As New IO.FileInfo(FilePath)
			Dim ToImport As String()
			' String(5) gives six slots, indexed 0 to 5. For example, a three-line file fills
			' slots 0 to 2, so the password and sender boxes get Nothing.
			ToImport = New String(5) {}
			If inputFile.Extension = ".txt" Then
				Dim FileToAdd As New StreamReader(FilePath)
				Dim ArrayCount As Integer = 0
				' Lines are stored in file order: server, port, user name, password, sender
				' address. A sixth line is read but not used, and lines after it are not read.
				Do While FileToAdd.Peek <> -1 AndAlso ArrayCount < ToImport.Length
					ToImport(ArrayCount) = FileToAdd.ReadLine
					ArrayCount = ArrayCount + 1
				Loop
				FileToAdd.Close()
			End If
			' Any exception while filling the boxes is swallowed, and boxes set before it keep
			' their new text.
			Try
				EmailSMTPTextBox.Text = ToImport(0)
				SMTPPortTextBox.Text = ToImport(1)
				SMTPUserTextBox.Text = ToImport(2)
				SMTPPasswordTextBox.Text = ToImport(3)
				FromEmailTextbox.Text = ToImport(4)
			Catch ex As Exception
			End Try
		End If
	End Sub
	''' <summary>
	''' Defines the schema of the "HistoryData" table. BindItemsGrid and the grid code refer to
	''' these column names as strings. Calling this a second time on the same DataSet would throw,
	''' because a table with that name already exists.
	''' </summary>
	Private Sub CreateItemsTable()
		Dim ItemsTable As New DataTable("HistoryData")
		Dim IconColumn As New DataColumn("icon", GetType(System.Drawing.Bitmap))
		ItemsTable.Columns.Add(IconColumn)
		Dim NameColumn As DataColumn = New DataColumn("name")
		NameColumn.DataType = System.Type.GetType("System.String")
		ItemsTable.Columns.Add(NameColumn)
		Dim PathColumn As DataColumn = New DataColumn("path")
		PathColumn.DataType = System.Type.GetType("System.String")
		ItemsTable.Columns.Add(PathColumn)
		Dim FirstCheckDateTimeColumn As New DataColumn("FirstCheckDateTime")
		FirstCheckDateTimeColumn.DataType = System.Type.GetType("System.DateTime")
		ItemsTable.Columns.Add(FirstCheckDateTimeColumn)
		Dim LastEmailDateTimeColumn As New DataColumn("LastEmailDateTime")
		LastEmailDateTimeColumn.DataType = System.Type.GetType("System.DateTime")
		ItemsTable.Columns.Add(LastEmailDateTimeColumn)
		Dim SendContentBitColumn As New DataColumn("SendContentBit")
		SendContentBitColumn.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(SendContentBitColumn)
		Dim SendContentFileColumn As DataColumn = New DataColumn("SendContentFile")
		SendContentFileColumn.DataType = System.Type.GetType("System.String")
		ItemsTable.Columns.Add(SendContentFileColumn)
		Dim EmailAlertPeriodColumn As DataColumn = New DataColumn("EmailAlertPeriod")
		EmailAlertPeriodColumn.DataType = System.Type.GetType("System.String")
		ItemsTable.Columns.Add(EmailAlertPeriodColumn)
		Dim EmailUntilAbsenseColumn As DataColumn = New DataColumn("EmailUntilAbsense")
		EmailUntilAbsenseColumn.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(EmailUntilAbsenseColumn)
		Dim CheckPeriodColumn As DataColumn = New DataColumn("CheckPeriod")
		CheckPeriodColumn.DataType = System.Type.GetType("System.String")
		ItemsTable.Columns.Add(CheckPeriodColumn)
		Dim IsFolderColumn As DataColumn = New DataColumn("IsFolder")
		IsFolderColumn.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(IsFolderColumn)
		Dim Email1Column As DataColumn = New DataColumn("Email1")
		Email1Column.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(Email1Column)
		Dim Email2Column As DataColumn = New DataColumn("Email2")
		Email2Column.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(Email2Column)
		Dim Email3Column As DataColumn = New DataColumn("Email3")
		Email3Column.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(Email3Column)
		Dim AbsentFlagColumn As DataColumn = New DataColumn("is_absent_flag")
		AbsentFlagColumn.DataType = System.Type.GetType("System.Boolean")
		ItemsTable.Columns.Add(AbsentFlagColumn)
		DataSet.Tables.Add(ItemsTable)
	End Sub
	''' <summary>
	''' Clearing DataSource before setting it again makes the grid rebuild its columns from the
	''' table. Widths and visibility are then applied again to those new columns.
	''' </summary>
	Private Sub BindItemsGrid()
		With DataGridView1
			.DataSource = Nothing
			.DataSource = DataSet
			.DataMember = "HistoryData"
		End With
		' Runs right after binding, since the column collection has just been regenerated.
		SetColumnsProgrammaticSort()
		DataGridView1.Columns("icon").Width = 30
		' path takes whatever width is left after 450 pixels, e.g. a 900-pixel grid gives it
		' 450.
		DataGridView1.Columns("path").Width = DataGridView1.Width - 450
		DataGridView1.Columns("name").Width = 180
		DataGridView1.Columns("EmailAlertPeriod").Width = 120
		DataGridView1.Columns("CheckPeriod").Width = 120
		' Of the 15 table columns, ten are hidden here. Only icon, name, path, EmailAlertPeriod
		' and CheckPeriod stay visible, and the hidden values remain in the rows.
		DataGridView1.Columns("FirstCheckDateTime").Visible = False
		DataGridView1.Columns("LastEmailDateTime").Visible = False
		DataGridView1.Columns("SendContentFile").Visible = False
		DataGridView1.Columns("SendContentBit").Visible = False
		DataGridView1.Columns("EmailUntilAbsense").Visible = False
		DataGridView1.Columns("IsFolder").Visible = False
		DataGridView1.Columns("Email1").Visible = False
		DataGridView1.Columns("Email2").Visible = False
		DataGridView1.Columns("Email3").Visible = False
		DataGridView1.Columns("is_absent_flag").Visible = False
		CType(DataGridView1.Columns("icon"), DataGridViewImageColumn).ImageLayout = DataGridViewImageCellLayout.Zoom
	End Sub
	''' <summary>
	''' With Programmatic sort mode, a header click does not reorder rows by itself. No Sort call
	''' appears in this file.
	''' </summary>
	Private Sub SetColumnsProgrammaticSort()
		For Each grdColumn As DataGridViewColumn In DataGridView1.Columns
			grdColumn.SortMode = DataGridViewColumnSortMode.Programmatic
		Next
	End Sub
	''' <summary>
	''' A header click only clears the selection and hides Edit, because the columns do not sort on
	''' their own.
	''' </summary>
	Private Sub OnGridColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
		ClearGridSelection()
	End Sub
	''' <summary>
	''' Edit appears only once DoneLoading is True, so clicks made while loading have no effect.
	''' </summary>
	Private Sub OnGridCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
		If DoneLoading = True Then
			EditButton.Visible = True
		End If
	End Sub
	''' <summary>
	''' AddEditModeIsEdit is set before PopulateAddEditPanel runs, so the panel sees edit mode when
	''' it is called. The three buttons are hidden while the panel is in use.
	''' </summary>
	Private Sub HandleGridCellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
		If DoneLoading = True Then
			AddButton.Visible = False
			EditButton.Visible = False
			SettingsButton.Visible = False
			AddEditModeIsEdit = True
			PopulateAddEditPanel()
		End If
	End Sub
	''' <summary>
	''' Reapplies the sort mode, drops the current cell when there are rows, and moves focus to
	''' QuantityOfItemsDisplay. The focus move means no grid cell keeps the selection, and Edit is
	''' hidden to match.
	''' </summary>
	Private Sub ClearGridSelection()
		SetColumnsProgrammaticSort()
		If DataGridView1.RowCount > 0 Then
			DataGridView1.CurrentCell = Nothing
		End If
		QuantityOfItemsDisplay.Select()
		EditButton.Visible = False
	End Sub
	''' <summary>
	''' Runs one check straight away, because a Windows Forms timer ticks only after its first full
	''' interval.
	''' </summary>
	Private Sub StartCheckingTimer()
		RunCheckSequence()
		CheckingTimer.Start()
	End Sub
	''' <summary>
	''' Whether or not WatchIt.ini exists in ThisAppPath, Get_Settings runs. When the file is
	''' missing, GenerateLicenseFile runs first.
	''' </summary>
	Private Sub LoadSettingsOrDefault()
		If System.IO.File.Exists(ThisAppPath + "\WatchIt.ini") Then
			Get_Settings()
		Else
			GenerateLicenseFile()
			Get_Settings()
		End If
	End Sub
	''' <summary>
	''' ThisLicType is set to "Trial" only when the licence is invalid; a valid licence leaves it
	''' unchanged. Each settings entry is then matched by key to a field or checkbox. Unknown keys
	''' are ignored, and keys that are missing leave their targets unchanged.
	''' </summary>
	Public Sub Get_Settings()
		If Identity.HardwareInfo.IsLicenseValid() = False Then
			ThisLicType = "Trial"
		End If
		Try
			Dim Counter As Integer
			' The loop bound is fixed when the For starts. Every test calls GetLicenseSettings()
			' again and reads the key and value by the same index.
			For Counter = 0 To Identity.HardwareInfo.GetLicenseSettings().Count - 1
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "DateLicenseIssued" Then
					DateLicenseIssued = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "LicenseID" Then
					ThisLicenseID = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegisteredTo" Then
					ThisCoName = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "SMTPServerAddress" Then
					SMTPServerAddress = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "SMTPUserName" Then
					SMTPUserName = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "SMTPPassword" Then
					SMTPPassword = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If

				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "SMTPPort" Then
					SMTPPort = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If

				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "FromEmailAddress" Then
					FromEmailAddress = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If

				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "ToEmail1Address" Then
					ToEmail1Address = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If

				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportTo1" Then
					' The object value goes to Checked through implicit conversion. A value that
					' cannot convert to Boolean throws to the Catch, which skips all later keys
					' and ThisHardwareID.
					RegularReportTo1.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportCC1" Then
					RegularReportCC1.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportBCC1" Then
					RegularReportBCC1.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If

				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "ToEmail2Address" Then
					ToEmail2Address = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportTo2" Then
					' This entry is turned to a string first, so a value such as "True" or "False"
					' is converted from text.
					RegularReportTo2.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportCC2" Then
					RegularReportCC2.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportBCC2" Then
					RegularReportBCC2.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "ToEmail3Address" Then
					ToEmail3Address = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportTo3" Then
					RegularReportTo3.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportCC3" Then
					RegularReportCC3.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportBCC3" Then
					RegularReportBCC3.Checked = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter)
				End If
				If Identity.HardwareInfo.GetLicenseSettings().GetKey(Counter).ToString = "RegularReportString" Then
					RegularReportString = Identity.HardwareInfo.GetLicenseSettings().GetByIndex(Counter).ToString
				End If
			Next
			' Reached only when the loop finishes without an exception. Otherwise ThisHardwareID
			' keeps its earlier value.
			ThisHardwareID = Identity.HardwareInfo.GetHardwareId(True, True, True, False).ToString
		Catch ex As Exception

		End Try
	End Sub
End Class
End Namespace
