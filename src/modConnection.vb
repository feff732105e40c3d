'the application's local data (kept in the registry) and the product's SQL Server connection that it describes
Module modConnection
    Dim LocalDataPath As String
    Dim ConnectionSettings As SqlClient.SqlConnectionStringBuilder

    Public Sub InitApplicationPrep(ByVal AppName As String)
        LocalDataPath = "HKEY_CURRENT_USER\Software\" & AppName
    End Sub

    Public Sub initializeConnectionObject(ByVal ProductName As String)
        ConnectionSettings = New SqlClient.SqlConnectionStringBuilder
        ConnectionSettings.ApplicationName = ProductName
        ConnectionSettings.DataSource = FrmConnection.fndecript(FrmConnection.GetRegistryValue(LocalDataPath, "ServerPath", "") & "", "")
        ConnectionSettings.UserID = FrmConnection.GetRegistryValue(LocalDataPath, "UserID", "") & ""
        ConnectionSettings.Password = FrmConnection.GetRegistryValue(LocalDataPath, "Password", "") & ""
    End Sub

    Public Sub OverrideDatasourceName(ByVal DataSourceName As String)
        ConnectionSettings.DataSource = DataSourceName
    End Sub

    'opens conn on the connection settings with the given database; it is closed again unless KeepOpen
    Public Function getConnection(ByVal DatabaseName As String, ByVal conn As SqlClient.SqlConnection, ByVal KeepOpen As Boolean, ByRef ErrorMessage As String) As Boolean
        Try
            ConnectionSettings.InitialCatalog = DatabaseName
            conn.ConnectionString = ConnectionSettings.ConnectionString
            conn.Open()
            If Not KeepOpen Then conn.Close()
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            FrmConnection.WriteLog("Proc: getConnection" & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    'saves Value as KeyName in the local data, or in its Section when one is named
    Public Sub setLocalData(ByVal Value As String, ByVal KeyName As String, ByVal Section As String)
        FrmConnection.SetRegistryValue(LocalDataPath & If(Section = "", "", "\" & Section), KeyName, Value)
    End Sub
End Module
