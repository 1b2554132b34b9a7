' Starts the contractor test client. main reads command-line arguments in groups of four (client
' ID, login, password, contractor ID) into GCatalogSettings and selects the first group, or an
' empty one if there are none. It then installs a certificate check, builds the main form,
' configures the shared ContractorService from application settings and the selected credentials,
' and runs the form. The module's Friend fields hold this shared state, including Contractor and
' Catalog, which the lookup helpers and list-item wrappers read. Further helpers check KeyCard
' numbers against a Luhn-style check digit and colour form labels by validity.
Imports System.ComponentModel
Imports System.Net
Imports System.Xml.Serialization
Imports System.Type
Imports GWSDTACommon

''' <summary>
''' Holds one set of service credentials; ToString returns only the client ID, so any list showing
''' these objects displays that ID.
''' </summary>
Public Class GCatalogSettings
    Private _clientID As String
    Private _login As String
    Private _password As String
    Private _contractorID As String

    Public Sub New(ByVal clientID As String, ByVal login As String, ByVal password As String, ByVal contractorID As String)
        _clientID = clientID
        _login = login
        _password = password
        _contractorID = contractorID
    End Sub

    Public Property ClientID() As String
        Get
            Return _clientID
        End Get
        Set(ByVal value As String)
            _clientID = value
        End Set
    End Property

    Public Property ContractorID() As String
        Get
            Return _contractorID
        End Get
        Set(ByVal value As String)
            _contractorID = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _password
        End Get
        Set(ByVal value As String)
            _password = value
        End Set
    End Property

    Public Property Login() As String
        Get
            Return _login
        End Get
        Set(ByVal value As String)
            _login = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _clientID
    End Function
End Class

Public Module GGlobal
    ''' <summary>
    ''' Filled from the command line in main; SelectedCatalogSetting points at its first entry, or
    ''' at an all-empty setting when the list stays empty.
    ''' </summary>
    Friend CatalogSettings As New List(Of GCatalogSettings)
    Friend WSUrl As String
    Friend SelectedCatalogSetting As GCatalogSettings
    Friend WS As ContractorService
    Friend Contractor As Contractor
    Friend Catalog As Catalog
    Friend mainForm As frmMain

    Sub main()

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        Dim args() As String = Environment.GetCommandLineArgs
        Dim i As Integer
        ' Starts at index 1 because index 0 of GetCommandLineArgs is the program path. Each group
        ' of four builds one setting, e.g. seven arguments give one setting, and the incomplete
        ' second group throws on args(i + 3), which ends the loop.
        For i = 1 To args.Length - 1 Step 4
            Try
                Dim cs As New GCatalogSettings(args(i), args(i + 1), args(i + 2), args(i + 3))
                CatalogSettings.Add(cs)
            Catch ex As Exception
                Exit For
            End Try
        Next
        If CatalogSettings.Count > 0 Then
            SelectedCatalogSetting = CatalogSettings(0)
        Else
            SelectedCatalogSetting = New GCatalogSettings("", "", "", "")
        End If

        ' Validate all certificates
        Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateServerCertificate

        LoadDTATestContractor()

    End Sub

    Private Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicy As System.Net.Security.SslPolicyErrors) As Boolean
        ' Accepts a server certificate only when no SSL policy error was reported; set on
        ' ServicePointManager, it applies to every connection the process opens.
        Return sslPolicy = System.Net.Security.SslPolicyErrors.None
    End Function

    Private Sub LoadDTATestContractor()
        Application.EnableVisualStyles()

        ' The form must exist before InitWs, which writes to its status labels.
        mainForm = New frmMain
        WSUrl = My.Settings.ws_add

        InitWs()
        ' Blocks until the main form closes.
        Application.Run(mainForm)
    End Sub

    Friend Sub InitWs()
        WS = New GWSDTACommon.ContractorService
        ' An empty ws_add setting keeps whatever URL the service class already has.
        If WSUrl IsNot Nothing AndAlso WSUrl <> "" Then
            WS.Url = WSUrl
        End If

        WS.Timeout = -1
        If My.Settings.UseProxy Then
            ' The True argument makes the proxy bypass local addresses.
            WS.Proxy = New System.Net.WebProxy(My.Settings.Proxy_url, True)
            WS.Proxy.Credentials = New System.Net.NetworkCredential(My.Settings.Proxy_user, My.Settings.Proxy_pass)
        End If
        ' A new header is built on every call, so a changed SelectedCatalogSetting takes effect
        ' only once InitWs runs again.
        WS.AuthenticationHeaderValue = New GWSDTACommon.AuthenticationHeader

        If SelectedCatalogSetting IsNot Nothing Then
            With WS.AuthenticationHeaderValue
                .ClientId = SelectedCatalogSetting.ClientID
                .ContractorId = SelectedCatalogSetting.ContractorID
                .UserName = SelectedCatalogSetting.Login
                .Password = SelectedCatalogSetting.Password
            End With

            mainForm.ToolStripStatusLabel_clientID.Text = SelectedCatalogSetting.ClientID
        End If
        mainForm.ToolStripStatusLabel_urlWS.Text = My.Settings.ws_add
    End Sub

    ''' <summary>
    ''' Linear search; Catalog must already be assigned, and Nothing comes back when no product has
    ''' the ID.
    ''' </summary>
    Friend Function FindProduct(ByVal ProductId As String) As Product
        For Each p In Catalog.Products
            If p.Id = ProductId Then
                Return p
            End If
        Next
        Return Nothing
    End Function

    Friend Function FindConsumerCategory(ByVal id As String) As Category
        Return FindCategory(id, Catalog.ConsumerCategories)
    End Function

    Friend Function FindPriceCategory(ByVal Id As String) As Category
        Return FindCategory(Id, Catalog.PriceCategories)
    End Function

    Private Function FindCategory(ByVal Id As String, ByVal list() As Category) As Category
        For Each c In list
            If c.Id = Id Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the text in the requested language, the first match winning among duplicates, or
    ''' "Unknown name" when none matches.
    ''' </summary>
    Friend Function GetName(ByVal Names() As LocalizedText, ByVal lang As LanguageCodeEnum) As String
        For Each name As LocalizedText In Names
            If name.LanguageCode = lang Then
                Return name.Text
            End If
        Next
        Return "Unknown name"
    End Function

    Public Function ValidateDataCarrier(ByVal ChipID As String, ByVal SerialNumber As String, ByVal LuhnNumber As String) As Boolean
        Dim ln As Integer = 0
        ' The checks short-circuit in order: LuhnNumber must parse as Integer, ChipID as Int32 and
        ' SerialNumber as UInt64, and only then is the computed check digit compared; any failure
        ' shows the error box and returns False.
        If Integer.TryParse(LuhnNumber, ln) AndAlso Int32.TryParse(ChipID, Nothing) AndAlso UInt64.TryParse(SerialNumber, Nothing) AndAlso LuhnCheck(ChipID, SerialNumber) = ln Then
            Return True
        End If

        MessageBox.Show("Le numéro de KeyCard est invalide", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    Private Function LuhnCheck(ByVal ChipID As String, ByVal SerialNumber As String) As Integer
        If SerialNumber Is Nothing Then Return 0
        'supprimer les zéro du début du numéro de série
        Dim fullNumber As String = ChipID + SerialNumber.TrimStart(New Char() {"0"c})
        Dim iTotal As Integer = 0
        Dim iLen As Integer = Len(fullNumber)
        ' Digits are walked from the right; odd positions counted from the rightmost are doubled
        ' and their digits summed. For "1234": 4 doubles to 8, plus 3, 2 doubles to 4, plus 1,
        ' total 16.
        For i As Integer = 1 To iLen
            Dim iVal As Integer = Val(fullNumber.Chars(iLen - i))
            If (i Mod 2) = 1 Then
                iVal = iVal * 2
                iTotal = iTotal + (iVal \ 10) + (iVal Mod 10)
            Else
                iTotal = iTotal + iVal
            End If
        Next
        iTotal = iTotal Mod 10
        ' Turns the remainder into the digit that completes a multiple of ten: 16 mod 10 is 6, so
        ' the check digit is 4; a remainder of 0 gives 0.
        iTotal = CInt(IIf(iTotal = 0, 0, 10 - iTotal))

        LuhnCheck = iTotal
    End Function

    ''' <summary>
    ''' Colours the control red when invalid and restores a normal colour otherwise, returning
    ''' validity unchanged so the result can feed further checks.
    ''' </summary>
    Public Function IsFieldValid(ByVal validity As Boolean, ByVal lbl As Control) As Boolean
        If validity Then
            If TypeOf (lbl) Is GroupBox Then
                ' Nothing becomes Color.Empty, letting the group box take its parent's colour
                ' rather than a fixed one.
                lbl.ForeColor = Nothing
            Else
                lbl.ForeColor = System.Drawing.SystemColors.ControlText
            End If
        Else
            lbl.ForeColor = System.Drawing.Color.Red
        End If
        Return validity
    End Function
End Module

''' <summary>
''' Wraps a product for list controls and shows its name in the contractor's default language;
''' GGlobal.Contractor must be set before display.
''' </summary>
Friend Class ListProductItem
    Public product As GWSDTACommon.Product

    Public Sub New(ByVal product As GWSDTACommon.Product)
        Me.product = product
    End Sub

    Public Overrides Function ToString() As String
        Return GGlobal.GetName(product.Name, GGlobal.Contractor.DefaultLanguage)
    End Function
End Class

Friend Class ListCategoryItem
    Public category As GWSDTACommon.Category

    Public Sub New(ByVal category As GWSDTACommon.Category)
        Me.category = category
    End Sub

    Public Overrides Function ToString() As String
        Return GGlobal.GetName(category.Name, GGlobal.Contractor.DefaultLanguage)
    End Function
End Class

Friend Class ListOrderItem
    Public orderItem As GWSDTACommon.OrderItem

    Public Sub New(ByVal orderItem As GWSDTACommon.OrderItem)
        Me.orderItem = orderItem
    End Sub

    ''' <summary>
    ''' Falls back to the raw product ID when the product is not in the loaded catalog.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim p As GWSDTACommon.Product = GGlobal.FindProduct(orderItem.ProductId)
        If p IsNot Nothing Then
            Return GGlobal.GetName(p.Name, GGlobal.Contractor.DefaultLanguage)
        End If

        Return orderItem.ProductId
    End Function
End Class

''' <summary>
''' Pairs an order item with an optional confirmation; the one-argument constructor leaves
''' confirmation as Nothing.
''' </summary>
Friend Class OrderItemNode
    Public orderItem As OrderItem
    Public confirmation As AbstractOrderItemConfirmation

    Public Sub New(ByVal orderItem As OrderItem)
        Me.New(orderItem, Nothing)
    End Sub

    Public Sub New(ByVal orderItem As OrderItem, ByVal confirmation As AbstractOrderItemConfirmation)
        Me.orderItem = orderItem
        Me.confirmation = confirmation
    End Sub
End Class
