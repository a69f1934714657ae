Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography

''' <summary>
''' Lets the user build a list of folders, then runs three passes over them on a worker thread. Pass
''' 1 counts files into arrFile and arrDirectory, pass 2 hashes the start of each file into arrMD5,
''' and pass 3 groups equal hashes into arrTrueDuplicatesTotal for a frmList. All passes share the
''' fields below, so only one run may be active at a time.
''' </summary>
Public Class frmNewList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' createWCFList runs on a worker thread and reads and updates this form's controls and
        ' status bar directly. This turns off the check that would otherwise throw
        ' InvalidOperationException for those calls under the debugger. The setting is shared, so
        ' it applies to every control in the process.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        InitializeExtendedStatusBar()  ' initialize extended status bar

        Dim tip As New ToolTip()
        tip.InitialDelay = 500
        tip.AutoPopDelay = 5000
        tip.ReshowDelay = 500
        tip.ShowAlways = True

        tip.SetToolTip(btnSelectOne, "Search selected folder for duplicates")
        tip.SetToolTip(btnSelectRecursive, "Search selected folder and all below for duplicates")
        tip.SetToolTip(btnRemoveOne, "Dont search this folder for duplicates")
        tip.SetToolTip(btnRemoveAll, "Clear right-hand window of folders to be searched")
        tip.SetToolTip(btnCreateList, "Create list")


    End Sub

#Region "Type declarations"
    ' declare variables for later reference
    Private lengthToCheck As Long = 250000   ' Bytes with first MD5 checksum
    ''' <summary>
    ''' lengthToCheck splits files into big, hashed over their first lengthToCheck + 1 bytes, and
    ''' small, hashed whole. Mixed-size groups of big files are re-hashed over at most
    ''' secondLengthToCheck + 1 bytes.
    ''' </summary>
    Private secondLengthToCheck As Long = 20000000    ' Bytes with second MD5 checksum
    Private fullPathName As String              ' full path and filename
    Private directoryName As String             ' directory with or without filename
    Public nameOfOpenedFile As String
    Public totalNumberOfFiles As Integer        ' Total number of files in selected directories
    Public totalNumberOfDirectories As Integer  ' Total number of directories in all selected dirs
    Public sbNewList As New ExtendedStatusBar   ' declare new extended status bar item
    '
    Public Shared frmListFrameRef As frmList    ' reference to the list form
    Dim fileSW As IO.StreamWriter               ' Pointer to files file in stream
    Dim directorySW As IO.StreamWriter          ' Pointer to directories file in stream
    Dim myFileListStreamR As StreamReader       ' Pointer to file in stream
    Dim myDirListStreamR As StreamReader        ' Pointer to file in stream
    Dim mySLXListStream As StreamWriter         ' Pointer to file out strean
    Dim totalNumberOfFilesMD5 As Integer        '
    Dim totalSizeOfFilesInThatDir As Long       ' To hold total size of all files in a dir
    Dim totalNumberOfFilesInThatDir As Integer  ' To hold the number of all files in a dir
    Public totalSizeOfFiles As Long
    Public totalNumberOfTrueDuplicates As Integer
    Public totalNumberOfDuplicatesWithDifferentLength As Integer
    Dim MD5hash() As Byte
    Dim MD5hashString As String
    ''' <summary>
    ''' Parallel to arrFile: index i holds the hash of the file in arrFile(i), and Array.Sort keeps
    ''' the pair aligned.
    ''' </summary>
    Public arrMD5() As String
    Public arrFile() As String
    Public arrDirectory() As String
    Public ChecksumsRequested As Boolean
    Public DuplicateCheckRequested As Boolean
    ''' <summary>
    ''' Records are Hash|Name|Size|Dir|Ticks|RecNo|Tag|Position| with Tag DL, DS or S.
    ''' </summary>
    Public arrTrueDuplicatesTotal() As String   ' Array for holding the files
    Dim md5 As New MD5CryptoServiceProvider ' Declare that we want to use MD5
    Dim currentFileInfo As FileInfo         ' Declare the current file
    Dim bytearrayinput() As Byte            ' Buffer for reading files into
    Dim cString As String                   ' Declare string variable
    Dim changedString As String             '
    Dim directoryArray() As DirectoryInfo   ' Declare dir info array
    Dim currentDirectoryInfo As DirectoryInfo   ' Declare current dir info obj
    Dim lvwFileItem As System.Windows.Forms.ListViewItem
    Dim lvwDirItem As System.Windows.Forms.ListViewItem
    Dim lvwDuplicateItem As System.Windows.Forms.ListViewItem
    Dim lsvItem    ' Listview item; a variant type object
    Dim fldDelim As String = "|"            ' Field delimiter in text file
    Dim NotFirstTime As Boolean             ' Any true duplicates already found
    Dim dType As Integer = 0                ' Current drive type
    Dim tDrive As String = Nothing          ' Temp drive
    Dim intervalCount As Integer = 0        ' Interval count
    Dim intervalSize As Integer = 100       ' Interval size= count division
    Dim lastNode As New TreeNode            ' Track the previous node selected

    Private DuplicatesFound As Boolean
    Private strMD5hash As String        ' Current MD5 string value
    Private strFileSize As String       ' Current file size string value
    Private strDirectory As String        ' Current directory string value
    Private strFileName As String       ' Current filename string value
    Private strUpdateDate As String      ' Current updatedated string value
    Private strRecNumber As String       ' Current sequential number string value
    Private strSaveMD5hash As String    ' Saved MD5 hash of the current group
    Dim BigFileFound As Boolean
    Dim SmallFileFound As Boolean
    Dim arrTrueDuplicates() As String
    ''' <summary>
    ''' These fields are shared by getNextBigFile, getNextSmallFile and both Evaluate methods. Each
    ''' call overwrites what the previous one left.
    ''' </summary>
    Dim nameSplit() As String = Nothing ' Array to hold elements of duplicate
    Dim inline As String                ' Array with the current duplicate element
    Dim nameSplit2() As String          ' Array to hold elements of duplicate
    Dim inline2 As String               ' Array with the current duplicate elements
    Dim fsInput As FileStream           ' stream to be used to read each file
    Dim at As Integer                   ' current element in mddup name array
    Dim arrIndex As Integer             ' Index for array
    Dim arrDirIndex As Integer          ' Index for Directory array
    Dim arrFileIndex As Integer        ' Index for File array
    Dim fieldDelimiterString As String = "|"    ' Field delim spec, as a string
    Dim fieldDelimiter() As Char = fieldDelimiterString.ToCharArray
    Dim ThisMoment As DateTime          ' For progress indications
    Dim debugTotalSizeOfAllMD5hashes As Long
    Dim debugTotalSizeOfAllSpecialMD5hashes As Long

    Dim arrTrueDuplicatesTotalIndex As Integer
    Dim groupCounter As Integer
    Dim MoreThanOneFileSize As Boolean
    Dim indexBiggest As Integer
    Dim biggestFileSize As Long
    Dim indexSmallest As Integer
    Dim smallestFileSize As Long
    Dim currentFileSize As Long
    Dim x As Integer
    Dim FoundDuplicatesAreOK As Boolean

    ''' <summary>
    ''' Polled by every loop of every pass. A False value stops the passes, and createWCFList then
    ''' discards the list form.
    ''' </summary>
    Public ContinueProcessing As Boolean        ' Will be modified by the cancel button
    Public frmListFrame As frmList
    Dim listThread As Thread                    ' The run started by Create list


#End Region

    ' ===========================================================================
    ' Choose folders to search for dupicates
    ' ===========================================================================
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

    Private Sub frmNewList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lDriveCount As Integer                  ' No of drivers in system
        Dim lDriveChars() As String                 ' Array to store drive strings
        Dim RootNode As TreeNode                    ' First level root
        Dim DriveNode As TreeNode                   ' Second level, sub-dir of them tree

        Try
            ' Detect all drivers
            lDriveChars = Environment.GetLogicalDrives

            ' create the root node and add it to the TreeView
            RootNode = New TreeNode
            ' Empty root text keeps the root out of paths. It also makes every FullPath below
            ' start with "\", which is trimmed wherever a path is built.
            RootNode.Text = ""
            RootNode.ImageIndex = 4
            RootNode.SelectedImageIndex = 4

            ' add the root node to the TreeView
            trvDirectory.Nodes.Add(RootNode)

            ' add each driver letter to the tree
            For lDriveCount = 0 To lDriveChars.Length - 1
                ' create the node
                DriveNode = New TreeNode
                DriveNode.ImageIndex = 3
                DriveNode.SelectedImageIndex = 3

                ' add the text and an empty child to force the node to display
                ' with a "plus" sign

                DriveNode.Text = lDriveChars(lDriveCount)
                ' Drive strings come as "C:\". The trailing "\" is dropped so FullPath's separator
                ' does not double it.
                DriveNode.Text = DriveNode.Text.TrimEnd("\"c)

                Me.dType = GetDriveType(DriveNode.Text)
                If dType = 0 Then
                    ' "Unknown"
                ElseIf dType = 1 Then
                    ' "No root dir"
                ElseIf dType = 2 Then
                    '"Removable"
                    DriveNode.ImageIndex = 5
                    DriveNode.SelectedImageIndex = 5

                ElseIf dType = 3 Then
                    ' "Fixed"
                ElseIf dType = 4 Then
                    '"Remote"
                    DriveNode.ImageIndex = 7
                    DriveNode.SelectedImageIndex = 8

                ElseIf dType = 5 Then
                    '"CD Rom"
                    DriveNode.ImageIndex = 6
                    DriveNode.SelectedImageIndex = 6

                ElseIf dType = 6 Then
                    '"Ramdisk"
                    DriveNode.Text = "Ramdisk Drive"
                End If
                ' This single empty child is the marker trvDirectory_BeforeExpand tests to decide
                ' whether a node still needs its folders read.
                DriveNode.Nodes.Add("")

                ' add the node to the child nodes of the root
                ' i.e. the drive node as child node of the tree root.
                trvDirectory.Nodes(0).Nodes.Add(DriveNode)

            Next lDriveCount                   'Increment counter

            ' expand the root node
            RootNode.Expand()

        Catch ex As Exception
            ' End terminates the application at once.
            MsgBox("Cannot create initial node:")
            End
        End Try

    End Sub

    Private Sub trvDirectory_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvDirectory.BeforeExpand
        ' must look at each node before expanding it
        Dim sTitle As String         ' Dialog box title
        Dim sMessage As String       ' Dialog box message

        ' if already expanded, there is nothing to do
        If e.Node.ImageIndex = 2 Then
            Exit Sub
            ' if not an empty node, assume already scanned
        Else
            ' EnumerateChildren, but check for necessary permission
            Try
                ' A single child with empty text is the placeholder added when the node was
                ' created. It is removed before enumerating so it does not show among the folders.
                ' If EnumerateChildren throws, for example on access denied, the placeholder is
                ' already gone and the node is not enumerated again.
                If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes.Item(0).Text = "" Then
                    ' remove the empty child
                    e.Node.Nodes(0).Remove()
                    ' and enumerate the children of the node to be expanded
                    EnumerateChildren(e.Node)
                End If
            Catch ex As Exception
                sMessage = "Can't open"
                sTitle = "Access problem"
                MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    Private Sub EnumerateChildren(ByVal oParent As TreeNode)
        ' request directory info on the node
        ' called when a root node needs to be expanded
        ' a treenode is passed

        Dim dirInfo As DirectoryInfo
        Dim dirInfo2 As DirectoryInfo
        Dim oChild As TreeNode
        Dim sDir As String
        Dim sTitle As String
        Dim sMessage As String
        Dim i, j As Integer

        ' To sort the directory info, it is first read into a string array
        Dim strArray() As String
        ' FullPath starts with "\" because the root node's text is empty: drive C: gives "\C:" and
        ' a folder gives "\C:\Data". Appending "\" and trimming the front yields "C:\" or
        ' "C:\Data\". Without the backslash, "C:" names the current directory on that drive, not
        ' its root.
        Dim sPath As String = oParent.FullPath + "\"
        sPath = sPath.TrimStart("\"c).Replace("/\", "/")  ' Remove any leading "\", and the "\" after a "/" drive

        ' now, get the directory info
        dirInfo = New DirectoryInfo(sPath)

        ' Learn the number of dirs at this level
        i = 0
        j = 0
        For Each dirInfo2 In dirInfo.GetDirectories
            ' add the directory
            i = i + 1           ' Increment child count
        Next dirInfo2
        ' Add a string element for each dir in that level
        ReDim strArray(0 To i - 1)

        For Each dirInfo2 In dirInfo.GetDirectories
            ' add the directory
            strArray(j) = dirInfo2.Name
            j = j + 1
        Next dirInfo2

        ' Sort the array of subdirs to browse
        Array.Sort(strArray)

        ' Now add the nodes
        Try
            For Each sDir In strArray
                ' create the node
                oChild = New TreeNode
                ' set the text 
                oChild.Text = sDir
                oChild.ImageIndex = 0
                oChild.SelectedImageIndex = 0

                ' add the node to the parent's children
                oParent.Nodes.Add(oChild)

                ' add empty child to child directory, to get expand box
                oChild.Nodes.Add("")
            Next sDir
        Catch ex As Exception
            'error scanning directory, don't show any children
            sMessage = "Can't open"
            sTitle = "Access problem"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub trvDirectory_BeforeCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvDirectory.BeforeCollapse


    End Sub

    Public Sub trvDirectory_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvDirectory.BeforeSelect

    End Sub

    ''' <summary>
    ''' Expanding here raises BeforeExpand, so selecting a folder also reads its subfolders.
    ''' </summary>
    Public Sub trvDirectory_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvDirectory.AfterSelect
        trvDirectory.SelectedNode.Expand()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Cancel action
        ContinueProcessing = False
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click
        ' Close the form
        Close()
    End Sub

    Private Sub btnSelectOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectOne.Click
        ' Add the current selected dir to the listview of selected dirs

        ' a Dir item to search, has imageindex 0. 
        Dim strTempDir As String                    ' Tempstring for analysing dirs
        Dim strLvwDir As String                     ' Tempstring for analysing dirs
        Dim temps As String = "/\"
        Dim TempSplit() As String = Nothing
        Dim separators() As Char
        Dim lsvItem As Object

        strTempDir = Me.trvDirectory.SelectedNode.FullPath
        If strTempDir.Length = 0 Then
            Dim sMessage As String = "No directory selected"
            Dim sTitle As String = "User action"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            strTempDir = strTempDir.TrimStart("\"c).Replace("/\", "/")  ' Remove any leading "\", and the "\" after a "/" drive

            ' Check that the same folder is not being reselected

            For Each lsvItem In lvwDirectories.Items
                ' List entries carry trailing spaces from the Add below, so they are trimmed
                ' before comparing.
                strLvwDir = lsvItem.Text.trimend
                If strLvwDir = strTempDir Then
                    Dim sMessage As String = "Directory already selected"
                    Dim sTitle As String = "User action"
                    MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next

            ' Check that overlapping dirs are not being selected.
            Dim tempLength As Integer
            Dim matched As Boolean
            separators = temps.ToCharArray

            ' split along "/\" separator, with no empty part for a drive root's "\" or "/".

            TempSplit = strTempDir.Split(separators, StringSplitOptions.RemoveEmptyEntries)

            For Each lsvItem In lvwDirectories.Items
                matched = True
                strLvwDir = lsvItem.Text.trimend
                Dim nameSplit() As String = Nothing
                ' Split the entry into its fields
                nameSplit = strLvwDir.Split(separators, StringSplitOptions.RemoveEmptyEntries)

                ' Only recursive entries (image 1) that are ancestors of the new path block it:
                ' the new path must have more parts and share all of the entry's parts. Example:
                ' with recursive C:\Data listed, C:\Data\Photos splits into 3 parts and C:\Data
                ' into 2. The first 2 match, so it is rejected.
                If TempSplit.Length > nameSplit.Length And lsvItem.imageindex = 1 Then
                    ' If less elements than the comparison
                    tempLength = nameSplit.Length()
                    For i As Integer = 0 To tempLength - 1
                        If TempSplit(i) <> nameSplit(i) Then
                            ' Differs, not dup dirs 
                            matched = False                     ' Not a duplicate
                            Exit For                            ' No need to search any further
                        End If
                    Next i
                    If matched = True Then
                        Dim sMessage As String = "Overlapping directories selected"
                        Dim sTitle As String = "User action"
                        MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Exit Sub
                    End If

                End If
            Next
            ' Enter dir into the list of dirs to be searched

            If strTempDir.Length = 2 Then
                ' drive root needs a trailing "\"
                strTempDir = strTempDir & "\"
            End If
            ' Image index 0 marks a folder searched alone. CountFiles and CalculateChecksums
            ' recurse only into entries with image index 1. The padding spaces are trimmed by
            ' every comparison.
            lvwDirectories.Items.Add(strTempDir & "                                         ", 0)

        End If
    End Sub

    Private Sub btnSelectRecursive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectRecursive.Click
        ' Add the current selected dir to the listview of selected recursive dirs
        ' a recursive Dir item to search, has imageindex 1. 
        Dim strTempDir As String                    ' Tempstring for analysing dirs
        Dim strLvwDir As String                     ' Tempstring for analysing dirs
        Dim temps As String = "/\"
        Dim separators() As Char = temps.ToCharArray
        Dim TempSplit() As String = Nothing
        Dim lsvItem As Object

        strTempDir = Me.trvDirectory.SelectedNode.FullPath
        If strTempDir.Length = 0 Then
            Dim sMessage As String = "No directory selected"
            Dim sTitle As String = "User action"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            strTempDir = strTempDir.TrimStart("\"c).Replace("/\", "/")  ' Remove any leading "\", and the "\" after a "/" drive

            ' Check that the same folder is not being reselected

            For Each lsvItem In lvwDirectories.Items
                strLvwDir = lsvItem.Text.trimend
                If strLvwDir = strTempDir Then
                    Dim sMessage As String = "Directory already selected"
                    Dim sTitle As String = "User action"
                    MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Next

            ' Check that overlapping dirs are not being selected.

            Dim tempLength As Integer
            Dim matched As Boolean

            ' split along "/\" separator, with no empty part for a drive root's "\" or "/".
            TempSplit = strTempDir.Split(separators, StringSplitOptions.RemoveEmptyEntries)

            For Each lsvItem In lvwDirectories.Items
                ' Only recursive entries are checked. Comparing over the shorter split rejects the
                ' new folder if it is an ancestor or a descendant of one. Example: with recursive
                ' C:\Data\Photos listed, adding C:\Data compares 2 parts; they match, so it is
                ' rejected.
                If lsvItem.imageindex = 1 Then
                    matched = True
                    strLvwDir = lsvItem.Text.trimend
                    Dim nameSplit() As String = Nothing
                    ' Split the entry into its fields
                    nameSplit = strLvwDir.Split(separators, StringSplitOptions.RemoveEmptyEntries)

                    ' Determine the shorter array and traverse both
                    If TempSplit.Length < nameSplit.Length Then
                        tempLength = TempSplit.Length()
                    Else
                        tempLength = nameSplit.Length()
                    End If

                    For i As Integer = 0 To tempLength - 1
                        If TempSplit(i) <> nameSplit(i) Then
                            ' Differs, not dup dirs 
                            matched = False                     ' Not a duplicate
                            Exit For                            ' No need to search any further
                        End If
                    Next i
                    If matched = True Then
                        Dim sMessage As String = "Overlapping directories selected"
                        Dim sTitle As String = "User action"
                        MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Exit Sub
                    End If
                End If
            Next
            ' Enter dir into the list of dirs to be searched

            If strTempDir.Length = 2 Then
                ' drive root needs a trailing "\"
                strTempDir = strTempDir & "\"
            End If
            ' Image index 1 is what makes CountFiles and CalculateChecksums descend into
            ' subfolders of this entry.
            lvwDirectories.Items.Add(strTempDir & "                                         ", 1)
        End If
    End Sub

    Private Sub btnRemoveOne_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveOne.Click
        ' Remove the current selected path from the list of directories to be searched for duplicates
        If lvwDirectories.Items.Count = 0 Then
            Dim sMessage As String = "No directory to remove"
            Dim sTitle As String = "User action"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            Try
                ' SelectedIndices is empty when nothing is selected, so Item(0) throws and the
                ' Catch reports it. MultiSelect is False, so at most one entry is removed.
                lvwDirectories.Items.RemoveAt(lvwDirectories.SelectedIndices.Item(0))
            Catch ex As Exception
                Dim sMessage As String = "No directory selected"
                Dim sTitle As String = "User action"
                MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
        ' remove all directories from the list
        Dim lsvItem As Object
        If lvwDirectories.Items.Count = 0 Then
            Dim sMessage As String = "No directories to remove"
            Dim sTitle As String = "User action"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            For Each lsvItem In New ArrayList(lvwDirectories.Items)  ' A copy, as the loop removes from the list
                lvwDirectories.Items.RemoveAt(0)
            Next
        End If

    End Sub

    Private Sub btnCreateList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateList.Click
        ' The passes share this form's fields, so a click while a run is active does nothing.
        If listThread IsNot Nothing AndAlso listThread.IsAlive Then Exit Sub
        ContinueProcessing = True
        ' Each run gets a new foreground thread, and the process stays alive until it returns.
        ' With ShowDialog at its end, that is only once the list form closes. ContinueProcessing
        ' is set before the start, so a cancel from an earlier run does not stop this one.
        listThread = New Thread(New ThreadStart(AddressOf createWCFList))
        listThread.Start()
    End Sub

    Private Sub createWCFList()
        ' Create a new list of files and hashes
        If lvwDirectories.Items.Count = 0 Then
            Dim sMessage As String = "Select some directory to list"
            Dim sTitle As String = "User action"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Create the list form without displaying it yet
        frmListFrame = New frmList              ' Initiate a new list form
        frmListFrameRef = frmListFrame          ' And make it referencable
        frmListFrame.ListObject = Me            ' Now give frmlist a ref to frmnewlist
        ThisMoment = Now
        frmListFrame.lbxDebug.Items.Add("Process start :" & ThisMoment.ToLongTimeString)

        ChecksumsRequested = True
        DuplicateCheckRequested = True

        Try
            ' Pass 1: create lists of directories and files
            CountFiles()
            ' Pass 2: create lists of MD5 hashes for each file 
            nameOfOpenedFile = "New filelist"
            frmListFrame.Text = "New filelist"

            If ChecksumsRequested Then
                CalculateChecksums()
                frmListFrame.GetMainArrays()

                ' Skip the duplicate check if process cancelled
                If ContinueProcessing Then
                    If DuplicateCheckRequested Then
                        ' Pass 3a: Create a sorted view of the files
                        Array.Sort(Of String, String)(arrMD5, arrFile)

                        ' Pass 3b: Check on first level with first 250kb md5hashes for big files
                        LookForBigDuplicates()
                        ' Pass 3c: Check on first level with md5hashes for small files
                        LookForSmallDuplicates()
                        ' Pass 3d: Hand the true duplicates over to the list form
                        frmListFrame.GetTrueDuplicatesTotalArray()
                    End If
                End If

            Else ' But even if no checksum has been chosen, get main arrays.
                frmListFrame.GetMainArrays()
            End If
        Catch ex As Exception
            ' A folder that cannot be read or a file that cannot be opened ends the run as a
            ' cancel does, with the reason shown.
            ContinueProcessing = False
            Dim sMessage As String = "Can't create list - System Message :" & ex.Message
            Dim sTitle As String = "Access problem"
            MessageBox.Show(Me, sMessage, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Exit function if process cancelled
        If Not ContinueProcessing Then
            frmListFrame = Nothing
            sbNewList.progressBar.Value = 0
            sbNewList.progressBar.Update()
            sbNewList.Panels(0).Text = "List cancelled"
            Exit Sub
        Else
            ' Prepare listview for display - done regardless of purpose and checksums
            frmListFrame.PrepareForListDisplay()
            frmListFrame.sbList.Panels(0).Text = totalNumberOfFiles.ToString & _
                " files in " & totalNumberOfDirectories.ToString & " folders"

            frmListFrame.sbList.progressBar.Value = 0
            frmListFrame.sbList.progressBar.Update()
            If ChecksumsRequested Then
                frmListFrame.lbxDebug.Items.Add("")
                frmListFrame.lbxDebug.Items.Add("Total size of basic MD5 hashes :" & Format(debugTotalSizeOfAllMD5hashes, "###,###,###,###,###"))
                frmListFrame.lbxDebug.Items.Add("Total size of extended MD5 hashes :" & Format(debugTotalSizeOfAllSpecialMD5hashes, "###,###,###,###,###"))
                frmListFrame.lbxDebug.Items.Add("")
            End If
            ThisMoment = Now
            frmListFrame.lbxDebug.Items.Add("Process end :" & ThisMoment.ToLongTimeString)
            ' Then display it when formfrmNewList is finished creating new list

            ' Empty the status bar
            sbNewList.Panels(0).Text = ""
            sbNewList.ShowPanels = False

            Me.Invoke(New MethodInvoker(AddressOf Me.Hide))

            ' ShowDialog runs on the UI thread, and this worker thread blocks here until the list
            ' form is closed.
            Me.Invoke(New MethodInvoker(AddressOf frmListFrame.ShowDialog))
        End If

    End Sub

    Private Sub CountFiles()
        ' Create a new list of files
        sbNewList.ShowPanels = True

        debugTotalSizeOfAllMD5hashes = 0
        debugTotalSizeOfAllSpecialMD5hashes = 0

        totalNumberOfFiles = 0          ' Zero no of files in selected directories
        totalNumberOfFilesMD5 = 0
        totalSizeOfFiles = 0
        totalNumberOfDirectories = 0    ' Zero total number of directories in all selected dirs
        ' zero current dir level
        totalNumberOfFilesInThatDir = 0
        totalSizeOfFilesInThatDir = 0
        totalNumberOfTrueDuplicates = 0
        totalNumberOfDuplicatesWithDifferentLength = 0

        arrDirIndex = 0
        arrFileIndex = 0
        ReDim arrMD5(-1)
        ReDim arrDirectory(-1)
        ReDim arrFile(-1)

        Dim currentFileInfo As FileInfo                 ' Declare the current file
        Dim currentDirectoryInfo As DirectoryInfo       ' Declare the current dir


        ' ===================================================================================

        ' Start counting the files in the selected directories
        For Each lsvItem In lvwDirectories.Items
            ' Polled per directory and per file. After a cancel the arrays hold only what was
            ' counted so far, and the trim below cuts them to that.
            If Not ContinueProcessing Then
                Exit For
            End If

            currentDirectoryInfo = New DirectoryInfo(lsvItem.Text.TrimEnd)
            ' lsvItem contains a top-level dir
            ' Here we only deal with first level files, the directory add occurs here.
            For Each currentFileInfo In currentDirectoryInfo.GetFiles

                If ContinueProcessing Then
                    totalNumberOfFiles = totalNumberOfFiles + 1

                    ' Resize array if needed treatment
                    If (arrFile.Length < arrFileIndex + 1) Then
                        ' Grows in blocks of 1000. The first file turns the empty array into 0 To
                        ' 999, and the 1001st into 0 To 1999. The spare slots are cut off after
                        ' the walk.
                        ReDim Preserve arrFile(0 To arrFileIndex + 999)
                    End If
                    ' Sequence number, 1-based and zero-padded to eight digits: file 42 gives
                    ' 00000042. It stays with its record through sorting.
                    cString = Format(totalNumberOfFiles, "00000000")
                    ' Record layout is Name|Size|Dir|Ticks|RecNo; CalculateChecksums appends the
                    ' hash as a sixth field. Windows file names cannot contain "|", so the field
                    ' positions hold.
                    arrFile(arrFileIndex) = currentFileInfo.Name & fldDelim & _
                        currentFileInfo.Length.ToString & fldDelim & _
                        currentDirectoryInfo.FullName & fldDelim & _
                        currentFileInfo.LastWriteTime.Ticks.ToString & fldDelim & _
                        cString
                    arrFileIndex = arrFileIndex + 1                     ' Increment array counter

                    totalNumberOfFilesInThatDir = totalNumberOfFilesInThatDir + 1
                    totalSizeOfFiles = totalSizeOfFiles + currentFileInfo.Length
                    totalSizeOfFilesInThatDir = totalSizeOfFilesInThatDir + currentFileInfo.Length
                Else
                    Exit For
                End If
            Next currentFileInfo

            ' Dir has been tested for files and its files have been counted
            sbNewList.Panels(0).Text = "Counting files - " & totalNumberOfFiles.ToString

            totalNumberOfDirectories = totalNumberOfDirectories + 1

            ' Keeps one spare slot past the entry written. After the walk arrDirectory is one
            ' longer than totalNumberOfDirectories, and its last element is Nothing. Records are
            ' FullName|FileCount|TotalSize.
            ReDim Preserve arrDirectory(0 To arrDirIndex + 1)   ' To enable expansion with one dir for major dir
            arrDirectory(arrDirIndex) = currentDirectoryInfo.FullName & fldDelim & _
                totalNumberOfFilesInThatDir.ToString & fldDelim & totalSizeOfFilesInThatDir.ToString
            arrDirIndex = arrDirIndex + 1

            If lsvItem.ImageIndex = 1 Then
                ' A recursive dir; check subdirs too
                ' OK, now recurse in if we are in a recursive root
                Dim currentDirectoryInfo2 As DirectoryInfo
                For Each currentDirectoryInfo2 In currentDirectoryInfo.GetDirectories
                    ' recursively scan children
                    RecurseCountFiles(currentDirectoryInfo2, 1)
                Next currentDirectoryInfo2
            End If

        Next lsvItem

        ' Trims the spare slots so both arrays have exactly totalNumberOfFiles entries. With no
        ' files this is 0 To -1, an empty array.
        ReDim Preserve arrFile(0 To totalNumberOfFiles - 1)
        ReDim Preserve arrMD5(0 To totalNumberOfFiles - 1)      ' Adjust the md5 array accordingly

    End Sub

    Private Sub RecurseCountFiles(ByVal dirInfo As DirectoryInfo, ByVal dirLevel As Integer)
        ' searches a directory infoobject for files and adds them to the file array
        ' and then searches for dirs to call itself recursively
        ' called only for recursive dirs, starting from level 1.
        '
        Dim currentDirectoryInfo As DirectoryInfo               ' Declare the current inner dir 
        Dim currentFileInfo As FileInfo                         ' Declare the current file
        Dim fileInfoArray() As FileInfo

        ' These are fields, not locals. They are reset here, and this directory's record is
        ' written before recursing, so a child's reset cannot change the parent's figures.
        totalNumberOfFilesInThatDir = 0
        totalSizeOfFilesInThatDir = 0

        fileInfoArray = dirInfo.GetFiles

        ' Stop doing this while in the process of cancelling!
        If Not ContinueProcessing Then
            ' Checked after GetFiles, so a cancel still costs one directory read. Nothing is
            ' recorded for this directory.
            Exit Sub
        End If

        ' Here we only deal with inner files,
        For Each currentFileInfo In fileInfoArray

            If Not ContinueProcessing Then
                Exit For
            End If

            totalNumberOfFiles = totalNumberOfFiles + 1

            ' Resize array if needed treatment
            If (arrFile.Length < arrFileIndex + 1) Then
                ReDim Preserve arrFile(0 To arrFileIndex + 999)
            End If

            cString = Format(totalNumberOfFiles, "00000000")
            arrFile(arrFileIndex) = currentFileInfo.Name & fldDelim & currentFileInfo.Length.ToString & _
                fldDelim & dirInfo.FullName & fldDelim & currentFileInfo.LastWriteTime.Ticks.ToString & fldDelim & cString
            arrFileIndex = arrFileIndex + 1                     ' Increment array counter

            totalNumberOfFilesInThatDir = totalNumberOfFilesInThatDir + 1
            totalSizeOfFiles = totalSizeOfFiles + currentFileInfo.Length
            totalSizeOfFilesInThatDir = totalSizeOfFilesInThatDir + currentFileInfo.Length
        Next currentFileInfo

        ' Dir has been tested for files and its files have been counted
        sbNewList.Panels(0).Text = "Counting files - " & totalNumberOfFiles.ToString

        totalNumberOfDirectories = totalNumberOfDirectories + 1
        ReDim Preserve arrDirectory(0 To arrDirIndex + 1)     ' To enable expansion with one dir for major dir
        arrDirectory(arrDirIndex) = dirInfo.FullName & fldDelim & totalNumberOfFilesInThatDir.ToString & fldDelim & totalSizeOfFilesInThatDir.ToString
        arrDirIndex = arrDirIndex + 1

        Dim directoryArray() As DirectoryInfo ' Declare dir info array

        directoryArray = dirInfo.GetDirectories
        For Each currentDirectoryInfo In directoryArray
            ' recursively scan children
            RecurseCountFiles(currentDirectoryInfo, dirLevel + 1)
        Next currentDirectoryInfo


    End Sub

#Region "Calculate MD5 hashes from files"
    ' ===========================================================================
    ' Calculate MD5 hashes
    ' ===========================================================================

    Private Sub CalculateChecksums()
        ' here, after having created the file array and counted the files, a loop
        ' will be performed to calculate md5 hashes of the start of each file
        arrFileIndex = 0
        ' arrMD5 restarts empty and grows by one per hashed file, so its length equals the number
        ' of files hashed. After a cancel it is shorter than arrFile.
        ReDim arrMD5(0 To -1)

        sbNewList.progressBar.Value = 0
        sbNewList.progressBar.Minimum = 0
        sbNewList.progressBar.Maximum = totalNumberOfFiles
        sbNewList.progressBar.BarColor1 = Color.ForestGreen  ' Different color for performance count

        Dim currentFileInfo As FileInfo                 ' Declare the current file
        Dim currentDirectoryInfo As DirectoryInfo       ' Declare the current dir

        ' ===================================================================================

        For Each lsvItem In lvwDirectories.Items
            If Not ContinueProcessing Then
                Exit For
            End If

            currentDirectoryInfo = New DirectoryInfo(lsvItem.Text.TrimEnd)
            ' lsvItem contains a top-level dir
            ' Here we only deal with first level files
            For Each currentFileInfo In currentDirectoryInfo.GetFiles
                If Not ContinueProcessing Then
                    Exit For
                End If

                ' Increment counter and update progressbar
                sbNewList.progressBar.PerformStep()

                ' Update the progressbar with the current line being parsed.
                sbNewList.progressBar.Update()
                sbNewList.Panels(0).Text = totalNumberOfFiles.ToString & " files. Calculating checksums."

                fsInput = New FileStream(currentFileInfo.FullName, IO.FileMode.Open, IO.FileAccess.Read)

                ' Array bounds are inclusive. A big file therefore gives a buffer of 0 To
                ' lengthToCheck, which is 250001 bytes, and a 250001-byte file is hashed whole. A
                ' file of at most lengthToCheck bytes gets 0 To Length - 1, exactly its size. A
                ' 0-byte file gives an empty buffer and the MD5 of no input.
                If fsInput.Length > lengthToCheck Then
                    ' Only the first part of big files is hashed
                    ReDim bytearrayinput(0 To lengthToCheck)
                    debugTotalSizeOfAllMD5hashes = debugTotalSizeOfAllMD5hashes + lengthToCheck
                Else
                    ReDim bytearrayinput(0 To fsInput.Length - 1)
                    debugTotalSizeOfAllMD5hashes = debugTotalSizeOfAllMD5hashes + fsInput.Length - 1
                End If

                ' Get the file (or its first part) into a buffer.
                fsInput.Read(bytearrayinput, 0, bytearrayinput.Length)

                ' Get the hash sums and convert them to strings
                MD5hash = md5.ComputeHash(bytearrayinput)
                MD5hashString = Convert.ToBase64String(MD5hash)

                ' Base64 of a 16-byte MD5 digest is 24 characters ending in "==". After these two
                ' replacements, digests that differ only where one has w, W or V compare as equal,
                ' so those files land in one group. The stored value is no longer the plain Base64
                ' of the digest.
                MD5hashString = MD5hashString.Replace("w"c, "V"c) ' Replace w with V in hash
                MD5hashString = MD5hashString.Replace("W"c, "V"c) ' Replace W with V in hash

                ' Create an arrays with hashes and increment arr index 

                ReDim Preserve arrMD5(0 To arrFileIndex)
                arrMD5(arrFileIndex) = MD5hashString
                ' arrFile(arrFileIndex) is taken to be the same file that was just hashed. That
                ' holds only while this pass lists the same files in the same order as CountFiles:
                ' top-level files first, then GetDirectories depth-first. The hash becomes the
                ' sixth field of the record.
                arrFile(arrFileIndex) = arrFile(arrFileIndex) & fldDelim & MD5hashString
                ' Close and dispose of object
                fsInput.Close()
                fsInput = Nothing
                ' Increment array index                
                arrFileIndex = arrFileIndex + 1

            Next currentFileInfo

            If lsvItem.ImageIndex = 1 Then
                ' A recursive dir; check subdirs too
                ' OK, now recurse in if we are in a recursive root
                Dim currentDirectoryInfo2 As DirectoryInfo

                For Each currentDirectoryInfo2 In currentDirectoryInfo.GetDirectories
                    ' recursively scan children
                    RecurseCalculateChecksums(currentDirectoryInfo2, 1)
                Next currentDirectoryInfo2
            End If
        Next lsvItem

    End Sub

    ''' <summary>
    ''' Must visit files and subdirectories in the same order as RecurseCountFiles, or the hashes
    ''' appended to arrFile land on the wrong records.
    ''' </summary>
    Private Sub RecurseCalculateChecksums(ByVal dirInfo As DirectoryInfo, ByVal dirLevel As Integer)
        ' searches a directory infoobject for files and hashes them
        ' and then searches for dirs to call itself recursively
        ' called only for recursive dirs, starting from level 1.
        '
        Dim currentFileInfo As FileInfo                         ' Declare the current file
        Dim currentDirectoryInfo As DirectoryInfo               ' Declare the current inner dir

        Dim fileInfoArray() As FileInfo

        fileInfoArray = dirInfo.GetFiles
        ' Here we only deal with inner files, dir is already present.
        For Each currentFileInfo In fileInfoArray

            If Not ContinueProcessing Then
                Exit For
            End If

            ' Increment counter and update progressbar
            sbNewList.progressBar.PerformStep()
            ' Update the progressbar with the current line being parsed.
            sbNewList.progressBar.Update()
            sbNewList.Panels(0).Text = totalNumberOfFiles.ToString & " files. Calculating checksums."

            fsInput = New FileStream(currentFileInfo.FullName, IO.FileMode.Open, IO.FileAccess.Read)

            If fsInput.Length > lengthToCheck Then
                ' Only the first part of big files is hashed
                ReDim bytearrayinput(0 To lengthToCheck)
                debugTotalSizeOfAllMD5hashes = debugTotalSizeOfAllMD5hashes + lengthToCheck
            Else
                ReDim bytearrayinput(0 To fsInput.Length - 1)
                debugTotalSizeOfAllMD5hashes = debugTotalSizeOfAllMD5hashes + fsInput.Length - 1
            End If

            ' Get the file (or its first part) into a buffer.
            fsInput.Read(bytearrayinput, 0, bytearrayinput.Length)
            ' Get the hash sums and convert them to strings
            MD5hash = md5.ComputeHash(bytearrayinput)
            MD5hashString = Convert.ToBase64String(MD5hash)
            MD5hashString = MD5hashString.Replace("w"c, "V"c) ' Replace w with V in hash
            MD5hashString = MD5hashString.Replace("W"c, "V"c) ' Replace W with V in hash
            ' Create an arrays with hashes and increment arr index 
            ReDim Preserve arrMD5(0 To arrFileIndex)
            arrMD5(arrFileIndex) = MD5hashString
            arrFile(arrFileIndex) = arrFile(arrFileIndex) & fldDelim & MD5hashString

            ' Close and dispose of objects
            fsInput.Close()
            fsInput = Nothing
            ' Increment array index
            arrFileIndex = arrFileIndex + 1

        Next currentFileInfo

        Dim directoryArray() As DirectoryInfo ' Declare dir info array

        directoryArray = dirInfo.GetDirectories
        For Each currentDirectoryInfo In directoryArray
            ' recursively scan children
            RecurseCalculateChecksums(currentDirectoryInfo, dirLevel + 1)
        Next currentDirectoryInfo

    End Sub
#End Region

#Region "Look for duplicates based on MD5 hashes"
    ' ===========================================================================
    ' 3b. Look for duplicate MD5 hashes among the files bigger than lengthToCheck.
    ' Each group of duplicates is evaluated and added to the true duplicates array.
    ' ===========================================================================
    Private Sub LookForBigDuplicates()
        ' Starts with one slot. NotFirstTime = False makes the first accepted entry fill slot 0,
        ' and every later entry grows the array by one. With no duplicates the array handed over
        ' still has that single slot.
        ReDim Preserve arrTrueDuplicatesTotal(0 To 0)
        NotFirstTime = False

        sbNewList.progressBar.Value = 0
        ' Each pass has its own bar colour: green while hashing, blue for big files, yellow for
        ' small files.
        sbNewList.progressBar.BarColor1 = Color.CornflowerBlue
        sbNewList.Panels(0).Text = totalNumberOfFiles.ToString & " files. Duplicate checking of big files."

        Array.Sort(Of String, String)(arrMD5, arrFile)
        arrFileIndex = 0
        DuplicatesFound = False
        ' With no files this is skipped. With no big file, getNextBigFile runs to the end, so the
        ' loop below does not run.
        If arrFileIndex < totalNumberOfFiles Then
            ' Get the first big file
            getNextBigFile()
            If BigFileFound Then
                strSaveMD5hash = strMD5hash
                ReDim arrTrueDuplicates(0 To 0)
                arrTrueDuplicates(0) = strSaveMD5hash & fldDelim & strFileName & fldDelim & strFileSize & _
                    fldDelim & strDirectory & fldDelim & strUpdateDate & _
                    fldDelim & strRecNumber
            End If
        End If

        ' Relies on equal hashes being adjacent after the sort. The first inner loop walks until a
        ' file matches the saved hash, restarting the group whenever the hash changes. The second
        ' collects further matches and stops on the first file with another hash. That file's
        ' fields stay in strMD5hash, strFileName etc. and seed the next group. A hash seen only
        ' once never reaches EvaluateBigDuplicates.
        Do While arrFileIndex < totalNumberOfFiles
            If Not ContinueProcessing Then
                Exit Sub
            End If

            Do While arrFileIndex < totalNumberOfFiles And Not DuplicatesFound
                If Not ContinueProcessing Then
                    Exit Do
                End If

                ' Get the next big file
                getNextBigFile()
                If BigFileFound = True Then

                    ' Update the progressbar with every file value.
                    sbNewList.progressBar.Value = arrFileIndex
                    sbNewList.progressBar.Update()

                    ' see if the checksum is the same as the saved one
                    If strMD5hash = strSaveMD5hash Then
                        ' We have a duplicate
                        DuplicatesFound = True
                        ' Grows the group by exactly one slot, which the next line fills.
                        ReDim Preserve arrTrueDuplicates(arrTrueDuplicates.Length)
                        arrTrueDuplicates(arrTrueDuplicates.Length - 1) = strSaveMD5hash & fldDelim & strFileName & _
                            fldDelim & strFileSize & fldDelim & strDirectory & fldDelim & strUpdateDate & _
                            fldDelim & strRecNumber
                    Else
                        ' Not the same MD5hash, start a new group
                        strSaveMD5hash = strMD5hash
                        ReDim arrTrueDuplicates(0 To 0)
                        arrTrueDuplicates(0) = strSaveMD5hash & fldDelim & strFileName & fldDelim & strFileSize & _
                            fldDelim & strDirectory & fldDelim & strUpdateDate & _
                            fldDelim & strRecNumber
                    End If
                End If
            Loop
            If DuplicatesFound = True Then
                ' One possible duplicate has been found, so look for more
                ' Now continue searching for other files with the same hash until either we find a different one
                ' or we have reached the end of the list.
                Do While arrFileIndex < totalNumberOfFiles And DuplicatesFound
                    getNextBigFile()
                    If BigFileFound = True Then
                        ' Update the progressbar with every file value.
                        sbNewList.progressBar.Value = arrFileIndex
                        sbNewList.progressBar.Update()
                        If strMD5hash = strSaveMD5hash Then
                            ' If a duplicate, add it
                            ReDim Preserve arrTrueDuplicates(arrTrueDuplicates.Length)
                            arrTrueDuplicates(arrTrueDuplicates.Length - 1) = strSaveMD5hash & fldDelim & strFileName & _
                                fldDelim & strFileSize & fldDelim & strDirectory & fldDelim & strUpdateDate & _
                                fldDelim & strRecNumber
                        Else
                            ' If no longer a duplicate, stop searching
                            DuplicatesFound = False
                        End If
                    End If
                Loop

                ' Here, an array arrTrueDuplicates has been built with the possible duplicates in this group.
                ' Evaluate the group, then start the next group with the current file.
                EvaluateBigDuplicates()
                If arrIndex < totalNumberOfFiles Then
                    If BigFileFound Then
                        ' Update the progressbar with every file value.
                        sbNewList.progressBar.Value = arrFileIndex
                        sbNewList.progressBar.Update()

                        strSaveMD5hash = strMD5hash
                        ReDim arrTrueDuplicates(0 To 0)
                        arrTrueDuplicates(0) = strSaveMD5hash & fldDelim & strFileName & fldDelim & strFileSize & _
                            fldDelim & strDirectory & fldDelim & strUpdateDate & _
                            fldDelim & strRecNumber
                    End If
                End If
            End If
        Loop

    End Sub

    ' ===========================================================================
    ' 3c. Look for duplicate MD5 hashes among the files up to lengthToCheck.
    ' Each group of duplicates is added to the true duplicates array.
    ' ===========================================================================
    Private Sub LookForSmallDuplicates()
        ' Same walk as LookForBigDuplicates, over files of at most lengthToCheck bytes. It appends
        ' to arrTrueDuplicatesTotal without resetting it, so it must run after
        ' LookForBigDuplicates.
        arrFileIndex = 0
        sbNewList.progressBar.Value = 0
        sbNewList.progressBar.BarColor1 = Color.Yellow
        sbNewList.Panels(0).Text = totalNumberOfFiles.ToString & " files. Duplicate checking of small files."
        DuplicatesFound = False
        ' Get the first small file
        If arrFileIndex < totalNumberOfFiles Then
            getNextSmallFile()
            If SmallFileFound Then
                ' Update the progressbar with every file value.
                sbNewList.progressBar.Value = arrFileIndex
                sbNewList.progressBar.Update()
                strSaveMD5hash = strMD5hash
                ReDim arrTrueDuplicates(0 To 0)
                arrTrueDuplicates(0) = strSaveMD5hash & fldDelim & strFileName & fldDelim & strFileSize & _
                    fldDelim & strDirectory & fldDelim & strUpdateDate & _
                    fldDelim & strRecNumber
            End If
        End If
        Do While arrFileIndex < totalNumberOfFiles
            If Not ContinueProcessing Then
                Exit Do
            End If

            Do While arrFileIndex < totalNumberOfFiles And Not DuplicatesFound
                ' Get the next small file
                If Not ContinueProcessing Then
                    Exit Do
                End If
                getNextSmallFile()
                If SmallFileFound Then
                    ' Update the progressbar with every file value.
                    sbNewList.progressBar.Value = arrFileIndex
                    sbNewList.progressBar.Update()

                    ' see if the checksum is the same as the saved one
                    If strMD5hash = strSaveMD5hash Then
                        ' We have a duplicate
                        DuplicatesFound = True
                        ReDim Preserve arrTrueDuplicates(arrTrueDuplicates.Length)
                        arrTrueDuplicates(arrTrueDuplicates.Length - 1) = strSaveMD5hash & fldDelim & strFileName & _
                            fldDelim & strFileSize & fldDelim & strDirectory & fldDelim & strUpdateDate & _
                            fldDelim & strRecNumber
                    Else
                        ' Not the same MD5hash, start a new group
                        strSaveMD5hash = strMD5hash
                        ReDim arrTrueDuplicates(0 To 0)
                        arrTrueDuplicates(0) = strSaveMD5hash & fldDelim & strFileName & fldDelim & strFileSize & _
                            fldDelim & strDirectory & fldDelim & strUpdateDate & _
                            fldDelim & strRecNumber
                    End If
                End If
            Loop
            If DuplicatesFound Then
                ' One possible duplicate has been found, so look for more
                ' Now continue searching for other files with the same hash until either we find a different one
                ' or we have reached the end of the list.
                Do While arrFileIndex < totalNumberOfFiles And DuplicatesFound
                    getNextSmallFile()
                    If SmallFileFound = True Then
                        ' Update the progressbar with every file value.
                        sbNewList.progressBar.Value = arrFileIndex
                        sbNewList.progressBar.Update()

                        If strMD5hash = strSaveMD5hash Then
                            ' If a duplicate, add it
                            ReDim Preserve arrTrueDuplicates(arrTrueDuplicates.Length)
                            arrTrueDuplicates(arrTrueDuplicates.Length - 1) = strSaveMD5hash & fldDelim & strFileName & _
                                fldDelim & strFileSize & fldDelim & strDirectory & fldDelim & strUpdateDate & _
                                fldDelim & strRecNumber
                        Else
                            ' If no longer a duplicate, stop searching
                            DuplicatesFound = False
                        End If
                    End If
                Loop

                ' Here, an array arrTrueDuplicates has been built with the duplicates in this group.
                ' Evaluate the group, then start the next group with the current file.
                EvaluateSmallDuplicates()
                If arrIndex < totalNumberOfFiles Then
                    sbNewList.progressBar.Value = arrFileIndex
                    sbNewList.progressBar.Update()

                    If SmallFileFound Then

                        strSaveMD5hash = strMD5hash
                        ReDim arrTrueDuplicates(0 To 0)
                        arrTrueDuplicates(0) = strSaveMD5hash & fldDelim & strFileName & fldDelim & strFileSize & _
                            fldDelim & strDirectory & fldDelim & strUpdateDate & _
                            fldDelim & strRecNumber
                    End If
                End If
            End If
        Loop

        sbNewList.progressBar.Value = 0
        sbNewList.progressBar.Update()
    End Sub

    ''' <summary>
    ''' Called with one group of two or more big files with equal first-part hashes. A mixed-size
    ''' group is accepted only if every file matches over a common prefix. Accepted entries are
    ''' tagged DL for the biggest, DS for the smaller ones, or S when all sizes are equal.
    ''' </summary>
    Private Sub EvaluateBigDuplicates()

        MoreThanOneFileSize = False
        indexBiggest = 0
        biggestFileSize = 0
        indexSmallest = 0
        smallestFileSize = 0
        currentFileSize = 0
        x = 0
        ' Find the biggest and the smallest file in the group.

        For Each inline In arrTrueDuplicates
            ' Group records are Hash|Name|Size|Dir|Ticks|RecNo, so field 2 is the size. Zero marks
            ' biggest and smallest as not yet set; every file here exceeds lengthToCheck, so no
            ' real size is zero. MoreThanOneFileSize turns True once a size differs from the
            ' largest seen. Example: 300000 then 400000 gives biggest 400000 at index 1 and
            ' smallest 300000.
            nameSplit = inline.Split(fieldDelimiter)  ' Split the duplicate line into fields
            Try
                currentFileSize = System.Int64.Parse(nameSplit(2))
            Catch ex As Exception
                ' do nothing
            End Try

            ' Search for the biggest file in the bin.
            If biggestFileSize = 0 Then
                biggestFileSize = currentFileSize
                indexBiggest = x
            ElseIf currentFileSize > biggestFileSize Then
                biggestFileSize = currentFileSize
                indexBiggest = x
                MoreThanOneFileSize = True
            ElseIf currentFileSize < biggestFileSize Then
                MoreThanOneFileSize = True
            End If
            ' Search for the smallest file in the bin.
            If smallestFileSize = 0 Then
                smallestFileSize = currentFileSize
                indexSmallest = x
            ElseIf currentFileSize < smallestFileSize Then
                smallestFileSize = currentFileSize
                indexSmallest = x
            End If
            x = x + 1
        Next

        ' Now we know this bin holds several files with the same MD5 hash of the first part.
        ' The files are compared up to slightly less than the length of the smallest one.
        smallestFileSize = smallestFileSize - 10000

        ' Hash all files in the array up to that length and check against each other.

        FoundDuplicatesAreOK = True
        strSaveMD5hash = ""

        ' Compare if all files are identical up to the smallest length - 10000.
        If MoreThanOneFileSize Then
            ' Example: smallest 300000 minus 10000 gives 290000, so each file is read into 0 To
            ' 290000, 290001 bytes. The cap is 0 To secondLengthToCheck, 20000001 bytes. Big files
            ' exceed 250000 bytes, so the length stays above 240000.
            If smallestFileSize > secondLengthToCheck Then
                ReDim bytearrayinput(0 To secondLengthToCheck)
            Else
                ReDim bytearrayinput(0 To smallestFileSize)
            End If

            x = 0
            For Each inline In arrTrueDuplicates

                nameSplit = inline.Split(fieldDelimiter)  ' Split the duplicate line into fields

                directoryName = nameSplit(3)
                fullPathName = directoryName & "\" & nameSplit(1)

                fsInput = New FileStream(fullPathName, IO.FileMode.Open, IO.FileAccess.Read)

                If smallestFileSize > secondLengthToCheck Then
                    debugTotalSizeOfAllSpecialMD5hashes = debugTotalSizeOfAllSpecialMD5hashes + secondLengthToCheck
                Else
                    debugTotalSizeOfAllSpecialMD5hashes = debugTotalSizeOfAllSpecialMD5hashes + smallestFileSize
                End If
                fsInput.Read(bytearrayinput, 0, bytearrayinput.Length)

                ' Get the hash sums of the first file into the "save" variable, else compare the new variable with the checksum
                MD5hash = md5.ComputeHash(bytearrayinput)
                ' No w/W/V replacement here, so this compares exact digests. Each file must match
                ' the first file's digest over the same byte range.
                MD5hashString = Convert.ToBase64String(MD5hash)

                If strSaveMD5hash = "" Then
                    ' First record, no need to do anything
                    strSaveMD5hash = MD5hashString
                Else
                    If strSaveMD5hash <> MD5hashString Then
                        FoundDuplicatesAreOK = False
                        x = arrTrueDuplicates.Length
                    End If
                End If

                ' Close and dispose of object
                fsInput.Close()
                fsInput = Nothing
                x = x + 1
            Next
        End If

        ' Still True whenever all sizes are equal, since the second read runs only for mixed
        ' sizes. Equal size plus equal first-part hash is then accepted; bytes past the first
        ' 250001 are never compared.
        If FoundDuplicatesAreOK Then
            ' The compared parts of all files in this group are identical.
            ' If there is more than one file length in this group, the biggest file
            ' is marked "DL" and the smaller ones "DS"; otherwise all are marked "S".
            x = 0
            For Each inline In arrTrueDuplicates

                nameSplit = inline.Split(fieldDelimiter)  ' Split the duplicate line into fields
                If MoreThanOneFileSize Then
                    ' Counts every file of the group, the biggest included.
                    totalNumberOfDuplicatesWithDifferentLength = totalNumberOfDuplicatesWithDifferentLength + 1
                    If x = indexBiggest Then
                        ' Mark the biggest of the duplicates
                        If arrTrueDuplicatesTotal.Length > 0 And NotFirstTime Then
                            ReDim Preserve arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length)
                        End If
                        NotFirstTime = True
                        ' Output record is the group record plus tag and position, e.g.
                        ' Hash|Name|Size|Dir|Ticks|RecNo|DL|1|. The trailing delimiter makes Split
                        ' yield an empty last field. x is the 0-based position in the group.
                        arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length - 1) = inline & fldDelim & "DL" & fldDelim & x.ToString & fldDelim
                    Else
                        If arrTrueDuplicatesTotal.Length > 0 And NotFirstTime Then
                            ReDim Preserve arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length)
                        End If
                        NotFirstTime = True
                        ' All smaller than the biggest one are regarded as duplicates, and no further checks are made
                        arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length - 1) = inline & fldDelim & "DS" & fldDelim & x.ToString & fldDelim
                    End If
                Else
                    ' Counts all files of an equal-size group, so a group of three equal files
                    ' adds 3.
                    totalNumberOfTrueDuplicates = totalNumberOfTrueDuplicates + 1
                    If arrTrueDuplicatesTotal.Length > 0 And NotFirstTime Then
                        ReDim Preserve arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length)
                    End If
                    NotFirstTime = True
                    arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length - 1) = inline & fldDelim & "S" & fldDelim & x.ToString & fldDelim
                End If

                x = x + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Called with one group of two or more small files with equal hashes. These files were hashed
    ''' whole, so no second read is made.
    ''' </summary>
    Private Sub EvaluateSmallDuplicates()
        MoreThanOneFileSize = False
        indexBiggest = 0
        biggestFileSize = 0
        currentFileSize = 0
        x = 0
        ' Find the biggest file in the group and whether the sizes differ.
        For Each inline In arrTrueDuplicates
            nameSplit = inline.Split(fieldDelimiter)  ' Split the duplicate line into fields
            ' CLng throws if field 2 is not numeric, where EvaluateBigDuplicates parses inside a
            ' Try. CountFiles always writes this field from FileInfo.Length.
            currentFileSize = CLng(nameSplit(2))
            If biggestFileSize = 0 Then
                biggestFileSize = currentFileSize
                indexBiggest = x
            ElseIf currentFileSize > biggestFileSize Then
                biggestFileSize = currentFileSize
                indexBiggest = x
                MoreThanOneFileSize = True
            ElseIf currentFileSize < biggestFileSize Then
                MoreThanOneFileSize = True
            End If
            x = x + 1
        Next

        ' Now we know there is one MD5 hash that holds several files.
        ' Add all of them to the true duplicates array.
        x = 0
        For Each inline In arrTrueDuplicates
            nameSplit = inline.Split(fieldDelimiter)  ' Split the duplicate line into fields

            ' Every entry is tagged S whatever the sizes. Differing sizes only keep the group out
            ' of totalNumberOfTrueDuplicates.
            If MoreThanOneFileSize Then
                ' Files of different sizes are not counted as true duplicates
            Else
                totalNumberOfTrueDuplicates = totalNumberOfTrueDuplicates + 1
            End If
            If arrTrueDuplicatesTotal.Length > 0 And NotFirstTime Then
                ReDim Preserve arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length)
            End If
            NotFirstTime = True
            arrTrueDuplicatesTotal(arrTrueDuplicatesTotal.Length - 1) = inline & fldDelim & "S" & fldDelim & x.ToString & fldDelim
            x = x + 1
        Next

    End Sub

    ''' <summary>
    ''' Reads arrFile records laid out as Name|Size|Dir|Ticks|RecNo|Hash and takes the hash from the
    ''' parallel arrMD5. On return arrFileIndex points one past the file found. If none is found,
    ''' BigFileFound is False and arrFileIndex equals totalNumberOfFiles.
    ''' </summary>
    Public Sub getNextBigFile()
        ' Find the next line with a file bigger than a treshold
        BigFileFound = False
        Do While arrFileIndex < totalNumberOfFiles And Not BigFileFound
            ' Find the next line with records
            inline = arrFile(arrFileIndex)

            nameSplit = inline.Split(fieldDelimiter)  ' Split the dup line into fields
            strFileSize = nameSplit(1)
            ' The test is strictly greater. A file of exactly 250000 bytes is small and one of
            ' 250001 is big. getNextSmallFile uses the inverse test, so every file falls into
            ' exactly one of the two passes.
            If CLng(strFileSize) > lengthToCheck Then
                BigFileFound = True
                strMD5hash = arrMD5(arrFileIndex)
                strFileName = nameSplit(0)
                strDirectory = nameSplit(2)
                strUpdateDate = nameSplit(3)
                strRecNumber = nameSplit(4)
            End If
            arrFileIndex = arrFileIndex + 1
        Loop
    End Sub

    ' ===========================================================================
    ' Find the next file not bigger than the treshold
    ' ===========================================================================

    Public Sub getNextSmallFile()
        ' Find the next line with a file not bigger than a treshold
        SmallFileFound = False
        Do While arrFileIndex < totalNumberOfFiles And Not SmallFileFound
            ' Find the next line with records
            inline = arrFile(arrFileIndex)

            nameSplit = inline.Split(fieldDelimiter)  ' Split the dup line into fields
            strFileSize = nameSplit(1)
            If CLng(strFileSize) > lengthToCheck Then
                ' Big files are skipped here
            Else
                SmallFileFound = True
                strMD5hash = arrMD5(arrFileIndex)
                strFileName = nameSplit(0)
                strDirectory = nameSplit(2)
                strUpdateDate = nameSplit(3)
                strRecNumber = nameSplit(4)
            End If
            arrFileIndex = arrFileIndex + 1
        Loop

    End Sub

#End Region

    ''' <summary>
    ''' Panel 0, 470 pixels wide, receives every status message written during a run, and panel 1
    ''' takes the remaining width.
    ''' </summary>
    Private Sub InitializeExtendedStatusBar()
        Dim textPanel As New StatusBarPanel
        Dim progressPanel As New StatusBarPanel

        textPanel.Width = 470
        progressPanel.AutoSize = StatusBarPanelAutoSize.Spring
        sbNewList.Panels.Add(textPanel)
        sbNewList.Panels.Add(progressPanel)
        sbNewList.ShowPanels = True
        sbNewList.setProgressBar = 1
        sbNewList.progressBar.Minimum = 0
        sbNewList.progressBar.Value = 0
        sbNewList.progressBar.TabStop = False
        sbNewList.progressBar.BorderStyle = BorderStyle.None

        Me.Controls.Add(sbNewList)
    End Sub

End Class
