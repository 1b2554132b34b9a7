''' <summary>
''' The state that every component of the suite shares: install paths, language, database login
''' and the last error.
''' </summary>
Public Class GGBasic

    Private mGPath As String = ""
    Private mWithMessageBox As Boolean

    Public Language As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public [Error] As New GError

    Public Enum EInitMessages
        EIMConfigError = 1
        EIMDataBase = 2
        EIMMessageError = 3
        EIMFile = 4
        EIMInitError = 5
        ParameterFile = 6
    End Enum

    ''' <summary>
    ''' Message domains of a component's catalogue. M_Catalogue: the texts of the catalogue import
    ''' (GMGDTAImport domain 4, where the importer finds its other texts by number).
    ''' </summary>
    Public Enum EError
        M_Catalogue = 4
    End Enum

    Private Shared mLastInternalRef As Double

    ''' <summary>
    ''' The install root, from the environment variable G7PATH.
    ''' </summary>
    Public ReadOnly Property GPath() As String
        Get
            Return mGPath
        End Get
    End Property

    ''' <summary>
    ''' The programs' folders (messages, reports, models) sit in the install root.
    ''' </summary>
    Public ReadOnly Property G7Path() As String
        Get
            Return mGPath
        End Get
    End Property

    ''' <summary>
    ''' The folder of this machine's own files (LocalIni, print queues); one machine runs the
    ''' whole suite, so it is the install root too.
    ''' </summary>
    Public ReadOnly Property GLocalPath() As String
        Get
            Return mGPath
        End Get
    End Property

    Public ReadOnly FSystem As New GFSystem
    Public ReadOnly SQLConverter As New GSQLConverter
    Public ReadOnly Dongle As New GDongle
    Private mNoMsgBoxForError As Boolean

    ''' <summary>
    ''' The working folder of the program.
    ''' </summary>
    Public ReadOnly Property GCurrentPath() As String
        Get
            Return Environment.CurrentDirectory
        End Get
    End Property

    ''' <summary>
    ''' From now on the errors of ErrorInitMessage are never shown in a box, whatever Init is
    ''' given (services, kiosks).
    ''' </summary>
    Public Sub SetNoMsgBoxForError()
        mNoMsgBoxForError = True
    End Sub

    ''' <summary>
    ''' Init for a web service: no box is ever shown.
    ''' </summary>
    Public Function InitFromWebService() As Boolean
        SetNoMsgBoxForError()
        Return Init(False)
    End Function

    ''' <summary>
    ''' Copies Source to Target; False (and GB.Error) when it can't, or when Target exists and
    ''' Overwrite is not set.
    ''' </summary>
    ''' <summary>
    ''' Deletes the files of DirName that match Pattern, except those named in Except (a file name
    ''' or an array of them); a missing folder has nothing to delete.
    ''' </summary>
    Public Function DeleteFilesInDirectory(ByVal DirName As String, ByVal Pattern As String, ByVal Except As Object) As Boolean
        If Not Directory.Exists(DirName) Then Return True
        Dim kept As New List(Of String)
        If TypeOf Except Is String Then kept.Add(CStr(Except)) Else If TypeOf Except Is IEnumerable(Of String) Then kept.AddRange(CType(Except, IEnumerable(Of String)))
        For Each f As String In Directory.GetFiles(DirName, Pattern)
            If kept.Contains(Path.GetFileName(f), StringComparer.OrdinalIgnoreCase) Then Continue For
            Try
                File.Delete(f)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                [Error].InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "DeleteFilesInDirectory", f)
                Return False
            End Try
        Next
        Return True
    End Function

    Public Function CopyFile(ByVal Source As String, ByVal Target As String, Optional ByVal Overwrite As Boolean = False) As Boolean
        Try
            File.Copy(Source, Target, Overwrite)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            [Error].InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "CopyFile", Source & " -> " & Target)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The name of the file FileName (its full path when WithPath); "" when it does not exist.
    ''' </summary>
    Public Function ExistFile(ByVal FileName As String, Optional ByVal WithPath As Boolean = False) As String
        If Not File.Exists(FileName) Then Return ""
        If WithPath Then Return FileName
        Return Path.GetFileName(FileName)
    End Function

    Public Function FileIsAccessible(ByVal FileName As String, Optional ByVal WithError As Boolean = False) As Boolean
        Return New GBasicFile(FileName).IsAccessible(WithError)
    End Function

    ''' <summary>
    ''' True when the folder exists; WithError sets GB.Error when it does not.
    ''' </summary>
    Public Function DirIsAccessible(ByVal DirName As String, Optional ByVal WithError As Boolean = False) As Boolean
        If Directory.Exists(DirName) Then Return True
        If WithError Then [Error].InitWithString(MessageForInit(EInitMessages.EIMFile), GDeclaration.EErrorLevel.ELError, "GGBasic", "DirIsAccessible", DirName)
        Return False
    End Function

    ''' <summary>
    ''' Makes the folder and every missing folder above it.
    ''' </summary>
    Public Function MakeDirectory(ByVal DirName As String) As Boolean
        Try
            Directory.CreateDirectory(DirName)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            [Error].InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "MakeDirectory", DirName)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the folder with all it holds.
    ''' </summary>
    Public Function DeleteAllDirectory(ByVal DirName As String) As Boolean
        Try
            Directory.Delete(DirName, True)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            [Error].InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "DeleteAllDirectory", DirName)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits FullName into its folder (DirName, without the last backslash) and FileName.
    ''' </summary>
    Public Sub AnalyzePath(ByVal FullName As String, ByRef DirName As String, ByRef FileName As String)
        Dim p As Integer = FullName.LastIndexOfAny(New Char() {"\"c, "/"c})
        DirName = If(p < 0, "", FullName.Substring(0, p))
        FileName = FullName.Substring(p + 1)
    End Sub

    ''' <summary>
    ''' The item of Key in a Collection, or Nothing.
    ''' </summary>
    Public Function FindColItem(ByVal Col As Collection, ByVal Key As String) As Object
        If Not Col.Contains(Key) Then Return Nothing
        Return Col.Item(Key)
    End Function

    Public Function ExistColItem(ByVal Col As Collection, ByVal Key As String) As Boolean
        Return Col.Contains(Key)
    End Function

    ''' <summary>
    ''' An image as the bytes of a PNG file, to be kept in a database column; Nothing gives
    ''' Nothing.
    ''' </summary>
    Public Function ImageToBytes(ByVal Image As Drawing.Image) As Byte()
        If Image Is Nothing Then Return Nothing
        Using ms As New MemoryStream
            Image.Save(ms, Drawing.Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Writes the picture Source as Target in Format (BNB: a black and white bitmap), Width by
    ''' Height pixels, turned Angle quarter turns anticlockwise (the writing direction of the
    ''' field). False (and GB.Error) when Source can't be read or Target written.
    ''' </summary>
    Public Shared Function ConvertPicture(ByVal Source As String, ByVal Target As String, ByVal Format As GDeclaration.EPictureFormat, ByVal Width As Integer, ByVal Height As Integer, ByVal Angle As Integer) As Boolean
        Try
            Using picture As Drawing.Image = Drawing.Image.FromFile(Source)
                Select Case Angle Mod 4
                    Case 1
                        picture.RotateFlip(Drawing.RotateFlipType.Rotate270FlipNone)
                    Case 2
                        picture.RotateFlip(Drawing.RotateFlipType.Rotate180FlipNone)
                    Case 3
                        picture.RotateFlip(Drawing.RotateFlipType.Rotate90FlipNone)
                End Select
                Using result As New Drawing.Bitmap(picture, Math.Max(Width, 1), Math.Max(Height, 1))
                    For y As Integer = 0 To result.Height - 1
                        For x As Integer = 0 To result.Width - 1
                            Dim c As Drawing.Color = result.GetPixel(x, y)
                            Dim dark As Boolean = c.A >= 128 AndAlso c.GetBrightness() < 0.5
                            result.SetPixel(x, y, If(dark, Drawing.Color.Black, Drawing.Color.White))
                        Next
                    Next
                    result.Save(Target, Drawing.Imaging.ImageFormat.Bmp)
                End Using
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is OutOfMemoryException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is Runtime.InteropServices.ExternalException
            GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GGBasic", "ConvertPicture", Source & " -> " & Target)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A serial number written chip-serial (after an optional tag and _) followed by its Luhn
    ''' check digit: 12-34567 gives 12-34567-c. KeepTag keeps the tag; text of another form is
    ''' given back as it is.
    ''' </summary>
    Public Shared Function FormatSerialNumberWithLuhnKey(ByVal SerialNumber As String, ByVal KeepTag As Boolean) As String
        Dim tag As String = ""
        Dim value As String = SerialNumber
        Dim p As Integer = value.LastIndexOf("_"c)
        If p >= 0 Then
            tag = value.Substring(0, p + 1)
            value = value.Substring(p + 1)
        End If
        Dim parts As String() = value.Split("-"c)
        If parts.Length <> 2 Then Return SerialNumber
        Return If(KeepTag, tag, "") & value & "-" & LuhnCheck(parts(0), parts(1)).ToString()
    End Function

    Public Shared Function StreamToImage(ByVal Bytes As Byte()) As Drawing.Image
        If Bytes Is Nothing OrElse Bytes.Length = 0 Then Return Nothing
        Return Drawing.Image.FromStream(New MemoryStream(Bytes))
    End Function

    Public ReadOnly Property GHelpPath() As String
        Get
            Return ConcatDirectoryFile(mGPath, "Help")
        End Get
    End Property

    ''' <summary>
    ''' Directory and File joined by one backslash.
    ''' </summary>
    Public Function ConcatDirectoryFile(ByVal Directory As String, ByVal File As String) As String
        If Directory = "" Then Return File
        Return Directory.TrimEnd("\"c, "/"c) & "\" & File.TrimStart("\"c, "/"c)
    End Function

    ''' <summary>
    ''' A new internal reference: the time (to the second) followed by a counter, always greater
    ''' than the last one given.
    ''' </summary>
    Public Function InternalRef() As Double
        SyncLock GetType(GGBasic)
            Dim ref As Double = CDbl(Now.ToString("yyMMddHHmmss")) * 1000
            If ref <= mLastInternalRef Then ref = mLastInternalRef + 1
            mLastInternalRef = ref
            Return ref
        End SyncLock
    End Function

    ''' <summary>
    ''' The error of a failed initialisation, shown in a box when Init was asked to.
    ''' </summary>
    Public Sub ErrorInitMessage(ByVal Message As String, ByVal ClassName As String, ByVal Method As String, Optional ByVal Info As String = "")
        [Error].InitWithString(Message, GDeclaration.EErrorLevel.Fatal, ClassName, Method, Info)
        If mWithMessageBox AndAlso Not mNoMsgBoxForError Then MsgBox([Error].ToString(), MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Text cut or padded with spaces to Length characters, for columns of a listing.
    ''' </summary>
    Public Function Tabul(ByVal Text As String, ByVal Length As Integer) As String
        If Text Is Nothing Then Text = ""
        If Text.Length >= Length Then Return Text.Substring(0, Length)
        Return Text.PadRight(Length)
    End Function

    ''' <summary>
    ''' Keeps Language in Ini\GBasic.ini for the next start.
    ''' </summary>
    Public Sub SaveLanguageInConfig()
        Dim config As New GConfig(mGPath & "\Ini\GBasic.ini")
        config.WriteString("Database", "Language", Language)
    End Sub

    ''' <summary>
    ''' The machine's lock key from the dongle. No dongle can be read here, so it fails.
    ''' </summary>
    Public Function LockKey(ByRef Key As GBString) As Boolean
        If Key Is Nothing Then Key = New GBString
        Key.Value = ""
        [Error].InitWithString("Lock key not available (no dongle)", GDeclaration.EErrorLevel.ELError, "GGBasic", "LockKey")
        Return False
    End Function

    ''' <summary>
    ''' The lock key as text; "" when it can't be read (always, here).
    ''' </summary>
    Public Function GetLockKey() As String
        Dim key As New GBString
        LockKey(key)
        Return key.Value
    End Function

    ''' <summary>
    ''' The label of any object of the suite: its Label (a GBString or a text), else its Name, else
    ''' its text.
    ''' </summary>
    Public Shared Function GetLabel(ByVal o As Object) As String
        If o Is Nothing Then Return ""
        Dim label As Object
        Try
            label = o.Label
        Catch ex As MissingMemberException
            ' An object without a label (a cashier) is labelled by its name.
            Try
                label = o.Name
            Catch ex2 As MissingMemberException
                Return o.ToString()
            End Try
        End Try
        If TypeOf label Is GBString Then Return CType(label, GBString).Value
        Return CStr(label)
    End Function

    ''' <summary>
    ''' Text made fit for a Crystal Reports formula string in single quotes.
    ''' </summary>
    Public Function VBtoCR(ByVal Text As String) As String
        Return Replace(Text, "'", "''")
    End Function

    ''' <summary>
    ''' "Field = criteria", or "Field LIKE criteria" when the criteria (a SQL literal, as
    ''' GBString.TranslateLikeCriteria makes it) holds a wildcard; Egal False negates it. IgnoreCase
    ''' compares both sides in upper case.
    ''' </summary>
    Public Function CreateSQLLimitation(ByVal Egal As Boolean, ByVal Field As String, ByVal Criteria As String, Optional ByVal IgnoreCase As Boolean = False) As String
        Field = Field.Trim()
        If IgnoreCase Then
            Field = "UPPER(" & Field & ")"
            Criteria = "UPPER(" & Criteria & ")"
        End If
        If Criteria.Contains("%") OrElse Criteria.Contains("_") Then
            Return Field & If(Egal, " LIKE ", " NOT LIKE ") & Criteria
        End If
        Return Field & If(Egal, "=", "<>") & Criteria
    End Function

    ''' <summary>
    ''' The same for a Crystal Reports selection formula: {Field} = 'x', or {Field} LIKE 'x*' when
    ''' the criteria (from GBString.TranslateLikeCRCriteria) holds * or ?.
    ''' </summary>
    Public Function CreateCRLimitation(ByVal Egal As Boolean, ByVal Field As String, ByVal Criteria As String, Optional ByVal IgnoreCase As Boolean = False) As String
        Field = Field.Trim()
        If IgnoreCase Then
            Field = "UpperCase(" & Field & ")"
            Criteria = "UpperCase(" & Criteria & ")"
        End If
        Dim cond As String
        If Criteria.Contains("*") OrElse Criteria.Contains("?") Then
            cond = Field & " LIKE " & Criteria
        Else
            cond = Field & " = " & Criteria
        End If
        If Egal Then Return cond
        Return "NOT (" & cond & ")"
    End Function

    ''' <summary>
    ''' A list typed by the user ("A, B,C") as the SQL literals of an IN ( ) list.
    ''' </summary>
    Public Function PrepareEnumCriteria(ByVal List As String) As String
        Dim items As New List(Of String)
        For Each item As String In List.Split(","c)
            items.Add(New GBString(item.Trim()).VBtoSQL())
        Next
        Return String.Join(",", items.ToArray())
    End Function

    ''' <summary>
    ''' A list of tickets written code and usage (two digits) as the literals of their codes.
    ''' </summary>
    Public Function PrepareTicketEnumCriteria(ByVal List As String) As String
        Dim items As New List(Of String)
        For Each item As String In List.Split(","c)
            items.Add(New GBString(New GTicketCodeUsage("", item.Trim()).Code).VBtoSQL())
        Next
        Return String.Join(",", items.ToArray())
    End Function

    ''' <summary>
    ''' The Luhn check digit of a chip id and a serial number, as the suite computes it.
    ''' </summary>
    Public Shared Function LuhnCheck(ByVal ChipID As String, ByVal SerialNumber As String) As Integer
        Return SelraLia.Tool.LuhnCheck(ChipID, SerialNumber)
    End Function

    Public Function IsDoubleLT(ByVal A As Double, ByVal B As Double) As Boolean
        Return A < B AndAlso Not IsDoubleEQ(A, B)
    End Function

    Public Function IsDoubleGE(ByVal A As Double, ByVal B As Double) As Boolean
        Return A > B OrElse IsDoubleEQ(A, B)
    End Function

    Public Function IsDoubleEQ(ByVal A As Double, ByVal B As Double) As Boolean
        Return Math.Abs(A - B) < 0.0000001
    End Function

    ''' <summary>
    ''' Amount brought to a multiple of Precision; Mode says how (nearest by default). Symmetric:
    ''' a negative amount is rounded as its opposite.
    ''' </summary>
    Public Function RoundDoubleWithPrecisionSym(ByVal Amount As Double, ByVal Precision As Double, Optional ByVal Mode As GDeclaration.ERoundDoubleMode = GDeclaration.ERoundDoubleMode.ERDMNearest) As Double
        Return Math.Sign(Amount) * RoundDoubleWithPrecisionAsym(Math.Abs(Amount), Precision, Mode)
    End Function

    Public Function RoundDoubleWithPrecisionSym_Decimal(ByVal Amount As Double, ByVal Precision As Double, Optional ByVal Mode As GDeclaration.ERoundDoubleMode = GDeclaration.ERoundDoubleMode.ERDMNearest) As Decimal
        Return CDec(RoundDoubleWithPrecisionSym(Amount, Precision, Mode))
    End Function

    ''' <summary>
    ''' Amount brought to a multiple of Precision along the number line (down is towards minus
    ''' infinity, halves go up).
    ''' </summary>
    Public Function RoundDoubleWithPrecisionAsym(ByVal Amount As Double, ByVal Precision As Double, Optional ByVal Mode As GDeclaration.ERoundDoubleMode = GDeclaration.ERoundDoubleMode.ERDMNearest) As Double
        If Precision <= 0 OrElse Mode = GDeclaration.ERoundDoubleMode.ERDMIgnore Then Return Amount
        ' The steps are counted in decimal so that 0.1 + 0.2 lands on its step.
        Dim steps As Decimal = CDec(Amount) / CDec(Precision)
        Select Case Mode
            Case GDeclaration.ERoundDoubleMode.ERDMLowest
                steps = Decimal.Floor(Decimal.Round(steps, 9))
            Case GDeclaration.ERoundDoubleMode.ERDMHighest
                steps = Decimal.Ceiling(Decimal.Round(steps, 9))
            Case Else
                steps = Decimal.Floor(Decimal.Round(steps, 9) + 0.5D)
        End Select
        Return CDbl(steps * CDec(Precision))
    End Function

    ''' <summary>
    ''' Reads the install root and the settings of Ini\GBasic.ini. WithMessageBox shows the errors
    ''' of ErrorInitMessage in a box; UserName and Password, when given, are the database login
    ''' (else the one of [Database] UserName and Password).
    ''' </summary>
    Public Function Init(Optional ByVal WithMessageBox As Boolean = True, Optional ByVal UserName As String = "", Optional ByVal Password As String = "") As Boolean
        mWithMessageBox = WithMessageBox
        mGPath = Environment.GetEnvironmentVariable("G7PATH")
        If String.IsNullOrEmpty(mGPath) OrElse Not Directory.Exists(mGPath) Then
            [Error].InitWithString("G7PATH is not set to the install folder", GDeclaration.EErrorLevel.Fatal, "GGBasic", "Init", mGPath)
            If mWithMessageBox AndAlso Not mNoMsgBoxForError Then MsgBox([Error].ToString(), MsgBoxStyle.Critical)
            Return False
        End If
        mGPath = mGPath.TrimEnd("\"c, "/"c)
        Dim config As New GConfig(mGPath & "\Ini\GBasic.ini")
        config.ReadString("Database", "Language", "", Language)
        Dim season As New GConfig(mGPath & "\Ini\GSeason.ini")
        season.ReadString("Season", "Code", "", mActiveSeasonCode)
        season.ReadString("Season", "Label", "", mActiveSeasonLabel)
        Dim newCashDesk As Boolean
        config.ReadBoolean("IXNOREL", "NEWCASHDESK", True, newCashDesk)
        mIsNewCashDesk = newCashDesk
        If UserName <> "" Then
            Me.UserName = UserName
            Me.Password = Password
        Else
            ' The installation's database login, for the connections the callers open themselves.
            config.ReadString("Database", "UserName", "", Me.UserName)
            config.ReadString("Database", "Password", "", Me.Password)
        End If
        Return True
    End Function

    Private mActiveSeasonCode As String = ""
    Private mActiveSeasonLabel As String = ""

    ''' <summary>
    ''' The season the installation works in (Ini\GSeason.ini [Season] Code and Label); its
    ''' machine settings are under LocalIni\&lt;code&gt;.
    ''' </summary>
    Public ReadOnly Property ActiveSeasonCode() As String
        Get
            Return mActiveSeasonCode
        End Get
    End Property

    Public ReadOnly Property ActiveSeasonLabel() As String
        Get
            Return mActiveSeasonLabel
        End Get
    End Property

    Private Shared mIsNewCashDesk As Boolean = True

    ''' <summary>
    ''' True where the cash desk is the new one (Ini\GBasic.ini [IXNOREL] NEWCASHDESK=1/0, as the installer writes it).
    ''' </summary>
    Public Shared ReadOnly Property IsNewCashDesk() As Boolean
        Get
            Return mIsNewCashDesk
        End Get
    End Property

    ''' <summary>
    ''' The folder of the running program.
    ''' </summary>
    Public Shared Function GetExePath() As String
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
    End Function

    ''' <summary>
    ''' GBasic's own text for an initialisation failure (the message catalogues may be what
    ''' failed).
    ''' </summary>
    Public Shared Function MessageForInit(ByVal Message As EInitMessages) As String
        Select Case Message
            Case EInitMessages.EIMConfigError
                Return "Missing or invalid setting in"
            Case EInitMessages.EIMDataBase
                Return "Cannot open the database"
            Case EInitMessages.EIMMessageError
                Return "Cannot read the messages of"
            Case EInitMessages.EIMFile
                Return "File not found:"
            Case EInitMessages.ParameterFile
                Return "Cannot read the parameter file"
            Case Else
                Return "Initialisation failed:"
        End Select
    End Function

    Public Const IdSeparator As String = "|"

    ''' <summary>
    ''' The id of a row for the outside world: its parts (company code, code, usage, ...) joined
    ''' by IdSeparator. A parent and child id is the parent's three parts then the child's.
    ''' </summary>
    Public Shared Function FormatId(ByVal ParamArray Parts As Object()) As String
        Dim texts As New List(Of String)
        For Each p As Object In Parts
            If TypeOf p Is GBString Then
                texts.Add(CType(p, GBString).Value)
            Else
                texts.Add(CStr(p))
            End If
        Next
        Return String.Join(IdSeparator, texts.ToArray())
    End Function

    Private Shared Function IdParts(ByVal Id As String) As String()
        If Id Is Nothing Then Return New String() {}
        Return Id.Split(New String() {IdSeparator}, StringSplitOptions.None)
    End Function

    ''' <summary>
    ''' Where company code and code sit: the child's in a parent and child id, the last two
    ''' parts of a 4-part id (type, status, company, code), else the first two.
    ''' </summary>
    Private Shared Function CompanyIndex(ByVal parts As String()) As Integer
        Select Case parts.Length
            Case 6
                Return 3
            Case 4
                Return 2
            Case Else
                Return 0
        End Select
    End Function

    Private Shared Function Part(ByVal parts As String(), ByVal index As Integer) As String
        If index < parts.Length Then Return parts(index)
        Return ""
    End Function

    ''' <summary>
    ''' True when Value is a GUID (an id given by the partner's services).
    ''' </summary>
    Public Shared Function IsGuid(ByVal Value As String) As Boolean
        Dim g As Guid
        Return Guid.TryParse(Value, g)
    End Function

    Public Shared Function IsParentChildId(ByVal Id As String) As Boolean
        Return IdParts(Id).Length = 6
    End Function

    Public Shared Function GetCompanyCodeFromId(ByVal Id As String) As GBString
        Dim parts As String() = IdParts(Id)
        Return New GBString(Part(parts, CompanyIndex(parts)))
    End Function

    Public Shared Function GetCodeFromId(ByVal Id As String) As GBString
        Dim parts As String() = IdParts(Id)
        Return New GBString(Part(parts, CompanyIndex(parts) + 1))
    End Function

    Public Shared Function GetValidityUnitFromId(ByVal Id As String) As Short
        Dim parts As String() = IdParts(Id)
        Dim s As String = Part(parts, CompanyIndex(parts) + 2)
        If s = "" Then Return 0
        Return CShort(s)
    End Function

    Public Shared Function GetChildCodeFromId(ByVal Id As String) As GBString
        Return GetCodeFromId(Id)
    End Function

    Public Shared Function GetChildCompanyCodeFromId(ByVal Id As String) As GBString
        Return GetCompanyCodeFromId(Id)
    End Function

    Public Shared Function GetParentCompanyCodeFromId(ByVal Id As String) As GBString
        Return New GBString(Part(IdParts(Id), 0))
    End Function

    Public Shared Function GetParentCodeFromId(ByVal Id As String) As GBString
        Return New GBString(Part(IdParts(Id), 1))
    End Function

    Public Shared Function GetParentValidityUnitFromId(ByVal Id As String) As Short
        Dim s As String = Part(IdParts(Id), 2)
        If s = "" Then Return 0
        Return CShort(s)
    End Function

End Class
