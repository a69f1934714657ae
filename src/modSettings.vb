''' <summary>
''' Saves and restores the state of a WinForms control tree as a plain text file of name and value
''' line pairs. SaveSettings walks every nested control and writes each supported one's name, then
''' its text or a "1"/"0" checked flag. LoadSettings first indexes all nested controls by name in
''' flOptions, then reads the pairs back and applies each value to the matching control. The open
''' file number is kept in the module-level FileNo, so only one file can be in use at a time, and
''' FOpen must succeed before the read and write routines run. File names are resolved against
''' currentPath, which Setcurrentpath sets.
''' </summary>
Module modSettings
    ''' <summary>
    ''' Number of the file currently open; FOpen returns -1 instead when it cannot open the file.
    ''' </summary>
    Dim FileNo As Integer = -1
    Public DebuggingIsEnabled As Boolean
    Public flOptions As Hashtable
    Public currentPath As String
    ''' <summary>
    ''' Maps the name of every descendant control to that control, recursively. Only the outer call
    ''' (isInit True) clears the table; the nested calls add into it. Hashtable.Add throws on a
    ''' duplicate key, so two controls with the same name anywhere in the tree stop the build.
    ''' </summary>
    Public Sub BuildHashTable(ByVal myControl As Control, Optional ByVal isInit As Boolean = True)
        If isInit Then
            If flOptions Is Nothing Then
                flOptions = New Hashtable(myControl.Controls.Count)
            End If
            flOptions.Clear()
        End If
        If myControl Is Nothing Then
            Exit Sub
        End If
        If myControl.Controls Is Nothing Then Exit Sub
        If myControl.Controls.Count <= 0 Then Exit Sub
        For nIdx As Integer = 0 To myControl.Controls.Count - 1
            flOptions.Add(myControl.Controls.Item(nIdx).Name, myControl.Controls.Item(nIdx))
            BuildHashTable(myControl.Controls.Item(nIdx), False)
        Next
    End Sub
    ''' <summary>
    ''' Matches the exact runtime type name, so subclasses of these controls are ignored. An empty
    ''' value leaves the control unchanged. Text and Checked are set through late binding, and any
    ''' error is swallowed.
    ''' </summary>
    Public Sub SetProperty(ByVal myObject As Object, ByVal Prop As String)
        If myObject Is Nothing Then
            Exit Sub
        End If
        Try
            Select Case Prop
                Case ""
                Case Else
                    Select Case myObject.GetType.ToString
                        Case "System.Windows.Forms.TextBox"
                            myObject.Text = Prop
                        Case "System.Windows.Forms.Label"
                            myObject.Text = Prop
                        Case "System.Windows.Forms.RadioButton"
                            ' Only the first character counts: "1" and "10" check the control,
                            ' while "0" unchecks it.
                            If Mid(Prop, 1, 1) = "1" Then
                                myObject.checked = True
                            Else
                                myObject.checked = False
                            End If
                        Case "System.Windows.Forms.CheckBox"
                            If Mid(Prop, 1, 1) = "1" Then
                                myObject.checked = True
                            Else
                                myObject.checked = False
                            End If
                    End Select
            End Select
        Catch exx As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads lines in pairs, name first and then value, until end of file. A name missing from
    ''' flOptions gives Nothing, which SetProperty skips. On a read error the file is closed and
    ''' only the message is rethrown.
    ''' </summary>
    Public Sub LoadControls(ByVal myControl As Control)
        Dim controlName As String
        Dim controlValue As String
        Dim obj As Control
        While Not EOF(FileNo)
            Try
                controlName = LInput(FileNo, "Error - Cannot read another line from file ")
                obj = flOptions(controlName)
                ' Reverses the encoding in RSet: a form feed becomes CR and a vertical tab becomes
                ' LF.
                controlValue = LInput(FileNo, "Error - Cannot read another line from file ").Replace(vbFormFeed, vbCr).Replace(vbVerticalTab, vbLf)
                SetProperty(obj, controlValue)
            Catch ex As Exception
                FClose(FileNo)
                Throw New Exception(ex.Message)
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Writes pairs depth-first, each parent before its children. Unsupported control types write
    ''' nothing, but their children are still visited. An error on one control is swallowed so the
    ''' rest still save.
    ''' </summary>
    Public Sub SaveControls(ByVal myControl As Windows.Forms.Control)
        Dim obj As Object
        Dim i As Integer
        Dim sType As String
        If myControl Is Nothing Then
            Exit Sub
        End If
        If myControl.Controls Is Nothing Then
            Exit Sub
        End If
        If myControl.Controls.Count <= 0 Then
            Exit Sub
        End If
        For i = 0 To myControl.Controls.Count - 1
            obj = myControl.Controls.Item(i)
            Try
                sType = obj.GetType.ToString
                Select Case sType
                    Case "System.Windows.Forms.TextBox"
                        RSet(obj.name, obj.text)
                    Case "System.Windows.Forms.Label"
                        RSet(obj.name, obj.text)
                    Case "System.Windows.Forms.RadioButton"
                        If obj.checked Then
                            RSet(obj.name, "1")
                        Else
                            RSet(obj.name, "0")
                        End If
                    Case "System.Windows.Forms.CheckBox"
                        If obj.checked Then
                            RSet(obj.name, "1")
                        Else
                            RSet(obj.name, "0")
                        End If
                End Select
            Catch exx As Exception
            End Try
            SaveControls(myControl.Controls.Item(i))
        Next
    End Sub
    Public Sub SaveSettings(ByVal Cntl As Control, ByVal File As String)
        FileNo = FOpen(File, OpenMode.Output)
        If FileNo = -1 Then
            Throw New Exception("File - " & File & " cannot be opened for writing!")
        End If
        Try
            ' A duplicate control name throws here, after the file has been opened for Output; the
            ' Finally block still closes it.
            modSettings.BuildHashTable(Cntl)
            modSettings.SaveControls(Cntl)
        Finally
            FClose(FileNo)
        End Try
    End Sub
    Public Sub Setcurrentpath(ByVal cPath As String)
        currentPath = cPath
    End Sub
    Public Sub LoadSettings(ByVal Cntl As Control, ByVal File As String)
        FileNo = FOpen(File, OpenMode.Input)
        If FileNo = -1 Then
            Throw New Exception("File - " & File & " cannot be opened for reading!")
        End If
        Try
            ' Must come before LoadControls, which looks up each name in this table.
            modSettings.BuildHashTable(Cntl)
            modSettings.LoadControls(Cntl)
        Finally
            FClose(FileNo)
        End Try
    End Sub
    ''' <summary>
    ''' Does not rebuild flOptions, so it depends on a table filled by an earlier BuildHashTable
    ''' call.
    ''' </summary>
    Public Sub LoadSettingsFromFile(ByVal Cntl As Control, ByVal File As String)
        FileNo = FOpen(File, OpenMode.Input)
        If FileNo = -1 Then
            Throw New Exception("File - " & File & " cannot be opened for reading!")
        End If
        modSettings.LoadControls(Cntl)
        FClose(FileNo)
    End Sub
    Private Sub RSet(ByVal Key As String, ByVal Value As String)
        Print(FileNo, Key & vbCrLf)
        ' A line break in a value is written as a form feed (CR) or vertical tab (LF), so that
        ' every value stays on one line; LoadControls turns them back.
        Print(FileNo, Value.Replace(vbCr, vbFormFeed).Replace(vbLf, vbVerticalTab) & vbCrLf)
    End Sub
    ''' <summary>
    ''' Takes the next free file number and joins currentPath and File with a backslash, so "dir"
    ''' and "x.cfg" give "dir\x.cfg". If the open fails, it closes that number and returns -1.
    ''' </summary>
    Public Function FOpen(ByVal File As String, Optional ByVal Mode As OpenMode = OpenMode.Input) As Integer
        Dim FileNum As Integer
        Dim FileName As String
        FileNum = FreeFile()
        FileName = currentPath & "\" & File
        Try
            FileOpen(FileNum, FileName, Mode)
        Catch ex As Exception
            Try
                FileClose(FileNum)
            Catch exx As Exception
            End Try
            FileNum = -1
        End Try
        Return FileNum
    End Function
    ''' <summary>
    ''' Returns 0 on success, or -1 if the close throws.
    ''' </summary>
    Public Function FClose(ByVal FILE As Integer) As Integer
        Try
            FileClose(FILE)
        Catch ex As Exception
            Return -1
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Any read failure, including reading past the end of file, becomes an exception that carries
    ''' the given message.
    ''' </summary>
    Public Function LInput(ByVal FILE As Integer, Optional ByVal STR As String = "Error - Cannot read another line from file ") As String
        Try
            Return LineInput(FILE)
        Catch ex As Exception
            Throw New Exception(STR)
        End Try
    End Function
End Module
