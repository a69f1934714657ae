Imports System.Threading
Imports FindDuplicates

''' <summary>
''' Each test either starts the whole program on its own thread through Sub Main or builds a main
''' window on the test thread and clicks its menus there.
''' </summary>
Public Class MainWindowTests

    ' Starts the program through its own Sub Main, on a thread of its own, as the user starts it.
    Private Shared Function StartProgram(ByRef program As Thread) As frmMain
        ' Sub Main runs its message loop on this new STA thread, so the main window and its handle
        ' belong to that thread rather than to the test thread.
        program = New Thread(AddressOf frmMain.Main)
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        Dim main As frmMain = Nothing
        Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
        Do While main Is Nothing And DateTime.Now < deadline
            Thread.Sleep(50)
            ' The open forms are copied before they are searched because the program thread may
            ' open forms while this runs; polling every 50 ms stops after 30 s.
            main = New ArrayList(Application.OpenForms).OfType(Of frmMain)().FirstOrDefault(Function(form) form.Visible)
        Loop
        Assert.NotNull(main)
        Return main
    End Function

    ''' <summary>
    ''' Menu captions in their order, with "-" standing for a separator item.
    ''' </summary>
    Private Shared Function Texts(ByVal items As Menu.MenuItemCollection) As String()
        Return items.Cast(Of MenuItem)().Select(Function(item) item.Text).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsMenusAndButtons()
        Dim program As Thread = Nothing
        Dim main As frmMain = StartProgram(program)

        Assert.Equal({"Duplicates", "Help"}, Texts(main.Menu.MenuItems))
        Assert.Equal({"Search", "-", "Exit"}, Texts(main.Menu.MenuItems(0).MenuItems))
        Assert.Equal({"FAQ", "AboutFindDuplicates"}, Texts(main.Menu.MenuItems(1).MenuItems))
        Assert.NotNull(main.btnMainNew.Image)
        Assert.NotNull(main.btnMainExit.Image)

        ' The click must run on the program thread that owns the window, so it is passed through
        ' Invoke; Join then waits up to 30 s for Sub Main to return.
        main.Invoke(New MethodInvoker(AddressOf main.btnMainExit.PerformClick))
        Assert.True(program.Join(30000))
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim program As Thread = Nothing
        Dim main As frmMain = StartProgram(program)

        main.Invoke(New MethodInvoker(AddressOf main.miMainExit.PerformClick))

        Assert.True(program.Join(30000))
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub FaqShowsTheShippedPageAndItsExitClosesIt()
        ' Without Sub Main the window lives on the test thread, so the clicks below run there and
        ' return once their handlers finish.
        Using main As New frmMain
            main.Show()
            main.miMainFAQ.PerformClick()
            Dim faq As frmFAQ = New ArrayList(Application.OpenForms).OfType(Of frmFAQ)().Single()
            ' The page the menu points the browser at; Mono has no engine to show it here.
            Dim page As String = Environment.CurrentDirectory & "/faq/faq.html"

            Assert.True(faq.Visible)
            Assert.Contains("FAQ", File.ReadAllText(page))
            Assert.True(faq.WebBrowser1.Visible)

            faq.btnExit.PerformClick()
            Assert.True(faq.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersionModallyAndCloses()
        Using main As New frmMain
            main.Show()
            Dim about As frmAbout = Nothing
            Dim text As String = Nothing

            ' About is shown modally, so the click only returns after answer presses OK; an empty
            ' message list means no message box appeared and no form was left open.
            Dim messages As List(Of String) = Drive(AddressOf main.miMainAbout.PerformClick,
                answer:=Sub(form)
                            about = DirectCast(form, frmAbout)
                            text = about.lblVersion.Text
                            about.btnOK.PerformClick()
                        End Sub)

            Assert.Empty(messages)
            Assert.Equal("FindDuplicates version 1.0.0.0", text)
            Assert.True(about.IsDisposed)
        End Using
    End Sub

End Class
