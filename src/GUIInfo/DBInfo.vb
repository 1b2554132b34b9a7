Option Strict Off
Option Explicit On

''' <summary>
''' One database of the site as the software tab lists it: its name (the label of its descriptor
''' in GData's messages), the data source that its library finds for the current company, shown
''' as "DSN : server  (database)" (an Access source shows its file), and its photo folder when it
''' has one. Empty when the library finds no data source.
''' </summary>
Friend Class DBInfo

    Public ReadOnly Name As String
    Public ReadOnly Db As String
    Private ReadOnly Configurator As GBasic.IDatabaseConfigurator

    Public Sub New(ByVal Descriptor As GData.GDeclaration.EDatabaseDescriptor, ByVal Configurator As GBasic.IDatabaseConfigurator)
        Dim Dsn As GBasic.GDsn

        Me.Configurator = Configurator
        Name = GD.FindMsgDatabaseDescriptor(Descriptor)
        Dsn = Configurator.GetDSN(GD.CompanyCode.Value)
        If Dsn Is Nothing Then
            Db = ""
        ElseIf Dsn.Type = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            Db = Dsn.Name & " : " & Dsn.Path
        Else
            Db = Dsn.Name & " : " & Dsn.SQLServer & "  (" & Dsn.Database & ")"
        End If
    End Sub

    Public ReadOnly Property HasPhotoPath() As Boolean
        Get
            Return Configurator.HasPhotoPath
        End Get
    End Property

    Public ReadOnly Property PhotoPath() As String
        Get
            Return Configurator.PhotoPath
        End Get
    End Property

End Class
