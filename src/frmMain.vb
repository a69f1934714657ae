' The main window starts the application and opens the new-list dialog from either a menu item or
' a button, with FAQ, About and exit commands alongside. Class-wide fields hold the list state:
' file and folder arrays, totals, flags and delimiters. DisplayList passes that state to the
' shared frmList reference and shows it. GetNextWCF reads the list one line at a time into inline
' and clears MoreToReadFromWCF at the end of the stream, so a read loop can test that flag.
Option Explicit On 

#Region "Namespaces"
Imports System.IO
Imports System.ComponentModel
Imports System.Math
Imports System.text
#End Region

Public Class frmMain

    ''' <summary>
    ''' Windows Forms and common dialogs such as OpenFileDialog need a single-threaded apartment on
    ''' the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Visual styles must be enabled before the first form is created and run.
        Application.EnableVisualStyles()
        Application.Run(New frmMain)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        DebuggingIsEnabled = False  'set true via immediate window to debug

        ' The tip appears after half a second and stays for five seconds, and ShowAlways shows it
        ' even while another window is active.
        Dim FindDuplicatesTip As New ToolTip
        FindDuplicatesTip.InitialDelay = 500
        FindDuplicatesTip.AutoPopDelay = 5000
        FindDuplicatesTip.ReshowDelay = 500
        FindDuplicatesTip.ShowAlways = True

        FindDuplicatesTip.SetToolTip(btnMainNew, "Search for duplicates")
        FindDuplicatesTip.SetToolTip(btnMainExit, "Exit program")

    End Sub

#Region "Class-wide Declarations"

    Public nameOfOpenedFile As String
    Public totalNumberOfFiles As Integer
    Public totalNumberOfDirectories As Integer
    Public arrFile() As String   'to hold individual filenames during list operations
    Public arrDirectory() As String  'to hold individual folder pathnames
    Public totalSizeOfFiles As Long
    Public extraTotal As Long   'holds expanded file size for --directory special extension
    Public ChecksumsRequested As Boolean 'set by user in new list dialog
    Public DuplicateCheckRequested As Boolean
    Dim htDirectory As New Hashtable    ' directory hashtable to hold info for directory line
    Dim openListFileDialog As New OpenFileDialog
    Dim myListStream As Stream
    Dim nameSplit() As String = Nothing
    Dim inline As String
    Dim nameSplit2() As String = Nothing
    Dim inline2 As String
    Dim at As Integer
    Dim arrIndex As Integer
    Dim fldDelim As String = "|"
    Dim MoreToReadFromWCF As Boolean
    Dim myListStreamReader As Object
    Dim AllIsWell As Boolean
    Dim WCFerror As String
    Dim JobstepNotDoneWCF As Boolean
    Dim equalsDelimiterString As String = "="
    ''' <summary>
    ''' The delimiter strings become char arrays so they can be passed straight to String.Split.
    ''' </summary>
    Dim equalsDelimiter() As Char = equalsDelimiterString.ToCharArray()
    Dim arrFileIndex As Integer
    Dim arrDirectoryIndex As Integer
    Dim lvwDirItem As ListViewItem
    Dim cString As String
    Dim fieldDelimiterString As String = "|"
    Dim fieldDelimiter() As Char = fieldDelimiterString.ToCharArray()
    Dim lvwDuplicateItem As ListViewItem
    Dim strSaveMD5hash As String
    ''' <summary>
    ''' Shared, so other forms can reach the one list window without holding a frmMain instance.
    ''' </summary>
    Public Shared frmListFrameRef As frmList
    Dim directoryPointer As Integer
    Dim htDirTotalNumberOfFiles As Integer
    Dim htDirTotalSizeOfFiles As Long
    Dim directoryString As String
    Dim arrCounter As Integer
    Public fileCounter As Integer

#End Region

    Private Sub miMainNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miMainNew.Click
        DoNew()
    End Sub

    Private Sub miMainExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miMainExit.Click
        ' Application.Run was given this form, so destroying it ends the message loop and the
        ' program.
        Me.Dispose()
    End Sub

    Private Sub btnMainNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMainNew.Click
        DoNew()
    End Sub

    Private Sub btnMainExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMainExit.Click
        Me.Dispose()
    End Sub

    Private Sub DisplayList()
        ' The arrays are copied in before PrepareForListDisplay so it works on the current data,
        ' and then the title and status text are set.
        frmListFrameRef.GetMainArrays()
        frmListFrameRef.PrepareForListDisplay() 'so that filenames are complete and in correct order;
        frmListFrameRef.Text = openListFileDialog.FileName
        ' For example, 12 files and 3 folders show as "12 files in 3 folders".
        frmListFrameRef.sbList.Panels(0).Text = CStr(totalNumberOfFiles) + " files in " + totalNumberOfDirectories.ToString + " folders"
        frmListFrameRef.sbList.progressBar.Value = 0
        frmListFrameRef.sbList.progressBar.Update()
        frmListFrameRef.Show()
    End Sub

    Private Sub GetNextWCF()

        ' The reader is typed Object, so Peek and ReadLine bind late at runtime. Peek returns -1
        ' at the end of the stream, and inline then keeps its last value.
        If myListStreamReader.Peek >= 0 Then
            inline = CStr(myListStreamReader.ReadLine)
        Else : MoreToReadFromWCF = False
        End If

    End Sub

    Private Sub DoNew()
        Dim frmnewlistdialog As New frmNewList
        ' Show rather than ShowDialog keeps the dialog modeless, so the main window stays usable.
        frmnewlistdialog.Show()
    End Sub

    Private Sub miMainFAQ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miMainFAQ.Click
        Dim frm As New frmFAQ
        Dim destFile As String
        ' The path depends on the current working directory, which is not necessarily the
        ' program's folder.
        destFile = Environment.CurrentDirectory + "/faq/faq.html"
        frm.WebBrowser1.Navigate(destFile)
        frm.Show()
    End Sub

    Private Sub miMainAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miMainAbout.Click
        Dim AboutDialog As New frmAbout
        Try
            AboutDialog.ShowDialog(Me)
        Finally
            ' A form shown with ShowDialog is not disposed on close, so Finally releases it even
            ' if showing fails.
            AboutDialog.Dispose()
        End Try
    End Sub
End Class
