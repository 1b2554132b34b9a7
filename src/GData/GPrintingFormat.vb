' Represents a printing format with its dimensions, printer type, support and external reference.
' Persistence, counting and element lookups go to GGlobal.MPrinting, with the format itself passed
' as the key. Text, barcode, picture and background elements are walked by calling FindFirst once
' and then FindNext until it returns False. PrepareToEdit turns the format into a printer request:
' it copies the dimensions, can add a SPECIMEN watermark field, lets each element add itself, then
' calls AddNew on the request. MakeItemList builds pick-list labels with aligned columns from a
' query result.
Option Strict Off
Option Explicit On

Public Class GPrintingFormat

    ''' <summary>
    ''' CompanyCode and Code are copied into the specimen text field built in PrepareOnly, which
    ''' links that field to this format.
    ''' </summary>
    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    ''' <summary>
    ''' XDim and YDim are copied into the request as the format size before any field is prepared,
    ''' and both start at 0.
    ''' </summary>
    Public XDim As Short
    Public YDim As Short
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate
    Public PrinterType_Code As GDevice.GDeclaration.EPrinterType
    Public Support_CompanyCode As New GBasic.GBString
    Public Support_Code As New GBasic.GBString
    Public OPOSUsage As GDeclaration.EOPOSUsage
    ''' <summary>
    ''' A non-empty ExternalRef changes the third argument given to each real text field in
    ''' PrepareOnly, and FindByExternalRef looks formats up by this value.
    ''' </summary>
    Public ExternalRef As New GBasic.GBString

    ''' <summary>
    ''' Each Count method fills Nbr through the ByRef argument and returns the Boolean result of the
    ''' MPrinting call.
    ''' </summary>
    Public Function CountAllBackground(ByRef Nbr As Integer) As Boolean
        ' Renvoie le nombre de fonds dans le formulaire
        CountAllBackground = GGlobal.MPrinting.CountAllBackground(Me, Nbr)
    End Function

    Public Function CountAllTextField(ByRef Nbr As Integer) As Boolean
        ' Renvoie le nombre de champs texte dans le formulaire
        CountAllTextField = GGlobal.MPrinting.CountAllTextField(Me, Nbr)
    End Function

    Public Function CountAllBarCodeField(ByRef Nbr As Integer) As Boolean
        ' Renvoie le nombre de champs code à barres dans le formulaire
        CountAllBarCodeField = GGlobal.MPrinting.CountAllBarCodeField(Me, Nbr)
    End Function

    ''' <summary>
    ''' Each DeleteAll method removes one kind of element from this format, and GCommit is passed on
    ''' by reference to MPrinting together with the format.
    ''' </summary>
    Public Function DeleteAllBackground(ByRef GCommit As Boolean) As Boolean
        ' Supprime tous les fonds du formulaire
        DeleteAllBackground = GGlobal.MPrinting.DeleteAllPrintingFormatBackground(Me, GCommit)
    End Function

    Public Function DeleteAllTextField(ByRef GCommit As Boolean) As Boolean
        ' Supprime tous les champs texte du formulaire
        DeleteAllTextField = GGlobal.MPrinting.DeleteAllTextField(Me, GCommit)
    End Function

    Public Function DeleteAllBarCodeField(ByRef GCommit As Boolean) As Boolean
        ' Supprime tous les champs code à barres du formulaire
        DeleteAllBarCodeField = GGlobal.MPrinting.DeleteAllBarCodeField(Me, GCommit)
    End Function

    Public Function DeleteAllPictureField(ByRef GCommit As Boolean) As Boolean
        ' Supprime toutes les images du formulaire
        DeleteAllPictureField = GGlobal.MPrinting.DeleteAllPictureField(Me, GCommit)
    End Function

    Public Function AddNewBackground(ByRef Background As GBackground, ByRef GCommit As Boolean) As Boolean
        ' Ajoute un fond au formulaire
        AddNewBackground = GGlobal.MPrinting.AddNewPrintingFormatBackground(Me, Background, GCommit)
    End Function

    ''' <summary>
    ''' A FindFirst method fills the given object with the first element of its kind; PrepareOnly
    ''' then calls the matching FindNext with the same object until it returns False.
    ''' </summary>
    Public Function FindFirstBackground(ByRef Background As GBackground) As Boolean
        ' Recherche le premier fond
        FindFirstBackground = GGlobal.MPrinting.FindFirstBackground(Me, Background)
    End Function

    Public Function FindFirstTextField(ByRef TextField As GTextField) As Boolean
        ' Recherche le premier champ texte
        FindFirstTextField = GGlobal.MPrinting.FindFirstTextField(Me, TextField)
    End Function

    Public Function FindFirstBarCodeField(ByRef BarCodeField As GBarCodeField) As Boolean
        ' Recherche le premier champ code à barres
        FindFirstBarCodeField = GGlobal.MPrinting.FindFirstBarCodeField(Me, BarCodeField)
    End Function

    Public Function FindFirstPictureField(ByRef PictureField As GPictureField) As Boolean
        ' Recherche le premier champ image
        FindFirstPictureField = GGlobal.MPrinting.FindFirstPictureField(Me, PictureField)
    End Function

    Public Function FindNextBackground(ByRef Background As GBackground) As Boolean
        ' Recherche le prochain fond
        FindNextBackground = GGlobal.MPrinting.FindNextBackground(Me, Background)
    End Function

    Public Function FindNextPictureField(ByRef PictureField As GPictureField) As Boolean
        ' Recherche le prochain champ image
        FindNextPictureField = GGlobal.MPrinting.FindNextPictureField(Me, PictureField)
    End Function

    Public Function FindNextTextField(ByRef TextField As GTextField) As Boolean
        ' Recherche le prochain champ texte
        FindNextTextField = GGlobal.MPrinting.FindNextTextField(Me, TextField)
    End Function

    Public Function FindNextBarCodeField(ByRef BarCodeField As GBarCodeField) As Boolean
        ' Recherche le prochain champ code à barres
        FindNextBarCodeField = GGlobal.MPrinting.FindNextBarCodeField(Me, BarCodeField)
    End Function

    ''' <summary>
    ''' Both dates are set to the same Now before the insert, so a new format starts with equal
    ''' creation and modification times.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' Création d'un nouveau formulaire

        ' Dates de création du formulaire
        InsertDate.Value = Now
        UpdateDate.Value = Now

        AddNew = GGlobal.MPrinting.AddNewPrintingFormat(Me, GCommit)
    End Function

    ''' <summary>
    ''' Only UpdateDate is refreshed here, and InsertDate keeps its current value.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        ' Mise à jour du formulaire

        ' Date de modification du formulaire
        UpdateDate.Value = Now

        Update = GGlobal.MPrinting.UpdatePrintingFormat(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = GGlobal.MPrinting.DeletePrintingFormat(Me, GCommit)
    End Function

    ''' <summary>
    ''' Shared lookup that returns the collection of formats whose ExternalRef matches the given
    ''' value, built by MPrinting.
    ''' </summary>
    Public Shared Function FindByExternalRef(ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPrintingFormat)
        Return GGlobal.MPrinting.FindPrintingFormatByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' PrepareOnly fills r with the format and all its elements, but the return value comes only
    ''' from r.AddNew.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean
        PrepareOnly(r, test)
        Return r.AddNew()
    End Function

    Private Sub PrepareOnly(r As GDevice.GRequest, test As Boolean)
        Dim bFind As Boolean
        Dim TextField As New GData.GTextField
        Dim BarCodeField As New GData.GBarCodeField
        Dim PictureField As New GData.GPictureField
        Dim Background As New GData.GBackground

        r.PrintingFormatXDim = XDim
        r.PrintingFormatYDim = YDim

        ' Setup de l'image fantôme sur le ticket
        If test Then
            TextField.BackColor = RGB(255, 255, 255)
            TextField.AutoIncr = 0 ' Pas de modification automatique
            TextField.Font.Value = "Arial"
            TextField.DisplayFormat = GDeclaration.EFieldDisplayFormat.EFDFNone  ' Pas de format
            TextField.Info.Value = "SPECIMEN" 'L'information du template
            TextField.Style = GDevice.GDeclaration.EFieldStyle.EFSRegular
            TextField.WritingDirection = GDevice.GDeclaration.EFieldWritingDirection.EFWDUnset
            TextField.XDim = 4
            TextField.YDim = 4
            TextField.XPos = 10
            TextField.YPos = 45
            TextField.InfoCode = GDeclaration.EInfoCode.EICNone
            TextField.FirstChar = 1
            TextField.CompanyCode.Value = CompanyCode.Value
            TextField.PrintingFormat_Code.Value = Code.Value
            TextField.ULCase = GDeclaration.EFieldULCase.EFULCUpper

            ' The second argument True marks this field as test. The third argument is False here,
            ' while real fields get True when ExternalRef is non-empty.
            TextField.PrepareToEdit(r, True, False)
        End If

        ' Setup des champs pour le handler Printer
        bFind = FindFirstTextField(TextField)
        ' One TextField instance is refilled by each Find call and prepared in turn, and the
        ' barcode, picture and background loops below reuse their objects the same way.
        Do While bFind
            ' Not String.IsNullOrEmpty is True when ExternalRef holds text, so an empty
            ' ExternalRef passes False to every text field.
            TextField.PrepareToEdit(r, test, Not String.IsNullOrEmpty(Me.ExternalRef.Value))
            bFind = FindNextTextField(TextField)
        Loop

        ' SETUP des champs codes à barres pour le handler Printer
        bFind = FindFirstBarCodeField(BarCodeField)
        Do While bFind
            bFind = BarCodeField.PrepareToEdit(r, test)
            bFind = FindNextBarCodeField(BarCodeField)
        Loop

        ' Setup des champs image pour le handler Printer
        bFind = FindFirstPictureField(PictureField)
        Do While bFind
            bFind = PictureField.PrepareToEdit(r, test)
            bFind = FindNextPictureField(PictureField)
        Loop

        ' Setup des fonds pour le handler Printer
        bFind = FindFirstBackground(Background)
        Do While bFind
            bFind = Background.PrepareToEdit(r, test)
            bFind = FindNextBackground(Background)
        Loop

        ' IsSpecimen is set after all elements, so the request records whether it was built in
        ' test mode.
        r.IsSpecimen = test
    End Sub

    ''' <summary>
    ''' Constructor defaults are empty codes and label, zero size, both dates at Now, no printer
    ''' type and no OPOS usage.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        Code.Value = ""
        Label.Value = ""
        XDim = 0
        YDim = 0
        InsertDate.Value = Now
        UpdateDate.Value = Now
        PrinterType_Code = GDevice.GDeclaration.EPrinterType.EPTNone
        Support_CompanyCode.Value = ""
        Support_Code.Value = ""
        OPOSUsage = GDeclaration.EOPOSUsage.ENone
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Runs query and builds one item per row, with the Code column as the item code and the
    ''' company column as the suffix. The caller names the columns, so its query decides what feeds
    ''' each part of the label. If the query fails, the new empty list is returned.
    ''' </summary>
    Public Shared Function MakeItemList(IsSortedByCodeAndCompanyCode As Boolean, bDisplayCompanyCode As Boolean, query As String, CodeField As String, CompanyCodeField As String, emetField As String, suppField As String, labelField As String) As GBasic.GItemList
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim s As New GBasic.GBString
        Dim compCode As New GBasic.GBString
        Dim item As GBasic.GItem
        Dim d As Integer = 0

        MakeItemList = New GBasic.GItemList(bDisplayCompanyCode, IsSortedByCodeAndCompanyCode)
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rs) Then
            ' The first pass measures the longest emetField value so that column can be padded to
            ' a common width d; for the values AB and ABCDE, d is 5 and AB gets three trailing
            ' spaces.
            Do While Not rs.EOF
                s.Value = rs.rdoColumns(emetField).Value
                d = Math.Max(d, s.Value.Length)
                rs.MoveNext()
            Loop

            ' MoveFirst rewinds the result set after the measuring pass so the second pass sees
            ' every row again.
            rs.MoveFirst()
            Do While Not rs.EOF
                s.SQLToVB(rs.rdoColumns(CodeField).Value)
                compCode.SQLToVB(rs.rdoColumns(CompanyCodeField).Value)
                item = New GBasic.GItem
                item.Code = s.Value
                item.Suffix = compCode.Value
                ' When the company is shown, code and company are joined by a dash and padded to
                ' 8, so T1 and 01 give T1-01 plus three spaces. Otherwise the code alone is padded
                ' to 5.
                If bDisplayCompanyCode Then
                    item.Label = (s.Value & "-" & compCode.Value).PadRight(8)
                Else
                    item.Label = s.Value.PadRight(5)
                End If
                item.Label += " " & CStr(rs.rdoColumns(emetField).Value).PadRight(d)
                ' Appending an empty string turns the supplier value into a string before it is
                ' padded to 5.
                item.Label += " " & (rs.rdoColumns(suppField).Value & "").PadRight(5)
                ' The label column comes last and is not padded, so all padded columns come before
                ' it.
                item.Label &= " " & rs.rdoColumns(labelField).Value
                MakeItemList.Add(item)
                rs.MoveNext()
            Loop
            ' The result set is closed only in the success branch, after both passes.
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds the default list of printing formats for a company through GGData, using the name
    ''' PrintingFormat and optionally including suppliers.
    ''' </summary>
    Public Shared Function MakeItemList(Company As GData.GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("PrintingFormat", Company, WithSuppliers)
    End Function

End Class
