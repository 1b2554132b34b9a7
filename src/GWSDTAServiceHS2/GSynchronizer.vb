' Hands out sequence numbers per key from stored counters, with one in-process lock per key.
' CreateCounter must run first for a key: it stores a zero counter if none exists and registers
' the key's lock.
Imports GBasic

Friend Class GSynchronizer
    ''' <summary>
    ''' Each key maps to the string instance first added, so all callers for one key lock the same
    ''' object.
    ''' </summary>
    Private Shared _counterLocks As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    Public Shared Function CreateCounter(key As String, mdb As GMDB) As Boolean
        Dim result As Boolean = True
        Dim counter As New GDta.GCounter()

        If Not counter.Find(New GBString(key), mdb) Then
            result = (New GDta.GCounter(key, 0)).AddNew(mdb, True)
        End If

        If Not _counterLocks.ContainsKey(key) Then
            _counterLocks.Add(key, key)
        End If

        Return result
    End Function
    Public Shared Function GetNewCounterValue(key As String, mdb As GMDB) As Integer
        Dim lockObj As String = Nothing
        _counterLocks.TryGetValue(key, lockObj)

        If lockObj Is Nothing Then
            Return -1
        End If

        SyncLock lockObj
            Dim counter As New GDta.GCounter()
            Dim result As Integer = -1

            ' For example, a stored value of 4 becomes 5, and 5 is returned only if Update
            ' succeeds. A missing record or a failed update yields -1.
            If counter.Find(New GBString(key), mdb) Then
                counter.CValue += 1
                If counter.Update(mdb, True) Then
                    result = CInt(counter.CValue)
                End If
            End If

            Return result
        End SyncLock
    End Function

    Public Shared Function GetSerialNumberCounterKey(partner As GDta.GPartner) As String
        Return "HS2-SerialNumber-" + partner.CashDeskCompanyCode.Value + "-" + partner.CashDeskCode.Value
    End Function

    Private Sub New()
    End Sub
End Class
