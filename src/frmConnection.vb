Imports System.IO
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Shared
Imports Infragistics.Win

''' <summary>
''' Holds the Name and IP pair read from the active grid row by GetIP. Both the Test and Apply paths
''' refill it, so it reflects whichever action ran last.
''' </summary>
Public Class FrmConnection
    Dim hshresult As Hashtable
    ''' <summary>
    ''' Taken from the second command-line argument. getConnection uses it as the database name when
    ''' testing a server.
    ''' </summary>
    Dim dbname As String
    ''' <summary>
    ''' Taken from the first command-line argument and passed to initializeConnectionObject before
    ''' each test.
    ''' </summary>
    Dim prodName As String
    ''' <summary>
    ''' Index of the grid row whose last connection test succeeded, or -1 if none has.
    ''' GrdIPList_AfterRowActivate compares against it to decide whether Apply may be re-enabled.
    ''' </summary>
    Dim testedRowIndex As Integer = -1

#Region "Private Sub FrmConnection_Activated"
    Private Sub FrmConnection_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' A Static local keeps its value between calls, so the setup below runs only on the first
        ' activation and not each time the form regains focus.
        Static flgFirstActivate As Boolean

        If flgFirstActivate = True Then Exit Sub

        Try
            ' The flag is set before any work, so a failure further down is only logged and is
            ' never retried on a later activation.
            flgFirstActivate = True
            InitApplicationPrep("RPOS7")
            Dim args() As String = System.Environment.GetCommandLineArgs()
            ' GetCommandLineArgs puts the executable path at index 0, so exactly two user
            ' arguments are required: the product name and then the database name. Any other count
            ' ends the process at once.
            If args.Length <> 3 Then
                End
            End If
            prodName = args(1)
            dbname = args(2)

            ' Fills the grid from the IP list kept beside the executable; if that file is missing
            ' the grid simply stays empty.
            LoadData(1, Application.StartupPath & "\RemoteIPList.xml")

            ' Apply starts disabled and is enabled only after a successful test.
            BtnApply.Enabled = False
        Catch ex As Exception
            WriteLog("Proc: FrmConnection_Activated" & vbCrLf & ex.Message)
        End Try
    End Sub
#End Region

    Private Sub FrmConnection_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' VB's "=" binds tighter than "And", so this reads as Control held and the key is F4.
        ' Suppressing it stops Ctrl+F4 from reaching the form.
        If e.Control And e.KeyCode = Keys.F4 Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Only TypeIndex 1 does anything: it binds a DataSet read from the XML file to the grid.
    ''' TypeIndex 2 and other values leave the grid unchanged. Errors are passed up to the caller,
    ''' which for the activation path logs them.
    ''' </summary>
    Public Sub LoadData(ByVal TypeIndex As Int16, ByVal Filepath As String)
        Try
            If TypeIndex = 1 Then
                If File.Exists(Filepath) Then
                    Dim dtlocation As New DataSet
                    dtlocation.ReadXml(Filepath)
                    Me.GrdIPList.DataSource = dtlocation

                End If
            ElseIf TypeIndex = 2 Then
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub GrdIPList_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdIPList.AfterRowActivate
        Try

            ' With no active row there is nothing to apply, so the button is turned off.
            If GrdIPList.ActiveRow Is Nothing Then
                BtnApply.Enabled = False
                Exit Sub
            End If
            ' RowIndex keeps the last activated row across calls. The first activation only
            ' records it, so Apply keeps the disabled state set on activation.
            Static RowIndex As Integer = -1
            If RowIndex = -1 Then
                RowIndex = GrdIPList.ActiveRow.Index
            Else
                If RowIndex <> GrdIPList.ActiveRow.Index Then
                    RowIndex = GrdIPList.ActiveRow.Index
                    BtnApply.Enabled = False
                Else
                    BtnApply.Enabled = (RowIndex = testedRowIndex)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub GrdIPList_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles GrdIPList.InitializeLayout
        Try
            'sets the grid Layout to the required properties
            FormatGridLayout(Me.GrdIPList, False, True, True, True, False, False, False, False, False, False)
            'enabling sorting by clicking on the header 
            Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
            ' Every column in the single band starts with a descending sort indicator. Header
            ' clicks then re-sort through the SortSingle action set in FormatGridLayout.
            For Each col In e.Layout.Bands(0).Columns
                col.SortIndicator = SortIndicator.Descending
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Try
            hshresult = GetIP()

            ' GetIP returns an empty table when the grid has no rows or no active row. A non-empty
            ' table always holds both "Name" and "IP".
            If hshresult.Count > 0 Then
                Try
                    Me.Cursor = Cursors.WaitCursor
                    ' The connection object for the product is set up first, and the data source
                    ' override is applied to it afterwards.
                    initializeConnectionObject(prodName)
                    Dim newIP As String = hshresult.Item("IP")
                    If (Not hshresult.Item("IP").ToString.ToUpper.Contains("\GFT")) Then
                        newIP = hshresult.Item("IP").ToString & "\GFT"
                    End If
                    OverrideDatasourceName(newIP)
                    If getConnection(dbname, New SqlClient.SqlConnection, False, "") Then
                        MsgBox("Connection to " & hshresult.Item("Name") & " success.", MsgBoxStyle.Information, "AlreLin")
                        BtnApply.Enabled = True
                        ' Records which row was proven, so that moving away and back only
                        ' re-enables Apply for this row.
                        testedRowIndex = GrdIPList.ActiveRow.Index
                    Else
                        BtnApply.Enabled = False
                        testedRowIndex = -1
                        MsgBox("Connection to " & hshresult.Item("Name") & " failed.")
                    End If
                Catch ex As Exception
                    BtnApply.Enabled = False
                    testedRowIndex = -1
                    WriteLog("Proc: btnTest_Click" & vbCrLf & ex.Message)
                    MsgBox("Connection to " & hshresult.Item("Name") & " failed.")
                Finally
                    ' Runs on success, failure and exception alike, so the wait cursor is always
                    ' restored.
                    Me.Cursor = Cursors.Arrow
                End Try
            Else
                MsgBox("select IP and then click test", MsgBoxStyle.OkOnly, Nothing)
            End If
            ' Focus goes back to the grid so the user can pick another row straight away.
            Me.GrdIPList.Focus()
        Catch ex As Exception
            WriteLog("Proc: btnTest_Click" & vbCrLf & ex.Message)
        End Try
    End Sub

    Public Function GetIP() As Hashtable
        Try
            If Me.GrdIPList.Rows.Count > 0 Then

                If GrdIPList.ActiveRow Is Nothing Then
                    Return New Hashtable
                Else
                    Dim rtnHash As New Hashtable
                    ' The XML list must supply columns named "Name" and "IP". A missing column
                    ' makes the cell lookup throw, which is logged here and rethrown to the
                    ' caller.
                    rtnHash.Add("Name", GrdIPList.ActiveRow.Cells("Name").Value)
                    rtnHash.Add("IP", GrdIPList.ActiveRow.Cells("IP").Value)
                    Return rtnHash
                End If
            Else
                Return New Hashtable
            End If
        Catch ex As Exception
            WriteLog("Proc: GetIP" & vbCrLf & ex.Message)
            Throw ex
        End Try

    End Function

    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        Try
            ' UpdateRegistry reads the active row again rather than reusing the last test result.
            ' The form closes only if saving succeeds; otherwise the error is shown and the form
            ' stays open.
            UpdateRegistry()
            Me.Close()
        Catch ex As Exception
            WriteLog("Proc: BtnApply_Click" & vbCrLf & ex.Message)
            MsgBox("Server path not saved." & vbCrLf & ex.Message)
        End Try
    End Sub

    Public Function GetRegistryValue(ByVal path As String, ByRef KeyName As String, ByRef DefaultValue As String) As Object
        Try
            ' Registry.GetValue returns Nothing when the key path is absent and DefaultValue when
            ' only the value name is missing. An exception such as a malformed root is logged and
            ' turned into an empty string.
            Return Microsoft.Win32.Registry.GetValue(path, KeyName, DefaultValue)

        Catch ex As Exception
            WriteLog("Proc: GetRegistryValue " & vbCrLf & "Message: " & ex.Message)
            Return ""
        End Try
    End Function

    Public Sub SetRegistryValue(ByVal path As String, ByRef KeyName As String, ByRef Keyvalue As String)
        Try
            ' Registry.SetValue creates the key if needed. Failures are logged and swallowed, so
            ' callers get no signal that the write failed.
            Microsoft.Win32.Registry.SetValue(path, KeyName, Keyvalue)
        Catch ex As Exception
            WriteLog("Proc: SetRegistryValue " & vbCrLf & "Message: " & ex.Message)
        End Try
    End Sub

    Public Sub WriteLog(ByVal msg As String, Optional ByVal Formatter As Boolean = False)
        Try
            ' Opens the log in append mode in the application folder on each call, so entries from
            ' every run build up in one file.
            Dim objWriter As New System.IO.StreamWriter(Application.StartupPath & "\ConnectionChanger.log", True)
            ' Formatter True writes the message as given; otherwise it is prefixed with a
            ' timestamp and " :: ".
            If Formatter = True Then
                objWriter.WriteLine(msg)
            Else
                objWriter.WriteLine(Now.ToString("dd/MM/yyy hh:mm:ss tt") & " :: " & msg)
            End If
            objWriter.Close()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub FormatGridLayout(ByVal grd As UltraGrid, ByVal IsFilter As Boolean, Optional ByVal Isheader As Boolean = True, Optional ByVal ScrollBars As Boolean = True, Optional ByVal AdjustColwidth As Boolean = True, Optional ByVal CanbeEdited As Boolean = True, Optional ByVal IsAutoRowNo As Boolean = False, Optional ByVal GroupbyBox As Boolean = False, Optional ByVal CellSelect As Boolean = True, Optional ByVal IsAlternateRowColor As Boolean = True, Optional ByVal ColumnMoving As Boolean = False)
        'resets and defines the grid display properties
        grd.DisplayLayout.Reset()
        grd.UseOsThemes = Infragistics.Win.DefaultableBoolean.False
        ' An empty ContextMenu replaces whatever menu the grid had, so right-clicking the grid
        ' shows an empty menu.
        grd.ContextMenu = New ContextMenu()
        grd.DisplayLayout.ViewStyle = ViewStyle.SingleBand
        grd.DisplayLayout.Appearance.BackColor = System.Drawing.Color.White
        If GroupbyBox = True Then
            grd.DisplayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy
            grd.DisplayLayout.GroupByBox.Style = GroupByBoxStyle.Compact
            grd.DisplayLayout.GroupByBox.Appearance.BackColor = Color.WhiteSmoke
            grd.DisplayLayout.GroupByBox.PromptAppearance.BackColor = Color.Transparent
            grd.DisplayLayout.GroupByBox.PromptAppearance.ForeColor = Color.Black
            grd.DisplayLayout.GroupByBox.PromptAppearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True
            grd.DisplayLayout.GroupByBox.PromptAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
        End If
        With grd.DisplayLayout
            If ColumnMoving = True Then
                .Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand
            Else
                .Override.AllowColMoving = AllowColMoving.NotAllowed
            End If

            .CaptionVisible = Infragistics.Win.DefaultableBoolean.False
            If ScrollBars = True Then
                .Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both
                .ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
                .ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
                .MaxRowScrollRegions = 1
                .MaxColScrollRegions = 1
            Else
                .Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.None
            End If
            If AdjustColwidth = True Then
                .AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
            Else
                .AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
            End If
            .Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.AutoFixed
            If CellSelect = True Then
                .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
            Else
                .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            End If

            'this decides if there will be header in the grid

            If Isheader = True Then
                ' All header settings target band 0 only, matching the SingleBand view style set
                ' above.
                .Bands(0).ColHeadersVisible = True
                .Bands(0).Override.WrapHeaderText = Infragistics.Win.DefaultableBoolean.False
                .Bands(0).ColHeaderLines = 2

                .Bands(0).Override.HeaderAppearance.FontData.SizeInPoints = 9
                .Bands(0).Override.HeaderAppearance.TextHAlign = Infragistics.Win.HAlign.Center
                .Bands(0).Override.HeaderAppearance.BackColor = Color.Navy
                .Bands(0).Override.HeaderAppearance.ForeColor = Color.White
                .Bands(0).Override.HeaderAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                .Bands(0).Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            Else
                .Bands(0).ColHeadersVisible = False
            End If

            If IsFilter = True Then
                'this decides if there will be filtering in the grid
                .Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
                .Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow
                .Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
                .Override.FilterClearButtonAppearance.BackColor = Color.LightSteelBlue
                .Override.FilterClearButtonAppearance.ForeColor = Color.White
            End If
            If IsAutoRowNo = True Then
                ' this set the grid header to have the row Numbers on top left sides just as above the rowselector
                .Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement
                .Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
                .Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.ListIndex
                .Override.RowSelectorHeaderAppearance.BackColor = Color.LightSteelBlue
                .Override.RowSelectorAppearance.BackColor = Color.LightSteelBlue
                .Override.RowSelectorAppearance.ForeColor = Color.White
                .Override.RowSelectorAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Override.RowSelectorAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
            Else
                .Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
            End If
            ' sets tyhe font color and sizes properties
            .Bands(0).Override.RowAppearance.BackColor = Color.White
            .Bands(0).Override.RowAppearance.ForeColor = Color.Black
            .Bands(0).Override.RowAppearance.BorderColor = Color.LightGray

            .Bands(0).Override.CellAppearance.FontData.Name = "Verdana"

            .Bands(0).Override.CellAppearance.FontData.SizeInPoints = 9
            .Bands(0).Override.CellAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
            .Bands(0).Override.FilterCellAppearance.BackColor = Color.White
            .Bands(0).Override.FilterCellAppearance.ForeColor = Color.Brown
            .Override.ActiveRowAppearance.BackColor = Color.Lavender
            .Override.ActiveRowAppearance.ForeColor = Color.Black
            .Override.ActiveCellAppearance.BackColor = Color.White

            .Override.ActiveCellAppearance.ForeColor = Color.Navy
            If IsAlternateRowColor = True Then
                .Override.RowAlternateAppearance.BackColor = Color.WhiteSmoke
            Else
                .Override.RowAlternateAppearance.BackColor = Color.White
            End If

            ' With CanbeEdited True, AllowUpdate is left at the value restored by Reset.
            If CanbeEdited = False Then
                .Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
            End If
        End With


    End Sub

    ''' <summary>
    ''' Shifts each character code up by one password character, cycling through the password, and
    ''' keeps only the low 8 bits. Because (i Mod n)+1 is used, text position 1 pairs with password
    ''' character 2. With password "AB", "A" (65) plus "B" (66) gives Chr(131).
    ''' </summary>
    Public Function fnencrypt(ByRef strtext As String, ByRef strpwd As String) As String
        Dim bytes As Short
        Dim i As Short
        Dim strEncrypt As String

        Try
            strEncrypt = ""
            ' An empty password is replaced by a default. Because strpwd is ByRef, a caller
            ' passing a variable gets the default written back into it.
            If Len(strpwd) = 0 Then
                strpwd = "LAMBENT"
            End If
            If Len(strpwd) Then
                For i = 1 To Len(strtext)
                    bytes = Asc(Mid(strtext, i, 1))
                    bytes = bytes + Asc(Mid(strpwd, ((i Mod Len(strpwd)) + 1), 1))
                    ' "And 255" wraps sums past 255. For example, 200 + 200 = 400 becomes 144.
                    strEncrypt = strEncrypt + Chr(bytes And 255)
                Next i
            Else
                strEncrypt = strtext
            End If
            fnencrypt = strEncrypt

        Catch ex As Exception
            WriteLog("Proc: fnencrypt " & vbCrLf & "Message: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reverses fnencrypt with the same password and the same position pairing. Using a different
    ''' password gives different text with no error.
    ''' </summary>
    Public Function fndecript(ByRef strtext As String, ByRef strpwd As String) As String
        Dim bytes As Short
        Dim i As Short
        Dim strDecrpt As String
        Try
            strDecrpt = ""
            If strpwd = "" Then
                strpwd = "LAMBENT"
            End If
            If Len(strpwd) Then
                For i = 1 To Len(strtext)
                    bytes = Asc(Mid(strtext, i, 1))
                    bytes = bytes - Asc(Mid(strpwd, ((i Mod Len(strpwd)) + 1), 1))
                    ' Negative differences wrap back through "And 255". For example, 144 - 200 =
                    ' -56 becomes 200, which restores the original code from the overflow example
                    ' above.
                    strDecrpt = strDecrpt + Chr(bytes And 255)
                Next i
            Else
                strDecrpt = strtext
            End If
            fndecript = strDecrpt
        Catch ex As Exception
            WriteLog("Proc: fndecript " & vbCrLf & "Message: " & ex.Message)
        End Try

    End Function

    Public Sub UpdateRegistry()
        ' If no row is active, GetIP returns an empty table and Item("IP") is Nothing, so ToString
        ' throws. BtnApply_Click catches that and reports that the path was not saved.
        hshresult = GetIP()
        Dim newIP As String = hshresult.Item("IP").ToString
        If Not newIP.ToUpper.Contains("\GFT") Then
            newIP = newIP & "\GFT"
        End If
        ' The "\GFT"-suffixed address is stored under "ServerPath" through setLocalData, encrypted
        ' by fnencrypt with its default password. Reading it back requires fndecript with the same
        ' default.
        setLocalData(fnencrypt(newIP, ""), "ServerPath", "")
    End Sub

End Class
