Namespace GDTAPersist

    ''' <summary>
    ''' The partner booking config of a company as the web service keeps it: its access control
    ''' and, for the 370 web service and the Handshake-2 server, the details of the connection
    ''' (Config370, ConfigHS2).
    ''' </summary>
    Public Class Config

        Public CompanyCode As String = ""
        Public ACType As GDeclaration.EControlType

        ''' <summary>
        ''' The config of a company with its access control details; Nothing when it has none.
        ''' </summary>
        Public Shared Function Retrieve(ByVal CompanyCode As String, ByVal mdb As GMDB) As Config
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT ACType FROM Config WHERE CompanyCode=?", rs, CompanyCode) OrElse rs.EOF Then Return Nothing
            Dim ACType As GDeclaration.EControlType = CType(CInt(GGDta.Col(rs, "ACType")), GDeclaration.EControlType)
            Dim c As Config
            Select Case ACType
                Case GDeclaration.EControlType.WSDTr370
                    c = Config370.Read(CompanyCode, mdb)
                Case GDeclaration.EControlType.HS2
                    c = ConfigHS2.Read(CompanyCode, mdb)
                Case Else
                    c = New Config
            End Select
            If c Is Nothing Then Return Nothing
            c.CompanyCode = CompanyCode
            c.ACType = ACType
            Return c
        End Function

        ''' <summary>
        ''' The config that GGDta.GetAllConfigs read with its details.
        ''' </summary>
        Public Shared Function FromConfig(ByVal cfg As GConfig) As Config
            Return cfg.Persist
        End Function

    End Class

    ''' <summary>
    ''' The 370 web service of a company (table Config370) and the web cash desks it books with.
    ''' </summary>
    Public Class Config370
        Inherits Config

        Public Url As String = ""
        Public WebCashDesks As New List(Of WebCashDesk370)

        Friend Shared Function Read(ByVal CompanyCode As String, ByVal mdb As GMDB) As Config370
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT Url FROM Config370 WHERE CompanyCode=?", rs, CompanyCode) OrElse rs.EOF Then Return Nothing
            Dim c As New Config370
            c.Url = GBString.ConvertFromSQL(GGDta.Col(rs, "Url"))
            If Not GGDta.Query(mdb, "SELECT ContractorId, TicketSellerId, TicketSellerName, PointOfSaleName, ClientID, UserName, Password FROM WebCashDesk370 WHERE CompanyCode=? ORDER BY ContractorId, TicketSellerId", rs, CompanyCode) Then Return Nothing
            Do While Not rs.EOF
                Dim w As New WebCashDesk370
                w.CompanyCode = CompanyCode
                w.ContractorId = CInt(GGDta.Col(rs, "ContractorId"))
                w.TicketSellerId = GBString.ConvertFromSQL(GGDta.Col(rs, "TicketSellerId"))
                w.TicketSellerName = GBString.ConvertFromSQL(GGDta.Col(rs, "TicketSellerName"))
                w.PointOfSaleName = GBString.ConvertFromSQL(GGDta.Col(rs, "PointOfSaleName"))
                w.ClientID = GBString.ConvertFromSQL(GGDta.Col(rs, "ClientID"))
                w.UserName = GBString.ConvertFromSQL(GGDta.Col(rs, "UserName"))
                w.Password = GBString.ConvertFromSQL(GGDta.Col(rs, "Password"))
                c.WebCashDesks.Add(w)
                rs.MoveNext()
            Loop
            Return c
        End Function

    End Class

    ''' <summary>
    ''' A cash desk of the 370 web service (table WebCashDesk370): the contractor (domain) and
    ''' ticket seller it books for, and its login there.
    ''' </summary>
    Public Class WebCashDesk370
        Public CompanyCode As String = ""
        Public ContractorId As Integer
        Public TicketSellerId As String = ""
        Public TicketSellerName As String = ""
        Public PointOfSaleName As String = ""
        Public ClientID As String = ""
        Public UserName As String = ""
        Public Password As String = ""
    End Class

    ''' <summary>
    ''' The Handshake-2 server of a company (table ConfigHS2).
    ''' </summary>
    Public Class ConfigHS2
        Inherits Config

        Public HostName As String = ""
        Public PortNumber As Integer
        Public IssuerId As Integer
        Public ReceiverId As Integer
        Public DayChange As Date

        Friend Shared Function Read(ByVal CompanyCode As String, ByVal mdb As GMDB) As ConfigHS2
            Dim rs As GMDBResultSet = Nothing
            If Not GGDta.Query(mdb, "SELECT HostName, PortNumber, IssuerId, ReceiverId, DayChange FROM ConfigHS2 WHERE CompanyCode=?", rs, CompanyCode) OrElse rs.EOF Then Return Nothing
            Dim c As New ConfigHS2
            c.HostName = GBString.ConvertFromSQL(GGDta.Col(rs, "HostName"))
            c.PortNumber = CInt(GGDta.Col(rs, "PortNumber"))
            c.IssuerId = CInt(GGDta.Col(rs, "IssuerId"))
            c.ReceiverId = CInt(GGDta.Col(rs, "ReceiverId"))
            c.DayChange = GBDate.ConvertDateFromSQL(GGDta.Col(rs, "DayChange"))
            Return c
        End Function

    End Class

End Namespace
