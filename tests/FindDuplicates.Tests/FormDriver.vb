Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives the program's forms from a test: pumps the test thread's messages, and answers the
''' modal forms and message boxes that the program shows, on whichever thread shows them.
''' </summary>
Friend Module FormDriver

    ''' <summary>Pumps this thread's messages until the condition holds; False after 30 s.</summary>
    Function PumpUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
        Do Until condition()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs action, then pumps messages until done holds for the messages seen (at once when
    ''' done is Nothing). Each message box shown meanwhile is closed and its text returned; each
    ''' other modal form goes to answer on its own thread. A form that answer leaves open is
    ''' closed, and "left open: " and its title are returned among the messages.
    ''' </summary>
    Function Drive(ByVal action As Action, Optional ByVal done As Func(Of List(Of String), Boolean) = Nothing,
                   Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim seen As New List(Of Form)
        Dim failure As Exception = Nothing
        Dim handle As Action(Of Form) =
            Sub(form)
                Dim text As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Try
                    If text IsNot Nothing Then
                        SyncLock messages
                            messages.Add(CStr(text.GetValue(form)))
                        End SyncLock
                        form.Close()
                    ElseIf answer IsNot Nothing Then
                        answer(form)
                    End If
                Catch ex As Exception
                    failure = ex
                Finally
                    If form.Visible And form.DialogResult = DialogResult.None Then
                        SyncLock messages
                            messages.Add("left open: " & form.Text)
                        End SyncLock
                        form.Close()
                    End If
                End Try
            End Sub
        Using timer As New System.Windows.Forms.Timer
            timer.Interval = 50
            AddHandler timer.Tick,
                Sub()
                    For Each form As Form In New ArrayList(Application.OpenForms)
                        If form.Modal And form.Visible And Not seen.Contains(form) Then
                            seen.Add(form)
                            ' Posted, so that the timer ticks again while answer pumps messages.
                            form.BeginInvoke(handle, form)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
            Dim finished As Boolean = PumpUntil(Function() done Is Nothing OrElse done(messages))
            timer.Stop()
            If failure IsNot Nothing Then Throw failure
            Assert.True(finished, "The program did not finish in time; messages: " & String.Join(", ", messages))
        End Using
        Return messages
    End Function

    ''' <summary>A new empty folder under the temporary folder.</summary>
    Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "FindDuplicatesTest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Writes the bytes to the file, making its folder.</summary>
    Function WriteFile(ByVal file As String, ByVal bytes As Byte()) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllBytes(file, bytes)
        Return file
    End Function

    ''' <summary>Count bytes that the seed repeats.</summary>
    Function RandomBytes(ByVal count As Integer, ByVal seed As Integer) As Byte()
        Dim bytes(count - 1) As Byte
        Dim random As New Random(seed)
        random.NextBytes(bytes)
        Return bytes
    End Function

End Module
