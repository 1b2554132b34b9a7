Imports GBasic

Namespace GACDTA

    ''' <summary>
    ''' The sales channel this installation sells for (table Config, one row): its name, the user
    ''' and password of the remote services, their addresses, the encoding mode of the data
    ''' carriers, the point of sale and the working client.
    ''' </summary>
    Public Class GCConfig
        Public ShortName As String = ""
        Public UserName As String = ""
        Public Password As String = ""
        Public InventoryServiceURL As String = ""
        Public PermissionServiceURL As String = ""
        Public SalesServiceURL As String = ""
        Public ContactServiceURL As String = ""
        Public EncodingMode As GSDControl.GAccessControl.EncodingModeEnum
        Public PointOfSaleName As String = ""
        Public WorkingClient As String = ""

        Private Const Columns As String = "ShortName, UserName, Password, InventoryServiceURL, PermissionServiceURL, SalesServiceURL, ContactServiceURL, EncodingMode, PointOfSaleName, WorkingClient"

        ''' <summary>Reads the configuration; False when there is none.</summary>
        Public Function Find() As Boolean
            Dim rs As GMDBResultSet = Nothing
            If Not GGACDTA.Query("SELECT " & Columns & " FROM Config", rs) OrElse rs.EOF Then Return False
            ShortName = GGACDTA.Col(rs, "ShortName")
            UserName = GGACDTA.Col(rs, "UserName")
            Password = GGACDTA.Col(rs, "Password")
            InventoryServiceURL = GGACDTA.Col(rs, "InventoryServiceURL")
            PermissionServiceURL = GGACDTA.Col(rs, "PermissionServiceURL")
            SalesServiceURL = GGACDTA.Col(rs, "SalesServiceURL")
            ContactServiceURL = GGACDTA.Col(rs, "ContactServiceURL")
            EncodingMode = CType(Val(GGACDTA.Col(rs, "EncodingMode")), GSDControl.GAccessControl.EncodingModeEnum)
            PointOfSaleName = GGACDTA.Col(rs, "PointOfSaleName")
            WorkingClient = GGACDTA.Col(rs, "WorkingClient")
            Return True
        End Function

        ''' <summary>Replaces the stored configuration by this one.</summary>
        Public Function Update() As Boolean
            If Not GGACDTA.Execute("DELETE FROM Config") Then Return False
            If Not GGACDTA.Execute("INSERT INTO Config (" & Columns & ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", ShortName, UserName, Password, _
                                   InventoryServiceURL, PermissionServiceURL, SalesServiceURL, ContactServiceURL, CInt(EncodingMode), PointOfSaleName, WorkingClient) Then Return False
            GDataProxy.Reset()
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The configuration service that announces notifications (table NotificationConfig, one
    ''' row): its address, user and password, and when it was last asked.
    ''' </summary>
    Public Class GNotificationConfig
        Public ShortName As String = ""
        Public UserName As String = ""
        Public Password As String = ""
        Public ConfigurationServiceURL As String = ""
        Public LastCall As Date

        Public Function Find() As Boolean
            Dim rs As GMDBResultSet = Nothing
            If Not GGACDTA.Query("SELECT ShortName, UserName, Password, ConfigurationServiceURL, LastCall FROM NotificationConfig", rs) OrElse rs.EOF Then Return False
            ShortName = GGACDTA.Col(rs, "ShortName")
            UserName = GGACDTA.Col(rs, "UserName")
            Password = GGACDTA.Col(rs, "Password")
            ConfigurationServiceURL = GGACDTA.Col(rs, "ConfigurationServiceURL")
            Dim lc As String = GGACDTA.Col(rs, "LastCall")
            If lc = "" Then LastCall = Date.MinValue Else LastCall = CDate(rs.rdoColumns("LastCall").Value)
            Return True
        End Function

        Public Function Update() As Boolean
            If Not GGACDTA.Execute("DELETE FROM NotificationConfig") Then Return False
            Dim lc As Object = Nothing
            If LastCall <> Date.MinValue Then lc = LastCall
            If Not GGACDTA.Execute("INSERT INTO NotificationConfig (ShortName, UserName, Password, ConfigurationServiceURL, LastCall) VALUES (?, ?, ?, ?, ?)", _
                                   ShortName, UserName, Password, ConfigurationServiceURL, lc) Then Return False
            GDataProxy.Reset()
            Return True
        End Function
    End Class

End Namespace
