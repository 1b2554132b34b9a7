' Serializes the shared state used by concurrent sessions: cached contact ids per company and cash
' desk, reservation numbers from GB.InternalRef, named transaction locks and session ids. Each
' member wraps its shared collection in a SyncLock, so callers need no locking of their own.
Option Explicit On
Imports GBasic, GDta

Friend Class GSynchronizer
    Private Shared _lastPersonIDList As New GBasic.GCollectionLong
    Private Shared _lockList As New GBasic.GCollectionString

    Public Shared Function GetNewContactId(CompanyCode As GBString, CashDeskCode As GBString, mdb As GMDB) As String
        SyncLock _lastPersonIDList
            ' The cache key is 'company-cashdesk'; a zero from the cache is treated as a miss, and
            ' the last id is then read from the database.
            Dim lastContactId As Long = _lastPersonIDList.FindItem(CompanyCode.Value & "-" & CashDeskCode.Value)

            If lastContactId = 0 Then
                lastContactId = GGDta.GetLastContactID(CompanyCode, CashDeskCode, mdb)
            Else
                _lastPersonIDList.Remove(CompanyCode.Value & "-" & CashDeskCode.Value)
            End If

            ' Warns once ids pass 9999000, close to 9999999, the largest value the seven-digit
            ' padding can show.
            If lastContactId > 9999000 Then
                GGlobal.LogMaker.Trace(LogLevel.Warning, "GetNewContactId: lastContactId is hight (" + CompanyCode.Value + "-" + CashDeskCode.Value + Format(lastContactId, "0000000") + ")")
            End If

            ' The incremented id replaces the cached one so that later calls skip the database;
            ' with cash desk '05' and last id 41, it caches 42 and returns '050000042'.
            _lastPersonIDList.Add(lastContactId + 1, CompanyCode.Value + "-" + CashDeskCode.Value)

            Return CashDeskCode.Value + Format(lastContactId + 1, "0000000")
        End SyncLock
    End Function

    Public Shared Function GetNewReservationNumber() As String
        SyncLock "GB.InternalRef"
            Return GB.InternalRef()
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns False at once when the id is already held, without waiting; Unlock of an id that is
    ''' not held does nothing.
    ''' </summary>
    Public Shared Function Lock(transactionID As String) As Boolean
        SyncLock _lockList
            If Not _lockList.ExistItem(transactionID) Then
                _lockList.Add(transactionID, transactionID)
                Return True
            Else
                Return False
            End If
        End SyncLock
    End Function

    Public Shared Sub Unlock(transactionID As String)
        SyncLock _lockList
            If _lockList.ExistItem(transactionID) Then
                _lockList.Remove(transactionID)
            End If
        End SyncLock
    End Sub

    Private Shared _sessionCount As ULong = 0
    Private Shared _sessionIdLock As New Object
    Private Shared _sessionIdRefDate As New Date(Date.Today.Year, 1, 1)

    Public Shared Function NewSessionId() As ULong
        SyncLock _lockList
            _sessionCount = _sessionCount + 1UL

            ' Minutes since the first of January of the year the class was loaded, rounded up and
            ' multiplied by 10000, plus the running count; 89.5 minutes with a count of 3 gives
            ' 900003.
            Return CULng(Math.Ceiling((Now - _sessionIdRefDate).TotalMinutes)) * 10000UL + _sessionCount
        End SyncLock
    End Function

    Private Sub New()
    End Sub
End Class
