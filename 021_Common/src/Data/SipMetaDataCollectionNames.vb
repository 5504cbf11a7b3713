' Chooses schema collection names for a connection: SQLite's names for sqLite connections and
' OleDb's for every other type, for the GetSchema calls in Connector and RecordSet. The type is
' read on each property access.
Namespace Data
    Partial Public Class Database
        Public Class SipMetaDataCollectionNames
            Private meConnection As SipConnection = Nothing
            Public Sub New(ByVal inConnection As SipConnection)
                meConnection = inConnection
            End Sub
            Public ReadOnly Property Indexes() As String
                Get
                    If meConnection.DatabaseType = SipConnection.ConnectionType.sqLite Then
                        Return System.Data.SQLite.SQLiteMetaDataCollectionNames.Indexes
                    Else
                        Return System.Data.OleDb.OleDbMetaDataCollectionNames.Indexes
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Other types get the literal "ForeignKeys"; GetSchema throws if the provider has no
            ''' collection of that name.
            ''' </summary>
            Public ReadOnly Property ForeignKeys() As String
                Get
                    If meConnection.DatabaseType = SipConnection.ConnectionType.sqLite Then
                        Return System.Data.SQLite.SQLiteMetaDataCollectionNames.ForeignKeys
                    End If
                    Return "ForeignKeys"
                End Get
            End Property
            Public ReadOnly Property Columns() As String
                Get
                    If meConnection.DatabaseType = SipConnection.ConnectionType.sqLite Then
                        Return System.Data.SQLite.SQLiteMetaDataCollectionNames.Columns
                    Else
                        Return System.Data.OleDb.OleDbMetaDataCollectionNames.Columns
                    End If
                End Get
            End Property

        End Class
    End Class
End Namespace
