' A WinForms window that shows a directory listing held as pipe-delimited string records and lets
' the user act on duplicate files. A caller sets ListObject, then calls GetMainArrays to copy the
' file and directory records and totals, GetTrueDuplicatesTotalArray to copy the duplicate
' records, and PrepareForListDisplay to sort, index and fill the tabs. Each Duplicates tab row
' holds a file name, size, directory, kind and an index back into arrTrueDuplicatesTotal. The
' context menu handlers work only on those rows: they auto-check duplicates, clear checks, and
' move checked files into a folder the user picks. Progress and results are written to the first
' panel of the status bar that the constructor builds.
Imports System.IO
Imports System.ComponentModel
Imports System.Threading

Public Class frmList

    Public nameOfOpenedFile As String
    Public totalNumberOfFiles As Integer
    Public totalNumberOfDirectories As Integer
    Public totalSizeOfFiles As Long
    Public extraTotal As Long
    Public totalNumberOfTrueDuplicates As Integer
    Public totalNumberOfDuplicatesWithDifferentLength As Integer
    Public ChecksumsRequested As Boolean
    Public DuplicateCheckRequested As Boolean
    ''' <summary>
    ''' Each entry is one file record split on "|"; field 4 is its record number and field 2 is the
    ''' key used by SortArrFileOnName.
    ''' </summary>
    Public arrFile() As String
    ''' <summary>
    ''' Built by CreateArrLstFile after arrFile is sorted: one "index|recordNumber" string per file,
    ''' where index is the record's position in the sorted arrFile.
    ''' </summary>
    Public arrlstFile As New ArrayList
    Public arrDirectory() As String
    ''' <summary>
    ''' Duplicate records split on "|": field 1 is the name, 2 the size, 3 the directory, 5 is shown
    ''' as-is, 6 is the kind (S, DL or DS), and a field 7 of "0" marks the first record of a group.
    ''' </summary>
    Public arrTrueDuplicatesTotal() As String
    Public fileCounter As Integer
    Public fileName As String
    Public indexToSelectedLine As Integer
    Public destinationPathName As String
    Public destinationFullPath As String
    ''' <summary>
    ''' Set by getFolder; MoveTheFiles clears both before showing the dialog because getFolder only
    ''' ever sets them to True.
    ''' </summary>
    Public myFBDResultOK As Boolean
    Public myFBDAnswered As Boolean
    ''' <summary>
    ''' Late-bound source of the listing; every member read from it in GetMainArrays and
    ''' GetTrueDuplicatesTotalArray must exist on the runtime object or late binding throws.
    ''' </summary>
    Public ListObject As Object
    Public arrSortList() As String

    Private saveListFileDialog As New System.Windows.Forms.SaveFileDialog
    Private myListStream As System.IO.Stream
    Private arrFileIndex As Integer
    Private arrFileLength As Integer
    Private arrDirectoryLength As Integer
    Private nameSplit() As String
    Private nameSplit2() As String
    Private inline As String
    Private inline2 As String
    Private at As Integer
    Private fieldDelimiterString As String = "|"
    ''' <summary>
    ''' Split character arrays are built from the strings above; this works because instance field
    ''' initializers run in declaration order.
    ''' </summary>
    Private fieldDelimiter() As Char = fieldDelimiterString.ToCharArray()
    Private fileDelimiterString As String = "/\"
    Private fileDelimiter() As Char = fileDelimiterString.ToCharArray()
    Private shortFileName As String
    Private directoryCharacter, fileCharacter As String
    Private ThisMoment As DateTime
    ''' <summary>
    ''' Sort keys kept parallel to arrFile, filled by SortArrFileOnName.
    ''' </summary>
    Public arrOutPointer() As String
    Private onePercentIncrement As Integer
    Private incrementCounter As Integer
    Private listViewItem, saveListViewItem As ListViewItem
    Private openListFileDialog As New System.Windows.Forms.OpenFileDialog
    Private AllIsWell As Boolean
    Private myListStreamReader As Object
    Private MoreToReadFromWCF As Boolean
    Private WCFerror As String
    Private JobstepNotDoneWCF As Boolean
    Private FirstTime As Boolean
    Private equalsDelimiterString As String = "="
    Private equalsDelimiter() As Char = equalsDelimiterString.ToCharArray()
    Private arrDirectoryIndex As Integer
    Private lvwDirItem As ListViewItem
    Private cString As String
    Private lvwDuplicateItem As ListViewItem
    Private appTotalNumberOfFiles As Integer
    Private appTotalNumberOfDirectories As Integer
    Private appTotalSizeOfFiles As Long
    Private totalNumberOfDuplicates As Integer
    Private htForgetMe As New Hashtable
    Public compTotalNumberOfFiles As Integer
    Public compTotalNumberOfDirectories As Integer
    Public compTotalSizeOfFiles As Long
    Public compArrFile() As String
    Public compArrDirectory() As String
    Private compArrFileIndex As Integer
    Private compArrDirectoryIndex As Integer
    Public compArrDirectoryName As String
    Private FoundOne As Boolean
    Private ArrFileMatchFound As Boolean
    Private ArrFileBehind As Boolean
    Private DirectoryAlreadySaved As Boolean
    Private nameSplitMe() As String
    Private nameSplitU() As String
    Private inlineMe As String
    Private inlineU As String
    Public fenixTotalNumberOfFiles As Integer
    Public fenixTotalNumberOfDirectories As Integer
    Public fenixTotalSizeOfFiles As Long
    Public fenixArrFile() As String
    Public fenixArrDirectory() As String
    Public arrMD5() As String
    Public compArrMD5() As String
    Public Shared frmListCompareRef As frmList
    Private fldDelim As String = "|"
    Private compDirectoryString As String
    Private compDirectorySplit() As String
    Private compDirectoryNoFiles As Integer
    Private compDirectorySize As Long
    Private fenixDirectoryString As String
    Private fenixDirectorySplit() As String
    Private fenixDirectoryName As String
    Private fenixDirectoryNoFiles As Integer
    Private fenixDirectorySize As Long
    Private FirstCompRead As Boolean
    Private compareResult As Integer
    Private newFileCounter As Integer
    Private compFileName As String
    Private compFileSize As String
    Private compFileDirectory As String
    Private compFileLastUpdate As String
    Private compFileRecordnumber As String
    Private compFileMD5hash As String
    Private strFileSize As String
    Private strMD5hash As String
    Private changedString As String
    Private currentPosition As Integer
    Private arrFilePointer As Integer
    Private groupCounter As Integer
    Private kindOfDuplicate As String
    Private reducedFileSize As Long
    Private arrTrueDuplicateTotalPointer As Integer
    Private newFileRecordPointer, newDirRecordPointer As Integer
    Private FieldDelimiterCharacter As String = "|"
    Private htDirectory As Hashtable = New Hashtable
    Private directoryPointer As Integer
    Private htDirTotalNumberOfFiles As Integer
    Private htDirTotalSizeOfFiles As Long
    Private directoryString As String
    Private arrCounter As Integer
    Public FBDSelectedPath As String
    Public movedFilesCounter As Integer
    ''' <summary>
    ''' Panels(0) receives all text messages; the panels exist only once InitializeExtendedStatusBar
    ''' has run in the constructor.
    ''' </summary>
    Public sbList As ExtendedStatusBar = New ExtendedStatusBar

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Builds the status bar panels after the designer controls exist, so Panels(0) is valid
        ' before any handler writes to it.
        InitializeExtendedStatusBar()

    End Sub

    Private Sub miListClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miListClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Copies the counts and arrays out of ListObject into new arrays owned by this form, so
    ''' sorting them here does not reorder the source. With a count of zero, ReDim to -1 gives an
    ''' empty array and Array.Copy copies nothing. arrTrueDuplicatesTotal is reset to empty, so
    ''' GetTrueDuplicatesTotalArray must run after this call.
    ''' </summary>
    Public Sub GetMainArrays()

        Me.nameOfOpenedFile = ListObject.nameOfOpenedFile
        Me.totalNumberOfFiles = ListObject.totalNumberOfFiles
        Me.totalNumberOfDirectories = ListObject.totalNumberOfDirectories
        Me.totalSizeOfFiles = ListObject.totalSizeOfFiles
        ReDim Me.arrFile(Me.totalNumberOfFiles - 1)
        Array.Copy(ListObject.arrFile, arrFile, totalNumberOfFiles)
        ReDim Me.arrDirectory(totalNumberOfDirectories - 1)
        Array.Copy(ListObject.arrDirectory, arrDirectory, totalNumberOfDirectories)
        Me.ChecksumsRequested = ListObject.CheckSumsRequested
        Me.DuplicateCheckRequested = ListObject.DuplicateCheckRequested
        ReDim Me.arrTrueDuplicatesTotal(-1)

    End Sub

    ''' <summary>
    ''' Copies exactly as many duplicate records as the true-duplicate count plus the
    ''' different-length count; the source must hold at least that many or Array.Copy throws. The
    ''' shared arrFileLength field is reused here to hold that combined count.
    ''' </summary>
    Public Sub GetTrueDuplicatesTotalArray()

        Me.totalNumberOfTrueDuplicates = ListObject.totalNumberOfTrueDuplicates
        Me.totalNumberOfDuplicatesWithDifferentLength = ListObject.totalNumberOfDuplicatesWithDifferentLength
        Me.arrFileLength = Me.totalNumberOfTrueDuplicates + Me.totalNumberOfDuplicatesWithDifferentLength
        ReDim arrTrueDuplicatesTotal(Me.arrFileLength - 1)
        System.Array.Copy(ListObject.arrTrueDuplicatesTotal, arrTrueDuplicatesTotal, arrFileLength)

    End Sub

    ''' <summary>
    ''' Expects the arrays and counts to be loaded already. A tab page is hidden by moving it into
    ''' an invisible TabControl that is never shown, which takes it out of tabs.
    ''' </summary>
    Public Sub PrepareForListDisplay()

        ' Sorts whole record strings, so the order follows the leading field first;
        ' CreateArrLstFile must run after this so its indexes match the sorted positions.
        Array.Sort(arrFile)
        CreateArrLstFile()
        If Me.totalNumberOfTrueDuplicates = 0 And Me.totalNumberOfDuplicatesWithDifferentLength = 0 Then
            Dim tabControl3 As New TabControl
            tabControl3.Visible = False
            Me.tabDuplicates.Parent = tabControl3
        Else
            CreateDuplicatesTab()
            Dim tabControl2 As New TabControl
            tabControl2.Visible = False
            ' Taking tabInfo out and re-adding it after tabDuplicates puts the Duplicates page
            ' ahead of the Info page.
            Me.tabInfo.Parent = tabControl2
            Me.tabDuplicates.Parent = Me.tabs
            Me.tabInfo.Parent = Me.tabs
            For Each Me.listViewItem In Me.lvwListDuplicates.Items
                Me.listViewItem.Focused = False
            Next
        End If
        CreateListInfoTab()
        If Not DebuggingIsEnabled Then
            Dim tabControl1 As New TabControl
            tabControl1.Visible = False
            Me.tabDebugging.Parent = tabControl1
        End If
        ' Selects whichever page ends up first after the reparenting above.
        Me.tabs.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Example: if the sorted arrFile(3) has "42" in field 4, the entry added is "3|42". A
    ''' non-numeric field 4 makes CInt throw, and a record with fewer than five fields makes the
    ''' index throw.
    ''' </summary>
    Public Sub CreateArrLstFile()

        arrlstFile.Clear()
        arrFileIndex = 0

        While arrFileIndex < arrFile.Length
            inline = arrFile(arrFileIndex)
            nameSplit = inline.Split(fieldDelimiter)
            Dim recordNumber As Integer = CInt(nameSplit(4))
            arrlstFile.Add(arrFileIndex.ToString() & fldDelim & recordNumber.ToString)
            arrFileIndex += 1
        End While
        arrlstFile.TrimToSize()

    End Sub

    ''' <summary>
    ''' When no duplicate check was requested, the list is only cleared and stays empty. Every group
    ''' after the first is preceded by a row with empty text. The move and auto-check handlers rely
    ''' on that empty first column to tell separators from files.
    ''' </summary>
    Public Sub CreateDuplicatesTab()

        Me.lvwListDuplicates.Items.Clear()
        If Me.DuplicateCheckRequested Then
            If Me.totalNumberOfTrueDuplicates = 0 And Me.totalNumberOfDuplicatesWithDifferentLength = 0 Then
                Dim tabControl3 As New TabControl
                tabControl3.Visible = False
                Me.tabDuplicates.Parent = tabControl3
                Exit Sub
            End If
            arrTrueDuplicateTotalPointer = 0

            Me.lvwListDuplicates.BeginUpdate()
            While arrTrueDuplicateTotalPointer < arrTrueDuplicatesTotal.Length
                inline = arrTrueDuplicatesTotal(arrTrueDuplicateTotalPointer)
                nameSplit = inline.Split(fieldDelimiter)
                If Me.lvwListDuplicates.Items.Count > 0 Then
                    ' A field 7 of "0" starts a new group; the first group gets no separator
                    ' because the list is still empty at that point.
                    If nameSplit(7) = "0" Then
                        Me.lvwDuplicateItem = lvwListDuplicates.Items.Add("")
                    End If
                End If
                Me.lvwDuplicateItem = lvwListDuplicates.Items.Add(nameSplit(1))
                ' With this all-# pattern, 1234567 shows as 1,234,567 and a zero size shows as an
                ' empty string.
                Me.cString = Format(CLng(nameSplit(2)), "###,###,###,###,###")
                Me.lvwDuplicateItem.SubItems.Add(cString)
                Me.lvwDuplicateItem.SubItems.Add(nameSplit(3))
                Me.lvwDuplicateItem.SubItems.Add(nameSplit(5))
                ' Column 4 holds the kind; MoveTheFiles reads column 2 as the directory and
                ' cmiDuplicates reads column 4. A kind other than S, DL or DS adds no column, so
                ' the index below then lands in column 4.
                Select Case nameSplit(6)
                    Case "S"
                        Me.lvwDuplicateItem.SubItems.Add("S")
                        Me.lvwDuplicateItem.BackColor = System.Drawing.Color.LightSkyBlue
                    Case "DL"
                        Me.lvwDuplicateItem.BackColor = System.Drawing.Color.Yellow
                        Me.lvwDuplicateItem.SubItems.Add("DL")
                    Case "DS"
                        Me.lvwDuplicateItem.BackColor = System.Drawing.Color.LightGoldenrodYellow
                        Me.lvwDuplicateItem.SubItems.Add("DS")
                End Select
                ' The last column is the row's index into arrTrueDuplicatesTotal, which links the
                ' row back to its full record.
                Me.lvwDuplicateItem.SubItems.Add(CStr(arrTrueDuplicateTotalPointer))
                arrTrueDuplicateTotalPointer += 1
            End While
            Me.lvwListDuplicates.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Fills the Info tab totals; the ##0 ending makes a zero size show as 0. The duplicate
    ''' counters and their labels are shown only when a duplicate check was requested.
    ''' </summary>
    Public Sub CreateListInfoTab()

        Me.tbxFileTotal.Text = CStr(Me.totalNumberOfFiles)
        Me.tbxSizeTotal.Text = Format(Me.totalSizeOfFiles, "###,###,###,###,##0")
        Me.tbxDirectoriesTotal.Text = CStr(Me.totalNumberOfDirectories)
        If Me.DuplicateCheckRequested Then
            Me.tbxExactDuplicates.Text = CStr(Me.totalNumberOfTrueDuplicates)
            Me.tbxDifferentLengths.Text = CStr(Me.totalNumberOfDuplicatesWithDifferentLength)
            Me.Label4.Show()
            Me.Label5.Show()
            Me.tbxExactDuplicates.Show()
            Me.tbxDifferentLengths.Show()
        Else
            Me.Label4.Hide()
            Me.Label5.Hide()
            Me.tbxExactDuplicates.Hide()
            Me.tbxDifferentLengths.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Clears AllIsWell on cancel but never sets it, so a caller must set it to True first; on OK
    ''' the chosen path is left in openListFileDialog.FileName.
    ''' </summary>
    Private Sub GetAppendFileNameFromUser()

        Me.openListFileDialog.Filter = "Nowhere Man listing (*.WCF)|*.wcf"
        Me.openListFileDialog.Title = "Select file to append to current list"
        Me.openListFileDialog.FileName = ""
        If Me.openListFileDialog.ShowDialog() <> DialogResult.OK Then
            Me.AllIsWell = False
        End If

    End Sub

    ''' <summary>
    ''' Sorts arrFile by field 2 of each record. The keys are copied into arrOutPointer, and
    ''' Array.Sort(keys, items) reorders both arrays together, so arrOutPointer ends in the same
    ''' order as arrFile.
    ''' </summary>
    Private Sub SortArrFileOnName()

        Me.sbList.Panels(0).Text = "Sorting"
        Me.arrFileLength = arrFile.Length
        ReDim Me.arrOutPointer(Me.arrFileLength - 1)
        Me.arrFileIndex = 0

        While Me.arrFileIndex < Me.arrFileLength
            Me.inline = Me.arrFile(arrFileIndex)
            Me.nameSplit = Me.inline.Split(fieldDelimiter)
            Me.arrOutPointer(Me.arrFileIndex) = Me.nameSplit(2)
            Me.arrFileIndex += 1
        End While
        Array.Sort(arrOutPointer, arrFile)

    End Sub

    ''' <summary>
    ''' MoveTheFiles uses the list view, the status bar and message boxes, so it runs on the UI
    ''' thread.
    ''' </summary>
    Private Sub cmiMoveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiMoveFile.Click
        Me.MoveTheFiles()
    End Sub

    ''' <summary>
    ''' Makes three passes over the duplicate rows: it counts the checked file rows, confirms each
    ''' such file still exists, then asks for a folder and moves the files. Only rows whose name is
    ''' longer than one character take part, which skips the blank separators. A missing file stops
    ''' everything before the folder dialog appears; a failure on one move is reported and the loop
    ''' goes on.
    ''' </summary>
    Private Sub MoveTheFiles()
        Me.sbList.Panels(0).Text = ""
        Me.movedFilesCounter = 0
        Dim actionIsOK As Boolean = True
        Dim originalFullPath As String

        Dim checkCount As Integer = 0
        For Each Me.listViewItem In Me.lvwListDuplicates.Items
            If listViewItem.SubItems(0).Text.Length > 1 Then
                If listViewItem.Checked Then
                    checkCount += 1
                End If
            End If
        Next
        ' With nothing checked, the method returns silently without showing any dialog.
        If checkCount = 0 Then
            Exit Sub
        End If
        For Each Me.listViewItem In Me.lvwListDuplicates.Items
            If listViewItem.SubItems(0).Text.Length > 1 Then
                If listViewItem.Checked Then
                    Me.fileName = listViewItem.SubItems(0).Text
                    Dim thisPath As String = listViewItem.SubItems(2).Text
                    ' Column 2 is the directory, taken from field 3 of the duplicate record.
                    originalFullPath = thisPath & "\" & fileName
                    If Not File.Exists(originalFullPath) Then
                        Dim message As String = fileName & " doesn't exist"
                        Dim caption As String = "User action"
                        MessageBox.Show(Me, message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        actionIsOK = False
                        Exit For
                    End If
                End If
            End If
        Next

        If actionIsOK Then
            ' Both flags are reset first because getFolder only sets them and never clears them.
            Me.myFBDAnswered = False
            Me.myFBDResultOK = False
            ' FolderBrowserDialog needs an STA thread; this runs on the UI thread, and getFolder
            ' returns once the dialog is answered.
            Me.getFolder()

            If Me.myFBDResultOK Then
                Me.destinationPathName = Me.FBDSelectedPath
                For Each Me.listViewItem In Me.lvwListDuplicates.Items
                    If listViewItem.SubItems(0).Text.Length > 1 Then
                        If listViewItem.Checked Then
                            Me.fileName = listViewItem.SubItems(0).Text
                            Dim thisPath As String = listViewItem.SubItems(2).Text
                            originalFullPath = thisPath & "\" & fileName
                            Me.destinationFullPath = Me.destinationPathName & "\" & fileName
                            Try
                                If File.Exists(Me.destinationFullPath) Then
                                    ' On a name clash, -WCF and a three-digit counter go before
                                    ' the extension: with report.txt present it tries
                                    ' report-WCF001.txt, then report-WCF002.txt, until one is
                                    ' free. A name with no dot gives LastIndexOf -1, so Substring
                                    ' throws and the Catch below reports it.
                                    Dim namePostfix As Integer = 1
                                    Dim filenameExists As Boolean = True
                                    Dim at As Integer = fileName.LastIndexOf(".")
                                    Dim nakedFilename As String = fileName.Substring(0, at)
                                    Dim fileExtension As String = fileName.Substring(at + 1)
                                    While filenameExists
                                        Me.destinationFullPath = Me.destinationPathName & "\" & nakedFilename & "-WCF" & Format(namePostfix, "000") & "." & fileExtension
                                        If File.Exists(destinationFullPath) Then
                                            namePostfix += 1
                                        Else
                                            filenameExists = False
                                        End If
                                    End While
                                End If
                                Me.sbList.Panels(0).Text = "Moving file " & (Me.movedFilesCounter + 1).ToString
                                File.Move(originalFullPath, Me.destinationFullPath)
                                Me.movedFilesCounter += 1
                            Catch ex As Exception
                                Dim message As String = "Can't move file " & fileName & " - System Message :" & ex.Message
                                Dim caption As String = "User action"
                                MessageBox.Show(Me, message, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                    End If
                Next
                ' fileName holds the name from the last checked row, which is the moved file when
                ' exactly one was checked and moved. Otherwise the count is shown, and it excludes
                ' moves that failed.
                If checkCount = 1 And Me.movedFilesCounter = 1 Then
                    Me.sbList.Panels(0).Text = Me.fileName & " moved to " & Me.destinationPathName
                Else
                    Me.sbList.Panels(0).Text = Me.movedFilesCounter.ToString & " files moved to " & Me.destinationPathName
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, called by MoveTheFiles. The result fields are written before
    ''' myFBDAnswered.
    ''' </summary>
    Public Sub getFolder()

        ' Browsing starts at the computer root. On cancel, FBDSelectedPath keeps its previous
        ' value and myFBDResultOK keeps whatever the caller set.
        Dim myFBD As New FolderBrowserDialog
        myFBD.RootFolder = Environment.SpecialFolder.MyComputer
        myFBD.Description = "Select destination"

        If myFBD.ShowDialog() = DialogResult.OK Then
            Me.myFBDResultOK = True
            Me.FBDSelectedPath = myFBD.SelectedPath
        End If
        Me.myFBDAnswered = True

    End Sub

    ''' <summary>
    ''' Pre-checks files to move. Every DS row is checked; in each group the first S row is left as
    ''' found and later S rows are checked, so one copy stays put. DL rows and existing checks are
    ''' left untouched. Example: a group S, S, DS ends with the first S unchecked and the other two
    ''' checked.
    ''' </summary>
    Private Sub cmiDuplicates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiDuplicates.Click

        Dim isNewGroup As Boolean = True

        Dim isOneChecked As Boolean = False
        For Each Me.listViewItem In lvwListDuplicates.Items
            ' An empty name marks a separator row, so the per-group state resets here.
            If listViewItem.SubItems(0).Text.Length = 0 Then
                isNewGroup = True
                isOneChecked = False
            ElseIf listViewItem.SubItems(4).Text = "DS" Then
                listViewItem.Checked = True
            ElseIf listViewItem.SubItems(4).Text = "S" Then
                If isOneChecked Then
                    listViewItem.Checked = True
                Else
                    If isNewGroup Then
                        isOneChecked = True
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub cmiClearAllCheckboxes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmiClearAllCheckboxes.Click

        ' Unchecks every row, separators included.
        For Each Me.listViewItem In lvwListDuplicates.Items
            listViewItem.Checked = False
        Next

    End Sub

    ''' <summary>
    ''' Panel 0 is a fixed 350-pixel text panel used for all status messages, and panel 1 takes the
    ''' remaining width. The progress bar starts at 0.
    ''' </summary>
    Private Sub InitializeExtendedStatusBar()
        Dim textPanel As New StatusBarPanel
        Dim progressPanel As New StatusBarPanel
        textPanel.Width = 350
        progressPanel.AutoSize = StatusBarPanelAutoSize.Spring
        With sbList
            .Panels.Add(textPanel)
            .Panels.Add(progressPanel)
            .ShowPanels = True
            .setProgressBar = 1
            .progressBar.Minimum = 0
            .progressBar.Value = 0
            .progressBar.TabStop = False
            .progressBar.BorderStyle = BorderStyle.None
        End With
        Me.Controls.Add(sbList)
    End Sub

End Class
