''' <summary>
''' Provider of the external result database (LIMS type 4), as stored in the settings column
''' ConnectionType (_DB_Connection.ConnectionType) and chosen in frmDBLIMS: 0 SQL Server
''' (SqlClient), 1 OLE DB / MS Access, 2 Oracle (OracleClient), 3 ODBC. clsSendToLIMS.SendToDatabase
''' selects the clsDB writer by the same numbers.
''' </summary>
Friend Enum ConnectionType As Integer
    SQLServer = 0
    MSAccess = 1
    Oracle = 2
    ODBC = 3
End Enum
