' Collects a chip id, serial number and check digit from three text boxes, and fills or reads a
' DataCarrierDescriptor with them. IsValid requires all three fields to parse as numbers and the
' entered check digit to equal the one LuhnCheck computes. An edit in any box raises the
' parameterless TextChanged event.
Imports GWSDTACommon

Public Class DataCarrierPanel

  Public Delegate Sub TextChangedEventHandler()
  Public Event TextChanged As TextChangedEventHandler

  Public Function GetDataCarrierDescriptor() As GWSDTACommon.DataCarrierDescriptor
    Dim dc As New DataCarrierDescriptor

    If (Not (IsValid())) Then
      ' Callers get Nothing for invalid input and must check for it.
      GetDataCarrierDescriptor = Nothing
      Exit Function
    End If

    dc.ChipId = txtChipId.Text
    dc.SerialNumber = txtSerialNumber.Text
    dc.LuhnNumber = txtLuhnNumber.Text

    GetDataCarrierDescriptor = dc
  End Function

  Public Sub SetDataCarrierDescriptor(dataCarrier As GWSDTACommon.DataCarrierDescriptor)

    If Not dataCarrier Is Nothing Then

      With dataCarrier
        txtChipId.Text = .ChipId
        txtSerialNumber.Text = .SerialNumber
        txtLuhnNumber.Text = .LuhnNumber.ToString

      End With

    End If
  End Sub

  Public Function IsValid() As Boolean
    Dim luhnNumber As Integer
    Dim dummy As Integer
    Dim dummy2 As ULong

    ' To Check the LuhnNumber
    If (Not (Integer.TryParse(txtLuhnNumber.Text, luhnNumber))) Then
      IsValid = False
      Exit Function
    End If

    ' To Check the ChipId
    If (Not (Integer.TryParse(txtChipId.Text, dummy))) Then
      IsValid = False
      Exit Function
    End If


    ' To check the SerialNumber
    If (Not (ULong.TryParse(txtSerialNumber.Text, dummy2))) Then
      IsValid = False
      Exit Function
    End If

    ' The typed check digit must match the one computed from chip id and serial number.
    If (LuhnCheck(txtChipId.Text, txtSerialNumber.Text) <> luhnNumber) Then
       IsValid = False
       Exit Function   
    End If 

    IsValid = True
  End Function

  Private Function LuhnCheck(ChipID As String, SerialNumber As String) As Integer
    Dim value As String
    Dim stringLength As Integer
    Dim value1 As Integer
    Dim Sum As Integer

    If (SerialNumber Is Nothing) Then Return 0

    ' Leading zeros of the serial are dropped before joining, so chip "12" with serial "0034"
    ' gives "1234".
    value = ChipID + SerialNumber.TrimStart("0")
    stringLength = Len(value)

    ' Walks from the rightmost digit; odd i, starting with the last digit, is doubled. For "1234":
    ' 8+3+4+1=16.
    For i As Integer = 1 To stringLength

      value1 = Val(value.Chars(stringLength - i))

      'Double every second value
      If i Mod 2 = 1 Then
        value1 = value1 * 2
        ' A doubled digit of ten or more adds its two digits, so 7 doubled gives 1+4=5.
        Sum = Sum + (value1 \ 10) + (value1 Mod 10)
      Else 'Other digits left same
        Sum = Sum + value1
      End If

    Next

    Sum = Sum Mod 10

    ' 16 Mod 10 is 6, giving check digit 4; a zero remainder stays 0, so the result is always 0 to
    ' 9.
    Sum = IIf(Sum = 0, 0, 10 - Sum)

    LuhnCheck = Sum

  End Function


  ''' <summary>
  ''' All three handlers forward to the same event without saying which box changed.
  ''' </summary>
  Private Sub txtChipId_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtChipId.TextChanged
    RaiseEvent TextChanged()
  End Sub


  Private Sub txtSerialNumber_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSerialNumber.TextChanged
    RaiseEvent TextChanged()
  End Sub

  Private Sub txtLuhnNumber_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtLuhnNumber.TextChanged
    RaiseEvent TextChanged()
  End Sub


End Class
