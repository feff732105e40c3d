Imports System.IO
Imports ConnectionChanger
Imports Xunit

'FrmConnection as the tests show it: without Activated, which ends any program not started with a product and a database
Friend Class TestForm
    Inherits FrmConnection
    Public Const TestApp As String = "ConnectionChangerTests"
    Public Const TestData As String = "HKEY_CURRENT_USER\Software\" & TestApp

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Sends the key straight to OnKeyDown and reports whether the form's handler set
    ''' SuppressKeyPress.
    ''' </summary>
    Public Function KeySwallowed(ByVal keyData As Keys) As Boolean
        Dim e As New KeyEventArgs(keyData)
        OnKeyDown(e)
        Return e.SuppressKeyPress
    End Function

    'what Activated keeps of the program's command line
    Public Sub StartedWith(ByVal product As String, ByVal database As String)
        ' These fields are private to FrmConnection and are found by name. If prodName or dbname
        ' is renamed, GetField returns Nothing and this line throws.
        GetType(FrmConnection).GetField("prodName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Me, product)
        GetType(FrmConnection).GetField("dbname", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Me, database)
    End Sub

    'clicks the button and closes the message box that it shows: gives the box's title, or Nothing when none is shown
    Public Function TitleShownBy(ByVal button As Button) As String
        Dim title As String = Nothing
        ' PerformClick does not return while a modal message box is open, but the timer's ticks
        ' still run in that box's message loop. A tick closes the first open form other than this
        ' one and keeps its title. If no box is shown, PerformClick returns first and the timer is
        ' disposed before it ticks, so the result is Nothing.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms
                                        ' Exit For stops the loop right after Close, because
                                        ' closing a form changes Application.OpenForms while it is
                                        ' being enumerated.
                                        If box IsNot Me Then title = box.Text : box.Close() : Exit For
                                    Next
                                End Sub
        closer.Start()
        button.PerformClick()
        closer.Dispose()
        Return title
    End Function

    'shows the form with the servers ("Name=IP") of a RemoteIPList file
    Public Shared Function Listing(ByVal ParamArray servers() As String) As TestForm
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, "<RemoteIPList>" & String.Concat(From server In servers Select "<Server><Name>" & server.Split("="c)(0) & "</Name><IP>" & server.Split("="c)(1) & "</IP></Server>") & "</RemoteIPList>")
        Dim form As New TestForm
        form.Show()
        form.LoadData(1, path)
        Return form
    End Function

    Public Shared Function LogText() As String
        ' A missing log file reads as empty text, so tests can take its length before the first
        ' entry is written.
        Dim path As String = Application.StartupPath & "\ConnectionChanger.log"
        Return If(File.Exists(path), File.ReadAllText(path), "")
    End Function
End Class

Public Class FormTests

    <Fact>
    Public Sub ProgramEndsAtOnceUnlessStartedWithProductAndDatabase()
        Dim exe As String = """" & Path.Combine(Application.StartupPath, "ConnectionChanger.exe") & """"
        ' With no arguments the program must exit within 60 seconds. With a product and a database
        ' it must still be running after 5 seconds, so WaitForExit gives False and Finally kills
        ' it.
        For Each args In {"", " POS POSDB"}
            Dim program As Process = Process.Start("mono", exe & args)
            Try
                Assert.Equal(args = "", program.WaitForExit(If(args = "", 60000, 5000)))
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        Next
    End Sub

    <Fact>
    Public Sub ServerListFillsTheGridSortedDescendingAndLaidOut()
        Using form As New TestForm
            form.Show()
            form.LoadData(1, Application.StartupPath & "\RemoteIPList.xml")
            Dim grid = form.GrdIPList
            ' Rows come in descending order of Name, which puts Offline server before Local
            ' server.
            Assert.Equal({"Offline server", "Local server"}, From row As DataGridViewRow In grid.Rows Select row.Cells("Name").Value)
            Assert.True(grid.ColumnHeadersVisible)
            Assert.False(grid.RowHeadersVisible)
            Assert.True(grid.ReadOnly)
            Assert.Equal(DataGridViewSelectionMode.FullRowSelect, grid.SelectionMode)
            Assert.Equal(DataGridViewAutoSizeColumnsMode.Fill, grid.AutoSizeColumnsMode)
        End Using
    End Sub

    <Fact>
    Public Sub GetIPGivesTheActiveRowOrNothing()
        Using form = TestForm.Listing("Local=127.0.0.1", "Other=127.0.0.2")
            form.GrdIPList.CurrentCell = form.GrdIPList.Rows(1).Cells(0)
            Dim server As Hashtable = form.GetIP()
            Assert.Equal("Local", server("Name"))
            Assert.Equal("127.0.0.1", server("IP"))
            ' With no current cell the active row is Nothing, and GetIP must then give an empty
            ' Hashtable, not Nothing.
            form.GrdIPList.CurrentCell = Nothing
            Assert.Empty(form.GetIP())
        End Using
        Using form As New TestForm
            ' A list file that does not exist must leave the grid empty without throwing.
            form.LoadData(1, Path.Combine(Application.StartupPath, "NoSuchList.xml"))
            Assert.Equal(0, form.GrdIPList.Rows.Count)
            Assert.Empty(form.GetIP())
        End Using
    End Sub

    <Fact>
    Public Sub CancelClosesTheWindowAndSavesNothing()
        InitApplicationPrep(TestForm.TestApp)
        ' An empty section writes straight under TestData, which is the key that the last
        ' assertion reads back.
        setLocalData("unchanged", "ServerPath", "")
        Using form = TestForm.Listing("Local=127.0.0.1")
            form.GrdIPList.CurrentCell = form.GrdIPList.Rows(0).Cells(1)
            form.btnCancel.PerformClick()
            Assert.True(form.IsDisposed)
        End Using
        Assert.Equal("unchanged", Microsoft.Win32.Registry.GetValue(TestForm.TestData, "ServerPath", ""))
    End Sub

    <Fact>
    Public Sub CtrlF4IsSwallowed()
        Using form As New TestForm
            Assert.True(form.KeySwallowed(Keys.Control Or Keys.F4))
            Assert.False(form.KeySwallowed(Keys.F4))
        End Using
    End Sub

    <Fact>
    Public Sub RegistryHelpersReadWhatTheyWriteAndLogAFailure()
        Using form As New TestForm
            form.SetRegistryValue(TestForm.TestData, "Probe", "written")
            Assert.Equal("written", form.GetRegistryValue(TestForm.TestData, "Probe", ""))
            ' NoSuchRoot is not a registry root, so the read fails. It gives an empty string
            ' rather than the given default, and it logs the procedure name.
            Assert.Equal("", form.GetRegistryValue("NoSuchRoot\Key", "Probe", "default"))
            Assert.Contains("Proc: GetRegistryValue", TestForm.LogText())
        End Using
    End Sub
End Class
