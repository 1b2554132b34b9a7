' Builds the SQL SELECT text that reads client rows for one export line. The query is built in a
' fixed order: select list, FROM, WHERE. The select list comes from each column expression of the
' line. The WHERE clause restricts to the line's company, an optional date window over the class's
' StartDate and EndDate, and criterion limits. The join flags are set while the select list is
' built and are read afterwards to add the Member and Family tables and their join conditions.
Imports BririRix.GDeclaration
Imports DallaBex

Partial Friend Class GWTStandard
    Implements GWTInterface

    ''' <summary>
    ''' Returns True with the full query in req. On an unsupported column code it raises the global
    ''' error and returns False, leaving req holding only the partial select list. Of the ByRef
    ''' parameters, only req is assigned; it is rebuilt from scratch on each call.
    ''' </summary>
    Private Function MakeQueryClient(ByRef Line As GLine, ByRef Limit As GLimit, ByRef WorkingDate As EWorkingDate, ByRef req As String) As Boolean
        Dim ColExp As GColExp

        Dim I As Short
        Dim needJoinFamily As Boolean = False

        MakeQueryClient = False
        ' Member must be joined whenever a family-code criterion is active, because the limit
        ' appended at the end filters on M.Family_Code even when no column needs Member.
        Dim NeedJoinTable As Boolean
        NeedJoinTable = Limit.UseCriteria(ERefCriteria.ERCFamilyCode)
        ' C.CompanyCode is always the first selected column, so the line's columns start at the
        ' second position of the result set.
        req = "SELECT C.CompanyCode"
        ' Each column contributes zero or one select item, so result positions can differ from I.
        ' For example, with Name, FixedText and Town at positions 1 to 3, the list is
        ' "C.CompanyCode, C.Name…, C.Town…". The aliases keep I, giving Col1 and Col3 when
        ' IsDBRefInfo is true for both.
        For I = 1 To Line.ColExpList.Count
            ColExp = Line.ColExpList.Item(I)
            Select Case ColExp.RefInfo_Code
                Case ERefInfoCode.ERI_Client_Type : req = req & ", C.ClientType"
                Case ERefInfoCode.ERI_Client_Country : req = req & ", C.Country_ListCode"
                Case ERefInfoCode.ERI_Client_Mobile : req = req & ", C.MobilNumber"
                Case ERefInfoCode.ERI_Client_Mailing : req = req & ", C.Mailing"
                Case ERefInfoCode.ERI_Client_CommercialMailing : req = req & ", C.CommercialMailing"
                Case ERefInfoCode.ERI_Client_ThirdPartMailing : req = req & ", C.ThirdPartMailing"
                Case ERefInfoCode.ERI_Client_Ref : req = req & ", C.CExternalRef"
                ' Family fields set both flags, because the Family table is joined through
                ' Member's Family_Code.
                Case ERefInfoCode.ERI_Client_Family_Ref : req = req & ", F.FExternalRef" : NeedJoinTable = True : needJoinFamily = True
                Case ERefInfoCode.ERI_Client_Family_Code : req = req & ", F.Code" : NeedJoinTable = True : needJoinFamily = True
                ' The family-chef flag lives on Member, so only the Member join is needed.
                Case ERefInfoCode.ERI_Client_Family_Chef : req = req & ", M.FamilyChef" : NeedJoinTable = True
                Case ERefInfoCode.ERICompanyCode : req = req & ", C.CompanyCode"
                Case ERefInfoCode.ERI_Client_Code : req = req & ", C.Code"
                Case ERefInfoCode.ERI_Client_Name : req = req & ", C.Name"
                Case ERefInfoCode.ERI_Client_Surname : req = req & ", C.Surname"
                Case ERefInfoCode.ERI_Client_Sex : req = req & ", C.Sex"
                Case ERefInfoCode.ERI_Client_BirthDate : req = req & ", C.BirthDate"
                Case ERefInfoCode.ERI_Client_Address1 : req = req & ", C.Address1"
                Case ERefInfoCode.ERI_Client_Address2 : req = req & ", C.Address2"
                Case ERefInfoCode.ERI_Client_Address3 : req = req & ", C.Address3"
                Case ERefInfoCode.ERI_Client_Address4 : req = req & ", C.Address4"
                Case ERefInfoCode.ERI_Client_PostCode : req = req & ", C.PostCode"
                Case ERefInfoCode.ERI_Client_Town : req = req & ", C.Town"
                Case ERefInfoCode.ERI_Client_TelephonNumber : req = req & ", C.TelephonNumber"
                Case ERefInfoCode.ERI_Client_FaxNumber : req = req & ", C.FaxNumber"
                Case ERefInfoCode.ERI_Client_Mail : req = req & ", C.Mail"
                Case ERefInfoCode.ERI_Client_Comment : req = req & ", C.Comment"
                Case ERefInfoCode.ERI_Client_InsertDate : req = req & ", C.InsertDate"
                ' Line-number columns select the constant 1, so they still occupy a result
                ' position.
                Case ERefInfoCode.ERI_RunningTableExp_LineNum, _
                     ERefInfoCode.ERI_RunningExport_LineNum, ERefInfoCode.ERI_RunningBatch_LineNum
                    req = req & ", 1"
                Case ERefInfoCode.ERI_CC_TaxID, ERefInfoCode.ERI_CC_Code, _
                     ERefInfoCode.ERI_CC_Name, ERefInfoCode.ERI_CC_Address1, _
                     ERefInfoCode.ERI_CC_Address2, ERefInfoCode.ERI_CC_Address3, _
                     ERefInfoCode.ERI_CC_PostCode, ERefInfoCode.ERI_CC_Country, _
                     ERefInfoCode.ERI_CC_Town, ERefInfoCode.ERI_CC_TelephonNumber, _
                     ERefInfoCode.ERI_CC_FaxNumber, ERefInfoCode.ERI_CC_Mail, _
                     ERefInfoCode.ERI_CC_Comment, ERefInfoCode.ERI_CC_Contract_Code, _
                     ERefInfoCode.ERI_CC_Nationality, ERefInfoCode.ERI_CC_DateOfPayment, _
                     ERefInfoCode.ERI_CC_BillingPeriod, ERefInfoCode.ERI_CC_UpdateDate, _
                     ERefInfoCode.ERI_CC_DefaultPayment, ERefInfoCode.ERI_CC_DateOfPaymentType, _
                     ERefInfoCode.ERI_CC_IBAN_Num, ERefInfoCode.ERI_CC_IBAN_Label, _
                     ERefInfoCode.ERI_CC_BAddress1, ERefInfoCode.ERI_CC_BAddress2, _
                     ERefInfoCode.ERI_CC_BAddress3, ERefInfoCode.ERI_CC_BPostCode, _
                     ERefInfoCode.ERI_CC_BTown, ERefInfoCode.ERI_CC_BCountry, _
                     ERefInfoCode.ERI_CC_ContactName, ERefInfoCode.ERI_CC_ContactSurname, _
                     ERefInfoCode.ERI_CC_InsertDate, ERefInfoCode.ERI_CC_ExternRef, _
                     ERefInfoCode.ERI_CC_ContactJob, ERefInfoCode.ERI_CC_BContactName, _
                     ERefInfoCode.ERI_CC_BTelephonNumber, ERefInfoCode.ERI_CC_BFaxNumber, _
                     ERefInfoCode.ERI_CC_BMail, ERefInfoCode.ERI_CC_IBAN_BankName, _
                     ERefInfoCode.ERI_CC_IBAN_BankBIC, ERefInfoCode.ERI_CC_IBAN_BankAddress1, ERefInfoCode.ERI_CC_IBAN_BankAddress2, _
                     ERefInfoCode.ERI_CC_IBAN_BankPostCode, ERefInfoCode.ERI_CC_IBAN_BankTown, _
                     ERefInfoCode.ERI_CC_IBAN_BankCountry, ERefInfoCode.ERI_CC_ActivityCode, _
                     ERefInfoCode.ERI_CC_LegalStatus, ERefInfoCode.ERI_CC_Contract_Type

                    ' Every contract-customer code selects only the customer code. NeedExpandCC is
                    ' set on every such column except the code itself, marking that its value is
                    ' not the selected code.
                    req = req & ", C.ContractCustomer_Code"
                    If ColExp.RefInfo_Code <> ERefInfoCode.ERI_CC_Code Then
                        ColExp.NeedExpandCC = True
                    End If
                ' The codes in this and the next empty cases add nothing to the select list but
                ' are accepted, unlike the Case Else.
                Case ERefInfoCode.ERI_VersionG7
                Case ERefInfoCode.ERIFixedDate, ERefInfoCode.ERIFixedNumber, ERefInfoCode.ERIFixedText, _
                    ERefInfoCode.ERISeparator, ERefInfoCode.ERIStartRunDate, ERefInfoCode.ERINumCounter
                Case ERefInfoCode.ERI_Season_Code, ERefInfoCode.ERI_Season_Label, ERefInfoCode.ERI_Season_StartDate, _
                    ERefInfoCode.ERI_Season_EndDate
                Case ERefInfoCode.ERI_RunningBatch_Code, ERefInfoCode.ERI_RunningBatch_Label, ERefInfoCode.ERI_RunningBatch_UserCode, _
                    ERefInfoCode.ERI_RunningExport_Code, ERefInfoCode.ERI_RunningExport_Label, _
                    ERefInfoCode.ERI_RunningTableExp_Code, ERefInfoCode.ERI_RunningTableExp_Label
                Case ERefInfoCode.ERI_RunningExportNumOrder, ERefInfoCode.ERI_RunningTableExpNumOrder
                Case Else
                    ' An unknown code aborts the build. The function value is still False from the
                    ' earlier assignment.
                    GGlobal.GGEXPI.Error.InitWithString( _
                        GGlobal.MMsg.GetGlobalErrMessage( _
                            ERunGlobalErrMsg.ERGEMFieldNotValid, True), , "GWTStandard", _
                        "MakeQueryClient", _
                        GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, ColExp.RefInfo_Code))
                    Exit Function
            End Select
            If GGlobal.MRefInfo.IsDBRefInfo(ColExp.RefInfo_Code) Then
                req = req & " as Col" & I
            End If
        Next I

        ' The tables are listed comma-separated, and their join conditions are added to the WHERE
        ' clause below.
        req = req & " FROM Client as C"
        If NeedJoinTable Then
            req = req & ", Member as M"
        End If
        If needJoinFamily Then
            req = req & ", Family as F"
        End If

        ' Every query is restricted to the line's company through the comparison text that
        ' VBtoSQLEgal produces.
        req = req & " WHERE C.CompanyCode" & Line.CompanyCode.VBtoSQLEgal()

        ' These conditions tie Member to the client by company and client code. Without them the
        ' comma join would pair every client with every member.
        If NeedJoinTable Then
            req = req & " AND M.CompanyCode=C.CompanyCode"
            req = req & " AND M.Client_Code=C.Code"
        End If
        If needJoinFamily Then
            ' Family is matched through Member, which is joined whenever needJoinFamily is set.
            req = req & " AND F.CompanyCode=C.CompanyCode"
            req = req & " AND F.Code=M.Family_Code"
        End If

        ' Both bounds are inclusive and formatted for the configured database type. Any other
        ' WorkingDate value adds no date filter.
        Select Case WorkingDate
            Case EWorkingDate.EWDInsertDate
                req = req & " AND C.InsertDate>=" & StartDate.DateTimeVBtoSQL(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.BaseType)
                req = req & " AND C.InsertDate<=" & EndDate.DateTimeVBtoSQL(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.BaseType)
            Case EWorkingDate.EWDUpdateDate
                req = req & " AND C.UpdateDate>=" & StartDate.DateTimeVBtoSQL(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.BaseType)
                req = req & " AND C.UpdateDate<=" & EndDate.DateTimeVBtoSQL(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.BaseType)
        End Select

        ' Client type and external reference use the WithNull variant of the limit builder. The
        ' family-code limit uses the Member column, which is why NeedJoinTable was initialised
        ' from UseCriteria.
        req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCClientType, "C.ClientType")
        req = req & Limit.MakeQueryLimitWithNull(ERefCriteria.ERCClientExternalRef, "C.CExternalRef")
        req = req & Limit.MakeQueryLimit(ERefCriteria.ERCFamilyCode, "M.Family_Code")
        Return True
    End Function

End Class
