' Imports highlighting schemas from a database file. Import first makes one Schema per ftSveName
' row, keyed by id, with AutoSave off. It then reads ftTerms, turning each formatted term into a
' synonym with priority 10 inside a group of matching bold, FC and BC values. It finally shows a
' SchemaSelectDialog given this converter, which can read the result through GetSchemaDict.
' GetSchemaDict returns Nothing until Import has run.
Namespace BELTETO.TextHighlighting
Public Class cSearchConverter

    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
    End Sub

    Public Sub Import()
        m_schemaDict = New Dictionary(Of Integer, Schema)
        Dim con As New Common.Data.Database.Connector
        con.Connect(m_fileName)

        Dim rs As Common.Data.Database.RecordSet = con.GetRecordSet("SELECT id, Name FROM ftSveName")
        While rs.ReadNext
            Dim id As Integer = rs.ValNum("id")
            Dim name As String = rs.ValStr("Name")
            Dim s As New Schema
            s.AutoSave = False
            s.Name = name
            ' Dictionary.Add throws if an id appears twice in ftSveName.
            m_schemaDict.Add(id, s)
        End While
        rs.Close()

        Dim strSql As String = "SELECT * FROM ftTerms"
        Dim trs As Common.Data.Database.RecordSet = con.GetRecordSet(strSql)

        While trs.ReadNext
            Dim id As Integer = trs.ValNum("id")
            ' Terms can refer to ids missing from ftSveName, and those get a generated schema
            ' named DefaultSchema for id 99 and SchemaN otherwise.
            If Not m_schemaDict.ContainsKey(id) Then
                Dim s As New Schema
                s.AutoSave = False
                If id = 99 Then
                    s.Name = "DefaultSchema"
                Else
                    s.Name = "Schema" & id.ToString
                End If
                m_schemaDict.Add(id, s)
            End If
            Dim bold As Boolean = trs.ValBool("Bold")
            Dim fc As Integer = trs.ValNum("FC")
            Dim bc As Integer = trs.ValNum("BC")
            Dim term As String = trs.ValStr("term")

            ' Terms with FC 0, BC 0 and no bold carry no formatting and are skipped.
            If fc = 0 And bc = 0 And Not bold Then

            Else
                Dim schema As Schema = m_schemaDict(id)
                Dim synGrp As SynonymGroup = Nothing
                ' Terms sharing bold, FC and BC in one schema share a group. If several groups
                ' match, the last one found is used.
                For Each it As SynonymGroup In schema.GetAllItems
                    If it.Style.Bold = bold AndAlso it.Style.ForeColor.InavAsColorNumber = fc AndAlso it.Style.BackColor.InavAsColorNumber = bc Then
                        synGrp = it
                    End If
                Next
                If synGrp Is Nothing Then
                    ' A new group is named after the first term that needs its style, for example
                    ' the first bold term with a given FC and BC.
                    synGrp = New SynonymGroup(schema, term)
                    synGrp.Style.Bold = bold
                    synGrp.Style.ForeColor.InavAsColorNumber = fc
                    synGrp.Style.BackColor.InavAsColorNumber = bc
                End If
                Dim syn As New Synonym(synGrp, term, False)
                syn.Priority = 10


            End If


        End While
        trs.Close()
        con.Close()

        Dim frm As New SchemaSelectDialog(Me)
        frm.ShowDialog()
    End Sub

    Public Function GetSchemaDict() As Dictionary(Of Integer, Schema)
        Return m_schemaDict
    End Function

    Protected m_fileName As String
    Protected m_schemaDict As Dictionary(Of Integer, Schema)
End Class
End Namespace
