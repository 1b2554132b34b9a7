''' <summary>
''' Dialog where the user picks which kind of price group to create; the choice goes back through
''' shared GGlobal state, and this form does not open the next one itself. On load it centres
''' itself, sets its icon and translated captions, and preselects the described option. OK stores a
''' new described or discount form in GGlobal.FormToShow with EShowNew. Cancel chooses EShowList or
''' ECloseList from GGlobal.UI.ReturnList. Both buttons close the form, so the caller acts on
''' GGlobal afterwards.
''' </summary>
Friend Class frmNewPriceGroup
    Dim MyForm As New GUI.GForm

    ''' <summary>
    ''' Values are message numbers within the EMPriceGroup message set passed to FindMessage.
    ''' </summary>
    Private Enum ELabel As Integer
        ETitle = 0
        ELfraType = 3
        ELoptDiscount = 4
        ELoptDescribed = 5
    End Enum

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If GGlobal.UI.ReturnList Then
            GGlobal.ShowAction = GGlobal.EShowAction.EShowList
        Else
            GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
        End If
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Any state other than described, meaning discount, falls to the discount form.
        If optDescribed.Checked Then
            GGlobal.FormToShow = New frmNewPriceGroupDescribed With {.Copy = False}
            GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Else
            GGlobal.FormToShow = New frmNewPriceGroupDiscount With {.Copy = False}
            GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        End If
        Me.Close()

    End Sub

    Private Sub frmNewPriceGroup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        MyForm.Frm = Me
        MyForm.CenterScreen()
        Call LoadIcon()
        Call LoadMessage()
        ' Preselecting an option means OK always has a defined choice.
        optDescribed.Checked = True
    End Sub
    Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.PriceCategory-New")
    End Sub

    Private Sub LoadMessage()

        Me.Text = GGlobal.MMessage.FindMessage(GGlobal.MT.EMPriceGroup, ELabel.ETitle)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        fraType.Text = GGlobal.MMessage.FindMessage(GGlobal.MT.EMPriceGroup, ELabel.ELfraType)
        optDiscount.Text = GGlobal.MMessage.FindMessage(GGlobal.MT.EMPriceGroup, ELabel.ELoptDiscount)
        optDescribed.Text = GGlobal.MMessage.FindMessage(GGlobal.MT.EMPriceGroup, ELabel.ELoptDescribed)

    End Sub
End Class
