' Keeps the client-side cache of processes and the currently selected process, both shared across
' the application. The cache is filled either at login from XML already received, or on the first
' GetProcesses call by asking the server. CreateNewProcess and DeleteProcess first talk to the
' server and then change the cache to match. The cache must already be loaded before those two are
' called.
Namespace Processes


    Public Class ProcessManager
        Private Shared _ActiveProcess As Model
        ''' <summary>
        ''' A plain shared slot; nothing here checks that the value is in the process dictionary.
        ''' </summary>
        Public Shared Property ActiveProcess() As Model
            Get
                Return _ActiveProcess
            End Get
            Set(ByVal value As Model)
                _ActiveProcess = value
            End Set
        End Property

        Private Shared _processes As Dictionary(Of Long, Model)
        ''' <summary>
        ''' Lazy load: the first call with an empty cache makes one server round trip, and later
        ''' calls return the same dictionary instance.
        ''' </summary>
        Public Shared Function GetProcesses() As Dictionary(Of Long, Model)
            If _processes Is Nothing Then
                _processes = Processes.XML.Parser.GetProcesses( _
                    New Common.Data.XML.Manager( _
                    GetServerResponse(ServerObject.Type.InpProcess, Processes.XML.Creator.GetProcesses)))
            End If
            Return _processes
        End Function

        ''' <summary>
        ''' Replaces any cached dictionary with one parsed from the login response, so a later
        ''' GetProcesses call makes no server request.
        ''' </summary>
        Public Shared Sub InitOnLogin(ByVal xmlManager As Common.Data.XML.Manager)
            _processes = Processes.XML.Parser.GetProcesses(xmlManager)
        End Sub

        Public Shared Function CreateNewProcess(ByVal name As String, ByVal adminUserIds As List(Of Long)) As Model
            Dim newProcess = Processes.XML.Parser.ParseNewProcess( _
                    GetServerResponse(ServerObject.Type.InpProcess, Processes.XML.Creator.CreateNewProcessXml(name, adminUserIds)))
            ' A response with no Process row parses to Nothing; the cache is left as it was and
            ' Nothing goes back to the caller.
            If Not newProcess Is Nothing Then
                _processes.Add(newProcess.Id, newProcess)
            End If
            Return newProcess
        End Function

        Public Shared Sub DeleteProcess(ByVal model As Model)
            GetServerResponse(ServerObject.Type.InpProcess, Processes.XML.Creator.DeleteProcess(model))
            ' Dictionary.Remove does nothing for an id not in the cache.
            _processes.Remove(model.Id)
        End Sub

    End Class


End Namespace
