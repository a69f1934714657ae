Imports FindDuplicates

''' <summary>
''' Each test sets the module's current path to its own folder from NewFolder, so the bare file
''' names passed to save and load resolve inside it, and the folder is deleted at the end.
''' </summary>
Public Class SettingsTests

    ' A form of the kind the module saves: each kind of control, two of them inside a panel.
    Private Shared Function SettingsForm() As Form
        Dim form As New Form
        Dim panel As New Panel
        panel.Name = "pnlOptions"
        form.Controls.Add(New TextBox With {.Name = "txtName", .Text = "Alice"})
        form.Controls.Add(New Label With {.Name = "lblNote", .Text = "note"})
        panel.Controls.Add(New RadioButton With {.Name = "rdoOn", .Checked = True})
        panel.Controls.Add(New CheckBox With {.Name = "chkAll", .Checked = False})
        ' The panel is added after the label, so its two children come last in the saved order
        ' that the first test checks.
        form.Controls.Add(panel)
        Return form
    End Function

    ''' <summary>
    ''' Check boxes and radio buttons give CStr of Checked, so "True" or "False", and every other
    ''' control gives its Text. Find searches nested controls, so it reaches the panel's children,
    ''' and indexing (0) throws if no control has the name.
    ''' </summary>
    Private Shared Function Value(ByVal form As Form, ByVal name As String) As String
        Dim control As Control = form.Controls.Find(name, True)(0)
        If TypeOf control Is RadioButton Then Return CStr(DirectCast(control, RadioButton).Checked)
        If TypeOf control Is CheckBox Then Return CStr(DirectCast(control, CheckBox).Checked)
        Return control.Text
    End Function

    ''' <summary>
    ''' Puts every control in the opposite state from the saved one, so a passing load proves that
    ''' each value was restored rather than left as it was.
    ''' </summary>
    Private Shared Sub ChangeAll(ByVal form As Form)
        form.Controls.Find("txtName", True)(0).Text = "Bob"
        form.Controls.Find("lblNote", True)(0).Text = "other"
        DirectCast(form.Controls.Find("rdoOn", True)(0), RadioButton).Checked = False
        DirectCast(form.Controls.Find("chkAll", True)(0), CheckBox).Checked = True
    End Sub

    <Fact>
    Public Sub SaveWritesNameValuePairsAndLoadSetsThemBack()
        Dim folder As String = NewFolder()
        Using form As Form = SettingsForm()
            Setcurrentpath(folder)
            SaveSettings(form, "settings.txt")

            ' The file alternates a name line and a value line, and checked states are written as
            ' 1 and 0 rather than True and False.
            Assert.Equal({"txtName", "Alice", "lblNote", "note", "rdoOn", "1", "chkAll", "0"},
                         File.ReadAllLines(Path.Combine(folder, "settings.txt")))

            ChangeAll(form)
            LoadSettings(form, "settings.txt")
            Assert.Equal({"Alice", "note", "True", "False"}, {"txtName", "lblNote", "rdoOn", "chkAll"}.Select(Function(n) Value(form, n)))

            ChangeAll(form)
            ' LoadSettingsFromFile must give the same result as LoadSettings for the same file.
            LoadSettingsFromFile(form, "settings.txt")
            Assert.Equal({"Alice", "note", "True", "False"}, {"txtName", "lblNote", "rdoOn", "chkAll"}.Select(Function(n) Value(form, n)))

            ' Line breaks in a value keep the pairs after it in place.
            Dim box As TextBox = DirectCast(form.Controls.Find("txtName", True)(0), TextBox)
            box.Multiline = True
            box.Text = "Alice" & vbCrLf & "Smith" & vbLf
            ' The value is read back after setting it, so the expected text is whatever the box
            ' actually stores.
            Dim text As String = box.Text
            SaveSettings(form, "settings.txt")
            ChangeAll(form)
            LoadSettings(form, "settings.txt")
            Assert.Equal({text, "note", "True", "False"}, {"txtName", "lblNote", "rdoOn", "chkAll"}.Select(Function(n) Value(form, n)))
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub LoadChecksOnALeadingOneKeepsEmptyValuesAndSkipsUnknownNames()
        Dim folder As String = NewFolder()
        ' The values cover edge cases: an empty value for txtName, a name with no matching
        ' control, and "10" and "01" as check states.
        File.WriteAllLines(Path.Combine(folder, "settings.txt"), {"txtName", "", "lblGone", "x", "rdoOn", "10", "chkAll", "01"})
        Using form As Form = SettingsForm()
            ' The start states are the opposite of what the file's leading digits give, so "10"
            ' must check rdoOn and "01" must uncheck chkAll.
            DirectCast(form.Controls.Find("chkAll", True)(0), CheckBox).Checked = True
            DirectCast(form.Controls.Find("rdoOn", True)(0), RadioButton).Checked = False
            Setcurrentpath(folder)

            LoadSettings(form, "settings.txt")

            ' txtName keeps Alice because the empty value leaves its text unchanged, and lblGone
            ' is skipped without an error.
            Assert.Equal({"Alice", "note", "True", "False"}, {"txtName", "lblNote", "rdoOn", "chkAll"}.Select(Function(n) Value(form, n)))
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub LoadReportsAMissingFileAndAPairCutShort()
        Dim folder As String = NewFolder()
        ' One full pair, then a name with no value line after it.
        File.WriteAllLines(Path.Combine(folder, "odd.txt"), {"txtName", "Carol", "lblNote"})
        Using form As Form = SettingsForm()
            Setcurrentpath(folder)

            ' The message names the file as it was passed, not the combined path.
            Assert.Equal("File - missing.txt cannot be opened for reading!",
                         Assert.Throws(Of Exception)(Sub() LoadSettings(form, "missing.txt")).Message)
            Assert.Equal("Error - Cannot read another line from file ",
                         Assert.Throws(Of Exception)(Sub() LoadSettings(form, "odd.txt")).Message)
            ' Pairs before the short one are applied as they are read, so txtName already holds
            ' Carol when the exception is raised.
            Assert.Equal("Carol", Value(form, "txtName"))
        End Using
        Directory.Delete(folder, True)
    End Sub

End Class
