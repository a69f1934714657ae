Imports System.Reflection
Imports System.Threading
Imports FindDuplicates

''' <summary>
''' xUnit builds a new instance for each test, so each test gets a fresh temporary folder and a
''' fresh search window. Dispose removes both afterwards.
''' </summary>
Public Class SearchWindowTests
    Implements IDisposable

    Private ReadOnly root As String = NewFolder()
    Private ReadOnly search As New frmNewList

    ' Opens the search window as Duplicates > Search does.
    Public Sub New()
        ' DoEvents handles the messages queued by Show, so the tree is filled and its top node
        ' expanded before a test reads it.
        search.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        search.Dispose()
        Directory.Delete(root, True)
    End Sub

    ' Selects the folder in the tree, expanding the nodes down to it as a user does.
    Private Sub SelectFolder(ByVal folder As String)
        ' The top node's children are the drives; on this system the single drive is named "/".
        ' With "/" itself the loop never runs and the drive node is selected. Single fails if a
        ' folder name is missing or appears twice.
        Dim node As TreeNode = search.trvDirectory.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "/")
        For Each part As String In folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Expanding can show a message box, so it goes through Drive; Assert.Empty checks that
            ' none appeared.
            Assert.Empty(Drive(AddressOf node.Expand))
            node = node.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = part)
        Next
        Assert.Empty(Drive(Sub() search.trvDirectory.SelectedNode = node))
    End Sub

    ' The listed folders as paths, with the search kind: 0 alone, 1 with all below it.
    Private Function Listed() As String()
        ' TrimEnd removes the trailing spaces some tests add to an entry, and backslashes become
        ' "/", so an entry "root      " with image 1 reads "root 1".
        Return search.lvwDirectories.Items.Cast(Of ListViewItem)().Select(
            Function(item) item.Text.TrimEnd().Replace("\"c, "/"c) & " " & item.ImageIndex).ToArray()
    End Function

    ''' <summary>
    ''' The button's message boxes are returned in order, so an empty list means the click was
    ''' accepted.
    ''' </summary>
    Private Function Click(ByVal button As Button) As List(Of String)
        Return Drive(AddressOf button.PerformClick)
    End Function

    <Fact>
    Public Sub OpenListsTheDrivesUnderTheExpandedRoot()
        Dim drives As TreeNodeCollection = search.trvDirectory.Nodes(0).Nodes

        ' Only "/" is checked among the drives; there may be others.
        Assert.Contains("/", drives.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.True(search.trvDirectory.Nodes(0).IsExpanded)
    End Sub

    <Fact>
    Public Sub BrowseListsTheSubfoldersSorted()
        For Each name As String In {"beta", "alpha", "gamma"}
            Directory.CreateDirectory(Path.Combine(root, name))
        Next

        SelectFolder(root)

        Assert.Equal({"alpha", "beta", "gamma"},
                     search.trvDirectory.SelectedNode.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub SelectOneListsTheFolderAloneOnceAndOutsideRecursiveEntries()
        Dim photos As String = Directory.CreateDirectory(Path.Combine(root, "photos")).FullName
        Directory.CreateDirectory(Path.Combine(photos, "2020"))

        SelectFolder(photos)
        Assert.Empty(Click(search.btnSelectOne))
        Assert.Equal({photos & " 0"}, Listed())
        ' A repeated click shows a message box rather than adding a second entry.
        Assert.Equal({"Directory already selected"}, Click(search.btnSelectOne))

        ' The top node is set directly, without Drive, and the window treats it as no folder
        ' chosen.
        search.trvDirectory.SelectedNode = search.trvDirectory.Nodes(0)
        Assert.Equal({"No directory selected"}, Click(search.btnSelectOne))

        search.lvwDirectories.Items.Clear()
        SelectFolder(root)
        ' The result is ignored; the recursive entry only has to exist before the overlap check.
        Click(search.btnSelectRecursive)
        SelectFolder(photos)
        Assert.Equal({"Overlapping directories selected"}, Click(search.btnSelectOne))
        ' A refused click leaves the earlier entry as it was.
        Assert.Equal({root & " 1"}, Listed())

        ' The drive root with all below it holds every folder.
        search.lvwDirectories.Items.Clear()
        SelectFolder("/")
        Click(search.btnSelectRecursive)
        SelectFolder(photos)
        Assert.Equal({"Overlapping directories selected"}, Click(search.btnSelectOne))
    End Sub

    <Fact>
    Public Sub SelectRecursiveListsTheFolderWithAllBelowOnceAndApart()
        Dim photos As String = Directory.CreateDirectory(Path.Combine(root, "photos")).FullName

        SelectFolder(photos)
        Assert.Empty(Click(search.btnSelectRecursive))
        Assert.Equal({photos & " 1"}, Listed())
        Assert.Equal({"Directory already selected"}, Click(search.btnSelectRecursive))

        SelectFolder(root)
        Assert.Equal({"Overlapping directories selected"}, Click(search.btnSelectRecursive))
        SelectFolder("/")
        Assert.Equal({"Overlapping directories selected"}, Click(search.btnSelectRecursive))
        ' Neither refused parent changed the list, so only the first entry remains.
        Assert.Equal({photos & " 1"}, Listed())
    End Sub

    <Fact>
    Public Sub OnlyRecursiveEntriesAboveOrBelowOverlap()
        Dim photos As String = Directory.CreateDirectory(Path.Combine(root, "photos")).FullName
        Dim photos2 As String = Directory.CreateDirectory(Path.Combine(root, "photos2")).FullName
        Dim year As String = Directory.CreateDirectory(Path.Combine(photos, "2020")).FullName
        Dim month As String = Directory.CreateDirectory(Path.Combine(year, "01")).FullName

        ' A folder listed alone blocks neither a folder below it nor one above it.
        SelectFolder(year)
        Click(search.btnSelectOne)
        SelectFolder(month)
        Assert.Empty(Click(search.btnSelectRecursive))
        SelectFolder(photos)
        Assert.Empty(Click(search.btnSelectOne))

        ' A name that only begins like a recursive entry's is no overlap; a folder above one, listed alone, is none.
        SelectFolder(photos2)
        Assert.Empty(Click(search.btnSelectRecursive))
        SelectFolder(root)
        Assert.Empty(Click(search.btnSelectOne))

        ' Entries appear in the order they were clicked, and each keeps the kind of button that
        ' added it.
        Assert.Equal({year & " 0", month & " 1", photos & " 0", photos2 & " 1", root & " 0"}, Listed())
    End Sub

    <Fact>
    Public Sub RemoveOneRemovesTheSelectedEntry()
        ' An empty list and a list with no selected row give different messages.
        Assert.Equal({"No directory to remove"}, Click(search.btnRemoveOne))
        search.lvwDirectories.Items.Add("/tmp", 0)
        search.lvwDirectories.Items.Add("/usr", 1)
        Assert.Equal({"No directory selected"}, Click(search.btnRemoveOne))

        ' Only the first row is selected, so only it is removed and "/usr" with kind 1 stays.
        search.lvwDirectories.Items(0).Selected = True
        Assert.Empty(Click(search.btnRemoveOne))

        Assert.Equal({"/usr 1"}, Listed())
    End Sub

    <Fact>
    Public Sub RemoveAllEmptiesTheList()
        Assert.Equal({"No directories to remove"}, Click(search.btnRemoveAll))
        For Each folder As String In {"/tmp", "/usr", "/var"}
            search.lvwDirectories.Items.Add(folder, 0)
        Next

        Assert.Empty(Click(search.btnRemoveAll))

        Assert.Empty(Listed())
    End Sub

    <Fact>
    Public Sub CreateListHidesTheSearchAndShowsTheGroupsFound()
        WriteFile(Path.Combine(root, "a.txt"), RandomBytes(100, 1))
        WriteFile(Path.Combine(root, "sub", "a.txt"), RandomBytes(100, 1))
        WriteFile(Path.Combine(root, "unique.txt"), RandomBytes(100, 2))
        Dim searchShown As Boolean = True
        Dim rows As String() = Nothing
        Dim windows As Integer = 0
        ' The private worker thread is read through reflection, so Drive waits until the run has
        ' truly ended and not just until the result window has been read.
        Dim run As FieldInfo = GetType(frmNewList).GetField("listThread", BindingFlags.NonPublic Or BindingFlags.Instance)
        search.lvwDirectories.Items.Add(root & "      ", 1)

        ' A second click while the run is active starts no second run.
        Dim messages As List(Of String) = Drive(
            Sub()
                ' Both clicks run before any messages are pumped, so the second one reaches a run
                ' that is already started; windows counts how many result windows appear.
                search.btnCreateList.PerformClick()
                search.btnCreateList.PerformClick()
            End Sub,
            Function(m) rows IsNot Nothing AndAlso Not DirectCast(run.GetValue(search), Thread).IsAlive,
            Sub(form)
                Dim list As frmList = DirectCast(form, frmList)
                windows += 1
                searchShown = search.Visible
                rows = list.lvwListDuplicates.Items.Cast(Of ListViewItem)().Select(Function(r) r.Text).ToArray()
                list.miListClose.PerformClick()
            End Sub)

        Assert.Empty(messages)
        Assert.Equal(1, windows)
        Assert.False(searchShown)
        ' Only the two copies with the same bytes, from seed 1, are listed; unique.txt has no
        ' copy.
        Assert.Equal({"a.txt", "a.txt"}, rows)
        ' The bar is expected to be left Yellow once the run ends.
        Assert.Equal(Color.Yellow, search.sbNewList.progressBar.BarColor1)
    End Sub

    <Fact>
    Public Sub CreateListReportsAFileItCannotOpenAndEndsAsCancelled()
        WriteFile(Path.Combine(root, "sub", "a.txt"), RandomBytes(100, 1))
        search.lvwDirectories.Items.Add(root, 1)
        Dim resultShown As Boolean = False

        ' FileShare.None holds the file open without sharing until the Using ends, after Drive has
        ' returned, so the program cannot read it during the whole run.
        Using locked As New FileStream(Path.Combine(root, "sub", "a.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Dim messages As List(Of String) = Drive(AddressOf search.btnCreateList.PerformClick,
                Function(m) search.sbNewList.Panels(0).Text = "List cancelled",
                Sub(form) resultShown = True)

            ' Assert.Single requires exactly one message box, the failure report, before the
            ' status reads "List cancelled".
            Assert.StartsWith("Can't create list - System Message :", Assert.Single(messages))
        End Using
        Assert.False(resultShown)
    End Sub

    <Fact>
    Public Sub CreateListAsksForAFolderWhenNoneIsListed()
        ' The done condition ends pumping at the first message box, so no answer is needed.
        Assert.Equal({"Select some directory to list"},
                     Drive(AddressOf search.btnCreateList.PerformClick, Function(m) m.Count > 0))
    End Sub

    <Fact>
    Public Sub CancelStopsTheSearchWithoutAResult()
        ' 200 files of 5000 bytes spread over ten folders, for example i = 13 goes to d3/13.bin,
        ' keep the run busy long enough for Cancel to arrive before it finishes.
        For i As Integer = 1 To 200
            WriteFile(Path.Combine(root, "d" & (i Mod 10), i & ".bin"), RandomBytes(5000, i))
        Next
        search.lvwDirectories.Items.Add(root, 1)
        Dim resultShown As Boolean = False

        Dim messages As List(Of String) = Drive(
            Sub()
                search.btnCreateList.PerformClick()
                search.btnCancel.PerformClick()
            End Sub,
            Function(m) search.sbNewList.Panels(0).Text = "List cancelled",
            Sub(form) resultShown = True)

        Assert.Empty(messages)
        Assert.False(resultShown)
        ' No result window was created, so the window's reference to it is still Nothing.
        Assert.Null(search.frmListFrame)
    End Sub

    <Fact>
    Public Sub ExitClosesTheSearchWindow()
        ' The click runs on the test thread and the window is disposed by the time it returns.
        search.btnExit.PerformClick()

        Assert.True(search.IsDisposed)
    End Sub

End Class
