Imports System.Reflection
Imports FindDuplicates

Public Class ResultWindowTests
    Implements IDisposable

    Private ReadOnly root As String = NewFolder()
    Private ReadOnly destination As String = NewFolder()

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(root, True)
        Directory.Delete(destination, True)
    End Sub

    ' Three groups: a big file and a smaller one with the same start (DL, DS), two equal big
    ' files, and three equal small ones (S); and a file with no copy.
    Private Sub WriteDuplicates()
        Dim big As Byte() = RandomBytes(400000, 1)
        WriteFile(Path.Combine(root, "bigA.bin"), big)
        WriteFile(Path.Combine(root, "sub", "bigB.bin"), big.Take(300000).ToArray())
        WriteFile(Path.Combine(root, "big1.bin"), RandomBytes(300000, 2))
        WriteFile(Path.Combine(root, "sub", "big1copy.bin"), RandomBytes(300000, 2))
        For Each folder As String In {"", "sub", "other"}
            WriteFile(Path.Combine(root, folder, "a.txt"), RandomBytes(100, 3))
        Next
        WriteFile(Path.Combine(root, "unique.txt"), RandomBytes(100, 4))
    End Sub

    ' Lists the root with all below it in a search window and presses Create list; answer reads
    ' the result window, which Search > Close then closes. Other dialogs go to dialog.
    Private Function Search(ByVal answer As Action(Of frmList), Optional ByVal dialog As Action(Of Form) = Nothing) As List(Of String)
        Dim closed As Boolean = False
        Using window As New frmNewList
            window.Show()
            window.lvwDirectories.Items.Add(root & "      ", 1)
            Return Drive(AddressOf window.btnCreateList.PerformClick, Function(m) closed,
                Sub(form)
                    If TypeOf form Is frmList Then
                        answer(DirectCast(form, frmList))
                        DirectCast(form, frmList).miListClose.PerformClick()
                        closed = True
                    Else
                        dialog(form)
                    End If
                End Sub)
        End Using
    End Function

    ' Each row as name, kind and colour; an empty row between groups.
    Private Shared Function Rows(ByVal list As frmList) As String()
        Return list.lvwListDuplicates.Items.Cast(Of ListViewItem)().Select(
            Function(row) If(row.Text = "", "", row.Text & " " & row.SubItems(4).Text & " " & row.BackColor.Name)).ToArray()
    End Function

    ' Each group of rows as kind and tick, in the order shown; the biggest of a mixed-size group
    ' and its smaller ones in any order.
    Private Shared Function TickMarks(ByVal list As frmList) As String()
        Return Groups(list.lvwListDuplicates.Items.Cast(Of ListViewItem)().Select(
            Function(row) If(row.Text = "", "", row.SubItems(4).Text & If(row.Checked, "x", "-"))).ToArray(),
            Function(group) Not group.Contains("DL"))
    End Function

    ' The groups, as the order of groups follows their hashes; the rows of each sorted unless
    ' inOrder holds for it.
    Private Shared Function Groups(ByVal rows As String(), Optional ByVal inOrder As Func(Of String, Boolean) = Nothing) As String()
        Return String.Join("|", rows).Split({"||"}, StringSplitOptions.None).Select(
            Function(group) If(inOrder IsNot Nothing AndAlso inOrder(group), group,
                               String.Join("|", group.Split("|"c).OrderBy(Function(row) row)))).OrderBy(Function(group) group).ToArray()
    End Function

    <Fact>
    Public Sub DuplicatesTabShowsEachGroupInItsColours()
        WriteDuplicates()
        Dim shown As String() = Nothing

        Assert.Empty(Search(Sub(list) shown = Rows(list)))

        Assert.Equal(9, shown.Length)
        Assert.Equal({"a.txt S LightSkyBlue|a.txt S LightSkyBlue|a.txt S LightSkyBlue",
                      "big1.bin S LightSkyBlue|big1copy.bin S LightSkyBlue",
                      "bigA.bin DL Yellow|bigB.bin DS LightGoldenrodYellow"}, Groups(shown))
    End Sub

    <Fact>
    Public Sub DuplicatesTabIsHiddenWhenThereAreNone()
        WriteFile(Path.Combine(root, "unique.txt"), RandomBytes(100, 4))
        Dim pages As String() = Nothing

        Assert.Empty(Search(Sub(list) pages = list.tabs.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray()))

        Assert.Equal({"Search info"}, pages)
    End Sub

    <Fact>
    Public Sub SearchInfoTabShowsTheTotalsAndTheStatusBarTheCounts()
        WriteDuplicates()
        Dim info As String() = Nothing
        Dim pages As String() = Nothing

        Assert.Empty(Search(
            Sub(list)
                info = {list.tbxFileTotal.Text, list.tbxSizeTotal.Text, list.tbxDirectoriesTotal.Text,
                        list.tbxExactDuplicates.Text, list.tbxDifferentLengths.Text, list.sbList.Panels(0).Text}
                pages = list.tabs.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray()
            End Sub))

        Assert.Equal({"8", Format(1300400, "###,###,###,###,##0"), "3", "5", "2", "8 files in 3 folders"}, info)
        Assert.Equal({"Duplicates", "Search info"}, pages)
    End Sub

    <Fact>
    Public Sub DebuggingTabShowsOnlyWhenDebuggingIsEnabled()
        WriteFile(Path.Combine(root, "unique.txt"), RandomBytes(100, 4))
        Dim pages As String() = Nothing
        DebuggingIsEnabled = True
        Try
            Search(Sub(list) pages = list.tabs.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray())
        Finally
            DebuggingIsEnabled = False
        End Try

        Assert.Equal({"Search info", "Debugging"}, pages)
    End Sub

    <Fact>
    Public Sub CheckDuplicatesTicksTheSmallerAndAllButTheFirstOfEqualCopies()
        WriteDuplicates()
        Dim ticks As String() = Nothing

        Assert.Empty(Search(
            Sub(list)
                list.cmiDuplicates.PerformClick()
                ticks = TickMarks(list)
            End Sub))

        Assert.Equal({"DL-|DSx", "S-|Sx", "S-|Sx|Sx"}, ticks)
    End Sub

    <Fact>
    Public Sub ClearAllUnticksEveryRow()
        WriteDuplicates()
        Dim ticks As String() = Nothing

        Assert.Empty(Search(
            Sub(list)
                list.cmiDuplicates.PerformClick()
                list.cmiClearAllCheckboxes.PerformClick()
                ticks = TickMarks(list)
            End Sub))

        Assert.Equal({"DL-|DS-", "S-|S-", "S-|S-|S-"}, ticks)
    End Sub

    <Fact>
    Public Sub MoveFilesMovesTheTickedFilesRenamingTakenNames()
        WriteDuplicates()
        WriteFile(Path.Combine(destination, "a.txt"), RandomBytes(10, 9))
        Dim status As String = Nothing

        Dim messages As List(Of String) = Search(
            Sub(list)
                list.cmiDuplicates.PerformClick()
                ' The move runs on the UI thread, so it is done when the click returns.
                list.cmiMoveFile.PerformClick()
                status = list.sbList.Panels(0).Text
            End Sub,
            Sub(dialog)
                ' The folder dialog: expand its first nodes as a user does, then pick the folder.
                Dim folders As FolderBrowserDialog = DirectCast(dialog.GetType().GetField("owner",
                    BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), FolderBrowserDialog)
                Dim tree As TreeView = DirectCast(folders.GetType().GetField("folderBrowserTreeView",
                    BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(folders), TreeView)
                tree.Nodes(0).Expand()
                tree.Nodes(0).Nodes(0).Expand()
                folders.SelectedPath = destination
                dialog.DialogResult = DialogResult.OK
            End Sub)

        Assert.Empty(messages)
        Assert.Equal("4 files moved to " & destination, status)
        Dim moved As String() = Directory.GetFiles(destination).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
        Assert.Equal({"a-WCF001.txt", "a-WCF002.txt", "a.txt", "big1"}, moved.Take(4).Select(Function(f) If(f.StartsWith("big1"), "big1", f)))
        Assert.Equal({"bigB.bin"}, moved.Skip(4))
        Assert.Equal(4, Directory.GetFiles(root, "*", SearchOption.AllDirectories).Length)
    End Sub

    <Fact>
    Public Sub CloseClosesTheResultWindow()
        WriteDuplicates()
        Dim list As frmList = Nothing

        Assert.Empty(Search(Sub(shown) list = shown))

        Assert.False(list.Visible)
    End Sub

    <Fact>
    Public Sub BigFilesAreComparedByTheirStartAndMixedSizesAgainOverTheSmallerLength()
        ' Up to 250000 bytes a file is hashed whole: a last byte that differs keeps two apart.
        Dim small As Byte() = RandomBytes(250000, 5)
        WriteFile(Path.Combine(root, "small1.bin"), small)
        small(249999) = CByte(small(249999) Xor 1)
        WriteFile(Path.Combine(root, "small2.bin"), small)
        ' Past that only the start is hashed: equal sizes and starts make copies.
        Dim big As Byte() = RandomBytes(250002, 6)
        WriteFile(Path.Combine(root, "big1.bin"), big)
        big(250001) = CByte(big(250001) Xor 1)
        WriteFile(Path.Combine(root, "big2.bin"), big)
        ' Different sizes with the same start are read again, and a later difference parts them.
        Dim mixed As Byte() = RandomBytes(400000, 7)
        WriteFile(Path.Combine(root, "mixed1.bin"), mixed)
        mixed(260000) = CByte(mixed(260000) Xor 1)
        WriteFile(Path.Combine(root, "mixed2.bin"), mixed.Take(300000).ToArray())
        Dim shown As String() = Nothing

        Assert.Empty(Search(Sub(list) shown = Rows(list)))

        Assert.Equal({"big1.bin S LightSkyBlue", "big2.bin S LightSkyBlue"}, shown)
    End Sub

End Class
