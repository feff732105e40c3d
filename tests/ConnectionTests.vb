Imports System.IO
Imports ConnectionChanger
Imports Xunit

'the SQL Server stand-in, started for the tests of a class: instance GFT on 127.0.0.1, serving the database POSDB
Public Class SqlServerFixture
    Implements IDisposable

    ReadOnly Server As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Application.StartupPath, "SqlServer.exe") & """ GFT POSDB") With {.UseShellExecute = False, .RedirectStandardOutput = True})

    Public Sub New()
        Server.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
    End Sub
End Class

Public Class ConnectionTests
    Implements IClassFixture(Of SqlServerFixture)

    <Fact>
    Public Sub TestConnectionOpensOnlyAServedDatabaseWhereAServerAnswers()
        InitApplicationPrep(TestForm.TestApp)
        For Each attempt In {Tuple.Create("127.0.0.1\GFT", "POSDB", ""), Tuple.Create("127.0.0.1\GFT", "OTHERDB", "Cannot open database ""OTHERDB"""), Tuple.Create("127.0.0.2\GFT", "POSDB", "Proc: getConnection")}
            initializeConnectionObject("POS")
            OverrideDatasourceName(attempt.Item1)
            ' Only the log text written after this offset is checked, so an earlier attempt's
            ' entry cannot satisfy a later one.
            Dim logged As Integer = TestForm.LogText().Length
            Assert.Equal(attempt.Item3 = "", getConnection(attempt.Item2, New SqlClient.SqlConnection, False, ""))
            Assert.Contains(attempt.Item3, TestForm.LogText().Substring(logged))
        Next
    End Sub

    <Fact>
    Public Sub ApplyIsEnabledOnlyForTheRowThatPassedItsTest()
        InitApplicationPrep(TestForm.TestApp)
        Using form = TestForm.Listing("Local=127.0.0.1", "Other=127.0.0.2")
            form.StartedWith("POS", "POSDB")
            Dim grid = form.GrdIPList
            grid.CurrentCell = grid.Rows(1).Cells(0)
            grid.CurrentCell = grid.Rows(1).Cells(1)
            Assert.False(form.BtnApply.Enabled)
            Assert.Equal("AlreLin", form.TitleShownBy(form.btnTest))
            grid.CurrentCell = grid.Rows(1).Cells(0)
            Assert.True(form.BtnApply.Enabled)
            grid.CurrentCell = grid.Rows(0).Cells(0)
            Assert.False(form.BtnApply.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ApplySavesTheActiveServerWithGFTOnceForTheProductsNextConnection()
        InitApplicationPrep(TestForm.TestApp)
        For Each ip In {"127.0.0.1", "127.0.0.1\GFT"}
            ' InitApplicationPrep got TestApp, so setLocalData with no section writes under
            ' TestData, and each pass starts from an empty ServerPath.
            setLocalData("", "ServerPath", "")
            Using form = TestForm.Listing("Local=" & ip)
                form.StartedWith("POS", "POSDB")
                Assert.Equal("AlreLin", form.TitleShownBy(form.btnTest))
                form.BtnApply.PerformClick()
                Assert.True(form.IsDisposed)
                Assert.Equal(form.fnencrypt("127.0.0.1\GFT", ""), form.GetRegistryValue(TestForm.TestData, "ServerPath", ""))
            End Using
            initializeConnectionObject("POS")
            Assert.True(getConnection("POSDB", New SqlClient.SqlConnection, False, ""))
        Next
    End Sub
End Class
