' Binds a ListBox to rows from an ODBC query. The constructor stores the query and DSN, fills a
' DataTable and binds it. Refresh reruns the same query into a new table and rebinds the list.
Option Explicit
Public Class GDBList

Private dt As System.Data.DataTable
Private query As String
Private dsnName As String
Private list As System.Windows.Forms.ListBox

Public Sub New(ByVal lst As System.Windows.Forms.ListBox, ByVal DSN As String, ByVal req As String, _
               ByVal ListField As String, ByVal BoundColumn As String)
  'on charge les differentes valeurs du listbox
  list = lst
  query = req
  dsnName = DSN

  Call FillDataTable()
  
  With list
    'le Datasource doit etre initialise en premier
    .DataSource = dt
    .DisplayMember = ListField
    .ValueMember = BoundColumn
  End With
End Sub

Public Sub Refresh()
  Call FillDataTable()
  list.DataSource = dt
End Sub

Private Sub FillDataTable()
  Dim oDACmd As System.Data.Odbc.OdbcDataAdapter
  
  ' The connection string is rebuilt on each fill from the DSN and the current global user name
  ' and password.
  oDACmd = New System.Data.Odbc.OdbcDataAdapter(query, "DSN=" & dsnName & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password)
  dt = New DataTable()
  
  Call oDACmd.Fill(dt)
  Call oDACmd.Dispose()
End Sub
End Class
